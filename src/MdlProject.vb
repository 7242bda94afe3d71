' Reads a Visual Basic project file to list its source members and forms. It then parses each
' source file one logical line at a time and attaches comments, local variables, method source
' text, events and cross-references to the class information held in gClassList.
' GetProjectMemberList fills the global project lists. AnalyzeVBSourceFile joins continuation
' lines and passes the result to AnalyzeVBSourceList, which runs a line-by-line state machine kept
' in gSourceInfo across type declarations, enum bodies, method bodies and End statements. Events,
' the namespace tree and method source are recorded on pass 1; reference resolution through As
' clauses, fields, methods, parents, imports and namespaces runs only on later passes.
' VBKeywordTabInit must run first, because every parser step looks up keywords in the tables it
' fills.
Option Explicit On
Option Strict On

Module MdlProject
    ''' <summary>
    ''' Parsing state for the file being analysed. AnalyzeVBSourceList resets it through init at the
    ''' start of each call, and helpers receive it ByRef when they must move its line position or
    ''' change the current class or method.
    ''' </summary>
    Private gSourceInfo As typSourceInfo
    ''' <summary>
    ''' Assigned only at the end of a successful GetProjectMemberList. After a failed call it still
    ''' names the previously loaded project, even though the member and form lists have already been
    ''' cleared.
    ''' </summary>
    Public gProjectPathName As String = String.Empty        ' プロジェクトファイル名
    Public gmemberList As New List(Of String)               ' プロジェクトメンバファイル
    ''' <summary>
    ''' Compile items whose SubType child is Form. A file can appear here and in gmemberList at the
    ''' same time, and it stays here even if a later child element keeps it out of gmemberList.
    ''' </summary>
    Public gformList As New List(Of String)                 ' フォームファイル
    ''' <summary>
    ''' Directory of the project file. Member paths and the Application.myapp lookup are resolved
    ''' against it.
    ''' </summary>
    Public gdir As String = String.Empty                              ' プロジェクトファイルのディレクトリ
    Public gprojectname As String = String.Empty                      ' プロジェクト名
    ''' <summary>
    ''' Text of the RootNamespace element, or empty when the element is absent. It becomes the
    ''' prefix of gstartup when the startup object is the My application class.
    ''' </summary>
    Public grootname As String = String.Empty
    Public gassemblyname As String = String.Empty            ' アセンブリ名
    ''' <summary>
    ''' Starts as the StartupObject text and may be replaced with the root namespace plus the
    ''' MainForm read from Application.myapp.
    ''' </summary>
    Public gstartup As String = String.Empty                 ' スタートアップオブジェクト
    Public gVbNestKeywordlist As New List(Of String)        ' VB予約語ネスト
    Public gVbKeywordList As New List(Of String)            ' VB予約語テーブル
    ''' <summary>
    ''' Both constants are positions in gVbNestKeywordlist. Indices 0 through 10 (Do to Function)
    ''' open a block, 11 through 15 are middle keywords, and the rest close one. They stay correct
    ''' only while VbNestKeywordlistinit adds its items in the same order.
    ''' </summary>
    Public Const gLastNestOpenKeyword As Integer = 10       ' last block opener in gVbNestKeywordlist
    Public Const gLastNestMiddleKeyword As Integer = 15     ' last of Case, Catch, Else, ElseIf, Finally

    ''' <summary>
    ''' Type-declaring keywords. A declaration is recognised by the first of these tokens that is
    ''' not the last token, and its name is the token after it; End plus one of these closes the
    ''' type.
    ''' </summary>
    Private decProgList As New List(Of String)     ' プログラム宣言ステートメント
    Private decFuncList As New List(Of String)     ' Function、Sub宣言ステートメント
    ''' <summary>
    ''' Keywords that start a local declaration inside a method body. Unlike the other tables,
    ''' declocalverlistInit adds to it without clearing it first; lookups return the first match, so
    ''' repeated entries do not change the result.
    ''' </summary>
    Private declocalverlist As New List(Of String)
    ''' <summary>
    ''' Modifiers, As and punctuation skipped by declareClassFieldStatement. Every other token on a
    ''' field line, including the type after As, is tried as a field name of the current class.
    ''' </summary>
    Private decclsfieldList As New List(Of String) ' フィールド宣言ステートメント

    ' 名前空間情報
    Public gNamespaceList As New List(Of typNamespaceInfo)

    ''' <summary>
    ''' プロジェクトメンバリスト取得
    ''' </summary>
    ''' <param name="projectPath">プロジェクトファイル</param>
    ''' <param name="doSort">ソート実行フラグ</param>
    ''' <returns>True:正常取得、False:異常</returns>
    ''' <remarks></remarks>
    Public Function GetProjectMemberList(ByVal projectPath As String, ByVal doSort As Boolean) As Boolean

        ' Any exception raised while reading or walking the XML is caught by the outer handler,
        ' which adds the message to gMessagelist and returns False.
        Try
            Dim xmllist As System.Xml.XmlNodeList
            Dim xdoc As New Xml.XmlDocument
            Dim filename As String
            Dim i As Integer
            Dim xnode As System.Xml.XmlNode
            Dim childlist As System.Xml.XmlNodeList
            Dim j As Integer

            ' Clearing first means a call that fails part way leaves empty lists rather than the
            ' previous project's members.
            gmemberList.Clear()
            gformList.Clear()

            '   プロジェクトファイルの存在をチェック
            If Not My.Computer.FileSystem.FileExists(projectPath) Then
                ' A missing file is reported without setting gmessageStyle, unlike the exception
                ' path below.
                gMessagelist.Add("指定したプロジェクトファイルが見つかりません。")
                Return False
            End If

            '   プロジェクトファイルのディレクトリを取得
            gdir = System.IO.Path.GetDirectoryName(projectPath)
            '   プロジェクト名を取得
            gprojectname = System.IO.Path.GetFileNameWithoutExtension(projectPath)

            '   XMLで読み込み
            xdoc.XmlResolver = Nothing
            ' The resolver is set to Nothing on the line above, so Load reads the project without
            ' fetching external resources. Malformed XML throws here and is handled by the outer
            ' Catch.
            xdoc.Load(projectPath)

            '   名前空間、アセンブリ名、スタートアップオブジェクトを取得
            grootname = GetxmlInnerText("RootNamespace", xdoc)
            ' GetxmlInnerText returns an empty string when a tag is absent, so these globals are
            ' never Nothing after this point.
            gassemblyname = GetxmlInnerText("AssemblyName", xdoc)
            gstartup = GetxmlInnerText("StartupObject", xdoc)

            '   プロジェクトメンバの各ファイルをリストアップ
            xmllist = xdoc.GetElementsByTagName("Compile")

            ' プロジェクトメンバ数分ループ
            For i = 0 To xmllist.Count - 1
                ' Reset for each Compile element. Only the child elements of the current element
                ' can set it.
                Dim noEntry As Boolean = False                      'リストに加えない

                ' GetNamedItem returns Nothing when there is no Include attribute. Reading
                ' InnerXml from Nothing then throws, which ends the whole scan through the outer
                ' Catch.
                xnode = xmllist(i).Attributes.GetNamedItem("Include") '   Include要素を取得
                filename = xnode.InnerXml                       '   プロジェクトメンバファイル名

                '   メンバファイル名の先頭が"My Project\"に一致する場合はリストに加えない
                If Left(filename, "My Project\".Length).ToUpper = "My Project\".ToUpper Then
                    ' The prefix test is case-insensitive, so "my project\Settings.Designer.vb" is
                    ' excluded just as "My Project\Resources.resx" is.
                    noEntry = True                      ' My Project配下のファイルはメンバに追加しない
                Else

                    ' メンバファイル下の子要素が存在する場合
                    If xmllist(i).HasChildNodes Then

                        ' The child elements are examined in document order, and the first AutoGen
                        ' or DependentUpon child decides the outcome.
                        childlist = xmllist(i).ChildNodes   ' 子要素ノードリストの取得

                        For j = 0 To childlist.Count - 1    ' 子要素のループ
                            ' Element names are upper-cased, so AutoGen, autogen and AUTOGEN are
                            ' treated the same.
                            Select Case childlist(j).Name.ToUpper   ' 要素名のUpperでスイッチ

                                Case "AUTOGEN"  ' 自動生成されたもの
                                    ' With doAnalyzeAutoGen True the file is kept. Exit For stops
                                    ' the scan, so a SubType element after AutoGen is never
                                    ' examined.
                                    noEntry = Not My.Settings.doAnalyzeAutoGen      '設定値により追加フラグを決定
                                    Exit For

                                Case "DEPENDENTUPON"    ' 他のメンバに従属するもの
                                    ' Files such as Form1.Designer.vb that depend on another
                                    ' member are not analysed on their own.
                                    noEntry = True      ' メンバに追加しない
                                    Exit For

                                Case "SUBTYPE"  ' サブタイプ
                                    ' The scan continues after this case, so a SubType Form
                                    ' followed by DependentUpon puts the file in gformList but
                                    ' keeps it out of gmemberList.
                                    If childlist(j).InnerText.ToUpper = "FORM" Then ' VBのウインドウ
                                        gformList.Add(filename)    ' 結果のFormリストに追加
                                    End If

                                Case Else
                            End Select
                        Next
                    End If
                End If

                ' Files that were not excluded are added in project order. Duplicate Include
                ' values are not filtered.
                If noEntry = False Then     ' メンバリストへの追加フラグチェック
                    gmemberList.Add(filename)   ' メンバリストに追加
                End If
            Next

            '   プロジェクトメンバが一個もなかったらエラー
            If gmemberList.Count < 1 Then
                ' An empty project is treated as an error, so callers can rely on at least one
                ' member after True is returned.
                gMessagelist.Add("プロジェクトメンバファイルが1件も見つかりませんでした。")
                Return False
            End If

            ' Sorting happens after the form list is built, and it affects only gmemberList.
            If doSort Then gmemberList.Sort()   ' メンバリストをソート

            '   スタートアップオブジェクトにMyApplicationが指定されていればApplication.myappのMainFormを取得する
            If gstartup.IndexOf(".My.MyApplication") > 0 Then
                ' IndexOf must be greater than zero, so the text must occur after some leading
                ' namespace, as in "App.My.MyApplication".
                filename = My.Computer.FileSystem.CombinePath(gdir, "My Project\Application.myapp")
                If My.Computer.FileSystem.FileExists(filename) Then
                    ' Failures reading Application.myapp are ignored, and gstartup keeps the
                    ' StartupObject value read earlier.
                    Try
                        xdoc = New Xml.XmlDocument
                        xdoc.XmlResolver = Nothing
                        xdoc.Load(filename)
                        ' For RootNamespace "App" and MainForm "Form1" the result is "App.Form1".
                        ' Without a MainForm element it becomes "App.".
                        gstartup = grootname & "." & GetxmlInnerText("MainForm", xdoc)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Catch ex As Exception
            ' Both messages go to the shared gMessagelist, and the critical style tells the caller
            ' to show them as an error.
            gMessagelist.Add("プロジェクトファイルの解析時に例外が発生しました。")
            gMessagelist.Add(ex.Message.ToString)
            gmessageStyle = MsgBoxStyle.Critical
            Return False
        End Try

        ' Reached only when no exception occurred, so the project path is recorded only for a
        ' project whose members were read.
        gProjectPathName = projectPath  ' プロジェクトファイルをセット
        Return True
    End Function

    ''' <summary>
    ''' index0のInnerText取得
    ''' </summary>
    ''' <param name="name">要素名</param>
    ''' <param name="xdoc">XmlDocument</param>
    ''' <returns>テキスト値</returns>
    ''' <remarks></remarks>
    Public Function GetxmlInnerText(ByVal name As String, ByVal xdoc As System.Xml.XmlDocument) As String

        Dim xmllist As System.Xml.XmlNodeList
        Dim retval As String = String.Empty

        ' GetElementsByTagName searches the whole document at any depth, so the first element with
        ' that name in document order wins.
        xmllist = xdoc.GetElementsByTagName(name)
        If xmllist.Count > 0 Then
            retval = xmllist(0).InnerText
        End If

        ' An empty string is returned when the tag is absent or its text is empty. Callers cannot
        ' tell these two cases apart.
        Return retval
    End Function

    ''' <summary>
    ''' VBソースファイルの解析
    ''' </summary>
    ''' <param name="filename">読み込むファイル名</param>
    ''' <param name="encode">読み込むファイルのエンコーディング</param>
    ''' <param name="member"></param>
    ''' <returns>True:正常取得、False:異常</returns>
    ''' <remarks></remarks>
    Public Function AnalyzeVBSourceFile(ByVal filename As String, ByVal encode As String, ByVal member As String, ByVal pass As Integer) As Boolean
        ' Declared outside the Try so that the Finally block can close it whatever happens.
        Dim srcstream As System.IO.StreamReader = Nothing
        ' Collects one entry per logical line, after continuation lines have been joined.
        ' Positions reported later as [isrc] count these entries, not physical lines.
        Dim srclist As New List(Of String)

        Try
            Dim line As String
            Dim conline As String

            ' ファイルをencodeの指定する文字コードで開く
            If encode.ToUpper = "UTF-8N" Then
                ' "UTF-8N" (case-insensitive) uses the StreamReader default, which detects a byte
                ' order mark and otherwise reads UTF-8. Any other name goes to
                ' Encoding.GetEncoding, which throws for unknown names; the Catch below reports
                ' that.
                srcstream = New System.IO.StreamReader(filename)    ' 文字コード自動判別
            Else                                                    ' 文字コード指定
                srcstream = New System.IO.StreamReader(filename, System.Text.Encoding.GetEncoding(encode))
            End If

            line = String.Empty
            conline = String.Empty
            ' Each pass reads one physical line. The Nothing test keeps the final read from adding
            ' an entry.
            Do
                line = srcstream.ReadLine   ' 1行読み込み
                If line IsNot Nothing Then
                    ' A line is joined only if it has no comment and its last two characters are
                    ' exactly a space and an underscore, so trailing blanks after the underscore
                    ' stop the joining.
                    If haveComment(line) < 0 And Right(line, 2) = " _" Then    ' コメント以外の行末に" _"がある場合
                        ' Trace: "Dim a As _" stores "Dim a As"; the next line "Integer" then
                        ' produces "Dim a As Integer", because ConcateContinueLine inserts one
                        ' space.
                        conline = ConcateContinueLine(conline, Left(line, line.Length - 2))  ' 行連結
                    Else
                        ' The continued text plus this line forms one entry, and the buffer is
                        ' emptied for the next statement.
                        srclist.Add(ConcateContinueLine(conline, line))   ' リスト変数に追加
                        conline = String.Empty
                    End If
                End If
            Loop Until line Is Nothing  ' 最終行まで

            ' Keeps the text of a file whose last line ends with a continuation mark, which would
            ' otherwise be lost.
            If conline <> String.Empty Then srclist.Add(conline)   ' 連結途中だった行があればリスト変数に追加
            ' The return value is not used; errors inside the analysis surface as exceptions and
            ' are reported below.
            AnalyzeVBSourceList(srclist, member, pass)  ' ソースファイル解析

        Catch ex As Exception
            gMessagelist.Add("'" & filename & "'ソースファイルの解析で例外が発生しました。")
            gMessagelist.Add(ex.Message.ToString)
            gmessageStyle = MsgBoxStyle.Critical
            Return False
        Finally
            ' Runs on success and on failure, so the file handle is released even when the
            ' analysis throws.
            If srcstream IsNot Nothing Then srcstream.Close()
        End Try

        Return True
    End Function

    ''' <summary>
    ''' PlainScr内でのコメント文(')の開始位置を探す
    ''' </summary>
    ''' <param name="src">コードテキスト</param>
    ''' <returns>コメント開始位置、-1:見つからない場合</returns>
    ''' <remarks></remarks>
    Public Function haveComment(ByVal src As String) As Integer
        ' A line whose trimmed text starts with "REM " counts as a comment from position 0,
        ' however far it is indented.
        If Left(src.Trim.ToUpper, "REM ".Length) = "REM " Then
            Return 0
        End If

        ' Each double quote flips the in-string state, so a doubled quote inside a literal flips
        ' it twice and leaves it unchanged.
        Dim isString As Boolean = False
        Dim i As Integer

        ' The loop index is 1-based for Mid, but the returned position is 0-based.
        For i = 1 To src.Length
            Select Case Mid(src, i, 1)  ' i番目文字

                Case """"   ' 文字列開始かどうか
                    isString = Not isString

                Case "'"    ' コメント開始かどうか
                    If Not isString Then    ' 文字列中でない場合
                        ' Trace: for the line x = "a'b" ' c, the apostrophe inside the quotes is
                        ' skipped, the one at the eleventh character returns 10, and CutComment
                        ' then takes Left(src, 10) as code and Mid(src, 11) as the comment.
                        Return i - 1    ' コメント開始位置を呼び出し側に返す
                    End If
            End Select
        Next

        Return -1
    End Function

    ''' <summary>
    ''' 継続行の結合
    ''' </summary>
    ''' <param name="cont">継続行文字列</param>
    ''' <param name="src">連結対象行文字列</param>
    ''' <returns>継続行文字列</returns>
    ''' <remarks></remarks>
    Public Function ConcateContinueLine(ByVal cont As String, ByVal src As String) As String
        ' The new part is always trimmed. The accumulated text is returned as it is, and only its
        ' blankness is tested.
        src = src.Trim  ' 前後の空白を削除

        If cont.Trim <> String.Empty Then
            ' A single space replaces the line break, so "a," followed by "b)" becomes "a, b)".
            Return cont & " " & src
        Else
            Return src
        End If
    End Function

    ''' <summary>
    ''' VBプログラム解析
    ''' </summary>
    ''' <param name="srclist">ソース全体リスト</param>
    ''' <param name="member">VBプログラムソースファイル名</param>
    ''' <returns>False</returns>
    ''' <remarks></remarks>
    Public Function AnalyzeVBSourceList(ByVal srclist As List(Of String), ByVal member As String, ByVal pass As Integer) As Boolean

        ' Resets the per-file state, including the class stack, imports, With targets and
        ' collected comments, before any line is read.
        gSourceInfo.init(member, srclist)

        ' isrc is a field of gSourceInfo so that the helpers receiving the structure ByRef can
        ' read the current line through it.
        While gSourceInfo.isrc < srclist.Count                                        ' ソースリスト終了までループ

            ' Comment-only lines are added to comlist and yield an empty result. A trailing
            ' comment is returned in comment with its apostrophe.
            gSourceInfo.src = CutComment(srclist(gSourceInfo.isrc), gSourceInfo.comment, gSourceInfo.comlist)

            If gSourceInfo.src = String.Empty Then
                ' Jumping past the comlist.Clear further down lets a block of comment and blank
                ' lines accumulate until the next code line can use them as a summary.
                GoTo L1
            End If

            gSourceInfo.tokenlist = GetTokenList(gSourceInfo.src)

            ' Namespace and End Namespace lines only push or pop namespacelist. Because they also
            ' skip the clear, comments placed before a Namespace line pass on to the next
            ' declaration.
            If isNamespaceStatement(gSourceInfo) Then
                GoTo L1
            End If

            ' startToken is where checkItemReference starts. A value of -1 skips the
            ' member reference check for this line and 0 checks the whole line. After a Handles
            ' clause it holds the index of Handles, so only the event names are checked.
            Dim startToken As Integer = -1                          ' Handles句中カッコ数
            ' Until the first statement that is not Option or Imports, lines are only scanned for
            ' Imports. Once findProgram is set it stays True for the rest of the file.
            If Not gSourceInfo.findProgram Then
                If checkProgramHeaderStatement(gSourceInfo.tokenlist, gSourceInfo.importslist) Then
                    gSourceInfo.findProgram = checkWhetherDeclareProgramStatement(gSourceInfo, pass) ' プログラム宣言ステートメントかのチェック
                End If

            ElseIf gSourceInfo.iclassList.Count <= 0 Then
                ' All types are closed at this point, so only a new type declaration is looked for
                ' and every other line is ignored.
                If checkWhetherDeclareProgramStatement(gSourceInfo, pass) Then
                End If

            ElseIf gSourceInfo.findEnum Then
                ' Inside an Enum the only interesting lines are End Enum and member lines. Member
                ' lines are matched by their first token.
                If endProgramStatement(gSourceInfo) Then    ' プログラム終端宣言ステートメントかのチェック
                    GoTo L0 ' プログラム終端宣言処理完了の場合は次行
                End If

                ' Gives the enum member its summary from the surrounding comments.
                declareEnumFieldStatement(gSourceInfo)      ' フィールド宣言ステートメントかのチェック

            ElseIf gSourceInfo.imethod < 0 Then                     ' Function、Sub本体処理中でない場合
                ' At type level a Sub or Function declaration opens a method. The With stack is
                ' cleared so that a With left open in an earlier method does not apply here.
                If checkWhetherDeclareFunctionStatement(gSourceInfo) Then   ' Function、Sub宣言ステートメントかのチェック
                    gSourceInfo.withlist.Clear()                ' WithListをクリア

                    ' indexOfKeywordList returns -1 when there is no Handles clause, so
                    ' declaration lines without one skip the item check at the end of the loop.
                    startToken = indexOfKeywordList(gSourceInfo.tokenlist, "Handles") ' Handles句があるかどうか

                    '   Handles句がある場合はイベント情報テーブルにイベントを追加
                    If startToken >= 0 And pass = 1 Then
                        ' For "... Handles Button1.Click, Button2.Click" the tokens after Handles
                        ' are passed on, and both dotted names become events of this method.
                        eventInfoEntry(gSourceInfo, startToken + 1)
                    End If
                Else
                    ' Type-level lines other than method declarations can close the current type,
                    ' open a nested type, or declare fields.
                    If endProgramStatement(gSourceInfo) Then    ' プログラム終端宣言ステートメントかのチェック
                        GoTo L0 ' プログラム終端宣言処理完了の場合は次行
                    End If

                    If checkWhetherDeclareProgramStatement(gSourceInfo, pass) Then ' プログラム宣言ステートメントかのチェック
                        GoTo L0 ' プログラム宣言処理完了の場合は次行
                    End If

                    ' Field lines are checked for member references from their first token, so
                    ' initializers are resolved too.
                    startToken = 0
                    declareClassFieldStatement(gSourceInfo)  ' フィールド宣言ステートメントかのチェック
                End If
            Else                                                        ' 上記に該当しない場合
                ' Inside a method body the only structural statement is End Sub or End Function;
                ' every other line is scanned for locals and references.
                If endFunctionStatement(gSourceInfo, pass) Then             ' Function、Sub終端宣言ステートメントかのチェック
                    GoTo L0 ' Function、Sub終端宣言処理完了の場合は次行
                End If

                startToken = 0
                ' Adds the variables declared with Dim, Const or For to the current method's field
                ' list, so later lines in the same method can resolve them.
                insertLocalVer(gSourceInfo)
            End If

' Lines that jump here skip the startToken assignment, so startToken stays -1 and only As-clause
' class references are checked.
L0:
            ' Reference resolution runs only when pass is greater than 1. On pass 1 this block is
            ' skipped and only the structural data is collected.
            If pass > 1 Then
                ' Every As clause on the line is resolved to known classes, on declaration lines
                ' too.
                CheckClassReference(gSourceInfo)                     ' クラス全参照チェック
                If startToken >= 0 Then
                    ' The scan starts at startToken: 0 for field and body lines, the Handles
                    ' position for handler declarations.
                    checkItemReference(gSourceInfo, startToken)  ' 項目参照チェック
                End If
            End If

            ' After a code line, the comments above it are dropped so that they cannot become the
            ' summary of a later declaration.
            gSourceInfo.comlist.Clear()     ' コメントリストをクリア

L1:
            ' The only advance for the main loop. Every path, including the GoTo jumps, reaches
            ' this line.
            gSourceInfo.isrc += 1                                    ' ソースリスト項目インクリメント
        End While

        ' Always False. AnalyzeVBSourceFile ignores the value.
        Return False
    End Function

    ''' <summary>
    ''' イベント情報追加処理
    ''' </summary>
    ''' <param name="sourceinfo">ソース変数</param>
    ''' <param name="itoken">idx位置</param>
    ''' <returns>False</returns>
    ''' <remarks></remarks>
    Public Function eventInfoEntry(ByVal sourceinfo As typSourceInfo, ByVal itoken As Integer) As Boolean

        ' An event needs both an owning class and the handler method, which the method declaration
        ' line has just set.
        If sourceinfo.imethod < 0 Or sourceinfo.iclass < 0 Then Return False    '   Method、Class情報がなければ終了
        While itoken < sourceinfo.tokenlist.Count           '   トークンリストインデックスが最後に達するまでループ
            ' Commas separate the handled events, and each remaining token is one dotted event
            ' name such as "Button1.Click".
            If sourceinfo.tokenlist(itoken) <> "," Then     '   コンマでない場合
                Dim eventinfo As New ClsEventInfo           '   イベント変数を初期化
                eventinfo.name = sourceinfo.tokenlist(itoken)   '   イベント名をセット
                eventinfo.methodinfo = sourceinfo.methodinfo    '   Method情報をセット
                ' eventList belongs to the shared class object, so the entry is kept even though
                ' sourceinfo was passed ByVal.
                sourceinfo.classinfo.eventList.Add(eventinfo)   '   Class情報のイベントリストにイベント変数を追加
            End If
            itoken += 1                                     '   トークンリストインデックスをインクリメント
        End While

        Return False
    End Function

    ''' <summary>
    ''' Errorステートメントに遭遇した場合の処理
    ''' </summary>
    ''' <param name="sourceinfo">ソース情報</param>
    ''' <param name="endname">終端トークン名</param>
    ''' <remarks></remarks>
    Public Sub skiperrorStatement(ByVal sourceinfo As typSourceInfo, ByVal endname As String)
        ' isrc, src and tokenlist are changed on this procedure's own copy of the structure.
        ' comlist is the same List object the caller holds, so clearing it affects the caller.
        sourceinfo.isrc += 1 ' ソースリスト項目インクリメント
        ' Nesting depth of inner blocks that use the same keyword, so that their End lines are not
        ' taken as the end of the skipped block.
        Dim cnt As Integer = 0

        While sourceinfo.isrc < sourceinfo.srclist.Count
            sourceinfo.src = CutComment(sourceinfo.srclist(sourceinfo.isrc), sourceinfo.comment, sourceinfo.comlist)  ' ソース文字列のコメント部処理

            ' Comment and blank lines are passed over without changing the depth.
            If sourceinfo.src <> String.Empty Then
                sourceinfo.tokenlist = GetTokenList(sourceinfo.src)     ' トークンリストの作成

                '   "END" endname
                If sourceinfo.tokenlist.Count = 2 Then
                    ' Only a line made of exactly "End" and the keyword can close the block. At
                    ' depth 0 the scan stops there, and deeper down it only reduces the depth.
                    If sourceinfo.tokenlist(0).ToUpper = "END" And sourceinfo.tokenlist(1).ToUpper = endname.ToUpper Then
                        If cnt = 0 Then
                            Exit While
                        Else
                            cnt -= 1
                        End If
                    End If
                End If

                ' Trace with endname "Class": "Public Class Inner" raises the depth to 1, the
                ' first "End Class" lowers it to 0, and the next "End Class" ends the scan.
                If sourceinfo.tokenlist.Count >= 2 And sourceinfo.tokenlist(0).ToUpper <> "END" Then
                    ' indexOfList compares bracket-stripped, upper-cased names, so a keyword
                    ' written in any case still counts.
                    If indexOfList(sourceinfo.tokenlist, endname) >= 0 Then
                        cnt += 1
                    End If
                End If

                sourceinfo.comlist.Clear()
            End If

            sourceinfo.isrc += 1
        End While
    End Sub

    ''' <summary>
    ''' ローカル変数のインサート
    ''' </summary>
    ''' <param name="sourceinfo">ソース情報</param>
    ''' <returns>True:ローカル定義あり、False:ローカル定義なし</returns>
    ''' <remarks></remarks>
    Public Function insertLocalVer(ByVal sourceinfo As typSourceInfo) As Boolean

        ' Locals are recorded only inside a method of a known class. Lines outside that context
        ' add nothing.
        If sourceinfo.iclass < 0 Or sourceinfo.imethod < 0 Then Return False     ' まだクラスが見つかっていない、またはまだ関数の中ではない場合何もせず帰る

        ' i points at the first declared name, the token right after Dim or Const.
        Dim i As Integer = isLocalVerDefine(sourceinfo.tokenlist)

        ' Lines without Dim or Const may still declare a loop variable with For or For Each.
        If i < 0 Then Return isForStatement(sourceinfo)  ' 行内にローカル変数の宣言キーワードがなければFor文チェックをして帰る

        ' Dim表記の解析
        Dim kako As Integer = 0
        Dim verName As String = String.Empty
        Dim vernamelist As New List(Of String)
        Dim verarylist As New List(Of String)
        Dim vertyp As String = String.Empty
        Dim ary As String = String.Empty
        ' Set when an As or = at depth 0 closes a group of names that share one type, so the
        ' pending names can be written.
        Dim eob As Boolean

        While i < sourceinfo.tokenlist.Count

            Select Case sourceinfo.tokenlist(i)     ' i番目のトークンでスイッチ

                ' ********** "="だった場合 **********
                Case "="    ' 初期化子に達したら解析終了
                    ' A top-level = means an initializer follows, and nothing after it declares a
                    ' variable.
                    Exit While

                    ' ********** ","だった場合 **********
                Case ","
                    i += 1

                    ' ********** その他の場合 **********
                Case Else

                    ' Names are stored upper-cased and without escape brackets, matching the form
                    ' searchFieldList uses when it looks them up.
                    verName = GetNameWithoutBlacket(sourceinfo.tokenlist(i))
                    i += 1
                    eob = False

                    While i < sourceinfo.tokenlist.Count            ' ローカル定義部終端に達するまでループ
                        Select Case sourceinfo.tokenlist(i).ToUpper
                            Case "("
                                ' The first open parenthesis after a name marks it as an array.
                                ' Each comma at depth 1 adds one more dimension marker.
                                If ary = String.Empty Then ary = "["
                                kako += 1

                            Case ")"
                                kako -= 1

                            Case ","
                                ' A comma at depth 0 separates this name from the next one. It is
                                ' consumed here so that the outer loop starts at the next name.
                                If kako = 0 Then
                                    i += 1
                                    Exit While
                                ElseIf kako = 1 Then
                                    ary = ary & ","
                                End If

                            Case "AS"
                                If kako = 0 Then
                                    eob = True                      '引数定義終了

                                    i += 1

                                    ' GetTypeFromTokenList moves i past the whole type, including
                                    ' generic arguments and array bounds.
                                    vertyp = GetTypeFromTokenList(sourceinfo.tokenlist, i) ' 型の取得
                                    Dim classinfolist As New List(Of ClsClassInfo)
                                    CheckClassReferenceSub(vertyp, sourceinfo, classinfolist)   ' クラス参照チェック
                                    If classinfolist.Count > 0 Then
                                        ' When the type resolves to known classes, the full name
                                        ' of the last one found replaces the written type name.
                                        vertyp = classinfolist(classinfolist.Count - 1).fullName
                                    End If
                                    Exit While                      '終端に達したら上のループへ
                                End If

                            Case "="    ' 初期化子がある場合
                                If kako = 0 Then
                                    ' i is pushed to Integer.MaxValue so that the outer loop ends
                                    ' as well, and the initializer is never read as more names.
                                    i = Integer.MaxValue            ' 初期化子があった場合、以降のトークンは解析しない
                                    eob = True
                                    Exit While
                                End If

                            Case Else                                   ' 上記以外の場合
                                ' Any other token at depth 0 ends the name, and the outer loop
                                ' takes it up.
                                If kako = 0 Then Exit While
                        End Select
                        i += 1
                    End While

                    If ary <> String.Empty Then ary = ary & "]"             ' 添え字を持っている場合

                    ' Names and their array markers are kept in parallel lists, so index j in one
                    ' list belongs to index j in the other.
                    vernamelist.Add(verName)                                ' 変数名をリストに追加
                    verarylist.Add(ary)                                     ' 変数の添え字をリストに追加

                    ary = String.Empty

                    If i >= sourceinfo.tokenlist.Count Then
                        eob = True
                    End If

                    ' Trace for "Dim a, b As Integer": A is queued at the comma, B is queued at
                    ' As, and both are written here as type "L" locals of type "Integer".
                    If eob Then
                        Dim j As Integer
                        For j = 0 To vernamelist.Count - 1                      ' 変数名分ループ
                            Dim finfo As New ClsFieldInfo           ' フィールド情報を初期化
                            ' "L" marks a local variable. GetListOfCallFieldList skips this type.
                            finfo.type = "L"c                       ' フィールド情報のタイプをローカルフィールドにセット
                            finfo.name = vernamelist(j)                    ' フィールド名をセット
                            finfo.fieldType = vertyp & verarylist(j)    ' フィールドの型をセット
                            finfo.calledClassList = New List(Of ClsClassInfo)                   ' 呼び出したクラス情報テーブルを初期化
                            finfo.calledMethodIndexList = New List(Of Integer)                           ' 呼び出したメソッド番号テーブルを初期化
                            finfo.classname = sourceinfo.classinfo.fullName                                       ' クラス名をセット
                            ' fieldlist is part of the shared method object, so the new local is
                            ' visible to FindRefItem on later lines of the same method.
                            sourceinfo.methodinfo.fieldlist.Add(finfo)                                            ' Method情報のフィールドリストに追加
                        Next
                        eob = False
                        vertyp = String.Empty
                        verName = String.Empty
                        vernamelist.Clear()
                        verarylist.Clear()
                    End If

            End Select

        End While

        ' Names still queued when the loop ended without a closing As or = are written here with
        ' the last type seen. This block does not assign type, classname or the called lists.
        If verName <> String.Empty Then
            If ary <> String.Empty Then ary = ary & "]"
            vernamelist.Add(verName)
            verarylist.Add(ary)
        End If

        For i = 0 To vernamelist.Count - 1
            Dim finfo As New ClsFieldInfo           ' フィールド情報を初期化
            finfo.name = vernamelist(i)                    ' フィールド名をセット
            finfo.fieldType = vertyp & verarylist(i)    ' フィールドの型をセット
            sourceinfo.methodinfo.fieldlist.Add(finfo)                                            ' Method情報のフィールドリストに追加
        Next

        Return True
    End Function

    ''' <summary>
    ''' For文のチェック判定処理
    ''' </summary>
    ''' <param name="sourceinfo">ソースコード情報</param>
    ''' <returns>True:For文宣言、False:For文ではない</returns>
    ''' <remarks></remarks>
    Public Function isForStatement(ByVal sourceinfo As typSourceInfo) As Boolean
        ' The shortest form handled, "For i As Integer = ...", needs at least five tokens.
        If sourceinfo.tokenlist.Count < 5 Then Return False    'トークン数が5つ以上でなければ帰る

        Dim i As Integer
        ' トークンリストを"For ver As type = X To X"の頭出し

        For i = 0 To sourceinfo.tokenlist.Count - 5
            ' The search stops four tokens before the end, so isForStatementSub can always read
            ' the variable name after For or Each.
            If sourceinfo.tokenlist(i).Trim.ToUpper = "FOR" Then
                ' For "For Each x As Foo In items" the Each token is skipped, so x is still the
                ' token that follows.
                If sourceinfo.tokenlist(i + 1).Trim.ToUpper = "EACH" Then i += 1
                isForStatementSub(sourceinfo, i + 1)
                ' True is returned as soon as For is found, even when no As clause declares a new
                ' variable.
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' For文解析処理
    ''' </summary>
    ''' <param name="sourceinfo">ソースコード情報</param>
    ''' <param name="idx">For直後のトークン位置</param>
    ''' <remarks></remarks>
    Public Sub isForStatementSub(ByVal sourceinfo As typSourceInfo, ByVal idx As Integer)

        ' Callers pass the index right after For or Each, so this guard only matters for other
        ' callers.
        If idx > sourceinfo.tokenlist.Count Then Return

        Dim vertyp As String = String.Empty
        Dim verName As String = GetNameWithoutBlacket(sourceinfo.tokenlist(idx))

        'トークンリストから変数の宣言部を検索
        Dim i As Integer
        ' The search stops at the second-to-last token, so the token after As always exists.
        For i = idx + 1 To sourceinfo.tokenlist.Count - 2

            If sourceinfo.tokenlist(i).Trim.ToUpper = "AS" Then
                ' Only the single token after As is taken, so "As List(Of Foo)" records "List".
                vertyp = sourceinfo.tokenlist(i + 1)
                Exit For
            End If
        Next

        ' A loop that reuses an existing variable has no As clause and adds nothing.
        If vertyp <> String.Empty Then      ' 変数宣言部があれば

            Dim finfo As New ClsFieldInfo   ' 変数用情報の作成
            finfo.type = "L"c
            finfo.name = verName
            finfo.fieldType = vertyp        ' 変数のタイプコピー
            finfo.calledClassList = New List(Of ClsClassInfo)
            finfo.calledMethodIndexList = New List(Of Integer)
            finfo.classname = sourceinfo.classinfo.fullName
            sourceinfo.methodinfo.fieldlist.Add(finfo)  ' Method情報のフィールドリストに作成した変数の情報を加える
        End If

    End Sub

    ''' <summary>
    ''' ローカル変数定義のチェック処理
    ''' </summary>
    ''' <param name="tokenlist">トークンリスト</param>
    ''' <returns>成功:定義のはじまり、失敗:－1</returns>
    ''' <remarks></remarks>
    Public Function isLocalVerDefine(ByVal tokenlist As List(Of String)) As Integer

        ' A declaration needs at least a keyword and a name.
        If tokenlist.Count < 2 Then Return -1       ' トークンリストの数が2個未満なら-1を返す

        Dim i, j As Integer

        For i = 0 To tokenlist.Count - 2            ' トークンリストの頭からindexOfKeywordList
            ' The keyword may appear anywhere except in the last position, which allows lines such
            ' as "Static Dim x".
            If indexOfKeywordList(declocalverlist, tokenlist(i)) >= 0 Then
                j = i + 1                           ' 宣言キーワードの次のトークン

                If tokenlist(i).ToUpper = "WITHEVENTS" Then j += 1

                If j >= tokenlist.Count Then
                    Return -1                       ' トークン数を超えたら-1を返す
                Else
                    ' For "Dim x As Integer" the result is 1, the index of x.
                    Return j
                End If
            End If
        Next

        Return -1

    End Function
    ''' <summary>
    ''' メンバ参照または関数参照のチェック処理
    ''' ソース内の全てのトークンをチェックし、参照処理を行う
    ''' </summary>
    ''' <param name="sourceinfo">ソース解析情報</param>
    ''' <param name="startToken">チェック開始トークン位置</param>
    ''' <returns>チェックした場合 True,クラス外またはWith文の場合 False</returns>
    ''' <remarks></remarks>
    Public Function checkItemReference(ByRef sourceinfo As typSourceInfo, ByVal startToken As Integer) As Boolean

        ' References can only be attributed to a class, so lines outside any known class are not
        ' scanned.
        If sourceinfo.iclass < 0 Then Return False  ' クラス外なら終了


        ' With and End With lines only push or pop the With target and are not scanned for
        ' references.
        If (isWithStatement(sourceinfo)) Then Return False

        sourceinfo.itokenlist = startToken

        While sourceinfo.itokenlist < sourceinfo.tokenlist.Count
            ' Keywords, operators and parentheses are skipped. CType is kept as a call so that the
            ' type of its last argument can flow to the expression.
            If indexOfKeywordList(gVbKeywordList, sourceinfo.tokenlist(sourceinfo.itokenlist)) < 0 Or sourceinfo.tokenlist(sourceinfo.itokenlist).ToUpper = "CTYPE" Then  ' 予約語以外かCTypeの場合
                ' Tokens starting with a sign, a quote or a digit are literals and cannot be
                ' names.
                Select Case Left(sourceinfo.tokenlist(sourceinfo.itokenlist), 1)  ' トークンリストのi番目の1文字目が

                    Case "+"
                        ' 何もせず飛ばす

                    Case "-"

                    Case """" ' 文字列リテラル

                    Case "0" To "9"

                    Case Else
                        ' 数値でない場合
                        If Not isShousuNumeric(sourceinfo.tokenlist(sourceinfo.itokenlist)) Then

                            Dim kako = 0

                            ' getObjectInfo consumes the name together with its argument list and
                            ' any following ".member" tokens, moving itokenlist past all of them.
                            getObjectInfo(sourceinfo, kako, True, True)

                            ' Steps back one position because the increment at the end of the loop
                            ' would otherwise skip the first token after the object.
                            sourceinfo.itokenlist = sourceinfo.itokenlist - 1
                        End If
                End Select
            End If
            sourceinfo.itokenlist += 1
        End While

        Return True

    End Function

    ''' <summary>
    ''' 添え字のあるトークン(配列)をチェックして、1個のトークンにする
    ''' </summary>
    ''' <param name="tokenlist">トークン変数</param>
    ''' <param name="idx">変数名の位置</param>
    ''' <returns>True:変換発生、False:なし</returns>
    ''' <remarks></remarks>
    Public Function CheckArrayItem(ByVal tokenlist As List(Of String), ByVal idx As Integer) As Boolean

        ' idx + 1 < トークン数 かつ idx + 1 番目が"("なら
        If idx + 1 < tokenlist.Count AndAlso tokenlist(idx + 1) = "(" Then
            ' Trace: for tokens a ( 1 ) .b with idx at a, the matching close parenthesis is
            ' followed by ".b", which becomes "a.b". The argument tokens stay in the list.
            Dim kako As Integer = 1
            Dim i As Integer

            ' idx + 2 から トークン数 - 1 の範囲でループ
            For i = idx + 2 To tokenlist.Count - 1
                Select Case tokenlist(i)
                    Case "("
                        kako += 1   ' カッコ数 + 1
                    Case ")"
                        kako -= 1   ' カッコ数 - 1

                        ' カッコ数 = 0 だったら
                        If kako = 0 Then
                            ' i + 1 < トークン数 かつ i + 1 番目の先頭1文字 = "." ならば
                            If i + 1 < tokenlist.Count AndAlso Left(tokenlist(i + 1), 1) = "." Then
                                ' i + 1 番目のトークン = idx番目のトークン + i+1番目のトークン
                                tokenlist(i + 1) = tokenlist(idx) & tokenlist(i + 1)

                                Return True
                            Else
                                Return False
                            End If
                        End If
                End Select
            Next

            Return False
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' トークンの参照解析
    ''' </summary>
    ''' <param name="tokenobj">トークン変数</param>
    ''' <param name="sourceinfo">ソース解析変数</param>
    ''' <param name="badr">addressof判定フラグ</param>
    ''' <returns>True:参照可能、False:参照不能</returns>
    ''' <remarks></remarks>
    Public Function analizeTokenReference(ByVal tokenobj As ClsObject, ByRef sourceinfo As typSourceInfo, ByVal badr As Boolean) As Boolean
        Dim argnum As Integer
        ' splitTokens upper-cases each segment and removes escape brackets, so "Me.[Text]" becomes
        ' ME and TEXT.
        sourceinfo.tokens = splitTokens(tokenobj.name)

        Dim withme As Boolean = False
        Dim fSearch As Boolean = False
        ' A leading Me limits the first lookup to the current class and skips locals, parameters
        ' and base classes.
        If sourceinfo.tokens.Length >= 2 And sourceinfo.tokens(0).ToUpper = "ME" Then
            sourceinfo.itokens = 1
            withme = True
        Else
            sourceinfo.itokens = 0
        End If
        ' -1 is used for AddressOf operands and for segments that are not the last one. Only the
        ' final segment is matched against the argument count.
        argnum = -1
        If Not badr Then
            If sourceinfo.itokens = sourceinfo.tokens.Length - 1 Then
                argnum = tokenobj.argnum
            End If
        End If
        ' The first segment is looked up as a variable or member reachable from the current line.
        fSearch = FindRefItem(sourceinfo.tokens(sourceinfo.itokens), sourceinfo, withme, argnum)
        If Not fSearch Then
            ' If the first segment is not a member, the name may start with a type or namespace,
            ' for example "Helpers.Run".
            Return FindRefClass(tokenobj, sourceinfo, argnum)
        End If
        sourceinfo.itokens += 1
        While fSearch And sourceinfo.itokens < sourceinfo.tokens.Length
            Dim classinfo As ClsClassInfo = Nothing
            ' Each later segment is looked up in the class named by the type the previous segment
            ' resolved to. An unknown type ends the walk.
            If Not getClassInfo(gClassList, sourceinfo.fieldtype, classinfo) Then Exit While
            fSearch = searchFieldList(classinfo.fieldList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo)
            If Not fSearch Then
                If Not badr Then
                    If sourceinfo.itokens = sourceinfo.tokens.Length - 1 Then
                        argnum = tokenobj.argnum
                    End If
                End If
                fSearch = searchMethodList(classinfo.methodList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo, argnum)
            End If
            If Not fSearch Then
                ' Item is the default indexer, so an unresolved ".Item" segment does not stop the
                ' chain.
                If sourceinfo.tokens(sourceinfo.itokens).ToUpper = "ITEM" Then
                    fSearch = True
                End If
            End If
            sourceinfo.itokens += 1
        End While
        ' True is returned once the first segment was found, even when a later segment could not
        ' be resolved.
        Return True

    End Function

    Public Function FindRefClass(ByVal tokenobj As ClsObject, ByRef sourceinfo As typSourceInfo, ByVal argnum As Integer) As Boolean
        ' The search order is: nested types of the current class, top-level classes, classes named
        ' by Imports, the namespace tree, and finally the tree below the root namespace. itokens
        ' is reset before each attempt.
        Dim typ As String = tokenobj.name.Trim
        If typ = String.Empty Then Return False
        sourceinfo.tokens = splitTokens(typ)
        sourceinfo.itokens = 0

        ' 同じネームスペース内にある場所を調べる
        If FindRefSubClass(sourceinfo.classinfo.subClassList, sourceinfo, argnum) Then
            ' fieldtype holds the type of the last matched segment, and the object takes it as its
            ' own type.
            tokenobj.type = sourceinfo.fieldtype
            Return True
        End If

        ' ネームスペース名が一致するならそのままチェック
        sourceinfo.itokens = 0
        If FindRefSubClass(gClassList, sourceinfo, argnum) Then
            tokenobj.type = sourceinfo.fieldtype
            Return True
        End If

        Dim i As Integer
        For i = 0 To sourceinfo.importslist.Count - 1
            Dim classinfo As ClsClassInfo = Nothing
            ' An Imports entry is searched only when its namespace string is itself the full name
            ' of a known class.
            If getClassInfo(gClassList, sourceinfo.importslist(i).namespace, classinfo) Then
                sourceinfo.itokens = 0
                If FindRefSubClass(classinfo.subClassList, sourceinfo, argnum) Then
                    tokenobj.type = sourceinfo.fieldtype
                    Return True
                End If
            End If
        Next

        ' 先頭のネームスペースが一致するかチェック
        Dim classinfolist As New List(Of ClsClassInfo)
        sourceinfo.itokens = 0
        Dim fFind As Boolean
        ' The namespace route resolves names such as "Ns.Cls.Member" from the top of the tree
        ' built on pass 1.
        fFind = findNamespaceOrClassList(gNamespaceList, classinfolist, sourceinfo, argnum)
        If fFind Then Return True

        ' アセンブリ名のネームスペース下を調べる
        Dim namespinfo As typNamespaceInfo
        ' Names can also be relative to the root namespace, so lookup continues below the deepest
        ' node of gNamespace.
        If Not findRootNameSpace(namespinfo) Then Return False

        sourceinfo.itokens = 0
        fFind = findNamespaceOrClassList(namespinfo.sublist, namespinfo.classlist, sourceinfo, argnum)
        Return fFind
    End Function

    '' 最終階層のnamespaceinfoを返す
    Public Function findRootNameSpace(ByRef namespinfo As typNamespaceInfo) As Boolean
        ' Without a root namespace there is no node to search below.
        If gNamespace.Trim = String.Empty Then Return False
        Dim i As Integer
        Dim ary() As String = splitTokens(gNamespace)
        Dim lst As List(Of typNamespaceInfo)
        lst = gNamespaceList
        For i = 0 To ary.Length - 1
            ' Trace for "A.B": A is found among the top-level nodes, then B in A's sublist, and
            ' the node for B is returned.
            Dim idx As Integer = findNamespaceList(lst, ary(i))
            If idx < 0 Then Return False
            namespinfo = lst(idx)
            ' namespinfo is a structure copy, but its sublist is the same List object as in the
            ' tree, so the walk follows the real nodes.
            lst = namespinfo.sublist
        Next

        Return True
    End Function

    Public Function FindRefSubClass(ByVal classlist As List(Of ClsClassInfo), ByRef sourceinfo As typSourceInfo, ByVal argnum As Integer) As Boolean
        ' 先頭のネームスペースならそのまま参照する
        Dim idx As Integer = GetIndexOfShortNameClass(classlist, sourceinfo.tokens(sourceinfo.itokens))
        If idx < 0 Then Return False

        sourceinfo.itokens += 1
        Dim classinfo = classlist(idx)
        sourceinfo.fieldtype = classinfo.fullName
        ' As many segments as possible are matched as nested classes, so "Outer.Inner.Field"
        ' descends into Inner before Field is looked up.
        While sourceinfo.itokens < sourceinfo.tokens.Length
            idx = GetIndexOfShortNameClass(classinfo.subClassList, sourceinfo.tokens(sourceinfo.itokens))
            If idx < 0 Then Exit While
            classinfo = classinfo.subClassList(idx)
            sourceinfo.fieldtype = classinfo.fullName
            sourceinfo.itokens += 1
        End While
        ' A name made only of class names, such as a type in New or an As clause, resolves fully
        ' here.
        If sourceinfo.itokens >= sourceinfo.tokens.Length Then Return True

        ' The first non-class segment is tried as a field first and then as a method of the
        ' innermost class.
        Dim bstat As Boolean = searchFieldList(classinfo.fieldList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo)
        If Not bstat Then
            bstat = searchMethodList(classinfo.methodList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo, argnum)
        End If
        sourceinfo.itokens += 1
        While bstat And sourceinfo.itokens < sourceinfo.tokens.Length
            Dim classinfo2 As ClsClassInfo = Nothing
            ' Later segments follow the type of the previous segment, the same way
            ' analizeTokenReference does.
            If Not getClassInfo(gClassList, sourceinfo.fieldtype, classinfo2) Then Exit While
            bstat = searchFieldList(classinfo2.fieldList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo)
            If Not bstat Then
                bstat = searchMethodList(classinfo2.methodList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo, argnum)
            End If
            sourceinfo.itokens += 1
        End While

        ' True once the leading class was matched, whatever happened to the later members.
        Return True
    End Function

    ''' <summary>
    ''' 変数の最も内側の型の取得
    ''' </summary>
    ''' <param name="typ"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNestestFieldType(ByVal typ As String) As String
        ' Names without brackets are already the innermost type.
        If typ.IndexOf("[") < 0 Then
            Return typ
        End If

        Dim fname As String = String.Empty
        Dim ary As String = String.Empty

        ' Keeps taking the bracketed part returned by DivideBlacketString until no bracket
        ' remains, and returns the plain name at that level.
        DivideBlacketString(typ, fname, ary)
        If ary.Trim <> String.Empty Then
            Return GetNestestFieldType(ary)
        End If
        Return fname
    End Function

    ''' <summary>
    ''' 変数名から参照可能かを調べる
    ''' ローカル、クラス、親、public、import先の順に調べる
    ''' </summary>
    ''' <param name="objName"></param>
    ''' <param name="sourceinfo"></param>
    ''' <param name="onlyme"></param>
    ''' <param name="argnum"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function FindRefItem(ByVal objName As String, ByRef sourceinfo As typSourceInfo, ByVal onlyme As Boolean, ByVal argnum As Integer) As Boolean
        ' クラス外なら検索しない
        If sourceinfo.iclass < 0 Then Return False

        Dim fSearch As Boolean = False
        ' 関数の中ならfieldlistとparamListを調べる      ' ローカル変数を参照で探すコード

        If Not onlyme And sourceinfo.imethod >= 0 Then
            ' Locals are checked before parameters, so a Dim that shadows a parameter resolves to
            ' the local.
            fSearch = searchFieldList(sourceinfo.methodinfo.fieldlist, objName, sourceinfo)
            If fSearch Then Return True
            fSearch = searchFieldList(sourceinfo.methodinfo.paramList, objName, sourceinfo)
            If fSearch Then Return True
        End If


        ' クラス内でのfieldlistとmethodを調べる        ' クラス内のfield変数と関数を参照で探すコード
        fSearch = searchFieldList(sourceinfo.classinfo.fieldList, objName, sourceinfo)
        If fSearch Then Return True

        fSearch = searchMethodList(sourceinfo.classinfo.methodList, objName, sourceinfo, argnum)
        If fSearch Then Return True

        ' 継承元のfieldlistとmethodlistを調べる
        Dim pclassname As String
        ' A Me-qualified name stops after the current class and does not reach base classes,
        ' public members or imports.
        If onlyme Then Return False

        ' Walks up the chain of base classes until a name is empty or no longer matches a known
        ' class.
        pclassname = GetParentClassName(sourceinfo.classinfo.fullName)

        While pclassname <> String.Empty
            ' クラス情報を検索
            Dim pinfo As ClsClassInfo = Nothing
            If Not getClassInfo(gClassList, pclassname, pinfo) Then Exit While

            '親クラス内のfield変数と関数を参照で探すコード
            fSearch = searchFieldList(pinfo.fieldList, objName, sourceinfo)
            If fSearch Then Return True

            fSearch = searchMethodList(pinfo.methodList, objName, sourceinfo, argnum)
            If fSearch Then Return True

            ' 親の親クラスのチェックを行うためpclassnameに親の親クラスをセット
            pclassname = GetParentClassName(pclassname)
        End While

        ' インポート情報からfieldlistとmethodlistを調べる
        fSearch = searchFieldList(sourceinfo.publicFieldlist, objName, sourceinfo)
        If fSearch Then Return True

        fSearch = searchMethodList(sourceinfo.publicmethodlist, objName, sourceinfo, argnum)
        If fSearch Then Return True

        Dim i As Integer
        For i = 0 To sourceinfo.importslist.Count - 1
            ' クラス情報を検索
            Dim pinfo As ClsClassInfo = Nothing
            ' An Imports entry contributes members only when its namespace is itself a known class
            ' name.
            If getClassInfo(gClassList, sourceinfo.importslist(i).namespace, pinfo) Then

                ' インポート先クラス内のfield変数と関数を参照で探すコード
                fSearch = searchFieldList(pinfo.fieldList, objName, sourceinfo)
                If fSearch Then Return True

                fSearch = searchMethodList(pinfo.methodList, objName, sourceinfo, argnum)
                If fSearch Then Return True
            End If

        Next

        Return False
    End Function

    ''' <summary>
    ''' 参照のあるフィールドのリスト化
    ''' </summary>
    ''' <param name="flist">フィールドリスト</param>
    ''' <param name="dosort">ソート実行フラグ</param>
    ''' <returns>テーブル</returns>
    ''' <remarks></remarks>
    Public Function GetListOfCallFieldList(ByVal flist As List(Of ClsFieldInfo), ByVal dosort As Boolean) As List(Of ClsFieldInfo)
        Dim returnbl As New List(Of ClsFieldInfo)
        Dim i As Integer
        For i = 0 To flist.Count - 1
            ' Only type "C" entries are returned. Every other type letter is ignored, whether
            ' listed here or not.
            Select Case flist(i).type   ' フィールド変数の中のタイプが次のどれかの場合
                Case "A"c, "B"c, "D"c, "E"c, "F"c, "G"c, "H"c, "I"c, "J"c, "K"c, "L"c, "D"c
                    ' 何もせず次へ
                Case "C"c
                    ' Entries from the same class with the same name appear once; the comparison
                    ' ignores case.
                    If GetIndexOfClassFieldList(returnbl, flist(i)) < 0 Then    ' まだリストにない場合
                        returnbl.Add(flist(i))  ' フィールドリストへ追加
                    End If
            End Select
        Next
        ' Without sorting, the order is the order in which the fields first appear in flist.
        If dosort Then returnbl.Sort(AddressOf SortFieldByName) ' dosortがTrueならソート

        Return returnbl
    End Function

    ''' <summary>
    ''' フィールドリスト内のフィールドIndex取得処理
    ''' </summary>
    ''' <param name="flist">フィールドリスト</param>
    ''' <param name="finfo">フィールド変数</param>
    ''' <returns>位置</returns>
    ''' <remarks></remarks>
    Public Function GetIndexOfClassFieldList(ByVal flist As List(Of ClsFieldInfo), ByVal finfo As ClsFieldInfo) As Integer
        Dim i As Integer
        For i = 0 To flist.Count - 1
            ' Both parts are compared upper-cased, so fields named "Count" and "COUNT" in the same
            ' class count as one.
            If flist(i).classname.ToUpper = finfo.classname.ToUpper And flist(i).name.ToUpper = finfo.name.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' 関数参照チェック処理
    ''' </summary>
    ''' <param name="mlist">関数テーブル</param>
    ''' <param name="method">関数名</param>
    ''' <param name="sourceinfo">ソース情報</param>
    ''' <returns>True:処理正常終了、False:異常検出</returns>
    ''' <remarks></remarks>
    Public Function searchMethodList(ByVal mlist As List(Of ClsMethodInfo), ByVal method As String, ByRef sourceinfo As typSourceInfo, ByVal argnum As Integer) As Boolean

        ' Only the last segment of a dotted name is treated as a call. In "a.b.c" only c may be a
        ' method.
        If sourceinfo.itokens <> sourceinfo.tokens.Length - 1 Then
            Return False  '  最後のトークンでなければ関数とみなさない
        End If

        Dim idx As Integer
        Dim idxlist As New List(Of Integer)

        ' idxlist receives every overload that GetIndexOfMethodNameByArgsNum accepts, and each one
        ' is linked below.
        idx = GetIndexOfMethodNameByArgsNum(mlist, method, argnum, idxlist)
        If idx < 0 Then Return False

        Dim i As Integer

        For i = 0 To idxlist.Count - 1          'idxlist = Method名で探し出されるIndex
            idx = idxlist(i)

            Dim method1 As ClsMethodInfo       ' 関数情報
            method1 = mlist(idx)                       ' idx番目をセット
            ' With several overloads, fieldtype ends up with the return type of the last overload
            ' in idxlist.
            sourceinfo.fieldtype = mlist(idx).returnType.ToString  ' fieldtypeフィールドに関数の戻り値をセット

            Dim classinfo As ClsClassInfo = Nothing        ' クラス情報
            If getClassInfo(gClassList, method1.classname, classinfo) Then   ' クラス情報テーブルから関数のクラス名をもとにクラス情報を探す
                ' 自分以外のクラスを呼び出している場合
                If sourceinfo.classinfo.fullName.ToUpper <> classinfo.fullName.ToUpper Then
                    entryClassList(sourceinfo.classinfo.callClassList, classinfo)     ' クラス参照がある事をクラス情報テーブルに登録
                    entryClassList(classinfo.calledClassList, sourceinfo.classinfo)   ' クラス参照がある事を呼び出したクラス情報テーブルに登録
                End If
            End If

            ' クラス内で関数を参照している場合
            If sourceinfo.imethod < 0 Then     ' 行の関数番号が-1なら
                entryMethodList(sourceinfo.classinfo.callMethodList, method1)     ' method1をsourceinfoの呼び出し関数リストに登録
                entryClassList(method1.calledclasslist, sourceinfo.classinfo)     ' クラス情報をmethod1の呼び出しクラス情報テーブルに登録
            Else                                ' 関数内の行なら
                entryMethodList(sourceinfo.methodinfo.callmethodlist, method1)     ' 呼び出し関数リストへ登録
                entryMethodList(method1.calledmethodlist, sourceinfo.methodinfo)         ' 呼び出し元関数を登録
            End If
            mlist(idx) = method1        ' 関数情報をセット
        Next
        Return True
    End Function

    ''' <summary>
    ''' 関数の引数の数を取得処理
    ''' </summary>
    ''' <param name="sourceinfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getArgsNum(ByVal sourceinfo As typSourceInfo) As Integer

        ' 現トークンの1個前が"AddressOf"だったら-1を返す
        If sourceinfo.itokenlist - 1 >= 0 _
            AndAlso sourceinfo.tokenlist(sourceinfo.itokenlist - 1).ToUpper = "ADDRESSOF" _
            Then Return -1

        ' The token after the name must be an open parenthesis. Otherwise the reference has no
        ' argument list and counts as 0 arguments.
        Dim idx As Integer = sourceinfo.itokenlist + 1

        ' 現トークンの1個後ろがリストの最後以降ならば0を返す
        If idx >= sourceinfo.tokenlist.Count - 1 Then Return 0

        ' 現トークンの次のトークンが"("でないなら0を返す
        If sourceinfo.tokenlist(idx) <> "(" Then Return 0

        ' Counting starts inside the parentheses at depth 1. Commas count only at that depth, so
        ' nested calls do not add arguments.
        idx += 1

        Dim num As Integer = 0
        Dim kako As Integer = 1

        While idx < sourceinfo.tokenlist.Count
            Select Case sourceinfo.tokenlist(idx)
                Case "("
                    kako += 1

                Case ")"
                    kako -= 1

                    If kako > 0 Then    ' ")"カッコ数 - 1後、０より大きいなら何もせずに次へ
                        '何もしない
                    Else        ' トークンリストの1個手前が"("なら引数なし
                        ' Trace: "f(a, g(b, c))" counts one comma at depth 1 and adds 1 at the
                        ' final close, giving 2. "f()" reaches ")" right after "(" and gives 0.
                        If sourceinfo.tokenlist(idx - 1) = "(" Then
                            'Empty of arguments
                            Return num
                        Else    ' 1個手前が"("以外の場合　引数があればこっちに流れる
                            num += 1
                            Return num
                        End If
                    End If

                Case ","
                    ' カッコ(引数)中なら
                    If kako = 1 Then
                        num += 1
                    End If
                Case Else

            End Select
            idx += 1
        End While

        ' Reached only when the list is unbalanced. The commas counted so far are returned.
        Return num

    End Function

    ''' <summary>
    ''' フィールド参照処理
    ''' </summary>
    ''' <param name="flist">フィールド変数テーブル</param>
    ''' <param name="ver">フィールド名</param>
    ''' <param name="sourceinfo">ソースコード変数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function searchFieldList(ByRef flist As List(Of ClsFieldInfo), ByVal ver As String, ByRef sourceinfo As typSourceInfo) As Boolean
        '配列のカッコを取ってから名前探し
        Dim idx = GetIndexOfFieldName(flist, GetNameWithoutBlacket(ver))    ' verから配列部を削除した名前でフィールドを検索
        If idx >= 0 Then                                                    ' idx位置が見つかった場合
            Dim vername As String                                           ' クラス名
            Dim finfo As ClsFieldInfo = flist(idx)
            ' Callers read fieldtype afterwards to continue a dotted chain with the field's type.
            sourceinfo.fieldtype = flist(idx).fieldType

            '   同じクラス名ならば戻る
            If sourceinfo.imethod < 0 And finfo.classname.ToUpper = sourceinfo.classinfo.fullName.ToUpper Then
                Return True
            End If

            vername = finfo.classname
            Dim classinfo As ClsClassInfo = Nothing
            If getClassInfo(gClassList, vername, classinfo) Then
                If vername <> sourceinfo.classinfo.fullName Then
                    ' The field's owning class learns that this class uses it, unless the two are
                    ' the same class.
                    entryClassList(classinfo.calledClassList, sourceinfo.classinfo)
                End If
            End If

            ' calledClassList and calledMethodIndexList grow together, so index j in both
            ' describes one reference. GetRefferenceList depends on this pairing.
            finfo.calledClassList.Add(sourceinfo.classinfo)         ' クラス情報テーブルに情報セット
            finfo.calledMethodIndexList.Add(sourceinfo.imethod)
            flist(idx) = finfo

            If sourceinfo.imethod >= 0 Then                         ' 呼び出し元がメソッドだったら
                ' Repeated uses add repeated entries. No de-duplication happens at this point.
                sourceinfo.methodinfo.callfieldlist.Add(finfo)            ' メソッド情報に呼び出し元フィールド情報をセット
            Else
                sourceinfo.classinfo.callFieldList.Add(finfo)              ' クラス情報に呼び出し元フィールド情報をセット
            End If

            ' vername != fullName を比べる
            If vername <> sourceinfo.classinfo.fullName Then        ' フィールドのクラスが自クラスでない場合
                entryClassList(sourceinfo.classinfo.callClassList, classinfo)      ' 呼び出し元情報テーブルに登録
            End If

            Return True
        End If
        Return False
    End Function

    Public Function isShousuNumeric(ByVal str As String) As Boolean

        ' True for text such as ".5", a number with no leading digit, and False for a member
        ' access such as ".Text".
        If str.Length >= 2 _
            AndAlso Left(str, 1) = "." _
            AndAlso Mid(str, 2, 1) >= "0" _
            And Mid(str, 2, 1) <= "9" _
            Then Return True

        Return False
    End Function


    ''' <summary>
    ''' With文か
    ''' </summary>
    ''' <param name="sourceinfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isWithStatement(ByVal sourceinfo As typSourceInfo) As Boolean
        If sourceinfo.tokenlist.Count < 2 Then Return False

        ' Only the first token after With is pushed. The tokenizer keeps dotted names together, so
        ' "With a.b" pushes "a.b".
        If sourceinfo.tokenlist(0).ToUpper = "WITH" Then
            sourceinfo.withlist.Add(sourceinfo.tokenlist(1))
            Return True
        ElseIf sourceinfo.tokenlist(0).ToUpper = "END" And sourceinfo.tokenlist(1).ToUpper = "WITH" Then
            ' Guarded so that an unmatched End With does not throw on an empty stack.
            If sourceinfo.withlist.Count > 0 Then sourceinfo.withlist.RemoveAt(sourceinfo.withlist.Count - 1)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Namespace文か
    ''' </summary>
    ''' <param name="sourceinfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isNamespaceStatement(ByVal sourceinfo As typSourceInfo) As Boolean
        If sourceinfo.tokenlist.Count < 2 Then Return False

        If sourceinfo.tokenlist(0).ToUpper = "NAMESPACE" Then
            ' The namespace stack is later joined with periods to build the full names of the
            ' types declared inside it.
            sourceinfo.namespacelist.Add(sourceinfo.tokenlist(1))
            Return True
        ElseIf sourceinfo.tokenlist(0).ToUpper = "END" And sourceinfo.tokenlist(1).ToUpper = "NAMESPACE" Then
            If sourceinfo.namespacelist.Count > 0 Then sourceinfo.namespacelist.RemoveAt(sourceinfo.namespacelist.Count - 1)
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' With文の対象と結合した名前を返す
    ''' </summary>
    ''' <param name="str"></param>
    ''' <param name="withlist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getCombineWithString(ByVal str As String, ByVal withlist As List(Of String)) As String
        ' Without an open With block the name is returned unchanged.
        If withlist.Count <= 0 Then Return str

        If str.Length > 0 AndAlso Left(str, 1) = "." Then
            ' Only the innermost With target is used: inside "With tb", ".Text" becomes "tb.Text".
            Return withlist(withlist.Count - 1) & str
        End If

        Return str
    End Function

    ''' <summary>
    ''' 行内のAs句からクラス参照をチェック
    ''' </summary>
    ''' <param name="sourceinfo"></param>
    ''' <remarks></remarks>
    Public Sub CheckClassReference(ByVal sourceinfo As typSourceInfo)
        ' As clauses outside any known class are not recorded.
        If sourceinfo.iclass < 0 Then Return

        Dim i As Integer = 0
        ' The bound leaves out a final As that has no type after it.
        While i < sourceinfo.tokenlist.Count - 1
            If sourceinfo.tokenlist(i).ToUpper = "AS" Then
                i += 1
                Dim classinfolist As List(Of ClsClassInfo)
                ' GetTypeFromTokenList moves i past the type, so "ByVal a As Foo, ByVal b As Bar"
                ' yields Foo and then Bar.
                Dim typ As String = GetTypeFromTokenList(sourceinfo.tokenlist, i)
                classinfolist = New List(Of ClsClassInfo)
                CheckClassReferenceSub(typ, sourceinfo, classinfolist)
                ' The classes found are registered as references of the current class or method.
                EntryReferenceClassInfo(sourceinfo, classinfolist)
            Else
                i += 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' 型名からクラス参照をチェック
    ''' </summary>
    ''' <param name="typ">型名</param>
    ''' <param name="sourceinfo"></param>
    ''' <param name="classlist">見つかったクラス情報リスト</param>
    ''' <remarks></remarks>
    Public Sub CheckClassReferenceSub(ByVal typ As String, ByVal sourceinfo As typSourceInfo, ByVal classlist As List(Of ClsClassInfo))
        Dim bret As Boolean

        ' A bracket at the start is an escaped identifier such as "[Foo]", which is only
        ' unwrapped.
        If Left(typ, 1) = "[" Then
            typ = GetNameWithoutBlacket(typ)
        Else
            ' A closing bracket after a name marks a type with arguments or dimensions. Both the
            ' outer name and the bracketed part are checked, so each type in "List[Foo]" is
            ' resolved.
            If Right(typ, 1) = "]" Then
                Dim fname As String = String.Empty
                Dim ary As String = String.Empty
                DivideBlacketString(typ, fname, ary)
                CheckClassReferenceSub(fname, sourceinfo, classlist)
                CheckClassReferenceSub(ary, sourceinfo, classlist)
                Return
            End If
            ' Built-in types such as Integer or String cannot be project classes.
            If indexOfKeywordList(gVbKeywordList, typ) >= 0 Then Return
        End If

        bret = GetRelativeClassInfo(sourceinfo, typ, classlist)
        If Not bret Then
            ' A failed lookup is retried once after an Imports alias at the front has been
            ' replaced with its namespace.
            bret = replaceNamespaceString(sourceinfo, typ)
            If bret Then
                bret = GetRelativeClassInfo(sourceinfo, typ, classlist)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Imports別名を名前空間に置き換える
    ''' </summary>
    ''' <param name="sourceinfo"></param>
    ''' <param name="typ"></param>
    ''' <returns>True:置換あり</returns>
    ''' <remarks></remarks>
    Public Function replaceNamespaceString(ByVal sourceinfo As typSourceInfo, ByRef typ As String) As Boolean
        Dim ary() As String = splitTokens(typ)
        ' A lone alias is not replaced. The name needs at least one more segment after it.
        If ary.Length < 2 Then Return False
        If sourceinfo.importslist.Count <= 0 Then Return False

        Dim i As Integer
        For i = 0 To sourceinfo.importslist.Count - 1
            ' The alias name is upper-cased to match splitTokens, which upper-cases the segments.
            If sourceinfo.importslist(i).name.ToUpper = ary(0) Then
                ' Trace: with the alias "U" for "App.Utils", "U.Helper" becomes
                ' "App.Utils.Helper". The rest of the name keeps its original case.
                typ = sourceinfo.importslist(i).namespace & Mid(typ.Trim, ary(0).Length + 1)
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' ピリオドで分割し、各要素のカッコを取り除く
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function splitTokens(ByVal str As String) As String()
        Dim ary() As String
        Dim i As Integer
        ' Splitting on "." and unwrapping each part turns "a.[Text]" into "A" and "TEXT".
        ary = str.Split("."c)
        For i = 0 To ary.Length - 1
            ary(i) = GetNameWithoutBlacket(ary(i))
        Next
        Return ary
    End Function

    ''' <summary>
    ''' 予約語テーブル類の初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub VBKeywordTabInit()
        ' The order of these calls does not matter. They must all run before any file is parsed.
        vbkeylistinit()
        declareProgramStatementInit()
        declareFunctionStatementInit()
        declareclsFieldStatementInit()
        declocalverlistInit()
        VbNestKeywordlistinit()
    End Sub

    Public Sub VbNestKeywordlistinit()

        ' The order of the additions sets the index ranges used by gLastNestOpenKeyword and
        ' gLastNestMiddleKeyword.
        gVbNestKeywordlist.Clear()
        gVbNestKeywordlist.Add("Do")
        gVbNestKeywordlist.Add("Each")
        gVbNestKeywordlist.Add("Enum")
        gVbNestKeywordlist.Add("For")
        gVbNestKeywordlist.Add("If")
        gVbNestKeywordlist.Add("Select")
        gVbNestKeywordlist.Add("Try")
        gVbNestKeywordlist.Add("While")
        gVbNestKeywordlist.Add("With")
        gVbNestKeywordlist.Add("Sub")
        gVbNestKeywordlist.Add("Function")
        gVbNestKeywordlist.Add("Case")
        gVbNestKeywordlist.Add("Catch")
        gVbNestKeywordlist.Add("Else")
        gVbNestKeywordlist.Add("ElseIf")
        gVbNestKeywordlist.Add("Finally")
        gVbNestKeywordlist.Add("End")
        gVbNestKeywordlist.Add("Loop")
        gVbNestKeywordlist.Add("Next")
    End Sub
    ''' <summary>
    ''' VB予約語テーブルの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub vbkeylistinit()
        ' Cleared first, so calling the method again does not duplicate entries.
        ' indexOfKeywordList compares trimmed and upper-cased text.
        gVbKeywordList.Clear()

        gVbKeywordList.Add("AddHandler")
        gVbKeywordList.Add("AddressOf")
        gVbKeywordList.Add("Alias")
        gVbKeywordList.Add("And")
        gVbKeywordList.Add("AndAlso")
        gVbKeywordList.Add("Ansi")
        gVbKeywordList.Add("As")
        gVbKeywordList.Add("Assembly")
        gVbKeywordList.Add("Auto")
        gVbKeywordList.Add("Boolean")
        gVbKeywordList.Add("ByRef")
        gVbKeywordList.Add("Byte")
        gVbKeywordList.Add("ByVal")
        gVbKeywordList.Add("Call")
        gVbKeywordList.Add("Case")
        gVbKeywordList.Add("Catch")
        gVbKeywordList.Add("CBool")
        gVbKeywordList.Add("CByte")
        gVbKeywordList.Add("CChar")
        gVbKeywordList.Add("CDate")
        gVbKeywordList.Add("CDec")
        gVbKeywordList.Add("CDbl")
        gVbKeywordList.Add("Char")
        gVbKeywordList.Add("CInt")
        gVbKeywordList.Add("Class")
        gVbKeywordList.Add("CLng")
        gVbKeywordList.Add("CObj")
        gVbKeywordList.Add("Const")
        gVbKeywordList.Add("CShort")
        gVbKeywordList.Add("CSng")
        gVbKeywordList.Add("CStr")
        gVbKeywordList.Add("CType")
        gVbKeywordList.Add("Date")
        gVbKeywordList.Add("Decimal")
        gVbKeywordList.Add("Declare")
        gVbKeywordList.Add("Default")
        gVbKeywordList.Add("Delegate")
        gVbKeywordList.Add("Dim")
        gVbKeywordList.Add("DirectCast")
        gVbKeywordList.Add("Do")
        gVbKeywordList.Add("Double")
        gVbKeywordList.Add("Each")
        gVbKeywordList.Add("Else")
        gVbKeywordList.Add("ElseIf")
        gVbKeywordList.Add("End")
        gVbKeywordList.Add("Enum")
        gVbKeywordList.Add("Erase")
        gVbKeywordList.Add("Error")
        gVbKeywordList.Add("Event")
        gVbKeywordList.Add("Exit")
        gVbKeywordList.Add("False")
        gVbKeywordList.Add("Finally")
        gVbKeywordList.Add("For")
        gVbKeywordList.Add("Friend")
        gVbKeywordList.Add("Function")
        gVbKeywordList.Add("Get")
        gVbKeywordList.Add("GetType")
        gVbKeywordList.Add("GoSub")
        gVbKeywordList.Add("GoTo")
        gVbKeywordList.Add("Handles")
        gVbKeywordList.Add("If")
        gVbKeywordList.Add("Implements")
        gVbKeywordList.Add("Imports")
        gVbKeywordList.Add("In")
        gVbKeywordList.Add("Inherits")
        gVbKeywordList.Add("Integer")
        gVbKeywordList.Add("Interface")
        gVbKeywordList.Add("Is")
        gVbKeywordList.Add("Let")
        gVbKeywordList.Add("Lib")
        gVbKeywordList.Add("Like")
        gVbKeywordList.Add("Long")
        gVbKeywordList.Add("Loop")
        gVbKeywordList.Add("Me")
        gVbKeywordList.Add("Mod")
        gVbKeywordList.Add("Module")
        gVbKeywordList.Add("MustInherit")
        gVbKeywordList.Add("MustOverride")
        gVbKeywordList.Add("MyBase")
        gVbKeywordList.Add("MyClass")
        gVbKeywordList.Add("Namespace")
        gVbKeywordList.Add("New")
        gVbKeywordList.Add("Next")
        gVbKeywordList.Add("Not")
        gVbKeywordList.Add("Nothing")
        gVbKeywordList.Add("NotInheritable")
        gVbKeywordList.Add("NotOverridable")
        gVbKeywordList.Add("Object")
        gVbKeywordList.Add("On")
        gVbKeywordList.Add("Option")
        gVbKeywordList.Add("Optional")
        gVbKeywordList.Add("Or")
        gVbKeywordList.Add("OrElse")
        gVbKeywordList.Add("Overloads")
        gVbKeywordList.Add("Overridable")
        gVbKeywordList.Add("Overrides")
        gVbKeywordList.Add("ParamArray")
        gVbKeywordList.Add("Preserve")
        gVbKeywordList.Add("Private")
        gVbKeywordList.Add("Property")
        gVbKeywordList.Add("Protected")
        gVbKeywordList.Add("Public")
        gVbKeywordList.Add("RaiseEvent")
        gVbKeywordList.Add("ReadOnly")
        gVbKeywordList.Add("ReDim")
        gVbKeywordList.Add("REM")
        gVbKeywordList.Add("RemoveHandler")
        gVbKeywordList.Add("Resume")
        gVbKeywordList.Add("Return")
        gVbKeywordList.Add("Select")
        gVbKeywordList.Add("Set")
        gVbKeywordList.Add("Shadows")
        gVbKeywordList.Add("Shared")
        gVbKeywordList.Add("Short")
        gVbKeywordList.Add("Single")
        gVbKeywordList.Add("Static")
        gVbKeywordList.Add("Step")
        gVbKeywordList.Add("Stop")
        gVbKeywordList.Add("String")
        gVbKeywordList.Add("Structure")
        gVbKeywordList.Add("Sub")
        gVbKeywordList.Add("SyncLock")
        gVbKeywordList.Add("Then")
        gVbKeywordList.Add("Throw")
        gVbKeywordList.Add("To")
        gVbKeywordList.Add("True")
        gVbKeywordList.Add("Try")
        gVbKeywordList.Add("TypeOf")
        gVbKeywordList.Add("Unicode")
        gVbKeywordList.Add("Until")
        gVbKeywordList.Add("Variant")
        gVbKeywordList.Add("When")
        gVbKeywordList.Add("While")
        gVbKeywordList.Add("With")
        gVbKeywordList.Add("WithEvents")
        gVbKeywordList.Add("WriteOnly")
        gVbKeywordList.Add("Xor")

        ' Operators and punctuation are listed so that checkItemReference skips them. The period
        ' is not listed because it stays inside dotted tokens.
        gVbKeywordList.Add("+")
        gVbKeywordList.Add("-")
        gVbKeywordList.Add("*")
        gVbKeywordList.Add("/")
        gVbKeywordList.Add("=")
        gVbKeywordList.Add("&")
        gVbKeywordList.Add("\")
        gVbKeywordList.Add("^")
        gVbKeywordList.Add("(")
        gVbKeywordList.Add(")")
        gVbKeywordList.Add(",")

    End Sub

    ''' <summary>
    ''' プログラム定義ステートメントか
    ''' </summary>
    ''' <param name="tokenlist"></param>
    ''' <param name="importlist">import文情報テーブル</param>
    ''' <returns>True:プログラム定義ステートメント以外、False:プログラム定義ステートメント</returns>
    ''' <remarks></remarks>
    Public Function checkProgramHeaderStatement(ByVal tokenlist As List(Of String), ByVal importlist As List(Of ClsImportsInfo)) As Boolean

        ' One-token lines return False, so they neither start the program part nor record an
        ' import.
        If tokenlist.Count <= 1 Then Return False       ' 数が1個以下なら処理を抜ける
        Dim importinfo As ClsImportsInfo

        Select Case tokenlist(0).ToUpper
            Case "OPTION"       ' トークンリストの1個目の大文字が"OPTION"なら False
                Return False

            Case "IMPORTS"      ' importの文の場合
                importinfo = New ClsImportsInfo     ' importinfoセット

                ' The tokenizer splits on "=", so "Imports U = App.Utils" arrives as four tokens,
                ' with the alias in the second and the namespace in the fourth.
                If tokenlist.Count >= 4 AndAlso tokenlist(2) = "=" Then     ' 別名付きImports文の場合
                    importinfo.name = tokenlist(1)
                    importinfo.namespace = tokenlist(3)
                ElseIf tokenlist.Count >= 2 Then                            ' 別名なしの場合
                    importinfo.name = String.Empty
                    importinfo.namespace = tokenlist(1)
                End If


                ' An import is kept only when its namespace begins with gNamespace. Other imports
                ' take no part in resolution.
                If Left(importinfo.namespace, gNamespace.Length) = gNamespace Then
                    importlist.Add(importinfo)
                End If
                Return False
        End Select

        ' True means the line is neither Option nor Imports, so AnalyzeVBSourceList starts looking
        ' for type declarations.
        Return True
    End Function

    ''' <summary>
    ''' プログラム宣言ステートメント用キーワード初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub declareProgramStatementInit()
        ' Each init routine clears its table before filling it, except declocalverlistInit.
        decProgList.Clear()
        decProgList.Add("Class")
        decProgList.Add("Module")
        decProgList.Add("Structure")
        decProgList.Add("Enum")
    End Sub

    ''' <summary>
    ''' Function、Sub宣言ステートメント用キーワード初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub declareFunctionStatementInit()
        decFuncList.Clear()
        decFuncList.Add("Function")
        decFuncList.Add("Sub")
    End Sub

    Public Sub declocalverlistInit()
        declocalverlist.Add("Dim")
        declocalverlist.Add("Const")
    End Sub

    ''' <summary>
    ''' フィールド宣言ステートメント変数の初期化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub declareclsFieldStatementInit()
        decclsfieldList.Clear()
        decclsfieldList.Add("Public")
        decclsfieldList.Add("Protected")
        decclsfieldList.Add("Friend")
        decclsfieldList.Add("Private")
        decclsfieldList.Add("Shared")
        decclsfieldList.Add("Shadows")
        decclsfieldList.Add("Static")
        decclsfieldList.Add("ReadOnly")
        decclsfieldList.Add("Dim")
        decclsfieldList.Add("As")
        decclsfieldList.Add("WithEvents")
        decclsfieldList.Add("Const")
        decclsfieldList.Add("(")
        decclsfieldList.Add(")")
        decclsfieldList.Add(",")
    End Sub

    ''' <summary>
    ''' フィールド宣言ステートメントか
    ''' </summary>
    ''' <param name="sourceinfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function declareClassFieldStatement(ByVal sourceinfo As typSourceInfo) As Integer

        ' The return value is the number of tokens that matched a field of the current class, or
        ' -1 outside a class.
        Dim retval As Integer = 0
        If sourceinfo.iclass < 0 Then Return -1
        Dim i As Integer
        For i = 0 To sourceinfo.tokenlist.Count - 1
            If indexOfKeywordList(decclsfieldList, sourceinfo.tokenlist(i)) < 0 Then
                ' For "Private a, b As Integer" the tokens A, B and Integer are tried as field
                ' names. Each match takes the summary from the nearby comments.
                Dim cls_idx As Integer = GetIndexOfFieldName(sourceinfo.classinfo.fieldList, sourceinfo.tokenlist(i))
                '  クラスのフィールドリストにある場合
                If cls_idx >= 0 Then
                    Dim finfo = sourceinfo.classinfo.fieldList(cls_idx)

                    UpdateComments(finfo.summary, sourceinfo.comlist, sourceinfo.comment)

                    ' The entry is written back to the list after UpdateComments changes the
                    ' summary through ByRef.
                    sourceinfo.classinfo.fieldList(cls_idx) = finfo

                    retval += 1
                End If
            End If
        Next

        Return retval
    End Function

    ''' <summary>
    ''' 列挙体のフィールド宣言ステートメントか
    ''' </summary>
    ''' <param name="sourceinfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function declareEnumFieldStatement(ByVal sourceinfo As typSourceInfo) As Integer

        Dim retval As Integer = 0
        If sourceinfo.iclass < 0 Then Return -1

        If sourceinfo.tokenlist.Count > 0 Then
            ' An enum member line starts with the member name, as in "Red = 1", so only the first
            ' token is tried.
            Dim cls_idx As Integer = GetIndexOfFieldName(sourceinfo.classinfo.fieldList, sourceinfo.tokenlist(0))
            '  クラスのフィールドリストにある場合
            If cls_idx >= 0 Then
                Dim finfo = sourceinfo.classinfo.fieldList(cls_idx)

                UpdateComments(finfo.summary, sourceinfo.comlist, sourceinfo.comment)

                sourceinfo.classinfo.fieldList(cls_idx) = finfo

                retval += 1
            End If
        End If

        Return retval
    End Function

    ''' <summary>
    ''' プログラム定義ステートメントか
    ''' </summary>
    ''' <param name="sourceinfo"></param>
    ''' <param name="pass"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function checkWhetherDeclareProgramStatement(ByRef sourceinfo As typSourceInfo, ByVal pass As Integer) As Boolean

        ' The type keyword cannot be the last token, because the name must follow it.
        If sourceinfo.tokenlist.Count >= 2 Then
            Dim i As Integer
            For i = 0 To sourceinfo.tokenlist.Count - 2

                ' プログラム宣言ならば
                If indexOfKeywordList(decProgList, sourceinfo.tokenlist(i)) >= 0 Then

                    Dim decword As String = sourceinfo.tokenlist(i)

                    ' クラスに追加
                    sourceinfo.classlist.Add(sourceinfo.tokenlist(i + 1))
                    '   ネームスペース名
                    Dim nameSpaceName As String = concatePeriod(gNamespace, getFullNameFromList(sourceinfo.namespacelist))
                    '   クラス名を作成
                    Dim classname = concatePeriod(nameSpaceName, getFullNameFromList(sourceinfo.classlist))
                    '   カレントのクラスリストでインデックスを取得
                    Dim iclass As Integer = GetIndexOfFullNameClass(sourceinfo.classinfoLists(sourceinfo.classinfoLists.Count - 1), classname)
                    ' クラスのIndex情報を追加
                    sourceinfo.iclassList.Add(iclass)
                    sourceinfo.iclass = iclass
                    ' 見つかったクラスのクラス情報で初期化
                    sourceinfo.classinfo = Nothing
                    If iclass >= 0 Then     ' クラスが見つかった場合
                        sourceinfo.classinfo = sourceinfo.classinfoLists(sourceinfo.classinfoLists.Count - 1)(iclass)
                        sourceinfo.classinfo.sourceFile = sourceinfo.member
                        UpdateComments(sourceinfo.classinfo.summary, sourceinfo.comlist, sourceinfo.comment)

                        sourceinfo.classinfoLists(sourceinfo.classinfoLists.Count - 1)(iclass) = sourceinfo.classinfo

                        ' Pushing the nested class list makes nested declarations search inside
                        ' this type. The stack always holds one more entry than iclassList.
                        sourceinfo.classinfoLists.Add(sourceinfo.classinfo.subClassList)
                        If pass = 1 Then
                            ' The class is added to the namespace tree on pass 1 only, so later
                            ' passes do not add it again.
                            addNamespacelist(gNamespaceList, nameSpaceName, sourceinfo.classinfo)
                        End If
                    Else                    ' 見つからない場合
                        If pass = 1 Then
                            gMessagelist.Add(sourceinfo.member _
                                 & "[" & sourceinfo.isrc & "] クラス(" _
                                 & classname & ")が見つかりませんでした。" _
                                 )
                            ' The unknown type is reported and skipped on pass 1 only, so the
                            ' message appears once per file.
                            skiperrorStatement(sourceinfo, decword)
                        End If
                        ' On every pass, so that its End line pops a list as for a found type.
                        sourceinfo.classinfoLists.Add(Nothing)
                    End If

                    ' enumだったら
                    If sourceinfo.tokenlist(i).ToUpper = "ENUM" Then
                        ' Following lines are handled as enum members until End Enum clears the
                        ' flag.
                        sourceinfo.findEnum = True
                    End If

                    Return True
                End If
            Next
        End If

        Return False

    End Function


    ''' <summary>
    ''' namespaceリストにクラスを追加
    ''' </summary>
    ''' <param name="namespList">namespaceリスト</param>
    ''' <param name="namesp">namespace名</param>
    ''' <param name="classinfo">クラス情報</param>
    ''' <remarks></remarks>
    Public Sub addNamespacelist(ByVal namespList As List(Of typNamespaceInfo), ByVal namesp As String, ByVal classinfo As ClsClassInfo)

        Dim nmary() As String = splitTokens(namesp)

        ' The namespace text is split into upper-cased segments, one tree level per segment.
        addNamespacelistSub(nmary, 0, namespList, classinfo)

    End Sub


    ''' <summary>
    ''' namespaceリスト登録処理
    ''' </summary>
    ''' <param name="namespary">名前空間配列</param>
    ''' <param name="idx">配列位置</param>
    ''' <param name="namespList">名前空間情報テーブル</param>
    ''' <param name="classinfo">クラス情報</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function addNamespacelistSub(ByVal namespary() As String, ByVal idx As Integer, ByVal namespList As List(Of typNamespaceInfo), _
        ByVal classinfo As ClsClassInfo) As Boolean

        Dim i As Integer

        ' Stops the recursion when no segments are left.
        If idx >= namespary.Length Then Return False

        i = findNamespaceList(namespList, namespary(idx))
        ' A missing level is created, so the first class of "A.B" builds nodes A and B.
        If i < 0 Then
            Dim namespinfo As typNamespaceInfo
            namespinfo.init(namespary(idx))
            namespList.Add(namespinfo)
            i = namespList.Count - 1
        End If

        idx += 1
        ' The indexer returns a copy of the structure, but sublist and classlist are shared List
        ' objects, so changes reach the tree.
        If idx < namespary.Length Then Return addNamespacelistSub(namespary, idx, namespList(i).sublist, classinfo)

        ' The class is attached at the deepest level named by the namespace.
        namespList(i).classlist.Add(classinfo)

        Return True

    End Function

    '' リストからnamespaceを探す
    Public Function findNamespaceList(ByVal namespList As List(Of typNamespaceInfo), ByVal name As String) As Integer
        Dim i As Integer
        For i = 0 To namespList.Count - 1
            ' Names are compared upper-cased, which matches the upper-cased segments from
            ' splitTokens.
            If namespList(i).name.ToUpper = name.ToUpper Then
                Return i
            End If
        Next
        Return -1 '見つからなかった
    End Function

    Public Function findNamespaceOrClassList(ByVal namesplist As List(Of typNamespaceInfo), _
        ByVal classlist As List(Of ClsClassInfo), ByRef sourceinfo As typSourceInfo, ByVal argnum As Integer) As Boolean
        Dim i As Integer
        ' No segment is left to match.
        If sourceinfo.itokens >= sourceinfo.tokens.Length Then Return False
        i = findNamespaceList(namesplist, sourceinfo.tokens(sourceinfo.itokens))
        If i >= 0 Then
            sourceinfo.itokens += 1
            Dim namesp As typNamespaceInfo = namesplist(i)
            ' A matching namespace consumes its segment and the search continues below it.
            findNamespaceOrClassList(namesp.sublist, namesp.classlist, sourceinfo, argnum)
            Return True
        End If

        ' Next, the segment may be a class at this level, possibly followed by nested classes and
        ' members.
        Dim bret As Boolean = FindRefSubClass(classlist, sourceinfo, argnum)
        If bret Then
            Return True
        End If

        Dim foundMember As Boolean
        foundMember = False
        For i = 0 To classlist.Count - 1
            Dim classinfo2 As ClsClassInfo = classlist(i)
            Dim retatr As System.Reflection.TypeAttributes = classinfo2.attributes
            ' For types marked Sealed, the segment is also looked up among their members, so
            ' "Ns.Member" can reach a member of a sealed type in Ns directly.
            If (retatr And System.Reflection.TypeAttributes.Sealed) = System.Reflection.TypeAttributes.Sealed Then
                sourceinfo.fieldtype = classinfo2.fullName
                bret = searchFieldList(classinfo2.fieldList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo)
                If bret Then
                    foundMember = True
                    Exit For
                End If
                bret = searchMethodList(classinfo2.methodList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo, argnum)
                If bret Then
                    foundMember = True
                    Exit For
                End If
            End If
        Next
        If Not foundMember Then
            Return False
        End If

        sourceinfo.itokens += 1
        ' Remaining segments follow the type of the member found, as in the other chain walks.
        While bret And sourceinfo.itokens < sourceinfo.tokens.Length
            Dim classinfo2 As ClsClassInfo = Nothing
            If Not getClassInfo(gClassList, sourceinfo.fieldtype, classinfo2) Then Exit While
            bret = searchFieldList(classinfo2.fieldList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo)
            If Not bret Then
                bret = searchMethodList(classinfo2.methodList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo, argnum)
            End If
            sourceinfo.itokens += 1
        End While
        Return False
    End Function


    Public Function concatePeriod(ByVal nm1 As String, ByVal nm2 As String) As String
        nm1 = nm1.Trim : nm2 = nm2.Trim
        Dim pstr As String = String.Empty
        ' The period is added only when both parts are non-blank: "A" and "B" give "A.B", "A" and
        ' "" give "A".
        If nm1 <> String.Empty And nm2 <> String.Empty Then pstr = "."
        Return nm1 & pstr & nm2
    End Function

    Public Function endProgramStatement(ByRef sourceinfo As typSourceInfo) As Boolean

        ' Only a line that is exactly two tokens, End plus a type keyword, closes a type.
        If sourceinfo.tokenlist.Count = 2 Then
            If sourceinfo.tokenlist(0).ToUpper = "END" And indexOfKeywordList(decProgList, sourceinfo.tokenlist(1)) >= 0 Then
                If sourceinfo.classlist.Count > 0 Then
                    ' iclassList and classlist are popped at the same position. classinfoLists
                    ' holds one extra base entry, so its top is one position later.
                    Dim idx As Integer = sourceinfo.iclassList.Count
                    If idx > 0 Then
                        sourceinfo.iclassList.RemoveAt(idx - 1)
                        sourceinfo.classlist.RemoveAt(idx - 1)
                        sourceinfo.classinfoLists.RemoveAt(idx)
                    End If

                    idx = sourceinfo.iclassList.Count
                    If idx > 0 Then
                        ' After popping, the enclosing type becomes current again, or nothing when
                        ' the outermost type has closed.
                        sourceinfo.iclass = sourceinfo.iclassList(idx - 1)
                        If sourceinfo.iclass >= 0 Then
                            Dim sublist As List(Of ClsClassInfo)
                            sublist = sourceinfo.classinfoLists(idx - 1)
                            sourceinfo.classinfo = sublist(sourceinfo.iclass)
                        Else
                            sourceinfo.classinfo = Nothing
                        End If
                    Else
                        sourceinfo.iclass = -1
                        sourceinfo.classinfo = Nothing
                    End If
                End If

                ' Closing an enum returns to normal type-level parsing.
                If sourceinfo.tokenlist(1).ToUpper = "ENUM" Then
                    sourceinfo.findEnum = False
                End If

                Return True
            End If
        End If

        Return False
    End Function

    Public Function checkWhetherDeclareFunctionStatement(ByRef sourceInfo As typSourceInfo) As Boolean

        'トークン数が3個以上なら以下を実行
        If sourceInfo.tokenlist.Count > 2 Then
            Dim i As Integer
            '最後から2番目のトークンまで宣言キーワードを探す
            For i = 0 To sourceInfo.tokenlist.Count - 2
                If indexOfKeywordList(decFuncList, sourceInfo.tokenlist(i)) >= 0 Then
                    Dim funcDecWord As String = sourceInfo.tokenlist(i)  'トークンリスト中から取り出した「Function」「Sub」の文字情報を取得
                    Dim funcname As String = GetNameWithoutBlacket(sourceInfo.tokenlist(i + 1))  '宣言キーワードの次のトークン(関数名)
                    If sourceInfo.iclass >= 0 Then   'クラス情報がある場合
                        ' Overloads are resolved by how many methods share the name: none means
                        ' unknown, one is taken by name, and several are compared by parameter
                        ' types.
                        Dim mlist = GetMethodArgLists(sourceInfo.classinfo.methodList, funcname)   'クラス情報に複数の同名メソッドがあれば取り出す
                        Select Case mlist.Count   '同名メソッドの数により処理を分岐
                            Case 0
                                sourceInfo.imethod = -1   'メソッドの数がゼロなら、ソース情報の「メソッド番号」をマイナス１
                            Case 1
                                sourceInfo.imethod = GetIndexOfFirstMethodName(sourceInfo.classinfo.methodList, funcname)  '同名メソッドの最初の要素のインデックス値を取得し、ソース情報の「メソッド番号」に格納
                            Case Else
                                ' GetParamList reads the parameter types starting at the token
                                ' after the name.
                                Dim plist = GetParamList(sourceInfo.tokenlist, i + 2)
                                sourceInfo.imethod = GetIndexOfMethodNameByShortType(sourceInfo.classinfo.methodList, funcname, plist)
                        End Select
                        If sourceInfo.imethod >= 0 Then
                            sourceInfo.methodinfo = sourceInfo.classinfo.methodList(sourceInfo.imethod)
                            ' The declaration line is remembered so that endFunctionStatement can
                            ' copy the method's source on pass 1.
                            sourceInfo.methodinfo.srcStart = sourceInfo.isrc
                            UpdateComments(sourceInfo.methodinfo.summary, sourceInfo.comlist, sourceInfo.comment)
                            sourceInfo.classinfo.methodList(sourceInfo.imethod) = sourceInfo.methodinfo
                        Else
                            sourceInfo.methodinfo = Nothing
                            gMessagelist.Add(sourceInfo.member _
                                             & "[" & sourceInfo.isrc & "] Sub/Functionステートメントの名前(" _
                                             & funcname & ")が見つかりませんでした。" _
                                             )
                            ' The body of a method that cannot be matched is reported and skipped
                            ' up to its End line.
                            skiperrorStatement(sourceInfo, funcDecWord)    'funcDecWordに「Sub」か「Function」の情報を格納し、skiperrorStatementに飛ばす
                        End If
                    End If
                    ' True is returned for any Sub or Function declaration, including one met
                    ' outside a known class, so the caller treats the line as handled.
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    Public Function endFunctionStatement(ByRef sourceInfo As typSourceInfo, ByVal pass As Integer) As Boolean
        If sourceInfo.tokenlist.Count = 2 Then

            '「End-Sub or End-Function」行のとき
            If sourceInfo.tokenlist(0).ToUpper = "END" And indexOfKeywordList(decFuncList, sourceInfo.tokenlist(1)) >= 0 Then

                ' Source is copied on pass 1 only, so later passes do not append it again.
                If pass = 1 Then

                    '関数のソースリストにコードを取り込む
                    For i As Integer = sourceInfo.methodinfo.srcStart To sourceInfo.isrc
                        ' Copies logical lines from the declaration through this End line. A
                        ' method declared at entry 10 and ending at 14 gets 5 entries.
                        sourceInfo.methodinfo.srcList.Add(sourceInfo.srclist(i))
                    Next

                End If

                ' Resetting imethod returns parsing to type level for the next line.
                sourceInfo.imethod = -1
                Return True
            End If
        End If

        Return False
    End Function


    ''' <summary>
    ''' Function, Subのパラメータリストを返す
    ''' </summary>
    ''' <param name="tokenlist"></param>
    ''' <param name="idx"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetParamList(ByVal tokenlist As List(Of String), ByVal idx As Integer) As List(Of ClsFieldInfo)

        Dim paramlist As New List(Of ClsFieldInfo)

        ' A declaration without parentheses, or with "()", has no parameters and returns an empty
        ' list.
        If idx < tokenlist.Count - 1 Then
            If tokenlist(idx) <> "(" Then Return paramlist
            If tokenlist(idx + 1) = ")" Then Return paramlist  '   Sub sub1() のとき
        Else
            Return paramlist
        End If

        ' Depth of nested parentheses inside the parameter list. Separators count only at depth 0.
        Dim kako As Integer = 0
        idx += 1
        Dim typ As String = String.Empty  ' 引数の型名

        While idx < tokenlist.Count  ' 引数の終了位置(")")に達するまでパラメータリストをチェック
            Select Case tokenlist(idx).ToUpper
                Case "("                'カッコが始まった場合
                    idx += 1
                    kako += 1           ' kako + 1

                Case ",", ")"           '引数の区切りまたはカッコの終了の場合
                    If kako = 0 Then    ' カッコの数0
                        ' A parameter without As is recorded as Object.
                        If typ = String.Empty Then typ = "Object"
                        Dim finfo As New ClsFieldInfo
                        finfo.fieldType = typ
                        ' Only fieldType is set. Names are not needed, since overloads are
                        ' compared by type.
                        paramlist.Add(finfo)
                        typ = String.Empty
                        If tokenlist(idx) = ")" Then
                            Exit While  ' 引数の終了
                        End If
                    Else       ' カッコの中の場合
                        If tokenlist(idx) = ")" Then
                            kako -= 1
                        End If

                    End If
                    idx += 1
                Case "AS"
                    idx += 1
                    ' Trace for "Sub f(ByVal a As Integer, b)": Integer is read after As, the
                    ' comma stores it, and the final parenthesis stores Object for b. The result
                    ' lists Integer and Object.
                    typ = GetTypeFromTokenList(tokenlist, idx)

                Case Else
                    idx += 1
            End Select
        End While

        Return paramlist
    End Function

    ''' <summary>
    ''' トークンリストからAsに後ろに続く型情報を取得する
    ''' </summary>
    ''' <param name="tokenlist">トークンリスト変数</param>
    ''' <param name="idx">現在のトークンリスト位置</param>
    ''' <returns>型情報</returns>
    ''' <remarks></remarks>
    Public Function GetTypeFromTokenList(ByVal tokenlist As List(Of String), ByRef idx As Integer) As String
        Dim bi As Integer
        Dim typ As String = String.Empty
        ' Callers pass the index after As, so bi is the token before As, where array bounds such
        ' as "b(3)" end.
        bi = idx - 2

        If idx < tokenlist.Count Then
            ' "As New Foo()" is read as type Foo.
            If tokenlist(idx).ToUpper = "NEW" Then idx += 1
        End If
        If idx < tokenlist.Count Then
            typ = tokenlist(idx)
            idx += 1
            ' Trace for "Dim x As List(Of Foo)": List is read, the "( Of" pair is skipped, Foo is
            ' read recursively, the closing parenthesis is consumed, and the result is
            ' "List[Foo]".
            If idx < tokenlist.Count - 3 AndAlso tokenlist(idx) = "(" AndAlso tokenlist(idx + 1).ToUpper = "OF" Then
                'several types
                idx += 2
                typ += "[" & GetTypeFromTokenList(tokenlist, idx) & "]"
                If idx < tokenlist.Count AndAlso tokenlist(idx) = ")" Then
                    idx += 1
                End If
            ElseIf idx < tokenlist.Count AndAlso tokenlist(idx) = "(" Then
                '配列
                Dim dimnum As Integer = 1
                ' Parentheses after a non-generic type, as in "As Integer()", are skipped without
                ' changing the type name.
                idx += 1
                While idx < tokenlist.Count
                    Select Case tokenlist(idx)
                        Case "("
                            dimnum += 1
                        Case ")"
                            dimnum -= 1
                            If dimnum = 0 Then
                                idx += 1
                                Exit While
                            End If
                    End Select
                    idx += 1
                End While
            End If

        End If

        ' Bounds written on the variable name, such as "b(3) As Integer", are appended as a
        ' bracketed suffix.
        Return typ & getArrayTypeFromTokenList(tokenlist, bi)
    End Function


    ''' <summary>
    ''' トークンリストから配列の値を取得
    ''' </summary>
    ''' <param name="tokenlist">トークンリスト変数</param>
    ''' <param name="idx">トークンリスト位置</param>
    ''' <returns>取得した配列値</returns>
    ''' <remarks></remarks>
    Public Function getArrayTypeFromTokenList(ByVal tokenlist As List(Of String), ByVal idx As Integer) As String
        Dim typ As String = String.Empty
        If idx - 1 < 0 Then Return typ    ' 現トークンの１個前が無かったら空返す

        ' Only a variable name that ends with ")" can carry array bounds.
        If tokenlist(idx) <> ")" Then Return typ ' 現トークンが")"でなければ空返す

        Dim lastIdx As Integer = GetIndexOfTokenLastFuncKakko(tokenlist) ' Function宣言の閉じカッコのIndexを取得
        ' In "Function f() As Integer" the ")" before As closes the parameter list, not array
        ' bounds, so nothing is appended.
        If lastIdx = idx Then Return typ ' 閉じカッコのindexとトークン位置が同じなら空返す。

        idx = idx - 1           ' 現トークンの一個前のIndex
        While idx >= 0          ' 現トークンのindexが0以上の間
            If tokenlist(idx) = "(" Then Exit While     ' "("ならwhileループ終了
            ' The tokens between the parentheses are joined in their original order: "m(2, 3)"
            ' gives "[2,3]".
            typ = tokenlist(idx) & typ  ' "("以外ならtypの前に追加
            idx = idx - 1
        End While

        Return "[" & typ & "]"
    End Function

    ''' <summary>
    ''' トークンリスト内の関数宣言のカッコの閉じ位置を取得する
    ''' </summary>
    ''' <param name="tokenlist">トークンテーブル</param>
    ''' <returns>見つかった場合カッコの位置、見つからない場合-1</returns>
    ''' <remarks></remarks>
    Public Function GetIndexOfTokenLastFuncKakko(ByVal tokenlist As List(Of String)) As Integer

        Dim funcIdx As Integer = -1 ' トークンテーブル上での関数宣言位置
        Dim kakoIdx As Integer          ' 現在の関数カッコの位置
        Dim kako As Integer
        Dim i As Integer

        For i = 0 To tokenlist.Count - 1
            ' Only the first Function token is used, so the lookup applies to Function
            ' declarations.
            If tokenlist(i).ToUpper = "FUNCTION" Then
                funcIdx = i
                Exit For
            End If
        Next

        If funcIdx < 0 Then Return -1   ' Function宣言が見つからなかったら終了

        kako = 0
        For kakoIdx = funcIdx + 1 To tokenlist.Count - 1
            Select Case tokenlist(kakoIdx)
                Case "("        ' "("ならカッコの数+1
                    kako += 1
                Case ")"        ' ")"ならカッコの数-1
                    kako -= 1
                    ' The first parenthesis group after Function is the parameter list, and its
                    ' close is returned.
                    If kako = 0 Then
                        Return kakoIdx
                    End If
            End Select
        Next

        Return -1

    End Function

    ''' <summary>
    ''' リストの要素をピリオドで連結する
    ''' </summary>
    ''' <param name="lst"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getFullNameFromList(ByVal lst As List(Of String)) As String
        Dim fullname As String = String.Empty
        Dim i As Integer
        For i = 0 To lst.Count - 1
            ' ["Outer", "Inner"] becomes "Outer.Inner". An empty list gives an empty string.
            If i > 0 Then fullname &= "."
            fullname &= lst(i)
        Next
        Return fullname
    End Function

    ''' <summary>
    ''' 配列の要素をピリオドで連結する
    ''' </summary>
    ''' <param name="ary"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getFullNameFromArray(ByVal ary() As String) As String
        Dim fullname As String = String.Empty
        Dim i As Integer
        For i = 0 To ary.Length - 1
            If i > 0 Then fullname &= "."
            fullname &= ary(i)
        Next
        Return fullname
    End Function

    ''' <summary>
    ''' コメントを概要にセットする
    ''' </summary>
    ''' <param name="summary">概要</param>
    ''' <param name="comlist">直前のコメント行リスト</param>
    ''' <param name="comm">行末コメント</param>
    ''' <remarks></remarks>
    Public Sub UpdateComments(ByRef summary As String, ByVal comlist As List(Of String), ByVal comm As String)
        ' A summary that is already filled is never replaced, so the first pass that finds a
        ' comment decides it.
        If summary = Nothing Then summary = String.Empty
        If summary.Trim <> String.Empty Then Return

        Dim str As String = String.Empty
        If comm.Length >= 2 Then
            ' Only the first character, the apostrophe, is removed: "' counter" gives "counter".
            str = Mid(comm, 2).Trim
        End If

        ' A trailing comment on the declaration line takes priority over a comment block above it.
        If str <> String.Empty Then
            summary = str
            Return
        End If

        If comlist.Count <= 0 Then Return

        ' Otherwise the comment block directly above the declaration is used.
        summary = GetCommentFromcomlist(comlist)
    End Sub

    ''' <summary>
    ''' コメント行リストから直前のコメントを取得
    ''' </summary>
    ''' <param name="comlist"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCommentFromcomlist(ByVal comlist As List(Of String)) As String
        Dim str As String = String.Empty
        Dim i As Integer
        ' Walks backward from the line nearest the declaration and stops at the first blank entry
        ' after some text has been collected.
        For i = comlist.Count - 1 To 0 Step -1
            If comlist(i).Trim <> String.Empty Then
                ' Lines are joined without a separator. Trace: "' old", "", "''' <summary>", "'''
                ' Loads", "''' </summary>" gives "Loads", since tag-only lines add nothing and the
                ' blank entry stops the walk.
                str = GetCommentStringWithoutApo(comlist(i)) & str
            ElseIf str <> String.Empty Then
                Exit For
            End If
        Next
        Return str
    End Function

    ''' <summary>
    ''' コメント記号を取り除いたコメント文字列を取得
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCommentStringWithoutApo(ByVal str As String) As String
        ' In "'''" lines, tag-only lines yield nothing and text lines are cut at the first closing
        ' tag: "''' Loads data</summary>" gives "Loads data". Other lines lose all their leading
        ' apostrophes.
        If Left(str, 3) = "'''" Then
            Dim xmlcom As String = Mid(str, 4).Trim
            If Left(xmlcom, 1) <> "<" Then
                Return GetCommentWithoutEndTag(xmlcom)
            End If
            Return String.Empty
        End If

        Dim i As Integer
        ' Other comment lines lose their leading apostrophes. A REM line keeps its text unchanged,
        ' because R is not an apostrophe.
        For i = 1 To str.Length
            If Mid(str, i, 1) <> "'" Then
                Return Mid(str, i).Trim
            End If
        Next

        Return String.Empty
    End Function

    ''' <summary>
    ''' 終了タグ以降を取り除く
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetCommentWithoutEndTag(ByVal str As String) As String
        ' Text is cut at the first closing tag, so "Loads data</summary>" gives "Loads data".
        Dim idx As Integer = str.IndexOf("</")
        If idx < 0 Then Return str
        Return Left(str, idx)
    End Function

    ''' <summary>
    ''' ソース行からコメント部を切り取る
    ''' </summary>
    ''' <param name="src">ソース行</param>
    ''' <param name="comm">行末コメント</param>
    ''' <param name="comlist">コメント行リスト</param>
    ''' <returns>コメントを除いたソース</returns>
    ''' <remarks></remarks>
    Public Function CutComment(ByVal src As String, ByRef comm As String, ByVal comlist As List(Of String)) As String
        src = src.Trim
        ' Trimming happens before tabs are replaced, so only inner tabs become spaces.
        src = src.Replace(vbTab, " ")
        comm = String.Empty

        ' Preprocessor lines starting with # are dropped and are not treated as comments.
        If Left(src, 1) = "#" Then Return String.Empty

        If Left(src.ToUpper, 4) = "REM " Then
            ' Whole-line comments are collected for UpdateComments, and no code is returned.
            comlist.Add(src)
            Return String.Empty
        End If

        If Left(src, 1) = "'" Then
            comlist.Add(src)
            Return String.Empty
        End If

        Dim i As Integer
        If Left(src, 1) = "<" Then
            ' An attribute prefix such as "<Serializable()>" is removed. A line with "<" but no
            ' ">" is dropped.
            Dim j As Integer = src.IndexOf(">")
            If j < 0 Then Return String.Empty
            ' j is a 0-based index and Mid is 1-based, so j + 2 starts right after ">": "<A>
            ' Public Class X" gives "Public Class X".
            src = Mid(src, j + 2).Trim
        ElseIf src = String.Empty Then
            ' A blank line is stored as an empty entry, which GetCommentFromcomlist uses as the
            ' end of a comment block.
            comlist.Add(String.Empty)
            Return String.Empty
        End If

        i = haveComment(src)
        If i >= 0 Then
            ' comm receives the comment with its apostrophe, and the code part keeps any trailing
            ' blanks.
            comm = Mid(src, i + 1)
            Return Left(src, i)
        End If

        Return src
    End Function

    ''' <summary>
    ''' ソース行をトークンリストに分割
    ''' </summary>
    ''' <param name="src"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTokenList(ByVal src As String) As List(Of String)
        Dim pnt As Integer
        Dim tokenlist As New List(Of String)
        pnt = 1
        While pnt <= src.Length
            Dim token As String
            Dim tokenChar As String = String.Empty
            ' Spaces separate tokens and are dropped. Parentheses, commas, =, { and } become
            ' tokens of their own. Periods and other operators stay inside tokens.
            token = GetToken(src, " (),={}", pnt, tokenChar)
            ' Trace: the line If a.b(1) = "x y" Then becomes If, a.b, (, 1, ), =, the quoted
            ' literal as one token, and Then.
            If token <> String.Empty Then tokenlist.Add(token)
            If tokenChar <> String.Empty Then tokenlist.Add(tokenChar)
        End While
        Return tokenlist
    End Function

    ''' <summary>
    ''' 区切り文字までのトークンを取得
    ''' </summary>
    ''' <param name="src">ソース行</param>
    ''' <param name="token">区切り文字</param>
    ''' <param name="pnt">現在位置</param>
    ''' <param name="tokenChar">見つかった区切り文字</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetToken(ByVal src As String, ByVal token As String, ByRef pnt As Integer, ByRef tokenChar As String) As String
        tokenChar = String.Empty
        ' pnt is 1-based. Past the end, no token and no delimiter are returned, which ends the
        ' loop in GetTokenList.
        If pnt > src.Length Then Return String.Empty

        Dim isString As Boolean
        Dim str As String = String.Empty
        SpaceSkip(src, pnt)
        isString = False

        While pnt <= src.Length
            Dim idx As Integer = token.IndexOf(Mid(src, pnt, 1))
            ' Inside a string literal delimiters are kept as text, so quoted spaces and commas do
            ' not split the token.
            If idx < 0 Or isString Then
                str &= Mid(src, pnt, 1)
                If Mid(src, pnt, 1) = """" Then isString = Not isString
            Else
                ' A space ends the token but is not returned. Any other delimiter is returned
                ' through tokenChar.
                If Mid(token, idx + 1, 1) = " " Then Exit While
                tokenChar = Mid(token, idx + 1, 1)
                Exit While
            End If
            pnt += 1
        End While

        ' Steps over the delimiter and the spaces after it, so the next call starts at the next
        ' token.
        pnt += 1
        SpaceSkip(src, pnt)
        Return str
    End Function

    ''' <summary>
    ''' 空白を読み飛ばす
    ''' </summary>
    ''' <param name="src"></param>
    ''' <param name="pnt"></param>
    ''' <remarks></remarks>
    Public Sub SpaceSkip(ByVal src As String, ByRef pnt As Integer)
        ' Stops at the first non-space character, or one position past the end.
        While pnt <= src.Length
            If Mid(src, pnt, 1) <> " " Then Return
            pnt += 1
        End While
    End Sub

    Public Function indexOfList(ByVal lst As List(Of String), ByVal str As String) As Integer
        Dim i As Integer
        For i = 0 To lst.Count - 1
            ' Compared after removing brackets and upper-casing, so "[Class]", "class" and "CLASS"
            ' are equal.
            If GetNameWithoutBlacket(lst(i)) = GetNameWithoutBlacket(str) Then
                Return i
            End If
        Next
        Return -1
    End Function

    Public Function indexOfKeywordList(ByVal lst As List(Of String), ByVal str As String) As Integer
        Dim i As Integer
        For i = 0 To lst.Count - 1
            ' Trimmed and case-insensitive, without removing brackets, so an escaped name such as
            ' "[Class]" is not treated as a keyword.
            If lst(i).Trim.ToUpper = str.Trim.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' 名前から[]を取り除き大文字にする
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNameWithoutBlacket(ByVal str As String) As String
        ' "[Text]" gives "TEXT" and " abc " gives "ABC". All lookups compare names in this
        ' upper-case form.
        If str.Length >= 2 And Left(str, 1) = "[" And Right(str, 1) = "]" Then
            Return Mid(str, 2, str.Length - 2).Trim.ToUpper
        End If
        Return str.Trim.ToUpper
    End Function

    ''' <summary>
    ''' 参照元リストの作成
    ''' </summary>
    ''' <param name="flist">フィールドリスト</param>
    ''' <param name="mlist">関数リスト</param>
    ''' <param name="dosort">ソート実行フラグ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetRefferenceList(ByVal flist As List(Of ClsFieldInfo), ByVal mlist As List(Of ClsMethodInfo), ByVal dosort As Boolean) As List(Of TypListWithIndex)
        ' Builds the list of code locations that use the given fields and methods, each location
        ' once by name. Each part depends on its own setting.
        Dim reflist As New List(Of TypListWithIndex)
        Dim i, j As Integer
        Dim fieldref As TypListWithIndex
        Dim k, l As Integer
        Dim methodref As TypListWithIndex

        If My.Settings.DoGenClassVer Then
            For i = 0 To flist.Count - 1
                For j = 0 To flist(i).calledClassList.Count - 1
                    ' The structure variable is reused, but List.Add stores a copy of the value,
                    ' so earlier entries do not change.
                    fieldref.classname = flist(i).calledClassList(j).fullName
                    ' Reads the paired entry at the same index, as searchFieldList added it.
                    fieldref.imethod = flist(i).calledMethodIndexList(j)
                    fieldref.name = GetRefferenceName(flist(i), j)
                    ' Locations are de-duplicated by name, so repeated uses from one method appear
                    ' once.
                    If IndexOfListWithIndex(reflist, fieldref.name) < 0 Then
                        reflist.Add(fieldref)
                    End If
                Next
            Next
        End If

        If My.Settings.DoGenClassMethod Then
            For k = 0 To mlist.Count - 1
                For l = 0 To mlist(k).calledmethodlist.Count - 1
                    methodref.classname = mlist(k).calledmethodlist(l).classname
                    ' For calls, the caller's class and method number come from the called-method
                    ' entries.
                    methodref.imethod = mlist(k).calledmethodlist(l).methodno
                    methodref.name = GetRefferenceNameByMethod(methodref.classname, methodref.imethod)
                    If IndexOfListWithIndex(reflist, methodref.name) < 0 Then
                        reflist.Add(methodref)
                    End If
                Next
            Next
        End If

        ' The list is sorted by name only when asked and when more than one entry exists.
        If dosort And reflist.Count > 1 Then reflist.Sort(AddressOf SortListWithIndexByName)

        Return reflist
    End Function

    Public Function GetRefferenceName(ByVal finfo As ClsFieldInfo, ByVal icls As Integer) As String
        Dim name As String = finfo.calledClassList(icls).fullName
        Dim imethod As Integer = finfo.calledMethodIndexList(icls)
        ' An index below 0 marks a type-level use, named by the class alone. Otherwise the result
        ' is like "App.C.Run".
        If imethod >= 0 Then
            Dim mlist As List(Of ClsMethodInfo) = finfo.calledClassList(icls).methodList
            name = name & "." & mlist(imethod).shortName
        End If
        Return name
    End Function

    Public Function GetRefferenceNameByMethod(ByVal classname As String, ByVal imethod As Integer) As String
        Dim classinfo As ClsClassInfo = Nothing
        If getClassInfo(gClassList, classname, classinfo) Then
            Dim mlist As List(Of ClsMethodInfo) = classinfo.methodList
            ' If the class is not found, the class name is returned unchanged.
            classname = classname & "." & mlist(imethod).shortName
        End If
        Return classname
    End Function

    ''' <summary>
    ''' フォーム、ユーザーコントロールの"_"で始まるコントロールフィールドを取り除く
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConvertControlNameWithoutUnderScore()
        Dim i As Integer
        Dim flist As List(Of ClsFieldInfo)
        Dim skip As Boolean
        Dim j As Integer
        Dim finfo As ClsFieldInfo

        For i = 0 To gClassList.Count - 1
            ' Only classes whose base type is Form or UserControl are filtered. The comparison
            ' ignores case.
            If gClassList(i).baseType IsNot Nothing AndAlso _
                (gClassList(i).baseType.ToUpper = "System.Windows.Forms.Form".ToUpper Or _
                 gClassList(i).baseType.ToUpper = "System.Windows.Forms.UserControl".ToUpper) Then
                flist = gClassList(i).fieldList
                ' fieldList is replaced by a new list, and the kept fields are copied into it in
                ' their original order.
                gClassList(i).fieldList = New List(Of ClsFieldInfo)
                For j = 0 To flist.Count - 1
                    skip = False
                    If Left(flist(j).fieldType, "System.Windows.Forms.".Length).ToUpper = "System.Windows.Forms.".ToUpper Then
                        finfo = flist(j)
                        ' A field is dropped when its type is in System.Windows.Forms and its name
                        ' starts with "_", as with "_Button1". A field "_count" As Integer is
                        ' kept.
                        If Left(finfo.name, 1) = "_" Then
                            skip = True
                        End If
                    End If
                    If Not skip Then
                        gClassList(i).fieldList.Add(flist(j))
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' トークンからオブジェクト情報を作成し参照解析を行う
    ''' </summary>
    ''' <param name="sourceinfo">ソース解析情報</param>
    ''' <param name="kako">カッコ数</param>
    ''' <param name="firstToken">先頭トークンフラグ</param>
    ''' <param name="doanalyze">参照解析実行フラグ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getObjectInfo(ByRef sourceinfo As typSourceInfo, ByRef kako As Integer, ByVal firstToken As Boolean, ByVal doanalyze As Boolean) As ClsObject
        ' The depth at entry marks where this object's argument list ends in the shared
        ' parenthesis count.
        Dim startKako As Integer = kako
        Dim obj As New ClsObject

        ' Nothing is returned when the scan position is already past the last token.
        If sourceinfo.itokenlist >= sourceinfo.tokenlist.Count Then Return Nothing

        Dim badr As Boolean
        Dim name As String = sourceinfo.tokenlist(sourceinfo.itokenlist)
        badr = False
        ' A name after AddressOf is a method reference, so argument counts are not used when
        ' resolving it.
        If sourceinfo.itokenlist - 1 >= 0 _
            AndAlso sourceinfo.tokenlist(sourceinfo.itokenlist - 1).ToUpper = "ADDRESSOF" Then
            badr = True
        End If

        If firstToken Then
            If Not isShousuNumeric(name) Then
                ' Only the first segment of an expression takes the With target, so ".Text" inside
                ' "With tb" becomes "tb.Text".
                name = getCombineWithString(name, sourceinfo.withlist)
            End If
        ElseIf Left(name, 1) = "." Then
            ' A following member token like ".c" loses its period, because it is resolved against
            ' the previous object's type.
            name = Mid(name, 2)
        End If

        obj.name = name
        obj.arglist = New List(Of ClsObject)
        obj.nextObj = Nothing
        obj.type = String.Empty
        obj.nestestType = String.Empty
        ' The argument count is read while itokenlist still points at the name.
        obj.argnum = getArgsNum(sourceinfo)

        sourceinfo.itokenlist += 1

        Dim argobj, nextobj, lastarg As ClsObject
        Dim bret As Boolean

        ' 引数の解析
        If sourceinfo.itokenlist < sourceinfo.tokenlist.Count AndAlso sourceinfo.tokenlist(sourceinfo.itokenlist) = "(" Then
            ' Each argument's first name is parsed recursively, with its own arguments and
            ' members, until the parentheses return to the entry depth.
            While sourceinfo.itokenlist < sourceinfo.tokenlist.Count
                Select Case sourceinfo.tokenlist(sourceinfo.itokenlist)
                    Case "("
                        kako += 1
                        sourceinfo.itokenlist += 1
                    Case ")"
                        kako -= 1
                        sourceinfo.itokenlist += 1
                    Case ","
                        sourceinfo.itokenlist += 1
                    Case Else
                        If kako <= startKako Then Exit While
                        ' In "New Foo(x)" the New keyword is skipped, so Foo is parsed as the
                        ' argument.
                        If sourceinfo.tokenlist(sourceinfo.itokenlist).ToUpper = "NEW" Then
                            sourceinfo.itokenlist += 1
                        Else
                            argobj = getObjectInfo(sourceinfo, kako, True, True)
                            obj.arglist.Add(argobj)
                        End If
                End Select
            End While
        End If

        ' 後続のメンバ参照
        If sourceinfo.itokenlist < sourceinfo.tokenlist.Count _
            AndAlso Left(sourceinfo.tokenlist(sourceinfo.itokenlist), 1) = "." _
            AndAlso Not isShousuNumeric(sourceinfo.tokenlist(sourceinfo.itokenlist)) Then
            ' Trace: for "f(a, b).c" the tokens are f, (, a, ",", b, ), .c; a and b become
            ' arguments, and ".c" becomes nextObj named "c", resolved through checknextobject.
            nextobj = getObjectInfo(sourceinfo, kako, False, False)
            obj.nextObj = nextobj
        End If

        If doanalyze Then
            If obj.name.ToUpper = "CTYPE" Then
                ' For CType the result type is the type already resolved for the last argument,
                ' such as Foo in CType(o, Foo).
                lastarg = obj.arglist(obj.arglist.Count - 1)
                obj.type = lastarg.type
                If obj.nextObj IsNot Nothing Then
                    checknextobject(obj, sourceinfo, badr)
                End If
            Else
                ' When resolution fails, it is tried once more after an Imports alias at the front
                ' of obj.name has been replaced.
                bret = analizeTokenReference(obj, sourceinfo, badr)
                If Not bret Then
                    bret = replaceNamespaceString(sourceinfo, obj.name)
                    If bret Then
                        bret = analizeTokenReference(obj, sourceinfo, badr)
                    End If
                End If
                If bret Then
                    ' The resolved type lets the following member tokens be looked up in the right
                    ' class.
                    obj.type = sourceinfo.fieldtype
                    If obj.nextObj IsNot Nothing Then
                        checknextobject(obj, sourceinfo, badr)
                    End If
                Else
                    obj.type = String.Empty
                End If
            End If
        End If

        Return obj
    End Function

    ''' <summary>
    ''' 後続オブジェクトの参照解析
    ''' </summary>
    ''' <param name="tokenobj">トークン変数</param>
    ''' <param name="sourceinfo">ソース解析変数</param>
    ''' <param name="badr">addressof判定フラグ</param>
    ''' <returns>True:参照可能、False:参照不能</returns>
    ''' <remarks></remarks>
    Public Function checknextobject(ByVal tokenobj As ClsObject, ByVal sourceinfo As typSourceInfo, ByVal badr As Boolean) As Boolean
        If tokenobj.nextObj Is Nothing Then Return True

        Dim classinfo As ClsClassInfo
        Dim nextobj As ClsObject = tokenobj.nextObj
        classinfo = New ClsClassInfo
        ' Member tokens can be resolved only when the previous object's type is a known class.
        If Not getClassInfo(gClassList, tokenobj.type, classinfo) Then Return False

        If nextobj.name.Trim = String.Empty Then Return False

        Dim argnum As Integer
        Dim bret As Boolean
        ' A member token can itself contain periods, so each part is looked up in turn.
        sourceinfo.tokens = nextobj.name.Split("."c)
        sourceinfo.itokens = 0

        While sourceinfo.itokens < sourceinfo.tokens.Length
            bret = searchFieldList(classinfo.fieldList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo)
            argnum = -1
            If Not badr Then
                ' The same argument count is used for every part of the member token.
                argnum = nextobj.argnum
            End If
            If Not bret Then
                bret = searchMethodList(classinfo.methodList, sourceinfo.tokens(sourceinfo.itokens), sourceinfo, argnum)
            End If
            If bret Then
                If sourceinfo.itokens = sourceinfo.tokens.Length - 1 Then
                    ' Only the last part gives its type to the member object. Earlier parts only
                    ' select the class for the next lookup.
                    nextobj.type = sourceinfo.fieldtype
                ElseIf Not getClassInfo(gClassList, sourceinfo.fieldtype, classinfo) Then
                    Return False
                End If
            Else
                Return False
            End If
            sourceinfo.itokens += 1
        End While

        If nextobj.nextObj IsNot Nothing Then
            ' Further member tokens are resolved against the type found for this one.
            checknextobject(nextobj, sourceinfo, badr)
        End If

        Return True
    End Function

    ''' <summary>
    ''' A value type: procedures that take it ByVal get their own copies of the number and string
    ''' fields, but share its List fields and class references with the caller.
    ''' </summary>
    Public Structure typSourceInfo
        Public member As String                 ' 解析中のファイル名
        Public src As String                    ' PlainScr
        Public srclist As List(Of String)            ' 解析中のファイル文字列
        Public isrc As Integer                  ' srclistにおける位置
        ''' <summary>
        ''' Stays False while only Option and Imports lines have been seen.
        ''' </summary>
        Public findProgram As Boolean           ' プログラム開始フラグ
        ''' <summary>
        ''' True while inside an Enum, which switches the line handling to member lines.
        ''' </summary>
        Public findEnum As Boolean
        ''' <summary>
        ''' Stack of class lists to search for declarations. It starts with gClassList, and each
        ''' opened type pushes its nested classes, or Nothing when the type is unknown.
        ''' </summary>
        Public classinfoLists As List(Of List(Of ClsClassInfo))    ' クラス情報テーブルのリスト
        Public iclass As Integer                ' カレントクラスIndex
        Public classinfo As ClsClassInfo  ' カレントクラス情報
        ''' <summary>
        ''' Index of each open type within its parent's list, from outermost to innermost. An entry
        ''' of -1 marks an unknown type.
        ''' </summary>
        Public iclassList As List(Of Integer)        ' クラスOpenのネストをあらわすIndexの集合
        ''' <summary>
        ''' -1 while at type level. Otherwise the index of the current method in
        ''' classinfo.methodList.
        ''' </summary>
        Public imethod As Integer               ' カレントMethodIndex
        Public methodinfo As ClsMethodInfo   ' カレントMethod情報
        ''' <summary>
        ''' Comment and blank lines collected since the last code line.
        ''' </summary>
        Public comlist As List(Of String)
        Public importslist As List(Of ClsImportsInfo)  ' インポート情報のリスト
        ''' <summary>
        ''' Short names of the open types, joined with periods to build full names.
        ''' </summary>
        Public classlist As List(Of String)
        ''' <summary>
        ''' Trailing comment of the current line, including its apostrophe.
        ''' </summary>
        Public comment As String
        Public tokenlist As List(Of String)
        ''' <summary>
        ''' Scan position within tokenlist during reference checking. getObjectInfo advances it past
        ''' whole expressions.
        ''' </summary>
        Public itokenlist As Integer
        ''' <summary>
        ''' Upper-cased segments of the dotted name being resolved, with itokens as the segment
        ''' being looked up.
        ''' </summary>
        Public tokens() As String
        Public itokens As Integer
        ''' <summary>
        ''' Stack of open With targets. Only the top one is prefixed to names that begin with a
        ''' period.
        ''' </summary>
        Public withlist As List(Of String)
        Public publicFieldlist As List(Of ClsFieldInfo)
        Public publicmethodlist As List(Of ClsMethodInfo)
        ''' <summary>
        ''' Type of the last field or method found. Lookup routines set it, and chain walks read it.
        ''' </summary>
        Public fieldtype As String
        ''' <summary>
        ''' Names of the open Namespace blocks, outermost first.
        ''' </summary>
        Public namespacelist As List(Of String)

        ' typSourceInfoの初期化関数
        Public Sub init(ByVal mem As String, ByVal sclist As List(Of String))
            ' Must run before each file. Otherwise the class stack and imports of the previous
            ' file would stay in effect.
            member = mem
            findProgram = False
            findEnum = False
            srclist = sclist
            isrc = 0                                ' Source Lines Index
            src = String.Empty
            classinfoLists = New List(Of List(Of ClsClassInfo))
            ' The outermost declarations are looked up in gClassList.
            classinfoLists.Add(gClassList)
            iclassList = New List(Of Integer)
            imethod = -1                            ' Method Index
            iclass = -1                             ' Class Index
            classinfo = Nothing                     ' ClassInfo table
            comlist = New List(Of String)
            importslist = New List(Of ClsImportsInfo)
            classlist = New List(Of String)    ' class stack for check class is open or close
            comment = String.Empty
            tokenlist = Nothing
            withlist = New List(Of String)
            ' The public members of all classes are collected once per file and searched after the
            ' class hierarchy in FindRefItem.
            publicFieldlist = getPublicFieldList(gClassList)
            publicmethodlist = getPublicMethodList(gClassList)
            namespacelist = New List(Of String)
        End Sub
    End Structure

    ''' <summary>
    ''' トークンオブジェクト情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClsObject
        ''' <summary>
        ''' The name as written, after applying the With target. A name may contain periods.
        ''' </summary>
        Public name As String
        ''' <summary>
        ''' Number of arguments in the call's parentheses, 0 without parentheses, or -1 after
        ''' AddressOf.
        ''' </summary>
        Public argnum As Integer
        ''' <summary>
        ''' One object for each argument expression, in source order.
        ''' </summary>
        Public arglist As List(Of ClsObject)
        ''' <summary>
        ''' The member access that follows the closing parenthesis, such as ".c" in "f(x).c", or
        ''' Nothing.
        ''' </summary>
        Public nextObj As ClsObject
        ''' <summary>
        ''' Full name of the resolved type, or empty when the name could not be resolved.
        ''' </summary>
        Public type As String
        Public nestestType As String
    End Class

    ''' <summary>
    ''' Namespace情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure typNamespaceInfo
        ''' <summary>
        ''' One namespace segment. Lookups compare it upper-cased.
        ''' </summary>
        Public name As String       ' 名前空間名
        ''' <summary>
        ''' Child namespaces, one for each next segment. Together they form the tree built by
        ''' addNamespacelist.
        ''' </summary>
        Public sublist As List(Of typNamespaceInfo)    ' サブ名前空間情報リスト
        ''' <summary>
        ''' Classes declared directly at this namespace level.
        ''' </summary>
        Public classlist As List(Of ClsClassInfo) ' クラス情報リスト

        ''' <summary>
        ''' 初期化
        ''' </summary>
        ''' <param name="value">名前空間名</param>
        ''' <remarks></remarks>
        Public Sub init(ByVal value As String)
            ' Needed because a new structure starts with both lists set to Nothing, and the tree
            ' routines add to them directly.
            name = value
            sublist = New List(Of typNamespaceInfo)
            classlist = New List(Of ClsClassInfo)
        End Sub
    End Structure

    Public Structure TypListWithIndex
        ''' <summary>
        ''' Display name such as "App.C" or "App.C.Run". It is also the key used to remove
        ''' duplicates in GetRefferenceList.
        ''' </summary>
        Public name As String
        Public classname As String
        ''' <summary>
        ''' Index of the method containing the reference, or -1 when the reference is at type level.
        ''' </summary>
        Public imethod As Integer
    End Structure

End Module
