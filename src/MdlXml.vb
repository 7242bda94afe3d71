''' <summary>
''' Reads the XML documentation written beside an assembly and passes each member's trimmed summary,
''' remarks, returns and param texts on through SetClassInfo, setMethodInfo or setFieldInfo, picked
''' by the prefix of the member's name attribute. Each tag's text goes through
''' MdlString.TrimArrayString, so blank lines at either end and each line's indentation are dropped.
''' Any exception raised while loading or walking the document, including one from those calls, is
''' caught and recorded in gMessagelist with a critical style instead of reaching the caller.
''' </summary>
Module MdlXml
    'XMLコメントファイルの読み込み
    Public Sub LoadXmlFile(ByVal filename As String, ByVal [namespace] As String)
        ' The compiler writes the documentation beside the assembly with the extension .xml;
        ' without it there are no comments to read.
        Dim xmlname As String = System.IO.Path.ChangeExtension(filename, ".xml")
        If Not My.Computer.FileSystem.FileExists(xmlname) Then Return
        Try
            Dim xdoc As New Xml.XmlDocument
            xdoc.XmlResolver = Nothing
            xdoc.Load(xmlname)
            For Each member As Xml.XmlElement In xdoc.GetElementsByTagName("member")
                Dim name As String = member.GetAttribute("name")
                Dim summary As String = GetMemberText(member, "summary")
                ' Other prefixes, such as E: for events, are skipped; Mid(name, 3) drops the
                ' prefix, so "M:App.Cls.Run(System.Int32)" goes on as "App.Cls.Run(System.Int32)".
                Select Case Left(name, 2)
                    Case "T:"
                        SetClassInfo(Mid(name, 3), summary, GetMemberText(member, "remarks"))
                    Case "M:"
                        Dim fclist As New List(Of ClsFieldInfo)
                        For Each param As Xml.XmlElement In member.GetElementsByTagName("param")
                            Dim aParam As New ClsFieldInfo
                            aParam.name = param.GetAttribute("name")
                            aParam.summary = MdlString.TrimArrayString(param.InnerText, 0)
                            fclist.Add(aParam)
                        Next
                        setMethodInfo(Mid(name, 3), summary, GetMemberText(member, "remarks"), GetMemberText(member, "returns"), fclist)
                    Case "F:", "P:"
                        ' LoadAssemblyMain catalogues properties as fields.
                        setFieldInfo(Mid(name, 3), summary, GetMemberText(member, "remarks"))
                End Select
            Next
        Catch ex As Exception
            gMessagelist.Add("XMLコメントファイルの解析で例外が発生しました。")
            gMessagelist.Add(ex.Message.ToString)
            gmessageStyle = MsgBoxStyle.Critical
        End Try
    End Sub

    '指定タグのテキストを取得（前後の空行と各行の字下げを除く）
    Private Function GetMemberText(ByVal member As Xml.XmlElement, ByVal tag As String) As String
        ' Item gives only the first child element of that name, so a repeated tag is ignored.
        Dim node As Xml.XmlNode = member.Item(tag)
        If node Is Nothing Then Return String.Empty
        Return MdlString.TrimArrayString(node.InnerText, 0)
    End Function
End Module
