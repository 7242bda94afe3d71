' Collects message lines in a shared module-level list and joins them into one string for display.
Imports Microsoft.VisualBasic.Strings
Module MdlMessage
    Public gMessagelist As New List(Of String)
    Public gmessageStyle As MsgBoxStyle = MsgBoxStyle.Exclamation
    Public Function GetMessageString() As String
        Dim retstr As String = String.Empty
        For loopi As Integer = 0 To gMessagelist.Count - 1
            ' Every entry, including the last, gets a trailing newline, so an empty list returns
            ' an empty string.
            retstr &= gMessagelist.Item(loopi) & ControlChars.NewLine
        Next
        Return retstr
    End Function
End Module
