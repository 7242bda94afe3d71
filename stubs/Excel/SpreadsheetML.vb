' Stand-in for Excel's object model: reads and writes workbooks in the Excel 2003 XML Spreadsheet
' format (SpreadsheetML). Shapes, which that format has no place for, go into elements of the
' stand-in's own namespace. See README.md.
Namespace Excel

    Friend Module SpreadsheetML
        Private ReadOnly ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"
        Private ReadOnly hd As XNamespace = "urn:happydoc:excel-stand-in"

        Public Sub Load(book As Workbook)
            ' Only SpreadsheetML is read here; Excel's Open also reads its other formats, such as
            ' .xls and .xlsx.
            For Each element As XElement In XDocument.Load(book.Path).Root.Elements(ss + "Worksheet")
                book.Worksheets.List.Add(ReadSheet(book, element))
            Next
            ' The first sheet is always activated here, whereas Excel activates the sheet that the
            ' file's ExcelWorkbook settings record as active, which this stub does not read.
            book.ActiveSheet = book.Worksheets.List(0)
        End Sub

        Public Sub Save(book As Workbook)
            Dim root As New XElement(ss + "Workbook", New XAttribute("xmlns", ss.NamespaceName),
                                     New XAttribute(XNamespace.Xmlns + "ss", ss.NamespaceName))
            For Each sheet As Worksheet In book.Worksheets.List
                root.Add(WriteSheet(sheet))
            Next
            Dim document As New XDocument(New XProcessingInstruction("mso-application", "progid=""Excel.Sheet"""), root)
            Using writer As XmlWriter = XmlWriter.Create(book.Path, New XmlWriterSettings With {.Indent = True, .NewLineHandling = NewLineHandling.Entitize})
                document.Save(writer)
            End Using
        End Sub

        Public Function ReadSheet(book As Workbook, element As XElement) As Worksheet
            Dim sheet As New Worksheet(book, CStr(element.Attribute(ss + "Name")))
            ' Only names under the sheet's own Names element are read; workbook-level names, which
            ' Excel also loads, are dropped.
            For Each named As XElement In element.Elements(ss + "Names").Elements(ss + "NamedRange")
                ' Only the last R..C.. pair is kept, so a name referring to a range such as
                ' R1C1:R2C3 becomes its end cell R2C3, whereas Excel keeps the whole range.
                Dim target As Match = Regex.Match(CStr(named.Attribute(ss + "RefersTo")), "R(\d+)C(\d+)$")
                sheet.NameList.Add(New NamedCell With {.Name = CStr(named.Attribute(ss + "Name")),
                                                       .Row = CInt(target.Groups(1).Value), .Column = CInt(target.Groups(2).Value)})
            Next
            Dim table As XElement = element.Element(ss + "Table")
            If table IsNot Nothing Then
                sheet.DefaultColumnWidth = Number(table, "DefaultColumnWidth", sheet.DefaultColumnWidth)
                sheet.DefaultRowHeight = Number(table, "DefaultRowHeight", sheet.DefaultRowHeight)
                Dim col As Integer = 0
                For Each column As XElement In table.Elements(ss + "Column")
                    ' Span on a Column or Row is ignored here, so a width given for several
                    ' columns applies only to the first, unlike in Excel.
                    col = CInt(Number(column, "Index", col + 1))
                    If column.Attribute(ss + "Width") IsNot Nothing Then sheet.ColumnWidths(col) = Number(column, "Width", 0)
                Next
                Dim r As Integer = 0
                For Each row As XElement In table.Elements(ss + "Row")
                    r = CInt(Number(row, "Index", r + 1))
                    If row.Attribute(ss + "Height") IsNot Nothing Then sheet.RowHeights(r) = Number(row, "Height", 0)
                    Dim c As Integer = 0
                    ' StyleID and other formatting are not read, so styles that Excel would show
                    ' are lost on the next Save.
                    For Each cell As XElement In row.Elements(ss + "Cell")
                        c = CInt(Number(cell, "Index", c + 1))
                        Dim across As Integer = CInt(Number(cell, "MergeAcross", 0)), down As Integer = CInt(Number(cell, "MergeDown", 0))
                        If across > 0 OrElse down > 0 Then sheet.Merges.Add(New Area With {.Row1 = r, .Col1 = c, .Row2 = r + down, .Col2 = c + across})
                        Dim data As XElement = cell.Element(ss + "Data")
                        If data IsNot Nothing OrElse cell.Attribute(ss + "HRef") IsNot Nothing Then
                            Dim stored As CellData = sheet.FindCell(r, c, True)
                            stored.HRef = CStr(cell.Attribute(ss + "HRef"))
                            If data IsNot Nothing Then
                                ' Only Number becomes a Double; Boolean and DateTime data stay as
                                ' text here, whereas Excel loads them as Boolean and date values.
                                stored.Value = If(CStr(data.Attribute(ss + "Type")) = "Number", CObj(XmlConvert.ToDouble(data.Value)), data.Value)
                            End If
                        End If
                        c += across
                    Next
                Next
            End If
            For Each shape As XElement In element.Elements(hd + "Shape")
                Dim added As New Shape With {
                    .Name = CStr(shape.Attribute("Name")), .AutoShapeType = CType(CInt(shape.Attribute("AutoShapeType")), Office.MsoAutoShapeType),
                    .ConnectorType = CType(CInt(shape.Attribute("ConnectorType")), Office.MsoConnectorType),
                    .Left = CSng(shape.Attribute("Left")), .Top = CSng(shape.Attribute("Top")),
                    .Width = CSng(shape.Attribute("Width")), .Height = CSng(shape.Attribute("Height")),
                    .BeginX = CSng(shape.Attribute("BeginX")), .BeginY = CSng(shape.Attribute("BeginY")),
                    .EndX = CSng(shape.Attribute("EndX")), .EndY = CSng(shape.Attribute("EndY"))}
                added.TextFrame.Text = CStr(shape.Attribute("Text"))
                added.TextFrame.Font.Color = CInt(shape.Attribute("FontColor"))
                added.Line.Weight = CSng(shape.Attribute("LineWeight"))
                added.Line.Visible = CType(CInt(shape.Attribute("LineVisible")), Office.MsoTriState)
                added.Line.ForeColor.RGB = CInt(shape.Attribute("LineColor"))
                added.Line.EndArrowheadStyle = CType(CInt(shape.Attribute("EndArrowhead")), Office.MsoArrowheadStyle)
                added.ConnectorFormat = New ConnectorFormat(added) With {
                    .BeginShape = CStr(shape.Attribute("BeginShape")), .BeginSite = CInt(shape.Attribute("BeginSite")),
                    .EndShape = CStr(shape.Attribute("EndShape")), .EndSite = CInt(shape.Attribute("EndSite"))}
                sheet.Shapes.List.Add(added)
            Next
            Return sheet
        End Function

        Public Function WriteSheet(sheet As Worksheet) As XElement
            Dim element As New XElement(ss + "Worksheet", Attr("Name", sheet.Name))
            If sheet.NameList.Count > 0 Then
                element.Add(New XElement(ss + "Names", sheet.NameList.ConvertAll(
                    Function(n) New XElement(ss + "NamedRange", Attr("Name", n.Name),
                                             Attr("RefersTo", "='" & sheet.Name.Replace("'", "''") & "'!R" & n.Row & "C" & n.Column)))))
            End If
            Dim table As New XElement(ss + "Table", Attr("DefaultColumnWidth", sheet.DefaultColumnWidth), Attr("DefaultRowHeight", sheet.DefaultRowHeight))
            For Each col As Integer In sheet.ColumnWidths.Keys.OrderBy(Function(k) k)
                table.Add(New XElement(ss + "Column", Attr("Index", col), Attr("Width", sheet.ColumnWidths(col))))
            Next
            Dim rows As IEnumerable(Of Integer) = sheet.CellList.Select(Function(c) c.Row).Concat(sheet.RowHeights.Keys).
                Concat(sheet.Merges.Select(Function(m) m.Row1)).Distinct().OrderBy(Function(r) r)
            For Each r As Integer In rows
                Dim row As New XElement(ss + "Row", Attr("Index", r))
                If sheet.RowHeights.ContainsKey(r) Then row.Add(Attr("Height", sheet.RowHeights(r)))
                Dim cols As IEnumerable(Of Integer) = sheet.CellList.Where(Function(c) c.Row = r).Select(Function(c) c.Column).
                    Concat(sheet.Merges.Where(Function(m) m.Row1 = r).Select(Function(m) m.Col1)).Distinct().OrderBy(Function(c) c)
                For Each c As Integer In cols
                    Dim merge As Area = sheet.Merges.Find(Function(m) m.Row1 = r AndAlso m.Col1 = c)
                    ' A cell that a merge covers is not written, as Excel writes none.
                    If merge Is Nothing AndAlso sheet.Merges.Exists(Function(m) r >= m.Row1 AndAlso r <= m.Row2 AndAlso c >= m.Col1 AndAlso c <= m.Col2) Then Continue For
                    Dim cell As New XElement(ss + "Cell", Attr("Index", c))
                    If merge IsNot Nothing Then
                        If merge.Col2 > c Then cell.Add(Attr("MergeAcross", merge.Col2 - c))
                        If merge.Row2 > r Then cell.Add(Attr("MergeDown", merge.Row2 - r))
                    End If
                    Dim stored As CellData = sheet.FindCell(r, c, False)
                    If stored IsNot Nothing Then
                        If stored.HRef IsNot Nothing Then cell.Add(Attr("HRef", stored.HRef))
                        If stored.Value IsNot Nothing Then
                            Dim isNumber As Boolean = TypeOf stored.Value IsNot String AndAlso IsNumeric(stored.Value)
                            cell.Add(New XElement(ss + "Data", Attr("Type", If(isNumber, "Number", "String")),
                                                  If(isNumber, XmlConvert.ToString(CDbl(stored.Value)), CStr(stored.Value))))
                        End If
                    End If
                    For Each named As NamedCell In sheet.NameList.FindAll(Function(n) n.Row = r AndAlso n.Column = c)
                        cell.Add(New XElement(ss + "NamedCell", Attr("Name", named.Name)))
                    Next
                    row.Add(cell)
                Next
                table.Add(row)
            Next
            element.Add(table)
            For Each shape As Shape In sheet.Shapes.List
                element.Add(New XElement(hd + "Shape",
                    New XAttribute("Name", shape.Name), New XAttribute("AutoShapeType", CInt(shape.AutoShapeType)),
                    New XAttribute("ConnectorType", CInt(shape.ConnectorType)),
                    New XAttribute("Left", shape.Left), New XAttribute("Top", shape.Top),
                    New XAttribute("Width", shape.Width), New XAttribute("Height", shape.Height),
                    New XAttribute("BeginX", shape.BeginX), New XAttribute("BeginY", shape.BeginY),
                    New XAttribute("EndX", shape.EndX), New XAttribute("EndY", shape.EndY),
                    New XAttribute("Text", shape.TextFrame.Text), New XAttribute("FontColor", shape.TextFrame.Font.Color),
                    New XAttribute("LineWeight", shape.Line.Weight), New XAttribute("LineVisible", CInt(shape.Line.Visible)),
                    New XAttribute("LineColor", shape.Line.ForeColor.RGB), New XAttribute("EndArrowhead", CInt(shape.Line.EndArrowheadStyle)),
                    New XAttribute("BeginShape", If(shape.ConnectorFormat.BeginShape, "")), New XAttribute("BeginSite", shape.ConnectorFormat.BeginSite),
                    New XAttribute("EndShape", If(shape.ConnectorFormat.EndShape, "")), New XAttribute("EndSite", shape.ConnectorFormat.EndSite)))
            Next
            Return element
        End Function

        Private Function Attr(name As String, value As Object) As XAttribute
            Return New XAttribute(ss + name, value)
        End Function

        Private Function Number(element As XElement, name As String, fallback As Double) As Double
            Dim found As XAttribute = element.Attribute(ss + name)
            Return If(found Is Nothing, fallback, XmlConvert.ToDouble(found.Value))
        End Function
    End Module

End Namespace
