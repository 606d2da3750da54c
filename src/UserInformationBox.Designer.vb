<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserInformationBox
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblText = New System.Windows.Forms.Label
        Me.picPicture = New System.Windows.Forms.PictureBox
        Me.txtMood = New System.Windows.Forms.TextBox
        CType(Me.picPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblText.Location = New System.Drawing.Point(25, 4)
        Me.lblText.Margin = New System.Windows.Forms.Padding(0)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(37, 16)
        Me.lblText.TabIndex = 1
        Me.lblText.Text = "User"
        Me.lblText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'picPicture
        '
        Me.picPicture.Image = My.Resources.Resources.IceOnLine_jpg
        Me.picPicture.Location = New System.Drawing.Point(2, 2)
        Me.picPicture.Margin = New System.Windows.Forms.Padding(1)
        Me.picPicture.Name = "picPicture"
        Me.picPicture.Size = New System.Drawing.Size(21, 21)
        Me.picPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPicture.TabIndex = 0
        Me.picPicture.TabStop = False
        '
        'txtMood
        '
        Me.txtMood.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMood.Location = New System.Drawing.Point(140, 3)
        Me.txtMood.Multiline = True
        Me.txtMood.Name = "txtMood"
        Me.txtMood.ReadOnly = True
        Me.txtMood.Size = New System.Drawing.Size(69, 13)
        Me.txtMood.TabIndex = 2
        Me.txtMood.TabStop = False
        Me.txtMood.Text = "无寄语"
        Me.txtMood.Visible = False
        '
        'UserInformationBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSkyBlue
        Me.Controls.Add(Me.txtMood)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.picPicture)
        Me.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.MinimumSize = New System.Drawing.Size(200, 25)
        Me.Name = "UserInformationBox"
        Me.Size = New System.Drawing.Size(241, 25)
        CType(Me.picPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents picPicture As System.Windows.Forms.PictureBox
    Friend WithEvents lblText As System.Windows.Forms.Label
    Friend WithEvents txtMood As System.Windows.Forms.TextBox

End Class
