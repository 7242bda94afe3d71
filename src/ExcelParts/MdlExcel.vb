' Produces Excel documentation workbooks through Excel automation: a class list workbook, and one
' workbook per class with an index sheet and one sheet per method. Each generator copies a
' template file, opens the copy in its own Excel instance, fills cells found by named ranges,
' saves, and in a Finally block closes and releases the workbook, the Workbooks collection and the
' application. List sections grow by copying a template row with InsertRows before rows are
' written at Offset(n + 1), and unused sections are removed with DeleteRows or Deletecols. Cells
' link to other class files and to method sheets named by 1-based method number, and call trees
' are drawn as rectangles joined by connectors. Data comes from gClassList and My.Settings, and
' errors are reported through gMessagelist and gmessageStyle.
Namespace ExcelParts
Module MdlExcel
    'ドキュメントファイル作成処理
    Public Function GenerateExcelClassListDocumentFile(ByVal genfolder As String, ByVal name As String, ByVal nmspace As String, ByVal dooutputdetail As Boolean) As Boolean
        ' Builds the class list workbook: the list template is copied into genfolder, the copy is
        ' opened, GenerateClassListSheet fills it, and it is saved in place, so the template
        ' itself is never changed.
        Dim genClassListDocFileName As String
        Dim tplName As String
        Dim genName As String
        Dim xlapp As Excel.Application
        Dim xlbook As Excel.Workbook
        Dim xlbooks As Excel.Workbooks

        ' The function returns True unless the template is missing, the copy fails, or Excel or the
        ' sheet build throws. Each of these adds lines to gMessagelist for the caller to show.
        GenerateExcelClassListDocumentFile = True
        Try
            'ドキュメントファイルを生成するフォルダが存在しない場合
            If My.Computer.FileSystem.DirectoryExists(genfolder) = False Then
                'フォルダを作成する
                My.Computer.FileSystem.CreateDirectory(genfolder)

            End If
            'ドキュメントファイル名を取得する()
            genClassListDocFileName = My.Settings.genClassListDocFileName.Replace("%", name)
            ' The template is looked up in the folder of the running executable, not in genfolder.
            tplName = My.Computer.FileSystem.CombinePath(System.Windows.Forms.Application.StartupPath, _
                                                         My.Settings.tplClassListFile)
            ' genName is genfolder plus the file name from the settings pattern with each %
            ' replaced by name, so for example %_list.xls with App gives App_list.xls.
            genName = My.Computer.FileSystem.CombinePath(genfolder, genClassListDocFileName)
            'テンプレートファイルの存在チェック
            If My.Computer.FileSystem.FileExists(tplName) = False Then
                'テンプレートクラス一覧表ファイルが存在しない場合、メッセージを出して抜ける
                gMessagelist.Add("ドキュメントテンプレートファイルが見つかりませんでした。")
                gMessagelist.Add(tplName)
                gmessageStyle = MsgBoxStyle.Critical
                GenerateExcelClassListDocumentFile = False
                Exit Function
            End If
            'ドキュメントテンプレートファイルをコピーする
            Try
                ' The third argument overwrites an existing file of the same name, so a rerun
                ' replaces the previous document instead of failing.
                My.Computer.FileSystem.CopyFile(tplName, genName, True)
            Catch ex As Exception
                gMessagelist.Add("ドキュメントテンプレートファイルの複製処理で例外が発生しました。")
                gMessagelist.Add("コピー元:" & tplName)
                gMessagelist.Add("コピー先:" & genName)
                gMessagelist.Add(ex.Message.ToString)
                gmessageStyle = MsgBoxStyle.Critical

                GenerateExcelClassListDocumentFile = False
                Exit Function
            End Try

            'エクセル生成
            xlapp = New Excel.Application
            ' A separate Excel instance is started for each document, and its Workbooks collection
            ' is kept in its own variable so that it can be released explicitly in the Finally
            ' block.
            xlbooks = xlapp.Workbooks

            Try
                ' If Open throws, xlbook stays Nothing and the Finally block skips Close.
                xlbook = xlbooks.Open(genName)
                'クラス一覧表の生成
                GenerateExcelClassListDocumentFile = GenerateClassListSheet(xlbook, xlapp, name, nmspace, dooutputdetail)

                ' Once the sheet builder returns, the workbook is saved whatever its result;
                ' DisplayAlerts is turned off first so that Excel does not ask anything while
                ' saving.
                xlapp.DisplayAlerts = False
                xlbook.Save()
                '成功
            Catch ex As Exception
                gMessagelist.Add("クラス一覧表のExcel操作中に次の例外が発生しました。")
                gMessagelist.Add(ex.Message.ToString)
                gmessageStyle = MsgBoxStyle.Critical
                GenerateExcelClassListDocumentFile = False
            Finally
                'Excelの開放
                If xlbook IsNot Nothing Then xlbook.Close(False)
                ' Close(False) has already dropped any unsaved change; the objects are then
                ' released from the inside out, with Quit called before the application itself is
                ' released, and ReleaseComObject clears each variable.
                ReleaseComObject(xlbook)
                ReleaseComObject(xlbooks)
                xlapp.Quit()
                ReleaseComObject(xlapp)
                'GC
                GC.Collect()
            End Try
        Catch ex As Exception
            gMessagelist.Add("クラス一覧表生成処理中に次の例外が発生しました。")
            gMessagelist.Add(ex.Message.ToString)
            gmessageStyle = MsgBoxStyle.Critical
            GenerateExcelClassListDocumentFile = False
        End Try
    End Function


    'COMオブジェクトの破棄処理
    Friend Sub ReleaseComObject(ByRef objCom As Object)
        ' Calls Marshal.ReleaseComObject until it reports a count of zero, so one call drops every
        ' reference held by the runtime wrapper. Nothing and objects that are not COM objects are
        ' ignored, and any exception is swallowed. Because the parameter is ByRef, the caller's
        ' variable ends up as Nothing.
        Dim count As Integer
        If (objCom Is Nothing) Then
            Return
        End If
        Try
            If (System.Runtime.InteropServices.Marshal.IsComObject(objCom)) Then
                ' ReleaseComObject returns the remaining reference count; the loop repeats while
                ' that count is above zero.
                Do
                    count = System.Runtime.InteropServices.Marshal.ReleaseComObject(objCom)

                Loop While (count > 0)
            End If
        Catch
        Finally
            ' The Finally block clears the variable even when the release threw.
            objCom = Nothing
        End Try
    End Sub

    'クラス一覧表シートの生成処理
    Public Function GenerateClassListSheet(ByVal xlbook As Excel.Workbook, ByVal xlapp As Excel.Application, ByVal name As String, ByVal nmspace As String, ByVal dooutputdetail As Boolean) As Boolean

        ' Fills the class list sheet from gClassList. Single values go into named cells, and each
        ' class gets one row below the No header, written at Offset(idx + 1) from each column's
        ' named header cell. Failures of single cells are ignored so that one bad value does not
        ' stop the sheet; only a failure outside those inner blocks makes the result False.
        Dim xlsheet As Excel.Worksheet

        ' This lookup is outside the Try, so a missing sheet name throws to the caller, whose
        ' Catch reports it.
        xlsheet = xlbook.Worksheets.Item(My.Settings.tplClassListSheetName)
        Try
            ' Selecting the sheet is needed because the row helpers work on xlapp.Selection and
            ' hyperlinks are added to the workbook's active sheet.
            xlsheet.Select()

            'アセンブリを設定
            Try
                ' A named cell that the template lacks throws here and the value is skipped, so
                ' the template decides which values appear.
                xlsheet.Range("Assembly").Value = name
            Catch ex As Exception
            End Try
            'ネームスペースを設定
            Try
                If nmspace <> String.Empty Then
                    ' With an empty namespace the cell keeps whatever the template holds.
                    xlsheet.Range("NameSpace").Value = nmspace
                End If
            Catch ex As Exception
            End Try

            'クラスリストの行数が１より大きい場合
            If InsertRows("No", gClassList.Count, xlsheet, xlapp) Then
                '行番号再設定
                For idx As Integer = 0 To gClassList.Count - 1
                    '行番号設定
                    Try
                        ' Row numbers are 1-based, and the template's data row is the first row
                        ' below the header, so idx + 1 serves as both the value and the offset.
                        xlsheet.Range("No").Offset(idx + 1, 0).Value = idx + 1
                    Catch ex As Exception
                    End Try

                    '型名
                    Try
                        ' The full name is kept for the class lookup, while sclassname becomes the
                        ' displayed text.
                        Dim sclassname As String = gClassList(idx).fullName

                        ' Strips the namespace and its dot from the front, ignoring case: with
                        ' nmspace App and fullName App.Forms.Main, the first four characters APP.
                        ' match and Mid from position 5 gives Forms.Main. A name outside the
                        ' namespace keeps its full form.
                        If nmspace.Trim() <> String.Empty AndAlso Left(sclassname.ToUpper(), nmspace.Trim().Length + 1) = nmspace.Trim().ToUpper() & "." Then

                            sclassname = Mid(sclassname, nmspace.Trim.Length + 2)

                        End If
                        ' imethod -1 makes the link point at A1 of the class document's index
                        ' sheet. When DoGenClassSpecDoc is off, the name is written as plain text
                        ' instead.
                        HyperlinksClassMethod(xlbook, xlapp, gClassList(idx).fullName, -1, sclassname, My.Settings.DoGenClassSpecDoc, _
                                              xlsheet, _
                                              "Name", _
                                              idx + 1, _
                                              0)
                    Catch ex As Exception
                    End Try

                    'スタートアップクラス
                    Try
                        ' The startup class, compared without regard to case, is marked with an
                        ' asterisk in the StartUp column.
                        If gClassList(idx).fullName.ToUpper() = gstartup.ToUpper() Then
                            xlsheet.Range("StartUp").Offset(idx + 1, 0).Value = "*"
                        End If

                    Catch ex As Exception
                    End Try
                    'スコープ
                    Try
                        ' Only the Public bit of the type attributes is tested; when it is clear,
                        ' the cell keeps what the template has.
                        If (gClassList(idx).attributes And System.Reflection.TypeAttributes.Public) = System.Reflection.TypeAttributes.Public Then
                            xlsheet.Range("Attributes").Offset(idx + 1, 0).Value = "Public"
                        End If

                    Catch ex As Exception
                    End Try
                    '基本クラス
                    Try
                        ' The base type is shown without namespace or generic arity, as
                        ' GetLastWord produces it.
                        xlsheet.Range("BaseClass").Offset(idx + 1, 0).Value = GetLastWord(gClassList(idx).baseType)
                    Catch ex As Exception
                    End Try

                    '概略説明
                    Try
                        xlsheet.Range("Summary").Offset(idx + 1, 0).Value = gClassList(idx).summary
                    Catch ex As Exception
                    End Try

                    'ファイル名
                    Try
                        xlsheet.Range("FileName").Offset(idx + 1, 0).Value = gClassList(idx).sourceFile
                    Catch ex As Exception
                    End Try
                Next

            End If

            ' The class tree is drawn only when details are requested and the hierarchy setting is
            ' on; otherwise the whole hierarchy block, title rows included, is removed.
            If dooutputdetail And My.Settings.DoGenClassHierarchy Then
                OutputClassHierarchy(gClassList, xlsheet, xlapp, nmspace)
            Else
                ' Deletes from excelHierarchyTitlerow rows above the Chierarchy cell down to that
                ' cell's own row.
                DeleteRows("Chierarchy", My.Settings.excelHierarchyTitlerow, 0, xlsheet, xlapp)
            End If

            ' Leaves the selection at A1 so that the saved file opens at the top of the sheet.
            xlsheet.Range("A1").Select()

        Catch ex As Exception
            gMessagelist.Add("クラス一覧表シート作成処理で例外が発生しました。")
            gMessagelist.Add(ex.Message.ToString)
            Return False
        Finally
            ' The sheet wrapper is released on both paths; the Return True below is reached only
            ' when no exception was caught.
            ReleaseComObject(xlsheet)
        End Try
        Return True
    End Function

    'クラス仕様書作成処理
    Public Function GenerateExcelClassDocumentFile(ByVal genFolder As String, _
                                                   ByVal idx As Integer, _
                                                   ByVal classlist As List(Of ClsClassInfo), _
                                                   ByVal dooutputdetail As Boolean, _
                                                   ByVal dosort As Boolean, _
                                                   ByVal bgWorker As System.ComponentModel.BackgroundWorker, _
                                                   ByVal e As System.ComponentModel.DoWorkEventArgs, _
                                                   ByRef num As Integer) As Boolean
        ' Builds the workbook of one class, where idx is 1-based into classlist. The template is
        ' copied to genFolder, the index sheet is filled in place, then one sheet per method is
        ' copied from the method template, after which that template sheet is deleted and the book
        ' saved. bgWorker carries progress messages and cancellation, and e.Cancel is set when the
        ' user cancels.
        Dim genClassDocFileName As String
        Dim tplName As String
        Dim genName As String
        Dim selectSheetIdx As Integer
        Dim xlapp As Excel.Application
        Dim xlbook As Excel.Workbook
        Dim xlbooks As Excel.Workbooks
        Dim statusMsg As String

        GenerateExcelClassDocumentFile = True
        Try
            ' selectSheetIdx is the sheet after which the next method sheet is placed, and each
            ' method sheet raises it through ByRef. Starting at 0, the first method sheet goes
            ' after sheet 1 and becomes sheet 2, the next becomes sheet 3, and so on.
            selectSheetIdx = 0
            tplName = My.Computer.FileSystem.CombinePath(System.Windows.Forms.Application.StartupPath, _
                                                         My.Settings.tplClassDocFile)
            'ドキュメントファイル名を取得する()
            genClassDocFileName = GetClassDocFileName(idx, classlist)
            ' The file name comes from the class's number and name through the settings pattern.
            ' Hyperlinks in other documents build their addresses by the same rule, so they find
            ' this file.
            genName = My.Computer.FileSystem.CombinePath(genFolder, genClassDocFileName)
            'テンプレートファイルの存在チェック
            If My.Computer.FileSystem.FileExists(tplName) = False Then
                'テンプレートクラス仕様書ファイルが存在しない場合、メッセージを出して抜ける
                gMessagelist.Add("ドキュメントテンプレートファイルが見つかりませんでした。")
                gMessagelist.Add(tplName)
                gmessageStyle = MsgBoxStyle.Critical
                GenerateExcelClassDocumentFile = False
                Exit Function
            End If


            'ドキュメントテンプレートファイルをコピーする
            Try
                ' The third argument overwrites an existing file, so a rerun replaces the class
                ' document.
                My.Computer.FileSystem.CopyFile(tplName, genName, True)
            Catch ex As Exception
                gMessagelist.Add("ドキュメントテンプレートファイルの複製処理で例外が発生しました。")
                gMessagelist.Add("コピー元:" & tplName)
                gMessagelist.Add("コピー先:" & genName)
                gMessagelist.Add(ex.Message.ToString)
                gmessageStyle = MsgBoxStyle.Critical

                GenerateExcelClassDocumentFile = False
                Exit Function
            End Try

            statusMsg = "クラスファイル='" & genClassDocFileName & "'"
            ' statusMsg is reused below as the prefix of the per-method progress text.
            FrmMain.SendDisplayStatusMessage(bgWorker, -1, statusMsg)

            'エクセル生成
            xlapp = New Excel.Application
            xlbooks = xlapp.Workbooks

            Try
                ' If Open throws, xlbook stays Nothing and the Finally block skips Close.
                xlbook = xlbooks.Open(genName)
                'クラス仕様書シートの生成
                If GenerateClassDocumentSheet(xlbook, idx, classlist, xlapp, selectSheetIdx, My.Settings.tplClassDocIndexSheetName, False, dosort, dooutputdetail, genClassDocFileName) Then
                    'メソッド詳細シートの生成
                    If My.Settings.DoGenMethodDoc Then
                        ' Methods are visited in methodList order, and each sheet is named after
                        ' the method's 1-based position, which is the sheet name that method links
                        ' in other files point at.
                        For imethod As Integer = 0 To classlist(idx - 1).methodList.Count - 1

                            ' Cancellation is checked before each method. Leaving the loop here
                            ' still deletes the template sheet and saves the sheets made so far.
                            If (bgWorker.CancellationPending) Then
                                FrmMain.SendDisplayStatusMessage(bgWorker, -1, "メソッド仕様書生成処理を中断します...")
                                e.Cancel = True
                                Exit For

                            End If

                            ' Shows a counter such as (3/10) for the third of ten methods.
                            FrmMain.SendDisplayStatusMessage(bgWorker, -1, statusMsg & " メソッド(" & CStr(imethod + 1) & "/" & classlist(idx - 1).methodList.Count & ")")

                            ' xlbook is passed ByRef because the method sheet builder may close
                            ' and reopen the workbook; the reopened object replaces this variable,
                            ' so the Finally block closes the right workbook.
                            If GenerateMethodDetailDocumentSheet(xlbook, xlbooks, genName, idx, classlist, _
                                                                 imethod, xlapp, selectSheetIdx, _
                                                                 dooutputdetail, dosort, genClassDocFileName) Then

                            Else
                                ' The first method sheet that fails ends the loop; the sheets
                                ' already made are kept.
                                Exit For
                            End If

                        Next
                    End If


                    '雛形シートの削除
                    xlapp.DisplayAlerts = False
                    ' The method template is deleted only after every copy has been taken from it.
                    ' DisplayAlerts is off so that the delete does not wait for a confirmation.
                    xlbook.Worksheets.Item(My.Settings.tplClassMethodSheetName).delete()
                    xlbook.Save()
                    ' Restores alerts for the rest of the session; the Finally block closes the
                    ' workbook without saving again.
                    xlapp.DisplayAlerts = True
                Else
                    ' A failed index sheet skips the method sheets and the save, and the copy is
                    ' closed unsaved, so the file on disk stays as it was copied from the
                    ' template.
                    GenerateExcelClassDocumentFile = False
                End If
                '成功

            Catch ex As Exception
                ' The file name comes first, so that messages from several classes can be told
                ' apart.
                gMessagelist.Add(genName & ":")
                gMessagelist.Add("クラス仕様書のExcel操作中に次の例外が発生しました。")
                gMessagelist.Add(ex.Message.ToString)
                gmessageStyle = MsgBoxStyle.Critical
                GenerateExcelClassDocumentFile = False
            Finally
                'Excelの開放
                If xlbook IsNot Nothing Then xlbook.Close(False)
                ReleaseComObject(xlbook)
                ReleaseComObject(xlbooks)
                xlapp.Quit()
                ReleaseComObject(xlapp)
                'GC
                GC.Collect()
            End Try
        Catch ex As Exception
            ' The class index is added so that the failing class can be identified.
            gMessagelist.Add("クラス仕様書生成処理中に次の例外が発生しました。" & "[" & idx & "]")
            gMessagelist.Add(ex.Message.ToString)
            gmessageStyle = MsgBoxStyle.Critical
            GenerateExcelClassDocumentFile = False
        End Try
    End Function

    'クラス仕様書シート作成処理
    Public Function GenerateClassDocumentSheet(ByVal xlbook As Excel.Workbook, ByVal idx As Integer, ByVal classlist As List(Of ClsClassInfo), ByVal xlapp As Excel.Application, ByRef pageNo As Integer, ByVal sheetname As String, ByVal Sheetcopy As Boolean, ByVal dosort As Boolean, ByVal dooutputdetail As Boolean, ByVal filename As String) As Boolean

        ' Fills one class sheet in layout order: class values, the reference matrix header,
        ' fields, methods, events, subclasses, calling and called classes, and referenced
        ' variables. A section that is empty or switched off in settings is deleted instead. An
        ' exception caught by the outer Try leaves through Exit Function with the default result
        ' False.
        Dim wstr, wstr2 As String
        Dim cfullname As String
        Dim refClasslist As List(Of ClsClassInfo)
        Dim eventlist As List(Of ClsEventInfo)
        Dim fieldlist As List(Of ClsFieldInfo)
        Dim reffieldlist As List(Of ClsFieldInfo)
        Dim methodlist As List(Of ClsMethodInfo)
        Dim reflist As List(Of MdlProject.TypListWithIndex)
        Dim calledlist As List(Of ClsClassInfo)
        Dim xlsheet As Excel.Worksheet

        Try
            xlsheet = xlbook.Worksheets(sheetname)
            ' With Sheetcopy, pageNo is raised first, the named sheet is copied after sheet
            ' pageNo, and the copy at pageNo + 1 is filled; for example, pageNo 0 puts the copy at
            ' sheet 2, named after idx.
            If Sheetcopy Then
                pageNo = pageNo + 1
                xlsheet.Copy(after:=xlbook.Worksheets.Item(pageNo))
                xlsheet = xlbook.Worksheets.Item(pageNo + 1)
                xlsheet.Name = idx.ToString()
            Else
                ' Without a copy, the named sheet itself is filled, and selecting it makes it the
                ' active sheet that the Selection-based helpers and hyperlinks use.
                xlsheet.Select()
            End If

            '型名
            Try
                xlsheet.Range("CName").Value = classlist(idx - 1).name
            Catch ex As Exception
            End Try

            '型名(フルネーム)
            cfullname = classlist(idx - 1).fullName
            Try
                xlsheet.Range("Cfullname").Value = cfullname
            Catch ex As Exception
            End Try

            '概略説明
            Try
                xlsheet.Range("CSummary").Value = classlist(idx - 1).summary
            Catch ex As Exception
            End Try
            '備考
            setMultiRowDataAndAutoHeight("CRemarks", classlist(idx - 1).remarks, xlsheet)

            'スコープ
            Try
                ' The enum's ToString gives the attribute flag names, listed with commas when
                ' several flags are set.
                xlsheet.Range("CAttributes").Value = classlist(idx - 1).attributes.ToString()
            Catch ex As Exception
            End Try
            '基本クラス
            Try
                xlsheet.Range("CBaseType").Value = classlist(idx - 1).baseType.ToString()
            Catch ex As Exception
            End Try
            'ファイル名
            Try
                xlsheet.Range("CFilename").Value = classlist(idx - 1).sourceFile
            Catch ex As Exception
            End Try
            ' fieldlist and methodlist are the class's own lists. reflist is built from both with
            ' dosort passed on, and each of its entries becomes one column of the reference
            ' matrix.
            fieldlist = classlist(idx - 1).fieldList
            methodlist = classlist(idx - 1).methodList
            reflist = MdlProject.GetRefferenceList(fieldlist, methodlist, dosort)
            ' Or evaluates both operands. Either an empty list or the setting turned off removes
            ' the field section, from excelItemListStartRow rows above CFNo to excelItemListEndRow
            ' rows below it.
            If (fieldlist.Count <= 0) Or (My.Settings.DoGenClassVer = False) Then
                DeleteRows("CFNo", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlsheet, xlapp)
            End If
            If (methodlist.Count <= 0) Or (My.Settings.DoGenClassMethod = False) Then
                DeleteRows("CMNo", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlsheet, xlapp)
            End If

            ' With no references, the single template column holding Creference is removed, so no
            ' matrix appears.
            If (reflist.Count <= 0) Or (My.Settings.DoGenClassReference = False) Then
                Deletecols("Creference", 0, 0, xlsheet, xlapp)
            Else

                Dim frowf, frowm As Integer
                Dim adrsstype As String

                ' rowOfSelectedCell gives Integer.MaxValue for a missing name, so a missing method
                ' header never counts as the upper one.
                frowf = rowOfSelectedCell("CFreference", xlsheet, xlapp)
                frowm = rowOfSelectedCell("CMreference", xlsheet, xlapp)
                adrsstype = "F"
                ' The header higher on the sheet decides where the title merge ends: CFreference
                ' in row 12 and CMreference in row 40 give F, so the title is merged from
                ' Creference down to CFreference.
                If frowm < frowf Then
                    adrsstype = "M"
                End If
                MakeReferenceTitleCell(xlsheet, xlapp, adrsstype)

                ' The template has one reference column. CopyColums makes reflist.Count identical
                ' columns, so entry n of reflist owns the column n places right of Creference.
                If CopyColums("Creference", reflist.Count, xlsheet, xlapp) Then

                    'ハイパーリンク設定
                    For irefgen As Integer = 0 To reflist.Count - 1
                        Try
                            ' The heading shows the referenced name with the current class's root
                            ' removed by GetMiddleNameWithoutRoot. It links to the referenced
                            ' class and, when the entry's imethod is a method index and method
                            ' sheets are generated, to that method's sheet.
                            wstr = MdlAsm.GetMiddleNameWithoutRoot(reflist.Item(irefgen).name, cfullname)
                            wstr2 = reflist.Item(irefgen).classname

                            HyperlinksClassMethod2(xlbook, xlapp, _
                                                       wstr2, reflist.Item(irefgen).imethod, wstr, My.Settings.DoGenMethodDoc, xlsheet, _
                                                       "Creference", _
                                                       0, _
                                                       irefgen)

                        Catch ex As Exception

                        End Try

                    Next


                End If

            End If


            ' Field rows: the one template row grows to fieldlist.Count rows, then each field is
            ' written at Offset(ivar + 1) from every column header.
            If (fieldlist.Count > 0) And (My.Settings.DoGenClassVer = True) Then


                If InsertRows("CFNo", fieldlist.Count, xlsheet, xlapp) Then

                    For ivar As Integer = 0 To fieldlist.Count - 1

                        Dim alarmMark As String
                        Dim icol As Integer

                        '行番号設定
                        Try
                            xlsheet.Range("CFNo").Offset(ivar + 1, 0).Value = ivar + 1
                        Catch ex As Exception
                        End Try

                        '変数名
                        Try
                            ' A leading apostrophe makes Excel keep the value as text instead of
                            ' reading it as a number or formula; the apostrophe itself is not
                            ' shown in the cell.
                            xlsheet.Range("CFName").Offset(ivar + 1, 0).Value = "'" & fieldlist(ivar).name
                        Catch ex As Exception
                        End Try

                        '概説
                        Try
                            xlsheet.Range("CFSummary").Offset(ivar + 1, 0).Value = "'" & fieldlist(ivar).summary
                        Catch ex As Exception
                        End Try
                        'スコープ(public,privat....)
                        Try
                            ' Access becomes a VB keyword through GetFieldAttributeShortName; for
                            ' example, Assembly gives Friend.
                            xlsheet.Range("CFScope").Offset(ivar + 1, 0).Value = "'" & GetFieldAttributeShortName(fieldlist(ivar).attributes)
                        Catch ex As Exception
                        End Try

                        'スタティック属性
                        Try
                            xlsheet.Range("CFStatic").Offset(ivar + 1, 0).Value = "'" & GetFieldAttributeStaticName(fieldlist(ivar).attributes)
                        Catch ex As Exception
                        End Try

                        '型
                        Try
                            xlsheet.Range("CFType").Offset(ivar + 1, 0).Value = "'" & GetLastWord(fieldlist(ivar).fieldType.ToString)
                        Catch ex As Exception
                        End Try

                        ' The reference marks and the alarm column are written only when details
                        ' are requested and references are on; otherwise those cells stay as the
                        ' template has them.
                        If dooutputdetail And My.Settings.DoGenClassReference Then
                            'リファレンス
                            alarmMark = My.Settings.referenceAlarmChar

                            ' alarmMark starts as the configured alarm character and is cleared
                            ' once one of the field's references is found among the matrix
                            ' columns, so only a field with no matching reference keeps the mark.
                            Try

                                For ical As Integer = 0 To fieldlist(ivar).calledClassList.Count - 1
                                    wstr = MdlProject.GetRefferenceName(fieldlist(ivar), ical)
                                    ' icol is the reference's position in reflist, which is also
                                    ' its column offset from CFreference. -1 means the reference
                                    ' has no column, so nothing is marked.
                                    icol = MdlAsm.IndexOfListWithIndex(reflist, wstr)

                                    If icol >= 0 Then
                                        alarmMark = String.Empty
                                        xlsheet.Range("CFreference").Offset(ivar + 1, icol).Value = "○"
                                    End If
                                Next
                            Catch ex As Exception
                            End Try

                            Try
                                xlsheet.Range("CFalarm").Offset(ivar + 1, 0).Value = alarmMark
                            Catch ex As Exception
                            End Try

                        End If

                    Next

                End If


            End If

            If (methodlist.Count > 0) And (My.Settings.DoGenClassMethod = True) Then

                'メソッドがあれば
                If InsertRows("CMNo", methodlist.Count, xlsheet, xlapp) Then

                    For imethod As Integer = 0 To methodlist.Count - 1

                        Dim alarmMark As String

                        '行番号設定
                        Try
                            xlsheet.Range("CMNo").Offset(imethod + 1, 0).Value = imethod + 1
                        Catch ex As Exception
                        End Try
                        '短縮メソッド名
                        Try
                            wstr = methodlist(imethod).shortName
                            HyperlinksClassMethod2(xlbook, xlapp, _
                                                   cfullname, imethod, wstr, My.Settings.DoGenMethodDoc, xlsheet, _
                                                   "CMName", _
                                                   imethod + 1, _
                                                   0)

                        Catch ex As Exception
                        End Try

                        '概説
                        Try
                            xlsheet.Range("CMSummary").Offset(imethod + 1, 0).Value = "'" & methodlist(imethod).summary
                        Catch ex As Exception
                        End Try

                        'スコープ(public,privat....)
                        Try
                            xlsheet.Range("CMScope").Offset(imethod + 1, 0).Value = "'" & GetMethodAttributeShortName(methodlist(imethod).attributes)
                        Catch ex As Exception
                        End Try

                        'スタティック属性
                        Try
                            xlsheet.Range("CMStatic").Offset(imethod + 1, 0).Value = "'" & GetMethodAttributeStaticName(methodlist(imethod).attributes)
                        Catch ex As Exception
                        End Try

                        '戻り値
                        Try
                            xlsheet.Range("CMreturnType").Offset(imethod + 1, 0).Value = "'" & GetLastWord(methodlist(imethod).returnType.ToString().Replace("+", "."))
                        Catch ex As Exception
                        End Try

                        If dooutputdetail And My.Settings.DoGenClassReference Then

                            'リファレンス
                            alarmMark = My.Settings.referenceAlarmChar

                            ' Constructors (.ctor and .cctor), Dispose and InitializeComponent
                            ' never get the alarm, whatever they reference; the names are compared
                            ' upper-cased.
                            If methodlist(imethod).name.ToUpper() = ".CTOR" Or _
                               methodlist(imethod).name.ToUpper() = ".CCTOR" Or _
                               methodlist(imethod).name.ToUpper() = "DISPOSE" Or _
                               methodlist(imethod).name.ToUpper() = "INITIALIZECOMPONENT" Then

                                alarmMark = String.Empty
                            Else

                                ' A method found by name in the class's event list handles an
                                ' event, and it also gets no alarm.
                                If MdlAsm.IndexOfEventListByMethodName(classlist(idx - 1).eventList, methodlist(imethod).name) >= 0 Then
                                    alarmMark = String.Empty
                                End If
                            End If

                            Dim icol As Integer
                            Dim referenceMark As String

                            Try
                                referenceMark = "○"
                                ' A method with panicFlag set gets a question mark instead of a
                                ' circle in each column it marks.
                                If methodlist(imethod).panicFlag Then
                                    referenceMark = "？"
                                End If
                                For imcal As Integer = 0 To methodlist(imethod).calledmethodlist.Count - 1
                                    ' The called method's reference name is looked up in reflist
                                    ' the same way as for fields, so the mark lands in that
                                    ' method's column.
                                    wstr = MdlProject.GetRefferenceNameByMethod(methodlist(imethod).calledmethodlist(imcal).classname, methodlist(imethod).calledmethodlist(imcal).methodno)

                                    icol = MdlAsm.IndexOfListWithIndex(reflist, wstr)
                                    If icol >= 0 Then
                                        alarmMark = String.Empty
                                        xlsheet.Range("CMreference").Offset(imethod + 1, icol).Value = referenceMark
                                    End If
                                Next
                            Catch ex As Exception
                            End Try

                            Try
                                xlsheet.Range("CMalarm").Offset(imethod + 1, 0).Value = alarmMark
                            Catch ex As Exception
                            End Try

                        End If
                    Next

                End If

            End If


            eventlist = classlist(idx - 1).eventList

            If (eventlist.Count > 0) And (My.Settings.DoGenClassEvent = True) Then
                If dosort Then
                    ' List.Sort works in place, so the class's eventList stays sorted for anyone
                    ' who reads classlist later.
                    eventlist.Sort(AddressOf MdlAsm.SortEventList)
                End If

                If InsertRows("CENo", eventlist.Count, xlsheet, xlapp) Then
                    For iev As Integer = 0 To eventlist.Count - 1
                        '行番号設定
                        Try
                            xlsheet.Range("CENo").Offset(iev + 1, 0).Value = iev + 1
                        Catch ex As Exception
                        End Try

                        Try
                            xlsheet.Range("CEevent").Offset(iev + 1, 0).Value = "'" & eventlist(iev).name
                        Catch ex As Exception
                        End Try

                        Try
                            ' The row links to the handling method's sheet by its method number
                            ' when method sheets are generated; otherwise HyperlinksClassMethod2
                            ' writes the name as text.
                            wstr = eventlist(iev).methodinfo.name
                            Dim imethodnumber As Integer = eventlist(iev).methodinfo.methodno
                            HyperlinksClassMethod2(xlbook, xlapp, _
                                                       cfullname, imethodnumber, wstr, My.Settings.DoGenMethodDoc, xlsheet, _
                                                       "CEmethod", _
                                                       iev + 1, _
                                                       0)
                        Catch ex As Exception
                        End Try

                        Try
                            xlsheet.Range("CESummary").Offset(iev + 1, 0).Value = "'" & eventlist(iev).methodinfo.summary
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Else
                ' Empty or switched-off events remove the event section, using the same row
                ' offsets as the other sections.
                DeleteRows("CENo", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlsheet, xlapp)
            End If


            'サブクラス
            calledlist = classlist(idx - 1).subClassList

            ' Subclass rows link to A1 of each subclass's own index sheet, in that subclass's
            ' workbook.
            If (calledlist.Count > 0) And (My.Settings.DoGenClassSubClass = True) Then

                If InsertRows("CCNo", calledlist.Count, xlsheet, xlapp) Then

                    For isub As Integer = 0 To calledlist.Count - 1
                        '行番号設定
                        Try
                            xlsheet.Range("CCNo").Offset(isub + 1, 0).Value = isub + 1
                        Catch ex As Exception
                        End Try

                        '型名
                        Try
                            ' Hyperlinks.Add is given the active sheet and the selection, so the
                            ' target cell is selected first; this relies on xlsheet being the
                            ' active sheet.
                            xlsheet.Range("CCName").Offset(isub + 1, 0).Select()
                            wstr2 = My.Settings.tplClassDocIndexSheetName & "!" & "A1"
                            wstr = calledlist(isub).name
                            ' The index passed is 1-based because GetClassDocFileName subtracts
                            ' one; it picks the subclass on this row.
                            Dim genFile As String = GetClassDocFileName(isub + 1, calledlist)
                            xlbook.ActiveSheet.Hyperlinks.Add(Anchor:=xlapp.Selection, _
                                                              Address:=genFile, _
                                                              SubAddress:=wstr2, _
                                                              TextToDisplay:=wstr)

                        Catch ex As Exception
                        End Try

                        'スコープ
                        Try
                            If (calledlist(isub).attributes And System.Reflection.TypeAttributes.Public) = System.Reflection.TypeAttributes.Public Then
                                xlsheet.Range("CCscope").Offset(isub + 1, 0).Value = "Public"
                            End If

                        Catch ex As Exception
                        End Try

                        '継承クラス
                        Try

                            xlsheet.Range("CCtype").Offset(isub + 1, 0).Value = GetLastWord(calledlist(isub).baseType)
                        Catch ex As Exception
                        End Try

                        '概略説明
                        Try
                            xlsheet.Range("CCSummary").Offset(isub + 1, 0).Value = calledlist(isub).summary
                        Catch ex As Exception
                        End Try
                    Next

                End If
            Else
                DeleteRows("CCNo", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlsheet, xlapp)
            End If

            'コールクラス
            refClasslist = classlist(idx - 1).callClassList
            ' The code R selects the named cells CRNo, CRname and CRSummary for callClassList, and
            ' S selects CSNo, CSname and CSSummary for calledClassList.
            outputClasslist("R", refClasslist, xlsheet, xlapp, xlbook, dosort, My.Settings.DoGenClassCallClass)

            'コールドクラス
            calledlist = classlist(idx - 1).calledClassList
            outputClasslist("S", calledlist, xlsheet, xlapp, xlbook, dosort, My.Settings.DoGenClassCalledClass)

            '参照変数
            reffieldlist = MdlProject.GetListOfCallFieldList(classlist(idx - 1).callFieldList, dosort)
            ' reffieldlist is derived from the class's callFieldList with dosort passed on, and
            ' the section is filled only if the setting allows it.
            If (reffieldlist.Count > 0) And (My.Settings.DoGenClassRefVer = True) Then

                If InsertRows("CVNo", reffieldlist.Count, xlsheet, xlapp) Then

                    For ivar As Integer = 0 To reffieldlist.Count - 1

                        '行番号設定
                        Try
                            xlsheet.Range("CVNo").Offset(ivar + 1, 0).Value = ivar + 1
                        Catch ex As Exception
                        End Try

                        Try
                            ' imethod -1 makes HyperlinksClassMethod2 always try a link, to the
                            ' class's index sheet; a class not in gClassList is written as plain
                            ' text.
                            HyperlinksClassMethod2(xlbook, xlapp, _
                                                       reffieldlist(ivar).classname, -1, reffieldlist(ivar).classname, True, xlsheet, _
                                                       "CVClass", _
                                                       ivar + 1, _
                                                       0)

                        Catch ex As Exception

                        End Try

                        '変数名
                        Try
                            xlsheet.Range("CVName").Offset(ivar + 1, 0).Value = "'" & reffieldlist(ivar).name
                        Catch ex As Exception
                        End Try

                        '概説
                        Try
                            xlsheet.Range("CVSummary").Offset(ivar + 1, 0).Value = "'" & reffieldlist(ivar).summary
                        Catch ex As Exception
                        End Try

                        '型
                        Try
                            xlsheet.Range("CVtype").Offset(ivar + 1, 0).Value = "'" & GetLastWord(reffieldlist(ivar).fieldType.ToString)
                        Catch ex As Exception
                        End Try

                    Next

                End If
            Else
                DeleteRows("CVNo", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlsheet, xlapp)
            End If

            xlsheet.Range("A1").Select()

        Catch ex As Exception
            gMessagelist.Add("クラス仕様書シートの生成処理で例外が発生しました。" & "[" & filename & "/" & sheetname & "]")
            gMessagelist.Add(ex.Message.ToString)
            gmessageStyle = MsgBoxStyle.Critical
            ' Exit Function returns the default value False; the Finally block below still
            ' releases the sheet.
            Exit Function
        Finally
            ReleaseComObject(xlsheet)

        End Try
        Return True
    End Function

    '２行以上の情報をセルにセットしセルの高さを合わせる関数
    '引数key:開始キー、data:データ
    Public Sub setMultiRowDataAndAutoHeight(ByVal key As String, ByVal data As String, ByVal xlSheet As Excel.Worksheet)
        ' Writes text that may span several lines into one cell and scales that row's height.
        ' TrimArrayString returns the text and sets row through its ByRef argument; when row is
        ' above 1 the height is multiplied by it, so a height of 15 with row 3 becomes 45. Any
        ' error, including a missing named cell, is ignored.
        Try
            Dim row As Integer = 0
            xlSheet.Range(key).Value = MdlString.TrimArrayString(data, row)
            If row > 1 Then
                Dim h As Single = xlSheet.Range(key).RowHeight
                xlSheet.Range(key).RowHeight = h * row

            End If
        Catch ex As Exception
        End Try
    End Sub

    'コールクラス、及び　コールドクラス一覧表の作成
    Public Sub outputClasslist(ByVal titleKey As String, ByVal clist As List(Of ClsClassInfo), _
                               ByVal xlSheet As Excel.Worksheet, _
                               ByVal xlapp As Excel.Application, _
                               ByVal xlbook As Excel.Workbook, _
                               ByVal dosort As Boolean, _
                               ByVal dogen As Boolean)
        ' Fills a table of calling or called classes. titleKey selects the named cells C +
        ' titleKey + No, name and Summary. An empty list, or dogen False, deletes the table
        ' instead. Errors anywhere are swallowed, so a missing table leaves the sheet as it is.
        Dim wstr, wstr2 As String

        Try
            ' And evaluates both sides; the table is filled only when both conditions hold.
            If clist.Count > 0 And dogen = True Then
                'コールしているクラスがあればファイルへ出力
                If dosort Then
                    ' Sorting changes the list passed in, which is the class's own list.
                    clist.Sort(AddressOf MdlAsm.SortClassByName)
                End If

                If InsertRows("C" & titleKey & "No", clist.Count, xlSheet, xlapp) Then

                    For iclist As Integer = 0 To clist.Count - 1

                        '行番号設定
                        Try
                            xlSheet.Range("C" & titleKey & "No").Offset(iclist + 1, 0).Value = iclist + 1
                        Catch ex As Exception
                        End Try

                        '型名
                        Try
                            xlSheet.Range("C" & titleKey & "name").Offset(iclist + 1, 0).Select()

                            wstr2 = My.Settings.tplClassDocIndexSheetName & "!" & "A1"
                            ' Unlike the subclass table, this table shows the full name.
                            wstr = clist(iclist).fullName
                            ' iclist + 1 picks, from the same list, the class shown on this row,
                            ' so the link opens that class's document.
                            Dim genFile As String = GetClassDocFileName(iclist + 1, clist)
                            xlbook.ActiveSheet.Hyperlinks.Add(Anchor:=xlapp.Selection, _
                                                              Address:=genFile, _
                                                              SubAddress:=wstr2, _
                                                              TextToDisplay:=wstr)

                        Catch ex As Exception
                        End Try

                        '概略説明
                        Try
                            xlSheet.Range("C" & titleKey & "Summary").Offset(iclist + 1, 0).Value = clist(iclist).summary
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Else
                DeleteRows("C" & titleKey & "No", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlSheet, xlapp)
            End If
        Catch ex As Exception
        End Try
    End Sub
    'ブックマーク追加関数　ハイパーリンク対応もの
    Public Sub HyperlinksClassMethod(ByVal xlbook As Excel.Workbook, _
                                     ByVal xlapp As Excel.Application, _
                                     ByVal classname As String, _
                                     ByVal imethod As Integer, _
                                     ByVal display As String, _
                                     ByVal doLink As Boolean, _
                                     ByVal xlSheet As Excel.Worksheet, _
                                     ByVal key As String, _
                                     ByVal row As Integer, _
                                     ByVal col As Integer)

        ' Writes display into the cell at Offset(row, col) from the named cell. It becomes a
        ' hyperlink when doLink is set and classname is found in gClassList, and plain text
        ' otherwise. The link opens the target class's document file at A1 of its index sheet when
        ' imethod is below 0, or at A1 of the method sheet named imethod + 1. Every error is
        ' swallowed, so the cell may stay empty.
        Dim addressstr As String
        Dim subaddress As String
        Dim selectClass As ClsClassInfo

        Try
            If doLink Then

                xlSheet.Range(key).Offset(row, col).Select()
                'classname(フルネーム)のクラス情報を取得する
                selectClass = Nothing
                ' getClassInfo hands the class back through its ByRef argument; an unknown class
                ' gets plain text.
                If getClassInfo(gClassList, classname, selectClass) = False Then
                    xlapp.Selection.Value = display
                Else
                    'クラスシートを選択するためのアドレス文字列を生成する
                    If imethod < 0 Then
                        ' Class links land on A1 of the index sheet whose name comes from
                        ' settings.
                        subaddress = My.Settings.tplClassDocIndexSheetName & "!" & "A1"
                    Else
                        'メソッドシートを選択する為のアドレス文字列を生成する
                        subaddress = "'" & CStr(imethod + 1) & "'" & "!A1"

                    End If
                    ' For imethod 4 the place is '5'!A1, the sheet that
                    ' GenerateMethodDetailDocumentSheet names 5 for the fifth method; the sheet
                    ' name is numeric and is quoted. The address is the bare file name, so Excel
                    ' resolves it against this workbook's folder.
                    addressstr = GetClassDocFileName(selectClass)

                    xlbook.ActiveSheet.Hyperlinks.Add(Anchor:=xlapp.Selection, _
                                                      Address:=addressstr, _
                                                      SubAddress:=subaddress, _
                                                      TextToDisplay:=display)
                End If
            Else
                ' Without a link the cell is written directly, without selecting it.
                xlSheet.Range(key).Offset(row, col).Value = display
            End If
        Catch ex As Exception
        End Try
    End Sub

    'ブックマーク追加関数　メソッドのないクラスは単なる表示名のみ（クラスファイルを展開させないため）
    Public Sub HyperlinksClassMethod2(ByVal xlbook As Excel.Workbook, _
                                     ByVal xlapp As Excel.Application, _
                                     ByVal classname As String, _
                                     ByVal imethod As Integer, _
                                     ByVal display As String, _
                                     ByVal doLink As Boolean, _
                                     ByVal xlSheet As Excel.Worksheet, _
                                     ByVal key As String, _
                                     ByVal row As Integer, _
                                     ByVal col As Integer)
        ' A link is forced whenever imethod is below 0, so class links are made regardless of
        ' doLink, while links to method sheets follow doLink.
        Try
            If (doLink = True) Or (imethod < 0) Then
                doLink = True
            Else
                doLink = False
            End If

            HyperlinksClassMethod(xlbook, xlapp, _
                                  classname, _
                                  imethod, _
                                  display, _
                                  doLink, _
                                  xlSheet, _
                                  key, _
                                  row, _
                                  col)

        Catch ex As Exception
        End Try
    End Sub

    '行挿入
    Public Function InsertRows(ByVal name As String, ByVal rows As Integer, ByVal xlSheet As Excel.Worksheet, ByVal xlapp As Excel.Application) As Boolean

        ' Grows a one-row list by copying the row just below the named header and inserting the
        ' copy rows - 1 times, so rows 4 gives three inserts and four identical rows. For rows 0
        ' or 1 nothing changes and True is returned. Any error returns False, and each caller then
        ' writes no rows.
        Dim baseline As Integer
        Dim icnt As Integer
        Try
            If rows > 1 Then    '2行以上の場合
                xlSheet.Range(name).Select()
                ' baseline is the template data row, one row below the header cell.
                baseline = xlapp.Selection.row + 1
                xlapp.Rows(baseline).select()

                ' Copy mode is set once, before the copy-and-insert loop.
                xlapp.CutCopyMode = Excel.XlCutCopyMode.xlCopy
                For icnt = 0 To rows - 2

                    ' Each pass copies the selected row and inserts the copy at the selection.
                    xlapp.Selection.copy()
                    xlapp.Selection.Insert(Shift:=Excel.XlDirection.xlUp)
                Next
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    'リファレンス生成するためのタイトルセル生成
    Public Function MakeReferenceTitleCell(ByVal xlSheet As Excel.Worksheet, _
                                           ByVal xlapp As Excel.Application, _
                                           ByVal subcode As String) As Boolean
        ' Merges the block from the Creference cell to the header chosen by subcode (C + subcode +
        ' reference) into one title cell, and gives it thin left and right borders. It returns
        ' False if a named cell is missing or Excel rejects the merge.
        Dim tcol, trow As Integer
        Dim key As String
        Dim incol, inrow As Integer

        Try
            xlSheet.Range("Creference").Select()

            inrow = xlapp.Selection.row
            incol = xlapp.Selection.column

            key = "C" & subcode & "reference"
            xlSheet.Range(key).Select()
            trow = xlapp.Selection.row
            tcol = xlapp.Selection.column

            xlSheet.Range(xlapp.Cells(inrow, incol), xlapp.Cells(trow, tcol)).Select()
            xlapp.Selection.MergeCells = True
            xlapp.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = Excel.XlBorderWeight.xlThin
            xlapp.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = Excel.XlBorderWeight.xlThin
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    '指定セルが存在する行を返す、返す値は、失敗したらMaxInt
    Public Function rowOfSelectedCell(ByVal name As String, ByVal xlSheet As Excel.Worksheet, ByVal xlapp As Excel.Application) As Integer
        ' A missing name makes Select throw, and the result is then Integer.MaxValue, so
        ' comparisons treat it as the lowest row.
        Try
            xlSheet.Range(name).Select()
        Catch ex As Exception
            Return Integer.MaxValue
        End Try
        Return xlapp.Selection.row

    End Function

    ' 行削除
    Public Function DeleteRows(ByVal name As String, ByVal startRelRow As Integer, ByVal endrelrow As Integer, _
                               ByVal xlSheet As Excel.Worksheet, ByVal xlapp As Excel.Application) As Boolean
        ' Deletes whole rows from startRelRow rows above the named cell to endrelrow rows below
        ' it; a name in row 20 with 2 and 3 deletes rows 18 to 23. Rows below move up, so later
        ' sections are found again through their names. It returns False if the name is missing or
        ' the delete fails.
        Dim row As Integer
        Dim endrow As Integer
        Try
            xlSheet.Range(name).Select()
            row = xlapp.Selection.row - startRelRow
            endrow = xlapp.Selection.row + endrelrow

            xlapp.Rows(row & ":" & endrow).select()
            xlapp.Selection.delete(Shift:=Excel.XlDirection.xlUp)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    '列削除
    Public Function Deletecols(ByVal name As String, ByVal startRelcol As Integer, ByVal endrelcol As Integer, _
                               ByVal xlSheet As Excel.Worksheet, ByVal xlapp As Excel.Application) As Boolean
        ' Deletes columns from startRelcol left of the named cell to endrelcol right of it,
        ' shifting the rest left. With both offsets 0, as the reference matrix passes, only the
        ' named cell's column is selected, by its number, and deleted.
        Dim col As Integer
        Dim endcol As Integer
        Try
            xlSheet.Range(name).Select()
            col = xlapp.Selection.column - startRelcol
            endcol = xlapp.Selection.column + endrelcol
            If col <> endcol Then
                xlapp.Columns(col & ":" & endcol).Select()
            Else
                xlapp.Columns(col).Select()
            End If
            xlapp.Selection.delete(Shift:=Excel.XlDirection.xlToLeft)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    '行挿入
    Public Function InsertRows2(ByVal name As String, ByVal rows As Integer, ByVal xlSheet As Excel.Worksheet, ByVal xlapp As Excel.Application) As Boolean

        ' Works like InsertRows but copies the named cell's own row and inserts with xlDown;
        ' OutPutHierarchy uses it to open rows where the diagram is drawn.
        Dim baseline As Integer
        Dim icnt As Integer
        Try
            If rows > 1 Then    '2行以上の場合
                xlSheet.Range(name).Select()
                baseline = xlapp.Selection.row
                xlapp.Rows(baseline).select()

                xlapp.CutCopyMode = Excel.XlCutCopyMode.xlCopy
                For icnt = 0 To rows - 2

                    xlapp.Selection.copy()
                    xlapp.Selection.Insert(Shift:=Excel.XlDirection.xlDown)
                Next
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    '列のコピー
    Public Function CopyColums(ByVal name As String, ByVal cols As Integer, ByVal xlSheet As Excel.Worksheet, ByVal xlapp As Excel.Application) As Boolean

        ' Grows the named cell's column into cols identical columns: each pass copies that column
        ' and inserts the copy just right of it, so cols 3 gives two inserts. Data is then written
        ' at column offsets 0 to cols - 1 from the named cell. cols 0 or 1 changes nothing.
        Dim basecol As Integer
        Dim icnt As Integer
        Try
            If cols > 1 Then    '2列以上の場合
                xlSheet.Range(name).Select()
                basecol = xlapp.Selection.column
                For icnt = 0 To cols - 2
                    xlapp.Columns(basecol).select()


                    xlapp.CutCopyMode = Excel.XlCutCopyMode.xlCopy
                    xlapp.Selection.copy()
                    xlapp.Columns(basecol + 1).select()
                    xlapp.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                Next
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    'メソッドのアクセス修飾子
    Public Function GetMethodAttributeShortName(ByVal attrib As System.Reflection.MethodAttributes) As String
        ' The access part of MethodAttributes is a number, not independent flags, so the order of
        ' tests matters. Public (6) holds Family's bit, and Assembly (3) and Family-or-assembly
        ' (5) hold Private's bit, so each is tested before the value whose bits it contains.
        ' Family-and-assembly (2) matches none of the tests and returns an empty string.
        If (attrib And System.Reflection.MethodAttributes.Public) = System.Reflection.MethodAttributes.Public Then
            Return "Public"
        End If
        If (attrib And System.Reflection.MethodAttributes.MemberAccessMask) = System.Reflection.MethodAttributes.FamORAssem Then
            Return "Protected Friend"
        End If
        If (attrib And System.Reflection.MethodAttributes.Assembly) = System.Reflection.MethodAttributes.Assembly Then
            Return "Friend"
        End If
        If (attrib And System.Reflection.MethodAttributes.Private) = System.Reflection.MethodAttributes.Private Then
            Return "Private"
        End If
        If (attrib And System.Reflection.MethodAttributes.Family) = System.Reflection.MethodAttributes.Family Then
            Return "Family"
        End If
        Return String.Empty
    End Function

    'メソッド属性がstaticの場合"Static"を返す
    Public Function GetMethodAttributeStaticName(ByVal attrib As System.Reflection.MethodAttributes) As String
        ' Static is a single flag bit, so it is tested apart from the access value.
        If (attrib And System.Reflection.MethodAttributes.Static) = System.Reflection.MethodAttributes.Static Then
            Return "Static"
        Else
            Return String.Empty
        End If
    End Function

    '変数アクセス修飾子
    Public Function GetFieldAttributeShortName(ByVal attrib As System.Reflection.FieldAttributes) As String
        ' Field access uses the same numbers as method access, so the tests follow the same order:
        ' Public 6, FamORAssem 5, Assembly 3, Private 1 and Family 4, while FamANDAssem 2 and
        ' PrivateScope 0 give an empty string.
        If (attrib And System.Reflection.FieldAttributes.Public) = System.Reflection.FieldAttributes.Public Then
            Return "Public"
        End If
        If (attrib And System.Reflection.FieldAttributes.FieldAccessMask) = System.Reflection.FieldAttributes.FamORAssem Then
            Return "Protected Friend"
        End If
        If (attrib And System.Reflection.FieldAttributes.Assembly) = System.Reflection.FieldAttributes.Assembly Then
            Return "Friend"
        End If
        If (attrib And System.Reflection.FieldAttributes.Private) = System.Reflection.FieldAttributes.Private Then
            Return "Private"
        End If
        If (attrib And System.Reflection.FieldAttributes.Family) = System.Reflection.FieldAttributes.Family Then
            Return "Family"
        End If
        Return String.Empty
    End Function

    '変数のstatic属性
    Public Function GetFieldAttributeStaticName(ByVal attrib As System.Reflection.FieldAttributes) As String
        ' Static is a single flag bit of FieldAttributes, tested on its own.
        If (attrib And System.Reflection.FieldAttributes.Static) = System.Reflection.FieldAttributes.Static Then
            Return "Static"
        Else
            Return String.Empty

        End If
    End Function

    'メソッド詳細シート生成
    Public Function GenerateMethodDetailDocumentSheet(ByRef xlbook As Excel.Workbook, _
                                                      ByVal xlbooks As Excel.Workbooks, _
                                                      ByVal filepath As String, _
                                                      ByVal idxClass As Integer, _
                                                      ByVal classlist As List(Of ClsClassInfo), _
                                                      ByVal idxMethod As Integer, _
                                                      ByRef xlapp As Excel.Application, _
                                                      ByRef pageNo As Integer, _
                                                      ByVal dooutputdetail As Boolean, _
                                                      ByVal dosort As Boolean, _
                                                      ByVal filename As String) As Boolean

        ' Builds the sheet for method idxMethod (0-based) of class idxClass (1-based): the method
        ' template is copied, the copy is named and then filled with method values, parameters,
        ' referenced variables, calling and called methods, the call tree and the source lines. It
        ' returns False when the sheet cannot be created or an exception reaches the outer Catch.
        Dim xlsheet As Excel.Worksheet
        Dim reffieldlist As List(Of ClsFieldInfo)
        Dim fieldlist As List(Of ClsFieldInfo)
        Dim calllist As List(Of ClsMethodInfo)
        Dim calledlist As List(Of ClsMethodInfo)
        Dim methodlist As List(Of ClsMethodInfo)
        Try
            'まず、テンプレートシートのコピー
            xlsheet = xlbook.Worksheets(My.Settings.tplClassMethodSheetName)
            ' pageNo is raised before copying and stays raised for the retry, so the retry places
            ' the sheet at the same position.
            pageNo = pageNo + 1
            Try
                xlsheet.Copy(after:=xlbook.Worksheets.Item(pageNo))
            Catch inex As Exception
                ' When the copy fails, the workbook is saved, closed and reopened from filepath
                ' once, and the copy is retried; the reopened book replaces the caller's xlbook
                ' through ByRef.
                gMessagelist.Add("メソッド詳細シートの新規作成処理で失敗しました。")
                gMessagelist.Add(inex.Message.ToString())
                xlapp.DisplayAlerts = False
                ReleaseComObject(xlsheet)
                ' Saving first keeps the sheets already copied, since the Close below discards
                ' unsaved changes.
                xlbook.Save()
                xlapp.DisplayAlerts = True
                xlbook.Close(False)
                ReleaseComObject(xlbook)
                GC.Collect()
                xlbook = xlbooks.Open(filepath)
                xlsheet = xlbook.Worksheets(My.Settings.tplClassMethodSheetName)
                Try
                    xlsheet.Copy(after:=xlbook.Worksheets.Item(pageNo))
                Catch inex2 As Exception
                    gMessagelist.Add("メソッド詳細シートの新規作成処理で失敗しました。")
                    gMessagelist.Add(inex2.Message.ToString())
                    ' A second failure gives up on this method, and the caller stops its method
                    ' loop.
                    Return False
                End Try

            End Try

            ' The copy sits right after sheet pageNo. Its name, the 1-based method number, is the
            ' target of method links.
            xlsheet = xlbook.Worksheets.Item(pageNo + 1)
            xlsheet.Name = CStr(idxMethod + 1)

            methodlist = classlist(idxClass - 1).methodList

            'メソッド名
            Try
                xlsheet.Range("MName").Value = "'" & methodlist(idxMethod).shortName
            Catch ex As Exception
            End Try
            'ロングメソッド名
            Try
                ' The long name adds the parameter list, for example Run(a,b).
                xlsheet.Range("MlongName").Value = "'" & getLongMethodName(methodlist(idxMethod))
            Catch ex As Exception
            End Try
            '概略説明
            Try
                xlsheet.Range("MSummary").Value = "'" & methodlist(idxMethod).summary
            Catch ex As Exception
            End Try
            'スコープ
            Try
                ' Flag names from ToString, unlike the short keywords in the class sheet's method
                ' table.
                xlsheet.Range("MAttributes").Value = methodlist(idxMethod).attributes.ToString()
            Catch ex As Exception
            End Try
            '戻り値
            Try
                ' Here the return type keeps its full name; the class sheet shortens it.
                xlsheet.Range("MreturnType").Value = "'" & methodlist(idxMethod).returnType.ToString()
            Catch ex As Exception
            End Try
            '戻り値説明
            setMultiRowDataAndAutoHeight("MreturnSummary", methodlist(idxMethod).returnSummary, xlsheet)

            'クラス名(フルネーム)
            Try
                xlsheet.Range("Mclass").Value = "'" & classlist(idxClass - 1).fullName
            Catch ex As Exception
            End Try

            '備考
            setMultiRowDataAndAutoHeight("MRemarks", methodlist(idxMethod).remarks, xlsheet)

            '引数
            fieldlist = methodlist(idxMethod).paramList

            ' Parameter rows; with no parameters the template rows are left as they are.
            If fieldlist.Count > 0 Then

                If InsertRows("MFNo", fieldlist.Count, xlsheet, xlapp) Then

                    For ivar As Integer = 0 To fieldlist.Count - 1

                        '行番号設定
                        Try
                            xlsheet.Range("MFNo").Offset(ivar + 1, 0).Value = ivar + 1
                        Catch ex As Exception
                        End Try

                        'ByVal/ByRef　リファレンスか否か
                        Try
                            ' isRef decides between ByRef and ByVal.
                            If fieldlist(ivar).isRef Then
                                xlsheet.Range("MFref").Offset(ivar + 1, 0).Value = "ByRef"
                            Else
                                xlsheet.Range("MFref").Offset(ivar + 1, 0).Value = "ByVal"
                            End If

                        Catch ex As Exception
                        End Try


                        '変数名
                        Try
                            xlsheet.Range("MFName").Offset(ivar + 1, 0).Value = "'" & fieldlist(ivar).name
                        Catch ex As Exception
                        End Try

                        '概説
                        Try
                            xlsheet.Range("MFSummary").Offset(ivar + 1, 0).Value = "'" & fieldlist(ivar).summary
                        Catch ex As Exception
                        End Try

                        '型
                        Try
                            xlsheet.Range("MFtype").Offset(ivar + 1, 0).Value = "'" & fieldlist(ivar).fieldType.ToString
                        Catch ex As Exception
                        End Try

                        '未参照の場合はアラームを出す。
                        If My.Settings.DoGenClassReference AndAlso fieldlist(ivar).calledMethodIndexList.Count <= 0 Then
                            Try
                                ' With references on, a parameter that no method index refers to
                                ' is flagged; AndAlso skips reading the list when references are
                                ' off.
                                xlsheet.Range("MFAlarm").Offset(ivar + 1, 0).Value = My.Settings.referenceAlarmChar

                            Catch ex As Exception
                            End Try
                        End If

                    Next

                End If

            End If
            '変数参照
            reffieldlist = MdlProject.GetListOfCallFieldList(methodlist(idxMethod).callfieldlist, dosort)


            ' Referenced variables are filled like the table on the class sheet, or the section is
            ' deleted.
            If (reffieldlist.Count > 0) And (My.Settings.DoGenMethodRefVer = True) Then
                '参照変数がある

                If InsertRows("MRNo", reffieldlist.Count, xlsheet, xlapp) Then

                    For iref As Integer = 0 To reffieldlist.Count - 1

                        '行番号設定
                        Try
                            xlsheet.Range("MRNo").Offset(iref + 1, 0).Value = iref + 1
                        Catch ex As Exception
                        End Try

                        'クラス名
                        Try
                            ' imethod -1 always makes a link to the class's index sheet.
                            HyperlinksClassMethod2(xlbook, xlapp, _
                                                       reffieldlist(iref).classname, -1, reffieldlist(iref).classname, True, xlsheet, _
                                                       "MRClass", _
                                                       iref + 1, _
                                                       0)

                        Catch ex As Exception

                        End Try

                        '変数名
                        Try
                            xlsheet.Range("MRName").Offset(iref + 1, 0).Value = "'" & reffieldlist(iref).name
                        Catch ex As Exception
                        End Try

                        '概説
                        Try
                            xlsheet.Range("MRSummary").Offset(iref + 1, 0).Value = "'" & reffieldlist(iref).summary
                        Catch ex As Exception
                        End Try

                        '型
                        Try
                            xlsheet.Range("MRtype").Offset(iref + 1, 0).Value = "'" & GetLastWord(reffieldlist(iref).fieldType.ToString)
                        Catch ex As Exception
                        End Try

                    Next

                End If

            Else

                DeleteRows("MRNo", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlsheet, xlapp)

            End If

            'コールメソッド
            calllist = methodlist(idxMethod).callmethodlist
            ' The subcodes M and N select the MM and MN named cells, for the methods this one
            ' calls and the methods that call it.
            outputRefMethodlist(calllist, "M", xlbook, xlapp, xlsheet, dosort, My.Settings.DoGenMethodCallMethod)


            'コールドメソッド
            calledlist = methodlist(idxMethod).calledmethodlist

            outputRefMethodlist(calledlist, "N", xlbook, xlapp, xlsheet, dosort, My.Settings.DoGenMethodCalledMethod)

            '階層
            If dooutputdetail And My.Settings.DoGenMethodHierarchy Then
                ' The call tree starts at this method; the class's full name lets methods of the
                ' same class appear under their short name alone.
                OutputMethodHierarchy(methodlist(idxMethod), xlsheet, xlapp, classlist(idxClass - 1).fullName)
            Else
                DeleteRows("Mhierarchy", My.Settings.excelHierarchyTitlerow, 0, xlsheet, xlapp)
            End If
            'ソース

            Try
                Dim slist As List(Of String)
                ' iretNest carries the nesting depth from one source line to the next through
                ' GetNestedStatement's ByRef argument; the first line sets it to 1.
                Dim iretNest As Integer = 0
                slist = methodlist(idxMethod).srcList
                ' No rows are inserted for the source; each line goes into its own row below
                ' Msource.
                If slist.Count > 0 And My.Settings.DoGenMethodSource Then
                    For isrc As Integer = 0 To slist.Count - 1
                        ' The apostrophe keeps each line as text, even when it starts with = or a
                        ' digit.
                        xlsheet.Range("Msource").Offset(isrc + 1, 0).Value = "'" & GetNestedStatement(slist, isrc, iretNest)
                    Next
                Else
                    DeleteRows("Msource", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlsheet, xlapp)

                End If

            Catch ex As Exception
            End Try
            xlsheet.Range("A1").Select()
        Catch ex As Exception
            gMessagelist.Add("メソッド詳細説明シート生成処理で例外が発生しました。" & "[" & filename & "]")
            gMessagelist.Add(ex.Message.ToString)
            gmessageStyle = MsgBoxStyle.Critical
            Return False
        Finally
            ReleaseComObject(xlsheet)
        End Try
        Return True
    End Function

    '引数なしの表示
    Public Sub outputNoParam(ByVal xlSheet As Excel.Worksheet, _
                             ByVal xlapp As Excel.Application, _
                             ByVal name As String)
        ' Replaces a table with the word なし: the named row and the row below it are deleted, and
        ' the word goes into the cell where the named cell was, which now holds the row that moved
        ' up.
        Dim rowofNoParam As Integer
        Dim colOfNoParam As Integer
        Try
            xlSheet.Range(name).Select()
            rowofNoParam = xlapp.Selection.row
            colOfNoParam = xlapp.Selection.column
            DeleteRows(name, 0, 1, xlSheet, xlapp)
            xlSheet.Cells(rowofNoParam, colOfNoParam).Value = "なし"
        Catch ex As Exception
        End Try
    End Sub

    'ネストかどうかを調査し、その結果をネストに応じて挿入文字列を編集して返す関数
    Public Function GetNestedStatement(ByVal slist As List(Of String), ByVal isrc As Integer, _
                                       ByRef col As Integer) As String
        ' Indents one source line for display and updates col, the depth the next line starts
        ' from. The first line is returned unchanged and sets the depth to 1; blank lines return
        ' an empty string and keep the depth. The first token is looked up in gVbNestKeywordlist,
        ' whose order splits keywords into openers, middle keywords and closers.
        Dim tokens As List(Of String)
        Dim ireserve As Integer
        Dim refstr As String

        If isrc = 0 Then
            col = 1
            Return slist(isrc)
        End If
        If slist(isrc).Trim() = String.Empty Then
            Return String.Empty
        End If
        '予約語のリストから、文字列の最初の単語が見つかれば、ネスト付加をするという手法
        tokens = MdlProject.GetTokenList(slist(isrc))
        ' An index up to gLastNestOpenKeyword is an opener, up to gLastNestMiddleKeyword a middle
        ' keyword, and above that a closer; -1 means an ordinary line.
        ireserve = MdlProject.indexOfKeywordList(MdlProject.gVbNestKeywordlist, tokens(0))
        If (ireserve < 0) Then
            ' Ordinary lines are indented four spaces per level, and col stays.
            Return prefixSpace(col) + slist(isrc)
        End If
        ' Openers are printed with the indent of the depth before it rises.
        refstr = prefixSpace(col)
        ' Keywords up to gLastNestOpenKeyword open a block: the line is printed at the current
        ' depth and the depth rises by one. SELECT rises by two, because its Case lines sit one level in and
        ' its body another. For example, at col 1 the opening line gets 4 spaces and the following
        ' lines get 8.
        If ireserve <= MdlProject.gLastNestOpenKeyword Then
            col += 1
            If tokens(0).ToUpper() = "SELECT" Then
                col += 1
            End If
        ElseIf ireserve <= MdlProject.gLastNestMiddleKeyword Then
            ' A middle keyword is printed one level out and leaves the depth unchanged: at col 2
            ' it gets 4 spaces, and col returns to 2.
            col -= 1
            refstr = prefixSpace(col)
            col += 1
        Else
            ' Closers lower the depth and are printed at the new depth. END followed by a listed
            ' keyword lowers it by 1, or by 2 for END SELECT to undo its double rise; END alone or
            ' before an unlisted word lowers it by 0. Any other closer lowers it by 1, so End
            ' Select at col 3 leaves col 1 and is printed with 4 spaces.
            Dim colWork As Integer = 0
            If tokens(0).ToUpper() = "END" Then
                If tokens.Count > 1 Then
                    ireserve = MdlProject.indexOfKeywordList(MdlProject.gVbNestKeywordlist, tokens(1))
                    If (ireserve >= 0) Then
                        colWork = 1
                        If tokens(1).ToUpper() = "SELECT" Then
                            colWork = colWork + 1
                        End If
                    End If
                End If
            Else
                colWork = 1
            End If
            col = col - colWork
            refstr = prefixSpace(col)
        End If
        Return refstr + slist(isrc)

    End Function

    '階層数分のスペースを返す。階層数が０以下は0スペース
    Public Function prefixSpace(ByVal col As Integer) As String
        ' Four spaces per level: col 3 gives 12 spaces, and zero or a negative value gives none.
        If col <= 0 Then
            Return String.Empty
        End If
        Return Space(col * 4)
    End Function

    'コールメソッド、及び　コールドメソッド一覧表の作成
    Public Sub outputRefMethodlist(ByVal mlist As List(Of ClsMethodInfo), _
                                    ByVal subcode As String, _
                                    ByVal xlbook As Excel.Workbook, _
                                    ByVal xlapp As Excel.Application, _
                                    ByVal xlSheet As Excel.Worksheet, _
                                    ByVal dosort As Boolean, _
                                    ByVal dogen As Boolean)

        ' Collects mlist into uniquelist, sorts that copy when asked, and fills the table selected
        ' by subcode (MM for calling, MN for called) from it, or deletes the table when nothing
        ' remains or dogen is False.
        Dim minfo As ClsMethodInfo
        Dim refclass As ClsClassInfo
        Dim uniquelist As New List(Of ClsMethodInfo)

        '重複するメソッドを除く
        For icmlist As Integer = 0 To mlist.Count - 1

            minfo = mlist(icmlist)
            ' Entries that GetIndexOfMethodNo already finds in uniquelist are skipped, so each
            ' method is listed once. Sorting then applies to this copy, not to mlist.
            If GetIndexOfMethodNo(uniquelist, minfo) < 0 Then
                uniquelist.Add(minfo)
            End If
        Next


        If dosort Then
            uniquelist.Sort(AddressOf MdlAsm.SortMethodByName)
        End If


        ' And evaluates both sides; the table is filled only when uniquelist has entries and dogen
        ' is True.
        If uniquelist.Count > 0 And dogen = True Then
            'コールしているメソッドがあればファイルへ出力
            If InsertRows("M" & subcode & "No", uniquelist.Count, xlSheet, xlapp) Then
                'メソッドがあれば

                For imlist As Integer = 0 To uniquelist.Count - 1
                    '行番号設定
                    Try
                        xlSheet.Range("M" & subcode & "No").Offset(imlist + 1, 0).Value = imlist + 1
                    Catch ex As Exception
                    End Try

                    'クラス名
                    Try
                        HyperlinksClassMethod2(xlbook, xlapp, _
                                                   uniquelist(imlist).classname, -1, uniquelist(imlist).classname, True, xlSheet, _
                                                   "M" & subcode & "Class", _
                                                   imlist + 1, _
                                                   0)
                    Catch ex As Exception
                    End Try
                    'メソッド名
                    Try
                        'クラス情報を取り出す。
                        refclass = Nothing
                        ' The method name is read from the target class's own methodList at index
                        ' methodno, and the link goes to the sheet numbered methodno + 1 in that
                        ' class's file. A class not in gClassList leaves the cell empty.
                        If getClassInfo(gClassList, uniquelist(imlist).classname, refclass) Then
                            HyperlinksClassMethod2(xlbook, xlapp, _
                                                       uniquelist(imlist).classname, uniquelist(imlist).methodno, _
                                                       refclass.methodList(uniquelist(imlist).methodno).shortName, My.Settings.DoGenMethodDoc, xlSheet, _
                                                       "M" & subcode & "method", _
                                                       imlist + 1, _
                                                       0)
                        End If

                    Catch ex As Exception
                    End Try

                    '概説
                    Try
                        xlSheet.Range("M" & subcode & "Summary").Offset(imlist + 1, 0).Value = "'" & uniquelist(imlist).summary
                    Catch ex As Exception
                    End Try

                Next
            End If
        Else
            DeleteRows("M" & subcode & "No", My.Settings.excelItemListStartRow, My.Settings.excelItemListEndRow, xlSheet, xlapp)
        End If

    End Sub

    '指定キーが何番目にあるかを返す、ない場合は-1を返す
    Public Function indexofHierchy(ByVal lst As List(Of clsHierchy), ByVal key As String) As Integer

        ' A linear search on key, ignoring case; the first match wins, and -1 means no match.
        For i As Integer = 0 To lst.Count - 1
            If lst(i).key.ToUpper = key.ToUpper Then
                Return i
            End If
        Next
        Return -1

    End Function

    'クラス階層
    Public Function OutputClassHierarchy(ByVal clist As List(Of ClsClassInfo), _
                                         ByVal xlsheet As Excel.Worksheet, _
                                         ByVal xlapp As Excel.Application, _
                                         ByVal nmspace As String) As Boolean

        ' Draws the class call tree. Node 0 is a root named after the assembly, followed by one
        ' node per class, with links taken from each class's calling list. The root's children are
        ' the startup class first, then each class that no listed class calls. After levels are
        ' set from these children, any node still at level 0 is hung under the root and walked
        ' too.
        Dim tlist As New List(Of clsHierchy)
        Dim maxlevel As Integer = 1
        Dim hierarchy As clsHierchy = New clsHierchy

        hierarchy.key = "#"

        hierarchy.name = gassemblyname
        hierarchy.display = gassemblyname
        tlist.Add(hierarchy)
        ' subclass False adds only the classes in clist itself, not their nested classes.
        EntryClassHierarchyName(clist, tlist, False, nmspace)
        ' Links each class to the classes it calls, and marks every called node with loopflg.
        EntryClassHierarchySubClassIndex(tlist, False)

        Dim workitem As clsHierchy
        For i As Integer = 1 To tlist.Count - 1
            workitem = tlist(i)
            ' The startup class, matched by full name without regard to case, becomes the first
            ' child of the root.
            If workitem.name.ToUpper = gstartup.ToUpper() Then
                tlist(0).childIndex.Add(i)
                Exit For
            End If
        Next
        For i As Integer = 1 To tlist.Count - 1

            workitem = tlist(i)
            ' Here loopflg means called by another class. Such nodes are not root children, and
            ' the flag is cleared because the walks below use it as a visit guard.
            If workitem.loopflg Then
                workitem.loopflg = False
                tlist(i) = workitem
            Else
                '起動はroot固定
                If workitem.name.ToUpper = gstartup.ToUpper() Then
                Else
                    tlist(0).childIndex.Add(i)

                End If

            End If
        Next
        ' With no root child a message is queued and the first class node is used instead; with no
        ' class node at all nothing is drawn.
        If tlist(0).childIndex.Count <= 0 Then
            gMessagelist.Add("ルートクラスを見つけることができませんでした。")
            If tlist.Count > 1 Then
                tlist(0).childIndex.Add(1)
            Else
                Return False
            End If
        End If
        For iroot As Integer = 0 To tlist(0).childIndex.Count - 1
            ' Root children start at level 1, and maxlevel collects the deepest level reached.
            setClassHierarchySub(tlist, tlist(0).childIndex(iroot), 1, maxlevel, 0)
        Next
        For i As Integer = 1 To tlist.Count - 1
            Dim ch As clsHierchy = tlist(i)
            ' A node still at level 0 was not reached from the roots, for example a class called
            ' only inside a cycle; it is attached to the root and walked from level 1.
            If ch.level = 0 Then
                tlist(0).childIndex.Add(i)
                setClassHierarchySub(tlist, i, 1, maxlevel, 0)
            End If
        Next

        OutPutHierarchy(tlist, xlsheet, xlapp, maxlevel, "Chierarchy")
        Return False
    End Function

    '各クラスネーム情報を設定する
    Public Sub EntryClassHierarchyName(ByVal clist As List(Of ClsClassInfo), _
                                           ByRef hlist As List(Of clsHierchy), _
                                           ByVal subclass As Boolean, _
                                           ByVal nmspace As String)

        ' Adds one node per class, with key classno, name the full name and display the name
        ' without the given namespace prefix, as on the class list. With subclass True, nested
        ' classes follow their parent through recursion.
        Dim hierarchy As clsHierchy
        Dim wstr As String

        '各クラスの階層情報を追加する
        For icls As Integer = 0 To clist.Count - 1


            hierarchy = New clsHierchy
            hierarchy.key = clist(icls).classno
            hierarchy.name = clist(icls).fullName
            wstr = clist(icls).fullName
            If nmspace.Trim <> String.Empty Then
                If Left(wstr.ToUpper, nmspace.Trim.Length + 1) = nmspace.Trim.ToUpper & "." Then
                    wstr = Mid(wstr, nmspace.Trim.Length + 2)
                End If
            End If

            hierarchy.display = wstr


            hlist.Add(hierarchy)
            If subclass AndAlso clist(icls).subClassList.Count > 0 Then
                EntryClassHierarchyName(clist(icls).subClassList, hlist, subclass, nmspace)
            End If

        Next


    End Sub

    '各クラスの子クラスのIndexを設定する
    Public Sub EntryClassHierarchySubClassIndex(ByVal hlist As List(Of clsHierchy), ByVal subclass As Boolean)
        ' Links each class node to the nodes of the classes it calls. With subclass True, each
        ' called class that has a node is linked directly; otherwise setReferenceOnlyParent also
        ' follows calls through classes that have no node. Each linked child gets loopflg set,
        ' marking it as called.
        Dim hcls As ClsClassInfo
        Dim wchil As Integer
        Dim wstr As String
        Dim ic As ClsClassInfo
        Dim rlist As List(Of String)

        If subclass Then
            For ihier As Integer = 1 To hlist.Count - 1


                hcls = Nothing
                If getClassInfo(gClassList, hlist(ihier).name, hcls) Then
                    'コールクラスだけをインデックスに出す。
                    For ical As Integer = 0 To hcls.callClassList.Count - 1
                        wstr = hcls.callClassList(ical).classno
                        wchil = indexofHierchy(hlist, wstr)
                        'コールクラスの場合は先のクラスはインデックスを持たない
                        If wchil > 0 Then
                            ' wchil above 0 leaves out both the root at index 0 and a missing node
                            ' (-1).
                            hlist(ihier).childIndex.Add(wchil)
                            hlist(wchil).loopflg = True
                        End If
                    Next
                End If

            Next
        Else
            For ihier As Integer = 1 To hlist.Count - 1

                ic = Nothing
                rlist = New List(Of String)
                If MdlAsm.getClassInfo(gClassList, hlist(ihier).name, ic) Then

                    setReferenceOnlyParent(hlist, ihier, ic.callClassList, rlist)


                End If
            Next


        End If

    End Sub

    '参照の場合
    Public Function setReferenceOnlyParent(ByVal hlist As List(Of clsHierchy), ByVal idx As Integer, ByVal childClasslist As List(Of ClsClassInfo), ByVal looplist As List(Of String)) As Boolean
        ' Adds to node idx the nodes of the classes in childClasslist, once each. A called class
        ' without a node is looked through: its own calls are followed recursively, so a call from
        ' A through an unlisted B to C links A to C. looplist holds the full names already
        ' followed, which stops cycles among unlisted classes.
        Dim widx As Integer

        For ircld As Integer = 0 To childClasslist.Count - 1
            widx = indexofHierchy(hlist, childClasslist(ircld).classno)
            If widx > 0 Then
                If hlist(idx).childIndex.IndexOf(widx) < 0 Then
                    hlist(idx).childIndex.Add(widx)
                    hlist(widx).loopflg = True
                End If
            Else
                If MdlProject.indexOfList(looplist, childClasslist(ircld).fullName) < 0 Then
                    looplist.Add(childClasslist(ircld).fullName)
                    setReferenceOnlyParent(hlist, idx, childClasslist(ircld).callClassList, looplist)
                End If
            End If

        Next
    End Function



    'メソッド階層
    Public Function OutputMethodHierarchy(ByVal minfo As ClsMethodInfo, _
                                           ByVal xlsheet As Excel.Worksheet, _
                                           ByVal xlapp As Excel.Application, _
                                           ByVal classname As String) As Boolean

        ' Builds the call tree of minfo with setMethodHierarchy from level 0, then draws it under
        ' Mhierarchy; midx receives the deepest level.
        Dim tlist As New List(Of clsHierchy)

        Dim midx As Integer

        midx = 0
        setMethodHierarchy(tlist, minfo, 0, midx, classname)
        OutPutHierarchy(tlist, xlsheet, xlapp, midx, "Mhierarchy")

        Return False

    End Function

    '階層情報を出力する
    Public Function OutPutHierarchy(ByVal hlist As List(Of clsHierchy), _
                               ByVal xlsheet As Excel.Worksheet, _
                               ByVal xlapp As Excel.Application, _
                               ByVal maxlevel As Integer, _
                               ByVal name As String)


        ' Places one rectangle per node. The column is the node's level, one cell width per level
        ' from the left of the named cell, and the nodes of each level are spread evenly over a
        ' band as tall as 2 * maxseq cells. Shapes are named H_ plus the node index so that
        ' OutputHierachyReference can find them.
        Dim bx, by As Single
        Dim llx, lly As Single
        '各レベルのアイテムの数
        Dim levelitemcount() As Integer
        'シェイプ
        Dim lshape As Excel.Shape
        Dim maxseq As Integer
        Dim litem As clsHierchy
        Dim wcy As Single
        Dim wx, wy As Integer
        Dim wh As Single
        Dim wwh As Single
        Dim row As Integer
        Dim wseq As Integer

        Try
            ' maxlevel is the upper bound, so levels 0 to maxlevel each get a counter.
            ReDim levelitemcount(maxlevel)

            '各レベル内の順番と最大順番を求める
            maxseq = 0
            ' seq becomes each node's 1-based order within its level, in list order, and maxseq
            ' becomes the size of the most crowded level.
            For i As Integer = 0 To hlist.Count - 1
                litem = hlist(i)
                levelitemcount(litem.level) += 1
                litem.seq = levelitemcount(litem.level)
                If maxseq < litem.seq Then
                    maxseq = litem.seq
                End If
                hlist(i) = litem
            Next


            xlsheet.Range(name).Select()

            ' The named cell's position and size are read before any rows are inserted, and all
            ' shapes are laid out from them.
            by = xlapp.Selection.top
            bx = xlapp.Selection.left
            lly = xlapp.Selection.height
            llx = xlapp.Selection.width
            lshape = Nothing

            ' The band is two cell heights per slot of the most crowded level, so 3 slots at 15
            ' points give 90.
            wcy = maxseq * lly * 2

            ' The row is kept, and maxseq * 2 rows are then inserted there so that the sheet gains
            ' as many rows as the band is tall.
            row = xlapp.Selection.row

            'セルに行を挿入
            InsertRows2(name, maxseq * 2, xlsheet, xlapp)

            '次行の選択
            xlapp.Rows(row).select()


            For i As Integer = 0 To hlist.Count - 1

                litem = hlist(i)
                ' wx and wy are Integer, so positions are rounded to whole points.
                wx = litem.level * llx + bx
                wh = levelitemcount(litem.level)
                wseq = litem.seq
                wwh = wcy / wh
                ' Centres each node in its slot: with a band of 90, two nodes in the level and a
                ' height of 15, the slots are 45 tall and the nodes' tops are 15 and 60 below the
                ' band's top.
                wy = (wseq - 1) * wwh + by + wwh / 2 - lly / 2
                ' The width is 80 percent of the cell width, leaving a gap between columns for the
                ' connectors.
                lshape = xlsheet.Shapes.AddShape(Type:=Office.MsoAutoShapeType.msoShapeRectangle, _
                                          Left:=wx, _
                                          Top:=wy, _
                                          Width:=llx * 0.8, _
                                          Height:=lly)
                lshape.Name = "H_" & CStr(i)
                lshape.TextFrame.Characters().Text = litem.display
                lshape.TextFrame.Characters().Font.Color = 8
                lshape.Line.Weight = 0.75
                lshape.Line.Visible = Office.MsoTriState.msoTrue
                lshape.Line.ForeColor.RGB = RGB(0, 0, 0)

            Next

            ReleaseComObject(lshape)


            'リンクを置く
            OutputHierachyReference(hlist, 0, xlsheet, xlapp)
            ' Connectors are drawn from the root only after all shapes exist, since both ends are
            ' looked up by name.
            Return True
        Catch ex As Exception
            Return False
        End Try


    End Function


    'リファレンス作成
    Public Function OutputHierachyReference(ByVal hlist As List(Of clsHierchy), _
                                        ByVal idx As Integer, _
                                        ByVal xlsheet As Excel.Worksheet, _
                                        ByVal xlapp As Excel.Application) As Boolean
        ' Draws an arrow from node idx to each of its children and recurses into children on a
        ' deeper level. loopflg now marks nodes already drawn from, so each node's arrows are
        ' drawn once; the hierarchy walks reset the flag after use.
        Dim litem As clsHierchy
        Dim ichil As Integer
        Dim childRange As Excel.ShapeRange = Nothing
        Dim parentRange As Excel.ShapeRange = Nothing
        Dim lshape As Excel.Shape = Nothing
        Dim level As Integer

        Try

            level = hlist(idx).level
            If hlist(idx).loopflg Then
                Return False
            Else
                litem = hlist(idx)
                litem.loopflg = True
                hlist(idx) = litem

            End If

            For i As Integer = 0 To hlist(idx).childIndex.Count - 1

                ichil = hlist(idx).childIndex(i)
                litem = hlist(ichil)
                Dim childLevel As Integer = litem.level

                parentRange = Nothing
                childRange = Nothing
                Try

                    ' A missing shape makes the lookup throw, leaving a range Nothing, and no
                    ' arrow is drawn to that child.
                    parentRange = xlsheet.Shapes.Range("H_" & CStr(idx))
                    childRange = xlsheet.Shapes.Range("H_" & CStr(ichil))

                Catch ex As Exception

                End Try

                If parentRange IsNot Nothing AndAlso childRange IsNot Nothing Then
                    ' A child on a deeper level gets a straight arrow; a child on the same or a
                    ' shallower level, which is a link back or sideways, gets an elbow connector.
                    If childLevel > level Then
                        lshape = xlsheet.Shapes.AddConnector( _
                            type:=Office.MsoConnectorType.msoConnectorStraight, _
                            beginX:=0, beginY:=0, endX:=20, endY:=20)
                    Else
                        lshape = xlsheet.Shapes.AddConnector( _
                            type:=Office.MsoConnectorType.msoConnectorElbow, _
                            beginX:=0, beginY:=0, endX:=20, endY:=20)
                    End If
                    lshape.Line.EndArrowheadStyle = Office.MsoArrowheadStyle.msoArrowheadTriangle
                    lshape.Line.ForeColor.RGB = RGB(0, 0, 0)
                    ' The connector is glued to both shapes, so it stays attached when they are
                    ' moved.
                    lshape.ConnectorFormat.BeginConnect(parentRange.Item(1), 4)
                    lshape.ConnectorFormat.EndConnect(childRange.Item(1), 2)

                End If
                ReleaseComObject(lshape)
                ReleaseComObject(parentRange)
                ReleaseComObject(childRange)
                ' Only deeper children are recursed into, so links back up the tree do not walk it
                ' again.
                If childLevel > level AndAlso hlist(ichil).childIndex.Count > 0 Then
                    OutputHierachyReference(hlist, ichil, xlsheet, xlapp)
                End If
            Next


            Return True


        Catch ex As Exception
            Return False

        Finally
            ReleaseComObject(lshape)
            ReleaseComObject(parentRange)
            ReleaseComObject(childRange)

        End Try


    End Function

    'メソッドを識別するキー文字列を返す
    Public Function GetMethodKeyString(ByVal minfo As ClsMethodInfo) As String
        ' A key such as App.Form1.Run<2> for method number 2; the number keeps apart overloads
        ' that share a name.
        Return minfo.classname & "." & minfo.name & "<" & minfo.methodno & ">"
    End Function

    'シート加工のために定義したクラス
    Public Class clsHierchy
        ''' <summary>
        ''' Full name of the class or method that the node stands for.
        ''' </summary>
        Public name As String  'クラス名(ネームスペース、＋）データ
        Public display As String    '表示名
        ''' <summary>
        ''' Lookup key, compared without regard to case by indexofHierchy.
        ''' </summary>
        Public key As String            'キー
        ''' <summary>
        ''' Depth in the tree, 0 for the root; the walks raise it to the deepest level at which the
        ''' node is reached.
        ''' </summary>
        Public level As Integer     '所属レベル
        ''' <summary>
        ''' Set by OutPutHierarchy to the node's 1-based position within its level.
        ''' </summary>
        Public seq As Integer       'レベル内の順番
        ''' <summary>
        ''' Indexes into the same hierarchy list.
        ''' </summary>
        Public childIndex As List(Of Integer)   '子要素へのIndex
        ''' <summary>
        ''' A reused flag: it marks classes called by another class while links are built, nodes
        ''' being walked while levels are assigned, and nodes already drawn from while connectors
        ''' are added.
        ''' </summary>
        Public loopflg As Boolean
        Public Sub New()
            name = String.Empty
            key = String.Empty
            display = String.Empty
            level = 0
            seq = 0
            loopflg = False
            childIndex = New List(Of Integer)

        End Sub
    End Class
    'メソッド階層情報を設定する
    Public Function setMethodHierarchy(ByVal hlist As List(Of clsHierchy), _
                                         ByVal minfo As ClsMethodInfo, _
                                         ByVal level As Integer, _
                                         ByRef maxlevel As Integer, _
                                          ByVal classname As String) As Integer
        ' Adds minfo, and recursively the methods it calls, to hlist, and returns minfo's node
        ' index. Nodes are keyed by GetMethodKeyString, so a method called from several places has
        ' one node and several parents.
        Dim idxspare As Integer
        Dim methodkey As String = GetMethodKeyString(minfo)
        Dim mlist As List(Of ClsMethodInfo)
        Dim id As Integer
        Dim hierarchy As clsHierchy


        idxspare = indexofHierchy(hlist, methodkey)


        hierarchy = New clsHierchy
        If idxspare >= 0 Then
            hierarchy = hlist(idxspare)
            ' A node still flagged is on the current call path, that is, a recursive call; its
            ' index is returned so that the caller links to it without walking it again.
            If hierarchy.loopflg Then
                Return idxspare
            End If
        Else
            ' Methods of the page's own class show their short name; others are prefixed with the
            ' last word of their class name.
            If classname = minfo.classname Then
                hierarchy.display = minfo.shortName
            Else
                hierarchy.display = GetLastWord(minfo.classname) & "." & minfo.shortName
            End If
            hierarchy.name = minfo.classname & "." & minfo.name

            hierarchy.key = methodkey


            hlist.Add(hierarchy)
            idxspare = hlist.Count - 1

        End If

        ' A node already in the list keeps the deepest level at which it has been reached. If it
        ' is met again at a deeper level, its level is raised and its calls are walked again,
        ' without linking a child twice. If it is met at the same or a shallower level, it is
        ' only linked as a child and not walked again.
        If hierarchy.level < level Then
            hierarchy.level = level
        ElseIf level <> 0 Then
            Return idxspare
        End If

        If maxlevel < level Then
            maxlevel = level
        End If


        mlist = minfo.callmethodlist
        If mlist.Count > 0 Then

            ' loopflg stays set while the calls are walked, so a call back to this method stops at
            ' the check above.
            hierarchy.loopflg = True
            hlist(idxspare) = hierarchy

            For i As Integer = 0 To mlist.Count - 1


                id = setMethodHierarchy(hlist, mlist(i), hierarchy.level + 1, maxlevel, classname)

                ' Each child index is added once, even when the method is called several times.
                If id >= 0 AndAlso hierarchy.childIndex.IndexOf(id) < 0 Then
                    hierarchy.childIndex.Add(id)
                    hlist(idxspare) = hierarchy
                End If
            Next
            hierarchy.loopflg = False
            hlist(idxspare) = hierarchy
        End If


        Return idxspare
    End Function

    ''' <summary>
    ''' Assigns levels down the class tree from node idx. A node reached deeper than before takes
    ''' the new level and walks its children one level further, while loopflg guards against cycles.
    ''' If A calls B and C and B calls C, then walking from A at 1 puts B at 2 and C at 3 through B,
    ''' in either order of A's children.
    ''' </summary>
    Public Sub setClassHierarchySub(ByRef hlist As List(Of clsHierchy), _
                                    ByVal idx As Integer, _
                                    ByVal level As Integer, _
                                    ByRef maxlevel As Integer, _
                                    ByVal parentDummyId As Integer)
        Dim mhier As clsHierchy
        Dim chil As Integer

        If hlist(idx).loopflg Then
            Exit Sub
        End If

        ' clsHierchy is a class, so mhier is the list's own node and its changes need no
        ' write-back.
        mhier = hlist(idx)
        If mhier.level < level Then
            mhier.level = level
            If mhier.level > maxlevel Then
                maxlevel = mhier.level
            End If
            If mhier.childIndex.Count > 0 Then

                mhier.loopflg = True

                chil = mhier.level + 1
                For i As Integer = 0 To mhier.childIndex.Count - 1

                    setClassHierarchySub(hlist, mhier.childIndex(i), chil, maxlevel, idx)

                Next
                mhier.loopflg = False

            End If

        End If

    End Sub

    'ヘルプファイル名を取得する関数
    Public Function GetClassDocFileName(ByVal idx As Integer, ByVal classlist As List(Of ClsClassInfo)) As String
        ' idx is 1-based.
        Dim classinfo As ClsClassInfo

        classinfo = classlist(idx - 1)

        Return GetClassDocFileName(classinfo)
    End Function

    'ヘルプファイル名を取得する関数
    Public Function GetClassDocFileName(ByVal classinfo As ClsClassInfo) As String
        ' Fills the settings pattern: ?no becomes the class number and ?class the class name, so
        ' ?no_?class.xls with 12 and Form1 gives 12_Form1.xls.
        Dim name As String = My.Settings.genClassDocFileName.Replace("?no", classinfo.classno)
        name = name.Replace("?class", classinfo.name)
        Return name

    End Function

    'ロングメソッド名を取得する関数
    Public Function getLongMethodName(ByVal minfo As ClsMethodInfo) As String

        ' Joins the parameter names, each shortened by GetLastWord, with commas after the method
        ' name; a method with no parameters gives Name().
        Dim retstr As String
        Dim bcstr As String
        Dim paramname As String
        retstr = minfo.name
        bcstr = "("
        For ipl As Integer = 0 To minfo.paramList.Count - 1
            If ipl > 0 Then
                bcstr = bcstr & ","
            End If
            paramname = GetLastWord(minfo.paramList(ipl).name)
            bcstr = bcstr & paramname
        Next
        bcstr = bcstr & ")"
        Return retstr + bcstr


    End Function

    'メソッドのリストからシートに表示するメソッド名を作成して返す関数
    Public Function getShortMethodName(ByVal mlists As List(Of ClsMethodInfo), ByVal idx As Integer) As String
        ' Appends a 1-based index in brackets when other entries share the name, compared with
        ' case: with three methods named Add, the second gives Add[2], and a unique name is
        ' returned as it is.
        Dim matchCount As Integer = 0
        Dim matchitem As Integer = 0
        Dim exstr As String
        For i As Integer = 0 To mlists.Count - 1
            If mlists(i).name = mlists(idx).name Then
                matchCount += 1
                If i = idx Then
                    matchitem = matchCount
                End If
            End If
        Next
        exstr = String.Empty
        If matchCount > 1 Then
            exstr = "[" & matchitem & "]"
        End If
        Return mlists(idx).name + exstr
    End Function

    '型名から名前空間を除いた名前を返す
    Public Function GetLastWord(ByVal str As String) As String
        ' Shortens a type name to its last dot-separated part and drops the generic arity after a
        ' backquote, so System.Collections.Generic.List`1 gives List. A name ending in ] is split
        ' by DivideBlacketString; the part inside the brackets is shortened by a recursive call
        ' and put back in brackets.
        Dim workstr As String
        Dim genstr As String
        Dim paramstr As String
        Dim tokens() As String
        Dim typeparam As Boolean
        workstr = str.Trim()
        genstr = String.Empty
        paramstr = String.Empty
        typeparam = False
        If Right(workstr, 1) = "]" Then
            typeparam = True

            DivideBlacketString(workstr, genstr, paramstr)

            paramstr = GetLastWord(paramstr)
        Else
            genstr = workstr
        End If

        If genstr <> String.Empty Then

            ' Split always returns at least one part, so a last part exists even when there is no
            ' dot.
            tokens = genstr.Split(New Char() {"."c})
            genstr = tokens(tokens.Length - 1)
            tokens = genstr.Split(New Char() {"`"c})
            genstr = tokens(0)
        End If

        If typeparam Then
            'パラメタがある型
            genstr = genstr & "[" & paramstr & "]"
        End If

        Return genstr
    End Function

End Module
End Namespace
