<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.bkgwLestener = New System.ComponentModel.BackgroundWorker()
        Me.timCheckMeOnline = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PanelStartup = New System.Windows.Forms.Panel()
        Me.ckbShowForm = New System.Windows.Forms.CheckBox()
        Me.ckbAutoSignIn = New System.Windows.Forms.CheckBox()
        Me.ckbAutoStartup = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmbMyNameList = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPassWord = New System.Windows.Forms.TextBox()
        Me.btnSingIn = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUserNetWork3 = New System.Windows.Forms.TextBox()
        Me.txtUserNetWork2 = New System.Windows.Forms.TextBox()
        Me.txtUserNetWork1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbMyNetWorkList = New System.Windows.Forms.ComboBox()
        Me.VScrollBar = New System.Windows.Forms.VScrollBar()
        Me.PanelUserList = New System.Windows.Forms.Panel()
        Me.NotifyIconMe = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cmsNotifyIcon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.显示主窗口ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.退出程序ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnFigSetting = New System.Windows.Forms.Button()
        Me.关于本软件ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.帮助ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开机与系统一起启动ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.软件启动后自动登录ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.启动是否隐藏主窗口ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelStartup.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.cmsNotifyIcon.SuspendLayout()
        Me.SuspendLayout()
        '
        'bkgwLestener
        '
        '
        'timCheckMeOnline
        '
        Me.timCheckMeOnline.Interval = 30000
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(100, 16)
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(25, 17)
        Me.ToolStripStatusLabel1.Text = "      "
        '
        'PanelStartup
        '
        Me.PanelStartup.Controls.Add(Me.ckbShowForm)
        Me.PanelStartup.Controls.Add(Me.ckbAutoSignIn)
        Me.PanelStartup.Controls.Add(Me.ckbAutoStartup)
        Me.PanelStartup.Controls.Add(Me.GroupBox3)
        Me.PanelStartup.Controls.Add(Me.GroupBox2)
        Me.PanelStartup.Controls.Add(Me.GroupBox1)
        Me.PanelStartup.Location = New System.Drawing.Point(12, 40)
        Me.PanelStartup.Name = "PanelStartup"
        Me.PanelStartup.Size = New System.Drawing.Size(210, 308)
        Me.PanelStartup.TabIndex = 5
        Me.PanelStartup.Visible = False
        '
        'ckbShowForm
        '
        Me.ckbShowForm.AutoSize = True
        Me.ckbShowForm.Enabled = False
        Me.ckbShowForm.Location = New System.Drawing.Point(-1, 175)
        Me.ckbShowForm.Name = "ckbShowForm"
        Me.ckbShowForm.Size = New System.Drawing.Size(134, 17)
        Me.ckbShowForm.TabIndex = 3
        Me.ckbShowForm.Text = "启动是否隐藏主窗口"
        Me.ckbShowForm.UseVisualStyleBackColor = True
        '
        'ckbAutoSignIn
        '
        Me.ckbAutoSignIn.AutoSize = True
        Me.ckbAutoSignIn.Location = New System.Drawing.Point(-1, 157)
        Me.ckbAutoSignIn.Name = "ckbAutoSignIn"
        Me.ckbAutoSignIn.Size = New System.Drawing.Size(134, 17)
        Me.ckbAutoSignIn.TabIndex = 3
        Me.ckbAutoSignIn.Text = "软件启动后自动登录"
        Me.ckbAutoSignIn.UseVisualStyleBackColor = True
        '
        'ckbAutoStartup
        '
        Me.ckbAutoStartup.AutoSize = True
        Me.ckbAutoStartup.Checked = True
        Me.ckbAutoStartup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ckbAutoStartup.Location = New System.Drawing.Point(-1, 139)
        Me.ckbAutoStartup.Name = "ckbAutoStartup"
        Me.ckbAutoStartup.Size = New System.Drawing.Size(134, 17)
        Me.ckbAutoStartup.TabIndex = 3
        Me.ckbAutoStartup.Text = "开机与系统一起启动"
        Me.ckbAutoStartup.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.cmbMyNameList)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.txtPassWord)
        Me.GroupBox3.Controls.Add(Me.btnSingIn)
        Me.GroupBox3.Location = New System.Drawing.Point(0, 213)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(210, 92)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "登录"
        '
        'cmbMyNameList
        '
        Me.cmbMyNameList.FormattingEnabled = True
        Me.cmbMyNameList.Location = New System.Drawing.Point(58, 17)
        Me.cmbMyNameList.Name = "cmbMyNameList"
        Me.cmbMyNameList.Size = New System.Drawing.Size(144, 21)
        Me.cmbMyNameList.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "密    码:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "登录名:"
        '
        'txtPassWord
        '
        Me.txtPassWord.Location = New System.Drawing.Point(58, 41)
        Me.txtPassWord.Name = "txtPassWord"
        Me.txtPassWord.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassWord.Size = New System.Drawing.Size(144, 20)
        Me.txtPassWord.TabIndex = 8
        '
        'btnSingIn
        '
        Me.btnSingIn.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnSingIn.Location = New System.Drawing.Point(3, 65)
        Me.btnSingIn.Name = "btnSingIn"
        Me.btnSingIn.Size = New System.Drawing.Size(204, 24)
        Me.btnSingIn.TabIndex = 9
        Me.btnSingIn.Text = "确定登录"
        Me.btnSingIn.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.txtUserNetWork3)
        Me.GroupBox2.Controls.Add(Me.txtUserNetWork2)
        Me.GroupBox2.Controls.Add(Me.txtUserNetWork1)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 46)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(210, 87)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "用户所在的局域网"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(16, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "3:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "2:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "1:"
        '
        'txtUserNetWork3
        '
        Me.txtUserNetWork3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserNetWork3.Location = New System.Drawing.Point(23, 62)
        Me.txtUserNetWork3.Name = "txtUserNetWork3"
        Me.txtUserNetWork3.Size = New System.Drawing.Size(181, 20)
        Me.txtUserNetWork3.TabIndex = 6
        '
        'txtUserNetWork2
        '
        Me.txtUserNetWork2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserNetWork2.Location = New System.Drawing.Point(23, 39)
        Me.txtUserNetWork2.Name = "txtUserNetWork2"
        Me.txtUserNetWork2.Size = New System.Drawing.Size(181, 20)
        Me.txtUserNetWork2.TabIndex = 5
        '
        'txtUserNetWork1
        '
        Me.txtUserNetWork1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUserNetWork1.Location = New System.Drawing.Point(23, 16)
        Me.txtUserNetWork1.Name = "txtUserNetWork1"
        Me.txtUserNetWork1.Size = New System.Drawing.Size(181, 20)
        Me.txtUserNetWork1.TabIndex = 4
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbMyNetWorkList)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(210, 44)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "选择你所在的局域网"
        '
        'cmbMyNetWorkList
        '
        Me.cmbMyNetWorkList.FormattingEnabled = True
        Me.cmbMyNetWorkList.Location = New System.Drawing.Point(7, 16)
        Me.cmbMyNetWorkList.Name = "cmbMyNetWorkList"
        Me.cmbMyNetWorkList.Size = New System.Drawing.Size(195, 21)
        Me.cmbMyNetWorkList.TabIndex = 3
        '
        'VScrollBar
        '
        Me.VScrollBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.VScrollBar.Location = New System.Drawing.Point(218, 0)
        Me.VScrollBar.Name = "VScrollBar"
        Me.VScrollBar.Size = New System.Drawing.Size(16, 389)
        Me.VScrollBar.TabIndex = 6
        Me.VScrollBar.Visible = False
        '
        'PanelUserList
        '
        Me.PanelUserList.Location = New System.Drawing.Point(0, 0)
        Me.PanelUserList.Name = "PanelUserList"
        Me.PanelUserList.Size = New System.Drawing.Size(198, 19)
        Me.PanelUserList.TabIndex = 7
        Me.PanelUserList.Visible = False
        '
        'NotifyIconMe
        '
        Me.NotifyIconMe.Visible = True
        '
        'cmsNotifyIcon
        '
        Me.cmsNotifyIcon.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.cmsNotifyIcon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.关于本软件ToolStripMenuItem, Me.帮助ToolStripMenuItem, Me.设置ToolStripMenuItem, Me.显示主窗口ToolStripMenuItem, Me.退出程序ToolStripMenuItem})
        Me.cmsNotifyIcon.Name = "cmsNotifyIcon"
        Me.cmsNotifyIcon.Size = New System.Drawing.Size(153, 136)
        '
        '显示主窗口ToolStripMenuItem
        '
        Me.显示主窗口ToolStripMenuItem.Name = "显示主窗口ToolStripMenuItem"
        Me.显示主窗口ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.显示主窗口ToolStripMenuItem.Text = "显示主窗口"
        '
        '退出程序ToolStripMenuItem
        '
        Me.退出程序ToolStripMenuItem.Name = "退出程序ToolStripMenuItem"
        Me.退出程序ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.退出程序ToolStripMenuItem.Text = "退出程序"
        '
        'btnFigSetting
        '
        Me.btnFigSetting.Location = New System.Drawing.Point(-1, 388)
        Me.btnFigSetting.Name = "btnFigSetting"
        Me.btnFigSetting.Size = New System.Drawing.Size(237, 21)
        Me.btnFigSetting.TabIndex = 8
        Me.btnFigSetting.Text = "设置"
        Me.btnFigSetting.UseVisualStyleBackColor = True
        '
        '关于本软件ToolStripMenuItem
        '
        Me.关于本软件ToolStripMenuItem.Name = "关于本软件ToolStripMenuItem"
        Me.关于本软件ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.关于本软件ToolStripMenuItem.Text = "关于本软件"
        '
        '帮助ToolStripMenuItem
        '
        Me.帮助ToolStripMenuItem.Name = "帮助ToolStripMenuItem"
        Me.帮助ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.帮助ToolStripMenuItem.Text = "帮助"
        '
        '设置ToolStripMenuItem
        '
        Me.设置ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开机与系统一起启动ToolStripMenuItem, Me.软件启动后自动登录ToolStripMenuItem, Me.启动是否隐藏主窗口ToolStripMenuItem})
        Me.设置ToolStripMenuItem.Name = "设置ToolStripMenuItem"
        Me.设置ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.设置ToolStripMenuItem.Text = "设置"
        '
        '开机与系统一起启动ToolStripMenuItem
        '
        Me.开机与系统一起启动ToolStripMenuItem.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.开机与系统一起启动ToolStripMenuItem.CheckOnClick = True
        Me.开机与系统一起启动ToolStripMenuItem.Name = "开机与系统一起启动ToolStripMenuItem"
        Me.开机与系统一起启动ToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.开机与系统一起启动ToolStripMenuItem.Text = "开机与系统一起启动"
        '
        '软件启动后自动登录ToolStripMenuItem
        '
        Me.软件启动后自动登录ToolStripMenuItem.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.软件启动后自动登录ToolStripMenuItem.CheckOnClick = True
        Me.软件启动后自动登录ToolStripMenuItem.Name = "软件启动后自动登录ToolStripMenuItem"
        Me.软件启动后自动登录ToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.软件启动后自动登录ToolStripMenuItem.Text = "软件启动后自动登录"
        '
        '启动是否隐藏主窗口ToolStripMenuItem
        '
        Me.启动是否隐藏主窗口ToolStripMenuItem.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.启动是否隐藏主窗口ToolStripMenuItem.CheckOnClick = True
        Me.启动是否隐藏主窗口ToolStripMenuItem.Enabled = False
        Me.启动是否隐藏主窗口ToolStripMenuItem.Name = "启动是否隐藏主窗口ToolStripMenuItem"
        Me.启动是否隐藏主窗口ToolStripMenuItem.Size = New System.Drawing.Size(187, 22)
        Me.启动是否隐藏主窗口ToolStripMenuItem.Text = "启动是否隐藏主窗口?"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.ClientSize = New System.Drawing.Size(234, 407)
        Me.Controls.Add(Me.btnFigSetting)
        Me.Controls.Add(Me.PanelUserList)
        Me.Controls.Add(Me.PanelStartup)
        Me.Controls.Add(Me.VScrollBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LanChat V1.0"
        Me.PanelStartup.ResumeLayout(False)
        Me.PanelStartup.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.cmsNotifyIcon.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents bkgwLestener As System.ComponentModel.BackgroundWorker
    Friend WithEvents timCheckMeOnline As System.Windows.Forms.Timer
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PanelStartup As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtUserNetWork1 As System.Windows.Forms.TextBox
    Friend WithEvents txtUserNetWork3 As System.Windows.Forms.TextBox
    Friend WithEvents txtUserNetWork2 As System.Windows.Forms.TextBox
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents btnSingIn As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPassWord As System.Windows.Forms.TextBox
    Friend WithEvents cmbMyNetWorkList As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMyNameList As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents VScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents PanelUserList As System.Windows.Forms.Panel
    Friend WithEvents NotifyIconMe As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmsNotifyIcon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 显示主窗口ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 退出程序ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ckbAutoSignIn As System.Windows.Forms.CheckBox
    Friend WithEvents ckbAutoStartup As System.Windows.Forms.CheckBox
    Friend WithEvents ckbShowForm As System.Windows.Forms.CheckBox
    Friend WithEvents btnFigSetting As System.Windows.Forms.Button
    Friend WithEvents 关于本软件ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 帮助ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 设置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 开机与系统一起启动ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 软件启动后自动登录ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 启动是否隐藏主窗口ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
