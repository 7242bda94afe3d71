Imports Microsoft.VisualBasic.Strings
Module MdlMessage
    Public gMessagelist As New List(Of String)
    Public gmessageStyle As MsgBoxStyle = MsgBoxStyle.Exclamation
    ''' <summary>
    ''' Every message, including the last, ends with CR+LF; an empty list gives an empty string.
    ''' </summary>
    Public Function GetMessageString() As String
        Dim Rnt As String = String.Empty
        For loopi As Integer = 0 To gMessagelist.Count - 1
            Rnt &= gMessagelist.Item(loopi) & ControlChars.NewLine
        Next
        Return Rnt
    End Function
End Module
