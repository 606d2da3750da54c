''' <summary>Jobs 5 to 10 and the chat window's own handlers, with 乙 played by the test.</summary>
Public Class ChatTests
    ''' <summary>Double-clicks the user's box in the list, as a user opens a chat.</summary>
    Public Shared Function OpenChat(ByVal Main As frmMain, ByVal UserName As String) As frmChat
        ' Takes the first box in the user list whose LabelText equals the name; First throws if
        ' the peer has not joined, so the test fails here rather than later.
        Dim Box As UserInformationBox = Ui(Function() Main.PanelUserList.Controls.OfType(Of UserInformationBox)().First(Function(B) B.LabelText = UserName))
        ' Clicks the box's label twice, the double click that opens a chat with that user.
        Click(Box.lblText, 2)
        ' The chat window is matched by its caption, which must equal the user name; the next line
        ' uses the same filter once such a window is visible.
        WaitUntil(Function() OpenForms(Of frmChat)().Any(Function(Chat) Chat.Visible AndAlso Chat.Text = UserName), "the chat window")
        Return OpenForms(Of frmChat)().First(Function(Chat) Chat.Visible AndAlso Chat.Text = UserName)
    End Function

    ''' <summary>
    ''' Starts the program, has the peer join it and opens a chat with it, so a test begins with a
    ''' live window for that peer.
    ''' </summary>
    Public Shared Function OpenChatWithPeer(ByVal Other As Peer) As frmChat
        Dim Main As frmMain = StartProgram()
        Other.JoinProgram()
        Return OpenChat(Main, Other.Name)
    End Function

    <Fact>
    Public Sub ChatShowsTalkInBothWindows()
        ' The body runs only when RunsInOwnProcess returns False, the same guard every test here
        ' opens with.
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = OpenChatWithPeer(Other)
            Ui(Sub()
                   Chat.rtxtSend.Text = "hello there"
                   Chat.btnSend.PerformClick()
               End Sub)
            ' 乙 gets the talk as UTF-16 text made of the RTF bytes; TalkRtf turns it back into RTF
            ' so the typed words can be found.
            Assert.Contains("hello there", Peer.TalkRtf(Other.WaitForFrame("[UserTalkStart]")))
            ' The pattern accepts the "->>我说:" header before or after the words, and (.|\n)* lets
            ' the match run across line breaks, which . alone does not.
            Assert.Matches("->>我说:(.|\n)*hello there|hello there(.|\n)*->>我说:", Ui(Function() Chat.rtxtReceive.Text))
            Assert.Equal("", Ui(Function() Chat.rtxtSend.Text))
            ' With the box now empty, a second send must be refused with a message instead of a
            ' frame.
            Ui(Sub() Chat.btnSend.PerformClick())
            WaitForMessage("不能发送空信息...")
            ' The receiver's window opens by itself.
            Ui(Sub() Chat.bntFormExit.PerformClick())
            ' This RTF has 17 characters, an odd count, so TalkMatter adds one byte and
            ' [SendMessageAddOneBit], and the test covers a padded talk.
            Other.Send(Peer.TalkMatter("{\rtf1\ansi hi 1}"))
            ' No window for 乙 is open now, so the talk must make a new one that shows the header
            ' naming 乙 and the words.
            WaitUntil(Function() OpenForms(Of frmChat)().Any(Function(Again) Again.Visible AndAlso Ui(Function() Again.rtxtReceive.Text.Contains("->>乙_对我说:") AndAlso Again.rtxtReceive.Text.Contains("hi 1"))), "the talk in a new window")
        End Using
    End Sub

    <Fact>
    Public Sub TodaysTalkIsBackWhenChatOpensAgain()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = OpenChatWithPeer(Other)
            ' This RTF has 26 characters, an even count, so it goes without the padding byte.
            Other.Send(Peer.TalkMatter("{\rtf1\ansi remember this}"))
            WaitUntil(Function() Ui(Function() Chat.rtxtReceive.Text.Contains("remember this")), "the talk")
            Ui(Sub() Chat.bntFormExit.PerformClick())
            ' Reopens the chat from ProgramForm; NotSame then shows a fresh window rather than the
            ' old one shown again.
            Dim Again As frmChat = OpenChat(ProgramForm, "乙")
            Assert.NotSame(Chat, Again)
            Assert.Contains("remember this", Ui(Function() Again.rtxtReceive.Text))
        End Using
    End Sub

    ''' <summary>Watches a chat window for 4 seconds: the places it took while shaking.</summary>
    Private Shared Function Shaking(ByVal Chat As frmChat) As HashSet(Of Point)
        ' A set counts each location once, so its size is the number of distinct places the window
        ' took.
        Dim Places As New HashSet(Of Point)
        Dim Deadline As Date = Date.Now.AddSeconds(4)
        Do While Date.Now < Deadline
            Places.Add(Ui(Function() Chat.Location))
            ' Sampling about every 5 ms over 4 seconds catches the window between its moves.
            Thread.Sleep(5)
        Loop
        Return Places
    End Function

    <Fact>
    Public Sub ShakeShakesBothWindows()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = OpenChatWithPeer(Other)
            ' The click goes through UiLater, so sampling starts while the shake runs.
            UiLater(Sub() Chat.btnFormShake.PerformClick())
            ' More than five distinct places means the window kept moving, not that it stood still
            ' or jumped once.
            Assert.True(Shaking(Chat).Count > 5)
            ' The shake goes to 乙 as a matter holding only the vibration markers around one space.
            Assert.Contains("[SendMatterStart][SendFormVibrationStart] [SendFormVibrationEnd][SendMatterEnd]", Other.WaitForFrame("[SendFormVibrationStart]"))
            ' Send wraps these markers in a full frame from 乙, so this is the peer asking the
            ' program to shake.
            Other.Send("[SendFormVibrationStart] [SendFormVibrationEnd]")
            Assert.True(Shaking(Chat).Count > 5)
            ' TopMost turning False is taken as the end of the shake.
            WaitUntil(Function() Not Ui(Function() Chat.TopMost), "the end of the shake")
        End Using
    End Sub

    <Fact>
    Public Sub EmoticonPagesAndClickPutThatPictureInMessage()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = OpenChatWithPeer(Other)
            ' Removing 211.gif makes the second cell of page 5 fall back to the stock picture
            ' checked below.
            File.Delete(StartupFile("ExpressionImage/211.gif"))
            ' Presses the emoticon button and returns the visible panel; it is needed twice
            ' because a click on a cell closes the panel.
            Dim OpenPanel As Func(Of frmExpressionPanel) =
                Function()
                    Ui(Sub() Chat.btnExpression.PerformClick())
                    WaitUntil(Function() OpenForms(Of frmExpressionPanel)().Any(Function(P) P.Visible), "the emoticon panel")
                    Return OpenForms(Of frmExpressionPanel)().First(Function(P) P.Visible)
                End Function
            Dim Panel As frmExpressionPanel = OpenPanel()
            ' 42 pictures a page, each from its own file.
            Assert.Equal(Enumerable.Repeat(1, 42), Ui(Function() Panel.Panel1.Controls.OfType(Of PictureBox)().Select(Function(P) P.Image.Width).ToArray()))
            ' Back, pressed while the next page still loads, shows its own page, and nothing fails.
            Dim Failures As New List(Of Exception)
            ' Exceptions thrown on the UI thread are collected instead of ending the run, so their
            ' count can be checked after the two clicks.
            Ui(Sub() AddHandler Application.ThreadException, Sub(sender, e) Failures.Add(e.Exception))
            ' Kept to tell when the page has been built anew: the control at index 0 must then be
            ' a different one.
            Dim FirstCell As Control = Panel.Panel1.Controls(0)
            Dim NextSpot As Point = ScreenPoint(Panel.btnNextPage), BackSpot As Point = ScreenPoint(Panel.btnBackPage)
            ' Both clicks wait while the program is busy, so back comes in while next still loads.
            Dim Busy As New ManualResetEvent(False)
            UiLater(Sub()
                        Busy.Set()
                        Thread.Sleep(500)
                    End Sub)
            Busy.WaitOne()
            XDoTool(String.Format("mousemove {0} {1} click 1 mousemove {2} {3} click 1", NextSpot.X, NextSpot.Y, BackSpot.X, BackSpot.Y))
            ' Page 0, 42 cells and a new first control together show that back, not next, was
            ' handled last.
            WaitUntil(Function() Panel.PageCount = 0 AndAlso Panel.Panel1.Controls.Count = 42 AndAlso Panel.Panel1.Controls(0) IsNot FirstCell, "page 0 again")
            ' A short pause lets any late failure from the loading page reach the list before it
            ' is counted.
            Thread.Sleep(300)
            Assert.Equal({"0", "False"}, Ui(Function() {Failures.Count.ToString(), Panel.btnBackPage.Enabled.ToString()}))
            For Page As Integer = 1 To 5
                Ui(Sub() Panel.btnNextPage.PerformClick())
            Next
            ' Page 5 is the last one: next is disabled there and back enabled.
            Assert.Equal({"5", "False", "True"}, Ui(Function() {Panel.PageCount.ToString(), Panel.btnNextPage.Enabled.ToString(), Panel.btnBackPage.Enabled.ToString()}))
            ' Page 5 shows 210 to 251; 211.gif is gone, so its cell has the stock picture and inserts nothing.
            Dim Cell As PictureBox = Ui(Function() Panel.Panel1.Controls.OfType(Of PictureBox)()(1))
            Assert.Equal(16, Ui(Function() Cell.Image.Width))
            Click(Cell)
            WaitUntil(Function() Not Panel.Visible, "the panel to close")
            Assert.Equal(0, Ui(Function() Chat.rtxtSend.TextLength))
            ' A click at the right edge of 210's cell is 210's, not its neighbour's.
            Panel = OpenPanel()
            ' The offset 39, 20 is measured from cell 0's own corner, so the click lands on its
            ' right edge.
            Dim Edge As Point = ScreenPoint(Ui(Function() Panel.Panel1.Controls.OfType(Of PictureBox)()(0)), 39, 20)
            XDoTool(String.Format("mousemove {0} {1} click 1", Edge.X, Edge.Y))
            WaitUntil(Function() Ui(Function() Chat.rtxtSend.TextLength) > 0, "the picture of 210.gif")
        End Using
    End Sub

    <Fact>
    Public Sub CaptureSavesPickedPartAndPutsItInMessage()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = OpenChatWithPeer(Other)
            ' Opens the capture tool, plays the given mouse actions over it and returns the tool
            ' once it is hidden, so its Image can be read afterwards.
            Dim Capture As Func(Of String, CSharpWin.CaptureImageTool) =
                Function(Mouse)
                    UiLater(Sub() Chat.btnCaptureImage.PerformClick())
                    WaitUntil(Function() OpenForms(Of CSharpWin.CaptureImageTool)().Any(Function(Shown) Shown.Visible), "the capture tool")
                    Dim Tool As CSharpWin.CaptureImageTool = OpenForms(Of CSharpWin.CaptureImageTool)().First()
                    XDoTool(Mouse)
                    WaitUntil(Function() Not Tool.Visible, "the capture tool to close")
                    Return Tool
                End Function
            ' The drag runs from 100, 100 to 300, 200 by way of 200, 150, so the picked part is
            ' 200 × 100 pixels.
            Capture("mousemove 100 100 mousedown 1 mousemove 200 150 mousemove 300 200 mouseup 1")
            WaitUntil(Function() Ui(Function() Chat.rtxtSend.TextLength) > 0, "the capture in the message")
            ' Using releases the file before it is deleted below.
            Using Saved As Image = Image.FromFile(StartupFile("Temp/CaptureTemp.jpg"))
                Assert.Equal(New Size(200, 100), Saved.Size)
            End Using
            ' A right click cancels: nothing more is saved or put in.
            File.Delete(StartupFile("Temp/CaptureTemp.jpg"))
            Dim Before As Integer = Ui(Function() Chat.rtxtSend.TextLength)
            ' Button 3 is the right click, which closes the tool with Cancel and leaves Image
            ' unset.
            Assert.Null(Capture("mousemove 100 100 click 3").Image)
            Assert.False(File.Exists(StartupFile("Temp/CaptureTemp.jpg")))
            Assert.Equal(Before, Ui(Function() Chat.rtxtSend.TextLength))
        End Using
    End Sub

    <Fact>
    Public Sub FontAndColourAreSavedAndTakenByNewChats()
        If RunsInOwnProcess() Then Return
        ' The colour fields come first as red, green, blue, so 0;0;255 is blue; the font is DejaVu
        ' Sans at size 12.
        StartTests.WriteProgramFile("ConfigLib.dll", "[MainFormConfig_Start]False;False;False;127.0.0.2;127.0.0.3;;;[MainFormConfig_End]" &
                                    "[TextFont&TextColor_Start]0;0;255;DejaVu Sans;12;False;False;False;False;True;[TextFont&TextColor_End]")
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = OpenChatWithPeer(Other)
            ' The first window reads the saved colour and regular font.
            Assert.Equal({Color.Blue.ToArgb().ToString(), "DejaVu Sans", "12", "Regular"}, Ui(Function() {Chat.rtxtSend.ForeColor.ToArgb().ToString(), Chat.rtxtSend.SelectionFont.Name,
                                                                                                          Chat.rtxtSend.SelectionFont.Size.ToString(), Chat.rtxtSend.SelectionFont.Style.ToString()}))
            UiLater(Sub() Chat.btnTextFont.PerformClick())
            ' AnswerDialog fills in the font dialog that the click opened: DejaVu Serif, 14,
            ' italic, in red.
            AnswerDialog(Of FontDialog)(Sub(Dialog)
                                            Dialog.Font = New Font("DejaVu Serif", 14, FontStyle.Italic)
                                            Dialog.Color = Color.Red
                                        End Sub)
            WaitUntil(Function() Ui(Function() Chat.rtxtSend.Font.Name = "DejaVu Serif" AndAlso Chat.rtxtSend.ForeColor.ToArgb() = Color.Red.ToArgb()), "the new font")
            Dim Saved As String = StartTests.ReadProgramFile("ConfigLib.dll")
            ' The tenth field tells a regular font.
            Assert.Contains("[TextFont&TextColor_Start]255;0;0;DejaVu Serif;14;True;False;False;False;False;[TextFont&TextColor_End]", Saved)
            Assert.Contains("[MainFormConfig_Start]", Saved)
            Ui(Sub() Chat.bntFormExit.PerformClick())
            Dim Again As frmChat = OpenChat(ProgramForm, "乙")
            ' A chat opened after the change takes the saved font, size and colour.
            Assert.Equal({"DejaVu Serif", "14", Color.Red.ToArgb().ToString()}, Ui(Function() {Again.rtxtSend.Font.Name, Again.rtxtSend.Font.Size.ToString(), Again.rtxtSend.ForeColor.ToArgb().ToString()}))
            ' Saving the main form's options keeps the font's section.
            Ui(Sub() ProgramForm.软件启动后自动登录ToolStripMenuItem.PerformClick())
            Assert.Contains("DejaVu Serif;14;True", StartTests.ReadProgramFile("ConfigLib.dll"))
        End Using
    End Sub

    <Fact>
    Public Sub ChatWindowDragsAndCloses()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Chat As frmChat = OpenChatWithPeer(Other)
            Dim Home As Point = Ui(Function() Chat.Location)
            ' The drag starts at 200, 12 from the window's corner.
            Dim Spot As Point = ScreenPoint(Chat, 200, 12)
            XDoTool(String.Format("mousemove {0} {1} mousedown 1 mousemove {2} {3} mousemove {4} {5} mouseup 1", Spot.X, Spot.Y, Spot.X + 20, Spot.Y + 10, Spot.X + 40, Spot.Y + 30))
            ' Steps of 20, 10 and then 20, 20 add up to 40, 30, so the window must end exactly
            ' that far from where it began.
            WaitUntil(Function() Ui(Function() Chat.Location) = New Point(Home.X + 40, Home.Y + 30), "the dragged window")
            Ui(Sub() Chat.bntFormExit.PerformClick())
            ' Both the window's own FormIsOpened flag and its visibility must be off once it is
            ' closed.
            Assert.False(Ui(Function() Chat.FormIsOpened OrElse Chat.Visible))
        End Using
    End Sub
End Class
