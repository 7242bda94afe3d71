<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOption
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtGenSubFolder = New System.Windows.Forms.TextBox
        Me.chkSort = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.rdbSortByClass = New System.Windows.Forms.RadioButton
        Me.rdbSortByFile = New System.Windows.Forms.RadioButton
        Me.chkGenClassHierarchy = New System.Windows.Forms.CheckBox
        Me.txtClassListFileName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtClassListTemplate = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkGenClassListDoc = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.chkGenMethodSource = New System.Windows.Forms.CheckBox
        Me.chkGenMethodHierarchy = New System.Windows.Forms.CheckBox
        Me.chkGenMethodCalledMethod = New System.Windows.Forms.CheckBox
        Me.chkGenMethodCallMethod = New System.Windows.Forms.CheckBox
        Me.chkGenMethodRefVer = New System.Windows.Forms.CheckBox
        Me.chkGenMethodDoc = New System.Windows.Forms.CheckBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtAlarmRefChar = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.chkGenClassReference = New System.Windows.Forms.CheckBox
        Me.chkGenClassRefVer = New System.Windows.Forms.CheckBox
        Me.chkGenClassCalledClass = New System.Windows.Forms.CheckBox
        Me.chkGenClassCallClass = New System.Windows.Forms.CheckBox
        Me.chkGenClassSubClass = New System.Windows.Forms.CheckBox
        Me.chkGenClassEvent = New System.Windows.Forms.CheckBox
        Me.chkGenClassMethod = New System.Windows.Forms.CheckBox
        Me.chkGenClassVer = New System.Windows.Forms.CheckBox
        Me.txtClassSpecFileName = New System.Windows.Forms.TextBox
        Me.chkGenClassSpecDoc = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtClassSpecTemplate = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnDefault = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(189, 407)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(99, 21)
        Me.OK_Button.TabIndex = 5
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(405, 407)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(99, 21)
        Me.Cancel_Button.TabIndex = 7
        Me.Cancel_Button.Text = "キャンセル"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(147, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "ドキュメント生成サブフォルダ名"
        '
        'txtGenSubFolder
        '
        Me.txtGenSubFolder.Location = New System.Drawing.Point(170, 11)
        Me.txtGenSubFolder.Name = "txtGenSubFolder"
        Me.txtGenSubFolder.Size = New System.Drawing.Size(120, 19)
        Me.txtGenSubFolder.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.txtGenSubFolder, "%部分はアセンブリ名に置き換えます")
        '
        'chkSort
        '
        Me.chkSort.AutoSize = True
        Me.chkSort.Location = New System.Drawing.Point(313, 14)
        Me.chkSort.Name = "chkSort"
        Me.chkSort.Size = New System.Drawing.Size(146, 16)
        Me.chkSort.TabIndex = 2
        Me.chkSort.Text = "名前でソートして出力する"
        Me.chkSort.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.GroupBox5)
        Me.GroupBox1.Controls.Add(Me.chkGenClassHierarchy)
        Me.GroupBox1.Controls.Add(Me.txtClassListFileName)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtClassListTemplate)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.chkGenClassListDoc)
        Me.GroupBox1.Location = New System.Drawing.Point(19, 36)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(482, 99)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "クラス一覧表"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rdbSortByClass)
        Me.GroupBox5.Controls.Add(Me.rdbSortByFile)
        Me.GroupBox5.Location = New System.Drawing.Point(278, 43)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(190, 41)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "ソート順"
        '
        'rdbSortByClass
        '
        Me.rdbSortByClass.AutoSize = True
        Me.rdbSortByClass.Location = New System.Drawing.Point(113, 19)
        Me.rdbSortByClass.Name = "rdbSortByClass"
        Me.rdbSortByClass.Size = New System.Drawing.Size(60, 16)
        Me.rdbSortByClass.TabIndex = 1
        Me.rdbSortByClass.Text = "クラス名"
        Me.rdbSortByClass.UseVisualStyleBackColor = True
        '
        'rdbSortByFile
        '
        Me.rdbSortByFile.AutoSize = True
        Me.rdbSortByFile.Checked = True
        Me.rdbSortByFile.Location = New System.Drawing.Point(6, 19)
        Me.rdbSortByFile.Name = "rdbSortByFile"
        Me.rdbSortByFile.Size = New System.Drawing.Size(97, 16)
        Me.rdbSortByFile.TabIndex = 0
        Me.rdbSortByFile.TabStop = True
        Me.rdbSortByFile.Text = "ソースファイル名"
        Me.rdbSortByFile.UseVisualStyleBackColor = True
        '
        'chkGenClassHierarchy
        '
        Me.chkGenClassHierarchy.AutoSize = True
        Me.chkGenClassHierarchy.Location = New System.Drawing.Point(28, 68)
        Me.chkGenClassHierarchy.Name = "chkGenClassHierarchy"
        Me.chkGenClassHierarchy.Size = New System.Drawing.Size(137, 16)
        Me.chkGenClassHierarchy.TabIndex = 6
        Me.chkGenClassHierarchy.Text = "クラス階層図を出力する"
        Me.chkGenClassHierarchy.UseVisualStyleBackColor = True
        '
        'txtClassListFileName
        '
        Me.txtClassListFileName.AcceptsReturn = True
        Me.txtClassListFileName.Location = New System.Drawing.Point(107, 43)
        Me.txtClassListFileName.Name = "txtClassListFileName"
        Me.txtClassListFileName.Size = New System.Drawing.Size(162, 19)
        Me.txtClassListFileName.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtClassListFileName, "%部分はアセンブリ名に置き換えます")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(26, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 12)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "出力ファイル名"
        '
        'txtClassListTemplate
        '
        Me.txtClassListTemplate.Location = New System.Drawing.Point(294, 16)
        Me.txtClassListTemplate.Name = "txtClassListTemplate"
        Me.txtClassListTemplate.Size = New System.Drawing.Size(176, 19)
        Me.txtClassListTemplate.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(183, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 12)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "テンプレートファイル名"
        '
        'chkGenClassListDoc
        '
        Me.chkGenClassListDoc.AutoSize = True
        Me.chkGenClassListDoc.Location = New System.Drawing.Point(28, 19)
        Me.chkGenClassListDoc.Name = "chkGenClassListDoc"
        Me.chkGenClassListDoc.Size = New System.Drawing.Size(137, 16)
        Me.chkGenClassListDoc.TabIndex = 0
        Me.chkGenClassListDoc.Text = "クラス一覧表を出力する"
        Me.chkGenClassListDoc.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.GroupBox4)
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.txtClassSpecFileName)
        Me.GroupBox2.Controls.Add(Me.chkGenClassSpecDoc)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtClassSpecTemplate)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Location = New System.Drawing.Point(19, 151)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(482, 245)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "クラス仕様書"
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.chkGenMethodSource)
        Me.GroupBox4.Controls.Add(Me.chkGenMethodHierarchy)
        Me.GroupBox4.Controls.Add(Me.chkGenMethodCalledMethod)
        Me.GroupBox4.Controls.Add(Me.chkGenMethodCallMethod)
        Me.GroupBox4.Controls.Add(Me.chkGenMethodRefVer)
        Me.GroupBox4.Controls.Add(Me.chkGenMethodDoc)
        Me.GroupBox4.Location = New System.Drawing.Point(294, 67)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(176, 172)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "メソッド仕様"
        '
        'chkGenMethodSource
        '
        Me.chkGenMethodSource.AutoSize = True
        Me.chkGenMethodSource.Location = New System.Drawing.Point(41, 135)
        Me.chkGenMethodSource.Name = "chkGenMethodSource"
        Me.chkGenMethodSource.Size = New System.Drawing.Size(109, 16)
        Me.chkGenMethodSource.TabIndex = 5
        Me.chkGenMethodSource.Text = "ソースリストを出力"
        Me.chkGenMethodSource.UseVisualStyleBackColor = True
        '
        'chkGenMethodHierarchy
        '
        Me.chkGenMethodHierarchy.AutoSize = True
        Me.chkGenMethodHierarchy.Location = New System.Drawing.Point(41, 113)
        Me.chkGenMethodHierarchy.Name = "chkGenMethodHierarchy"
        Me.chkGenMethodHierarchy.Size = New System.Drawing.Size(126, 16)
        Me.chkGenMethodHierarchy.TabIndex = 4
        Me.chkGenMethodHierarchy.Text = "メソッド階層図を出力"
        Me.chkGenMethodHierarchy.UseVisualStyleBackColor = True
        '
        'chkGenMethodCalledMethod
        '
        Me.chkGenMethodCalledMethod.AutoSize = True
        Me.chkGenMethodCalledMethod.Location = New System.Drawing.Point(41, 91)
        Me.chkGenMethodCalledMethod.Name = "chkGenMethodCalledMethod"
        Me.chkGenMethodCalledMethod.Size = New System.Drawing.Size(126, 16)
        Me.chkGenMethodCalledMethod.TabIndex = 3
        Me.chkGenMethodCalledMethod.Text = "被参照メソッドを出力"
        Me.chkGenMethodCalledMethod.UseVisualStyleBackColor = True
        '
        'chkGenMethodCallMethod
        '
        Me.chkGenMethodCallMethod.AutoSize = True
        Me.chkGenMethodCallMethod.Location = New System.Drawing.Point(41, 69)
        Me.chkGenMethodCallMethod.Name = "chkGenMethodCallMethod"
        Me.chkGenMethodCallMethod.Size = New System.Drawing.Size(114, 16)
        Me.chkGenMethodCallMethod.TabIndex = 2
        Me.chkGenMethodCallMethod.Text = "参照メソッドを出力"
        Me.chkGenMethodCallMethod.UseVisualStyleBackColor = True
        '
        'chkGenMethodRefVer
        '
        Me.chkGenMethodRefVer.AutoSize = True
        Me.chkGenMethodRefVer.Location = New System.Drawing.Point(41, 47)
        Me.chkGenMethodRefVer.Name = "chkGenMethodRefVer"
        Me.chkGenMethodRefVer.Size = New System.Drawing.Size(105, 16)
        Me.chkGenMethodRefVer.TabIndex = 1
        Me.chkGenMethodRefVer.Text = "参照変数を出力"
        Me.chkGenMethodRefVer.UseVisualStyleBackColor = True
        '
        'chkGenMethodDoc
        '
        Me.chkGenMethodDoc.AutoSize = True
        Me.chkGenMethodDoc.Location = New System.Drawing.Point(11, 22)
        Me.chkGenMethodDoc.Name = "chkGenMethodDoc"
        Me.chkGenMethodDoc.Size = New System.Drawing.Size(145, 16)
        Me.chkGenMethodDoc.TabIndex = 0
        Me.chkGenMethodDoc.Text = "メソッド仕様書を出力する"
        Me.chkGenMethodDoc.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtAlarmRefChar)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.chkGenClassReference)
        Me.GroupBox3.Controls.Add(Me.chkGenClassRefVer)
        Me.GroupBox3.Controls.Add(Me.chkGenClassCalledClass)
        Me.GroupBox3.Controls.Add(Me.chkGenClassCallClass)
        Me.GroupBox3.Controls.Add(Me.chkGenClassSubClass)
        Me.GroupBox3.Controls.Add(Me.chkGenClassEvent)
        Me.GroupBox3.Controls.Add(Me.chkGenClassMethod)
        Me.GroupBox3.Controls.Add(Me.chkGenClassVer)
        Me.GroupBox3.Location = New System.Drawing.Point(15, 67)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(273, 172)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "目次"
        '
        'txtAlarmRefChar
        '
        Me.txtAlarmRefChar.Location = New System.Drawing.Point(136, 139)
        Me.txtAlarmRefChar.Name = "txtAlarmRefChar"
        Me.txtAlarmRefChar.Size = New System.Drawing.Size(51, 19)
        Me.txtAlarmRefChar.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(13, 139)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(89, 12)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "未使用警告文字"
        '
        'chkGenClassReference
        '
        Me.chkGenClassReference.AutoSize = True
        Me.chkGenClassReference.Location = New System.Drawing.Point(13, 116)
        Me.chkGenClassReference.Name = "chkGenClassReference"
        Me.chkGenClassReference.Size = New System.Drawing.Size(132, 16)
        Me.chkGenClassReference.TabIndex = 4
        Me.chkGenClassReference.Text = "クロスリファレンスを出力"
        Me.chkGenClassReference.UseVisualStyleBackColor = True
        '
        'chkGenClassRefVer
        '
        Me.chkGenClassRefVer.AutoSize = True
        Me.chkGenClassRefVer.Location = New System.Drawing.Point(136, 70)
        Me.chkGenClassRefVer.Name = "chkGenClassRefVer"
        Me.chkGenClassRefVer.Size = New System.Drawing.Size(105, 16)
        Me.chkGenClassRefVer.TabIndex = 7
        Me.chkGenClassRefVer.Text = "参照変数を出力"
        Me.chkGenClassRefVer.UseVisualStyleBackColor = True
        '
        'chkGenClassCalledClass
        '
        Me.chkGenClassCalledClass.AutoSize = True
        Me.chkGenClassCalledClass.Location = New System.Drawing.Point(136, 47)
        Me.chkGenClassCalledClass.Name = "chkGenClassCalledClass"
        Me.chkGenClassCalledClass.Size = New System.Drawing.Size(118, 16)
        Me.chkGenClassCalledClass.TabIndex = 6
        Me.chkGenClassCalledClass.Text = "被参照クラスを出力"
        Me.chkGenClassCalledClass.UseVisualStyleBackColor = True
        '
        'chkGenClassCallClass
        '
        Me.chkGenClassCallClass.AutoSize = True
        Me.chkGenClassCallClass.Location = New System.Drawing.Point(136, 23)
        Me.chkGenClassCallClass.Name = "chkGenClassCallClass"
        Me.chkGenClassCallClass.Size = New System.Drawing.Size(106, 16)
        Me.chkGenClassCallClass.TabIndex = 5
        Me.chkGenClassCallClass.Text = "参照クラスを出力"
        Me.chkGenClassCallClass.UseVisualStyleBackColor = True
        '
        'chkGenClassSubClass
        '
        Me.chkGenClassSubClass.AutoSize = True
        Me.chkGenClassSubClass.Location = New System.Drawing.Point(13, 93)
        Me.chkGenClassSubClass.Name = "chkGenClassSubClass"
        Me.chkGenClassSubClass.Size = New System.Drawing.Size(101, 16)
        Me.chkGenClassSubClass.TabIndex = 3
        Me.chkGenClassSubClass.Text = "サブクラスを出力"
        Me.chkGenClassSubClass.UseVisualStyleBackColor = True
        '
        'chkGenClassEvent
        '
        Me.chkGenClassEvent.AutoSize = True
        Me.chkGenClassEvent.Location = New System.Drawing.Point(13, 70)
        Me.chkGenClassEvent.Name = "chkGenClassEvent"
        Me.chkGenClassEvent.Size = New System.Drawing.Size(93, 16)
        Me.chkGenClassEvent.TabIndex = 2
        Me.chkGenClassEvent.Text = "イベントを出力"
        Me.chkGenClassEvent.UseVisualStyleBackColor = True
        '
        'chkGenClassMethod
        '
        Me.chkGenClassMethod.AutoSize = True
        Me.chkGenClassMethod.Location = New System.Drawing.Point(13, 47)
        Me.chkGenClassMethod.Name = "chkGenClassMethod"
        Me.chkGenClassMethod.Size = New System.Drawing.Size(90, 16)
        Me.chkGenClassMethod.TabIndex = 1
        Me.chkGenClassMethod.Text = "メソッドを出力"
        Me.chkGenClassMethod.UseVisualStyleBackColor = True
        '
        'chkGenClassVer
        '
        Me.chkGenClassVer.AutoSize = True
        Me.chkGenClassVer.Location = New System.Drawing.Point(13, 24)
        Me.chkGenClassVer.Name = "chkGenClassVer"
        Me.chkGenClassVer.Size = New System.Drawing.Size(106, 16)
        Me.chkGenClassVer.TabIndex = 0
        Me.chkGenClassVer.Text = "クラス変数を出力"
        Me.chkGenClassVer.UseVisualStyleBackColor = True
        '
        'txtClassSpecFileName
        '
        Me.txtClassSpecFileName.Location = New System.Drawing.Point(107, 42)
        Me.txtClassSpecFileName.Name = "txtClassSpecFileName"
        Me.txtClassSpecFileName.Size = New System.Drawing.Size(162, 19)
        Me.txtClassSpecFileName.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.txtClassSpecFileName, "?noは階層番号に、?classはクラス名に置き換えます")
        '
        'chkGenClassSpecDoc
        '
        Me.chkGenClassSpecDoc.AutoSize = True
        Me.chkGenClassSpecDoc.Location = New System.Drawing.Point(28, 19)
        Me.chkGenClassSpecDoc.Name = "chkGenClassSpecDoc"
        Me.chkGenClassSpecDoc.Size = New System.Drawing.Size(137, 16)
        Me.chkGenClassSpecDoc.TabIndex = 0
        Me.chkGenClassSpecDoc.Text = "クラス仕様書を出力する"
        Me.chkGenClassSpecDoc.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(26, 45)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(75, 12)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "出力ファイル名"
        '
        'txtClassSpecTemplate
        '
        Me.txtClassSpecTemplate.Location = New System.Drawing.Point(294, 13)
        Me.txtClassSpecTemplate.Name = "txtClassSpecTemplate"
        Me.txtClassSpecTemplate.Size = New System.Drawing.Size(176, 19)
        Me.txtClassSpecTemplate.TabIndex = 2
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(171, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(105, 12)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "テンプレートファイル名"
        '
        'btnDefault
        '
        Me.btnDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDefault.Location = New System.Drawing.Point(297, 407)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(99, 21)
        Me.btnDefault.TabIndex = 6
        Me.btnDefault.Text = "既定値に戻す"
        '
        'FrmOption
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(516, 440)
        Me.Controls.Add(Me.btnDefault)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkSort)
        Me.Controls.Add(Me.txtGenSubFolder)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "オプション"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtGenSubFolder As System.Windows.Forms.TextBox
    Friend WithEvents chkSort As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGenClassListDoc As System.Windows.Forms.CheckBox
    Friend WithEvents txtClassListTemplate As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtClassSpecFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtClassSpecTemplate As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkGenClassHierarchy As System.Windows.Forms.CheckBox
    Friend WithEvents txtClassListFileName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGenClassSpecDoc As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGenClassSubClass As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenClassEvent As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenClassMethod As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenClassVer As System.Windows.Forms.CheckBox
    Friend WithEvents txtAlarmRefChar As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents chkGenClassReference As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenClassRefVer As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenClassCalledClass As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenClassCallClass As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenMethodSource As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenMethodHierarchy As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenMethodCalledMethod As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenMethodCallMethod As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenMethodRefVer As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenMethodDoc As System.Windows.Forms.CheckBox
    Friend WithEvents btnDefault As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSortByClass As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSortByFile As System.Windows.Forms.RadioButton

End Class
