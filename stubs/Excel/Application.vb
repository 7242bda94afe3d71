' Stand-in for Excel's object model (Excel is a host program these machines lack): only the
' members that happydoc's ExcelParts\MdlExcel.vb calls. Workbooks are read from and saved to
' the Excel 2003 XML Spreadsheet format (SpreadsheetML). See README.md.

Namespace Excel

    Public Class Application
        ''' <summary>
        ''' DisplayAlerts is kept but never read in this stub, so Quit, Close and Delete never
        ''' prompt; in Excel it decides whether such prompts appear.
        ''' </summary>
        Public DisplayAlerts As Boolean = True
        Public CutCopyMode As XlCutCopyMode
        Friend Clipboard As Range
        Private ReadOnly _workbooks As Workbooks

        Public Sub New()
            _workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        Private ReadOnly Property ActiveSheet As Worksheet
            Get
                Return CType(_workbooks.Active.ActiveSheet, Worksheet)
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                Return ActiveSheet.Selection
            End Get
        End Property

        ''' <summary>Rows(5) or Rows("5:7") of the active sheet.</summary>
        Public ReadOnly Property Rows(Index As Object) As Range
            Get
                Dim span As Integer() = ParseSpan(Index)
                Return New Range(ActiveSheet, span(0), 1, span(1), Range.MaxColumn)
            End Get
        End Property

        ''' <summary>Columns(3) or Columns("3:4") of the active sheet.</summary>
        Public ReadOnly Property Columns(Index As Object) As Range
            Get
                Dim span As Integer() = ParseSpan(Index)
                Return New Range(ActiveSheet, 1, span(0), Range.MaxRow, span(1))
            End Get
        End Property

        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                Return New Range(ActiveSheet, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
            End Get
        End Property

        Public Sub Quit()
            _workbooks.List.Clear()
        End Sub

        Private Shared Function ParseSpan(index As Object) As Integer()
            ' Only numbers are parsed here, so "C:D", which Excel's Columns accepts, fails in
            ' CInt.
            Dim parts As String() = CStr(index).Split(":"c)
            Return New Integer() {CInt(parts(0)), CInt(parts(parts.Length - 1))}
        End Function
    End Class

    Public Class Workbooks
        Friend ReadOnly List As New List(Of Workbook)
        Private ReadOnly _application As Application

        Friend Sub New(application As Application)
            _application = application
        End Sub

        Friend ReadOnly Property Active As Workbook
            Get
                Return List(List.Count - 1)
            End Get
        End Property

        Public Function Open(Filename As String) As Workbook
            Dim book As New Workbook(_application, Filename)
            SpreadsheetML.Load(book)
            List.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly Application As Application
        Friend ReadOnly Path As String
        Private ReadOnly _worksheets As New Sheets()

        ''' <summary>Read-only in Excel; Worksheet.Select and Worksheet.Copy change it.</summary>
        Public Property ActiveSheet As Object

        Friend Sub New(application As Application, path As String)
            Me.Application = application
            Me.Path = path
        End Sub

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return _worksheets
            End Get
        End Property

        Public Sub Save()
            SpreadsheetML.Save(Me)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
            ' An omitted SaveChanges closes without saving here, whereas Excel asks the user when
            ' the workbook has changes.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Save()
            Application.Workbooks.List.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly List As New List(Of Worksheet)

        ''' <summary>A sheet by its name (any case) or by its 1-based position.</summary>
        Default Public ReadOnly Property Item(Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then
                    For Each sheet As Worksheet In List
                        If String.Equals(sheet.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return sheet
                    Next
                    Throw New COMException("Subscript out of range: " & CStr(Index))
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property
    End Class

End Namespace
