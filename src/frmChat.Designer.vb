<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChat
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChat))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.rtxtReceive = New CSharpWin.ChatRichTextBox()
        Me.rtxtSend = New CSharpWin.ChatRichTextBox()
        Me.btnCaptureImage = New System.Windows.Forms.Button()
        Me.btnFormShake = New System.Windows.Forms.Button()
        Me.btnExpression = New System.Windows.Forms.Button()
        Me.btnTextFont = New System.Windows.Forms.Button()
        Me.btn = New System.Windows.Forms.Button()
        Me.btnSendFile = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnFormMin = New System.Windows.Forms.Button()
        Me.btnFormMax = New System.Windows.Forms.Button()
        Me.bntFormExit = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.picChatPicture = New System.Windows.Forms.PictureBox()
        Me.txtChatMood = New System.Windows.Forms.TextBox()
        Me.lblChatName = New System.Windows.Forms.Label()
        Me.tltToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblGender = New System.Windows.Forms.Label()
        Me.lblDepartment = New System.Windows.Forms.Label()
        Me.lblSta = New System.Windows.Forms.Label()
        Me.picMyPicture = New System.Windows.Forms.PictureBox()
        Me.lblMyName = New System.Windows.Forms.Label()
        Me.txtMyMood = New System.Windows.Forms.TextBox()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.picChatPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMyPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.SplitContainer1.Location = New System.Drawing.Point(2, 24)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.rtxtReceive)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.rtxtSend)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnCaptureImage)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnFormShake)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnExpression)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnTextFont)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btn)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnSendFile)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnSend)
        Me.SplitContainer1.Size = New System.Drawing.Size(240, 323)
        Me.SplitContainer1.SplitterDistance = 178
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 1
        '
        'rtxtReceive
        '
        Me.rtxtReceive.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtxtReceive.BackColor = System.Drawing.Color.LightCyan
        Me.rtxtReceive.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtxtReceive.Location = New System.Drawing.Point(0, 0)
        Me.rtxtReceive.Name = "rtxtReceive"
        Me.rtxtReceive.ReadOnly = True
        Me.rtxtReceive.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtxtReceive.Size = New System.Drawing.Size(240, 180)
        Me.rtxtReceive.TabIndex = 9
        Me.rtxtReceive.Text = ""
        '
        'rtxtSend
        '
        Me.rtxtSend.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtxtSend.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtxtSend.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.rtxtSend.Location = New System.Drawing.Point(0, 0)
        Me.rtxtSend.Name = "rtxtSend"
        Me.rtxtSend.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtxtSend.Size = New System.Drawing.Size(240, 111)
        Me.rtxtSend.TabIndex = 8
        Me.rtxtSend.Text = ""
        '
        'btnCaptureImage
        '
        Me.btnCaptureImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCaptureImage.BackgroundImage = My.Resources.Resources.Capture
        Me.btnCaptureImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnCaptureImage.Location = New System.Drawing.Point(101, 112)
        Me.btnCaptureImage.Margin = New System.Windows.Forms.Padding(0)
        Me.btnCaptureImage.Name = "btnCaptureImage"
        Me.btnCaptureImage.Size = New System.Drawing.Size(27, 28)
        Me.btnCaptureImage.TabIndex = 6
        Me.btnCaptureImage.UseVisualStyleBackColor = True
        '
        'btnFormShake
        '
        Me.btnFormShake.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnFormShake.BackgroundImage = My.Resources.Resources.Shake
        Me.btnFormShake.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnFormShake.Location = New System.Drawing.Point(26, 112)
        Me.btnFormShake.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFormShake.Name = "btnFormShake"
        Me.btnFormShake.Size = New System.Drawing.Size(27, 28)
        Me.btnFormShake.TabIndex = 6
        Me.btnFormShake.UseVisualStyleBackColor = True
        '
        'btnExpression
        '
        Me.btnExpression.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnExpression.BackgroundImage = My.Resources.Resources._23
        Me.btnExpression.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnExpression.Location = New System.Drawing.Point(1, 112)
        Me.btnExpression.Margin = New System.Windows.Forms.Padding(0)
        Me.btnExpression.Name = "btnExpression"
        Me.btnExpression.Size = New System.Drawing.Size(27, 28)
        Me.btnExpression.TabIndex = 6
        Me.btnExpression.UseVisualStyleBackColor = True
        '
        'btnTextFont
        '
        Me.btnTextFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTextFont.BackgroundImage = My.Resources.Resources.TextFont
        Me.btnTextFont.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnTextFont.Location = New System.Drawing.Point(51, 112)
        Me.btnTextFont.Margin = New System.Windows.Forms.Padding(0)
        Me.btnTextFont.Name = "btnTextFont"
        Me.btnTextFont.Size = New System.Drawing.Size(27, 28)
        Me.btnTextFont.TabIndex = 6
        Me.btnTextFont.UseVisualStyleBackColor = True
        '
        'btn
        '
        Me.btn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn.BackColor = System.Drawing.Color.Blue
        Me.btn.Enabled = False
        Me.btn.Location = New System.Drawing.Point(76, 112)
        Me.btn.Margin = New System.Windows.Forms.Padding(0)
        Me.btn.Name = "btn"
        Me.btn.Size = New System.Drawing.Size(27, 28)
        Me.btn.TabIndex = 6
        Me.btn.UseVisualStyleBackColor = False
        '
        'btnSendFile
        '
        Me.btnSendFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSendFile.BackgroundImage = CType(resources.GetObject("btnSendFile.BackgroundImage"), System.Drawing.Image)
        Me.btnSendFile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnSendFile.Location = New System.Drawing.Point(126, 112)
        Me.btnSendFile.Margin = New System.Windows.Forms.Padding(0)
        Me.btnSendFile.Name = "btnSendFile"
        Me.btnSendFile.Size = New System.Drawing.Size(27, 28)
        Me.btnSendFile.TabIndex = 6
        Me.btnSendFile.UseVisualStyleBackColor = True
        '
        'btnSend
        '
        Me.btnSend.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSend.Location = New System.Drawing.Point(158, 112)
        Me.btnSend.Margin = New System.Windows.Forms.Padding(1)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(82, 28)
        Me.btnSend.TabIndex = 2
        Me.btnSend.Text = "发送(&S)"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnFormMin
        '
        Me.btnFormMin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFormMin.Location = New System.Drawing.Point(292, 0)
        Me.btnFormMin.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFormMin.Name = "btnFormMin"
        Me.btnFormMin.Size = New System.Drawing.Size(27, 24)
        Me.btnFormMin.TabIndex = 2
        Me.btnFormMin.Text = "--"
        Me.btnFormMin.UseVisualStyleBackColor = True
        '
        'btnFormMax
        '
        Me.btnFormMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFormMax.Location = New System.Drawing.Point(267, 0)
        Me.btnFormMax.Margin = New System.Windows.Forms.Padding(0)
        Me.btnFormMax.Name = "btnFormMax"
        Me.btnFormMax.Size = New System.Drawing.Size(27, 24)
        Me.btnFormMax.TabIndex = 2
        Me.btnFormMax.Text = "口"
        Me.btnFormMax.UseVisualStyleBackColor = True
        '
        'bntFormExit
        '
        Me.bntFormExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bntFormExit.Location = New System.Drawing.Point(242, 0)
        Me.bntFormExit.Margin = New System.Windows.Forms.Padding(0)
        Me.bntFormExit.Name = "bntFormExit"
        Me.bntFormExit.Size = New System.Drawing.Size(27, 24)
        Me.bntFormExit.TabIndex = 2
        Me.bntFormExit.Text = "X"
        Me.bntFormExit.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.RoyalBlue
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Location = New System.Drawing.Point(3, 3)
        Me.Button1.Margin = New System.Windows.Forms.Padding(1)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 22)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "视图"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Button2
        '
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.RoyalBlue
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(45, 3)
        Me.Button2.Margin = New System.Windows.Forms.Padding(1)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 22)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "设置"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button4
        '
        Me.Button4.FlatAppearance.BorderColor = System.Drawing.Color.RoyalBlue
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Location = New System.Drawing.Point(129, 3)
        Me.Button4.Margin = New System.Windows.Forms.Padding(1)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 22)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "帮助"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Button3
        '
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.RoyalBlue
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Location = New System.Drawing.Point(87, 3)
        Me.Button3.Margin = New System.Windows.Forms.Padding(1)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 22)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "工具"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'picChatPicture
        '
        Me.picChatPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picChatPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picChatPicture.Image = My.Resources.Resources.IceOnLine_jpg
        Me.picChatPicture.Location = New System.Drawing.Point(243, 24)
        Me.picChatPicture.Name = "picChatPicture"
        Me.picChatPicture.Size = New System.Drawing.Size(75, 75)
        Me.picChatPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picChatPicture.TabIndex = 4
        Me.picChatPicture.TabStop = False
        '
        'txtChatMood
        '
        Me.txtChatMood.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtChatMood.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.txtChatMood.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtChatMood.Location = New System.Drawing.Point(243, 168)
        Me.txtChatMood.Multiline = True
        Me.txtChatMood.Name = "txtChatMood"
        Me.txtChatMood.ReadOnly = True
        Me.txtChatMood.Size = New System.Drawing.Size(75, 36)
        Me.txtChatMood.TabIndex = 5
        Me.txtChatMood.Text = "没话说"
        Me.txtChatMood.Visible = False
        '
        'lblChatName
        '
        Me.lblChatName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChatName.Location = New System.Drawing.Point(243, 100)
        Me.lblChatName.Name = "lblChatName"
        Me.lblChatName.Size = New System.Drawing.Size(73, 16)
        Me.lblChatName.TabIndex = 6
        Me.lblChatName.Text = "Name"
        Me.lblChatName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tltToolTip
        '
        Me.tltToolTip.AutoPopDelay = 5000
        Me.tltToolTip.InitialDelay = 100
        Me.tltToolTip.ReshowDelay = 100
        Me.tltToolTip.ShowAlways = True
        '
        'lblGender
        '
        Me.lblGender.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGender.Location = New System.Drawing.Point(243, 117)
        Me.lblGender.Name = "lblGender"
        Me.lblGender.Size = New System.Drawing.Size(75, 16)
        Me.lblGender.TabIndex = 6
        Me.lblGender.Text = "Gender"
        Me.lblGender.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblGender.Visible = False
        '
        'lblDepartment
        '
        Me.lblDepartment.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDepartment.Location = New System.Drawing.Point(243, 134)
        Me.lblDepartment.Name = "lblDepartment"
        Me.lblDepartment.Size = New System.Drawing.Size(75, 16)
        Me.lblDepartment.TabIndex = 6
        Me.lblDepartment.Text = "Department"
        Me.lblDepartment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblDepartment.Visible = False
        '
        'lblSta
        '
        Me.lblSta.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSta.Location = New System.Drawing.Point(243, 151)
        Me.lblSta.Name = "lblSta"
        Me.lblSta.Size = New System.Drawing.Size(75, 16)
        Me.lblSta.TabIndex = 6
        Me.lblSta.Text = "Sta"
        Me.lblSta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSta.Visible = False
        '
        'picMyPicture
        '
        Me.picMyPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picMyPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picMyPicture.Image = My.Resources.Resources.IceOnLine_jpg
        Me.picMyPicture.Location = New System.Drawing.Point(243, 207)
        Me.picMyPicture.Name = "picMyPicture"
        Me.picMyPicture.Size = New System.Drawing.Size(75, 75)
        Me.picMyPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picMyPicture.TabIndex = 4
        Me.picMyPicture.TabStop = False
        '
        'lblMyName
        '
        Me.lblMyName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMyName.Location = New System.Drawing.Point(243, 283)
        Me.lblMyName.Name = "lblMyName"
        Me.lblMyName.Size = New System.Drawing.Size(73, 16)
        Me.lblMyName.TabIndex = 6
        Me.lblMyName.Text = "Name"
        '
        'txtMyMood
        '
        Me.txtMyMood.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMyMood.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.txtMyMood.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtMyMood.Location = New System.Drawing.Point(243, 300)
        Me.txtMyMood.Multiline = True
        Me.txtMyMood.Name = "txtMyMood"
        Me.txtMyMood.ReadOnly = True
        Me.txtMyMood.Size = New System.Drawing.Size(75, 47)
        Me.txtMyMood.TabIndex = 5
        Me.txtMyMood.Text = "没话说"
        Me.txtMyMood.Visible = False
        '
        'frmChat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.ClientSize = New System.Drawing.Size(320, 350)
        Me.Controls.Add(Me.lblSta)
        Me.Controls.Add(Me.lblDepartment)
        Me.Controls.Add(Me.lblGender)
        Me.Controls.Add(Me.lblMyName)
        Me.Controls.Add(Me.lblChatName)
        Me.Controls.Add(Me.txtMyMood)
        Me.Controls.Add(Me.txtChatMood)
        Me.Controls.Add(Me.picMyPicture)
        Me.Controls.Add(Me.picChatPicture)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.bntFormExit)
        Me.Controls.Add(Me.btnFormMax)
        Me.Controls.Add(Me.btnFormMin)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(320, 350)
        Me.Name = "frmChat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LANChat V1.0"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.picChatPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMyPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnFormMin As System.Windows.Forms.Button
    Friend WithEvents btnFormMax As System.Windows.Forms.Button
    Friend WithEvents bntFormExit As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents btnSendFile As System.Windows.Forms.Button
    Friend WithEvents picChatPicture As System.Windows.Forms.PictureBox
    Friend WithEvents txtChatMood As System.Windows.Forms.TextBox
    Friend WithEvents lblChatName As System.Windows.Forms.Label
    Public WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents tltToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnExpression As System.Windows.Forms.Button
    Friend WithEvents btnFormShake As System.Windows.Forms.Button
    Friend WithEvents btnTextFont As System.Windows.Forms.Button
    Friend WithEvents btn As System.Windows.Forms.Button
    Friend WithEvents btnCaptureImage As System.Windows.Forms.Button
    Friend WithEvents lblGender As System.Windows.Forms.Label
    Friend WithEvents lblDepartment As System.Windows.Forms.Label
    Friend WithEvents lblSta As System.Windows.Forms.Label
    Friend WithEvents picMyPicture As System.Windows.Forms.PictureBox
    Friend WithEvents lblMyName As System.Windows.Forms.Label
    Friend WithEvents txtMyMood As System.Windows.Forms.TextBox
    Friend WithEvents rtxtSend As CSharpWin.ChatRichTextBox
    Friend WithEvents rtxtReceive As CSharpWin.ChatRichTextBox

End Class
