' Runs a two-stage documentation generator behind a form: validation, assembly and XML comment
' loading, and optional source analysis run synchronously on the UI thread, then the class tree
' goes to a BackgroundWorker that writes the class-list and class-specification documents. The
' worker never touches controls. It sends ReportProgress calls where a positive value is a
' progress position and -1 to -4 are commands (sub message, main message, progress start, progress
' end). Problems collect in the shared gMessagelist with the icon in gmessageStyle and are shown
' once, either in btnGen_Click on an early failure or in RunWorkerCompleted. Field values persist
' in My.Settings between sessions.
Option Strict On
Option Explicit On
Imports System.ComponentModel
Imports happydoc.ExcelParts

''' <summary>
''' Keeps run state outside the form in globals such as gMessagelist, gClassList, gmemberList and
''' gProjectPathName, so each step reads what the previous step left there.
''' </summary>
Public Class FrmMain

    ''' <summary>
    ''' フォームを初期化します。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub FrmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' 前回処理で保存した情報を引き継ぎます。
        LoadProfile()

        ' VBキーワードリストを初期化します。
        VBKeywordTabInit()

    End Sub

    ''' <summary>「生成」ボタンのクリックイベント</summary>
    ''' <remarks></remarks>
    Private Sub btnGen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGen.Click

        ' メッセージ リストをクリアします。
        gMessagelist.Clear()
        ' 著作権者を表示するラベルを表示しません。
        lblCopyRight.Visible = False
        ' Exclamation is the default icon for reported problems; it becomes Critical only when an
        ' exception is caught.
        gmessageStyle = MsgBoxStyle.Exclamation

        ' ステータス バーのメッセージをクリアします。
        tssMsg.Text = String.Empty
        tssMsg2.Text = String.Empty
        ' The progress bar is hidden until source analysis or the worker shows it again.
        tssProgress.Visible = False

        ' ドキュメント生成処理を実行し、ドキュメント生成に失敗した場合は
        ' メッセージ リストに登録されたメッセージを表示します。
        If GenerateDocumentMain() = False Then
            ' A False result means the worker was never started, so this handler shows the
            ' messages and re-enables the controls; on True both happen in RunWorkerCompleted
            ' instead.
            If gMessagelist.Count > 0 Then
                MsgBox(GetMessageString(), gmessageStyle, Me.Text)
                DisplayStatusMessage("ドキュメント生成処理を終了しました。")
            Else
                ' With no messages to show, the run is treated as finished quietly and the form
                ' may close on its own.
                If chkAutoClose.Checked = True Then
                    Me.Close()
                End If
            End If
            ' This also undoes the disabling done in GenerateDocumentMain when a later step failed
            ' after validation.
            SetControlsEnabled(True)
        End If

    End Sub

    ''' <summary>コントロールの有効/無効設定プロシージャ</summary>
    ''' <param name="enabled"></param>
    ''' <remarks></remarks>
    Public Sub SetControlsEnabled(ByVal enabled As Boolean)

        txtAsm.Enabled = enabled
        txtGenFolder.Enabled = enabled
        txtNameSpace.Enabled = enabled
        txtProject.Enabled = enabled

        ' Cancel is switched off whatever the argument is; GenerateDocumentMain turns it back on
        ' only after the worker has actually started.
        btnCancel.Enabled = False

        btnClear.Enabled = enabled
        btnGen.Enabled = enabled
        btnClose.Enabled = enabled
        btnAsm.Enabled = enabled
        btnProject.Enabled = enabled
        btnGenFolder.Enabled = enabled
        ' The encoding box follows the same rule as txtProject_TextChanged: it is usable only when
        ' a project file is given.
        cmbCode.Enabled = enabled And txtProject.Text.Trim() <> String.Empty
        btnOption.Enabled = enabled

    End Sub

    ''' <summary>ドキュメント生成処理の制御部プロシージャ</summary>
    ''' <remarks></remarks>
    Public Function GenerateDocumentMain() As Boolean

        ' Returns True only when the worker was started; every failure path leaves at least one
        ' message in gMessagelist, except a failed LoadAssemblyMain, which returns False without
        ' adding one here.
        Try
            ' メッセージをステータス バーに表示します。
            DisplayStatusMessage("入力項目をチェックします...")
            ' CheckItem stops at the first missing or invalid field and leaves one message for it.
            If CheckItem() = False Then Return False
            ' Controls are disabled only after the check, so that it can focus the field in error.
            SetControlsEnabled(False)

            ' クラス名前空間リストを初期化します。
            gNamespaceList = New List(Of typNamespaceInfo)

            ' 画面の項目値を保存します。
            SaveProfile()

            ' アセンブリファイルを読み込みます。
            DisplayStatusMessage("アセンブリファイルを解析します...")
            ' The namespace is trimmed here, but the untrimmed text is what the worker receives
            ' later.
            If LoadAssemblyMain(txtAsm.Text, txtNameSpace.Text.Trim(), My.Settings.doSort) = False Then
                Return False
            End If
            ' Total number of classes including nested ones, used as the progress bar maximum and
            ' in the "n/total" status text.
            Dim classnum As Integer

            ' 総クラス数を取得します。
            classnum = GetSubClassNum(gClassList, String.Empty)

            ' XMLコメントを読み込みます。
            DisplayStatusMessage("XMLコメントファイルを解析します...")
            ' XML comments are attached after the assembly is read, since they are matched against
            ' the classes already in gClassList.
            LoadXmlFile(txtAsm.Text, gNamespace)

            ' ドキュメントに出力するソースからの読み込み項目のフラグを初期化します。
            Dim doOutputDetail As Boolean = False

            ' ここまでに読み込んだ情報より、ソースファイルから取得を試みる必要が
            ' あるのか判定し、必要であればソース解析処理を実行します。
            If txtProject.Text.Trim() <> String.Empty Then
                ' ドキュメント生成項目にソースからの読み込み項目を出力するフラグを立てます。
                doOutputDetail = True

                ' ソースファイルの一覧（＝プロジェクトファイルに記述されたファイル メンバのファイル一覧）を対象に解析処理を行います。
                ' Windows フォーム デザイナーに由来する文のコントロール名は解析対象から除外するため、解析処理を行う前に
                ' コントロール名の変換処理を行います。
                ConvertControlNameWithoutUnderScore()
                ' ソースファイルに対して コメントの取得処理を行います。
                AnalyzeSourceMain()

                ' Sorting by file can only use the order found during source analysis, so it runs
                ' only when a project was given and both sort options are on.
                If My.Settings.doSort = True And My.Settings.DoSortByFile = True Then
                    ' アセンブリ読み込み時にクラス一覧の並べ替えを済ませていますが、VBソースを解析して
                    ' クラスの出現順番を得た場合、クラスの一覧は出現順で並んでいます。
                    ' ソースを解析した後にクラス一覧を一度並べ替える必要があります。
                    sortClassListByFileName(gClassList)
                    ' ソートし直す以上、総数が変わることはありませんが。
                    classnum = GetSubClassNum(gClassList, String.Empty)
                End If
            End If

            ' ユーザーが指定した相対パスをフルパスに変換します。
            Dim asmname As String = System.IO.Path.GetFileNameWithoutExtension(txtAsm.Text)
            ' Output folder, optionally extended by a sub-folder pattern from the options.
            Dim planDir As String = String.Empty
            Dim genDir As String = My.Settings.genSubFolder.Trim
            If genDir <> String.Empty Then
                ' Every "%" in the pattern becomes the assembly name without extension; for
                ' example, the pattern "%_doc" with "C:\out\MyApp.exe" and output folder "C:\docs"
                ' gives "C:\docs\MyApp_doc".
                genDir = genDir.Replace("%", asmname)
                planDir = My.Computer.FileSystem.CombinePath(txtGenFolder.Text.Trim(), genDir)
            Else
                ' With no pattern, documents go straight into the chosen folder.
                planDir = txtGenFolder.Text.Trim()
            End If

            ' An empty class list stops here, for instance when the namespace filter matched
            ' nothing.
            If gClassList.Count > 0 Then

                ' 進捗表示バーの設定を行います。
                tssProgress.Maximum = classnum

                ' The structure is boxed into e.Argument, but classlist is a reference, so the
                ' worker walks the same list objects the UI thread built.
                Dim argument As typGenDocArgs
                With argument
                    .classlist = gClassList
                    .classnum = classnum
                    .folder = planDir
                    .dooutputdetail = doOutputDetail
                    .dosort = My.Settings.doSort
                    .asmname = asmname
                    .nmspace = txtNameSpace.Text
                End With
                ' ドキュメント生成処理をワーカースレッドに実行させます。
                BackgroundWorker1.RunWorkerAsync(argument)
                ' From here the form stays disabled until RunWorkerCompleted; only Cancel stays
                ' usable.
                btnCancel.Enabled = True
                Return True
            Else
                ' Control falls through to the final Return False.
                gMessagelist.Add("ドキュメントを生成するクラスがひとつも見つかりませんでした。")
            End If

        Catch ex As Exception
            ' 処理中例外が発生した場合
            ' 例外内容をメッセージとして残します。
            gMessagelist.Add("生成処理中に例外が発生しました。")
            ' The exception text follows the general message so both appear in one box.
            gMessagelist.Add(ex.Message.ToString())
            ' メッセージ ボックスのアイコンに「中止」を設定します。
            gmessageStyle = MsgBoxStyle.Critical

        Finally

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Excelドキュメントの生成処理を実行します。
    ''' </summary>
    ''' <param name="classlist">ドキュメントに出力するクラス一覧</param>
    ''' <param name="classnum"></param>
    ''' <param name="num"></param>
    ''' <param name="folder">ユーザーが指定した出力先フォルダ</param>
    ''' <param name="bgWorker">バックグラウンドワーカー</param>
    ''' <param name="e">ドキュメント生成処理実行イベントデータ</param>
    ''' <returns>成功した場合true、例外が発生した場合、又は中断した場合に false</returns>
    ''' <remarks></remarks>
    Public Function GenerateExcelDocument( _
        ByVal classlist As List(Of ClsClassInfo), _
        ByVal classnum As Integer, _
        ByRef num As Integer, _
        ByVal folder As String, _
        ByVal dooutputdetail As Boolean, _
        ByVal dosort As Boolean, _
        ByVal bgWorker As BackgroundWorker, _
        ByVal e As System.ComponentModel.DoWorkEventArgs, _
        ByVal asmname As String, _
        ByVal nmspace As String) As Boolean

        ' The class-list document is written first and a failure there skips the per-class
        ' documents entirely.
        If My.Settings.doGenClassListDoc = True Then
            ' クラス一覧表を出力します。
            SendDisplayStatusMessage(bgWorker, -2, "クラス一覧表を生成します...")
            If GenerateExcelClassListDocumentFile(folder, asmname, nmspace, dooutputdetail) = False Then
                Return False
            End If
            ' Negative values are commands to the ProgressChanged handler; -2 sets the main
            ' message.
            SendDisplayStatusMessage(bgWorker, -2, "クラス一覧表を生成しました。")
        End If
        '' キャンセル要求の有無をチェックします。
        If bgWorker.CancellationPending = True Then
            ' Cancellation is only noticed between documents, never during one.
            SendDisplayStatusMessage(bgWorker, num, "クラス仕様書生成処理を中断します...")
            ' Setting e.Cancel makes RunWorkerCompleted see Cancelled and show the interrupted
            ' message.
            e.Cancel = True
            Return False
        End If
        ' -3 resets and shows the progress bar and -4 hides it; the recursive walk counts from 0
        ' in between.
        If My.Settings.DoGenClassSpecDoc = True Then
            ' プログレスバーの初期化命令を発行します。
            SendDisplayStatusMessage(bgWorker, -3, Nothing)
            '' クラスを再帰的に調べ、クラスの仕様書を生成します。
            GenerateExcelClassDocumentFileOfAll(classlist, classnum, 0, folder, dooutputdetail, dosort, bgWorker, e)

            '' プログレスバーの終了命令を発行します。
            SendDisplayStatusMessage(bgWorker, -4, Nothing)
        End If
        ' Returns True even when the recursive walk stopped early; the outcome the user sees comes
        ' from e.Cancel, exceptions, and gMessagelist.
        Return True
    End Function

    ''' <summary>
    ''' 指定されたクラス一覧のドキュメントファイルを生成するプロシージャ
    ''' </summary>
    ''' <param name="classlist">ドキュメントに出力するクラス一覧</param>
    ''' <param name="classnum"></param>
    ''' <param name="num">ドキュメント出力処理中に加算する値</param>
    ''' <param name="folder">ユーザーが指定した出力先フォルダ</param>
    ''' <param name="bgWorker">バックグラウンドワーカー</param>
    ''' <param name="e">ドキュメント生成処理実行イベントデータ</param>
    ''' <returns>成功した場合true、例外が発生した場合、又は中断した場合に false</returns>
    ''' <remarks></remarks>
    Public Function GenerateExcelClassDocumentFileOfAll( _
        ByVal classlist As List(Of ClsClassInfo), _
        ByVal classnum As Integer, _
        ByRef num As Integer, _
        ByVal folder As String, _
        ByVal dooutputdetail As Boolean, _
        ByVal dosort As Boolean, _
        ByVal bgworker As BackgroundWorker, _
        ByVal e As System.ComponentModel.DoWorkEventArgs) As Boolean


        ' classCount is 1-based, so the element is read at classCount - 1 while the 1-based
        ' position is what goes to GenerateExcelClassDocumentFile.
        For classCount As Integer = 1 To classlist.Count
            ' num is ByRef and shared by every recursion level, so it counts documents in
            ' depth-first order over the whole tree; for top classes A and B where A has one
            ' subclass A1, A gets 1, A1 gets 2 and B gets 3.
            num = num + 1

            ' A positive num both moves the progress bar and replaces the main message.
            SendDisplayStatusMessage(bgworker, num, "クラス仕様書を生成します(" & num & "/" & classnum & ")...")

            ' 実際の生成処理を行うプロシージャは仕様書の出力情報を持っているメンバであるため、
            ' 仕様書生成要求を行う構造体データを生成するプロシージャをコールします。
            If GenerateExcelClassDocumentFile(folder, classCount, classlist, dooutputdetail, dosort, bgworker, e, num) = False Then
                ' A failed document stops the whole walk, including the remaining siblings and
                ' parents.
                Return False
            End If
            ' キャンセル要求の有無をチェックします。
            If bgworker.CancellationPending = True Then
                SendDisplayStatusMessage(bgworker, num, "クラス仕様書生成処理を中断します...")
                e.Cancel = True
                Return False
            End If

            '' 再帰処理中に引数にしているクラス一覧と処理対象インデックスを除いて
            '' 処理中のオブジェクトのインスタンス参照を設定し直す処理が入るため、
            '' サブクラスの有無のフラグを立てる条件を処理中のクラス一覧側で
            '' 再評価する必要があります。
            If classlist(classCount - 1).subClassList.Count > 0 Then
                ' 処理中のクラスにぶら下るサブクラス数が0でない場合に
                ' 再帰処理を行います。
                If GenerateExcelClassDocumentFileOfAll(classlist(classCount - 1).subClassList, classnum, num, folder, dooutputdetail, dosort, bgworker, e) = False Then
                    ' Failure or cancellation inside a subtree propagates up through every level
                    ' without writing more documents.
                    Return False
                End If
            End If
        Next classCount

        Return True
    End Function

    ''' <summary>「・・・」クリックイベント</summary>
    ''' <remarks></remarks>
    Private Sub btnAsm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAsm.Click

        ' OpenFileDialog コントロールを生成します。
        Dim ofd As New System.Windows.Forms.OpenFileDialog()
        ' Opening on the current path lets the dialog start in that file's folder.
        ofd.FileName = txtAsm.Text
        ' The .exe filter comes first, so it is the one selected when the dialog opens.
        ofd.Filter = _
            "アセンブリファイル (*.exe)|*.exe|" & _
            "アセンブリファイル (*.dll)|*.dll|" & _
            "すべてのファイル (*.*)|*.*"


        ' フォームを表示します。
        If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            txtAsm.Text = ofd.FileName
        End If

    End Sub

    ''' <summary>「閉じる」クリックイベント</summary>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' FrmMain_FormClosing still blocks this while the worker is running.
        Me.Close()

    End Sub

    ''' <summary>
    ''' 必須項目の存在の有無をチェックします。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckItem() As Boolean

        ' Fields are checked in screen order of dependency (project, encoding, assembly, output
        ' folder), and each failure focuses its own field.
        With txtProject
            ' プロジェクトファイル名の存在チェック
            If .Text.Trim() <> String.Empty Then
                ' ファイルの存在チェックを行います。
                If My.Computer.FileSystem.FileExists(.Text.Trim) = False Then
                    gMessagelist.Add("指定したプロジェクトファイルが見つかりません。")
                    .Focus()
                    Return False
                End If
                ' gProjectPathName is cleared by projectNameChanged, so the member list is re-read
                ' when the project changed or was never read successfully.
                If .Text <> gProjectPathName Then
                    ' プロジェクト メンバのファイル一覧とソースエンコードを取得します。
                    If GetProjectMemberList(txtProject.Text, My.Settings.doSort) = False Then
                        ' GetProjectMemberList is expected to leave its own message in
                        ' gMessagelist; none is added here.
                        .Focus()
                        Return False
                    End If
                End If
            End If
        End With

        ' ソースエンコードのチェック
        With cmbCode
            ' 解析に使用するエンコードの入力有無チェック
            If txtProject.Text.Trim() <> String.Empty Then
                ' An encoding is required only when sources will be analysed, that is, when a
                ' project is given.
                If .Text.Trim() = String.Empty Then
                    gMessagelist.Add("ソースファイルのエンコードを指定してください。")
                    .Focus()
                    Return False
                End If
            End If
        End With

        ' The assembly is always required, because the class list comes from it even without a
        ' project.
        With txtAsm
            ' アセンブリファイル名の存在チェック
            If .Text.Trim() = String.Empty Then
                gMessagelist.Add("アセンブリファイル名を指定してください。")

                .Focus()
                Return False
            Else
                ' アセンブリファイルの存在チェックを行います。
                If My.Computer.FileSystem.FileExists(.Text.Trim) = False Then
                    gMessagelist.Add("指定したアセンブリファイルが見つかりません。")
                    .Focus()
                    Return False
                End If
            End If
        End With

        ' The base output folder must already exist; only a sub-folder from the pattern may be
        ' new.
        With txtGenFolder
            ' 生成フォルダ名の存在チェック
            If .Text.Trim() = String.Empty Then
                gMessagelist.Add("生成フォルダ名を指定してください。")
                .Focus()
                Return False
            Else
                ' 生成フォルダの存在チェックを行います。
                If My.Computer.FileSystem.DirectoryExists(.Text.Trim) = False Then
                    gMessagelist.Add("指定した生成フォルダが見つかりません。")
                    .Focus()
                    Return False
                End If
            End If
        End With

        ' All fields passed.
        Return True
    End Function

    ''' <summary>
    ''' 画面の項目値を保存するプロシージャ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveProfile()
        ' Called after validation, so only values that passed CheckItem are stored.
        Try
            My.Settings.frmtxtProject = txtProject.Text
            My.Settings.frmtxtAsm = txtAsm.Text
            My.Settings.frmtxtnamespace = txtNameSpace.Text
            My.Settings.frmtxtgenFolder = txtGenFolder.Text
            My.Settings.frmCmbCode = cmbCode.Text
            ' Any failure while saving is ignored, so the run continues with the values simply not
            ' remembered.
            My.Settings.Save()

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 画面の既定値をロードするプロシージャ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LoadProfile()
        ' Restoring is best effort; a failure leaves the remaining fields as they were and still
        ' applies the folder default below.
        Try
            txtProject.Text = My.Settings.frmtxtProject
            ' The project is applied before the assembly and namespace are restored, so the saved
            ' values overwrite the ones projectNameChanged derives from the project.
            If txtProject.Text.Trim() <> String.Empty Then
                ' プロジェクト ファイルの内容を反映します。
                projectNameChanged()
            End If
            txtAsm.Text = My.Settings.frmtxtAsm
            txtNameSpace.Text = My.Settings.frmtxtnamespace
            txtGenFolder.Text = My.Settings.frmtxtgenFolder
            cmbCode.Text = My.Settings.frmCmbCode

        Catch ex As Exception
        End Try

        ' 生成先ディレクトリの既定値 - マイドキュメント
        If txtGenFolder.Text.Trim() = String.Empty Then
            ' Used on first start or after a failed load, when no folder was saved.
            txtGenFolder.Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
    End Sub

    ''' <summary>「・・・」クリックイベント</summary>
    ''' <remarks></remarks>
    Private Sub btnGenFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGenFolder.Click

        Dim ofd As New System.Windows.Forms.FolderBrowserDialog

        ' ShowDialog is given no owner here, unlike the file dialogs.
        ofd.Description = "生成フォルダを指定してください。"
        ofd.RootFolder = System.Environment.SpecialFolder.MyComputer
        'はじめのフォルダを指定する
        'アイテムがないとエラーになるので、
        'デフォルトで指定されているフォルダを指定
        ofd.SelectedPath = txtGenFolder.Text

        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'OKボタンがクリックされたとき、選択されたフォルダを表示
            txtGenFolder.Text = ofd.SelectedPath
        End If

        ' The folder dialog is disposed explicitly once its result has been read.
        ofd.Dispose()

    End Sub

    ''' <summary>「・・・」クリックイベント</summary>
    ''' <remarks></remarks>
    Private Sub btnProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProject.Click

        ' OpenFileDialog コントロールを生成します。
        Dim ofd As New System.Windows.Forms.OpenFileDialog()
        ofd.FileName = txtProject.Text
        ofd.Filter = _
            "VBプロジェクト ファイル (*.vbproj)|*.vbproj|" & _
            "すべてのファイル (*.*)|*.*"

        ' フォームを表示します。
        If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Picking a project immediately fills the namespace and assembly from it.
            txtProject.Text = ofd.FileName
            ' プロジェクト ファイルの内容を反映します。
            projectNameChanged()
        End If

    End Sub

    ''' <summary>プロジェクトファイルの内容を反映するプロシージャ</summary>
    ''' <remarks></remarks>
    Public Sub projectNameChanged()

        ' Clearing the messages first means the box below shows only problems from this lookup;
        ' clearing gProjectPathName forces CheckItem to read the project again if this lookup
        ' fails.
        gMessagelist.Clear()
        gmemberList.Clear()
        gProjectPathName = String.Empty

        ' Emptying the project field stops here after the clearing, which leaves no member list.
        If txtProject.Text.Trim() = String.Empty Then
            ' プロジェクト ファイル名に何も入力されていない場合、以降の処理は行わず終了
            Exit Sub
        End If

        ' On success, the namespace becomes the project's root namespace and the assembly path is
        ' built as <project folder>\bin\Debug\<assembly name>.exe, replacing whatever the user had
        ' typed.
        If GetProjectMemberList(txtProject.Text, My.Settings.doSort) = False Then
            MsgBox(GetMessageString(), gmessageStyle, Me.Text)
            txtProject.Focus()
            Exit Sub
        End If

        ' プロジェクトのメンバファイルが存在する
        ' ルートの名前空間と
        txtNameSpace.Text = grootname
        ' アセンブリ名とを取得し、画面に反映します。
        txtAsm.Text = gdir + "\bin\Debug\" + gassemblyname + ".exe"
    End Sub

    ''' <summary>
    ''' VBソース ファイルの読み込み及びコメントの取得を行うプロシージャ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AnalyzeSourceMain()

        ' 進捗表示バーの設定を行います。
        tssProgress.Maximum = gmemberList.Count * 2
        ' The bar spans both passes: each file counts once in step 1 and once in step 2.
        tssProgress.Value = 0
        tssProgress.Visible = True

        ' ソースファイルからイベントコメントまたはメソッドコメントを取得する処理を行うため、
        ' プロジェクトファイルに含まれ、解析対象となるソースファイルの数に2を乗じた数が
        ' 進捗表示の最大値です。
        For count As Integer = 1 To 2

            '' ソース解析処理本体です。
            For sourceCount As Integer = 0 To gmemberList.Count - 1
                ' Position after the files already done; with 5 files, the third file of step 2
                ' gives 5 * 1 + 2 + 1 = 8 out of 10.
                tssProgress.Value = gmemberList.Count * (count - 1) + sourceCount + 1
                DisplayStatusMessage("ソースを解析しています...ステップ " & count & " (" & (sourceCount + 1) & "/" & gmemberList.Count & ")...")

                ' 解析するVBファイルのフルパスを作成します。
                Dim targetFile As String = My.Computer.FileSystem.CombinePath(gdir, gmemberList(sourceCount))

                ' ソースを解析し、コメントを取得します。
                AnalyzeVBSourceFile(targetFile, cmbCode.Text.Trim(), gmemberList(sourceCount), count)
            Next sourceCount
            ' Runs once, after every file has been through step 1 and before step 2 starts.
            If count = 1 Then RemoveClassNoSource()

        Next count
        ' 進捗表示バーを非表示にします。
        tssProgress.Visible = False

    End Sub

    ''' <summary>ステータスバーにメッセージを表示するプロシージャ</summary>
    ''' <remarks></remarks>
    Public Sub DisplayStatusMessage(ByVal msg As String)
        ' Used on the UI thread during long synchronous steps, so without the refresh and DoEvents
        ' below the text would not repaint until the step ended.
        tssMsg.Text = msg
        ' A new main message always clears the sub message.
        tssMsg2.Text = String.Empty
        Me.Refresh()
        ' DoEvents also lets queued events run here, which the disabled controls keep from
        ' starting another run.
        Application.DoEvents()
    End Sub

    ''' <summary>バックグラウンドの処理でステータスバーにメッセージを表示するプロシージャ</summary>
    ''' <remarks></remarks>
    Public Shared Sub SendDisplayStatusMessage(ByVal bgWorker As BackgroundWorker, ByVal num As Integer, ByVal msg As String)
        ' ReportProgress marshals to the UI thread, where ProgressChanged reads num as either a
        ' position or a command code.
        bgWorker.ReportProgress(num, msg)
    End Sub

    ''' <summary>「項目クリア」クリックイベント</summary>
    ''' <remarks></remarks>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click

        ' Emptying the project also disables the encoding box through txtProject_TextChanged; the
        ' encoding text itself is kept.
        txtProject.Text = String.Empty
        txtNameSpace.Text = String.Empty
        txtAsm.Text = String.Empty
        ' The folder is reset to the same default LoadProfile uses.
        txtGenFolder.Text = Environment.GetFolderPath(Environment.SpecialFolder.Personal)

        ' Reset returns every user setting to its default, including the options from FrmOption,
        ' not only the saved field values.
        My.Settings.Reset()

    End Sub

    ''' <summary>プロジェクトの入力内容変更イベント</summary>
    ''' <remarks></remarks>
    Private Sub txtProject_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProject.TextChanged
        ' プロジェクト ファイル名の内容に応じてソースエンコードの入力機能のActivate状態を変更します。
        If txtProject.Text.Trim() = String.Empty Then
            ' Kept in step with the rule in SetControlsEnabled.
            cmbCode.Enabled = False
        Else
            cmbCode.Enabled = True
        End If
    End Sub

    '' バックグラウンドワーカーの処理を行うスレッドに渡す引数を定義します。
    Public Structure typGenDocArgs
        ''' <summary>
        ''' Same list as gClassList; the worker reads it from here rather than from the global.
        ''' </summary>
        Public classlist As List(Of ClsClassInfo)
        ''' <summary>
        ''' Total used for the progress bar maximum and the "n/total" text.
        ''' </summary>
        Public classnum As Integer
        ''' <summary>
        ''' Output folder after the sub-folder pattern has been applied.
        ''' </summary>
        Public folder As String
        ''' <summary>
        ''' True only when a project was analysed, so details taken from sources can be written.
        ''' </summary>
        Public dooutputdetail As Boolean
        Public dosort As Boolean
        ''' <summary>
        ''' Assembly file name without extension.
        ''' </summary>
        Public asmname As String
        ''' <summary>
        ''' Namespace text as typed, not trimmed.
        ''' </summary>
        Public nmspace As String
    End Structure

    ''' <summary>バックグラウンドの処理を行うスレッドを実行するイベント</summary>
    ''' <remarks></remarks>
    Private Sub BackgroundWorker1_DoWork( _
        ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' Runs on a pool thread, so everything it needs arrives through this argument and every
        ' screen update goes through ReportProgress.
        Dim argument As typGenDocArgs = CType(e.Argument, typGenDocArgs)

        ' Local start value; the recursive class walk keeps its own count starting from 0.
        Dim num As Integer = 0

        ' The Boolean result is not read; exceptions reach RunWorkerCompleted as e.Error, and
        ' cancellation is signalled through e.Cancel.
        Call GenerateExcelDocument(argument.classlist, _
                                   argument.classnum, _
                                   num, _
                                   argument.folder, _
                                   argument.dooutputdetail, _
                                   argument.dosort, _
                                   BackgroundWorker1, _
                                   e, _
                                   argument.asmname, _
                                   argument.nmspace)

    End Sub

    ''' <summary>バックグラウンドワーカー側からステータスバーへメッセージ、プログレスバーの状態などを設定するイベント</summary>
    ''' <remarks></remarks>
    Private Sub BackgroundWorker1_ProgressChanged( _
        ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        ' The "percentage" carries a command code: positive values are progress positions, and -1
        ' to -4 are the commands handled below.
        Dim flg As Integer = e.ProgressPercentage

        If flg > 0 Then
            ' The value is the running document number, which stays within the maximum of classnum
            ' set before the worker started.
            tssProgress.Value = e.ProgressPercentage
            ' A position report without text leaves the current message in place.
            If e.UserState IsNot Nothing Then
                tssMsg.Text = e.UserState.ToString()
                tssMsg2.Text = String.Empty
            End If
        Else
            ' A value of 0 matches no case and changes nothing except the refresh below.
            Select Case flg
                Case -1
                    ' サブメッセージを設定します。
                    If e.UserState IsNot Nothing Then
                        tssMsg2.Text = e.UserState.ToString()
                    End If
                ' Goes through DisplayStatusMessage, so it also clears the sub message.
                Case -2
                    ' メインメッセージを設定します。
                    If e.UserState IsNot Nothing Then
                        DisplayStatusMessage(e.UserState.ToString())
                    End If
                ' Sent just before the per-class documents start, after the class-list document.
                Case -3
                    tssProgress.Value = 0
                    tssProgress.Visible = True
                Case -4
                    tssProgress.Visible = False
            End Select
        End If

        Me.Refresh()
        Application.DoEvents()

    End Sub

    ''' <summary>バックグラウンドの処理を行うスレッドが終了したときに実行されるイベント</summary>
    ''' <remarks></remarks>
    Private Sub BackgroundWorker1_RunWorkerCompleted( _
        ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' Runs on the UI thread after DoWork ends, whether it returned normally, was cancelled, or
        ' threw.
        Dim msg As String = String.Empty
        ' Only a normal end with no collected messages counts as success; only success allows the
        ' automatic close.
        Dim hasSucceeded As Boolean = False

        ' An exception thrown on the worker thread arrives here rather than at the point where it
        ' was thrown.
        If e.Error IsNot Nothing Then
            '' 処理中にエラーが発生した場合
            msg = "クラス仕様書生成処理で例外が発生しました"
            gmessageStyle = MsgBoxStyle.Critical
            gMessagelist.Add(msg)
            gMessagelist.Add(e.Error.Message.ToString())
        ElseIf e.Cancelled Then
            ' 処理中に中断された場合
            msg = "クラス仕様書生成処理を中断しました。"
        Else
            ' Messages added during generation turn a finished run into a finished-with-messages
            ' run, shown with the current icon.
            If gMessagelist.Count = 0 Then
                ' エラーが発生しなかった場合
                msg = "クラス仕様書を生成しました。"
                hasSucceeded = True
            Else
                msg = "クラス仕様書の生成処理を終了しました。"
            End If

        End If

        ' メイン メッセージにメッセージを設定します。
        DisplayStatusMessage(msg)
        If gMessagelist.Count > 0 Then
            ' Shown after the status bar update, so the final message is visible behind the box.
            MsgBox(GetMessageString(), gmessageStyle, Me.Text)
        End If

        ' This also turns the Cancel button off again.
        SetControlsEnabled(True)

        tssProgress.Visible = False

        If chkAutoClose.Checked = True And hasSucceeded = True Then
            ' This handler can run inside the Application.DoEvents of a progress report, and Mono
            ' loses the exit of a main form closed there, so a timer closes it from the message loop.
            Dim closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, AddressOf CloseAfterRun
            closer.Start()
        End If

    End Sub

    ''' <summary>生成後に本画面を閉じるタイマーのイベント</summary>
    Private Sub CloseAfterRun(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Disposing the timer first stops it, so Tick cannot fire a second time.
        DirectCast(sender, Timer).Dispose()
        Me.Close()
    End Sub

    ''' <summary>Formのクローズ時にバックグラウンドワーカーの稼働状況を調べ、
    ''' 稼働中の場合は中断要求をかけ、処理中の状態で残らないようにします。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FrmMain_FormClosing( _
        ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closing is blocked whenever the worker is busy, even when the user agrees to stop, so
        ' the form has to be closed again after the worker ends.
        If BackgroundWorker1.IsBusy = True Then
            Dim msg As String = String.Empty
            If MsgBox("ドキュメント生成処理を中断しますか?", _
                MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then
                ' IsBusy is checked again because the worker may finish while the modal question
                ' is open.
                If BackgroundWorker1.IsBusy = True Then
                    ' Cancellation is only a request; the worker stops at its next check between
                    ' documents.
                    BackgroundWorker1.CancelAsync()
                    msg = "生成処理を中断します。"
                Else
                    msg = "生成処理を中断する前にドキュメント生成処理が完了しました。"
                End If
            Else
                If BackgroundWorker1.IsBusy = True Then
                    ' Answering No while the worker finished during the question leaves msg empty,
                    ' which clears the sub message.
                    msg = "生成処理中のため、画面を閉じることができません。"
                End If
            End If
            tssMsg2.Text = msg
            Me.Refresh()

            ' Cancelling the close keeps the form and the worker's completion handler alive.
            e.Cancel = True
        End If

    End Sub

    ''' <summary>「中断」クリックイベント</summary>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Disabled at once so repeated clicks cannot send more requests; SetControlsEnabled keeps
        ' it off after the run.
        btnCancel.Enabled = False
        ' The worker sees the request through CancellationPending between documents and then sets
        ' e.Cancel.
        BackgroundWorker1.CancelAsync()
    End Sub

    ''' <summary>「オプション」クリックイベント</summary>
    ''' <remarks></remarks>
    Private Sub btnOption_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOption.Click
        Dim opt As New FrmOption
        ' Options are stored in My.Settings and read again by the next run.
        opt.ShowDialog()
        ' Forms shown with ShowDialog are not disposed on close, so it is disposed here.
        opt.Dispose()

    End Sub

End Class
