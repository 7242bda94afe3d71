''' <summary>One test for each job of ../shared/JOBS.md, through the program's own code.</summary>
Public Class JobTests

    <Fact>
    Public Sub J1_StartRestoresTheSavedProfile()
        ' Fresh resets the settings to their defaults and points the two template settings at the
        ' workbooks in the test folder. It also clears the program's global lists and returns a
        ' new empty temporary folder, so each test starts from the same state.
        Dim folder As String = Fresh()
        ' ForgetSavedSettings deletes the settings folders that the test host saved and reloads
        ' them, so the values assigned below are the only ones stored, as on a first start.
        ForgetSavedSettings()
        Settings.frmtxtProject = SampleProject
        Settings.frmtxtAsm = Path.Combine(folder, "Other.exe")
        Settings.frmtxtnamespace = "Sample.Other"
        Settings.frmtxtgenFolder = folder
        Settings.frmCmbCode = "shift-jis"
        ' Saving and then reloading makes the form read these values back from storage, not from
        ' the settings object in memory.
        Settings.Save()
        Settings.Reload()
        ' The options, never assigned on a first start, keep their defaults through the save.
        Assert.Equal("HpDoc_%", Settings.genSubFolder)
        ' ShowMain shows the form and pumps one round of messages, so the form's load handling has
        ' filled the boxes from the settings before the asserts read them.
        Using frm As FrmMain = ShowMain()
            Assert.Equal(SampleProject, frm.txtProject.Text)
            Assert.Equal(Path.Combine(folder, "Other.exe"), frm.txtAsm.Text)
            Assert.Equal("Sample.Other", frm.txtNameSpace.Text)
            Assert.Equal(folder, frm.txtGenFolder.Text)
            Assert.Equal("shift-jis", frm.cmbCode.Text)
            ' The encoding box is enabled because a project path is set; J2 shows it disabled
            ' again once the project text is emptied.
            Assert.True(frm.cmbCode.Enabled)
            Assert.Equal(16, frm.Icon.Width)
        End Using
        ' Starting with a saved project also reads that project's member list, in name order.
        Assert.Equal({"Calculator.vb", "Common.vb", "Form1.vb"}, gmemberList)
        Assert.Contains("Handles", gVbKeywordList)
    End Sub

    <Fact>
    Public Sub J2_ProjectFileFillsNamespaceAndAssembly()
        Fresh()
        Using frm As FrmMain = ShowMain()
            frm.txtProject.Text = SampleProject
            ' projectNameChanged is called after each path so the project is read at that point.
            ' The namespace, the startup object and the member lists then come from Sample.vbproj,
            ' and the assembly path is the project folder plus bin\Debug plus the assembly name.
            frm.projectNameChanged()
            Assert.Equal("Sample", frm.txtNameSpace.Text)
            Assert.Equal(SampleDir & "\bin\Debug\Sample.exe", frm.txtAsm.Text)
            Assert.True(frm.cmbCode.Enabled)
            Assert.Equal("Sample.Form1", gstartup)
            Assert.Equal({"Calculator.vb", "Common.vb", "Form1.vb"}, gmemberList)
            ' gformList keeps only the file marked as a form, while gmemberList keeps every
            ' compiled source.
            Assert.Equal({"Form1.vb"}, gformList)
            ' DialogWatcher checks the open forms every 50 ms, records each message box text once
            ' and closes the box with OK, so the modal box raised for the missing project does not
            ' block the test.
            Using watcher As New DialogWatcher()
                frm.txtProject.Text = Path.Combine(SampleDir, "Missing.vbproj")
                frm.projectNameChanged()
                ' Assert.Single also proves that exactly one box appeared; the text ends with a CR
                ' LF.
                Assert.Equal("指定したプロジェクトファイルが見つかりません。" & vbCrLf, Assert.Single(watcher.Messages))
            End Using
            ' Emptying the project box disables the encoding choice without a further call to
            ' projectNameChanged.
            frm.txtProject.Text = String.Empty
            Assert.False(frm.cmbCode.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub J3_GenerateWithoutAssemblyShowsItsMessage()
        Dim folder As String = Fresh()
        Using frm As FrmMain = ShowMain(), watcher As New DialogWatcher()
            ' With no assembly name, the click must stop before any work: it shows one message,
            ' moves the focus to the assembly box and leaves the button enabled.
            frm.txtAsm.Text = String.Empty
            frm.txtGenFolder.Text = folder
            frm.btnGen.PerformClick()
            Assert.Equal("アセンブリファイル名を指定してください。" & vbCrLf, Assert.Single(watcher.Messages))
            Assert.Same(frm.txtAsm, frm.ActiveControl)
            Assert.True(frm.btnGen.Enabled)
            Assert.False(frm.cmbCode.Enabled)
        End Using
        ' The check fails before anything is written, so the folder from Fresh stays empty.
        Assert.Empty(Directory.GetFileSystemEntries(folder))
    End Sub

    <Fact>
    Public Sub J4_ClassListWorkbookListsTheClasses()
        Dim folder As String = Fresh()
        ' LoadSample loads the sample assembly, numbers its classes and reads its XML comments.
        ' This fills gClassList and gNamespace without any project, so no source analysis takes
        ' part.
        LoadSample()
        Assert.True(GenerateExcelClassListDocumentFile(folder, "Sample", "Sample", False))
        ' SavedBook parses the saved SpreadsheetML; Text finds a sheet-level named range and reads
        ' the cell at the given row and column offset from it.
        Dim book As New SavedBook(Path.Combine(folder, "Sample_クラス仕様書.xls"))
        Assert.Equal("Sample", book.Text("目次", "Assembly"))
        Assert.Equal("Sample", book.Text("目次", "NameSpace"))
        ' Offsets 1 to 3 are the rows under each named header cell; without source files the
        ' classes come in name order.
        Assert.Equal({"1", "2", "3"}, {1, 2, 3}.Select(Function(i) book.Text("目次", "No", i)))
        Assert.Equal({"Calculator", "Form1", "MdlUtil"}, {1, 2, 3}.Select(Function(i) book.Text("目次", "Name", i)))
        ' A class name links to that class's own workbook, whose file name carries the class
        ' number in parentheses; for example, row 2 links to A1 of the 目次 sheet in (2)Form1.xls.
        Assert.Equal("(2)Form1.xls#目次!A1", book.Link("目次", "Name", 2))
        ' Nothing means the cell has no data: the third class has no attributes text.
        Assert.Equal({"Public", "Public", Nothing}, {1, 2, 3}.Select(Function(i) book.Text("目次", "Attributes", i)))
        Assert.Equal({"Object", "Form", "Object"}, {1, 2, 3}.Select(Function(i) book.Text("目次", "BaseClass", i)))
        Assert.Equal("The main window of the sample.", book.Text("目次", "Summary", 2))
        ' Without a project there is no hierarchy drawing: its rows are gone.
        Assert.Null(book.Position("目次", "Chierarchy"))
    End Sub

    <Fact>
    Public Sub J5_ClassWorkbooksDescribeClassesAndMethods()
        Dim folder As String = Fresh()
        LoadSample()
        ' RunWorkerAsync is never called, so the generation runs on the test thread; the worker
        ' and the event args only fill the parameters.
        Dim worker As New BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
        Assert.True(GenerateExcelClassDocumentFile(folder, 1, gClassList, False, True, worker, New DoWorkEventArgs(Nothing), 0))
        ' A second call gives the nested classes of the first class their own workbooks, numbered
        ' under it as (1.1).
        Assert.True(GenerateExcelClassDocumentFile(folder, 1, gClassList(0).subClassList, False, True, worker, New DoWorkEventArgs(Nothing), 0))

        Dim book As New SavedBook(Path.Combine(folder, "(1)Calculator.xls"))
        ' After the index sheet, each method gets one numbered sheet: Calculator has five methods,
        ' so there are sheets 1 to 5.
        Assert.Equal({"目次", "1", "2", "3", "4", "5"}, book.SheetNames)
        Assert.Equal("Calculator", book.Text("目次", "CName"))
        Assert.Equal("Sample.Calculator", book.Text("目次", "Cfullname"))
        Assert.Equal("First remark line." & vbLf & "Second remark line.", book.Text("目次", "CRemarks"))
        Assert.Equal({"LastResult", "Title", "_Title"}, {1, 2, 3}.Select(Function(i) book.Text("目次", "CFName", i)))
        ' Overloads are told apart by a bracketed index, so the three Add methods become Add[1] to
        ' Add[3], and the constructor appears as .ctor.
        Assert.Equal({".ctor", "Add[1]", "Add[2]", "Add[3]", "DoubleIt"}, {1, 2, 3, 4, 5}.Select(Function(i) book.Text("目次", "CMName", i)))
        ' A method link points inside the same workbook, at that method's sheet, with the numeric
        ' sheet name quoted as '5'.
        Assert.Equal("(1)Calculator.xls#'5'!A1", book.Link("目次", "CMName", 5))
        Assert.Equal("(1.1)Part.xls#目次!A1", book.Link("目次", "CCName", 1))
        ' A null position means the named range for the event section is gone from the sheet.
        Assert.Null(book.Position("目次", "CENo"))

        Assert.Equal("DoubleIt(value)", book.Text("5", "MlongName"))
        Assert.Equal("Doubles a value in place.", book.Text("5", "MSummary"))
        ' A parameter row holds the passing mode, the name, the XML summary and the full CLR type
        ' name.
        Assert.Equal({"ByRef", "value", "The value to double.", "System.Int32"},
                     {"MFref", "MFName", "MFSummary", "MFtype"}.Select(Function(key) book.Text("5", key, 1)))
        Assert.Equal("The sum.", book.Text("2", "MreturnSummary"))

        Dim part As New SavedBook(Path.Combine(folder, "(1.1)Part.xls"))
        Assert.Equal("Sample.Calculator.Part", part.Text("目次", "Cfullname"))
        Assert.Equal({"Name", "Weight"}, {1, 2}.Select(Function(i) part.Text("目次", "CFName", i)))
        Assert.Equal("The name of the part.", part.Text("目次", "CFSummary", 1))
    End Sub

    <Fact>
    Public Sub J6_ProjectAnalysisFillsSourcesAndReferences()
        Dim folder As String = Fresh()
        Using frm As FrmMain = ShowMain()
            frm.txtProject.Text = SampleProject
            frm.projectNameChanged()
            frm.txtGenFolder.Text = folder
            ' Generate clicks the button and pumps messages until the worker is idle and the
            ' button is enabled again, waiting at most two minutes, so the asserts see finished
            ' files.
            Generate(frm)
            Assert.Equal("クラス仕様書を生成しました。", frm.tssMsg.Text)
        End Using
        ' The whole run, project included, writes into the HpDoc_Sample subfolder of the chosen
        ' folder.
        Dim output As String = Path.Combine(folder, "HpDoc_Sample")
        Dim list As New SavedBook(Path.Combine(output, "Sample_クラス仕様書.xls"))
        ' Sorted by source file: Common.vb holds MdlUtil.
        Assert.Equal({"Calculator", "MdlUtil", "Form1"}, {1, 2, 3}.Select(Function(i) list.Text("目次", "Name", i)))
        Assert.Equal({"Calculator.vb", "Common.vb", "Form1.vb"}, {1, 2, 3}.Select(Function(i) list.Text("目次", "FileName", i)))
        ' Form1 is the project's startup object, Sample.Form1, so its row carries the mark.
        Assert.Equal("*", list.Text("目次", "StartUp", 3))
        ' The root, three classes and the calls Form1 and MdlUtil make.
        Assert.Equal({"Sample", "Calculator", "MdlUtil", "Form1", "", "", "", ""}, list.Shapes("目次").Select(Function(s) s.@Text))

        Dim form1 As New SavedBook(Path.Combine(output, "(3)Form1.xls"))
        ' Each event row pairs the handled event with the method that handles it.
        Assert.Equal({"btnRun.Click", "btnRun_Click"}, {"CEevent", "CEmethod"}.Select(Function(key) form1.Text("目次", key, 1)))
        Assert.Equal("(3)Form1.xls#'2'!A1", form1.Link("目次", "CEmethod", 1))
        ' The classes Form1 refers to are listed by full name, including the nested Part.
        Assert.Equal({"Sample.Calculator", "Sample.Calculator.Part", "Sample.MdlUtil"}, {1, 2, 3}.Select(Function(i) form1.Text("目次", "CRname", i)))
        Assert.Equal({"Private Sub btnRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRun.Click",
                      "    If clickCount > 1 Then", "        ShowTotal()", "    End If"},
                     {1, 4, 5, 6}.Select(Function(i) form1.Text("2", "Msource", i)))
        Assert.Equal({"Describe", "ShowTotal"}, {1, 2}.Select(Function(i) form1.Text("2", "MMmethod", i)))
        Assert.Equal("btnRun_Click", form1.Text("5", "MNmethod", 1))
        Assert.Equal("Shows the running total", form1.Text("目次", "CMSummary", 5))
        ' LastResult is reached through the type that WithResult returns.
        Assert.Equal({"Sample.Calculator", "LastResult"}, {"MRClass", "MRName"}.Select(Function(key) form1.Text("5", key, 2)))
        ' Form1_Load calls Add with three arguments: that overload alone.
        Assert.Equal({"Form1_Load", "Calculator.Add[3]", ""}, form1.Shapes("3").Select(Function(s) s.@Text))
        ' The drawing for btnRun_Click has the method, its four callees and one empty-text shape
        ' for each call.
        Assert.Equal({"btnRun_Click", "MdlUtil.Describe", "ShowTotal", "MdlUtil.Swap", "MdlUtil.WithResult", "", "", "", ""}, form1.Shapes("2").Select(Function(s) s.@Text))

        ' MdlUtil has no fields: that section is gone and the matrix title reaches the methods.
        Dim util As New SavedBook(Path.Combine(output, "(2)MdlUtil.xls"))
        ' Position returns Nothing when no named range has that name, so a null here proves that
        ' the fields section was removed.
        Assert.Null(util.Position("目次", "CFNo"))
        ' A column offset walks along the row, where the referring methods appear as Class.Method.
        Assert.Equal({"Form1.btnRun_Click", "Form1.ShowTotal"}, {0, 1}.Select(Function(i) util.Text("目次", "Creference", 0, i)))
        Assert.Equal({"○", Nothing, Nothing}, {1, 2, 3}.Select(Function(i) util.Text("目次", "CMreference", i)))
        ' The row with no reference mark gets the alarm character, "!" by default; J8 shows that
        ' character being changed.
        Assert.Equal({"", "", "!"}, {1, 2, 3}.Select(Function(i) util.Text("目次", "CMalarm", i)))
    End Sub

    <Fact>
    Public Sub J7_CancelStopsAfterTheCurrentItem()
        Dim folder As String = Fresh()
        Using frm As FrmMain = ShowMain()
            frm.txtAsm.Text = SampleAssembly
            frm.txtGenFolder.Text = folder
            ' The cancel click comes right after the start, before Generate begins to wait, so the
            ' worker is still on its first item.
            Generate(frm, Sub() frm.btnCancel.PerformClick())
            Assert.Equal("クラス仕様書生成処理を中断しました。", frm.tssMsg.Text)
            ' After a cancel, the progress bar is hidden again and the button can start a new run.
            Assert.False(frm.tssProgress.Visible)
            Assert.True(frm.btnGen.Enabled)
        End Using
        ' The run stops inside the first class at the latest.
        Assert.Empty(Directory.GetFiles(Path.Combine(folder, "HpDoc_Sample"), "(2)*"))
        Assert.Empty(Directory.GetFiles(Path.Combine(folder, "HpDoc_Sample"), "(3)*"))
    End Sub

    <Fact>
    Public Sub J8_OptionsAreSavedForTheNextRun()
        Fresh()
        ' The options form is shown without a dialog loop, so the test can drive its controls
        ' directly.
        Using opt As New FrmOption()
            opt.Show()
            Assert.True(opt.chkGenClassListDoc.Checked)
            opt.chkGenClassListDoc.Checked = False
            ' Unchecking the class list also disables its template box.
            Assert.False(opt.txtClassListTemplate.Enabled)
            opt.txtAlarmRefChar.Text = "*"
            opt.OK_Button.PerformClick()
            ' OK stores the values and closes the form, which disposes it.
            Assert.True(opt.IsDisposed)
        End Using
        ' Reloading from storage proves that OK wrote the values, not only the form.
        Settings.Reload()
        Assert.False(Settings.doGenClassListDoc)
        Assert.Equal("*", Settings.referenceAlarmChar)
        Using again As New FrmOption()
            again.Show()
            Assert.False(again.chkGenClassListDoc.Checked)
            Assert.Equal("*", again.txtAlarmRefChar.Text)
            ' btnDefault only resets the controls; Cancel then discards them, so the stored
            ' setting stays False.
            again.btnDefault.PerformClick()
            Assert.True(again.chkGenClassListDoc.Checked)
            Assert.Equal("!", again.txtAlarmRefChar.Text)
            again.Cancel_Button.PerformClick()
        End Using
        Assert.False(Settings.doGenClassListDoc)
    End Sub

    <Fact>
    Public Sub J9_ClearEmptiesFieldsAndResetsSettings()
        Fresh()
        Settings.frmtxtAsm = SampleAssembly
        ' The stored assembly path is what the form shows when it starts.
        Settings.Save()
        Using frm As FrmMain = ShowMain()
            Assert.Equal(SampleAssembly, frm.txtAsm.Text)
            frm.btnClear.PerformClick()
            ' Clear empties the three boxes and sets the output folder to the user's personal
            ' documents folder.
            Assert.Equal({"", "", ""}, {frm.txtProject.Text, frm.txtNameSpace.Text, frm.txtAsm.Text})
            Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.Personal), frm.txtGenFolder.Text)
        End Using
        ' Reloading shows that Clear also stored the empty assembly path.
        Settings.Reload()
        Assert.Equal(String.Empty, Settings.frmtxtAsm)
    End Sub

End Class
