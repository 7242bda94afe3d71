' Public-field record holding FieldAttributes flags and names; its lists start as Nothing.
Imports System.Reflection
Public Class ClsFieldInfo
    Public type As Char
    Public classname As String
    Public name As String
    Public attributes As FieldAttributes
    Public isRef As Boolean
    Public fieldType As String
    Public summary As String
    Public remarks As String
    Public calledClassList As List(Of ClsClassInfo)
    ''' <summary>
    ''' Holds Integer indexes, not ClsMethodInfo references as other lists do.
    ''' </summary>
    Public calledMethodIndexList As List(Of Integer)
End Class
