''' <summary>Adds numbers.</summary>
''' <remarks>
''' First remark line.
''' Second remark line.
''' </remarks>
Public Class Calculator

    ''' <summary>The last result.</summary>
    Public LastResult As Integer

    ''' <summary>Creates a calculator.</summary>
    Public Sub New()
        LastResult = 0
    End Sub

    ''' <summary>Adds two integers.</summary>
    ''' <param name="a">The first integer.</param>
    ''' <param name="b">The second integer.</param>
    ''' <returns>The sum.</returns>
    Public Function Add(ByVal a As Integer, ByVal b As Integer) As Integer
        LastResult = a + b
        Return LastResult
    End Function

    ''' <summary>Adds two doubles.</summary>
    Public Function Add(ByVal a As Double, ByVal b As Double) As Double
        Return a + b
    End Function

    ''' <summary>Adds three integers.</summary>
    Public Function Add(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As Integer
        Dim total As Integer = a + b + c
        LastResult = total
        Return total
    End Function

    ''' <summary>Doubles a value in place.</summary>
    ''' <param name="value">The value to double.</param>
    Public Sub DoubleIt(ByRef value As Integer)
        value = value * 2
    End Sub

    ''' <summary>The title of the calculator.</summary>
    ''' <remarks>Shown nowhere.</remarks>
    Public Property Title As String

    ''' <summary>A part of a calculator.</summary>
    Public Class Part

        ''' <summary>The weight of the part.</summary>
        Public Weight As Integer

        ''' <summary>The name of the part.</summary>
        Public Property Name As String

    End Class

End Class
