<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendFileClient
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  不要
    '使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendFileClient))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pgbProgressBar = New System.Windows.Forms.ProgressBar()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lblSize = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.tmrStartSendFile = New System.Windows.Forms.Timer(Me.components)
        Me.btnSendFileOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(0, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(120, 24)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'pgbProgressBar
        '
        Me.pgbProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pgbProgressBar.Location = New System.Drawing.Point(0, 82)
        Me.pgbProgressBar.Name = "pgbProgressBar"
        Me.pgbProgressBar.Size = New System.Drawing.Size(242, 15)
        Me.pgbProgressBar.TabIndex = 1
        '
        'lblName
        '
        Me.lblName.Location = New System.Drawing.Point(0, 26)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(242, 13)
        Me.lblName.TabIndex = 2
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSize
        '
        Me.lblSize.Location = New System.Drawing.Point(0, 43)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(242, 13)
        Me.lblSize.TabIndex = 2
        Me.lblSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(0, 61)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(242, 13)
        Me.lblStatus.TabIndex = 2
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrStartSendFile
        '
        '
        'btnSendFileOK
        '
        Me.btnSendFileOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendFileOK.Location = New System.Drawing.Point(122, 0)
        Me.btnSendFileOK.Margin = New System.Windows.Forms.Padding(1)
        Me.btnSendFileOK.Name = "btnSendFileOK"
        Me.btnSendFileOK.Size = New System.Drawing.Size(120, 24)
        Me.btnSendFileOK.TabIndex = 7
        Me.btnSendFileOK.Text = "接收"
        Me.btnSendFileOK.UseVisualStyleBackColor = True
        '
        'frmSendFileClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.ClientSize = New System.Drawing.Size(242, 97)
        Me.Controls.Add(Me.btnSendFileOK)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblSize)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.pgbProgressBar)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(248, 121)
        Me.MinimumSize = New System.Drawing.Size(248, 121)
        Me.Name = "frmSendFileClient"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "发送文件..."
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents pgbProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblSize As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents tmrStartSendFile As System.Windows.Forms.Timer
    Friend WithEvents btnSendFileOK As System.Windows.Forms.Button
End Class
