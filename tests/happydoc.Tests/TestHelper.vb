<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Shared set-up of the tests: the sample project, settings, message boxes and the run.</summary>
Friend Module TestHelper
    ''' <summary>The test assembly's folder, where the build also puts the program and its templates.</summary>
    Public ReadOnly BinDir As String = Path.GetDirectoryName(New Uri(GetType(TestHelper).Assembly.CodeBase).LocalPath)
    Public ReadOnly SampleDir As String = Path.GetFullPath(Path.Combine(BinDir, "..", "..", "..", "..", "sample"))
    Public ReadOnly SampleProject As String = Path.Combine(SampleDir, "Sample.vbproj")
    Public ReadOnly SampleAssembly As String = Path.Combine(SampleDir, "bin", "Debug", "Sample.exe")

    Public ReadOnly Property Settings As Global.happydoc.My.MySettings
        Get
            Return Global.happydoc.My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' Default settings and a clean program state. The test host is not happydoc.exe, so the
    ''' template settings name the program's templates by their full path.
    ''' </summary>
    Public Function Fresh() As String
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Settings.Reset()
        Settings.tplClassListFile = Path.Combine(BinDir, "templateClassList.xls")
        Settings.tplClassDocFile = Path.Combine(BinDir, "templateClassDoc.xls")
        gMessagelist.Clear()
        gmessageStyle = MsgBoxStyle.Exclamation
        gProjectPathName = String.Empty
        gmemberList.Clear()
        gstartup = String.Empty
        grootname = String.Empty
        gassemblyname = String.Empty
        gNamespaceList = New List(Of typNamespaceInfo)
        VBKeywordTabInit()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "happydoc-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>Removes the settings that the test host saved, as before a first start.</summary>
    Public Sub ForgetSavedSettings()
        Dim local As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        For Each company As String In Directory.GetDirectories(local)
            For Each saved As String In Directory.GetDirectories(company, "happydoc.Tests*")
                Directory.Delete(saved, True)
            Next
        Next
        Settings.Reload()
    End Sub

    ''' <summary>The main window, loaded as the program shows it.</summary>
    Public Function ShowMain() As FrmMain
        Dim frm As New FrmMain()
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    ''' <summary>The sample assembly and its XML comments, loaded and numbered as GenerateDocumentMain does.</summary>
    Public Function LoadSample() As Integer
        Assert.True(LoadAssemblyMain(SampleAssembly, String.Empty, True))
        Dim classnum As Integer = GetSubClassNum(gClassList, String.Empty)
        LoadXmlFile(SampleAssembly, gNamespace)
        Return classnum
    End Function

    Public Function FindClass(fullname As String) As ClsClassInfo
        Dim found As ClsClassInfo = Nothing
        Assert.True(getClassInfo(gClassList, fullname, found), fullname)
        Return found
    End Function

    Public Function FindMethod(classinfo As ClsClassInfo, shortName As String) As ClsMethodInfo
        Return classinfo.methodList.Find(Function(m) m.shortName = shortName)
    End Function

    ''' <summary>Clicks 生成 and waits until the window takes input again.</summary>
    Public Sub Generate(frm As FrmMain, Optional afterStart As Action = Nothing)
        frm.btnGen.PerformClick()
        If afterStart IsNot Nothing Then afterStart()
        Dim limit As DateTime = DateTime.Now.AddMinutes(2)
        While (frm.BackgroundWorker1.IsBusy OrElse Not frm.btnGen.Enabled) AndAlso DateTime.Now < limit
            Application.DoEvents()
            Thread.Sleep(5)
        End While
    End Sub
End Module

''' <summary>Answers the message boxes a test provokes and keeps their texts.</summary>
Friend Class DialogWatcher
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly _answered As New HashSet(Of Form)
    Private ReadOnly _timer As New Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly _answer As DialogResult

    Public Sub New(Optional answer As DialogResult = DialogResult.OK)
        _answer = answer
        AddHandler _timer.Tick, AddressOf OnTick
        _timer.Start()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs)
        For Each box As Form In Application.OpenForms.Cast(Of Form)().ToList()
            ' Mono's message box is a form that keeps its text in msgbox_text.
            If box.GetType().Name = "MessageBoxForm" AndAlso _answered.Add(box) Then
                Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                box.DialogResult = _answer
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class

''' <summary>A workbook as the program saved it (SpreadsheetML), read back by row, column and sheet-level name.</summary>
Friend Class SavedBook
    Private Shared ReadOnly ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
    Public ReadOnly SheetNames As New List(Of String)
    Private ReadOnly _sheets As New Dictionary(Of String, XElement)

    Public Sub New(path As String)
        For Each sheet As XElement In XDocument.Load(path).Root.Elements(ss + "Worksheet")
            SheetNames.Add(sheet.Attribute(ss + "Name").Value)
            _sheets(SheetNames.Last()) = sheet
        Next
    End Sub

    Public Function Position(sheet As String, name As String) As Integer()
        For Each named As XElement In _sheets(sheet).Descendants(ss + "NamedRange")
            If named.Attribute(ss + "Name").Value = name Then
                Dim m As Match = Regex.Match(named.Attribute(ss + "RefersTo").Value, "R(\d+)C(\d+)$")
                Return New Integer() {CInt(m.Groups(1).Value), CInt(m.Groups(2).Value)}
            End If
        Next
        Return Nothing
    End Function

    Public Function Cell(sheet As String, row As Integer, col As Integer) As XElement
        For Each r As XElement In _sheets(sheet).Descendants(ss + "Row")
            If CInt(r.Attribute(ss + "Index").Value) = row Then
                Return r.Elements(ss + "Cell").FirstOrDefault(Function(c) CInt(c.Attribute(ss + "Index").Value) = col)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>The text at the offset from a named cell, or Nothing when the cell is empty.</summary>
    Public Function Text(sheet As String, name As String, Optional rowOffset As Integer = 0, Optional colOffset As Integer = 0) As String
        Dim at As Integer() = Position(sheet, name)
        Dim found As XElement = Cell(sheet, at(0) + rowOffset, at(1) + colOffset)
        Return If(found Is Nothing OrElse found.Element(ss + "Data") Is Nothing, Nothing, found.Element(ss + "Data").Value)
    End Function

    Public Function Link(sheet As String, name As String, rowOffset As Integer, Optional colOffset As Integer = 0) As String
        Dim at As Integer() = Position(sheet, name)
        Return CStr(Cell(sheet, at(0) + rowOffset, at(1) + colOffset).Attribute(ss + "HRef"))
    End Function

    Public Function Shapes(sheet As String) As List(Of XElement)
        Return _sheets(sheet).Elements(XName.Get("Shape", "urn:happydoc:excel-stand-in")).ToList()
    End Function
End Class
