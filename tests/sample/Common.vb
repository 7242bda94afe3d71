''' <summary>Helpers of the sample.</summary>
Module MdlUtil

    ''' <summary>Describes a count.</summary>
    Public Function Describe(ByVal count As Integer) As String
        Return "Count: " & count.ToString()
    End Function

    ''' <summary>Swaps two values.</summary>
    ''' <param name="x">The first value.</param>
    ''' <param name="y">The second value.</param>
    Public Sub Swap(ByRef x As Integer, ByRef y As Integer)
        Dim t As Integer = x
        x = y
        y = t
    End Sub

    Public Sub Unused()
    End Sub

    ''' <summary>A calculator holding a result.</summary>
    Public Function WithResult(ByVal result As Integer) As Calculator
        Dim calc As New Calculator
        calc.LastResult = result
        Return calc
    End Function

End Module
