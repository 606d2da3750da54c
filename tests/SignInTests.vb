Imports System.Net.Sockets

''' <summary>Job 3 and job 16: signing in, the password file's check and the online check.</summary>
Public Class SignInTests
    <Fact>
    Public Sub FirstSignInSavesUserAndStartsListener()
        ' RunsInOwnProcess reruns this test in a fresh mono process and returns True in the
        ' runner, so this body runs only in that child process.
        If RunsInOwnProcess() Then Return
        Dim Main As frmMain = StartProgram()
        SignIn("甲", "127.0.0.2", "127.0.0.3")
        ' SignIn always types secret, so the saved record is the name and that password, joined by
        ' the text the program puts between them.
        Assert.Equal("甲;/\1qwasecret", StartTests.ReadProgramFile("Information/Config.dll"))
        WaitUntil(Function() Ui(Function() Main.PanelUserList.Visible AndAlso Not Main.PanelStartup.Visible AndAlso Main.UserChatBoxList(0).LabelText = "甲"), "the own box")
        ' The connection only succeeds once the listener is up on the signed-in address and port
        ' 888.
        Using Client As New TcpClient("127.0.0.2", 888)
            Assert.True(Client.Connected)
        End Using
        WaitForMessage("搜索用户完毕", 60)
    End Sub

    <Fact>
    Public Sub SignInRefusesEmptyFieldsAndWrongNameOrPassword()
        If RunsInOwnProcess() Then Return
        ' With a saved record in place, sign-in checks the typed pair against it instead of saving
        ' a new user.
        StartTests.WriteProgramFile("Information/Config.dll", "甲;/\1qwasecret")
        Dim Main As frmMain = StartProgram()
        ' Counts messages before the click and returns the first one seen after it, so each
        ' attempt gets its own message while older ones stay listed.
        Dim Attempt As Func(Of String, String, String) =
            Function(UserName, PassWord)
                Dim Before As Integer = SeenMessages().Length
                Ui(Sub()
                       Main.cmbMyNameList.Text = UserName
                       Main.txtPassWord.Text = PassWord
                       Main.btnSingIn.PerformClick()
                   End Sub)
                WaitUntil(Function() SeenMessages().Length > Before, "a message")
                Return SeenMessages()(Before)
            End Function
        Assert.StartsWith("你还没有用户名", Attempt("", "secret"))
        Assert.Equal("密码栏不能为空,请重新输入...", Attempt("甲", ""))
        Assert.Equal("用户名或密码输入错误,请重新输入", Attempt("乙", "secret"))
        Assert.Equal("用户名或密码输入错误,请重新输入", Attempt("甲", "wrong"))
        Assert.True(Ui(Function() Main.PanelStartup.Visible AndAlso Main.txtPassWord.Text = ""))
        ' No refused attempt rewrote the saved record, and the right pair still signs in.
        Assert.Equal("甲;/\1qwasecret", StartTests.ReadProgramFile("Information/Config.dll"))
        SignIn("甲", "127.0.0.2")
        WaitUntil(Function() Ui(Function() Main.PanelUserList.Visible AndAlso Not Main.PanelStartup.Visible), "the user list")
    End Sub

    <Fact>
    Public Sub OnlineCheckFailureBringsSignInPanelBack()
        If RunsInOwnProcess() Then Return
        ' An address of its own that can stop answering: 127.0.0.x always answers on loopback.
        IpCommand("link add lanchat0 type veth peer name lanchat1")
        Try
            IpCommand("addr add 10.77.0.1/24 dev lanchat0")
            IpCommand("link set lanchat0 up")
            IpCommand("link set lanchat1 up")
            Dim Main As frmMain = StartProgram()
            SignIn("甲", "10.77.0.1")
            WaitForMessage("搜索用户完毕")
            Assert.True(Ui(Function() Main.timCheckMeOnline.Enabled AndAlso Main.PanelUserList.Visible))
            ' A 300 ms interval brings the next online check soon after the address goes.
            Ui(Sub() Main.timCheckMeOnline.Interval = 300)
            IpCommand("addr del 10.77.0.1/24 dev lanchat0")
            IpCommand("route add 10.77.0.0/24 dev lanchat0")
            WaitForMessage("你的网络异常")
            WaitUntil(Function() Ui(Function() Main.PanelStartup.Visible AndAlso Not Main.PanelUserList.Visible AndAlso Not Main.timCheckMeOnline.Enabled), "the sign-in panel")
        Finally
            IpCommand("link del lanchat0")
        End Try
    End Sub

    Private Shared Sub IpCommand(ByVal Arguments As String)
        Using Ip As Process = Process.Start(New ProcessStartInfo("ip", Arguments) With {.UseShellExecute = False})
            Ip.WaitForExit()
            ' A nonzero exit code from ip fails the test at the setup step that went wrong.
            Assert.Equal(0, Ip.ExitCode)
        End Using
    End Sub
End Class
