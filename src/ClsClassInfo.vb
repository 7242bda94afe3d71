' Public-field record built on the System.Reflection TypeAttributes enum. It has no constructor,
' so every list stays Nothing until assigned, and its ClsClassInfo lists let instances reference
' one another, possibly in cycles.
Imports System.Reflection
Public Class ClsClassInfo
    Public classno As String
    Public name As String
    Public fullName As String
    ''' <summary>
    ''' The base type is kept as a String, not a System.Type.
    ''' </summary>
    Public baseType As String
    Public attributes As TypeAttributes
    Public fieldList As List(Of ClsFieldInfo)
    Public methodList As List(Of ClsMethodInfo)
    Public subClassList As List(Of ClsClassInfo)
    Public summary As String
    Public remarks As String
    Public sourceFile As String
    Public calledClassList As List(Of ClsClassInfo)
    Public callClassList As List(Of ClsClassInfo)
    Public callFieldList As List(Of ClsFieldInfo)
    Public callMethodList As List(Of ClsMethodInfo)
    Public eventList As List(Of ClsEventInfo)
End Class
