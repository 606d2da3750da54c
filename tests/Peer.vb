Imports System.Net
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' A second copy played by the test: it listens on its own address, port 888, keeps every frame
''' [MessageSendStart]...[MessageSendEnd] that reaches it, and sends frames to the program's port
''' 888 as a copy's ChatSendMessage does.
''' </summary>
Public Class Peer
    Implements IDisposable
    Public Const ProgramUser As String = "甲,127.0.0.2"
    Public ReadOnly Name As String
    Public ReadOnly Address As String
    Private ReadOnly Listener As TcpListener
    Private ReadOnly Frames As New List(Of String)

    Public Sub New(ByVal Name As String, ByVal Address As String)
        Me.Name = Name
        Me.Address = Address
        Listener = New TcpListener(IPAddress.Parse(Address), 888)
        Listener.Start()
        Dim Acceptor As New Thread(AddressOf Accept)
        Acceptor.IsBackground = True
        Acceptor.Start()
    End Sub

    Private Sub Accept()
        Try
            Do
                Dim Client As TcpClient = Listener.AcceptTcpClient()
                Dim Reader As New Thread(Sub() Receive(Client))
                Reader.IsBackground = True
                Reader.Start()
            Loop
        Catch ex As SocketException
            ' Disposed.
        End Try
    End Sub

    Private Sub Receive(ByVal Client As TcpClient)
        Dim Pending As New List(Of Byte)
        Dim Buffer(65535) As Byte
        Try
            Using Client
                Do
                    Dim Count As Integer = Client.GetStream().Read(Buffer, 0, Buffer.Length)
                    If Count = 0 Then Exit Do
                    Pending.AddRange(Buffer.Take(Count))
                    Dim Text As String = Encoding.Unicode.GetString(Pending.ToArray(), 0, Pending.Count And Not 1)
                    Dim FrameEnd As Integer = Text.IndexOf("[MessageSendEnd]")
                    Do While FrameEnd >= 0
                        SyncLock Frames
                            Frames.Add(Text.Substring(0, FrameEnd + "[MessageSendEnd]".Length))
                        End SyncLock
                        Pending.RemoveRange(0, (FrameEnd + "[MessageSendEnd]".Length) * 2)
                        Text = Text.Substring(FrameEnd + "[MessageSendEnd]".Length)
                        FrameEnd = Text.IndexOf("[MessageSendEnd]")
                    Loop
                Loop
            End Using
        Catch ex As IOException
            ' The program closed the connection.
        End Try
    End Sub

    Public Function WaitForFrame(ByVal Text As String, Optional ByVal Seconds As Integer = 20) As String
        Dim Found As String = Nothing
        WaitUntil(Function()
                      SyncLock Frames
                          Found = Frames.FirstOrDefault(Function(F) F.Contains(Text))
                      End SyncLock
                      Return Found IsNot Nothing
                  End Function, "a frame with " & Text & " at " & Name, Seconds)
        Return Found
    End Function

    Public Function Frame(ByVal Matter As String) As String
        Return "[MessageSendStart][UserSendStart]" & Name & "," & Address & "[UserSendEnd][UserReceiveStart]" & ProgramUser &
               "[UserReceiveEnd][SendMatterStart]" & Matter & "[SendMatterEnd][MessageSendEnd]"
    End Function

    ''' <summary>Writes the text to the program's port 888 in the given pieces, 300 ms apart.</summary>
    Public Shared Sub Write(ParamArray Pieces() As String)
        Using Client As New TcpClient("127.0.0.2", 888)
            For Each Piece As String In Pieces
                Dim Data() As Byte = Encoding.Unicode.GetBytes(Piece)
                Client.GetStream().Write(Data, 0, Data.Length)
                Thread.Sleep(300)
            Next
        End Using
    End Sub

    Public Sub Send(ByVal Matter As String)
        Write(Frame(Matter))
    End Sub

    ''' <summary>
    ''' Signs the program in from 127.0.0.2 without a scan, then joins it as a copy that signs in
    ''' later does: [UserJoin], answered with [UserJoinOk].
    ''' </summary>
    Public Sub JoinProgram()
        SignIn("甲", "127.0.0.2")
        WaitForMessage("搜索用户完毕")
        Send("[UserJoin]")
        WaitForFrame("[UserJoinOk]")
        WaitForBalloon(Name & "_用户已上线")
    End Sub

    ''' <summary>The talk of a frame as the program sends it: the bytes of its RTF, as UTF-16 text.</summary>
    Public Shared Function TalkMatter(ByVal Rtf As String) As String
        Dim Data() As Byte = Encoding.ASCII.GetBytes(Rtf)
        If Data.Length Mod 2 = 0 Then Return "[UserTalkStart]" & Encoding.Unicode.GetString(Data) & "[UserTalkEnd]"
        Return "[UserTalkStart]" & Encoding.Unicode.GetString(Data.Concat({CByte(111)}).ToArray()) & "[UserTalkEnd][SendMessageAddOneBit]"
    End Function

    Public Shared Function TalkRtf(ByVal Frame As String) As String
        Dim Start As Integer = Frame.IndexOf("[UserTalkStart]") + "[UserTalkStart]".Length
        Return Encoding.ASCII.GetString(Encoding.Unicode.GetBytes(Frame.Substring(Start, Frame.IndexOf("[UserTalkEnd]") - Start)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Stop()
    End Sub
End Class
