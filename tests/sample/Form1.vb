Imports Sample.Calculator

''' <summary>
''' The main window of the sample.
''' </summary>
Public Class Form1

    ' Number of clicks so far
    Private clickCount As Integer

    ''' <summary>Prepares the window.</summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim calc As New Calculator
        clickCount = calc.Add(1, 2, 3)
        Dim item As Part = New Part()
        item.Weight = clickCount
    End Sub

    Private Sub btnRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnRun.Click
        clickCount += 1
        lblResult.Text = MdlUtil.Describe(clickCount)
        If clickCount > 1 Then
            ShowTotal()
        End If
    End Sub

    ' Shows the running total
    Private Sub ShowTotal()
        Dim total As Integer = 0
        MdlUtil.Swap(total, clickCount)
        clickCount = MdlUtil.WithResult(total).LastResult
    End Sub

End Class
