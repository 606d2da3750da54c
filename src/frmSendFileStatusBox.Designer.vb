<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendFileStatusBox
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendFileStatusBox))
        Me.btnSendFileCancel = New System.Windows.Forms.Button
        Me.btnSendFileOK = New System.Windows.Forms.Button
        Me.lblSendFileSize = New System.Windows.Forms.Label
        Me.lblSendFileName = New System.Windows.Forms.Label
        Me.pgbFileSendProgressBar = New System.Windows.Forms.ProgressBar
        Me.lblStatus = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblSendFilePath = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnSendFileCancel
        '
        Me.btnSendFileCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendFileCancel.Location = New System.Drawing.Point(1, 0)
        Me.btnSendFileCancel.Margin = New System.Windows.Forms.Padding(1)
        Me.btnSendFileCancel.Name = "btnSendFileCancel"
        Me.btnSendFileCancel.Size = New System.Drawing.Size(120, 24)
        Me.btnSendFileCancel.TabIndex = 5
        Me.btnSendFileCancel.Text = "取消"
        Me.btnSendFileCancel.UseVisualStyleBackColor = True
        '
        'btnSendFileOK
        '
        Me.btnSendFileOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendFileOK.Location = New System.Drawing.Point(123, 0)
        Me.btnSendFileOK.Margin = New System.Windows.Forms.Padding(1)
        Me.btnSendFileOK.Name = "btnSendFileOK"
        Me.btnSendFileOK.Size = New System.Drawing.Size(120, 24)
        Me.btnSendFileOK.TabIndex = 6
        Me.btnSendFileOK.Text = "接收"
        Me.btnSendFileOK.UseVisualStyleBackColor = True
        '
        'lblSendFileSize
        '
        Me.lblSendFileSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSendFileSize.Location = New System.Drawing.Point(3, 45)
        Me.lblSendFileSize.Name = "lblSendFileSize"
        Me.lblSendFileSize.Size = New System.Drawing.Size(238, 13)
        Me.lblSendFileSize.TabIndex = 7
        Me.lblSendFileSize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSendFileName
        '
        Me.lblSendFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSendFileName.Location = New System.Drawing.Point(3, 26)
        Me.lblSendFileName.Name = "lblSendFileName"
        Me.lblSendFileName.Size = New System.Drawing.Size(238, 13)
        Me.lblSendFileName.TabIndex = 8
        Me.lblSendFileName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pgbFileSendProgressBar
        '
        Me.pgbFileSendProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pgbFileSendProgressBar.Location = New System.Drawing.Point(0, 80)
        Me.pgbFileSendProgressBar.Name = "pgbFileSendProgressBar"
        Me.pgbFileSendProgressBar.Size = New System.Drawing.Size(244, 16)
        Me.pgbFileSendProgressBar.TabIndex = 4
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(3, 64)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(238, 13)
        Me.lblStatus.TabIndex = 7
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolTip
        '
        Me.ToolTip.AutoPopDelay = 5000
        Me.ToolTip.InitialDelay = 300
        Me.ToolTip.ReshowDelay = 100
        '
        'lblSendFilePath
        '
        Me.lblSendFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSendFilePath.Location = New System.Drawing.Point(59, 38)
        Me.lblSendFilePath.Name = "lblSendFilePath"
        Me.lblSendFilePath.Size = New System.Drawing.Size(126, 21)
        Me.lblSendFilePath.TabIndex = 9
        Me.lblSendFilePath.Text = "Name"
        Me.lblSendFilePath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSendFilePath.Visible = False
        '
        'frmSendFileStatusBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.ClientSize = New System.Drawing.Size(244, 96)
        Me.Controls.Add(Me.btnSendFileCancel)
        Me.Controls.Add(Me.btnSendFileOK)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblSendFileSize)
        Me.Controls.Add(Me.lblSendFileName)
        Me.Controls.Add(Me.pgbFileSendProgressBar)
        Me.Controls.Add(Me.lblSendFilePath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSendFileStatusBox"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "文件"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSendFileCancel As System.Windows.Forms.Button
    Friend WithEvents btnSendFileOK As System.Windows.Forms.Button
    Friend WithEvents lblSendFileSize As System.Windows.Forms.Label
    Friend WithEvents lblSendFileName As System.Windows.Forms.Label
    Friend WithEvents pgbFileSendProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Public WithEvents lblSendFilePath As System.Windows.Forms.Label
End Class
