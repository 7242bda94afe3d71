''' <summary>The rules, branches and error paths that the jobs rest on.</summary>
Public Class RuleTests

    <Fact>
    Public Sub TypeNamesAreShortenedAndMatchedAgainstVbNames()
        ' GetLastWord drops namespaces and the generic arity marker and writes type arguments in
        ' brackets, so System.Collections.Generic.List`1[App.Foo] becomes List[Foo]. An empty
        ' input gives an empty result.
        Assert.Equal("List[Foo]", GetLastWord("System.Collections.Generic.List`1[App.Foo]"))
        Assert.Equal("String[]", GetLastWord("System.String[]"))
        Assert.Equal(String.Empty, GetLastWord(String.Empty))
        ' isTypeEqual compares a CLR name with a VB-style name: List`1[System.String] matches
        ' List[String] and Int32[] matches Integer[], but Int32 does not match Long.
        Assert.True(isTypeEqual("System.Collections.Generic.List`1[System.String]", "List[String]"))
        Assert.True(isTypeEqual("System.Int32[]", "Integer[]"))
        Assert.False(isTypeEqual("System.Int32", "Long"))
    End Sub

    <Fact>
    Public Sub XmlCommentsLandOnTheirMembers()
        Fresh()
        ' The summaries below come from the sample's XML comment file, which LoadSample reads
        ' beside the assembly.
        LoadSample()
        Dim calc As ClsClassInfo = FindClass("Sample.Calculator")
        Assert.Equal("Adds numbers.", calc.summary)
        Assert.Equal("First remark line." & vbLf & "Second remark line.", calc.remarks)
        Dim part As ClsClassInfo = Assert.Single(calc.subClassList)
        Assert.Equal("A part of a calculator.", part.summary)
        Assert.Equal("The name of the part.", part.fieldList.Find(Function(f) f.name = "Name").summary)
        Assert.Equal("Creates a calculator.", FindMethod(calc, ".ctor").summary)
        Assert.Equal({"Adds two integers.", "Adds two doubles.", "Adds three integers."},
                     {"Add[1]", "Add[2]", "Add[3]"}.Select(Function(name) FindMethod(calc, name).summary))
        Assert.Equal("The sum.", FindMethod(calc, "Add[1]").returnSummary)
        Assert.Equal("The first integer.", FindMethod(calc, "Add[1]").paramList(0).summary)
        Dim doubleIt As ClsMethodInfo = FindMethod(calc, "DoubleIt")
        ' A ByRef parameter is flagged with isRef.
        Assert.True(doubleIt.paramList(0).isRef)
        Assert.Equal("The value to double.", doubleIt.paramList(0).summary)
        Assert.Equal("The last result.", calc.fieldList.Find(Function(f) f.name = "LastResult").summary)
        Dim title As ClsFieldInfo = calc.fieldList.Find(Function(f) f.name = "Title")
        ' A field keeps its summary and its remarks apart.
        Assert.Equal({"The title of the calculator.", "Shown nowhere."}, {title.summary, title.remarks})
        Assert.Equal("Swaps two values.", FindMethod(FindClass("Sample.MdlUtil"), "Swap").summary)
    End Sub

    <Fact>
    Public Sub XmlCommentFileIsOptionalAndABrokenOneIsReported()
        Dim folder As String = Fresh()
        LoadSample()
        ' The list is cleared after loading, so only the messages of the calls below are counted.
        gMessagelist.Clear()
        Dim elsewhere As String = Path.Combine(folder, "Sample.exe")
        ' No Sample.xml sits beside this path, and the missing file adds no message.
        LoadXmlFile(elsewhere, "Sample")
        Assert.Empty(gMessagelist)
        ' A truncated comment file is written where the next call will look for it.
        File.WriteAllText(Path.Combine(folder, "Sample.xml"), "<doc><members>")
        LoadXmlFile(elsewhere, "Sample")
        ' The broken file records a message, but the comments loaded earlier stay on their class.
        Assert.Equal("XMLコメントファイルの解析で例外が発生しました。", gMessagelist(0))
        Assert.Equal("Adds numbers.", FindClass("Sample.Calculator").summary)
    End Sub

    <Fact>
    Public Sub ProjectFileMembersAndStartupObject()
        Dim folder As String = Fresh()
        Dim project As String = Path.Combine(folder, "App.vbproj")
        File.WriteAllText(project,
            "<Project><PropertyGroup><RootNamespace>App</RootNamespace><AssemblyName>AppAsm</AssemblyName><StartupObject>App.Main</StartupObject></PropertyGroup><ItemGroup>" &
            "<Compile Include=""B.vb"" /><Compile Include=""A.vb""><SubType>Form</SubType></Compile>" &
            "<Compile Include=""A.Designer.vb""><DependentUpon>A.vb</DependentUpon></Compile>" &
            "<Compile Include=""Gen.vb""><AutoGen>True</AutoGen></Compile><Compile Include=""My Project\Settings.Designer.vb"" />" &
            "</ItemGroup></Project>")
        Assert.True(GetProjectMemberList(project, True))
        Assert.Equal({"A.vb", "B.vb"}, gmemberList)
        ' The root namespace, the assembly name and the startup object are read from the
        ' PropertyGroup.
        Assert.Equal({"App", "AppAsm", "App.Main"}, {grootname, gassemblyname, gstartup})
        Settings.doAnalyzeAutoGen = True
        Assert.True(GetProjectMemberList(project, True))
        Assert.Equal({"A.vb", "B.vb", "Gen.vb"}, gmemberList)
        File.WriteAllText(project, "<Project><ItemGroup><Compile Include=""My Project\A.vb"" /></ItemGroup></Project>")
        ' The only file lies under My Project, so no member is left: the call returns False and
        ' adds the message.
        Assert.False(GetProjectMemberList(project, True))
        Assert.Equal("プロジェクトメンバファイルが1件も見つかりませんでした。", gMessagelist.Last())
    End Sub

    <Fact>
    Public Sub SourceIsReadInTheChosenEncoding()
        Dim folder As String = Fresh()
        LoadSample()
        Dim source As String = Path.Combine(folder, "Form1.vb")
        ' The file is written in Shift-JIS, so the Japanese comment reads correctly only when it
        ' is read in that encoding.
        File.WriteAllText(source, "Public Class Form1" & vbCrLf & "    ' 押した回数" & vbCrLf & "    Private clickCount As Integer" & vbCrLf & "End Class" & vbCrLf,
                          System.Text.Encoding.GetEncoding("shift-jis"))
        Assert.True(AnalyzeVBSourceFile(source, "shift-jis", "Form1.vb", 1))
        Dim form1 As ClsClassInfo = FindClass("Sample.Form1")
        ' The comment line right above the field becomes the field's summary.
        Assert.Equal("押した回数", form1.fieldList.Find(Function(f) f.name = "clickCount").summary)
        Assert.Equal("Form1.vb", form1.sourceFile)
    End Sub

    <Fact>
    Public Sub TypeMissingFromTheAssemblyIsReportedOnceAndTheFileStillAnalysed()
        Dim folder As String = Fresh()
        LoadSample()
        Dim source As String = Path.Combine(folder, "Extra.vb")
        ' The Extra class under namespace My is not in the assembly, while Form1's ShowTotal body
        ' uses the field clickCount.
        File.WriteAllLines(source, {"Namespace My", "    Class Extra", "    End Class", "End Namespace",
                                    "Public Class Form1", "    Private Sub ShowTotal()", "        clickCount = 0", "    End Sub", "End Class"})
        For pass As Integer = 1 To 2
            ' Both passes run over the same file.
            Assert.True(AnalyzeVBSourceFile(source, "utf-8", "Extra.vb", pass))
        Next
        ' Across the two passes, the missing class is reported only once, under the file name and
        ' its full name below the root namespace.
        Assert.Equal({"Extra.vb[1] クラス(Sample.My.Extra)が見つかりませんでした。"}, gMessagelist)
        Dim showTotal As ClsMethodInfo = FindMethod(FindClass("Sample.Form1"), "ShowTotal")
        ' The file is still analysed: ShowTotal's use of clickCount is recorded.
        Assert.Equal("clickCount", Assert.Single(showTotal.callfieldlist).name)
    End Sub

    <Fact>
    Public Sub ClassesWithoutSourceAreDropped()
        Dim folder As String = Fresh()
        LoadSample()
        For Each name As String In {"Calculator.vb", "Form1.vb"}
            File.Copy(Path.Combine(SampleDir, name), Path.Combine(folder, name))
        Next
        Dim project As String = Path.Combine(folder, "Part.vbproj")
        ' Only two of the three sample sources are copied and listed, and Common.vb is left out.
        File.WriteAllText(project, "<Project><ItemGroup><Compile Include=""Form1.vb"" /><Compile Include=""Calculator.vb"" /></ItemGroup></Project>")
        Assert.True(GetProjectMemberList(project, True))
        Using frm As FrmMain = ShowMain()
            ' Source analysis drops MdlUtil, whose file is not in the project, while the nested
            ' Part stays with Calculator.
            frm.AnalyzeSourceMain()
        End Using
        Assert.Equal({"Sample.Calculator", "Sample.Form1"}, gClassList.Select(Function(c) c.fullName))
        Assert.Single(gClassList(0).subClassList)
    End Sub

    <Fact>
    Public Sub OptionsRefuseAnEmptyRunAndAnUnfilledCrossReference()
        Fresh()
        Using opt As New FrmOption(), watcher As New DialogWatcher()
            opt.Show()
            opt.chkGenClassListDoc.Checked = False
            opt.chkGenClassSpecDoc.Checked = False
            ' With neither document chosen, OK is refused with a message.
            opt.OK_Button.PerformClick()
            opt.chkGenClassSpecDoc.Checked = True
            opt.chkGenClassVer.Checked = False
            opt.chkGenClassMethod.Checked = False
            ' A class document without fields or methods cannot hold the cross reference, so OK is
            ' refused again and the form stays open.
            opt.OK_Button.PerformClick()
            Assert.Equal({"クラス一覧表かクラス仕様書のどちらかは出力する必要があります。",
                          "クラス変数とメソッドを出力しない設定のため、クロスリファレンスを出力できません。"}, watcher.Messages)
            Assert.False(opt.IsDisposed)
        End Using
        ' Neither click stored anything, so the defaults remain.
        Assert.True(Settings.doGenClassListDoc)
        Assert.True(Settings.DoGenClassVer)
    End Sub

    <Fact>
    Public Sub ClosingWhileBusyIsRefusedAndAutoCloseFollowsACleanRun()
        Dim folder As String = Fresh()
        ' The watcher answers No to the question raised by closing.
        Using frm As FrmMain = ShowMain(), watcher As New DialogWatcher(DialogResult.No)
            frm.txtAsm.Text = SampleAssembly
            frm.txtGenFolder.Text = folder
            ' Closing during the run asks whether to stop; answering No keeps the form, and the
            ' run finishes normally.
            Generate(frm, Sub() frm.Close())
            Assert.Equal({"ドキュメント生成処理を中断しますか?"}, watcher.Messages)
            Assert.False(frm.IsDisposed)
            Assert.Equal("クラス仕様書を生成しました。", frm.tssMsg.Text)
            frm.chkAutoClose.Checked = True
            ' With auto close checked, a clean run closes the form by itself; the loop below waits
            ' up to ten seconds for that.
            Generate(frm)
            Dim limit As DateTime = DateTime.Now.AddSeconds(10)
            While Not frm.IsDisposed AndAlso DateTime.Now < limit
                Application.DoEvents()
                Thread.Sleep(5)
            End While
            Assert.True(frm.IsDisposed)
        End Using
    End Sub

End Class
