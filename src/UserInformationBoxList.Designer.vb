<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserInformationBoxList
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.vsbVScrollBar = New System.Windows.Forms.VScrollBar
        Me.SuspendLayout()
        '
        'vsbVScrollBar
        '
        Me.vsbVScrollBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.vsbVScrollBar.Location = New System.Drawing.Point(211, 0)
        Me.vsbVScrollBar.Name = "vsbVScrollBar"
        Me.vsbVScrollBar.Size = New System.Drawing.Size(15, 169)
        Me.vsbVScrollBar.TabIndex = 0
        '
        'UserInformationBoxList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.vsbVScrollBar)
        Me.Margin = New System.Windows.Forms.Padding(1)
        Me.Name = "UserInformationBoxList"
        Me.Size = New System.Drawing.Size(226, 169)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents vsbVScrollBar As System.Windows.Forms.VScrollBar

End Class
