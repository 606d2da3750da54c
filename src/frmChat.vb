''' <summary>
''' A borderless chat window that lets the user compose text with images and pass button actions to
''' an outside listener. Each action button sets a public flag and raises a matching event, so the
''' subscriber can react or poll the flag. Dragging the form's own surface moves it. Load applies a
''' text font and colour, taken either from the shared values or from an XOR-masked settings file.
''' The font dialog writes that file back, and the border is redrawn in a random colour on each
''' paint and each mouse entry.
''' </summary>
Public Class frmChat
    '用于拖动窗体的变量声明
    Private FormMovePoint As Point
    Private FormMoveLocation As Point
    ''' <summary>
    ''' True only between MouseDown and MouseUp. MouseMove ignores motion while it is False.
    ''' </summary>
    Private FormMoveFlag As Boolean = False
    '声明主线程所触发事件标识
    '触发[发送]事件标识
    Public MebtnSendClickFlag As Boolean = False
    Public MebtnSendFileClickFlag As Boolean = False
    Public MebtnSendFileReceiveClickFlag As Boolean = False
    Public MebtnSendFileCancelClickFlag As Boolean = False
    Public MebtnFormShakeClickFlag As Boolean = False
    Public MebtnFormCloseClickFlag As Boolean = False
    Public SendFileFullName As String
    ''' <summary>
    ''' Set True by Load and False by FormClosing and by the exit button. FormIsOpened exposes it
    ''' read-only.
    ''' </summary>
    Public FormIsOpenFlag As Boolean = False
    '声明字体标识变量
    Private Shared TextFont As New Font("宋体", 11, FontStyle.Regular)
    Private Shared TextColor As Color = Color.Black
    ''' <summary>
    ''' Stays False until a font is accepted in the font dialog. Until then each Load reads the
    ''' settings file, and afterwards Load takes the shared TextFont and TextColor.
    ''' </summary>
    Private Shared TextConfigFirstFlag As Boolean = False
    ''' <summary>
    ''' Captured once at construction. The settings file and the Temp capture folder are both
    ''' resolved under this path.
    ''' </summary>
    Private CurrentDirectoryPath As String = Application.StartupPath
    Public ReadOnly Property FormIsOpened() As Boolean
        Get
            Return FormIsOpenFlag
        End Get
    End Property
    '当窗体关闭时触发
    Private Sub frmChat_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Also covers closes that do not go through the exit button, such as the system menu or
        ' Alt+F4.
        FormIsOpenFlag = False
    End Sub

#Region "移动窗体"
    '鼠标点击时，记录窗体与鼠标的相对位置，鼠标按下时触发该事件
    Private Sub frmChat_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        FormMovePoint.X = e.X '记录当时鼠标位置x坐标
        FormMovePoint.Y = e.Y '记录当时鼠标位置y坐标

        FormMoveLocation.X = Me.Location.X '记录当时窗口位置x坐标
        FormMoveLocation.Y = Me.Location.Y '记录当时窗口位置y坐标

        ' The move starts here and ends in MouseUp.
        FormMoveFlag = True
    End Sub

    '鼠标移动时触发
    Private Sub frmChat_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try

            ' Moving only applies to a Normal window, so a maximised or minimised form cannot be
            ' dragged.
            If Me.FormMoveFlag = True And Me.WindowState = FormWindowState.Normal Then
                '通过记录鼠标与窗体相对位置来实现窗体的平滑移动
                If e.X > Me.FormMovePoint.X Then
                    ' Both branches add e.X minus FormMovePoint.X, a signed delta. Suppose the
                    ' press was at client (10,10) with the form at (100,100), and the mouse then
                    ' reaches client (15,12). The form goes to (105,102), which puts the cursor
                    ' back at client (10,10). The next delta is therefore the new motion only.
                    FormMoveLocation.X = Me.FormMoveLocation.X + (e.X - Me.FormMovePoint.X)
                Else
                    FormMoveLocation.X = Me.FormMoveLocation.X - (Me.FormMovePoint.X - e.X)
                End If

                If e.Y > Me.FormMovePoint.Y Then
                    FormMoveLocation.Y = Me.FormMoveLocation.Y + (e.Y - Me.FormMovePoint.Y)
                Else
                    FormMoveLocation.Y = Me.FormMoveLocation.Y - (Me.FormMovePoint.Y - e.Y)
                End If
                ' Assigning Location moves the window immediately. That shifts the client
                ' coordinates seen by the next MouseMove.
                Me.Location = Me.FormMoveLocation '窗体新位置
            End If
        Catch ex As Exception

        End Try
    End Sub

    '鼠标释放时触发
    Private Sub frmChat_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        ' A release anywhere on the form ends the drag, and later moves without a press do
        ' nothing.
        Me.FormMoveFlag = False
    End Sub
#End Region

#Region "发送消息事件"

    ''' <summary>
    ''' Raised on the UI thread with no arguments. Subscribers find out what happened by reading the
    ''' public flags and fields.
    ''' </summary>
    Public Event e_MebtnSendMouseClick()
    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        Try
            MebtnSendClickFlag = True
            RaiseEvent e_MebtnSendMouseClick()
            '主线程事件
        Catch ex As Exception

        End Try
    End Sub
    Public Event e_MebtnSendFileMouseClick()
    Private Sub btnSendFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendFile.Click
        Try
            MebtnSendFileClickFlag = True
            RaiseEvent e_MebtnSendFileMouseClick()
        Catch ex As Exception

        End Try
    End Sub
    Public Event e_MebtnSendFileReceiveMouseClick()
    Private Sub btnSendFileOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            MebtnSendFileReceiveClickFlag = True
            RaiseEvent e_MebtnSendFileReceiveMouseClick()
        Catch ex As Exception

        End Try
    End Sub
    Public Event e_MebtnSendFileCancelMouseClick()
    Private Sub btnSendFileCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            MebtnSendFileCancelClickFlag = True
            RaiseEvent e_MebtnSendFileCancelMouseClick()
        Catch ex As Exception

        End Try
    End Sub


    Public Event e_MebtnFormShakeClick()
    Private Sub btnFormShake_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormShake.Click
        Try
            MebtnFormShakeClickFlag = True
            RaiseEvent e_MebtnFormShakeClick()
        Catch ex As Exception

        End Try
    End Sub

    Public Event e_MebtnFormCloseClick()
    Private Sub bntFormExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntFormExit.Click
        Try
            ' The open flag and the close flag are set, and the event is raised, before Close. The
            ' subscriber therefore still sees the form open while it handles the event.
            FormIsOpenFlag = False
            MebtnFormCloseClickFlag = True
            RaiseEvent e_MebtnFormCloseClick()
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
#End Region



    Private Sub frmChat_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Marks the form open before any setup runs, so FormIsOpened is True even if a later step
        ' fails.
        FormIsOpenFlag = True
        '设置工具提示
        tltToolTip.SetToolTip(btnSendFile, "发送文件")
        ' The name and mood tooltips copy the text those controls hold at load time. Later changes
        ' to that text do not update them.
        tltToolTip.SetToolTip(lblChatName, lblChatName.Text)
        tltToolTip.SetToolTip(txtChatMood, txtChatMood.Text)
        tltToolTip.SetToolTip(btnExpression, "发送表情")
        tltToolTip.SetToolTip(btnFormShake, "发送振动窗口")
        tltToolTip.SetToolTip(btnCaptureImage, "发送屏幕截图,点击开始截图")
        tltToolTip.SetToolTip(btnTextFont, "设置字体与字体颜色")

        ' Only the first windows, before a font is chosen in this process, consult the file. Later
        ' ones reuse the shared values.
        If TextConfigFirstFlag = False Then
            Dim ConfigFilePath As String = CurrentDirectoryPath & "\ConfigLib.dll"
            Dim strConfig As String = ""
            If System.IO.File.Exists(ConfigFilePath) Then
                Dim bytConfig As Byte() = My.Computer.FileSystem.ReadAllBytes(ConfigFilePath)
                ' Every byte of the file is XORed with &H80, and the result is decoded as UTF-16
                ' text. Applying the same XOR again restores the stored bytes, which is how the
                ' font dialog writes the file.
                For i As UInteger = 0 To bytConfig.Length - 1
                    bytConfig(i) = bytConfig(i) Xor &H80
                Next
                strConfig = System.Text.Encoding.Unicode.GetString(bytConfig)
            End If
            ' Both markers must be present. Otherwise the text box keeps its designer font and
            ' colour.
            If strConfig.Contains("[TextFont&TextColor_Start]") And strConfig.Contains("[TextFont&TextColor_End]") Then
                Dim TextFontStringLength As Integer
                ' The field text starts just after the start marker and ends at the first end
                ' marker. For "[S]a;b[E]", the slice is "a;b".
                Dim TextFontStringIndex As Integer = strConfig.IndexOf("[TextFont&TextColor_Start]", 0) + "[TextFont&TextColor_Start]".Length
                Dim TextFontStringEnd As Integer = strConfig.IndexOf("[TextFont&TextColor_End]", 0)
                TextFontStringLength = TextFontStringEnd - TextFontStringIndex
                Dim TextFontString As String = strConfig.Substring(TextFontStringIndex, TextFontStringLength)
                ' Split on ";" keeps a trailing empty element when the text ends with ";". Only
                ' indices 0 to 9 are read, so the extra element is ignored.
                Dim TextFontArray As String() = TextFontString.Split(";")
                Try
                    ' The fields are R;G;B;name;size;italic;strikeout;underline;bold;regular. A
                    ' channel outside 0-255, a non-numeric value or fewer than ten fields throws,
                    ' and the Catch falls back to the shared font and colour.
                    rtxtSend.ForeColor = Color.FromArgb(255, CInt(TextFontArray(0)), CInt(TextFontArray(1)), CInt(TextFontArray(2)))
                    ' Each True flag replaces the font set by the one before it, so only the last
                    ' True among italic, strikeout, underline, bold and regular takes effect. For
                    ' example, if bold and regular are both True, the font is regular.
                    If TextFontArray(5) = "True" Then rtxtSend.SelectionFont = New Font(TextFontArray(3), CSng(TextFontArray(4)), FontStyle.Italic)
                    If TextFontArray(6) = "True" Then rtxtSend.SelectionFont = New Font(TextFontArray(3), CSng(TextFontArray(4)), FontStyle.Strikeout)
                    If TextFontArray(7) = "True" Then rtxtSend.SelectionFont = New Font(TextFontArray(3), CSng(TextFontArray(4)), FontStyle.Underline)
                    If TextFontArray(8) = "True" Then rtxtSend.SelectionFont = New Font(TextFontArray(3), CSng(TextFontArray(4)), FontStyle.Bold)
                    If TextFontArray(9) = "True" Then rtxtSend.SelectionFont = New Font(TextFontArray(3), CSng(TextFontArray(4)), FontStyle.Regular)
                    ' A successful parse copies the result into the shared values, so later
                    ' windows can reuse it.
                    TextColor = rtxtSend.ForeColor
                    TextFont = rtxtSend.Font
                Catch ex As Exception
                    rtxtSend.ForeColor = TextColor
                    rtxtSend.Font = TextFont
                End Try
            End If

        Else
            ' Shared values set by an earlier window or by the font dialog.
            rtxtSend.ForeColor = TextColor
            rtxtSend.Font = TextFont
        End If

        Try
            ' Asks for half-width input mode in the send box. Any failure is ignored.
            rtxtSend.ImeMode = Windows.Forms.ImeMode.OnHalf
        Catch ex As Exception

        End Try
        
        ' Puts the caret in the send box so the user can type straight away.
        rtxtSend.Focus()
    End Sub

    Private Sub btnFormMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormMax.Click
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub btnFormMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFormMin.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub frmChat_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            ' Random border colour on every repaint. The 4-pixel pen's inner half is then
            ' overdrawn by a 1-pixel black line along the same edges.
            Dim g As Graphics = e.Graphics
            ' Alpha spans 100 to 254 and the colour channels 1 to 250.
            Dim alpha As Integer = Int(155 * Rnd() + 100)
            Dim red As Integer = Int(250 * Rnd() + 1)
            Dim blue As Integer = Int(250 * Rnd() + 1)
            Dim green As Integer = Int(250 * Rnd() + 1)
            ' The third and fourth random values go into the green and blue slots of FromArgb, in
            ' that order.
            Dim pn As New Pen(Color.FromArgb(alpha, red, blue, green), 4)
            g.DrawLine(pn, 0, 0, Me.Width - 1, 0)
            g.DrawLine(pn, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
            g.DrawLine(pn, Me.Width - 1, Me.Height - 1, 0, Me.Height - 1)
            g.DrawLine(pn, 0, Me.Height - 1, 0, 0)
            pn.Dispose()
            ' Opaque black outline drawn on top of the coloured band.
            pn = New Pen(Color.FromArgb(255, 0, 0, 0), 1)
            g.DrawLine(pn, 0, 0, Me.Width - 1, 0)
            g.DrawLine(pn, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
            g.DrawLine(pn, Me.Width - 1, Me.Height - 1, 0, Me.Height - 1)
            g.DrawLine(pn, 0, Me.Height - 1, 0, 0)
            pn.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmChat_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter
        Try
            ' Draws the same border as Paint, but directly on a Graphics from CreateGraphics. It
            ' is not stored, so the next Paint replaces it with another random colour.
            Dim g As Graphics = Me.CreateGraphics
            Dim alpha As Integer = Int(155 * Rnd() + 100)
            Dim red As Integer = Int(250 * Rnd() + 1)
            Dim blue As Integer = Int(250 * Rnd() + 1)
            Dim green As Integer = Int(250 * Rnd() + 1)
            Dim pn As New Pen(Color.FromArgb(alpha, red, blue, green), 4)
            g.DrawLine(pn, 0, 0, Me.Width - 1, 0)
            g.DrawLine(pn, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
            g.DrawLine(pn, Me.Width - 1, Me.Height - 1, 0, Me.Height - 1)
            g.DrawLine(pn, 0, Me.Height - 1, 0, 0)
            pn.Dispose()
            pn = New Pen(Color.FromArgb(255, 0, 0, 0), 1)
            g.DrawLine(pn, 0, 0, Me.Width - 1, 0)
            g.DrawLine(pn, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
            g.DrawLine(pn, Me.Width - 1, Me.Height - 1, 0, Me.Height - 1)
            g.DrawLine(pn, 0, Me.Height - 1, 0, 0)
            pn.Dispose()
            ' This Graphics is created here rather than supplied by a paint event, so it is
            ' disposed here.
            g.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnExpression_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExpression.Click
        Dim IceExpressionBox As frmExpressionPanel
        Try
            ' A new panel opens on every click. It is not modal, and it stays above other windows.
            IceExpressionBox = New frmExpressionPanel
            IceExpressionBox.Show()
            IceExpressionBox.TopMost = True
            ' Placed 3 pixels right of and 46 pixels below the chat window's top-left corner.
            IceExpressionBox.Location = New Point(Me.Location.X + 3, Me.Location.Y + 46)
            ' Handlers are attached after Show, so events raised before this line reach no
            ' handler.
            AddHandler IceExpressionBox.e_MeIsClose, AddressOf e_ExpressionBox_Close
            AddHandler IceExpressionBox.e_PictureMouse_Click, AddressOf e_ExpressionBoxPictrue_Click
        Catch ex As Exception

        End Try
       
    End Sub

    Private Sub e_ExpressionBoxPictrue_Click(ByVal PictureCount As UShort)
        ' The picture number selects the file. For example, 7 maps to
        ' StartupPath\ExpressionImage\7.gif. A missing file inserts nothing.
        Dim ExpressionFileFullPath As String = Application.StartupPath & "\ExpressionImage\" & PictureCount.ToString & ".gif"
        If System.IO.File.Exists(ExpressionFileFullPath) Then
            rtxtSend.InsertImageUseImageOle(ExpressionFileFullPath)
        End If
        ' Pending messages are processed before the caret is moved, even when no image was
        ' inserted.
        Application.DoEvents()
        ' Moves the caret to the end so typing continues after the inserted image.
        rtxtSend.Select(rtxtSend.TextLength(), 0)
        rtxtSend.Focus()
    End Sub

    Private Sub e_ExpressionBox_Close()
    End Sub

    Private Sub btnCaptureImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCaptureImage.Click
        ' Shown modally. Only an OK result saves and inserts the image.
        Dim IceCaptureForm As New CSharpWin.CaptureImageTool
        If IceCaptureForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Application.DoEvents()
            ' The Temp folder under the startup path is created on first use.
            Dim SaveFileCapturePath As String = System.IO.Path.Combine(CurrentDirectoryPath, "Temp")
            If My.Computer.FileSystem.DirectoryExists(SaveFileCapturePath) = False Then
                My.Computer.FileSystem.CreateDirectory(SaveFileCapturePath)
            End If
            ' Fixed file name, so each capture overwrites the previous CaptureTemp.jpg before it
            ' is inserted.
            SaveFileCapturePath = System.IO.Path.Combine(SaveFileCapturePath, "CaptureTemp.jpg")
            IceCaptureForm.Image.Save(SaveFileCapturePath, System.Drawing.Imaging.ImageFormat.Jpeg)
            rtxtSend.InsertImageUseImageOle(SaveFileCapturePath)
            rtxtSend.Select(rtxtSend.Text.Length, 0)
            rtxtSend.Focus()
        End If
        ' Disposed whether or not a capture was accepted.
        IceCaptureForm.Dispose()
    End Sub

    Private Sub btnTextFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextFont.Click
        Dim IceOpenFontDialog As New FontDialog
        IceOpenFontDialog.ShowColor = True
        IceOpenFontDialog.ShowApply = False
        IceOpenFontDialog.ShowEffects = True
        IceOpenFontDialog.Color = rtxtSend.ForeColor
        IceOpenFontDialog.Font = rtxtSend.Font
        ' The dialog only offers sizes 6 to 35.
        IceOpenFontDialog.MinSize = 6
        IceOpenFontDialog.MaxSize = 35
        If IceOpenFontDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            rtxtSend.Font = IceOpenFontDialog.Font
            rtxtSend.ForeColor = IceOpenFontDialog.Color
            ' The shared values are updated, so frmChat windows loaded later in this process use
            ' this choice. Windows already open keep their own font.
            TextColor = rtxtSend.ForeColor
            TextFont = rtxtSend.Font

            ' From now on, Load in any frmChat skips the file and uses the shared values.
            TextConfigFirstFlag = True
            Dim ConfigFilePath As String = CurrentDirectoryPath & "\ConfigLib.dll"
            Dim strConfig As String = ""

            ' The old file is read and unmasked first, then deleted. Its text is rebuilt in memory
            ' and written back whole.
            If System.IO.File.Exists(ConfigFilePath) Then
                Dim bytConfig As Byte() = My.Computer.FileSystem.ReadAllBytes(ConfigFilePath)
                For i As UInteger = 0 To bytConfig.Length - 1
                    bytConfig(i) = bytConfig(i) Xor &H80
                Next
                strConfig = System.Text.Encoding.Unicode.GetString(bytConfig)
                System.IO.File.Delete(ConfigFilePath)
            End If

            If strConfig.Contains("[TextFont&TextColor_Start]") And strConfig.Contains("[TextFont&TextColor_End]") Then
                Dim ConfigNewString As String
                ' Text after the end marker, kept so other settings in the file survive.
                ConfigNewString = strConfig.Substring(strConfig.IndexOf("[TextFont&TextColor_End]") + "[TextFont&TextColor_End]".Length)
                ' Text before the start marker. Together with the tail from the line above, it
                ' frames the new section.
                strConfig = strConfig.Substring(0, strConfig.IndexOf("[TextFont&TextColor_Start]"))
                ' Only the text between the markers is replaced; whatever came before and after
                ' them is kept. Black 宋体 at size 11 is written as
                ' "0;0;0;宋体;11;False;False;False;False;True;".
                strConfig = strConfig & "[TextFont&TextColor_Start]" _
                              & TextColor.R & ";" & TextColor.G & ";" & TextColor.B & ";" _
                              & TextFont.Name & ";" _
                              & TextFont.Size & ";" _
                              & TextFont.Italic & ";" _
                              & TextFont.Strikeout & ";" _
                              & TextFont.Underline & ";" _
                              & TextFont.Bold & ";" _
                              & (TextFont.Style = FontStyle.Regular) & ";" _
                              & "[TextFont&TextColor_End]" _
                              & ConfigNewString
                ' Encoded as UTF-16 and masked with the same &H80 XOR, so Load can read it back.
                Dim bytConfig As Byte() = System.Text.Encoding.Unicode.GetBytes(strConfig)
                For i As UInteger = 0 To bytConfig.Length - 1
                    bytConfig(i) = bytConfig(i) Xor &H80
                Next
                ' Writes a new file rather than appending. The old one was deleted above.
                My.Computer.FileSystem.WriteAllBytes(ConfigFilePath, bytConfig, False)
            Else
                ' With no markers found, the section is appended to any existing text. This form
                ' omits the last ";", but both forms read back the same ten fields.
                strConfig = strConfig _
                            & "[TextFont&TextColor_Start]" _
                            & TextColor.R & ";" & TextColor.G & ";" & TextColor.B & ";" _
                            & TextFont.Name & ";" _
                            & TextFont.Size & ";" _
                            & TextFont.Italic & ";" _
                            & TextFont.Strikeout & ";" _
                            & TextFont.Underline & ";" _
                            & TextFont.Bold & ";" _
                            & (TextFont.Style = FontStyle.Regular) _
                            & "[TextFont&TextColor_End]"
                ' Same encoding and masking as the marker branch. When no file existed, the file
                ' holds only this section.
                Dim bytConfig As Byte() = System.Text.Encoding.Unicode.GetBytes(strConfig)
                For i As UInteger = 0 To bytConfig.Length - 1
                    bytConfig(i) = bytConfig(i) Xor &H80
                Next
                My.Computer.FileSystem.WriteAllBytes(ConfigFilePath, bytConfig, False)
            End If
        End If
        
    End Sub
End Class
