Imports System.Net
Imports System.Net.Sockets

''' <summary>Job 11: sending and receiving a file, with 乙 played by the test.</summary>
Public Class FileTests
    Private Shared Function Shown(Of T As Form)(ByVal Count As Integer) As T
        WaitUntil(Function() OpenForms(Of T)().Where(Function(F) F.Visible).Count() >= Count, "window " & Count & " of " & GetType(T).Name)
        Return OpenForms(Of T)().Where(Function(F) F.Visible).Last()
    End Function

    ''' <summary>Types the path into Mono's file dialog and presses its Open button.</summary>
    Private Shared Sub ChooseFile(ByVal Dialog As FileDialog, ByVal FilePath As String)
        Dim Part As Func(Of String, Object) = Function(Name) GetType(FileDialog).GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Dialog)
        DirectCast(Part("fileNameComboBox"), ComboBox).Text = FilePath
        DirectCast(Part("openSaveButton"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub SentFileArrivesWholeOnThePortTheAnswerNames()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = ChatTests.OpenChatWithPeer(Other)
            Dim Source As String = StartupFile("send me.txt")
            File.WriteAllText(Source, "line 1" & vbLf & "line 2" & vbLf & "line 3")
            UiLater(Sub() Chat.btnSendFile.PerformClick())
            AnswerDialog(Of OpenFileDialog)(Sub(Dialog) ChooseFile(Dialog, Source))
            Assert.Contains("[SendFileStart]20,0," & Source & "[SendFileEnd]", Other.WaitForFrame("[SendFileStart]"))
            Dim Sending As frmSendFileClient = Shown(Of frmSendFileClient)(1)
            Assert.Equal({"文件: send me.txt", "稍后,正在等待对方接收..."}, Ui(Function() {Sending.lblName.Text, Sending.lblStatus.Text}))
            ' Port 800 of 乙 is busy with another file, so it answers 801.
            Dim Receiver As New TcpListener(IPAddress.Parse("127.0.0.3"), 801)
            Receiver.Start()
            Try
                Other.Send("[SendFileRespondStart]801,0,[SendFileRespondEnd]")
                Using Connection As TcpClient = Receiver.AcceptTcpClient(), Arrived As New MemoryStream()
                    Connection.GetStream().CopyTo(Arrived)
                    Assert.Equal(File.ReadAllBytes(Source), Arrived.ToArray())
                End Using
            Finally
                Receiver.Stop()
            End Try
            WaitUntil(Function() Ui(Function() Sending.btnCancel.Text = "完成" AndAlso Sending.lblStatus.Text.StartsWith("发送完成")), "the sender's 完成")
            Ui(Sub() Sending.btnCancel.PerformClick())
            Assert.True(Sending.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ReceivedFilesArriveWholeInChosenFolder()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            StartProgram()
            Other.JoinProgram()
            Dim Folder As String = StartupFile("Received")
            Directory.CreateDirectory(Folder)
            Dim Receive As Func(Of Integer, String, String, frmSendFileListener) =
                Function(Slot, Name, Text)
                    Other.Send("[SendFileStart]" & Text.Length & "," & Slot & ",/home/乙/" & Name & "[SendFileEnd]")
                    Dim Offer As frmSendFileListener = Shown(Of frmSendFileListener)(Slot + 1)
                    Assert.Equal("文件:" & Name, Ui(Function() Offer.lblName.Text))
                    UiLater(Sub() Offer.btnAgree.PerformClick())
                    AnswerDialog(Of FolderBrowserDialog)(Sub(Dialog) Dialog.SelectedPath = Folder)
                    ' The answer names the receiver's port: 800 and up, one a file not yet done.
                    Dim Answer As String = Other.WaitForFrame("[SendFileRespondStart]" & (800 + Slot) & "," & Slot & ",[SendFileRespondEnd]")
                    Using Sender As New TcpClient("127.0.0.2", 800 + Slot)
                        Dim Data() As Byte = Text.Select(Function(C) CByte(AscW(C))).ToArray()
                        Sender.GetStream().Write(Data, 0, Data.Length)
                    End Using
                    WaitUntil(Function() Ui(Function() Offer.btnCancel.Text = "完成" AndAlso Offer.lblStatus.Text.StartsWith("接收完成")), "the receiver's 完成")
                    Assert.Equal(Text, File.ReadAllText(Path.Combine(Folder, Name)))
                    Return Offer
                End Function
            Dim First As frmSendFileListener = Receive(0, "notes.txt", String.Concat(Enumerable.Repeat("a first file of 1 MB" & vbLf, 50000)))
            Receive(1, "more notes.txt", "second file, before the first is done")
            Ui(Sub() First.btnCancel.PerformClick())
            Assert.True(First.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub EitherSideCancels()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Main As frmMain = StartProgram()
            Other.JoinProgram()
            Other.Send("[SendFileStart]5,0,/home/乙/unwanted.txt[SendFileEnd]")
            Dim Offer As frmSendFileListener = Shown(Of frmSendFileListener)(1)
            Ui(Sub() Offer.btnCancel.PerformClick())
            WaitForMessage("确定要取消接收?")
            Assert.True(Offer.IsDisposed)
            Dim Chat As frmChat = ChatTests.OpenChat(Main, "乙")
            File.WriteAllText(StartupFile("unsent.txt"), "never sent")
            UiLater(Sub() Chat.btnSendFile.PerformClick())
            AnswerDialog(Of OpenFileDialog)(Sub(Dialog) ChooseFile(Dialog, StartupFile("unsent.txt")))
            Dim Sending As frmSendFileClient = Shown(Of frmSendFileClient)(1)
            Ui(Sub() Sending.btnCancel.PerformClick())
            WaitForMessage("确定要取消发送?")
            Assert.Contains("[SendMatterStart][SendFileCancelStart]0[SendFileCancelEnd][SendMatterEnd]", Other.WaitForFrame("[SendFileCancelStart]"))
            Assert.True(Sending.IsDisposed)
        End Using
    End Sub
End Class
