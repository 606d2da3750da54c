<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SendFileStatusBox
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
        Me.components = New System.ComponentModel.Container
        Me.btnSendFileCancel = New System.Windows.Forms.Button
        Me.btnSendFileOK = New System.Windows.Forms.Button
        Me.lblSendFileName = New System.Windows.Forms.Label
        Me.lblSendFileSize = New System.Windows.Forms.Label
        Me.pgbFileSendProgressBar = New System.Windows.Forms.ProgressBar
        Me.lblSendFilePath = New System.Windows.Forms.Label
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'btnSendFileCancel
        '
        Me.btnSendFileCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendFileCancel.Location = New System.Drawing.Point(173, 24)
        Me.btnSendFileCancel.Margin = New System.Windows.Forms.Padding(1)
        Me.btnSendFileCancel.Name = "btnSendFileCancel"
        Me.btnSendFileCancel.Size = New System.Drawing.Size(60, 24)
        Me.btnSendFileCancel.TabIndex = 2
        Me.btnSendFileCancel.Text = "取消"
        Me.btnSendFileCancel.UseVisualStyleBackColor = True
        '
        'btnSendFileOK
        '
        Me.btnSendFileOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendFileOK.Location = New System.Drawing.Point(173, 0)
        Me.btnSendFileOK.Margin = New System.Windows.Forms.Padding(1)
        Me.btnSendFileOK.Name = "btnSendFileOK"
        Me.btnSendFileOK.Size = New System.Drawing.Size(60, 24)
        Me.btnSendFileOK.TabIndex = 2
        Me.btnSendFileOK.Text = "接收"
        Me.btnSendFileOK.UseVisualStyleBackColor = True
        '
        'lblSendFileName
        '
        Me.lblSendFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSendFileName.Location = New System.Drawing.Point(3, 3)
        Me.lblSendFileName.Name = "lblSendFileName"
        Me.lblSendFileName.Size = New System.Drawing.Size(167, 21)
        Me.lblSendFileName.TabIndex = 3
        Me.lblSendFileName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSendFileSize
        '
        Me.lblSendFileSize.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSendFileSize.Location = New System.Drawing.Point(3, 24)
        Me.lblSendFileSize.Name = "lblSendFileSize"
        Me.lblSendFileSize.Size = New System.Drawing.Size(167, 21)
        Me.lblSendFileSize.TabIndex = 3
        Me.lblSendFileSize.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pgbFileSendProgressBar
        '
        Me.pgbFileSendProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pgbFileSendProgressBar.Location = New System.Drawing.Point(1, 49)
        Me.pgbFileSendProgressBar.Name = "pgbFileSendProgressBar"
        Me.pgbFileSendProgressBar.Size = New System.Drawing.Size(231, 9)
        Me.pgbFileSendProgressBar.TabIndex = 0
        '
        'lblSendFilePath
        '
        Me.lblSendFilePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSendFilePath.Location = New System.Drawing.Point(22, 14)
        Me.lblSendFilePath.Name = "lblSendFilePath"
        Me.lblSendFilePath.Size = New System.Drawing.Size(92, 21)
        Me.lblSendFilePath.TabIndex = 3
        Me.lblSendFilePath.Text = "Name"
        Me.lblSendFilePath.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSendFilePath.Visible = False
        '
        'SendFileStatusBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.btnSendFileCancel)
        Me.Controls.Add(Me.btnSendFileOK)
        Me.Controls.Add(Me.lblSendFileSize)
        Me.Controls.Add(Me.lblSendFileName)
        Me.Controls.Add(Me.pgbFileSendProgressBar)
        Me.Controls.Add(Me.lblSendFilePath)
        Me.Name = "SendFileStatusBox"
        Me.Size = New System.Drawing.Size(233, 59)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblSendFileSize As System.Windows.Forms.Label
    Friend WithEvents lblSendFileName As System.Windows.Forms.Label
    Friend WithEvents btnSendFileOK As System.Windows.Forms.Button
    Friend WithEvents btnSendFileCancel As System.Windows.Forms.Button
    Friend WithEvents pgbFileSendProgressBar As System.Windows.Forms.ProgressBar
    Public WithEvents lblSendFilePath As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip

End Class
