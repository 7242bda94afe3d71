Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("HpDoc_%")>
        Public Property genSubFolder() As String
            Get
                Return CType(Me("genSubFolder"), String)
            End Get
            Set(ByVal value As String)
                Me("genSubFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property doSort() As Boolean
            Get
                Return CType(Me("doSort"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("doSort") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property doAnalyzeAutoGen() As Boolean
            Get
                Return CType(Me("doAnalyzeAutoGen"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("doAnalyzeAutoGen") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property doGenClassListDoc() As Boolean
            Get
                Return CType(Me("doGenClassListDoc"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("doGenClassListDoc") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("templateClassList.xls")>
        Public Property tplClassListFile() As String
            Get
                Return CType(Me("tplClassListFile"), String)
            End Get
            Set(ByVal value As String)
                Me("tplClassListFile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("目次")>
        Public Property tplClassListSheetName() As String
            Get
                Return CType(Me("tplClassListSheetName"), String)
            End Get
            Set(ByVal value As String)
                Me("tplClassListSheetName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("%_クラス仕様書.xls")>
        Public Property genClassListDocFileName() As String
            Get
                Return CType(Me("genClassListDocFileName"), String)
            End Get
            Set(ByVal value As String)
                Me("genClassListDocFileName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassHierarchy() As Boolean
            Get
                Return CType(Me("DoGenClassHierarchy"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassHierarchy") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassSpecDoc() As Boolean
            Get
                Return CType(Me("DoGenClassSpecDoc"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassSpecDoc") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("templateClassDoc.xls")>
        Public Property tplClassDocFile() As String
            Get
                Return CType(Me("tplClassDocFile"), String)
            End Get
            Set(ByVal value As String)
                Me("tplClassDocFile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("目次")>
        Public Property tplClassDocIndexSheetName() As String
            Get
                Return CType(Me("tplClassDocIndexSheetName"), String)
            End Get
            Set(ByVal value As String)
                Me("tplClassDocIndexSheetName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("method")>
        Public Property tplClassMethodSheetName() As String
            Get
                Return CType(Me("tplClassMethodSheetName"), String)
            End Get
            Set(ByVal value As String)
                Me("tplClassMethodSheetName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("(?no)?class.xls")>
        Public Property genClassDocFileName() As String
            Get
                Return CType(Me("genClassDocFileName"), String)
            End Get
            Set(ByVal value As String)
                Me("genClassDocFileName") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassVer() As Boolean
            Get
                Return CType(Me("DoGenClassVer"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassVer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassMethod() As Boolean
            Get
                Return CType(Me("DoGenClassMethod"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassMethod") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassEvent() As Boolean
            Get
                Return CType(Me("DoGenClassEvent"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassEvent") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassSubClass() As Boolean
            Get
                Return CType(Me("DoGenClassSubClass"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassSubClass") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassCallClass() As Boolean
            Get
                Return CType(Me("DoGenClassCallClass"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassCallClass") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassCalledClass() As Boolean
            Get
                Return CType(Me("DoGenClassCalledClass"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassCalledClass") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassRefVer() As Boolean
            Get
                Return CType(Me("DoGenClassRefVer"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassRefVer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenClassReference() As Boolean
            Get
                Return CType(Me("DoGenClassReference"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenClassReference") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("!")>
        Public Property referenceAlarmChar() As String
            Get
                Return CType(Me("referenceAlarmChar"), String)
            End Get
            Set(ByVal value As String)
                Me("referenceAlarmChar") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenMethodDoc() As Boolean
            Get
                Return CType(Me("DoGenMethodDoc"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenMethodDoc") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenMethodRefVer() As Boolean
            Get
                Return CType(Me("DoGenMethodRefVer"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenMethodRefVer") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenMethodCallMethod() As Boolean
            Get
                Return CType(Me("DoGenMethodCallMethod"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenMethodCallMethod") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenMethodCalledMethod() As Boolean
            Get
                Return CType(Me("DoGenMethodCalledMethod"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenMethodCalledMethod") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenMethodHierarchy() As Boolean
            Get
                Return CType(Me("DoGenMethodHierarchy"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenMethodHierarchy") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoGenMethodSource() As Boolean
            Get
                Return CType(Me("DoGenMethodSource"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoGenMethodSource") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property DoSortByFile() As Boolean
            Get
                Return CType(Me("DoSortByFile"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("DoSortByFile") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property frmtxtProject() As String
            Get
                Return CType(Me("frmtxtProject"), String)
            End Get
            Set(ByVal value As String)
                Me("frmtxtProject") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property frmtxtAsm() As String
            Get
                Return CType(Me("frmtxtAsm"), String)
            End Get
            Set(ByVal value As String)
                Me("frmtxtAsm") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property frmtxtnamespace() As String
            Get
                Return CType(Me("frmtxtnamespace"), String)
            End Get
            Set(ByVal value As String)
                Me("frmtxtnamespace") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property frmtxtgenFolder() As String
            Get
                Return CType(Me("frmtxtgenFolder"), String)
            End Get
            Set(ByVal value As String)
                Me("frmtxtgenFolder") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("utf-8")>
        Public Property frmCmbCode() As String
            Get
                Return CType(Me("frmCmbCode"), String)
            End Get
            Set(ByVal value As String)
                Me("frmCmbCode") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property excelItemListStartRow() As Integer
            Get
                Return CType(Me("excelItemListStartRow"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("excelItemListStartRow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property excelItemListEndRow() As Integer
            Get
                Return CType(Me("excelItemListEndRow"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("excelItemListEndRow") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(), Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public Property excelHierarchyTitlerow() As Integer
            Get
                Return CType(Me("excelHierarchyTitlerow"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("excelHierarchyTitlerow") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(), Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.happydoc.My.MySettings
            Get
                Return Global.happydoc.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
