''' <summary>
''' Holds a name and a bracket-escaped namespace string, both starting as Nothing.
''' </summary>
Public Class ClsImportsInfo
    Public name As String
    Public [namespace] As String
End Class
