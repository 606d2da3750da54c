Imports System.Net
Imports System.Net.Sockets

''' <summary>Job 11: sending and receiving a file, with 乙 played by the test.</summary>
Public Class FileTests
    ''' <summary>
    ''' Waits until at least Count windows of type T are visible, then returns the last visible one
    ''' in the list.
    ''' </summary>
    Private Shared Function Shown(Of T As Form)(ByVal Count As Integer) As T
        WaitUntil(Function() OpenForms(Of T)().Where(Function(F) F.Visible).Count() >= Count, "window " & Count & " of " & GetType(T).Name)
        Return OpenForms(Of T)().Where(Function(F) F.Visible).Last()
    End Function

    ''' <summary>Has 乙 offer a file in that slot and returns the offer window.</summary>
    Private Shared Function Offer(ByVal Other As Peer, ByVal Slot As Integer, ByVal Name As String, ByVal Size As Integer) As frmSendFileListener
        ' The offer carries size, slot and the sender's path, for example
        ' [SendFileStart]5,0,/home/乙/unwanted.txt[SendFileEnd]; the window is then found by the
        ' file name in its label.
        Other.Send("[SendFileStart]" & Size & "," & Slot & ",/home/乙/" & Name & "[SendFileEnd]")
        WaitUntil(Function() OpenForms(Of frmSendFileListener)().Any(Function(F) F.Visible AndAlso F.lblName.Text = "文件:" & Name), "the offer of " & Name)
        Return OpenForms(Of frmSendFileListener)().First(Function(F) F.Visible AndAlso F.lblName.Text = "文件:" & Name)
    End Function

    ''' <summary>Presses 接收, picks the folder and returns the port that the answer names.</summary>
    Private Shared Function Agree(ByVal Other As Peer, ByVal Offered As frmSendFileListener, ByVal Slot As Integer, ByVal Folder As String) As Integer
        ' UiLater leaves this thread free to answer the folder dialog that the click opens.
        UiLater(Sub() Offered.btnAgree.PerformClick())
        AnswerDialog(Of FolderBrowserDialog)(Sub(Dialog) Dialog.SelectedPath = Folder)
        ' The answer for a slot ends in ,slot,[SendFileRespondEnd], so waiting on that text picks
        ' the answer to this offer.
        Dim Answer As String = Other.WaitForFrame("," & Slot & ",[SendFileRespondEnd]")
        ' For [SendFileRespondStart]801,0,[SendFileRespondEnd], the text after the start marker is
        ' 801,0,[SendFileRespondEnd], and its first comma field gives 801.
        Return CInt(Answer.Split({"[SendFileRespondStart]"}, StringSplitOptions.None)(1).Split(","c)(0))
    End Function

    ''' <summary>Types the path into Mono's file dialog and presses its Open button.</summary>
    Private Shared Sub ChooseFile(ByVal Dialog As FileDialog, ByVal FilePath As String)
        ' Reads a private instance field of FileDialog by name through reflection; if GetField
        ' finds no such field it returns Nothing, and GetValue then throws.
        Dim Part As Func(Of String, Object) = Function(Name) GetType(FileDialog).GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Dialog)
        DirectCast(Part("fileNameComboBox"), ComboBox).Text = FilePath
        ' Pressing the dialog's own button accepts the typed path as a user would.
        DirectCast(Part("openSaveButton"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub SentFileArrivesWholeOnThePortTheAnswerNames()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = ChatTests.OpenChatWithPeer(Other)
            ' Over 30 MB: the last slot of the file comes after a whole round of three 10 MB slots.
            Dim Source As String = StartupFile("send me.bin")
            ' The upper bound 34999999 makes 35,000,000 bytes, the size the offer frame must name.
            Dim Content(34999999) As Byte
            ' Seed 1 gives the same content on every run.
            Call New Random(1).NextBytes(Content)
            File.WriteAllBytes(Source, Content)
            UiLater(Sub() Chat.btnSendFile.PerformClick())
            AnswerDialog(Of OpenFileDialog)(Sub(Dialog) ChooseFile(Dialog, Source))
            ' The offer names the full path and slot 0, the first file sent in this run.
            Assert.Contains("[SendFileStart]35000000,0," & Source & "[SendFileEnd]", Other.WaitForFrame("[SendFileStart]"))
            Dim Sending As frmSendFileClient = Shown(Of frmSendFileClient)(1)
            Assert.Equal({"文件: send me.bin", "稍后,正在等待对方接收..."}, Ui(Function() {Sending.lblName.Text, Sending.lblStatus.Text}))
            ' Port 800 of 乙 is busy with another file, so it answers 801.
            Dim Receiver As New TcpListener(IPAddress.Parse("127.0.0.3"), 801)
            Receiver.Start()
            Try
                Other.Send("[SendFileRespondStart]801,0,[SendFileRespondEnd]")
                Using Connection As TcpClient = Receiver.AcceptTcpClient(), Arrived As New MemoryStream()
                    ' CopyTo reads until the program closes its side, so Arrived holds everything
                    ' that was sent.
                    Connection.GetStream().CopyTo(Arrived)
                    Assert.True(Content.SequenceEqual(Arrived.ToArray()), "the file arrives whole")
                End Using
            Finally
                ' Finally frees port 801 even when the comparison fails.
                Receiver.Stop()
            End Try
            WaitUntil(Function() Ui(Function() Sending.btnCancel.Text = "完成" AndAlso Sending.lblStatus.Text.StartsWith("发送完成")), "the sender's 完成")
            Ui(Sub() Sending.btnCancel.PerformClick())
            ' Pressing 完成 closes and disposes the sending window.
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
            Dim Receive As Action(Of frmSendFileListener, Integer, String, String) =
                Sub(Offered, Slot, Name, Text)
                    ' The answer names the receiver's port: 800 and up, one a file not yet done.
                    Dim Port As Integer = Agree(Other, Offered, Slot, Folder)
                    ' Here slot 0 gives port 800 and slot 1 gives 801.
                    Assert.Equal(800 + Slot, Port)
                    ' The last byte comes in a read of its own.
                    Using Sender As New TcpClient("127.0.0.2", Port)
                        ' Each character becomes one byte, so the text must stay below code 256 or
                        ' CByte throws; the byte count then equals the offered length.
                        Dim Data() As Byte = Text.Select(Function(C) CByte(AscW(C))).ToArray()
                        Sender.GetStream().Write(Data, 0, Data.Length - 1)
                        ' The pause keeps the final byte apart, so the receiver spends a while
                        ' holding all but one byte.
                        Thread.Sleep(300)
                        Sender.GetStream().Write(Data, Data.Length - 1, 1)
                    End Using
                    WaitUntil(Function() Ui(Function() Offered.btnCancel.Text = "完成" AndAlso Offered.lblStatus.Text.StartsWith("接收完成")), "the receiver's 完成")
                    Assert.Equal(Text, File.ReadAllText(Path.Combine(Folder, Name)))
                End Sub
            ' Each line has 21 characters, so 50,000 lines make 1,050,000, the size offered.
            Dim FirstText As String = String.Concat(Enumerable.Repeat("a first file of 1 MB" & vbLf, 50000))
            Dim First As frmSendFileListener = Offer(Other, 0, "notes.txt", FirstText.Length)
            ' A folder dialog closed with Cancel leaves the offer, with 接收 to press again.
            UiLater(Sub() First.btnAgree.PerformClick())
            ' The second argument closes the folder dialog with Cancel instead of OK.
            AnswerDialog(Of FolderBrowserDialog)(Sub(Dialog) Dialog.SelectedPath = Folder, DialogResult.Cancel)
            WaitUntil(Function() Ui(Function() First.btnAgree.Enabled), "接收 to press again")
            Receive(First, 0, "notes.txt", FirstText)
            Dim SecondText As String = "second file, before the first is done"
            ' This offer comes while the first window is still open, so it takes slot 1 and port
            ' 801.
            Receive(Offer(Other, 1, "more notes.txt", SecondText.Length), 1, "more notes.txt", SecondText)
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
            Dim Unwanted As frmSendFileListener = Offer(Other, 0, "unwanted.txt", 5)
            ' The cancel brings up the confirmation text checked next, after which the offer
            ' window is gone.
            Ui(Sub() Unwanted.btnCancel.PerformClick())
            WaitForMessage("确定要取消接收?")
            Assert.True(Unwanted.IsDisposed)
            Dim Folder As String = StartupFile("Received")
            Directory.CreateDirectory(Folder)
            ' Port 800 held by another program: the receiver says that it failed.
            Dim Holder As New TcpListener(IPAddress.Parse("127.0.0.2"), 800)
            Holder.Start()
            Try
                ' With no other file under way the answer names 800, the port held here, so the
                ' receiver cannot listen and reports failure.
                Assert.Equal(800, Agree(Other, Offer(Other, 3, "busy.txt", 5), 3, Folder))
                WaitForMessage("抱歉,文件接收失败...")
            Finally
                Holder.Stop()
            End Try
            ' A receiver waiting for the sender still takes the cancel.
            Dim Waiting As frmSendFileListener = Offer(Other, 1, "waiting.txt", 5)
            ' After agreeing, the receiver waits for a connection that never comes; the cancel
            ' must still end it.
            Agree(Other, Waiting, 1, Folder)
            UiLater(Sub() Waiting.btnCancel.PerformClick())
            WaitUntil(Function() Waiting.IsDisposed, "the waiting receiver to go")
            ' A sender that closes the connection before the whole file is there: the receiver goes.
            Dim Cut As frmSendFileListener = Offer(Other, 2, "cut.txt", 100000)
            ' Agree returns the port to connect to on the program's address.
            Using Sender As New TcpClient("127.0.0.2", Agree(Other, Cut, 2, Folder))
                Sender.GetStream().Write(New Byte(999) {}, 0, 1000)
            End Using
            WaitUntil(Function() Cut.IsDisposed, "the cut receiver to go")
            Dim Chat As frmChat = ChatTests.OpenChat(Main, "乙")
            File.WriteAllText(StartupFile("unsent.txt"), "never sent")
            UiLater(Sub() Chat.btnSendFile.PerformClick())
            AnswerDialog(Of OpenFileDialog)(Sub(Dialog) ChooseFile(Dialog, StartupFile("unsent.txt")))
            Dim Sending As frmSendFileClient = Shown(Of frmSendFileClient)(1)
            ' Answered with a port where nothing listens, the sender stops trying.
            Other.Send("[SendFileRespondStart]801,0,[SendFileRespondEnd]")
            ' Two seconds pass before the BusySeconds check, so it covers time the sender spent
            ' after the failed connection.
            Thread.Sleep(2000)
            Assert.InRange(BusySeconds(2), 0, 1)
            Ui(Sub() Sending.btnCancel.PerformClick())
            WaitForMessage("确定要取消发送?")
            ' The cancel reaches 乙 as a frame naming slot 0.
            Assert.Contains("[SendMatterStart][SendFileCancelStart]0[SendFileCancelEnd][SendMatterEnd]", Other.WaitForFrame("[SendFileCancelStart]"))
            Assert.True(Sending.IsDisposed)
            ' A receiver that goes mid-file: one message, and the sender and its reader stop.
            File.WriteAllBytes(StartupFile("big.bin"), New Byte(34999999) {})
            UiLater(Sub() Chat.btnSendFile.PerformClick())
            AnswerDialog(Of OpenFileDialog)(Sub(Dialog) ChooseFile(Dialog, StartupFile("big.bin")))
            Shown(Of frmSendFileClient)(1)
            Dim Receiver As New TcpListener(IPAddress.Parse("127.0.0.3"), 801)
            Receiver.Start()
            Try
                Other.Send("[SendFileRespondStart]801,0,[SendFileRespondEnd]")
                Using Connection As TcpClient = Receiver.AcceptTcpClient()
                    ' Reads at most 100,000 bytes, so most of the file is still unsent when the
                    ' connection goes.
                    Connection.GetStream().Read(New Byte(99999) {}, 0, 100000)
                    ' Linger on with a zero timeout makes the close reset the connection instead
                    ' of ending it gracefully, so the sender's writes fail mid-file.
                    Connection.LingerState = New LingerOption(True, 0)
                End Using
            Finally
                Receiver.Stop()
            End Try
            WaitForMessage("抱歉,文件发送失败...")
            Assert.InRange(BusySeconds(3), 0, 1)
            ' The failure message must appear exactly once among the messages seen.
            Assert.Single(SeenMessages(), "抱歉,文件发送失败...")
        End Using
    End Sub
End Class
