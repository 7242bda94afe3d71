''' <summary>
''' Pairs a name with a ClsMethodInfo reference; both start as Nothing.
''' </summary>
Public Class ClsEventInfo
    Public name As String
    Public methodinfo As ClsMethodInfo
End Class
