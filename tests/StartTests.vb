''' <summary>Jobs 1, 2, 12, 14, 15, 17 and the main window's handlers: frmMain without signing in.</summary>
Public Class StartTests
    ''' <summary>Writes a file of the program in its own format: UTF-16 text, each byte XOR 128.</summary>
    Public Shared Sub WriteProgramFile(ByVal Name As String, ByVal Text As String)
        Directory.CreateDirectory(Path.GetDirectoryName(StartupFile(Name)))
        File.WriteAllBytes(StartupFile(Name), Text.Select(Function(C) C).SelectMany(Function(C) BitConverter.GetBytes(C)).Select(Function(B) CByte(B Xor 128)).ToArray())
    End Sub

    Public Shared Function ReadProgramFile(ByVal Name As String) As String
        Return Text.Encoding.Unicode.GetString(File.ReadAllBytes(StartupFile(Name)).Select(Function(B) CByte(B Xor 128)).ToArray())
    End Function

    <Fact>
    Public Sub StartShowsAddressesSavedOptionsAndUserName()
        If RunsInOwnProcess() Then Return
        WriteProgramFile("ConfigLib.dll", "[MainFormConfig_Start]False;False;False;127.0.0.2;127.0.0.3;127.0.1.9;127.0.2.9;[MainFormConfig_End]")
        WriteProgramFile("Information/Config.dll", "甲;/\1qwasecret")
        Dim Main As frmMain = StartProgram()
        Assert.True(Ui(Function() Main.Visible AndAlso Main.PanelStartup.Visible AndAlso Not Main.PanelUserList.Visible))
        Assert.Equal({"127.0.0.1", "127.0.0.2", "127.0.0.3"}, Ui(Function() Main.cmbMyNetWorkList.Items.Cast(Of String)().OrderBy(Function(A) A).ToArray()))
        Assert.Equal({"False", "False", "127.0.1.9", "127.0.2.9", "甲"}, Ui(Function() {Main.ckbAutoStartup.Checked.ToString(), Main.ckbAutoSignIn.Checked.ToString(), Main.txtUserNetWork2.Text, Main.txtUserNetWork3.Text, Main.cmbMyNameList.Text}))
        Assert.True(Main.NotifyIconMe.Visible)
        WaitForBalloon("软件已启动")
        Assert.Empty(SeenMessages())
    End Sub
End Class
