Module MdlString
    '親クラス名の取得（最後のピリオド以降を除いた名前）
    Public Function GetParentClassName(ByVal fullname As String) As String
        ' "App.Outer.Inner" gives "App.Outer"; a name without a period gives String.Empty.
        Dim idx As Integer = fullname.LastIndexOf(".")
        If idx < 0 Then Return String.Empty
        Return Left(fullname, idx)
    End Function

    '型名をクラス部とブラケット内の文字列に分割
    Public Sub DivideBlacketString(ByVal str As String, ByRef classpart As String, ByRef bracketpart As String)
        ' Splits at the first "[" and drops the last "]": "List`1[System.String]" gives "List`1"
        ' and "System.String", "System.String[]" gives "System.String" and "".
        Dim idx As Integer = str.IndexOf("[")
        If idx < 0 Then
            classpart = str
            bracketpart = String.Empty
            Return
        End If
        classpart = Left(str, idx)
        Dim last As Integer = str.LastIndexOf("]")
        If last <= idx Then last = str.Length
        bracketpart = Mid(str, idx + 2, last - idx - 1)
    End Sub

    '複数行の文字列から各行の前後の空白と前後の空行を取り除く
    Public Function TrimArrayString(ByVal data As String, ByRef row As Integer) As String
        ' Lines are joined with line feeds, Excel's line break in a cell; row is the line count.
        Dim lines As New List(Of String)
        If data IsNot Nothing Then
            For Each line As String In data.Replace(vbCr, String.Empty).Split(ControlChars.Lf)
                lines.Add(line.Trim())
            Next
        End If
        While lines.Count > 0 AndAlso lines(0) = String.Empty
            lines.RemoveAt(0)
        End While
        While lines.Count > 0 AndAlso lines(lines.Count - 1) = String.Empty
            lines.RemoveAt(lines.Count - 1)
        End While
        row = lines.Count
        Return String.Join(ControlChars.Lf, lines)
    End Function
End Module
