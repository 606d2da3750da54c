<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExpressionPanel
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
        Me.btnBackPage = New System.Windows.Forms.Button
        Me.btnNextPage = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'btnBackPage
        '
        Me.btnBackPage.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnBackPage.FlatAppearance.BorderSize = 0
        Me.btnBackPage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBackPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnBackPage.ForeColor = System.Drawing.Color.Red
        Me.btnBackPage.Location = New System.Drawing.Point(61, 243)
        Me.btnBackPage.Margin = New System.Windows.Forms.Padding(1)
        Me.btnBackPage.Name = "btnBackPage"
        Me.btnBackPage.Size = New System.Drawing.Size(79, 22)
        Me.btnBackPage.TabIndex = 2
        Me.btnBackPage.Text = "上一页"
        Me.btnBackPage.UseVisualStyleBackColor = True
        '
        'btnNextPage
        '
        Me.btnNextPage.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnNextPage.FlatAppearance.BorderSize = 0
        Me.btnNextPage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNextPage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnNextPage.ForeColor = System.Drawing.Color.Red
        Me.btnNextPage.Location = New System.Drawing.Point(123, 243)
        Me.btnNextPage.Margin = New System.Windows.Forms.Padding(1)
        Me.btnNextPage.Name = "btnNextPage"
        Me.btnNextPage.Size = New System.Drawing.Size(79, 22)
        Me.btnNextPage.TabIndex = 1
        Me.btnNextPage.Text = "下一页"
        Me.btnNextPage.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(2, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(280, 242)
        Me.Panel1.TabIndex = 3
        '
        'frmExpressionPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.ClientSize = New System.Drawing.Size(285, 270)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnBackPage)
        Me.Controls.Add(Me.btnNextPage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(285, 270)
        Me.MinimumSize = New System.Drawing.Size(285, 270)
        Me.Name = "frmExpressionPanel"
        Me.Opacity = 0.85
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "frmExpressionPanel"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnBackPage As System.Windows.Forms.Button
    Friend WithEvents btnNextPage As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
