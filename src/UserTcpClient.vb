' Opens a TCP connection to the address and port in a UserInformation, but only after a ping to
' that address succeeds, then sends a join line and reads replies asynchronously. Messages are
' UTF-16 (Encoding.Unicode) text ending in a line feed: SendMessage appends it, and ReceiveMessage
' splits received bytes at each one. An unterminated tail is kept in PartialStr and joined to the
' next chunk. Each complete line is passed to UpdateHistory on frmMain's thread through Invoke.
' ReceiveMessage starts the next BeginRead itself, so one read is pending at a time and all reads
' share UserChatClientData.
Imports System.Net.Sockets

Public Class UserTcpClient
    Public Const LF As Integer = &HA
    Private UserChatClient As TcpClient
    ''' <summary>
    ''' Text after the last line feed of a chunk; it is prefixed to the next complete line.
    ''' </summary>
    Dim PartialStr As String
    Dim UserChatClientData() As Byte
    Dim _UserFormation As OwnDefineDataType.UserInformation
    Public Sub New(ByVal UserFormation As OwnDefineDataType.UserInformation)
        _UserFormation = UserFormation
        ' If the ping fails or throws, SendPing stays False, no TcpClient is created and
        ' UserChatClient stays Nothing.
        Dim SendPing As Boolean = False
        Try
            Dim SendPingTest As New System.Net.NetworkInformation.Ping
            If SendPingTest.Send(_UserFormation.PortIP).Status = System.Net.NetworkInformation.IPStatus.Success Then
                SendPing = True
            End If
        Catch ex As Exception

        End Try

        If SendPing = True Then
            UserChatClient = New TcpClient
            Dim IsConnectServer As Boolean = False
            Try
                ' A failed connect is swallowed, IsConnectServer stays False, and no read or join
                ' follows.
                UserChatClient.Connect(_UserFormation.PortIP, _UserFormation.PortNo)
                If UserChatClient.Connected = True Then
                    IsConnectServer = True
                End If
            Catch ex As Exception

            End Try
            If IsConnectServer = True Then
                ' Bounds 0 To size-1 give exactly ReceiveBufferSize bytes, matching the count
                ' passed to BeginRead.
                ReDim UserChatClientData(0 To UserChatClient.ReceiveBufferSize - 1)
                MsgBox("^&J^*I--->OK")
                UserChatClient.GetStream.BeginRead(UserChatClientData, 0, UserChatClient.ReceiveBufferSize, AddressOf ReceiveMessage, Nothing)
                ' The join line has the form [Join]Name,PortIP[JoinEnd], the same tags
                ' UpdateHistory looks for.
                SendMessage("[Join]" & frmMain.MyInformation.Name & "," & frmMain.MyInformation.PortIP & "[JoinEnd]")
            End If
        End If
    End Sub

    Public Sub SendMessage(ByVal Message As String)
        Dim ClientBuffer() As Byte
        Dim UserChatClientStream As NetworkStream
        ' Example: "Hi" becomes "Hi" plus a line feed, encoded as bytes 48 00 69 00 0A 00.
        Message = Message & Chr(LF)
        ' Any exception, including the one raised when UserChatClient is Nothing, is swallowed and
        ' the message is dropped.
        Try
            SyncLock UserChatClient.GetStream
                UserChatClientStream = UserChatClient.GetStream
            End SyncLock
            ClientBuffer = System.Text.Encoding.Unicode.GetBytes(Message)
            UserChatClientStream.Write(ClientBuffer, 0, ClientBuffer.Length)
            UserChatClientStream.Flush()
        Catch ex As Exception
        End Try

    End Sub
    Public Sub ReceiveMessage(ByVal ar As IAsyncResult)
        Dim BytesRead As Integer
        Dim ReceiveLine As String
        Dim ScanIndex As Integer
        Dim LineStart As Integer
        Dim ArrySaveData() As Object
        Try
            SyncLock UserChatClient.GetStream
                BytesRead = UserChatClient.GetStream.EndRead(ar)
            End SyncLock
            ' Zero bytes means the peer closed; the connection is closed and, without BeginRead,
            ' receiving ends.
            If BytesRead < 1 Then
                UserChatClient.Close()
                Exit Sub
            End If
            ScanIndex = 0
            LineStart = 0
            ' Scanning goes a UTF-16 character (two bytes) at a time and stops at a pair of zero
            ' bytes or at the end of the bytes read.
            While ScanIndex + 1 < BytesRead AndAlso (UserChatClientData(ScanIndex) <> 0 Or UserChatClientData(ScanIndex + 1) <> 0)
                ' A line feed in UTF-16 little-endian is the byte pair 0A 00.
                If UserChatClientData(ScanIndex) = LF And UserChatClientData(ScanIndex + 1) = 0 Then
                    ' Example: bytes 61 00 62 00 0A 00 with LineStart 0 reach the line feed at
                    ' ScanIndex 4, so GetString(0, 4) gives "ab" and the line becomes "ab" plus
                    ' vbCrLf.
                    ReceiveLine = PartialStr + System.Text.Encoding.Unicode.GetString(UserChatClientData, LineStart, ScanIndex - LineStart) + vbCrLf
                    PartialStr = ""
                    ReDim ArrySaveData(0 To 0)
                    ArrySaveData(0) = ReceiveLine

                    ' Invoke runs UpdateHistory on frmMain's thread and waits for it; the array's
                    ' single element becomes its str argument.
                    frmMain.Invoke(New delUpdateHistory(AddressOf UpdateHistory), ArrySaveData)
                    LineStart = ScanIndex + 2
                End If
                ScanIndex = ScanIndex + 2
            End While

            ' Bytes after the last line feed, such as "cd" with no terminator, are carried over in
            ' PartialStr.
            If LineStart < ScanIndex Then
                PartialStr = PartialStr + System.Text.Encoding.Unicode.GetString(UserChatClientData, LineStart, ScanIndex - LineStart)
            End If
            ' Reading into offset 0 again is fine here, because any leftover text has already been
            ' copied into PartialStr.
            UserChatClient.GetStream.BeginRead(UserChatClientData, 0, UserChatClient.ReceiveBufferSize, AddressOf ReceiveMessage, Nothing)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each line arrives ending in vbCrLf. If a closing tag is missing, IndexOf returns -1 and the
    ''' length goes negative; Substring then throws, and the exception is swallowed.
    ''' </summary>
    Public Sub UpdateHistory(ByVal str As String)
        Dim NewComeUserStartIndex As Integer, NewComeUserEndIndex As Integer, NewComeUserLength As Integer
        Dim LeaveUserStartIndex As Integer, LeaveUserEndIndex As Integer, LeaveUserEndLength As Integer
        Dim UsersInfoStartIndex As Integer, UsersInfoEndIndex As Integer, UsersInfoLength As Integer
        Dim UsersInfoList() As String, StrUser As String
        Try

            If str.StartsWith("[Join]") Then
                NewComeUserStartIndex = str.IndexOf("[Join]", 0) + "[Join]".Length
                NewComeUserEndIndex = str.IndexOf("[JoinEnd]", 0)
                NewComeUserLength = NewComeUserEndIndex - NewComeUserStartIndex
            ElseIf str.StartsWith("[Left]") Then
                LeaveUserStartIndex = str.IndexOf("[Left]", 0) + "[Left]".Length
                LeaveUserEndIndex = str.IndexOf("[LeftEnd]", 0)
                LeaveUserEndLength = LeaveUserEndIndex - LeaveUserStartIndex
            ElseIf str.StartsWith("[Users]") Then
                UsersInfoStartIndex = str.IndexOf("[Users]", 0) + "[Users]".Length
                UsersInfoEndIndex = str.IndexOf("[UsersEnd]", 0)
                UsersInfoLength = UsersInfoEndIndex - UsersInfoStartIndex
                UsersInfoList = str.Substring(UsersInfoStartIndex, UsersInfoLength).Split(",")
                For Each StrUser In UsersInfoList

                Next
            ElseIf str.StartsWith("[Talk]") Then
                ' The search starts at index 7, past "[Talk]", so "[Talk][Bob]hi" finds "]" at 10
                ' and keeps "hi".
                str = str.Substring(str.IndexOf("]", 7) + 1)

            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Its signature matches UpdateHistory, so frmMain.Invoke can call it.
    ''' </summary>
    Public Delegate Sub delUpdateHistory(ByVal str As String)
End Class
