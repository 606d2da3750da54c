''' <summary>Jobs 1, 2, 12, 14, 15, 17 and the main window's handlers: frmMain without signing in.</summary>
Public Class StartTests
    ''' <summary>Writes a file of the program in its own format: UTF-16 text, each byte XOR 128.</summary>
    Public Shared Sub WriteProgramFile(ByVal Name As String, ByVal Text As String)
        Directory.CreateDirectory(Path.GetDirectoryName(StartupFile(Name)))
        ' BitConverter gives each character's two bytes in the host's byte order, and each byte is
        ' XORed with 128; for A (U+0041) on a little-endian host that is C1 80. ReadProgramFile
        ' decodes with little-endian Encoding.Unicode, so the two round-trip on such hosts.
        File.WriteAllBytes(StartupFile(Name), Text.Select(Function(C) C).SelectMany(Function(C) BitConverter.GetBytes(C)).Select(Function(B) CByte(B Xor 128)).ToArray())
    End Sub

    Public Shared Function ReadProgramFile(ByVal Name As String) As String
        ' XOR with 128 a second time gives each byte back before the UTF-16 decode.
        Return Text.Encoding.Unicode.GetString(File.ReadAllBytes(StartupFile(Name)).Select(Function(B) CByte(B Xor 128)).ToArray())
    End Function

    <Fact>
    Public Sub StartShowsAddressesSavedOptionsAndUserName()
        If RunsInOwnProcess() Then Return
        ' Between the tags the record holds three flags and four addresses, split by ';'; the last
        ' two addresses are expected back in txtUserNetWork2 and txtUserNetWork3.
        WriteProgramFile("ConfigLib.dll", "[MainFormConfig_Start]False;False;False;127.0.0.2;127.0.0.3;127.0.1.9;127.0.2.9;[MainFormConfig_End]")
        WriteProgramFile("Information/Config.dll", "甲;/\1qwasecret")
        Dim Main As frmMain = StartProgram()
        Assert.True(Ui(Function() Main.Visible AndAlso Main.PanelStartup.Visible AndAlso Not Main.PanelUserList.Visible))
        ' Sorting first makes the check independent of the order the addresses come in.
        Assert.Equal({"127.0.0.1", "127.0.0.2", "127.0.0.3"}, Ui(Function() Main.cmbMyNetWorkList.Items.Cast(Of String)().OrderBy(Function(A) A).ToArray()))
        Assert.Equal({"False", "False", "127.0.1.9", "127.0.2.9", "甲"}, Ui(Function() {Main.ckbAutoStartup.Checked.ToString(), Main.ckbAutoSignIn.Checked.ToString(), Main.txtUserNetWork2.Text, Main.txtUserNetWork3.Text, Main.cmbMyNameList.Text}))
        Assert.True(Main.NotifyIconMe.Visible)
        WaitForBalloon("软件已启动")
        Assert.Empty(SeenMessages())
    End Sub

    ''' <summary>
    ''' Starts a copy from this folder through a copy of the runtime named FennoZo: Mono lists
    ''' another process under its runtime's file name, and CheckPrecess looks for FennoZo.
    ''' </summary>
    Private Shared Function StartCopy() As Process
        Dim Runtime As String = StartupFile("FennoZo")
        ' The runtime copy is made once per folder; later calls reuse the file.
        If Not File.Exists(Runtime) Then Process.Start("cp", "/usr/bin/mono-sgen """ & Runtime & """").WaitForExit()
        Dim Copy As Process = Process.Start(New ProcessStartInfo(Runtime, """" & StartupFile("FennoZo.exe") & """") With
                                            {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        ' Returns only once the process is listed as FennoZo, so a copy started next can already
        ' find it.
        WaitUntil(Function() Process.GetProcessesByName("FennoZo").Any(Function(Running) Running.Id = Copy.Id), "a FennoZo process")
        Return Copy
    End Function

    ''' <summary>Clicks that button of the copy's Yes/No box 警告.</summary>
    Private Shared Sub AnswerWarning(ByVal Button As String)
        WaitUntil(Function() OnScreen("^" & Button & "$"), "the box 警告")
        ' The button is found as a window named exactly by its text; %1 is the first window found,
        ' and the click lands 10 pixels into it.
        XDoTool("search --name ^" & Button & "$ mousemove --window %1 10 10 click 1")
    End Sub

    <Fact>
    Public Sub SecondCopyAsksAndEndsOneOfTwo()
        If RunsInOwnProcess() Then Return
        ' Every copy stays in the list so Finally can kill any still running after a failed
        ' assertion.
        Dim Copies As New List(Of Process)
        Try
            Copies.Add(StartCopy())
            Thread.Sleep(3000)
            Copies.Add(StartCopy())
            ' Yes: the copy started before goes.
            AnswerWarning("Yes")
            Assert.True(Copies(0).WaitForExit(10000))
            Copies.Add(StartCopy())
            ' No: the copy started last goes.
            AnswerWarning("No")
            Assert.True(Copies(2).WaitForExit(10000))
            Assert.False(Copies(1).HasExited)
        Finally
            For Each Copy As Process In Copies.Where(Function(Running) Not Running.HasExited)
                Copy.Kill()
            Next
        End Try
    End Sub

    <Fact>
    Public Sub CloseHidesMainWindowToTray()
        If RunsInOwnProcess() Then Return
        Dim Main As frmMain = StartProgram()
        Assert.True(OnScreen(MainTitle))
        ' Closing leaves the form undisposed: it drops off the taskbar and the screen, and a
        ' balloon reports it.
        Ui(Sub() Main.Close())
        Assert.Equal({False, False}, Ui(Function() {Main.ShowInTaskbar, Main.IsDisposed}))
        WaitForBalloon("软件已最小化")
        Assert.False(OnScreen(MainTitle))
        Assert.Equal("双击我可显示主窗口", Main.NotifyIconMe.Text)
    End Sub

    <Fact>
    Public Sub SettingsButtonShowsItsMessage()
        If RunsInOwnProcess() Then Return
        Dim Main As frmMain = StartProgram()
        Ui(Sub() Main.btnFigSetting.PerformClick())
        WaitForMessage("功能完善中,请继续关注,谢谢你的支持^_^")
    End Sub

    <Fact>
    Public Sub TrayMenuAboutHelpSettingsShowAndQuit()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3"), Later As New Peer("丙", "127.0.0.4")
            Dim Main As frmMain = StartProgram()
            ' Posted, not sent: the about box is modal, and Ui would wait until it closed.
            UiLater(Sub() Main.关于本软件ToolStripMenuItem.PerformClick())
            WaitUntil(Function() OpenForms(Of frmAbout)().Any(Function(About) About.Visible), "the about box")
            Dim AboutBox As frmAbout = OpenForms(Of frmAbout)().First()
            Assert.Equal("LanChat V1.0", Ui(Function() AboutBox.lblName.Text))
            Ui(Sub() AboutBox.btnOK.PerformClick())
            WaitUntil(Function() Not AboutBox.Visible, "the about box to close")
            Ui(Sub() Main.帮助ToolStripMenuItem.PerformClick())
            WaitForMessage("相关软件的使用问题")
            ' The menu item turns the autostart option off; the check reads only the three saved
            ' flags and the start of the first address.
            Ui(Sub() Main.开机与系统一起启动ToolStripMenuItem.PerformClick())
            Assert.False(Ui(Function() Main.ckbAutoStartup.Checked))
            Assert.Contains("[MainFormConfig_Start]False;False;False;127.0.0.", ReadProgramFile("ConfigLib.dll"))
            Other.JoinProgram()
            Ui(Sub() Main.Close())
            Ui(Sub() Main.显示主窗口ToolStripMenuItem.PerformClick())
            WaitForBalloon("主窗口已显示")
            Assert.True(OnScreen(MainTitle))
            ' The signed-in list is back, and a copy that signs in afterwards joins it.
            Assert.Equal({True, False}, Ui(Function() {Main.PanelUserList.Visible, Main.PanelStartup.Visible}))
            Later.Send("[UserJoin]")
            Later.WaitForFrame("[UserJoinOk]")
            WaitUntil(Function() PeerTests.ListedUsers(Main).SequenceEqual({"甲", "乙", "丙"}), "丙 in the list")
            ' 退出程序 asks first; No keeps the program.
            Replies("确定要退出本软件?") = DialogResult.No
            Ui(Sub() Main.退出程序ToolStripMenuItem.PerformClick())
            Assert.True(Ui(Function() Main.Visible))
            Replies("确定要退出本软件?") = DialogResult.Yes
            ' Posted, so the test thread does not wait on a click whose Yes ends the program.
            UiLater(Sub() Main.退出程序ToolStripMenuItem.PerformClick())
            ' The quit sends 乙 a [UserLeft] frame naming the own user and address.
            Assert.Contains("[UserSendStart]甲,127.0.0.2[UserSendEnd]", Other.WaitForFrame("[UserLeft]"))
            WaitUntil(Function() Main.IsDisposed, "the program's end")
            ' The icon leaves the tray while the message loop runs: at exit Mono's finalizer waits for it.
            Assert.False(Main.NotifyIconMe.Visible)
            ' The listener's end of the program's own connection, closed by the quit, reads no more.
            Assert.InRange(BusySeconds(2), 0, 1)
        End Using
    End Sub

    <Fact>
    Public Sub AutoStartShortcutAndHiddenAutoSignIn()
        If RunsInOwnProcess() Then Return
        WriteProgramFile("ConfigLib.dll", "[MainFormConfig_Start]False;True;True;127.0.0.2;;;;[MainFormConfig_End]")
        WriteProgramFile("Information/Config.dll", "甲;/\1qwasecret")
        ' Mono has no Startup folder (""), so the shortcut goes to the root folder.
        Dim Shortcut As String = "/" & Path.GetFileNameWithoutExtension(Application.ExecutablePath) & ".lnk"
        Dim Main As frmMain = StartProgram()
        ' Whether the window stays off the screen when FormLoad hides it is up to the host.
        Assert.Equal({"True", "甲"}, Ui(Function() {Main.ckbShowForm.Checked.ToString(), Main.UserChatBoxList(0).LabelText}))
        Using Client As New Net.Sockets.TcpClient("127.0.0.2", 888)
            Assert.True(Client.Connected)
        End Using
        ' With the first flag False, no shortcut exists at start.
        Assert.False(File.Exists(Shortcut))
        Ui(Sub() Main.ckbAutoStartup.Checked = True)
        ' Checking the box writes a shortcut whose text names the executable as its target;
        ' unchecking deletes it.
        Assert.Contains("TargetPath=" & Application.ExecutablePath, File.ReadAllText(Shortcut))
        Ui(Sub() Main.ckbAutoStartup.Checked = False)
        Assert.False(File.Exists(Shortcut))
        Assert.DoesNotContain("设置自启动失败", SeenMessages())
        Assert.DoesNotContain(SeenMessages(), Function(Seen) Seen.StartsWith("登入失败"))
    End Sub

    <Fact>
    Public Sub MainWindowDragsAndLongListScrolls()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Main As frmMain = StartProgram()
            Dim Home As Point = Ui(Function() Main.Location)
            Dim Spot As Point = ScreenPoint(Main, 6, 6)
            ' Presses 6 pixels into the window, moves 10,10 and then 30,20 from the press, and
            ' releases; the window must end exactly 30 right and 20 down.
            XDoTool(String.Format("mousemove {0} {1} mousedown 1 mousemove {2} {3} mousemove {4} {5} mouseup 1", Spot.X, Spot.Y, Spot.X + 10, Spot.Y + 10, Spot.X + 30, Spot.Y + 20))
            WaitUntil(Function() Ui(Function() Main.Location) = New Point(Home.X + 30, Home.Y + 20), "the dragged window")
            Other.JoinProgram()
            For Number As Integer = 10 To 25
                Dim More As New Peer("用户" & Number, "127.0.0." & Number)
                More.Send("[UserJoinOk]")
                More.Dispose()
            Next
            WaitUntil(Function() Ui(Function() Main.PanelUserList.Controls.Count = 18 AndAlso Main.VScrollBar.Visible), "a list longer than the window")
            Ui(Sub() Main.Focus())
            Dim Wheel As Point = ScreenPoint(Main, 6, 6)
            ' In X11 button 5 is a wheel step down and button 4 a step up; one step moves the list
            ' 25 pixels.
            XDoTool(String.Format("mousemove {0} {1} click 5", Wheel.X, Wheel.Y))
            WaitUntil(Function() Ui(Function() Main.PanelUserList.Top) = -25, "the list a wheel step down")
            XDoTool("click 4")
            WaitUntil(Function() Ui(Function() Main.PanelUserList.Top) = 0, "the list a wheel step up")
            ' Mono raises Scroll more than once a click: the list moves down in steps of 25.
            Dim Arrow As Point = ScreenPoint(Main.VScrollBar, -1, Ui(Function() Main.VScrollBar.Height) - 5)
            XDoTool(String.Format("mousemove {0} {1} click 1", Arrow.X, Arrow.Y))
            ' Any negative multiple of 25 passes, however many times Scroll fired.
            WaitUntil(Function() Ui(Function() Main.PanelUserList.Top < 0 AndAlso Main.PanelUserList.Top Mod 25 = 0), "the list moved by the scroll bar")
        End Using
    End Sub
End Class
