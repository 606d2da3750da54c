''' <summary>Jobs 4 and 13, and the frames that ChatClient and ChatReceiveMessage cut out of a stream.</summary>
Public Class PeerTests
    Public Shared Function ListedUsers(ByVal Main As frmMain) As String()
        Return Ui(Function() Main.PanelUserList.Controls.OfType(Of UserInformationBox)().Select(Function(Box) Box.LabelText).ToArray())
    End Function

    <Fact>
    Public Sub SignInFindsCopyOnSubnet()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3")
            Dim Main As frmMain = StartProgram()
            SignIn("甲", "127.0.0.2", "127.0.0.3")
            Assert.Contains("[UserSendStart]甲,127.0.0.2[UserSendEnd][UserReceiveStart]127.0.0.3[UserReceiveEnd]", Other.WaitForFrame("[UserJoin]"))
            Other.Send("[UserJoinOk]")
            WaitForBalloon("乙_用户已上线")
            Assert.Equal({"甲", "乙"}, ListedUsers(Main))
            WaitForMessage("搜索用户完毕")
        End Using
    End Sub

    <Fact>
    Public Sub PeerLeavesAndJoinsAgain()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3"), Third As New Peer("丙", "127.0.0.4")
            Dim Main As frmMain = StartProgram()
            Other.JoinProgram()
            Third.Send("[UserJoinOk]")
            WaitForBalloon("丙_用户已上线")
            Other.Send("[UserLeft]")
            WaitForBalloon("乙_用户已离线")
            Assert.Equal({"甲", "丙"}, ListedUsers(Main))
            ' 丙, in the slot after the one 乙 left, moves up under 甲, and its talk opens a chat.
            WaitUntil(Function() Ui(Function() Main.UserChatBoxList(2).Top = Main.UserChatBoxList(0).Height), "丙 under 甲")
            Third.Send(Peer.TalkMatter("{\rtf1\ansi still here}"))
            WaitUntil(Function() OpenForms(Of frmChat)().Any(Function(Chat) Ui(Function() Chat.Text = "丙" AndAlso Chat.rtxtReceive.Text.Contains("still here"))), "丙's talk")
            ' A copy that signs in later sends [UserJoin] itself and is answered.
            Other.Send("[UserJoin]")
            Assert.Contains("[UserSendStart]甲,127.0.0.2[UserSendEnd]", Other.WaitForFrame("[UserJoinOk]"))
            WaitUntil(Function() ListedUsers(Main).SequenceEqual({"甲", "丙", "乙"}), "乙 back in the list")
        End Using
    End Sub

    <Fact>
    Public Sub FramesSplitOverReadsOrSharingOneAreEachHandled()
        If RunsInOwnProcess() Then Return
        Using Other As New Peer("乙", "127.0.0.3"), Third As New Peer("丙", "127.0.0.4")
            Dim Main As frmMain = StartProgram()
            Other.JoinProgram()
            ' Text before a frame's start, such as the rest of a broken one, is passed over.
            Dim Split As String = Third.Frame("[UserJoinOk]")
            Peer.Write("[SendMatterEnd]" & Split.Substring(0, 41), Split.Substring(41))
            WaitForBalloon("丙_用户已上线")
            Peer.Write(Other.Frame("[UserLeft]") & Third.Frame("[UserLeft]"))
            WaitUntil(Function() ListedUsers(Main).SequenceEqual({"甲"}), "both peers gone")
            ' A talk of 240 KB of RTF is cut into several reads on both connections.
            Other.Send("[UserJoinOk]")
            Other.Send(Peer.TalkMatter("{\rtf1\ansi " & String.Concat(Enumerable.Repeat("\b\b0 ", 40000)) & "long talk}"))
            WaitUntil(Function() OpenForms(Of frmChat)().Any(Function(Chat) Ui(Function() Chat.rtxtReceive.Text.Contains("long talk"))), "the long talk", 60)
        End Using
    End Sub
End Class
