Imports System
Imports System.Net.Sockets
Imports System.Text

''' <summary>
''' Each instance wraps one accepted TcpClient, adds itself to the shared AllClients table under its
''' remote endpoint text, and keeps one asynchronous read pending. Complete frames it receives
''' either set the shared identity or are relayed through Broadcast.
''' </summary>
Public Class ChatClient
    ''' <summary>
    ''' Character code 10 is the line feed, the same character Broadcast appends as vbLf for named
    ''' recipients.
    ''' </summary>
    Public Const LF As Integer = 10
    ''' <summary>
    ''' MyIdName and MyIdIp are shared by all instances and are overwritten by whichever connection
    ''' last delivered a [JoinMySelf] frame.
    ''' </summary>
    Public Shared MyIdName As String
    Public Shared MyIdIp As String
   
    ''' <summary>
    ''' Keys are RemoteEndPoint strings such as "ip:port". Hashtable.Add throws if the key already
    ''' exists, so a second instance with the same endpoint fails in its constructor.
    ''' </summary>
    Public Shared AllClients As New System.Collections.Hashtable


    Private _Client As TcpClient
    Private _ClientIP As String
    Private _ClientNick As String

    Private PartialStr As String
    ''' <summary>
    ''' Decoded text builds up here across reads, and only complete frames are cut out of it. A
    ''' frame split over two reads waits for the rest, and VB concatenation treats the initial
    ''' Nothing as empty.
    ''' </summary>
    Private ListenGetString As String
    Private Data() As Byte
    Private ListenDecoder As Decoder = Encoding.Unicode.GetDecoder() '一次读到奇数个字节时,解码器保留最后一个字节

    Public Sub New(ByVal Client As System.Net.Sockets.TcpClient)
        Me._Client = Client
        _ClientIP = Client.Client.RemoteEndPoint.ToString
        ChatClient.AllClients.Add(_ClientIP, Me)

        ' ReDim Data(n) gives n+1 elements (0..n), so the buffer is one byte longer than
        ' ReceiveBufferSize. The re-armed read uses Data.Length.
        ReDim Data(_Client.ReceiveBufferSize)

        ' This starts the read cycle: ReceiveMessage runs as the callback and issues the next
        ' BeginRead itself.
        _Client.GetStream.BeginRead(Data, 0, _Client.ReceiveBufferSize, AddressOf ReceiveMessage, Nothing)

    End Sub

    ' ##############################################################################################
    ' 函数名称: ReceiveMessage
    ' 最后修改时间 09-12-15 初次设置
    ' 作用: "对Client端来说每次得到Server广播过来的消息,通过这个函数(事件)到达界面处理现实!"
    ' 参数: 
    ' ##############################################################################################
    Public Sub ReceiveMessage(ByVal ar As IAsyncResult)
        Dim bytesRead As Integer
        Dim messageStartPos As Integer = 0
        Dim messageEndPos As Integer = 0
        Dim messageLen As Integer = 0
        Dim getOneMessage As String
        Try
            
            SyncLock _Client.GetStream
                bytesRead = Me._Client.GetStream().EndRead(ar) 'getStream() 读取并返回读取的字节数
            End SyncLock
            
            If bytesRead < 1 Then
                ' VB applies Not before And, so the connection is dropped only when both its
                ' endpoint and its nickname differ from the shared identity. In every case no new
                ' read is started.
                If Not _ClientIP = ChatClient.MyIdIp And Not _ClientNick = ChatClient.MyIdName Then 'ChatClient.MyIdIp点对点的传递
                    ChatClient.AllClients.Remove(_ClientIP)
                    _Client.Close()
                End If
                Exit Sub    '"如果字节个数为0,则跳出！"对方已断开,不再开始新的读取
            End If

            ' GetCharCount does not change the decoder's state, while GetChars does. With 7 bytes
            ' this gives 3 chars, and the 7th byte waits for the next read.
            Dim ReadChars(ListenDecoder.GetCharCount(Data, 0, bytesRead) - 1) As Char
            ListenDecoder.GetChars(Data, 0, bytesRead, ReadChars, 0)
            ListenGetString = ListenGetString + New String(ReadChars) 'Unicode 获取字节数组中所有 Unicode 字符解码后构成的 String

            ' Example: "[MessageSendStart]hi[MessageSendEnd][MessageSendSt" gives start 0 and end
            ' 20+16=36. The first 36 chars form the frame, markers included, and "[MessageSendSt"
            ' stays buffered. Any text before the start marker is dropped together with the frame.
            Do While (ListenGetString.Contains("[MessageSendStart]") And ListenGetString.Contains("[MessageSendEnd]"))
                messageStartPos = ListenGetString.IndexOf("[MessageSendStart]", 0)
                messageEndPos = ListenGetString.IndexOf("[MessageSendEnd]", 0) + "[MessageSendEnd]".Length
                messageLen = messageEndPos - messageStartPos
                getOneMessage = ListenGetString.Substring(messageStartPos, messageLen)
                ListenGetString = ListenGetString.Substring(messageEndPos, ListenGetString.Length - messageEndPos)
                ' "...[UserSendStart]bob[UserSendEnd]..." sets the identity to "bob" with this
                ' connection's endpoint, and the frame is not relayed. If those markers are
                ' missing, IndexOf gives -1, Substring throws, and the Catch below handles it.
                If getOneMessage.Contains("[JoinMySelf]") Then
                    messageStartPos = getOneMessage.IndexOf("[UserSendStart]", 0) + "[UserSendStart]".Length
                    messageEndPos = getOneMessage.IndexOf("[UserSendEnd]", 0)
                    messageLen = messageEndPos - messageStartPos
                    MyIdName = getOneMessage.Substring(messageStartPos, messageLen)
                    MyIdIp = Me._ClientIP
                    Me._ClientNick = MyIdName
                Else
                    ' Passing Nothing sends the whole frame, markers included, only to the
                    ' connection matching the shared identity.
                    Broadcast(getOneMessage, Nothing)
                End If

            Loop

        Catch
            ' A decoding or parsing failure is handled like a disconnect, apart from the identity
            ' connection. Control still falls through to the second Try, whose exceptions are
            ' swallowed.
            If Not _ClientIP = ChatClient.MyIdIp And Not _ClientNick = ChatClient.MyIdName Then 'ChatClient.MyIdIp点对点的传递
                ChatClient.AllClients.Remove(_ClientIP)
                _Client.Close()
            End If
        End Try

        Try
            
            SyncLock _Client.GetStream
                Me._Client.GetStream.BeginRead(Data, 0, Data.Length, AddressOf ReceiveMessage, Nothing)
            End SyncLock
            
        Catch

        End Try
    End Sub
    ' ##############################################################################################
    ' 函数名称: SendMessage
    ' 
    ' 最后修改时间 09-12-15 初次设置
    ' 作用:
    ' "对Client端来说只发送数据包到Server端！"
    ' "对Server端来讲作为监听的过程咋能接收到有效数据就会直接解析有效数据，类似于cell单元或node节点！"
    ' 参数: 
    ' ##############################################################################################
    Public Sub SendMessage(ByVal [Message] As String)
        ' Every exception is swallowed, so callers cannot tell whether the write happened.
        Try
            
            ' GetStream returns the same NetworkStream each time, so this lock serializes writes
            ' with the EndRead and BeginRead calls made in ReceiveMessage.
            SyncLock _Client.GetStream
                Dim networkStream As NetworkStream = Me._Client.GetStream()
                ' UTF-16 little-endian without a byte order mark, the same encoding the receiving
                ' decoder expects, so 2 bytes per char.
                Dim buf As Byte() = Encoding.Unicode.GetBytes([Message]) 'Encoding.Unicode 对 Unicode 字符集中的字符进行编码

                Do While Not networkStream.CanWrite
                    ' 循环
                Loop

                networkStream.Write(buf, 0, buf.Length)
                networkStream.Flush()
            End SyncLock
            
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' With Users as Nothing, only clients matching both MyIdName and MyIdIp get the raw message.
    ''' Otherwise each client whose nickname appears in Users gets it once with vbLf appended,
    ''' because Exit For stops checking further names.
    ''' </summary>
    Public Sub Broadcast(ByVal [Message] As String, ByVal Users As String())
        Try

            If Users Is Nothing Then

                For Each nextClient As DictionaryEntry In ChatClient.AllClients

                    If (CType(nextClient.Value, ChatClient)._ClientNick = ChatClient.MyIdName And CType(nextClient.Value, ChatClient)._ClientIP = ChatClient.MyIdIp) Then 'ChatClient.MyIdIp点对点的传递
                        CType(nextClient.Value, ChatClient).SendMessage([Message])
                    End If
                Next

                Return
            End If

            For Each nextClient As DictionaryEntry In ChatClient.AllClients

                For Each user As String In Users

                    If CType(nextClient.Value, ChatClient)._ClientNick = user Then
                        CType(nextClient.Value, ChatClient).SendMessage([Message] & vbLf)
                        Exit For
                    End If
                Next
            Next
        Catch
        End Try
    End Sub
End Class
