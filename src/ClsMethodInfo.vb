' Public-field record combining reflection MethodAttributes, a System.Type return and lists
' linking other records. With no constructor, each list starts as Nothing.
Imports System.Reflection
Public Class ClsMethodInfo
    Public classname As String
    Public methodno As Integer
    Public name As String
    Public shortName As String
    Public attributes As MethodAttributes
    ''' <summary>
    ''' Stores a System.Type object, whereas ClsFieldInfo keeps its field type as a String.
    ''' </summary>
    Public returnType As Type
    Public returnSummary As String
    Public paramList As List(Of ClsFieldInfo)
    Public summary As String
    Public remarks As String
    Public fieldlist As List(Of ClsFieldInfo)
    Public callClassList As List(Of ClsClassInfo)
    Public callfieldlist As List(Of ClsFieldInfo)
    Public callmethodlist As List(Of ClsMethodInfo)


    Public calledmethodlist As List(Of ClsMethodInfo)
    Public calledclasslist As List(Of ClsClassInfo)

    Public srcStart As Integer
    Public srcList As List(Of String)

    Public panicFlag As Boolean
End Class
