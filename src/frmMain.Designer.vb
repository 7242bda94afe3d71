<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.btnGen = New System.Windows.Forms.Button()
        Me.txtGenFolder = New System.Windows.Forms.TextBox()
        Me.txtAsm = New System.Windows.Forms.TextBox()
        Me.btnAsm = New System.Windows.Forms.Button()
        Me.btnGenFolder = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ssStatusBar = New System.Windows.Forms.StatusStrip()
        Me.tssMsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tssProgress = New System.Windows.Forms.ToolStripProgressBar()
        Me.tssMsg2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtNameSpace = New System.Windows.Forms.TextBox()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblCopyRight = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnClear = New System.Windows.Forms.Button()
        Me.chkAutoClose = New System.Windows.Forms.CheckBox()
        Me.txtProject = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnProject = New System.Windows.Forms.Button()
        Me.cmbCode = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.btnOption = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.ssStatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnGen
        '
        Me.btnGen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGen.Location = New System.Drawing.Point(165, 228)
        Me.btnGen.Name = "btnGen"
        Me.btnGen.Size = New System.Drawing.Size(89, 23)
        Me.btnGen.TabIndex = 14
        Me.btnGen.Text = "生成(&G)"
        Me.btnGen.UseVisualStyleBackColor = True
        '
        'txtGenFolder
        '
        Me.txtGenFolder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtGenFolder.Location = New System.Drawing.Point(165, 183)
        Me.txtGenFolder.Name = "txtGenFolder"
        Me.txtGenFolder.Size = New System.Drawing.Size(398, 19)
        Me.txtGenFolder.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.txtGenFolder, "指定したフォルダの下にHpDoc_アセンブリ名というサブフォルダを作成し、サブフォルダにExcelドキュメントを生成します。")
        '
        'txtAsm
        '
        Me.txtAsm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAsm.Location = New System.Drawing.Point(165, 101)
        Me.txtAsm.Name = "txtAsm"
        Me.txtAsm.Size = New System.Drawing.Size(398, 19)
        Me.txtAsm.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.txtAsm, "アセンブリファイル(exeまたはdll)を指定してください。")
        '
        'btnAsm
        '
        Me.btnAsm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAsm.Location = New System.Drawing.Point(569, 99)
        Me.btnAsm.Name = "btnAsm"
        Me.btnAsm.Size = New System.Drawing.Size(37, 23)
        Me.btnAsm.TabIndex = 7
        Me.btnAsm.Text = "・・・"
        Me.btnAsm.UseVisualStyleBackColor = True
        '
        'btnGenFolder
        '
        Me.btnGenFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGenFolder.Location = New System.Drawing.Point(569, 181)
        Me.btnGenFolder.Name = "btnGenFolder"
        Me.btnGenFolder.Size = New System.Drawing.Size(37, 23)
        Me.btnGenFolder.TabIndex = 12
        Me.btnGenFolder.Text = "・・・"
        Me.btnGenFolder.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "アセンブリファイル名(&A)[必須]"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 187)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(123, 12)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "生成フォルダ名(&F)[必須]"
        '
        'ssStatusBar
        '
        Me.ssStatusBar.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.ssStatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tssMsg, Me.tssProgress, Me.tssMsg2})
        Me.ssStatusBar.Location = New System.Drawing.Point(0, 263)
        Me.ssStatusBar.Name = "ssStatusBar"
        Me.ssStatusBar.Size = New System.Drawing.Size(629, 22)
        Me.ssStatusBar.TabIndex = 19
        '
        'tssMsg
        '
        Me.tssMsg.Name = "tssMsg"
        Me.tssMsg.Size = New System.Drawing.Size(0, 17)
        '
        'tssProgress
        '
        Me.tssProgress.Name = "tssProgress"
        Me.tssProgress.Size = New System.Drawing.Size(100, 16)
        Me.tssProgress.Visible = False
        '
        'tssMsg2
        '
        Me.tssMsg2.Name = "tssMsg2"
        Me.tssMsg2.Size = New System.Drawing.Size(0, 17)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 142)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(101, 12)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "名前空間(&N)[任意]"
        '
        'txtNameSpace
        '
        Me.txtNameSpace.Location = New System.Drawing.Point(165, 142)
        Me.txtNameSpace.Name = "txtNameSpace"
        Me.txtNameSpace.Size = New System.Drawing.Size(151, 19)
        Me.txtNameSpace.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.txtNameSpace, "指定した名前空間の直下に定義されたクラスの仕様書を生成します。")
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(521, 228)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(89, 23)
        Me.btnClose.TabIndex = 18
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblCopyRight
        '
        Me.lblCopyRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopyRight.AutoSize = True
        Me.lblCopyRight.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.lblCopyRight.Location = New System.Drawing.Point(433, 268)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(174, 12)
        Me.lblCopyRight.TabIndex = 20
        Me.lblCopyRight.Text = "(C)Copyright 2009,2011 Melronor"
        '
        'btnClear
        '
        Me.btnClear.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(432, 228)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(89, 23)
        Me.btnClear.TabIndex = 17
        Me.btnClear.Text = "項目ｸﾘｱ(&R)"
        Me.ToolTip1.SetToolTip(Me.btnClear, "画面に入力した項目をクリアします。")
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'chkAutoClose
        '
        Me.chkAutoClose.AutoSize = True
        Me.chkAutoClose.Location = New System.Drawing.Point(12, 232)
        Me.chkAutoClose.Name = "chkAutoClose"
        Me.chkAutoClose.Size = New System.Drawing.Size(144, 16)
        Me.chkAutoClose.TabIndex = 13
        Me.chkAutoClose.Text = "生成後に本画面を閉じる"
        Me.ToolTip1.SetToolTip(Me.chkAutoClose, "ドキュメント生成処理でエラーが通知された場合は本画面を閉じません。")
        Me.chkAutoClose.UseVisualStyleBackColor = True
        '
        'txtProject
        '
        Me.txtProject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtProject.Location = New System.Drawing.Point(165, 21)
        Me.txtProject.Name = "txtProject"
        Me.txtProject.Size = New System.Drawing.Size(398, 19)
        Me.txtProject.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtProject, "ソースからコメントを取得したり、クロスリファレンスを解析する場合に指定してください。")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(149, 12)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "プロジェクトファイル名(&P)[任意]"
        '
        'btnProject
        '
        Me.btnProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnProject.Location = New System.Drawing.Point(569, 19)
        Me.btnProject.Name = "btnProject"
        Me.btnProject.Size = New System.Drawing.Size(37, 23)
        Me.btnProject.TabIndex = 2
        Me.btnProject.Text = "・・・"
        Me.btnProject.UseVisualStyleBackColor = True
        '
        'cmbCode
        '
        Me.cmbCode.Enabled = False
        Me.cmbCode.FormattingEnabled = True
        Me.cmbCode.Items.AddRange(New Object() {"utf-8", "shift-jis"})
        Me.cmbCode.Location = New System.Drawing.Point(165, 59)
        Me.cmbCode.Name = "cmbCode"
        Me.cmbCode.Size = New System.Drawing.Size(121, 20)
        Me.cmbCode.TabIndex = 4
        Me.cmbCode.Text = "utf-8"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(138, 12)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "ソースファイルのエンコード(&C)"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'btnOption
        '
        Me.btnOption.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOption.Location = New System.Drawing.Point(343, 228)
        Me.btnOption.Name = "btnOption"
        Me.btnOption.Size = New System.Drawing.Size(89, 23)
        Me.btnOption.TabIndex = 16
        Me.btnOption.Text = "オプション(&O)"
        Me.btnOption.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Enabled = False
        Me.btnCancel.Location = New System.Drawing.Point(254, 228)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(89, 23)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "中断(&Q)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(629, 285)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOption)
        Me.Controls.Add(Me.chkAutoClose)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.cmbCode)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnProject)
        Me.Controls.Add(Me.txtProject)
        Me.Controls.Add(Me.lblCopyRight)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.txtNameSpace)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ssStatusBar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnGenFolder)
        Me.Controls.Add(Me.btnAsm)
        Me.Controls.Add(Me.txtAsm)
        Me.Controls.Add(Me.txtGenFolder)
        Me.Controls.Add(Me.btnGen)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FrmMain"
        Me.Text = "HappyNetDoc♪ .NETアプリケーション・クラス仕様書生成ツール Ver.2"
        Me.ssStatusBar.ResumeLayout(False)
        Me.ssStatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnGen As System.Windows.Forms.Button
    Friend WithEvents txtGenFolder As System.Windows.Forms.TextBox
    Friend WithEvents txtAsm As System.Windows.Forms.TextBox
    Friend WithEvents btnAsm As System.Windows.Forms.Button
    Friend WithEvents btnGenFolder As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ssStatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents tssProgress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents tssMsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtNameSpace As System.Windows.Forms.TextBox
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnProject As System.Windows.Forms.Button
    Friend WithEvents txtProject As System.Windows.Forms.TextBox
    Friend WithEvents cmbCode As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents tssMsg2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents chkAutoClose As System.Windows.Forms.CheckBox
    Friend WithEvents btnOption As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
