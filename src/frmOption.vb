''' <summary>
''' Holds the document-generation options as public fields and moves them between three places: the
''' persisted My.Settings values, these fields, and the dialog's controls. On Load, LoadForm fills
''' the fields with init defaults, overwrites them from the settings with LoadProfile, pushes them
''' to the controls with LoadOption, then recomputes which controls are enabled. OK validates the
''' controls with check, copies them back into the fields with SaveOption and persists them with
''' saveProfile, while Cancel reloads the fields from the settings instead. Enabled state follows a
''' tree. The class-list and class-spec checkboxes gate their dependent controls, and the nested
''' checkboxes in turn gate the sort radios, the alarm character box and the method-header
''' checkboxes.
''' </summary>
Public Class FrmOption
#Region "Options"
    ''' <summary>
    ''' Each field is paired with a My.Settings entry in LoadProfile and saveProfile. A new option
    ''' must be added to both, and also to LoadOption and SaveOption if it has a control.
    ''' </summary>
    Public GenSubFolder As String = String.Empty                'ドキュメント生成サブフォルダ
    'クラス一覧表オプション
    Public DoSort As Boolean = True                             'クラス名を並び変えて出力するか
    ''' <summary>
    ''' No control in this dialog edits this flag, so it keeps whatever init or LoadProfile set and
    ''' is saved back unchanged.
    ''' </summary>
    Public DoAnalyzeAutoGen As Boolean = False                  '解析済みのドキュメントは解析しない
    Public DoGenClassListDoc As Boolean = True                  'クラス一覧表を生成するか
    Public ClassListTemplate As String = String.Empty           'クラス一覧表のテンプレートファイル名
    ''' <summary>
    ''' No control edits this sheet name or the two class-spec sheet names, so their values come
    ''' only from init or the settings file.
    ''' </summary>
    Public ClassListIndexSheetName As String = String.Empty     'クラス一覧表のシート名
    Public ClassListFileName As String = String.Empty           'クラス一覧表の出力ファイル名
    Public DoGenClassHierarchy As Boolean = True                'クラス階層図を生成するか
    'クラス仕様書オプション
    Public DoGenClassSpecDoc As Boolean = True                  'クラス仕様書を生成するか
    Public ClassSpecTemplate As String = String.Empty           'クラス仕様書のテンプレートファイル名
    Public ClassSpecIndexSheetName As String = String.Empty     'クラス仕様書の目次のシート名
    Public ClassSpecMethodSheetName As String = String.Empty    'クラス仕様書のメソッドのシート名
    Public ClassSpecFileName As String = String.Empty           'クラス仕様書の出力ファイルのテンプレートファイル名
    Public DoGenClassVer As Boolean = True                      'クラス変数を出力するか
    Public DoGenClassMethod As Boolean = True                   'メソッドを出力するか
    Public DoGenClassEvent As Boolean = True                    'イベントを出力するか
    Public DoGenClassSubClass As Boolean = True                 'サブクラスを出力するか
    Public DoGenClassCallClass As Boolean = True                '参照クラスを出力するか
    Public DoGenClassCalledClass As Boolean = True              '被参照クラスを出力するか
    Public DoGenClassRefVer As Boolean = True                   '参照している変数名を出力するか
    Public DoGenClassReference As Boolean = True                'クロスリファレンスを出力するか
    Public AlarmRefChar As String = String.Empty                '未使用警告を表す文字
    '機能仕様書オプション
    Public DoGenMethodDoc As Boolean = True                     '機能仕様をヘッダー部分に出力するか
    Public DoGenMethodRefVer As Boolean = True                  '参照している変数名を出力するか
    Public DoGenMethodCallMethod As Boolean = True              '参照しているメソッド名を出力するか
    Public DoGenMethodCalledMethod As Boolean = True            '参照されているメソッド名を出力するか
    Public DoGenMethodHierarchy As Boolean = True               'メソッド階層図を出力するか
    Public DoGenMethodSource As Boolean = True                  'ソースリストを出力するか
    ''' <summary>
    ''' True corresponds to the By-file radio. False corresponds to the By-class radio, which
    ''' LoadOption always sets to the opposite.
    ''' </summary>
    Public DoSortByFile As Boolean = True                       'ソース順またはクラス名で出力するか
#End Region
#Region "Initialize"
    ''' <summary>
    ''' オプションの初期値
    ''' </summary>
    Public Sub init()
        ' Any field added later needs a default here too, since btnDefault relies on init alone to
        ' reset the options.
        GenSubFolder = "HpDoc_%"
        DoSort = True

        DoAnalyzeAutoGen = False

        DoGenClassListDoc = True
        ClassListTemplate = "templateClassList.xls"
        ClassListIndexSheetName = "目次"
        ClassListFileName = "%_クラス仕様書.xls"
        DoGenClassHierarchy = True

        DoGenClassSpecDoc = True
        ClassSpecTemplate = "templateClassDoc.xls"
        ClassSpecIndexSheetName = "目次"
        ClassSpecMethodSheetName = "method"
        ClassSpecFileName = "(?no)?class.xls"
        DoGenClassVer = True
        DoGenClassMethod = True
        DoGenClassEvent = True
        DoGenClassSubClass = True
        DoGenClassCallClass = True
        DoGenClassCalledClass = True
        DoGenClassRefVer = True
        DoGenClassReference = True
        AlarmRefChar = "!"

        DoGenMethodDoc = True
        DoGenMethodRefVer = True
        DoGenMethodCallMethod = True
        DoGenMethodCalledMethod = True
        DoGenMethodHierarchy = True
        DoGenMethodSource = True

        DoSortByFile = True
    End Sub
    ''' <summary>
    ''' ダイアログの表示にオプションを反映する
    ''' </summary>
    Public Sub LoadOption()
        ' Setting Checked raises CheckedChanged when the value differs, so enable handlers may run
        ' partway through. LoadForm and btnDefault therefore call setControlsEnabled afterwards to
        ' settle the final enabled state from the complete set of values.
        txtGenSubFolder.Text = GenSubFolder
        chkSort.Checked = DoSort
        chkGenClassListDoc.Checked = DoGenClassListDoc
        txtClassListTemplate.Text = ClassListTemplate
        txtClassListFileName.Text = ClassListFileName
        chkGenClassHierarchy.Checked = DoGenClassHierarchy

        chkGenClassSpecDoc.Checked = DoGenClassSpecDoc
        txtClassSpecTemplate.Text = ClassSpecTemplate
        txtClassSpecFileName.Text = ClassSpecFileName
        chkGenClassVer.Checked = DoGenClassVer
        chkGenClassMethod.Checked = DoGenClassMethod
        chkGenClassEvent.Checked = DoGenClassEvent
        chkGenClassSubClass.Checked = DoGenClassSubClass
        chkGenClassCallClass.Checked = DoGenClassCallClass
        chkGenClassCalledClass.Checked = DoGenClassCalledClass
        chkGenClassRefVer.Checked = DoGenClassRefVer
        chkGenClassReference.Checked = DoGenClassReference
        txtAlarmRefChar.Text = AlarmRefChar

        chkGenMethodDoc.Checked = DoGenMethodDoc
        chkGenMethodRefVer.Checked = DoGenMethodRefVer
        chkGenMethodCallMethod.Checked = DoGenMethodCallMethod
        chkGenMethodCalledMethod.Checked = DoGenMethodCalledMethod
        chkGenMethodHierarchy.Checked = DoGenMethodHierarchy
        chkGenMethodSource.Checked = DoGenMethodSource
        ' The radios are set as an explicit pair so that By-class ends up checked whenever
        ' DoSortByFile is False.
        rdbSortByFile.Checked = DoSortByFile
        rdbSortByClass.Checked = Not DoSortByFile
    End Sub
    ''' <summary>
    ''' 設定ファイルからオプションを取得する
    ''' </summary>
    Public Sub LoadProfile()
        ' Assigns all 29 option fields, so in LoadForm every value just written by init is
        ' replaced. The init defaults reach the dialog only through btnDefault.
        With My.Settings
            GenSubFolder = .genSubFolder
            DoSort = .doSort
            DoAnalyzeAutoGen = .doAnalyzeAutoGen
            DoGenClassListDoc = .doGenClassListDoc
            ClassListTemplate = .tplClassListFile
            ClassListIndexSheetName = .tplClassListSheetName
            ClassListFileName = .genClassListDocFileName
            DoGenClassHierarchy = .DoGenClassHierarchy
            DoGenClassSpecDoc = .DoGenClassSpecDoc
            ClassSpecTemplate = .tplClassDocFile
            ClassSpecIndexSheetName = .tplClassDocIndexSheetName
            ClassSpecMethodSheetName = .tplClassMethodSheetName
            ClassSpecFileName = .genClassDocFileName
            DoGenClassVer = .DoGenClassVer
            DoGenClassMethod = .DoGenClassMethod
            DoGenClassEvent = .DoGenClassEvent
            DoGenClassSubClass = .DoGenClassSubClass
            DoGenClassCallClass = .DoGenClassCallClass
            DoGenClassCalledClass = .DoGenClassCalledClass
            DoGenClassRefVer = .DoGenClassRefVer
            DoGenClassReference = .DoGenClassReference
            AlarmRefChar = .referenceAlarmChar
            DoGenMethodDoc = .DoGenMethodDoc
            DoGenMethodRefVer = .DoGenMethodRefVer
            DoGenMethodCallMethod = .DoGenMethodCallMethod
            DoGenMethodCalledMethod = .DoGenMethodCalledMethod
            DoGenMethodHierarchy = .DoGenMethodHierarchy
            DoGenMethodSource = .DoGenMethodSource
            DoSortByFile = .DoSortByFile
        End With
    End Sub
    ''' <summary>
    ''' オプションを設定ファイルに保存する
    ''' </summary>
    Public Sub saveProfile()
        ' These keys must mirror the ones read in LoadProfile. Several setting names differ from
        ' the field names; for example, tplClassListFile holds ClassListTemplate and
        ' referenceAlarmChar holds AlarmRefChar.
        With My.Settings
            .genSubFolder = GenSubFolder
            .doSort = DoSort
            .doAnalyzeAutoGen = DoAnalyzeAutoGen
            .doGenClassListDoc = DoGenClassListDoc
            .tplClassListFile = ClassListTemplate
            .tplClassListSheetName = ClassListIndexSheetName
            .genClassListDocFileName = ClassListFileName
            .DoGenClassHierarchy = DoGenClassHierarchy
            .DoGenClassSpecDoc = DoGenClassSpecDoc
            .tplClassDocFile = ClassSpecTemplate
            .tplClassDocIndexSheetName = ClassSpecIndexSheetName
            .tplClassMethodSheetName = ClassSpecMethodSheetName
            .genClassDocFileName = ClassSpecFileName
            .DoGenClassVer = DoGenClassVer
            .DoGenClassMethod = DoGenClassMethod
            .DoGenClassEvent = DoGenClassEvent
            .DoGenClassSubClass = DoGenClassSubClass
            .DoGenClassCallClass = DoGenClassCallClass
            .DoGenClassCalledClass = DoGenClassCalledClass
            .DoGenClassRefVer = DoGenClassRefVer
            .DoGenClassReference = DoGenClassReference
            .referenceAlarmChar = AlarmRefChar
            .DoGenMethodDoc = DoGenMethodDoc
            .DoGenMethodRefVer = DoGenMethodRefVer
            .DoGenMethodCallMethod = DoGenMethodCallMethod
            .DoGenMethodCalledMethod = DoGenMethodCalledMethod
            .DoGenMethodHierarchy = DoGenMethodHierarchy
            .DoGenMethodSource = DoGenMethodSource
            .DoSortByFile = DoSortByFile
            ' Save persists the user-scoped settings. Without it, the assignments above would last
            ' only for the running session.
            .Save()
        End With
    End Sub
    ''' <summary>
    ''' ダイアログの表示からオプションを設定する
    ''' </summary>
    Public Sub SaveOption()
        ' Text boxes are copied exactly as typed, with no trimming or empty check, so an empty
        ' folder or file name is stored as-is.
        GenSubFolder = txtGenSubFolder.Text
        DoSort = chkSort.Checked
        DoGenClassListDoc = chkGenClassListDoc.Checked
        ClassListTemplate = txtClassListTemplate.Text
        ClassListFileName = txtClassListFileName.Text
        DoGenClassHierarchy = chkGenClassHierarchy.Checked

        DoGenClassSpecDoc = chkGenClassSpecDoc.Checked
        ClassSpecTemplate = txtClassSpecTemplate.Text
        ClassSpecFileName = txtClassSpecFileName.Text
        DoGenClassVer = chkGenClassVer.Checked
        DoGenClassMethod = chkGenClassMethod.Checked
        DoGenClassEvent = chkGenClassEvent.Checked
        DoGenClassSubClass = chkGenClassSubClass.Checked
        DoGenClassCallClass = chkGenClassCallClass.Checked
        DoGenClassCalledClass = chkGenClassCalledClass.Checked
        DoGenClassRefVer = chkGenClassRefVer.Checked
        DoGenClassReference = chkGenClassReference.Checked
        AlarmRefChar = txtAlarmRefChar.Text

        DoGenMethodDoc = chkGenMethodDoc.Checked
        DoGenMethodRefVer = chkGenMethodRefVer.Checked
        DoGenMethodCallMethod = chkGenMethodCallMethod.Checked
        DoGenMethodCalledMethod = chkGenMethodCalledMethod.Checked
        DoGenMethodHierarchy = chkGenMethodHierarchy.Checked
        DoGenMethodSource = chkGenMethodSource.Checked
        ' Only the By-file radio is read, so any state other than By-file checked is stored as
        ' sorting by class.
        DoSortByFile = rdbSortByFile.Checked
    End Sub
#End Region
#Region "event"
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' check inspects the controls, not the fields, so it must run before SaveOption. On
        ' failure the dialog stays open and focus is moved to the checkbox that needs changing.
        If Not check() Then
            Exit Sub
        End If
        ' SaveOption must come before saveProfile, which writes the fields rather than the
        ' controls. In the reverse order, the previously loaded values would be persisted instead
        ' of the edits.
        SaveOption()
        saveProfile()
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closes without SaveOption, and reads the profile again in case 既定値に戻す reset the
        ' fields, so they keep the values loaded in LoadForm and the edits are discarded.
        LoadProfile()
        Close()
    End Sub

    Private Sub FrmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadForm()
    End Sub
    ''' <summary>
    ''' ダイアログの初期表示を行う
    ''' </summary>
    Public Sub LoadForm()
        ' The order matters here. LoadProfile must follow init to override the defaults, and
        ' setControlsEnabled must follow LoadOption because it reads the controls' Checked states
        ' rather than the fields.
        init()          'オプションの初期値
        LoadProfile()   '設定ファイルからオプションを取得
        LoadOption()    '画面へ反映
        setControlsEnabled()
    End Sub
    ''' <summary>
    ''' コントロールのEnabledを設定する
    ''' </summary>
    Public Sub setControlsEnabled()
        ' Each top-level checkbox cascades into its nested ones, so these two calls settle the
        ' whole enable tree.
        enabledControls_GenClassListDoc(chkGenClassListDoc.Checked)
        enabledControls_GenClassSpecDoc(chkGenClassSpecDoc.Checked)
    End Sub
    ''' <summary>
    ''' クラス一覧表を生成するチェックボックスをクリックしたとき
    ''' </summary>
    Private Sub chkGenClassListDoc_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) Handles chkGenClassListDoc.CheckedChanged
        enabledControls_GenClassListDoc(chkGenClassListDoc.Checked)
    End Sub
    ''' <summary>
    ''' コントロールのEnabledをクラス一覧表を生成するチェックボックスの状態に合わせる
    ''' </summary>
    Public Sub enabledControls_GenClassListDoc(ByVal value As Boolean)
        txtClassListTemplate.Enabled = value
        txtClassListFileName.Enabled = value
        chkGenClassHierarchy.Enabled = value
        ' The sort radios need both this checkbox and chkSort to be checked. For example, list doc
        ' on with chkSort off gives True And False, which disables them, while chkSort itself
        ' stays enabled.
        enabledControls_chkSort(value And chkSort.Checked)
    End Sub
    ''' <summary>
    ''' クラス仕様書を生成するチェックボックスをクリックしたとき
    ''' </summary>
    Private Sub chkGenClassSpecDoc_CheckedChanged(ByVal sender As System.Object, _
                                                  ByVal e As System.EventArgs) Handles chkGenClassSpecDoc.CheckedChanged
        enabledControls_GenClassSpecDoc(chkGenClassSpecDoc.Checked)
    End Sub
    ''' <summary>
    ''' コントロールのEnabledをクラス仕様書を生成するチェックボックスの状態に合わせる
    ''' </summary>
    Public Sub enabledControls_GenClassSpecDoc(ByVal value As Boolean)
        txtClassSpecTemplate.Enabled = value
        txtClassSpecFileName.Enabled = value
        chkGenClassVer.Enabled = value
        chkGenClassMethod.Enabled = value
        chkGenClassEvent.Enabled = value
        chkGenClassSubClass.Enabled = value
        chkGenClassCallClass.Enabled = value
        chkGenClassCalledClass.Enabled = value
        chkGenClassRefVer.Enabled = value
        chkGenClassReference.Enabled = value
        ' Nested children receive the parent flag combined with their own checkbox. For example,
        ' spec on with cross reference off gives True And False, which disables txtAlarmRefChar.
        enabledControls_GenClassReference(value And chkGenClassReference.Checked)
        chkGenMethodDoc.Enabled = value
        ' In the same way, the five method-header checkboxes are enabled only when both the class
        ' spec and chkGenMethodDoc are checked.
        enabledControls_GenMethodDoc(value And chkGenMethodDoc.Checked)
    End Sub
    ''' <summary>
    ''' クロスリファレンスを生成するチェックボックスをクリックしたとき
    ''' </summary>
    ''' <param name="value">コントロールの状態</param>
    Public Sub enabledControls_GenClassReference(ByVal value As Boolean)
        txtAlarmRefChar.Enabled = value
    End Sub
    ''' <summary>
    ''' 機能仕様書をヘッダー部分に出力するチェックボックスをクリックしたとき
    ''' </summary>
    Private Sub chkGenMethodDoc_CheckedChanged(ByVal sender As System.Object, _
                                               ByVal e As System.EventArgs) Handles chkGenMethodDoc.CheckedChanged
        ' Uses only this checkbox's own state. It is disabled whenever the class spec is off, so a
        ' user click can happen only while the parent is on.
        enabledControls_GenMethodDoc(chkGenMethodDoc.Checked)
    End Sub
    ''' <summary>
    ''' コントロールのEnabledを機能仕様書をヘッダー部分に出力するチェックボックスの状態に合わせる
    ''' </summary>
    Public Sub enabledControls_GenMethodDoc(ByVal value As Boolean)
        chkGenMethodRefVer.Enabled = value
        chkGenMethodCallMethod.Enabled = value
        chkGenMethodCalledMethod.Enabled = value
        chkGenMethodHierarchy.Enabled = value
        chkGenMethodSource.Enabled = value
    End Sub
    ''' <summary>
    ''' チェックの結果不正値があれば修正をうながす
    ''' </summary>
    ''' <returns>不正値が無ければTrue, あればFalse</returns>
    Public Function check() As Boolean
        ' Not binds tighter than And, so this is true only when both outputs are unchecked. If
        ' either one is checked, the first rule passes.
        If Not chkGenClassListDoc.Checked And Not chkGenClassSpecDoc.Checked Then
            chkGenClassListDoc.Focus()
            ' Text is the form's caption, which becomes the message box title.
            MsgBox( _
            "クラス一覧表かクラス仕様書のどちらかは出力する必要があります。", _
            MsgBoxStyle.Exclamation, _
            Text)
            Return False
        End If
        If chkGenClassReference.Checked Then
            ' Cross reference requires class variables or methods. With reference checked and both
            ' of these off, the check fails; with at least one of them checked, it passes.
            If Not chkGenClassVer.Checked And Not chkGenClassMethod.Checked Then
                chkGenClassReference.Focus()
                MsgBox( _
                    "クラス変数とメソッドを出力しない設定のため、クロスリファレンスを出力できません。", _
                    MsgBoxStyle.Exclamation, _
                    Text)
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' デフォルト設定ボタンをクリックしたとき
    ''' </summary>
    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        ' Resets only the fields and controls. Nothing reaches the settings file until OK, and
        ' Cancel discards the reset by reloading the profile.
        init()
        LoadOption()
        setControlsEnabled()
    End Sub
    ''' <summary>
    ''' クロスリファレンスを生成するチェックボックスをクリックしたとき
    ''' </summary>
    Private Sub chkGenClassReference_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGenClassReference.CheckedChanged
        ' This checkbox is disabled whenever the class spec is off, so only its own state needs to
        ' be passed on here.
        enabledControls_GenClassReference(chkGenClassReference.Checked)
    End Sub
    ''' <summary>
    ''' ソート順指定チェックボックスをクリックしたとき
    ''' </summary>
    Private Sub chkSort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSort.CheckedChanged
        ' Recomputes from both checkboxes rather than chkSort alone, so toggling sort while the
        ' class list is off keeps the radios disabled.
        enabledControls_chkSort(chkGenClassListDoc.Checked And chkSort.Checked)
    End Sub
    ''' <summary>
    ''' ソート順指定チェックボックスによるコントロールの有効無効設定
    ''' </summary>
    Public Sub enabledControls_chkSort(ByVal value As Boolean)
        rdbSortByFile.Enabled = value
        rdbSortByClass.Enabled = value
    End Sub
#End Region
End Class
