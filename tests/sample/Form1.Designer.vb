<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.lblResult = New System.Windows.Forms.Label()
        Me.btnRun.Text = "Run"
        Me.lblResult.Top = 30
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.lblResult)
        Me.Text = "Sample"
    End Sub
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents lblResult As System.Windows.Forms.Label
End Class
