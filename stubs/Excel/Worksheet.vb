' Stand-in for Excel's object model: a worksheet with its cells, sheet-level names, merges,
' row heights and column widths, and the ranges that address them. See README.md.
Namespace Excel

    Public Class Worksheet
        Friend ReadOnly Workbook As Workbook
        Friend ReadOnly CellList As New List(Of CellData)
        Friend ReadOnly NameList As New List(Of NamedCell)
        Friend ReadOnly Merges As New List(Of Area)
        Friend ReadOnly RowHeights As New Dictionary(Of Integer, Double)
        Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Double)
        Friend DefaultRowHeight As Double = 13.5
        Friend DefaultColumnWidth As Double = 48
        Friend Selection As Range
        Private ReadOnly _shapes As New Shapes()
        Private ReadOnly _hyperlinks As New Hyperlinks()

        Public Property Name As String

        Friend Sub New(book As Workbook, sheetName As String)
            Workbook = book
            Name = sheetName
            Selection = New Excel.Range(Me, 1, 1, 1, 1)
        End Sub

        Public ReadOnly Property Shapes As Shapes
            Get
                Return _shapes
            End Get
        End Property

        Public ReadOnly Property Hyperlinks As Hyperlinks
            Get
                Return _hyperlinks
            End Get
        End Property

        ''' <summary>Range("B3"), Range("A1:C2"), Range(sheetLevelName) or Range(cell1, cell2).</summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                If Cell2 IsNot Nothing Then
                    ' Both arguments must be Range objects here; Excel also takes address strings,
                    ' as in Range("A1", "C2"), which fail in this CType.
                    Dim a As Excel.Range = CType(Cell1, Excel.Range), b As Excel.Range = CType(Cell2, Excel.Range)
                    Return New Excel.Range(Me, Math.Min(a.Row1, b.Row1), Math.Min(a.Col1, b.Col1), Math.Max(a.Row2, b.Row2), Math.Max(a.Col2, b.Col2))
                End If
                Dim text As String = CStr(Cell1)
                ' Absolute references such as "$A$1", whole columns "A:C" and whole rows "1:3",
                ' which Excel accepts, do not match and fall through to the name search.
                Dim address As Match = Regex.Match(text.ToUpperInvariant(), "^([A-Z]{1,3})([0-9]+)(?::([A-Z]{1,3})([0-9]+))?$")
                If address.Success Then
                    Dim last As Integer = If(address.Groups(3).Success, 3, 1)
                    Return New Excel.Range(Me, CInt(address.Groups(2).Value), ColumnNumber(address.Groups(1).Value),
                                           CInt(address.Groups(last + 1).Value), ColumnNumber(address.Groups(last).Value))
                End If
                For Each named As NamedCell In NameList
                    If String.Equals(named.Name, text, StringComparison.OrdinalIgnoreCase) Then
                        Return New Excel.Range(Me, named.Row, named.Column, named.Row, named.Column)
                    End If
                Next
                Throw New COMException("Method 'Range' of object '_Worksheet' failed: " & text)
            End Get
        End Property

        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                Return New Excel.Range(Me, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
            End Get
        End Property

        Public Sub [Select]()
            Workbook.ActiveSheet = Me
        End Sub

        ''' <summary>Puts a copy of this sheet, named as Excel names copies, after the given sheet and activates it.</summary>
        Public Sub Copy(After As Object)
            Dim list As List(Of Worksheet) = Workbook.Worksheets.List
            Dim number As Integer = 2
            While list.Exists(Function(s) String.Equals(s.Name, Name & " (" & number & ")", StringComparison.OrdinalIgnoreCase))
                number += 1
            End While
            Dim sheet As Worksheet = SpreadsheetML.ReadSheet(Workbook, SpreadsheetML.WriteSheet(Me))
            sheet.Name = Name & " (" & number & ")"
            ' Without After, the copy goes first in this workbook; Excel's Copy with neither
            ' Before nor After makes a new workbook.
            list.Insert(list.IndexOf(CType(After, Worksheet)) + 1, sheet)
            Workbook.ActiveSheet = sheet
        End Sub

        Public Sub Delete()
            Dim list As List(Of Worksheet) = Workbook.Worksheets.List
            If list.Count = 1 Then Throw New COMException("Delete method of Worksheet class failed")
            ' The sheet goes without a prompt; Excel asks for confirmation while DisplayAlerts is
            ' True.
            list.Remove(Me)
            If Workbook.ActiveSheet Is Me Then Workbook.ActiveSheet = list(0)
        End Sub

        Friend Function FindCell(row As Integer, column As Integer, create As Boolean) As CellData
            For Each cell As CellData In CellList
                If cell.Row = row AndAlso cell.Column = column Then Return cell
            Next
            If Not create Then Return Nothing
            Dim added As New CellData With {.Row = row, .Column = column}
            CellList.Add(added)
            Return added
        End Function

        Friend Function Size(byRow As Boolean, index As Integer) As Double
            Dim sizes As Dictionary(Of Integer, Double) = If(byRow, RowHeights, ColumnWidths)
            If sizes.ContainsKey(index) Then Return sizes(index)
            Return If(byRow, DefaultRowHeight, DefaultColumnWidth)
        End Function

        Friend Function Span(byRow As Boolean, first As Integer, last As Integer) As Double
            Dim total As Double = 0
            For index As Integer = first To last
                total += Size(byRow, index)
            Next
            Return total
        End Function

        ''' <summary>
        ''' count &gt; 0 opens count empty rows (or columns) at at; count &lt; 0 deletes -count of them
        ''' from at. Cells, names, merges and sizes after them move; names inside deleted lines go.
        ''' </summary>
        Friend Sub Shift(byRow As Boolean, at As Integer, count As Integer)
            ' Shapes keep their positions here, while Excel moves shapes placed over shifted rows
            ' or columns along with the cells.
            ShiftAll(CellList, byRow, at, count)
            ' Names inside deleted lines are removed here; Excel keeps such a name and makes it
            ' refer to #REF!.
            ShiftAll(NameList, byRow, at, count)
            For Each merge As Area In Merges.ToArray()
                If Not If(byRow, MoveSpan(merge.Row1, merge.Row2, at, count), MoveSpan(merge.Col1, merge.Col2, at, count)) Then
                    Merges.Remove(merge)
                End If
            Next
            Dim sizes As Dictionary(Of Integer, Double) = If(byRow, RowHeights, ColumnWidths)
            Dim moved As New Dictionary(Of Integer, Double)
            For Each pair As KeyValuePair(Of Integer, Double) In sizes
                Dim index As Integer = pair.Key
                If Move(index, at, count) Then moved(index) = pair.Value
            Next
            sizes.Clear()
            For Each pair As KeyValuePair(Of Integer, Double) In moved
                sizes.Add(pair.Key, pair.Value)
            Next
        End Sub

        ''' <summary>Opens lines at at and fills them with copies of lines first..last of source.</summary>
        Friend Sub InsertCopy(byRow As Boolean, at As Integer, source As Worksheet, first As Integer, last As Integer)
            Dim delta As Integer = at - first
            Dim cells As List(Of CellData) = source.CellList.FindAll(Function(c) Within(If(byRow, c.Row, c.Column), first, last)).
                ConvertAll(Function(c) CType(c.Clone(), CellData))
            Dim areas As List(Of Area) = source.Merges.FindAll(Function(m) If(byRow, Within(m.Row1, first, last) AndAlso Within(m.Row2, first, last),
                                                                                    Within(m.Col1, first, last) AndAlso Within(m.Col2, first, last))).
                ConvertAll(Function(m) CType(m.Clone(), Area))
            Dim sizes As New Dictionary(Of Integer, Double)
            Dim sourceSizes As Dictionary(Of Integer, Double) = If(byRow, source.RowHeights, source.ColumnWidths)
            For index As Integer = first To last
                If sourceSizes.ContainsKey(index) Then sizes.Add(index + delta, sourceSizes(index))
            Next
            Shift(byRow, at, last - first + 1)
            For Each cell As CellData In cells
                If byRow Then cell.Row += delta Else cell.Column += delta
                CellList.Add(cell)
            Next
            For Each merge As Area In areas
                If byRow Then
                    merge.Row1 += delta : merge.Row2 += delta
                Else
                    merge.Col1 += delta : merge.Col2 += delta
                End If
                Merges.Add(merge)
            Next
            For Each pair As KeyValuePair(Of Integer, Double) In sizes
                If byRow Then RowHeights(pair.Key) = pair.Value Else ColumnWidths(pair.Key) = pair.Value
            Next
        End Sub

        Private Shared Sub ShiftAll(Of T As Position)(items As List(Of T), byRow As Boolean, at As Integer, count As Integer)
            For Each item As T In items.ToArray()
                If Not If(byRow, Move(item.Row, at, count), Move(item.Column, at, count)) Then items.Remove(item)
            Next
        End Sub

        ''' <summary>Moves pos past an insert or delete at at; False when pos itself is deleted.</summary>
        Private Shared Function Move(ByRef pos As Integer, at As Integer, count As Integer) As Boolean
            If pos < at Then Return True
            If pos < at - count Then Return False
            pos += count
            Return True
        End Function

        Private Shared Function MoveSpan(ByRef first As Integer, ByRef last As Integer, at As Integer, count As Integer) As Boolean
            If Not Move(first, at, count) Then first = at
            If Not Move(last, at, count) Then last = at - 1
            Return first <= last
        End Function

        Private Shared Function Within(index As Integer, first As Integer, last As Integer) As Boolean
            Return index >= first AndAlso index <= last
        End Function

        Friend Shared Function ColumnNumber(letters As String) As Integer
            Dim number As Integer = 0
            For Each letter As Char In letters
                number = number * 26 + AscW(letter) - AscW("A"c) + 1
            Next
            Return number
        End Function
    End Class

    Public Class Range
        Friend Const MaxRow As Integer = 1048576
        Friend Const MaxColumn As Integer = 16384
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Row1, Col1, Row2, Col2 As Integer

        Friend Sub New(sheet As Worksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            Me.Sheet = sheet
            Me.Row1 = row1 : Me.Col1 = col1 : Me.Row2 = row2 : Me.Col2 = col2
        End Sub

        Private ReadOnly Property WholeRows As Boolean
            Get
                Return Col1 = 1 AndAlso Col2 = MaxColumn
            End Get
        End Property

        Private ReadOnly Property WholeColumns As Boolean
            Get
                Return Row1 = 1 AndAlso Row2 = MaxRow
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return Row1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return Col1
            End Get
        End Property

        Public Function Offset(Optional RowOffset As Integer = 0, Optional ColumnOffset As Integer = 0) As Range
            Return New Range(Sheet, Row1 + RowOffset, Col1 + ColumnOffset, Row2 + RowOffset, Col2 + ColumnOffset)
        End Function

        ''' <summary>A text that starts with an apostrophe is stored as the text after it.</summary>
        Public Property Value As Object
            Get
                ' Only the top-left cell is read, whereas Excel's Value on a multi-cell range
                ' gives a two-dimensional array.
                Dim cell As CellData = Sheet.FindCell(Row1, Col1, False)
                Return If(cell Is Nothing, Nothing, cell.Value)
            End Get
            Set(value As Object)
                Dim text As String = TryCast(value, String)
                If text IsNot Nothing AndAlso text.StartsWith("'") Then value = text.Substring(1)
                For r As Integer = Row1 To Row2
                    For c As Integer = Col1 To Col2
                        ' The value is stored as given, so "12" stays a string and is saved as
                        ' String data; Excel converts such text to the number 12.
                        Sheet.FindCell(r, c, True).Value = value
                    Next
                Next
            End Set
        End Property

        ''' <summary>As in Excel, a range can be selected only on the active sheet.</summary>
        Public Sub [Select]()
            If Sheet.Workbook.ActiveSheet IsNot Sheet Then Throw New COMException("Select method of Range class failed")
            Sheet.Selection = Me
        End Sub

        Public Sub Copy()
            Sheet.Workbook.Application.Clipboard = Me
            Sheet.Workbook.Application.CutCopyMode = XlCutCopyMode.xlCopy
        End Sub

        ''' <summary>Inserts the copied whole rows (or columns) here; the rest moves down (or right).</summary>
        Public Sub Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing)
            Dim source As Range = Sheet.Workbook.Application.Clipboard
            ' Only whole copied rows or columns can be inserted here; Excel also inserts blank
            ' cells with nothing copied, and partial ranges.
            If source Is Nothing OrElse Not ((WholeRows AndAlso source.WholeRows) OrElse (WholeColumns AndAlso source.WholeColumns)) Then
                Throw New COMException("Insert method of Range class failed")
            End If
            If WholeRows Then
                Sheet.InsertCopy(True, Row1, source.Sheet, source.Row1, source.Row2)
            Else
                Sheet.InsertCopy(False, Col1, source.Sheet, source.Col1, source.Col2)
            End If
        End Sub

        ''' <summary>Deletes whole rows (or columns); the rest moves up (or left).</summary>
        Public Sub Delete(Optional Shift As Object = Nothing)
            If WholeRows Then
                Sheet.Shift(True, Row1, Row1 - Row2 - 1)
            ElseIf WholeColumns Then
                Sheet.Shift(False, Col1, Col1 - Col2 - 1)
            Else
                ' Partial ranges fail here, whereas Excel deletes them and shifts the remaining
                ' cells by the Shift argument.
                Throw New COMException("Delete method of Range class failed")
            End If
        End Sub

        Public Property RowHeight As Double
            Get
                ' The first row's height is given even when the rows differ; Excel returns Null
                ' then.
                Return Sheet.Size(True, Row1)
            End Get
            Set(value As Double)
                For r As Integer = Row1 To Row2
                    Sheet.RowHeights(r) = value
                Next
            End Set
        End Property

        Public ReadOnly Property Top As Double
            Get
                Return Sheet.Span(True, 1, Row1 - 1)
            End Get
        End Property

        Public ReadOnly Property Left As Double
            Get
                Return Sheet.Span(False, 1, Col1 - 1)
            End Get
        End Property

        Public ReadOnly Property Height As Double
            Get
                Return Sheet.Span(True, Row1, Row2)
            End Get
        End Property

        Public ReadOnly Property Width As Double
            Get
                Return Sheet.Span(False, Col1, Col2)
            End Get
        End Property

        Public WriteOnly Property MergeCells As Boolean
            Set(value As Boolean)
                ' False is ignored here, so nothing is unmerged, and there is no getter; in Excel,
                ' setting False unmerges the range.
                If value Then Sheet.Merges.Add(New Area With {.Row1 = Row1, .Col1 = Col1, .Row2 = Row2, .Col2 = Col2})
            End Set
        End Property

        ''' <summary>Borders are taken but not kept.</summary>
        Public Function Borders(Index As XlBordersIndex) As Border
            Return New Border()
        End Function
    End Class

    Public Class Border
        Public Weight As XlBorderWeight
    End Class

    Public Class Hyperlinks
        ''' <summary>The anchor cells link to Address#SubAddress and show TextToDisplay.</summary>
        Public Sub Add(Anchor As Object, Address As String, Optional SubAddress As Object = Nothing,
                       Optional ScreenTip As Object = Nothing, Optional TextToDisplay As Object = Nothing)
            Dim target As Range = CType(Anchor, Range)
            ' ScreenTip is ignored here, though Excel shows it when the pointer rests on the link.
            Dim link As String = If(SubAddress Is Nothing, Address, Address & "#" & CStr(SubAddress))
            target.Value = If(TextToDisplay, Address)
            For r As Integer = target.Row1 To target.Row2
                For c As Integer = target.Col1 To target.Col2
                    target.Sheet.FindCell(r, c, True).HRef = link
                Next
            Next
        End Sub
    End Class

    Friend Class Position
        Public Row As Integer
        Public Column As Integer

        Public Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Class

    Friend Class CellData
        Inherits Position
        Public Value As Object
        Public HRef As String
    End Class

    Friend Class NamedCell
        Inherits Position
        Public Name As String
    End Class

    Friend Class Area
        Public Row1, Col1, Row2, Col2 As Integer

        Public Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Class

End Namespace
