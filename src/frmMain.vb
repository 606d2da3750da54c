Imports System.IO
Imports LANChat1._0.OwnDefineDataType
Imports System.Net
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports System.Threading
Imports CSharpWin
Imports CSharpWin.Shadow
Imports System.Math
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Runtime.InteropServices
Imports System.Reflection

''' <summary>
''' Main window of the LAN chat client. It signs the user in, runs a TCP listener on LestenerPortNo,
''' probes every host of up to three subnets for peers, and routes tagged text frames to the
''' presence, chat and file-transfer handlers. Per-peer state lives in parallel arrays that share
''' one index, called a slot. Slot 0 is always the local user, and peers start at slot 1.
''' </summary>
Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used with Me.Invoke by the socket callbacks, which run on pool threads, so that the line or
    ''' frame they pass is handled on the UI thread that owns the controls.
    ''' </summary>
    Public Delegate Sub delMessageReceiveDispose(ByVal str As String)
    Public Delegate Sub delUpdateHistory(ByVal str As String)

    Dim _Thread As Thread
    ''' <summary>
    ''' Holds the tail of a line that LestenerReceiveMessage received without its LF byte. It is put
    ''' in front of the next complete line and then cleared.
    ''' </summary>
    Dim PartialStr As String
    ''' <summary>
    ''' Collects the decoded text of the slot-0 connection until it holds at least one complete
    ''' [MessageSendStart]...[MessageSendEnd] frame. ChatReceiveMessage cuts each finished frame off
    ''' the front and leaves any partial frame here for the next read.
    ''' </summary>
    Dim GetChatReceiveString As String
    Dim ChatReceiveDecoder As System.Text.Decoder = System.Text.Encoding.Unicode.GetDecoder() '一次读到奇数个字节时,解码器保留最后一个字节
#Region "全局变量"
    Public MyInformation As UserInformation
    Private LocalLestenerAddress As String
    ''' <summary>
    ''' A single port serves both roles. This client listens on it, and every peer is contacted on
    ''' it, because UsersInformationList(n).PortNo is always set to this value.
    ''' </summary>
    Private Const LestenerPortNo As Int32 = 888
    Const SendFilePortNo As Int32 = 801
    ''' <summary>
    ''' Filled at sign-in from the three network text boxes. RefreshOnlineUser scans the subnet
    ''' prefix of each entry, from host 1 to host 254.
    ''' </summary>
    Dim UserIPList() As String
    ''' <summary>
    ''' SearchUserIPstrTemp and SearchUserGetFlag pass one address at a time from the scan loop to
    ''' each probe thread. The loop writes the address and sets the flag. The probe thread copies
    ''' the address and clears the flag. The loop waits for the flag to clear before it writes the
    ''' next address.
    ''' </summary>
    Private SearchUserIPstrTemp As String
    Private SearchUserGetFlag As Boolean = False
    ''' <summary>
    ''' JoinMySelfTest_Flag and JoinMySelfTest_ErrorCount are reset by UpdateHistory when a
    ''' [JoinMySelfTest] frame arrives. On each tick, timCheckMeOnline adds one to the count if the
    ''' flag is still set, and then clears the flag.
    ''' </summary>
    Private JoinMySelfTest_Flag As Boolean = False
    Private JoinMySelfTest_ErrorCount As Byte = 0
    ''' <summary>
    ''' The first index is the transfer row and the second is the user slot. The user slot is last
    ''' because ReDim Preserve can only resize the last dimension, and AboutArrayLengthRefresh grows
    ''' these arrays as peers join. Rows 0 to 30 exist, but the transfer code only uses rows 0 to
    ''' 29.
    ''' </summary>
    Private SendFileUserDefineList(30, 0) As Boolean  '每个用户最多可同时发送30个文件
    Private SendFileUserClientList(30, 0) As frmSendFileClient
    Private ReceiveFileUserDefineList(30, 0) As Boolean '每个用户最多可同时发送30个文件
    Private ReceiveFileUserClientList(30, 0) As frmSendFileListener
    ''' <summary>
    ''' Entry i holds port 800+i while a receive on that port is active, and 0 while the entry is
    ''' free. It starts with two free entries. StartupFileReceive fills entries and
    ''' ChatFormbtnReceiveFileCancel_MouseClick frees them.
    ''' </summary>
    Private ReceiveFilePortNoList(1) As Int32
    ''' <summary>
    ''' These arrays share the slot index with UsersInformationList and UserChatBoxList.
    ''' AboutArrayLengthRefresh resizes them all together. The *DefineList Boolean arrays mark
    ''' whether a slot currently holds a live peer or window.
    ''' </summary>
    Public UserChatClientList() As TcpClient
    Public UserChatFormList() As frmChat
    Public ChatFormDefineList() As Boolean
    ''' <summary>
    ''' Receive buffer for the slot-0 connection. RefreshOnlineUser sizes it to the socket's
    ''' ReceiveBufferSize, and the same buffer is reused for every BeginRead.
    ''' </summary>
    Dim UserChatClientData() As Byte
    Public UsersInformationList() As UserInformation
    Public UserChatBoxList() As UserInformationBox
    Public UserChatBoxDefineList() As Boolean
    ''' <summary>
    ''' The account file holds "name", a fixed marker and the password as UTF-16 text, with every
    ''' byte XORed with 128. The same XOR loop both writes and reads it.
    ''' </summary>
    Private UserPassWordPath As String = Application.StartupPath & "\Information\Config.dll"
    Private UserInformationFolderPath As String = Application.StartupPath & "\Information"
    ''' <summary>
    ''' Drag state. FormMovePoint is where the mouse was pressed in form coordinates,
    ''' FormMoveLocation is the running window position, and FormMoveFlag is True between MouseDown
    ''' and MouseUp.
    ''' </summary>
    Private FormMovePoint As Point
    Private FormMoveLocation As Point
    Private FormMoveFlag As Boolean = False
    ''' <summary>
    ''' Set by the wheel handler. VScrollBar_Scroll clears it and ignores that one event, so the
    ''' panel is not moved twice for the same scroll.
    ''' </summary>
    Private FormMouseWheelFlag As Boolean = False
    ''' <summary>
    ''' True while the window is hidden to the tray. NotifyIconMe_DoubleClick only restores the
    ''' window when it is set.
    ''' </summary>
    Private FormShowNotifyFlag As Boolean = False
    ''' <summary>
    ''' The LF byte value that LestenerReceiveMessage treats as the end of a line.
    ''' </summary>
    Public Const LF As Integer = 10
    Dim LestenerClient As TcpClient
    Dim LestenerClientIP As String
    Dim LestenerClientNick As String
    Dim LestenPartialStr As String
    Dim LestenerData() As Byte
    Dim ClientListener As TcpListener
    ''' <summary>
    ''' The exit menu sets MeIsClosed. It lets FormClosing really close the form, and it makes
    ''' RefreshOnlineUser stop scanning at its next address.
    ''' </summary>
    Dim MeIsClosed As Boolean = False 'MeIsClosed表示用户是否已经关闭窗体
    Dim MeIsLoaded As Boolean = False 'MeIsLoaded表示窗体是否已经载入过,Mono重建窗体句柄时会再次引发Load
#End Region

    Public Shared TestCount As Integer = 0
    ''' <summary>
    ''' Shared table of listener clients, keyed by the client's IP. The [Left] handler removes
    ''' entries by LestenerClientIP.
    ''' </summary>
    Public Shared LestenerAllClients As New Hashtable
#Region "应用程序用到的一些自定义函数"
    ''' <summary>
    ''' Waits i milliseconds, measured with timeGetTime, and keeps calling DoEvents so the UI keeps
    ''' painting. The caller is blocked for the whole wait, and other event handlers can run inside
    ''' it. UserFormVibration_Dispose uses it to time each step of the shake.
    ''' </summary>
    Public Sub Delay(ByVal i As Integer)
        Dim TimeFirst As Long = timeGetTime()
        Dim TimeNow As Long = 0
        While TimeNow < i
            TimeNow = timeGetTime() - TimeFirst
            Application.DoEvents()
        End While
    End Sub
#End Region

#Region "监听函数"
    ''' <summary>
    ''' Binds to the local address in slot 0 on LestenerPortNo and accepts connections forever,
    ''' passing each one to a new ChatClient. The loop only ends when AcceptTcpClient throws, for
    ''' example after NetTestError calls ClientListener.Stop. The empty Catch then lets the worker
    ''' finish quietly.
    ''' </summary>
    Private Sub ChatTcpListener(ByVal state As Object)
        Try
            ClientListener = New TcpListener(IPAddress.Parse(UsersInformationList(0).PortIP), LestenerPortNo)
            ClientListener.Start()
            While True
                Dim ChatClientI As ChatClient = New ChatClient(ClientListener.AcceptTcpClient)
            End While
        Catch ex As Exception
        End Try
    End Sub
    Private Sub bkgwLestener_DoWork(ByVal sender As System.Object, _
    ByVal e As System.ComponentModel.DoWorkEventArgs) _
        Handles bkgwLestener.DoWork

        ' Runs on the BackgroundWorker thread so the blocking accept loop never freezes the form.
        ' RunWorkerAsync throws if the worker is still busy, and btnSingIn_Click catches that as a
        ' failed sign-in.
        ChatTcpListener(Nothing)

    End Sub
    ''' <summary>
    ''' Completion callback for reads on LestenerClient. It scans the received bytes for LF bytes
    ''' and sends each completed line to MessageReceiveDispose on the UI thread. It keeps any tail
    ''' in PartialStr and then starts the next read into the same buffer.
    ''' </summary>
    Public Sub LestenerReceiveMessage(ByVal ar As IAsyncResult)
        Try
            Dim bytesRead As Int32
            SyncLock LestenerClient.GetStream()
                bytesRead = LestenerClient.GetStream.EndRead(ar)
            End SyncLock
            ' EndRead returns 0 when the remote side has closed. Returning here skips the
            ' BeginRead at the end, so nothing more is read from this connection.
            If bytesRead < 1 Then Exit Sub
            Dim CheckIndexMax As Int32 = 0 '找到的字符串中\n的索引值
            Dim CheckIndexMin As Int32 = 0 '找到的字符串中\n的索引值
            Dim ReceiveLine As String
            ' The scan stops at the first pair of zero bytes, or once the index passes bytesRead.
            ' Example: "AB" followed by the LF code unit arrives as 41 00 42 00 0A 00. The LF is
            ' found at index 4, bytes 0 to 3 decode to "AB", and CheckIndexMin moves to 5.
            While (LestenerData(CheckIndexMax) = 0) = False Or (LestenerData(CheckIndexMax + 1) = 0) = False
                If CheckIndexMax + 1 > bytesRead Then
                    Exit While
                Else
                    If LestenerData(CheckIndexMax) = LF Then
                        ReceiveLine = PartialStr & System.Text.Encoding.Unicode.GetString(LestenerData, CheckIndexMin, CheckIndexMax - CheckIndexMin)
                        PartialStr = "" '上次剩下的半行只接在这一行前面
                        ' Invoke blocks until the UI thread has handled the line, so lines are
                        ' handled in the order they arrived, before this callback scans any
                        ' further.
                        Me.Invoke(New delMessageReceiveDispose(AddressOf MessageReceiveDispose), ReceiveLine) '显示一行信息
                        CheckIndexMin = CheckIndexMax + 1 'CheckIndexMin用做记住最后结尾字符串的位置
                    End If
                End If
                CheckIndexMax = CheckIndexMax + 1
            End While
            ' Bytes after the last LF are kept as text in PartialStr so the next read can finish
            ' the line.
            If CheckIndexMin <> CheckIndexMax Then
                PartialStr = PartialStr & System.Text.Encoding.Unicode.GetString(LestenerData, CheckIndexMin, CheckIndexMax - CheckIndexMin)
            End If
            SyncLock LestenerClient.GetStream
                ' The read is re-armed only after the scan, because the next read overwrites
                ' LestenerData.
                LestenerClient.GetStream.BeginRead(LestenerData, 0, LestenerClient.ReceiveBufferSize, AddressOf LestenerReceiveMessage, Nothing) '继续接收
            End SyncLock
        Catch
        End Try
    End Sub
    '对于接收过来的信息,如特命令,则处理,其它不处理
    Public Sub MessageReceiveDispose(ByVal str As String)
        Dim MessageStr As String
        Dim UsersStr As String
        Dim IndexStart, IndexEnd, Length As Integer
        Dim TalkUsers() As String
        Dim FileMatter, FileFrom As String
        Dim FileIndex As Integer
        Dim FileUsers() As String
        Dim SendFileMatter As String
        Dim SendFileUsers() As String
        Try
            MessageStr = str
            ' Each command is recognised by its prefix and returns after it is handled, so a line
            ' is acted on at most once. A [Join] line goes through the same UserJoin_Dispose path
            ' as the frames that arrive on the chat connection.
            If MessageStr.StartsWith("[Join]") Then
                UserJoin_Dispose(MessageStr)
                Exit Sub
            End If
            If MessageStr.StartsWith("[Left]") Then
                ' Drops the departing client from the shared table by the IP of the current
                ' listener client, then tells the rest that this nick has left.
                LestenerAllClients.Remove(LestenerClientIP)
                LestenerBroadcast("[Left]" & LestenerClientNick & "[LeftEnd] has left the chat.", Nothing)
                Exit Sub
            End If
            If MessageStr.StartsWith("[Users]") Then
                UsersStr = "[Users]"
                For Each Pair As DictionaryEntry In LestenerAllClients
                Next
                UsersStr &= "[UsersEnd]"
                LestenerBroadcast(UsersStr, Nothing)
                Exit Sub
            End If
            If MessageStr.StartsWith("[Talk]") Then
                ' Pulls out the comma list between [Talk] and [TalkEnd], then forwards the whole
                ' message to those users. Example: "[Talk]a,b[TalkEnd]hi" gives IndexStart 6,
                ' IndexEnd 9 and Length 3, so the recipients are "a" and "b".
                IndexStart = MessageStr.IndexOf("[Talk]", 0) + "[Talk]".Length
                IndexEnd = MessageStr.IndexOf("[TalkEnd]", 0)
                Length = IndexEnd - IndexStart
                TalkUsers = (MessageStr.Substring(IndexStart, Length)).Split(",")
                LestenerBroadcast(MessageStr, TalkUsers)
                Exit Sub
            End If
            If MessageStr.StartsWith("[File]") Then
                FileUsers = (MessageStr.Substring(7, MessageStr.IndexOf("]", 7) - 8)).Split(",")
                FileIndex = MessageStr.IndexOf("]", 7) + 2
                FileMatter = MessageStr.Substring(FileIndex, MessageStr.Length - FileIndex - 1)
                ' The first name in the bracket is the sender. The loop shifts the other names
                ' down one place and blanks the last one, so only recipients are passed to
                ' LestenerBroadcast.
                FileFrom = FileUsers(0)
                For i As Integer = 1 To FileUsers.Length - 1
                    FileUsers(i - 1) = FileUsers(i)
                Next i
                FileUsers(FileUsers.Length - 1) = String.Empty
                LestenerBroadcast("[File][" & FileFrom & "][" & FileMatter & "]", FileUsers)
                Exit Sub
            End If
            If MessageStr.StartsWith("[SendFile]") Then
                SendFileUsers = (MessageStr.Substring(12, MessageStr.IndexOf("]", 12) - 8)).Split(",")
                SendFileMatter = String.Empty
                SendFileUsers(1) = String.Empty
                LestenerBroadcast("[SendFile][" & SendFileMatter & "]", SendFileUsers)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Encodes the message as UTF-16 and writes it while holding a lock on the stream, so it does
    ''' not interleave with reads. Any failure is swallowed, so a failed send leaves no trace for
    ''' the caller.
    ''' </summary>
    Public Sub LestenerSendMessage(ByVal Message As String)
        Dim LestenerStream As NetworkStream
        Dim SendData() As Byte
        Try
            SyncLock LestenerClient.GetStream
                LestenerStream = LestenerClient.GetStream()
                SendData = System.Text.Encoding.Unicode.GetBytes(Message)
                LestenerStream.Write(SendData, 0, SendData.Length)
                LestenerStream.Flush()
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ' Manage message is returns in private message or public.
    'If Users Is Nothing, its public message,
    'else its private message to one or more users.
    Public Sub LestenerBroadcast(ByVal Message As String, ByVal Users() As String)
        Try
            If Users Is Nothing Then
                For Each Pair As DictionaryEntry In LestenerAllClients       ' Iterate All Clients
                Next
                Exit Sub
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Unless the exit menu has set MeIsClosed, closing is cancelled and the window is hidden to
    ''' the tray instead. Setting FormShowNotifyFlag lets a double-click on the tray icon bring the
    ''' window back.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If MeIsClosed = True Then
                Exit Sub
            End If
            e.Cancel = True
            Me.ShowInTaskbar = False
            Me.Hide()
            Me.FormShowNotifyFlag = True
            Me.NotifyIconMe.Icon = My.Resources.IceOnLine_ico
            Me.NotifyIconMe.ShowBalloonTip(3000, "提醒你", "软件已最小化,双击本图标可再次显示主窗口,要彻底退出软件请右键菜单点退出", ToolTipIcon.None)
            Me.NotifyIconMe.Text = "双击我可显示主窗口"
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sends a [UserLeft] frame to every live peer slot, starting at 1, before the program exits.
    ''' The sender field is "name,ip". The receiving UserJoin_Dispose removes a peer by the IP in
    ''' that field.
    ''' </summary>
    Private Sub SendMeLeft()
        Try
            For i As Integer = 1 To UserChatBoxList.Length - 1
                If UserChatBoxDefineList(i) Then
                    Dim SendTo, SendFrom As String
                    SendFrom = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
                    SendTo = UsersInformationList(i).Name & "," & UsersInformationList(i).PortIP
                    ChatSendMessage("[MessageSendStart][UserSendStart]" & SendFrom & "[UserSendEnd][UserReceiveStart]" & SendTo & _
                       "[UserReceiveEnd][SendMatterStart][UserLeft][SendMatterEnd][MessageSendEnd]", i)
                End If
            Next i
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' "Add" resizes every per-slot array so its highest index equals Count and keeps the existing
    ''' contents. Example: with three slots, Add with Count 3 gives four slots, and the new one is
    ''' slot 3. "Remove" only clears the entries and define flags for slot Count. The arrays keep
    ''' their length, and UserJoin_Dispose later hands the freed slot out again.
    ''' </summary>
    Private Sub AboutArrayLengthRefresh(ByVal Count As UInteger, ByVal Command As String)
        Try
            If Command = "Add" Then
                ReDim Preserve UserChatBoxList(Count)
                ReDim Preserve UserChatBoxDefineList(Count)
                ReDim Preserve UsersInformationList(Count)
                ReDim Preserve UserChatClientList(Count)
                ReDim Preserve UserChatFormList(Count)
                ReDim Preserve ChatFormDefineList(Count)
                ' The two-dimensional file lists grow in their last dimension, the user slot. That
                ' is the only dimension ReDim Preserve can change.
                ReDim Preserve ReceiveFileUserDefineList(30, Count)
                ReDim Preserve ReceiveFileUserClientList(30, Count)
                ReDim Preserve SendFileUserDefineList(30, Count)
                ReDim Preserve SendFileUserClientList(30, Count)
            ElseIf Command = "Remove" Then
                UserChatBoxList(Count) = Nothing
                UserChatBoxDefineList(Count) = False
                UsersInformationList(Count) = Nothing
                UserChatClientList(Count) = Nothing
                UserChatFormList(Count) = Nothing
                ChatFormDefineList(Count) = False
                ReceiveFileUserDefineList(30, Count) = False
                ReceiveFileUserClientList(30, Count) = Nothing
                SendFileUserDefineList(30, Count) = False
                SendFileUserClientList(30, Count) = Nothing
            End If
        Catch
        End Try
    End Sub
#End Region

    Private Sub ckbAutoSignIn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbAutoSignIn.CheckedChanged
        ' Keeps the tray menu in step with the checkbox. Hiding the window at start only applies
        ' to auto sign-in, so that option is enabled only while auto sign-in is checked.
        Me.软件启动后自动登录ToolStripMenuItem.Checked = ckbAutoSignIn.Checked
        Me.ckbShowForm.Enabled = ckbAutoSignIn.Checked
        Me.启动是否隐藏主窗口ToolStripMenuItem.Enabled = ckbAutoSignIn.Checked
    End Sub

    Private Sub ckbShowForm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbShowForm.CheckedChanged
        Me.启动是否隐藏主窗口ToolStripMenuItem.Checked = ckbShowForm.Checked
    End Sub

    ''' <summary>
    ''' Rewrites the main-form section of ConfigLib.dll and leaves the rest of the file unchanged.
    ''' It unmasks the file with XOR 128, replaces the text between the section markers, and writes
    ''' the file back masked the same way. XOR with the same value twice restores each byte, so one
    ''' loop does both jobs.
    ''' </summary>
    Private Sub SaveDefultConfig()
        Dim ConfigLib As String = Application.StartupPath & "\ConfigLib.dll"
        Dim ConfigLibString As String = ""
        If File.Exists(ConfigLib) Then
            Dim ConfigLibByte() As Byte = My.Computer.FileSystem.ReadAllBytes(ConfigLib)
            For i As UInt64 = 0 To ConfigLibByte.Length - 1
                ConfigLibByte(i) = ConfigLibByte(i) Xor 128
            Next i
            ConfigLibString = System.Text.Encoding.Unicode.GetString(ConfigLibByte, 0, ConfigLibByte.Length)
            ' The old file is deleted before the new content is built. It is written again in
            ' either branch below.
            File.Delete(ConfigLib)
        End If
        If ConfigLibString.Contains("[MainFormConfig_Start]") And ConfigLibString.Contains("[MainFormConfig_End]") Then
            ' EndString keeps everything after the end marker, and the substring before the start
            ' marker keeps everything in front of it. Other sections in the file therefore survive
            ' the rewrite.
            Dim EndString As String = ConfigLibString.Substring(ConfigLibString.IndexOf("[MainFormConfig_End]") + "[MainFormConfig_End]".Length)
            ConfigLibString = ConfigLibString.Substring(0, ConfigLibString.IndexOf("[MainFormConfig_Start]"))
            ' The fields are separated by ';' in this order: auto start, auto sign-in, hide
            ' window, selected adapter, then networks 1 to 3. FormLoad reads them back by position
            ' 0 to 6, so the two orders must match.
            ConfigLibString = ConfigLibString & "[MainFormConfig_Start]" & ckbAutoStartup.Checked & ";" & ckbAutoSignIn.Checked & ";" & ckbShowForm.Checked & ";" & cmbMyNetWorkList.Text _
            & ";" & txtUserNetWork1.Text & ";" & txtUserNetWork2.Text & ";" & txtUserNetWork3.Text & "[MainFormConfig_End]" & EndString

            Dim ConfigLibByteNew As Byte() = System.Text.Encoding.Unicode.GetBytes(ConfigLibString)
            For i As UInt64 = 0 To ConfigLibByteNew.Length - 1
                ConfigLibByteNew(i) = ConfigLibByteNew(i) Xor 128
            Next i
            My.Computer.FileSystem.WriteAllBytes(ConfigLib, ConfigLibByteNew, False)
        Else
            ' No section exists yet, so one is appended. The ';' before the end marker adds an
            ' empty eighth field, which FormLoad ignores.
            ConfigLibString = ConfigLibString & "[MainFormConfig_Start]" & ckbAutoStartup.Checked & ";" & ckbAutoSignIn.Checked & ";" & ckbShowForm.Checked & ";" & cmbMyNetWorkList.Text _
           & ";" & txtUserNetWork1.Text & ";" & txtUserNetWork2.Text & ";" & txtUserNetWork3.Text & ";[MainFormConfig_End]"

            Dim ConfigLibByteNew As Byte() = System.Text.Encoding.Unicode.GetBytes(ConfigLibString)
            For i As UInt64 = 0 To ConfigLibByteNew.Length - 1
                ConfigLibByteNew(i) = ConfigLibByteNew(i) Xor 128
            Next i
            My.Computer.FileSystem.WriteAllBytes(ConfigLib, ConfigLibByteNew, False)
        End If
    End Sub

    ''' <summary>
    ''' Turning the option on builds a .lnk next to the executable, with the same name and the
    ''' extension replaced (Chat.exe gives Chat.lnk). The link is then moved into the user's Startup
    ''' folder. Turning the option off deletes that link.
    ''' </summary>
    Private Sub ckbAutoStartup_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbAutoStartup.CheckedChanged
        Me.开机与系统一起启动ToolStripMenuItem.Checked = ckbAutoStartup.Checked
        Dim FilePath As String = Application.ExecutablePath
        Dim LnkFilePath As String = FilePath.Substring(0, FilePath.LastIndexOf(".")) & ".lnk"
        Dim AutoRunPath As String = Environment.GetFolderPath(Environment.SpecialFolder.Startup) & "\" & Path.GetFileName(LnkFilePath)
        ''启动文件目录
        If ckbAutoStartup.Checked Then
            If File.Exists(AutoRunPath) Then
                File.Delete(AutoRunPath)
            End If

            CreateShortCut(LnkFilePath)
            ''获取本软件的所在目录，并创建一个快捷方式
            If IO.File.Exists(LnkFilePath) Then
                Try
                    ''复制此快捷方式到系统启动目录
                    My.Computer.FileSystem.MoveFile(LnkFilePath, AutoRunPath)
                Catch ex As Exception

                End Try
            End If
            ' Success is judged by whether the link is in place, not by the value CreateShortCut
            ' returns. Setting Checked to False raises this handler again, and the off branch then
            ' removes any leftover link.
            If File.Exists(AutoRunPath) = False Then
                MsgBox("设置自启动失败")
                ckbAutoStartup.Checked = False
            End If
        Else
            If File.Exists(AutoRunPath) Then
                File.Delete(AutoRunPath)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds a shortcut through the Windows Script Host COM object that targets this executable
    ''' and uses its own icon. Returns True after Save and False if any step throws.
    ''' </summary>
    Public Function CreateShortCut(ByVal path As String)
        Try
            Dim shell0 As New IWshRuntimeLibrary.WshShellClass
            Dim shortcut As IWshRuntimeLibrary.IWshShortcut = CType(shell0.CreateShortcut(path), IWshRuntimeLibrary.IWshShortcut)
            With shortcut
                .TargetPath = Application.ExecutablePath
                .WindowStyle = 1
                .Description = Application.ExecutablePath.Substring(Application.ExecutablePath.LastIndexOf("\") + 1)
                .WorkingDirectory = Application.StartupPath
                .IconLocation = Reflection.Assembly.GetExecutingAssembly.Location + ",   0 "
                .Save()
            End With
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Sub txtPassWord_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtPassWord.KeyDown
        Try
            ' Enter in the password box runs the same path as the sign-in button.
            If e.KeyCode = Keys.Enter Then
                btnSingIn_Click(Nothing, Nothing)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Sign-in sequence: save the options, check the name and password, and create or verify the
    ''' account. Then ping the local address, start the listener, collect the subnets, start the
    ''' peer scan, and show the user list with the local user in slot 0. Each failure after the
    ''' account check shows a message and, during auto sign-in, brings the hidden window back.
    ''' </summary>
    Private Sub btnSingIn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSingIn.Click

        Try
            Try
                SaveDefultConfig()              '保存默认配置
                If cmbMyNameList.Text = "" Then
                    MsgBox("你还没有用户名,请直接输入你喜欢的名字,并在密码栏中输入你的新密码,软件将会自动帮你新建用户")
                    Exit Sub
                End If
                If txtPassWord.Text = "" Then
                    MsgBox("密码栏不能为空,请重新输入...")
                    Exit Sub
                End If
                ' With no account file, the first sign-in creates the account from the typed name
                ' and password. Otherwise both must equal the values FormLoad read from the file.
                If Not System.IO.File.Exists(UserPassWordPath) Then
                    UsersInformationList(0).Name = cmbMyNameList.Text
                    Dim UserPassWordStr() As Byte = System.Text.Encoding.Unicode.GetBytes(cmbMyNameList.Text & ";/\1qwa" & txtPassWord.Text)
                    For i As UInt64 = 0 To UserPassWordStr.Length - 1
                        UserPassWordStr(i) = UserPassWordStr(i) Xor 128
                    Next i
                    My.Computer.FileSystem.WriteAllBytes(UserPassWordPath, UserPassWordStr, False)
                Else
                    If txtPassWord.Text <> UsersInformationList(0).PassWord Or cmbMyNameList.Text <> UsersInformationList(0).Name Then
                        MsgBox("用户名或密码输入错误,请重新输入", , "输入错误")
                        txtPassWord.Clear()
                        txtPassWord.Focus()
                        If ckbAutoSignIn.Checked Then
                            MsgBox("抱歉,自动登录失败,请检查你的登录信息是否有误")
                            Me.Show()
                            Me.ShowIcon = True
                        End If
                        Exit Sub
                    End If
                End If
            Catch
                MsgBox("用户名保存失败")
            End Try
            UsersInformationList(0).PortNo = LestenerPortNo
            Dim MyNetWorktest As Ping
            MyNetWorktest = New Ping
            ' The selected adapter's own address must answer a 200 ms ping before the listener is
            ' started.
            If MyNetWorktest.Send(UsersInformationList(0).PortIP, 200).Status = IPStatus.Success Then
            Else
                MsgBox("你的网络异常,请检查你的网络情况")
                If ckbAutoSignIn.Checked Then
                    MsgBox("抱歉,自动登录失败,请检查你的登录信息是否有误")
                    Me.Show()
                    Me.ShowIcon = True
                End If
                Exit Sub
            End If
            Try
                bkgwLestener.RunWorkerAsync() '此函数开始监听端口
            Catch ex As Exception
                MsgBox("登入失败,请检查你的网络" & ex.ToString)
                If ckbAutoSignIn.Checked Then
                    MsgBox("抱歉,自动登录失败,请检查你的登录信息是否有误")
                    Me.Show()
                    Me.ShowIcon = True
                End If
                Exit Sub
            End Try
            Application.DoEvents()
            ' These tests overwrite each other, so only boxes filled in order are used. With boxes
            ' 1 and 3 filled and box 2 empty, only box 1 is scanned. With box 1 empty, UserIPList
            ' keeps whatever value it already had.
            If txtUserNetWork1.Text <> "" Then
                ReDim UserIPList(0)
                UserIPList(0) = txtUserNetWork1.Text
            End If
            If txtUserNetWork1.Text <> "" And txtUserNetWork2.Text <> "" Then
                ReDim UserIPList(1)
                UserIPList(0) = txtUserNetWork1.Text
                UserIPList(1) = txtUserNetWork2.Text
            End If
            If txtUserNetWork1.Text <> "" And txtUserNetWork2.Text <> "" And txtUserNetWork3.Text <> "" Then
                ReDim UserIPList(2)
                UserIPList(0) = txtUserNetWork1.Text
                UserIPList(1) = txtUserNetWork2.Text
                UserIPList(2) = txtUserNetWork3.Text
            End If

            '刷新我所在局域网的其它会员状态
            Dim BeginRefreshUser As Thread
            ' The scan runs on its own thread because it starts hundreds of probes one after
            ' another.
            BeginRefreshUser = New Thread(AddressOf RefreshOnlineUser)
            BeginRefreshUser.Priority = ThreadPriority.Highest
            BeginRefreshUser.Start()
            '设置初始用户信息
            PanelStartup.Visible = False
            ' Slot 0 becomes the local user's own box at the top of the list. Its size-change
            ' event triggers a relayout like every peer box.
            UserChatBoxDefineList(0) = True
            UserChatBoxList(0) = New UserInformationBox()
            PanelUserList.Location = New Point(0, 0)
            PanelUserList.Visible = True
            VScrollBar.Visible = False
            UserChatBoxList(0).LabelText = UsersInformationList(0).Name
            UserChatBoxList(0).OnLineColor = True
            PanelUserList.Controls.Add(UserChatBoxList(0))
            AddHandler UserChatBoxList(0).e_FormSizeChange, AddressOf UserListRefresh
            UserListRefresh()
            ' Every 30 seconds the heartbeat pings the local address. NetTestError runs if the
            ' ping fails.
            timCheckMeOnline.Interval = 30000
            timCheckMeOnline.Enabled = True
            '设置初始用户信息
        Catch ex As Exception
            MsgBox("登入失败,请检查你的网络或权限" & ex.ToString)
            If ckbAutoSignIn.Checked Then
                MsgBox("抱歉,自动登录失败,请检查你的登录信息是否有误")
                Me.Show()
                Me.ShowIcon = True
            End If
        End Try

    End Sub
    Private Sub cmbMyNetWorkList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMyNetWorkList.SelectedIndexChanged
        ' Choosing an adapter also sets network box 1 and the local address in slot 0, so the
        ' listener and the scan both follow this choice.
        Me.txtUserNetWork1.Text = cmbMyNetWorkList.SelectedItem.ToString
        UsersInformationList(0).PortIP = txtUserNetWork1.Text
    End Sub
    ''' <summary>
    ''' Load-time setup. Slot 0 is created first because the account data is read into it. The saved
    ''' options, the stored account and the adapter list are then loaded, and auto sign-in runs if
    ''' it was enabled. Every failure is swallowed except the "no adapters" case, which shows a
    ''' message and stops.
    ''' </summary>
    Private Sub FormLoad()
        Try
            AboutArrayLengthRefresh(0, "Add")
            Dim NicNumber As Byte
            Dim DefaultNetWork As String = ""
            Dim NetWorkAddress As String
            Dim ConfigLib As String = Application.StartupPath & "\ConfigLib.dll"
            Dim ConfigLibString As String = ""
            If File.Exists(ConfigLib) Then
                Dim ConfigLibByte() As Byte = My.Computer.FileSystem.ReadAllBytes(ConfigLib)
                For i As UInt64 = 0 To ConfigLibByte.Length - 1
                    ConfigLibByte(i) = ConfigLibByte(i) Xor 128
                Next i
                ConfigLibString = System.Text.Encoding.Unicode.GetString(ConfigLibByte, 0, ConfigLibByte.Length)
            Else
                Try
                    Dim ConfigLibBat As String = Application.StartupPath & "\ExprissionDllReg\Regist.bat"
                    If File.Exists(ConfigLibBat) Then
                        ' With no config file yet, the registration batch file runs hidden, and
                        ' the call waits up to 30000 ms for it to finish.
                        Shell(ConfigLibBat, AppWinStyle.Hide, True, 30000)
                    End If
                Catch ex As Exception
                End Try
            End If
            If ConfigLibString.Contains("[MainFormConfig_Start]") And ConfigLibString.Contains("[MainFormConfig_End]") Then
                Dim ConfigIndexStart As Integer
                Dim ConfigIndexEnd As Integer
                Dim ConfigLength As Integer
                Dim MainFormConfigString As String
                Dim MainFormConfig() As String
                ConfigIndexStart = ConfigLibString.IndexOf("[MainFormConfig_Start]", 0) + "[MainFormConfig_Start]".Length
                ConfigIndexEnd = ConfigLibString.IndexOf("[MainFormConfig_End]", 0)
                ConfigLength = ConfigIndexEnd - ConfigIndexStart
                MainFormConfigString = ConfigLibString.Substring(ConfigIndexStart, ConfigLength)
                MainFormConfig = MainFormConfigString.Split(";")
                ' A missing or malformed field throws on conversion. The controls set before it
                ' keep their new values, and the rest keep their defaults.
                Try
                    ckbAutoStartup.Checked = CBool(MainFormConfig(0))
                    ckbAutoSignIn.Checked = CBool(MainFormConfig(1))
                    ckbShowForm.Checked = CBool(MainFormConfig(2))
                    DefaultNetWork = MainFormConfig(3)
                    txtUserNetWork1.Text = MainFormConfig(4)
                    txtUserNetWork2.Text = MainFormConfig(5)
                    txtUserNetWork3.Text = MainFormConfig(6)
                Catch ex As Exception
                End Try
            End If
            Try
                If My.Computer.FileSystem.DirectoryExists(UserInformationFolderPath) Then
                    If File.Exists(UserPassWordPath) Then '读取用户密码
                        Dim UserPassWordByte() As Byte = My.Computer.FileSystem.ReadAllBytes(UserPassWordPath)
                        For i As UInt64 = 0 To UserPassWordByte.Length - 1
                            UserPassWordByte(i) = UserPassWordByte(i) Xor 128 '解密步骤
                        Next i
                        ' The file is trusted only if it contains the separator marker. Otherwise
                        ' it is deleted, and the next sign-in creates a new account.
                        If System.Text.Encoding.Unicode.GetString(UserPassWordByte).Contains(";/" + ChrW(92) + "1qwa") Then
                            Dim ReadData() As String = System.Text.Encoding.Unicode.GetString(UserPassWordByte).Split(";")
                            ' After splitting on ';', field 1 starts with the 6 marker characters
                            ' that follow the ';'. Substring(6) removes them and leaves the
                            ' password. Only text up to the next ';' is kept.
                            ReadData(1) = ReadData(1).Substring(6)
                            cmbMyNameList.Text = ReadData(0)
                            UsersInformationList(0).Name = ReadData(0)
                            UsersInformationList(0).PassWord = ReadData(1)
                            If ckbAutoSignIn.Checked Then
                                txtPassWord.Text = UsersInformationList(0).PassWord
                            End If
                        Else
                            File.Delete(UserPassWordPath)
                        End If
                    End If
                Else
                    My.Computer.FileSystem.CreateDirectory(UserInformationFolderPath)
                End If
            Catch ex As Exception
                MsgBox("用户文件夹不存在")
            End Try
            NicNumber = Dns.GetHostByName(Dns.GetHostName).AddressList.Length
            If NicNumber > 0 Then
                For index As Integer = 0 To NicNumber - 1
                    NetWorkAddress = Dns.GetHostByName(Dns.GetHostName()).AddressList.GetValue(index).ToString
                    cmbMyNetWorkList.Items.Add(NetWorkAddress)
                    If NetWorkAddress.Contains("192.168.") Then
                        If txtUserNetWork1.Text <> "" Then
                            If CInt(NetWorkAddress.Substring(8, NetWorkAddress.LastIndexOf(".") - 7)) < CInt(txtUserNetWork1.Text.Substring(8, txtUserNetWork1.Text.LastIndexOf(".") - 7)) Then
                                cmbMyNetWorkList.SelectedIndex = index
                            End If
                        Else
                            cmbMyNetWorkList.SelectedIndex = index
                        End If
                    End If
                Next index
            Else
                MsgBox("没有搜索到任何可用的网卡,软件功能不可用,请检查你的网络连接再试...")
                Exit Sub
            End If
            ' If no 192.168 address matched, the first adapter is chosen so there is always a
            ' selection.
            If cmbMyNetWorkList.SelectedIndex < 0 And cmbMyNetWorkList.Items.Count > 0 Then cmbMyNetWorkList.SelectedIndex = 0
            PanelUserList.Visible = False
            PanelStartup.Visible = True
            txtPassWord.Focus()
            If ckbAutoSignIn.Checked Then
                Dim DefaultLoginNetWork As Boolean = False
                ' Auto sign-in only goes ahead on the adapter saved in the config. If that adapter
                ' is no longer listed, the user is told and nothing is signed in.
                If cmbMyNetWorkList.Text <> DefaultNetWork Then
                    For index As Byte = 0 To CByte(cmbMyNetWorkList.Items.Count - 1)
                        If cmbMyNetWorkList.Items.Item(index) = DefaultNetWork Then
                            cmbMyNetWorkList.SelectedIndex = index
                            DefaultLoginNetWork = True
                            Exit For
                        End If
                    Next index
                Else
                    DefaultLoginNetWork = True
                End If
                If DefaultLoginNetWork Then '如果默认网络配置无问题时才进行自动登录.....
                    If ckbAutoSignIn.Checked And ckbShowForm.Checked Then
                        ' When the hide option is on, the window goes straight to the tray before
                        ' sign-in. btnSingIn_Click shows it again if sign-in fails.
                        Me.Hide()
                        Me.ShowInTaskbar = False
                        Me.FormShowNotifyFlag = True
                    End If
                    btnSingIn_Click(Nothing, Nothing)
                Else
                    MsgBox("自动登录失败,你默认登录的网卡有问题,请检查你的网络或手动登录")
                End If
            End If
            NotifyIconMe.Icon = My.Resources.IceOnLine_ico
            NotifyIconMe.ShowBalloonTip(2000, "提醒你", "软件已启动,谢谢你的使用", ToolTipIcon.None)
            NotifyIconMe.ContextMenuStrip = cmsNotifyIcon
            NotifyIconMe.Visible = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Looks for running processes with the name checked below, and compares each match with the
    ''' previous match. When a second copy is found, Yes kills the one that started earlier and No
    ''' kills the one that started later. Either way the method then ends or moves on to the next
    ''' process.
    ''' </summary>
    Private Sub CheckPrecess()
        Try
            Dim pcsVar As Process()
            pcsVar = Process.GetProcesses()
            Dim OneIsOpened As Boolean = False
            Dim OldProcess As Process
            For Each Processme In pcsVar
                If Processme.ProcessName = "FennoZo" Then
                    If OneIsOpened Then
                        If MsgBox("本软件已在当前系统下打开,为确保本软件的正常工作," & vbLf _
                                      & "本软件在同一系统下同一时刻只能同时运行一个.要强" & vbLf _
                                      & "制退出之前的进程,继续本次运行,请点<Yes>按键.", MsgBoxStyle.YesNo, "警告") _
                                      = MsgBoxResult.Yes Then  '强制退出已经打开的实例
                            If Processme.StartTime < OldProcess.StartTime Then
                                Processme.Kill()
                            Else
                                OldProcess.Kill()
                            End If
                            Exit Sub
                        Else '强制退出当前实例
                            If Processme.StartTime < OldProcess.StartTime Then
                                OldProcess.Kill()
                            Else
                                Processme.Kill()
                            End If

                        End If
                    End If
                    OneIsOpened = True
                    OldProcess = Processme
                End If
            Next Processme
        Catch

        End Try
    End Sub
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load can be raised again when the handle is rebuilt. The flag makes the process check
        ' and FormLoad run only once.
        If MeIsLoaded Then Exit Sub
        MeIsLoaded = True
        Try
            Me.CheckPrecess()
            FormLoad()
            txtPassWord.Focus()
        Catch
        End Try
    End Sub
#Region "刷新在线用户"
    ''' <summary>
    ''' Runs on the scan thread. It first connects slot 0 to the local listener and starts
    ''' ChatReceiveMessage on that connection. ChatReceiveMessage reads only from slot 0. It then
    ''' probes hosts 1 to 254 of each saved subnet, one new thread per host.
    ''' </summary>
    Private Sub RefreshOnlineUser()
        Try
            Try
                UserChatClientList(0) = New TcpClient()
                UserChatClientList(0).Connect(UsersInformationList(0).PortIP, UsersInformationList(0).PortNo)
                ReDim UserChatClientData(UserChatClientList(0).ReceiveBufferSize - 1)
                UserChatClientList(0).GetStream.BeginRead(UserChatClientData, 0, UserChatClientList(0).ReceiveBufferSize, AddressOf ChatReceiveMessage, Nothing) '开始监听信息,一有信息,自动进入回调
                ChatSendMessage("[MessageSendStart][UserSendStart]" & UsersInformationList(0).Name & "[UserSendEnd][SendMatterStart][JoinMySelf][SendMatterEnd][MessageSendEnd]", 0) '向自身IP发一个空[JoinMySelf],目的是尽快激活第一个链接
            Catch
            End Try
            '搜索我在线的其它会员
            Try
                For i As Byte = 0 To UserIPList.Length - 1
                    If UserIPList(i) <> "" Then
                        SearchUserIPstrTemp = UserIPList(i).Substring(0, UserIPList(i).LastIndexOf(".") + 1)
                        Dim Cs As String = SearchUserIPstrTemp
                        For j As Integer = 1 To 254
                            ' This loop exits the whole method as soon as MeIsClosed is True, so
                            ' the scan stops when the program exits.
                            Do Until MeIsClosed = False
                                Exit Sub
                            Loop
                            ' Waits until the previous probe thread has copied its address, so
                            ' SearchUserIPstrTemp is not overwritten before it is read.
                            Do While SearchUserGetFlag
                                Application.DoEvents()
                            Loop
                            SearchUserIPstrTemp = Cs & j.ToString
                            SearchUserGetFlag = True
                            Dim BeginRefreshUser As Thread
                            BeginRefreshUser = New Thread(AddressOf SearchOnlineUser)
                            BeginRefreshUser.Priority = ThreadPriority.Lowest
                            BeginRefreshUser.Start()
                        Next j
                    End If
                Next
            Catch
            End Try
            ' Shown once every probe has been started, not once they have all finished.
            MsgBox("搜索用户完毕")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Probe for one address. It copies the shared address and clears the flag straight away, so
    ''' the scan loop can move on. It skips the local address and pings for 200 ms. If the host
    ''' answers, it connects on the chat port and sends a [UserJoin] frame with the local "name,ip"
    ''' as sender, then closes the connection.
    ''' </summary>
    Private Sub SearchOnlineUser()
        Dim MyNetWorktest As Ping = New Ping '检查网络是否正常
        Try
            Dim SearchUserIPstr As String = SearchUserIPstrTemp
            SearchUserGetFlag = False
            If SearchUserIPstr = UsersInformationList(0).PortIP Then Exit Sub
            Dim UserPingFlag As Boolean = False
            Try
                If MyNetWorktest.Send(SearchUserIPstr, 200).Status = IPStatus.Success Then
                    UserPingFlag = True
                End If
                Application.DoEvents()
            Catch
            End Try
            Dim UserConnectFlag As Boolean = False
            Dim UserChatClientI As TcpClient = New TcpClient()
            If UserPingFlag Then
                Try
                    Application.DoEvents()
                    UserChatClientI.Connect(SearchUserIPstr, UsersInformationList(0).PortNo)
                    If UserChatClientI.Connected Then
                        UserConnectFlag = True
                    End If
                Catch
                    Me.timCheckMeOnline.Enabled = False
                End Try
            End If
            If UserConnectFlag Then
                Dim SendFrom As String = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
                Dim SendData() As Byte
                Dim UserChatSearchOnline As NetworkStream
                SyncLock UserChatClientI.GetStream
                    UserChatSearchOnline = UserChatClientI.GetStream()
                End SyncLock
                ' Frame layout used everywhere:
                ' [MessageSendStart][UserSendStart]name,ip[UserSendEnd][UserReceiveStart]target[UserReceiveEnd][SendMatterStart]content[SendMatterEnd][MessageSendEnd],
                ' encoded as UTF-16.
                SendData = System.Text.Encoding.Unicode.GetBytes("[MessageSendStart][UserSendStart]" & SendFrom & "[UserSendEnd][UserReceiveStart]" & SearchUserIPstr _
               & "[UserReceiveEnd][SendMatterStart][UserJoin][SendMatterEnd][MessageSendEnd]")
                UserChatSearchOnline.Write(SendData, 0, SendData.Length)
                UserChatSearchOnline.Flush()
            End If
            Try
                '关闭连接
                UserChatClientI.Close()
                UserChatClientI = Nothing
            Catch
                UserChatClientI = Nothing
            End Try
        Catch
        End Try

    End Sub
#End Region

#Region "发送信息函数"
    ''' <summary>
    ''' Writes one UTF-16 frame to a slot. Slot 0 keeps its persistent connection to the local
    ''' listener. Every other slot is closed and reconnected to the peer's address and port before
    ''' each message. Connect errors are swallowed, so they appear as result 1 (not connected) or 2
    ''' (exception). UserJoin_Dispose and ChatFormbtnSend_MouseClick act on this result.
    ''' </summary>
    Private Function ChatSendMessage(ByVal Message As String, ByVal User As Int32) As Byte
        Dim ErrorFlag As Byte = 0 '返回信息处理结果,0为成功，1为对方网络有问题，2为本地网络问题
        If User <> 0 Then
            Try
                UserChatClientList(User).Close()
                UserChatClientList(User) = Nothing
            Catch
                UserChatClientList(User) = Nothing
            End Try
            Try
                UserChatClientList(User) = New TcpClient()
            Catch
            End Try
            Try
                UserChatClientList(User).Connect(UsersInformationList(User).PortIP, UsersInformationList(User).PortNo)
            Catch
            End Try
        End If
        Try
            If UserChatClientList(User).Connected Then
                Dim SendData() As Byte
                Dim UserChatStream As NetworkStream
                SyncLock UserChatClientList(User).GetStream
                    UserChatStream = UserChatClientList(User).GetStream()
                End SyncLock
                SendData = System.Text.Encoding.Unicode.GetBytes(Message)
                UserChatStream.Write(SendData, 0, SendData.Length)
                UserChatStream.Flush()
            Else ''Connected==False
                ErrorFlag = 1
            End If
        Catch
            ErrorFlag = 2
        End Try
        Return ErrorFlag
    End Function
    ''' <summary>
    ''' Read callback for the slot-0 connection. It decodes the new bytes with the shared decoder,
    ''' appends them to GetChatReceiveString, and hands each complete frame to UpdateHistory on the
    ''' UI thread. It always ends by starting the next read.
    ''' </summary>
    Public Sub ChatReceiveMessage(ByVal arChat As IAsyncResult)
        Dim bytesRead As Int32
        Try
            SyncLock UserChatClientList(0).GetStream()
                bytesRead = UserChatClientList(0).GetStream.EndRead(arChat)
            End SyncLock
            If bytesRead < 1 Then GoTo ContinueReceData
            ' The decoder keeps state between calls. An odd byte at the end of one read is joined
            ' with the first byte of the next read instead of being lost.
            Dim ReadChars(ChatReceiveDecoder.GetCharCount(UserChatClientData, 0, bytesRead) - 1) As Char
            ChatReceiveDecoder.GetChars(UserChatClientData, 0, bytesRead, ReadChars, 0)
            GetChatReceiveString = GetChatReceiveString & New String(ReadChars)
            Dim DataIndexEnd As Integer
            Dim DataIndexStart As Integer
            Dim DataLength As Integer
            Dim HistoryData As String
            ' Frames are taken from the front in order. Example:
            ' "[MessageSendStart]X[MessageSendEnd][MessageSendStart]Y" hands "X" to UpdateHistory
            ' and keeps "[MessageSendStart]Y" until its end marker arrives. Any text before a
            ' start marker is dropped with its frame.
            While GetChatReceiveString.Contains("[MessageSendStart]") And GetChatReceiveString.Contains("[MessageSendEnd]")
                DataIndexStart = GetChatReceiveString.IndexOf("[MessageSendStart]", 0) + "[MessageSendStart]".Length
                DataIndexEnd = GetChatReceiveString.IndexOf("[MessageSendEnd]", 0)
                DataLength = DataIndexEnd - DataIndexStart
                HistoryData = GetChatReceiveString.Substring(DataIndexStart, DataLength)
                GetChatReceiveString = GetChatReceiveString.Substring(DataIndexEnd + "[MessageSendEnd]".Length, GetChatReceiveString.Length - (DataIndexEnd + "[MessageSendEnd]".Length))
                ' Invoke is synchronous, so each frame is fully handled before the next one is cut
                ' out.
                Me.Invoke(New delUpdateHistory(AddressOf UpdateHistory), HistoryData) '回到主线程
            End While
        Catch ex As Exception
        End Try
ContinueReceData:
        Try
            SyncLock UserChatClientList(0).GetStream
                UserChatClientList(0).GetStream.BeginRead(UserChatClientData, 0, UserChatClientData.Length, AddressOf ChatReceiveMessage, Nothing) '继续接收
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub
    Public Sub UpdateHistory(ByVal str As String)
        Try
            ' The tests run in this order and each returns, so presence frames are handled before
            ' chat, shake and file frames. "[UserJoin]" does not match inside "[UserJoinOk]",
            ' because the character after "Join" differs. The first test still lists both tags.
            If str.Contains("[UserJoin]") Or str.Contains("[UserJoinOk]") Or str.Contains("[UserLeft]") Then
                UserJoin_Dispose(str)
                Exit Sub
            End If
            ' The shake tag is matched with the single space between its markers, exactly as
            ' ChatFormbtnFormShake_Click sends it.
            If str.Contains("[UserTalkStart]") Or str.Contains("[SendFormVibrationStart] [SendFormVibrationEnd]") Then
                UserTalk_Dispose(str)
                Exit Sub
            End If
            If str.Contains("[SendFileStart]") Or str.Contains("[SendFileRespondStart]") Then
                UserSendFile_Dispose(str)
                Exit Sub
            End If
            If str.Contains("[JoinMySelfTest]") Then
                JoinMySelfTest_Flag = False
                JoinMySelfTest_ErrorCount = 0
            End If
        Catch
        End Try
    End Sub
#Region "发送文件"
    ''' <summary>
    ''' Handles both sides of a file offer. The sender is found by the "name,ip" pair in the frame.
    ''' A respond frame starts the waiting send form. A start frame opens a receive form that waits
    ''' for the user to accept or cancel.
    ''' </summary>
    Private Sub UserSendFile_Dispose(ByVal Message As String)
        Try
            Dim SendIndexStart, SendIndexEnd, SendLength As Integer
            Dim SendReceiveFromTo() As String
            SendIndexStart = Message.IndexOf("[UserSendStart]") + "[UserSendStart]".Length
            SendIndexEnd = Message.IndexOf("[UserSendEnd]")
            SendLength = SendIndexEnd - SendIndexStart
            SendReceiveFromTo = (Message.Substring(SendIndexStart, SendLength)).Split(",")
            For SendFileIndexMe As Integer = 1 To UserChatBoxList.Length - 1
                If UsersInformationList(SendFileIndexMe).Name = SendReceiveFromTo(0) And UsersInformationList(SendFileIndexMe).PortIP = SendReceiveFromTo(1) Then '目的中包含自己
                    If Message.Contains("[SendFileRespondStart]") Then
                        Dim SendFileRespondData() As String
                        SendIndexStart = Message.IndexOf("[SendFileRespondStart]") + "[SendFileRespondStart]".Length
                        SendIndexEnd = Message.IndexOf("[SendFileRespondEnd]")
                        SendLength = SendIndexEnd - SendIndexStart
                        ' The respond content is "port,row,". For example, "800,2," points row 2
                        ' of this peer's send forms at port 800 on the peer's address and sets
                        ' SendStartup. The row arrives as text and is converted implicitly to an
                        ' array index.
                        SendFileRespondData = (Message.Substring(SendIndexStart, SendLength)).Split(",")
                        SendFileUserClientList(SendFileRespondData(1), SendFileIndexMe).IPAddress = UsersInformationList(SendFileIndexMe).PortIP
                        SendFileUserClientList(SendFileRespondData(1), SendFileIndexMe).PortNo = SendFileRespondData(0)
                        SendFileUserClientList(SendFileRespondData(1), SendFileIndexMe).SendStartup = True
                    ElseIf Message.Contains("[SendFileStart]") Then
                        Dim SendFileStartData() As String
                        SendIndexStart = Message.IndexOf("[SendFileStart]") + "[SendFileStart]".Length
                        SendIndexEnd = Message.IndexOf("[SendFileEnd]")
                        SendLength = SendIndexEnd - SendIndexStart
                        ' The start content is "size,row,full sender path". Only the file name
                        ' part of the path is shown and used locally.
                        SendFileStartData = (Message.Substring(SendIndexStart, SendLength)).Split(",")
                        Dim FileNameShort As String = Path.GetFileName(SendFileStartData(2))
                        ReceiveFileUserDefineList(SendFileStartData(1), SendFileIndexMe) = True
                        ReceiveFileUserClientList(SendFileStartData(1), SendFileIndexMe) = New frmSendFileListener
                        ReceiveFileUserClientList(SendFileStartData(1), SendFileIndexMe).FileStatusText = "请稍后,正在连接..."
                        ReceiveFileUserClientList(SendFileStartData(1), SendFileIndexMe).FileSize = SendFileStartData(0)
                        ReceiveFileUserClientList(SendFileStartData(1), SendFileIndexMe).FileName = FileNameShort
                        ' Setting BoxDoubleClick and calling NewChatForm_Dispose opens or
                        ' activates the chat window for this peer, just as a real double-click
                        ' would.
                        UserChatBoxList(SendFileIndexMe).BoxDoubleClick = True
                        NewChatForm_Dispose()
                        ReceiveFileUserClientList(SendFileStartData(1), SendFileIndexMe).ReceiveStartup = False
                        ReceiveFileUserClientList(SendFileStartData(1), SendFileIndexMe).Show()
                        Application.DoEvents()
                        ' The receive form's accept and cancel buttons feed back into this form.
                        ' Those handlers find the form by scanning for its button flag.
                        AddHandler ReceiveFileUserClientList(SendFileStartData(1), SendFileIndexMe).e_MebtnSendFileReceiveMouseClick, _
                                             AddressOf ChatFormbtnSendFileReceive_MouseClick
                        AddHandler ReceiveFileUserClientList(SendFileStartData(1), SendFileIndexMe).e_MebtnReceiveFileCancelMouseClick, _
                                             AddressOf ChatFormbtnReceiveFileCancel_MouseClick
                    End If
                End If
            Next SendFileIndexMe

        Catch
        End Try
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Shakes a peer's chat window. It sets TopMost, maximizes for 500 ms and restores, then runs
    ''' 21 rounds of four moves LengthJump pixels in size. Each move waits 10 ms, and each round
    ''' ends by returning to the original point. The whole effect takes about 1.5 s, and Delay keeps
    ''' the UI responsive meanwhile.
    ''' </summary>
    Private Sub UserFormVibration_Dispose(ByVal i As UInteger)
        Try
            UserChatFormList(i).TopMost = True
            UserChatFormList(i).WindowState = FormWindowState.Maximized
            Delay(500)
            UserChatFormList(i).WindowState = FormWindowState.Normal
            Dim FormOldPoint As Point = UserChatFormList(i).Location
            For LengthJump As Byte = 0 To 20
                UserChatFormList(i).Location = New Point(UserChatFormList(i).Location.X + LengthJump, UserChatFormList(i).Location.Y)
                Delay(10)
                UserChatFormList(i).Location = New Point(UserChatFormList(i).Location.X - LengthJump, UserChatFormList(i).Location.Y + LengthJump)
                Delay(10)
                UserChatFormList(i).Location = New Point(UserChatFormList(i).Location.X - LengthJump, UserChatFormList(i).Location.Y - LengthJump)
                Delay(10)
                UserChatFormList(i).Location = New Point(UserChatFormList(i).Location.X + LengthJump, UserChatFormList(i).Location.Y + LengthJump)
                Delay(10)
                UserChatFormList(i).Location = FormOldPoint
                Delay(10)
            Next LengthJump
            UserChatFormList(i).TopMost = False
            UserChatFormList(i).rtxtSend.Focus()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows a received chat message or shake. It reads the sender pair, finds the matching peer
    ''' slot, opens or activates that peer's window, then either adds the message to the history box
    ''' and saves it, or shakes the window.
    ''' </summary>
    Private Sub UserTalk_Dispose(ByVal MessageTalk As String)
        Try
            Dim UserReceiveFromTo() As String
            Dim UserSendFromTo() As String
            Dim IndexStart, IndexEnd, Length As Int32
            Dim TalkData As String
            Dim ByteDatas() As Byte
            Dim ByteDatastream As MemoryStream
            Dim ByteIndex As UInt64
            Dim RichChatTextBox As ChatRichTextBox

            IndexStart = MessageTalk.IndexOf("[UserReceiveStart]") + "[UserReceiveStart]".Length
            IndexEnd = MessageTalk.IndexOf("[UserReceiveEnd]")
            Length = IndexEnd - IndexStart
            UserReceiveFromTo = (MessageTalk.Substring(IndexStart, Length)).Split(",")

            IndexStart = MessageTalk.IndexOf("[UserSendStart]") + "[UserSendStart]".Length
            IndexEnd = MessageTalk.IndexOf("[UserSendEnd]")
            Length = IndexEnd - IndexStart
            UserSendFromTo = (MessageTalk.Substring(IndexStart, Length)).Split(",")
            For IndexUserList As Integer = 1 To UserChatBoxList.Length - 1
                If UsersInformationList(IndexUserList).Name = UserSendFromTo(0) And UsersInformationList(IndexUserList).PortIP = UserSendFromTo(1) Then

                    UserChatBoxList(IndexUserList).BoxDoubleClick = True
                    NewChatForm_Dispose() '双击
                    If MessageTalk.Contains("[UserTalkStart]") Then
                        IndexStart = MessageTalk.IndexOf("[UserTalkStart]") + "[UserTalkStart]".Length
                        IndexEnd = MessageTalk.IndexOf("[UserTalkEnd]")
                        Length = IndexEnd - IndexStart
                        TalkData = MessageTalk.Substring(IndexStart, Length)
                        ByteDatas = System.Text.Encoding.Unicode.GetBytes(TalkData)
                        For ByteIndex = 0 To ByteDatas.Length - 1
                            ByteDatas(IndexUserList) = ByteDatas(IndexUserList) Xor 168
                        Next ByteIndex
                        ' The sender pads an odd-length RTF byte array with one byte so it can be
                        ' turned into UTF-16 text, and flags this with [SendMessageAddOneBit].
                        ' Removing the last byte here brings back the original length.
                        If MessageTalk.Contains("[SendMessageAddOneBit]") Then
                            ReDim Preserve ByteDatas(ByteDatas.Length - 2)
                        End If
                        ByteDatastream = New MemoryStream()
                        ByteDatastream.Write(ByteDatas, 0, ByteDatas.Length)
                        ByteDatastream.Position = 0
                        ' The RTF is loaded into a scratch box and copied in through SelectedRtf,
                        ' so formatting is kept when it is added to the end of the receive box.
                        RichChatTextBox = New ChatRichTextBox
                        RichChatTextBox.LoadFile(ByteDatastream, RichTextBoxStreamType.RichText)
                        RichChatTextBox.SelectAll()
                        UserChatFormList(IndexUserList).rtxtReceive.SelectionColor = Color.DeepSkyBlue
                        UserChatFormList(IndexUserList).rtxtReceive.SelectionFont = New Font("宋体", 10, FontStyle.Regular)
                        ' The time header is not zero-padded. For example, 9 h 5 min 3 s prints as
                        ' "9:5:3".
                        UserChatFormList(IndexUserList).rtxtReceive.AppendText(vbLf & Now.Hour.ToString + ":" & Now.Minute.ToString & ":" & Now.Second.ToString & "->>" & UserSendFromTo(0) & "_对我说:" & vbLf)
                        Application.DoEvents()
                        UserChatFormList(IndexUserList).rtxtReceive.Select(UserChatFormList(IndexUserList).rtxtReceive.Text.Length, 0)
                        UserChatFormList(IndexUserList).rtxtReceive.SelectedRtf = RichChatTextBox.SelectedRtf
                        UserChatFormList(IndexUserList).rtxtReceive.Select(UserChatFormList(IndexUserList).rtxtReceive.Text.Length, 0)
                        UserChatFormList(IndexUserList).rtxtReceive.ScrollToCaret()
                        Application.DoEvents()
                        SaveChatHistory(UserSendFromTo(0), IndexUserList)
                        UserChatFormList(IndexUserList).rtxtSend.Focus()
                    Else
                        If MessageTalk.Contains("[SendFormVibrationStart] [SendFormVibrationEnd]") Then '窗体抖动
                            UserFormVibration_Dispose(IndexUserList)
                        End If
                    End If

                End If
            Next IndexUserList

        Catch


        End Try
    End Sub

    ''' <summary>
    ''' Saves the whole receive box as RTF, XORs every byte with 168, and writes it into the peer's
    ''' folder under a file named from the year, month and day joined without separators or padding.
    ''' It writes a new file each time instead of appending. ReadChatHistory reverses these steps.
    ''' </summary>
    Private Sub SaveChatHistory(ByVal UserName As String, ByVal i As UInteger)
        Try
            Application.DoEvents()
            Dim ReadHistoryStream As MemoryStream = New MemoryStream()
            Dim ReadHistoryFileStream As FileStream
            Dim ChatHistoryByteData() As Byte
            UserChatFormList(i).rtxtReceive.SaveFile(ReadHistoryStream, RichTextBoxStreamType.RichText)
            ReadHistoryStream.Position = 0
            ' This gives the array one more element than the stream length. Only
            ' ReadHistoryStream.Length bytes are read in and written out.
            ReDim ChatHistoryByteData(ReadHistoryStream.Length)
            ReadHistoryStream.Read(ChatHistoryByteData, 0, ReadHistoryStream.Length)
            For j As UInt64 = 0 To ChatHistoryByteData.Length - 1
                ChatHistoryByteData(j) = ChatHistoryByteData(j) Xor 168
            Next j
            Dim FolderPath As String = Me.UserInformationFolderPath & " \" & UserName
            ' The folder name comes from a peer-supplied user name. A name that resolves outside
            ' the history folder, for example one containing "..", makes the method exit without
            ' writing.
            If Not IsInsideFolder(Me.UserInformationFolderPath & " \", FolderPath) Then
                Exit Sub
            End If
            If Not My.Computer.FileSystem.DirectoryExists(FolderPath) Then
                My.Computer.FileSystem.CreateDirectory(FolderPath)
            End If
            FolderPath = FolderPath & "\" & Year(Now).ToString & Month(Now).ToString & Day(Now).ToString & ".his"
            Application.DoEvents()
            If File.Exists(FolderPath) Then
                File.Delete(FolderPath)
            End If
            ReadHistoryFileStream = New FileStream(FolderPath, FileMode.Create, FileAccess.Write)
            ReadHistoryFileStream.Write(ChatHistoryByteData, 0, ReadHistoryStream.Length)
            ReadHistoryFileStream.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Resolves both paths to absolute form and gives the base exactly one trailing separator. The
    ''' prefix test therefore only matches whole folder names. Example: base "X\Info" becomes
    ''' "X\Info\", and "X\Info\..\Other" resolves to "X\Other", which does not match, so the result
    ''' is False. The comparison ignores case.
    ''' </summary>
    Private Function IsInsideFolder(ByVal BasePath As String, ByVal FolderPath As String) As Boolean
        Dim FullBase As String = Path.GetFullPath(BasePath).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim FullPath As String = Path.GetFullPath(FolderPath)
        Return FullPath.StartsWith(FullBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Handles peer arrival and departure. [UserLeft] removes every live slot whose address matches
    ''' the sender's. A join adds the sender to a reused or new slot. A [UserJoin] also gets a
    ''' [UserJoinOk] reply. A [UserJoinOk] is not answered, so two clients do not keep answering
    ''' each other.
    ''' </summary>
    Private Sub UserJoin_Dispose(ByVal MessageReceived As String)
        Try
            Dim IndexStart, IndexEnd, Length As Integer
            Dim SendReceiveFromTo() As String
            IndexStart = MessageReceived.IndexOf("[UserSendStart]") + "[UserSendStart]".Length
            IndexEnd = MessageReceived.IndexOf("[UserSendEnd]")
            Length = IndexEnd - IndexStart
            SendReceiveFromTo = (MessageReceived.Substring(IndexStart, Length)).Split(",")
            If MessageReceived.Contains("[UserLeft]") Then
                ' This loop starts at slot 0 and checks all live slots. The slot's box, window and
                ' entries are cleared, and the list is laid out again.
                For index As UInteger = 0 To UserChatBoxList.Length - 1
                    If UserChatBoxDefineList(index) AndAlso UsersInformationList(index).PortIP = SendReceiveFromTo(1) Then
                        PanelUserList.Controls.Remove(UserChatBoxList(index))
                        Try
                            UserChatFormList(index).Close()
                        Catch ex As Exception
                        End Try
                        NotifyIconMe.ShowBalloonTip(2000, "提醒你", UsersInformationList(index).Name & "_用户已离线", ToolTipIcon.None)
                        AboutArrayLengthRefresh(index, "Remove")
                        UserListRefresh()
                    End If
                Next index
            End If
            If MessageReceived.Contains("[UserJoin]") Or MessageReceived.Contains("[UserJoinOk]") Then '有用户上线
                Dim UserListIndex As Integer
                Try
                    Dim UsePresentMemorySpace As Boolean = False
                    If UserChatBoxDefineList.Length > 1 Then
                        ' First choice: a slot already shown with the same address. Jumping to the
                        ' reply keeps a repeated join from adding a duplicate box.
                        For index As UInteger = 1 To UserChatBoxList.Length - 1 '查找有没有和目前能匹配的实例,只对目前窗体里面有的
                            If UserChatBoxDefineList(index) AndAlso PanelUserList.Controls.Contains(UserChatBoxList(index)) AndAlso UsersInformationList(index).PortIP = SendReceiveFromTo(1) Then
                                UserListIndex = index
                                GoTo UserListDispose
                            End If
                        Next index
                        ' Second choice: the first slot that "Remove" has freed. Only if none is
                        ' free does the arrays grow by one slot at the end.
                        For index As UInteger = 1 To UserChatBoxDefineList.Length - 1 '如没有找符合条件(已从窗体上移除)的想匹配的,则从未移除的实例中分配一个
                            If UserChatBoxDefineList(index) = False Then ''重新分配
                                UserListIndex = index
                                UsePresentMemorySpace = True
                                Exit For

                            End If
                        Next index
                    End If
                    If UsePresentMemorySpace = False Then
                        AboutArrayLengthRefresh(UserChatBoxList.Length, "Add")
                        UserListIndex = UserChatBoxList.Length - 1
                    End If
                    ' The name and address come from the frame. The port is always the shared chat
                    ' port. The other profile fields get the fixed values below.
                    UsersInformationList(UserListIndex).Name = SendReceiveFromTo(0)
                    UsersInformationList(UserListIndex).PortIP = SendReceiveFromTo(1)
                    UsersInformationList(UserListIndex).PortNo = LestenerPortNo
                    UsersInformationList(UserListIndex).Age = 18
                    UsersInformationList(UserListIndex).Gender = "女"
                    UsersInformationList(UserListIndex).Department = "工程"
                    UsersInformationList(UserListIndex).Picture = My.Resources.IceOnLine_jpg
                    UserChatBoxList(UserListIndex) = New UserInformationBox
                    UserChatBoxDefineList(UserListIndex) = True
                    UserChatBoxList(UserListIndex).LabelText = UsersInformationList(UserListIndex).Name
                    UserChatBoxList(UserListIndex).OnLineColor = True
                    PanelUserList.Controls.Add(UserChatBoxList(UserListIndex))
                    AddHandler UserChatBoxList(UserListIndex).e_MouseDoubleClick, _
                    AddressOf UserChatBox_DoubleClick
                    AddHandler UserChatBoxList(UserListIndex).e_FormSizeChange, _
                    AddressOf UserListRefresh
                    UserListRefresh()
                    NotifyIconMe.ShowBalloonTip(2000, "提醒你", UsersInformationList(UserListIndex).Name & "_用户已上线", ToolTipIcon.None)
                Catch
                End Try
UserListDispose:
                If MessageReceived.Contains("[UserJoin]") Then
                    Try
                        Dim SendFrom As String = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
                        Dim SendTo As String = UsersInformationList(UserListIndex).Name & "," & UsersInformationList(UserListIndex).PortIP
                        ' Up to three attempts, stopping at the first one where ChatSendMessage
                        ' returns 0.
                        For i As Byte = 0 To 2
                            If Me.ChatSendMessage("[MessageSendStart][UserSendStart]" & SendFrom & "[UserSendEnd][UserReceiveStart]" & SendTo & _
                          "[UserReceiveEnd][SendMatterStart][UserJoinOk][SendMatterEnd][MessageSendEnd]", UserListIndex) = 0 Then
                                GoTo QuitUser
                            End If
                        Next i
                    Catch
                    End Try
                End If
            End If
QuitUser:
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Stacks the live boxes that are on the panel from top to bottom. Each box's Y is the sum of
    ''' the heights above it, and the panel height becomes the total. If the panel is taller than
    ''' the form minus 50, a scrollbar is shown whose Maximum counts 25-pixel steps. Example: four
    ''' 60-pixel boxes give 240 px, which is more than a 200-pixel form minus 50, so Maximum is 240
    ''' \ 25 = 9.
    ''' </summary>
    Private Sub UserListRefresh()
        Try
            Dim UserNumber As UInteger = 0
            '重新调整用户列表pnlChatFormShow的状态
            For i As UInteger = 0 To UserChatBoxList.Length - 1
                If UserChatBoxDefineList(i) AndAlso PanelUserList.Controls.Contains(UserChatBoxList(i)) = True Then
                    If i > 0 Then
                        UserChatBoxList(i).Location = New System.Drawing.Point(0, UserNumber) 'UserNumber为前面各用户框的高度之和
                    Else
                        UserChatBoxList(i).Location = New System.Drawing.Point(0, 0)
                    End If
                    UserNumber += UserChatBoxList(i).Height
                    PanelUserList.Height = UserNumber
                    UserChatBoxList(i).Width = PanelUserList.Width
                    UserChatBoxList(i).Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
                    Application.DoEvents()
                End If
            Next i
            If PanelUserList.Height > Me.Height - 50 Then
                VScrollBar.Visible = True
                PanelUserList.Width = Me.Width - VScrollBar.Width - 7
                VScrollBar.Maximum = PanelUserList.Height \ 25
            Else
                VScrollBar.Visible = False
                PanelUserList.Width = Me.Width
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each wheel notch moves the panel 25 px, but only while part of it is hidden in that
    ''' direction. The scrollbar moves by Maximum divided by the number of 25-pixel steps that are
    ''' hidden. Example: a 240-pixel panel in a 200-pixel form hides 90 px, which is 3 steps, so
    ''' with Maximum 9 the value moves 3. If less than 25 px is hidden, the divisor is 0, the
    ''' exception is swallowed, and only the panel moves.
    ''' </summary>
    Private Sub frmMain_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            FormMouseWheelFlag = True
            If PanelUserList.Height > Me.Height - 50 Then
                If e.Delta > 0 Then
                    If PanelUserList.Location.Y < 0 Then
                        PanelUserList.Location = New Point(0, PanelUserList.Location.Y + 25)
                        If VScrollBar.Value > -1 Then
                            VScrollBar.Value -= VScrollBar.Maximum \ ((PanelUserList.Height - Me.Height + 50) \ 25)
                        End If
                    End If
                Else
                    If PanelUserList.Height + PanelUserList.Location.Y > Me.Height - 50 Then
                        PanelUserList.Location = New Point(0, PanelUserList.Location.Y - 25)
                        If VScrollBar.Value < VScrollBar.Maximum Then
                            VScrollBar.Value += VScrollBar.Maximum \ ((PanelUserList.Height - Me.Height + 50) \ 25)
                        End If
                    End If
                End If
            End If
        Catch
        End Try
    End Sub
    Private Sub VScrollBar_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar.Scroll
        Try
            If FormMouseWheelFlag Then
                FormMouseWheelFlag = False
                Exit Sub
            End If
            ' Moves the panel 25 px for each unit the scrollbar value changed, in the matching
            ' direction. Upward moves stop once the top is back at 0.
            If e.NewValue > e.OldValue Then
                If PanelUserList.Height > Me.Height - 50 Then
                    PanelUserList.Location = New Point(0, PanelUserList.Location.Y - 25 * (e.NewValue - e.OldValue))
                End If
            Else
                If PanelUserList.Location.Y < 0 Then
                    PanelUserList.Location = New Point(0, PanelUserList.Location.Y + 25 * (e.OldValue - e.NewValue))
                End If
            End If
        Catch
        End Try

    End Sub
    Private Sub frmMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        FormMovePoint.X = e.X
        FormMovePoint.Y = e.Y
        FormMoveLocation.X = Location.X
        FormMoveLocation.Y = Location.Y
        FormMoveFlag = True
    End Sub

    Private Sub frmMain_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        Try
            ' Both branches add the cursor's offset from the press point, e.X − FormMovePoint.X
            ' and the same for Y. Because e is in form coordinates and the form follows the
            ' cursor, this offset shrinks back toward zero after each move. Dragging is ignored
            ' while the window is maximized or minimized.
            If FormMoveFlag And Me.WindowState = FormWindowState.Normal Then

                If e.X > FormMovePoint.X Then
                    FormMoveLocation.X += e.X - FormMovePoint.X
                Else
                    FormMoveLocation.X -= FormMovePoint.X - e.X
                End If
                If e.Y > FormMovePoint.Y Then
                    FormMoveLocation.Y += e.Y - FormMovePoint.Y
                Else
                    FormMoveLocation.Y -= FormMovePoint.Y - e.Y
                End If
                Location = FormMoveLocation
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        FormMoveFlag = False
    End Sub
    ''' <summary>
    ''' The box event carries no arguments. NewChatForm_Dispose finds the clicked box by its
    ''' BoxDoubleClick flag.
    ''' </summary>
    Private Sub UserChatBox_DoubleClick()
        Try
            NewChatForm_Dispose()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Opens a chat window for every box whose BoxDoubleClick flag is set, and clears the flag. A
    ''' window never created is created. One that has been closed is replaced by a new one. One
    ''' still open is restored if minimized and brought forward. Button handlers are attached only
    ''' to new windows, so each window gets one set.
    ''' </summary>
    Private Sub NewChatForm_Dispose()
        Try
            For i As Integer = 1 To UserChatBoxList.Length - 1
                If UserChatBoxDefineList(i) AndAlso UserChatBoxList(i).BoxDoubleClick Then
                    UserChatBoxList(i).BoxDoubleClick = False
                    If ChatFormDefineList(i) = False Then
                        UserChatFormList(i) = New frmChat()
                        ChatFormDefineList(i) = True
                        UserRefrese(i)
                        UserChatFormList(i).Show()
                        ChatFormButton_AddressOf(i)
                    Else
                        If UserChatFormList(i).FormIsOpened = False Then
                            UserChatFormList(i) = New frmChat()
                            UserRefrese(i)
                            UserChatFormList(i).Show()
                            Application.DoEvents()
                            ChatFormButton_AddressOf(i)
                        Else
                            If UserChatFormList(i).FormIsOpened = True Then
                                If UserChatFormList(i).WindowState = FormWindowState.Minimized Then
                                    UserChatFormList(i).WindowState = FormWindowState.Normal
                                End If
                                UserChatFormList(i).Activate()
                            End If
                        End If
                    End If
                    UserChatFormList(i).rtxtSend.Focus()
                End If
            Next i
            Application.DoEvents()
        Catch
        End Try
    End Sub
    Private Sub ChatFormButton_AddressOf(ByVal i As Integer)
        Try
            ' The window events carry no arguments. Each handler scans all slots for the button
            ' flag the window set, to find which window raised it.
            AddHandler UserChatFormList(i).e_MebtnSendMouseClick, _
         AddressOf ChatFormbtnSend_MouseClick
            AddHandler UserChatFormList(i).e_MebtnSendFileMouseClick, _
       AddressOf ChatFormbtnSendFile_MouseClick
            AddHandler UserChatFormList(i).e_MebtnFormShakeClick, _
       AddressOf ChatFormbtnFormShake_Click
        Catch ex As Exception
        End Try
    End Sub
#Region "我所在局域网的其它用户列表的刷新"

    '设置联系人列表信息
    Private Sub UserRefrese(ByVal i As Integer)
        ' Copies the peer's picture, name and mood, and the local name, into a newly created
        ' window, then loads the saved history into its receive box.
        Try
            UserChatFormList(i).picChatPicture.Image = UsersInformationList(i).Picture
            UserChatFormList(i).Text = UsersInformationList(i).Name
            UserChatFormList(i).lblChatName.Text = UsersInformationList(i).Name
            UserChatFormList(i).txtChatMood.Text = UserChatBoxList(i).txtMood.Text
            UserChatFormList(i).lblMyName.Text = UsersInformationList(0).Name
            ReadChatHistory(UsersInformationList(i).Name, i) '读取用户历史聊天记录
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reverses SaveChatHistory: it builds the same folder and date-named file, applies XOR 168 to
    ''' every byte, and loads the result as RTF. With no folder or file for that date, the box is
    ''' left empty. Peer names that resolve outside the history folder are rejected in the same way.
    ''' </summary>
    Private Sub ReadChatHistory(ByVal UserName As String, ByVal i As UInteger)
        Try
            Application.DoEvents()
            Dim FolderPath As String = Me.UserInformationFolderPath & " \" & UserName
            Dim ChatHistoryByteData() As Byte
            Dim ReadHistoryStream As MemoryStream
            Dim ReadHistoryFileStream As FileStream
            If Not IsInsideFolder(Me.UserInformationFolderPath & " \", FolderPath) Then
                Exit Sub
            End If
            If My.Computer.FileSystem.DirectoryExists(FolderPath) Then
                FolderPath = FolderPath & "\" & Year(Now).ToString & Month(Now).ToString & Day(Now).ToString & ".his"
                If File.Exists(FolderPath) = True Then
                    ReadHistoryFileStream = New FileStream(FolderPath, FileMode.Open, FileAccess.Read)
                    ReDim ChatHistoryByteData(ReadHistoryFileStream.Length - 1)
                    ReadHistoryFileStream.Read(ChatHistoryByteData, 0, ReadHistoryFileStream.Length)
                    For j As UInt64 = 0 To ChatHistoryByteData.Length - 1
                        ChatHistoryByteData(j) = ChatHistoryByteData(j) Xor 168
                    Next j
                    ReadHistoryStream = New MemoryStream()
                    ReadHistoryStream.Write(ChatHistoryByteData, 0, ReadHistoryFileStream.Length)
                    ReadHistoryStream.Position = 0
                    UserChatFormList(i).rtxtReceive.LoadFile(ReadHistoryStream, RichTextBoxStreamType.RichText)
                    UserChatFormList(i).rtxtReceive.AppendText(" ")
                    ReadHistoryFileStream.Close()
                End If
            End If
        Catch
        End Try
    End Sub
#End Region

#Region "用户聊天窗体消息处理"
    ''' <summary>
    ''' Handles the shake button of whichever window raised it. It sends the shake frame to that
    ''' peer and also shakes the local window.
    ''' </summary>
    Private Sub ChatFormbtnFormShake_Click()
        Try
            For i As Integer = 1 To UserChatBoxList.Length - 1
                If ChatFormDefineList(i) Then
                    If UserChatFormList(i).MebtnFormShakeClickFlag Then
                        UserChatFormList(i).MebtnFormShakeClickFlag = False
                        Dim MatterStr As String = "[SendFormVibrationStart] [SendFormVibrationEnd]"
                        Dim SendStr As String = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
                        Dim ReceiveStr As String = UsersInformationList(i).Name & "," & UsersInformationList(i).PortIP
                        ChatSendMessage("[MessageSendStart][UserSendStart]" & SendStr & "[UserSendEnd][UserReceiveStart]" & ReceiveStr & _
                                        "[UserReceiveEnd][SendMatterStart]" & MatterStr & "[SendMatterEnd][MessageSendEnd]", i)
                        UserFormVibration_Dispose(i)

                    End If
                End If
            Next i
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Handles Agree on a receive form. It asks for a folder, reserves a listening port through
    ''' StartupFileReceive, and replies with "[SendFileRespondStart]port,row,[SendFileRespondEnd]".
    ''' UserSendFile_Dispose on the sender reads that reply. Example: port 800 and row 2 give
    ''' "800,2,".
    ''' </summary>
    Private Sub ChatFormbtnSendFileReceive_MouseClick()
        Try
            For i As Integer = 1 To UserChatBoxList.Length - 1
                If ChatFormDefineList(i) Then
                    For j As Integer = 0 To 29
                        If ReceiveFileUserDefineList(j, i) Then
                            If ReceiveFileUserClientList(j, i).ButtonConsent Then
                                ReceiveFileUserClientList(j, i).ButtonConsent = False
                                ReceiveFileUserClientList(j, i).btnAgree.Enabled = False
                                Dim FileOutPath As New FolderBrowserDialog()
                                FileOutPath.Description = "保存到..."
                                FileOutPath.ShowNewFolderButton = True
                                Dim FileOutPathstr, ReceiveFileUserNameSendStr, ReceiveFileUserNameReceiveStr As String
                                FileOutPathstr = ""
                                ' Yes deletes the existing file and continues. No shows the folder
                                ' dialog again. Cancel, or closing the dialog, enables Agree again
                                ' and moves on to the next row without replying.
                                While True
                                    If FileOutPath.ShowDialog() = DialogResult.OK Then
                                        FileOutPathstr = FileOutPath.SelectedPath & "\" & ReceiveFileUserClientList(j, i).FileName
                                        If System.IO.File.Exists(FileOutPathstr) = True Then
                                            Dim MessageResult As DialogResult = MsgBox("指定的文件已存在,要覆盖旧文件点 Yes;要指定新文件夹点 No", MsgBoxStyle.YesNoCancel)
                                            If MessageResult = vbYes Then
                                                File.Delete(FileOutPathstr)
                                                Exit While
                                            ElseIf MessageResult = vbNo Then
                                            ElseIf MessageResult = vbCancel Then
                                                ReceiveFileUserClientList(j, i).btnAgree.Enabled = True
                                                Continue For
                                            End If
                                        Else
                                            Exit While
                                        End If
                                    Else '不选文件夹,回到接收窗口
                                        ReceiveFileUserClientList(j, i).btnAgree.Enabled = True
                                        Continue For
                                    End If
                                End While
                                Dim ReceiveFileUserPort As Int32 = Me.StartupFileReceive(UsersInformationList(0).PortIP, ReceiveFileUserClientList(j, i).FileSize, UsersInformationList(i).Name, FileOutPathstr, j, i)
                                Try
                                    ReceiveFileUserNameSendStr = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
                                    ReceiveFileUserNameReceiveStr = UsersInformationList(i).Name & "," & UsersInformationList(i).PortIP
                                    Dim MatterStr As String = "[SendFileRespondStart]" & ReceiveFileUserPort.ToString & "," & j.ToString & ",[SendFileRespondEnd]"
                                    Me.ChatSendMessage("[MessageSendStart][UserSendStart]" & ReceiveFileUserNameSendStr & "[UserSendEnd][UserReceiveStart]" & _
                                                            ReceiveFileUserNameReceiveStr & "[UserReceiveEnd][SendMatterStart]" _
                                                            & MatterStr & "[SendMatterEnd][MessageSendEnd]", i)
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next j
                End If
            Next i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Frees the send row whose cancel flag is set. Only when CancelMessage equals the literal
    ''' checked here is the peer told which row was cancelled.
    ''' </summary>
    Private Sub ChatFormbtnSendFileCancel_MouseClick(ByVal CancelMessage As String)
        Try
            For i As Integer = 1 To UserChatBoxList.Length - 1
                If ChatFormDefineList(i) Then
                    For j As Integer = 0 To 29
                        If SendFileUserDefineList(j, i) Then
                            If SendFileUserClientList(j, i).ButtonCancel Then
                                SendFileUserClientList(j, i).ButtonCancel = False
                                SendFileUserDefineList(j, i) = False
                                If CancelMessage = "取消" Then
                                    Dim MatterStr As String = "[SendFileCancelStart]" & j & "[SendFileCancelEnd]"
                                    Dim SendStr As String = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
                                    Dim ReceiveStr As String = UsersInformationList(i).Name & "," & UsersInformationList(i).PortIP
                                    Me.ChatSendMessage("[MessageSendStart][UserSendStart]" & SendStr & "[UserSendEnd][UserReceiveStart]" & ReceiveStr & _
                                                        "[UserReceiveEnd][SendMatterStart]" & MatterStr & "[SendMatterEnd][MessageSendEnd]", i)
                                End If
                            End If

                        End If
                    Next j
                End If
            Next i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Frees the receive row whose cancel flag is set, and sets to 0 every port entry equal to
    ''' ReceivePortNo, so StartupFileReceive can hand that port out again.
    ''' </summary>
    Private Sub ChatFormbtnReceiveFileCancel_MouseClick(ByVal CancelMessage As String, ByVal ReceivePortNo As Int32)
        Try
            For i As Integer = 1 To UserChatBoxList.Length - 1
                If ChatFormDefineList(i) Then
                    For j As Integer = 0 To 29
                        If ReceiveFileUserDefineList(j, i) Then
                            If ReceiveFileUserClientList(j, i).ButtonCancel Then
                                ReceiveFileUserClientList(j, i).ButtonCancel = False
                                ReceiveFileUserDefineList(j, i) = False
                                For st As Integer = 0 To ReceiveFilePortNoList.Length - 1
                                    If ReceiveFilePortNoList(st) = ReceivePortNo Then
                                        ReceiveFilePortNoList(st) = 0
                                    End If
                                Next st
                            End If

                        End If
                    Next j
                End If
            Next i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Picks the first free entry i and uses port 800+i. If none is free, the list is extended.
    ''' ReDim with Length+1 adds two entries, so a full two-entry list becomes four: port 803 is
    ''' used now and entry 2 stays free for port 802 next time. Once the list has more than 87
    ''' entries it shows a message and returns 0. Otherwise it sets up the receive form and returns
    ''' the port.
    ''' </summary>
    Private Function StartupFileReceive(ByVal IPAddress As String, ByVal FileSize As String, ByVal SendFileUserName As String, ByVal FileOutPath As String, ByVal FileList As Int32, ByVal User As Int32) As Int32
        Try
            Dim ReceiveListenerPort As Int32
            Dim ReceivePortExit As Boolean = True
            For i As Integer = 0 To ReceiveFilePortNoList.Length - 1
                If ReceiveFilePortNoList(i) = 0 Then '如果有已完成的传送,则用其端口号传送
                    ReceiveFilePortNoList(i) = 800 + i
                    ReceiveListenerPort = ReceiveFilePortNoList(i)
                    ReceivePortExit = False
                    Exit For
                End If
            Next i
            If ReceivePortExit Then
                If ReceiveFilePortNoList.Length > 87 Then
                    MsgBox(" 超出最大总接收....")
                    Exit Function
                Else
                    ReDim Preserve ReceiveFilePortNoList(ReceiveFilePortNoList.Length + 1)
                    ReceiveFilePortNoList(ReceiveFilePortNoList.Length - 1) = 800 + ReceiveFilePortNoList.Length - 1
                    ReceiveListenerPort = ReceiveFilePortNoList(ReceiveFilePortNoList.Length - 1)
                End If

            End If
            ReceiveFileUserClientList(FileList, User).IPAddress = IPAddress
            ReceiveFileUserClientList(FileList, User).PortNo = ReceiveListenerPort
            ReceiveFileUserClientList(FileList, User).FileSize = FileSize
            ReceiveFileUserClientList(FileList, User).SendFileUserName = SendFileUserName
            ReceiveFileUserClientList(FileList, User).FileOutPath = FileOutPath
            ReceiveFileUserClientList(FileList, User).ReceiveStartup = True
            Return ReceiveListenerPort
        Catch ex As Exception
        End Try
    End Function
    Private Sub StartupFileSend(ByVal IPAddress As String, ByVal FilePath As String, ByVal ReceiveFileUserName As String, ByVal PortNo As Int32, ByVal FileList As Int32, ByVal User As Int32)
        Try
            SendFileUserClientList(FileList, User).IPAddress = IPAddress
            SendFileUserClientList(FileList, User).PortNo = PortNo
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles the send-file button. It takes the first free row 0 to 29 for this peer, creates and
    ''' hooks the send form, and offers the file as "[SendFileStart]size,row,full
    ''' path[SendFileEnd]". The form then waits until UserSendFile_Dispose receives the peer's
    ''' reply.
    ''' </summary>
    Private Sub ChatFormbtnSendFile_MouseClick() '我发送文件
        Dim Index As Int32
        Try
            For Index = 1 To UserChatBoxList.Length - 1
                If ChatFormDefineList(Index) AndAlso UserChatFormList(Index).MebtnSendFileClickFlag Then
                    UserChatFormList(Index).MebtnSendFileClickFlag = False
                    Dim OpenFile As New OpenFileDialog()
                    OpenFile.Filter = "All Files (*.*)|*.*"
                    OpenFile.FilterIndex = 2
                    OpenFile.RestoreDirectory = False
                    OpenFile.ValidateNames = True
                    OpenFile.Multiselect = False
                    If OpenFile.ShowDialog = DialogResult.OK Then
                        Dim FilePath As String = OpenFile.FileName
                        Dim FileName As String = Path.GetFileName(FilePath)
                        If FileName = "" Then
                            MsgBox("没有选择文件,不能发送...")
                            Exit Sub
                        End If
                        Dim FormIndex As Byte = 0
                        Do
                            If SendFileUserDefineList(FormIndex, Index) = False Then
                                SendFileUserClientList(FormIndex, Index) = New frmSendFileClient()
                                SendFileUserDefineList(FormIndex, Index) = True
                                AddHandler SendFileUserClientList(FormIndex, Index).e_MebtnSendFileCancelMouseClick, _
                                AddressOf ChatFormbtnSendFileCancel_MouseClick
                                Exit Do
                            Else
                                If FormIndex = 29 Then
                                    MsgBox("最多只能同时发送30个文件,请稍后其它完成...")
                                    Exit Sub
                                End If
                                FormIndex += 1
                            End If
                        Loop Until FormIndex = 30
                        SendFileUserClientList(FormIndex, Index).FilePath = FilePath
                        ' The file is opened only to read its length and is closed again after the
                        ' offer has been sent.
                        Dim FileSendStream As FileStream = New FileStream(FilePath, FileMode.Open, FileAccess.Read)
                        Dim SendStr As String = "[SendFileStart]" & FileSendStream.Length.ToString & "," & FormIndex & "," & FilePath & "[SendFileEnd]"
                        Dim SendFileFrom, SendFileTo As String
                        Try
                            SendFileFrom = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
                            SendFileTo = UsersInformationList(Index).Name & "," & UsersInformationList(Index).PortIP
                            ChatSendMessage("[MessageSendStart][UserSendStart]" & SendFileFrom & "[UserSendEnd][UserReceiveStart]" & SendFileTo & _
                                            "[UserReceiveEnd][SendMatterStart]" & SendStr & "[SendMatterEnd][MessageSendEnd]", Index)
                            SendFileUserClientList(FormIndex, Index).FileSize = FileSendStream.Length
                            SendFileUserClientList(FormIndex, Index).FormTitle = UsersInformationList(Index).Name
                            SendFileUserClientList(FormIndex, Index).FileStatusText = "稍后,正在等待对方接收..."
                            SendFileUserClientList(FormIndex, Index).FileName = FileName
                            SendFileUserClientList(FormIndex, Index).btnSendFileOK.Enabled = False
                            SendFileUserClientList(FormIndex, Index).SendStartup = False
                            SendFileUserClientList(FormIndex, Index).Show()
                            Application.DoEvents()
                        Catch
                        End Try
                        Try
                            FileSendStream.Close()
                        Catch ex As Exception
                        End Try
                    End If
                End If
            Next Index
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles the send button. The RTF of the send box is turned into bytes, padded to an even
    ''' count, and carried as UTF-16 text in a [UserTalkStart] frame. If delivery succeeds, the text
    ''' is added under a local timestamp header, the send box is cleared, and the history is saved.
    ''' </summary>
    Private Sub ChatFormbtnSend_MouseClick()
        Dim Index As Int32
        Try
            For Index = 1 To UserChatBoxList.Length - 1
                If ChatFormDefineList(Index) AndAlso UserChatFormList(Index).MebtnSendClickFlag Then
                    UserChatFormList(Index).MebtnSendClickFlag = False
                    If UserChatFormList(Index).rtxtSend.Text = "" Then
                        MsgBox("不能发送空信息...", , "提醒你...")
                        Exit Sub
                    End If
                    Try
                        Dim MessageStream As MemoryStream = New MemoryStream()
                        Dim MessageData() As Byte
                        UserChatFormList(Index).rtxtSend.SaveFile(MessageStream, RichTextBoxStreamType.RichText)
                        MessageStream.Position = 0
                        ReDim MessageData(MessageStream.Length - 1)
                        MessageStream.Read(MessageData, 0, MessageStream.Length)
                        Dim AddBit As Boolean = False
                        ' Unicode.GetString needs whole byte pairs. An odd count gets one extra
                        ' byte, and the tag added to the frame tells UserTalk_Dispose to remove it
                        ' again.
                        If MessageData.Length Mod 2 <> 0 Then
                            ReDim Preserve MessageData(MessageData.Length)
                            MessageData(MessageData.Length - 1) = 111
                            AddBit = True
                        End If
                        For j As UInt64 = 0 To MessageData.Length - 1
                            MessageData(Index) = MessageData(Index) Xor 168
                        Next j
                        Dim SendStr As String = System.Text.Encoding.Unicode.GetString(MessageData)
                        Dim SendFrom As String = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
                        Dim SendTo As String = UsersInformationList(Index).Name & "," & UsersInformationList(Index).PortIP
                        Dim SendDataResult As Byte = 0
                        If AddBit Then
                            SendDataResult = ChatSendMessage("[MessageSendStart][UserSendStart]" & SendFrom & "[UserSendEnd][UserReceiveStart]" & SendTo & _
                                  "[UserReceiveEnd][SendMatterStart][UserTalkStart]" & SendStr & "[UserTalkEnd][SendMatterEnd][SendMessageAddOneBit][MessageSendEnd]", _
                                   Index)
                        Else
                            SendDataResult = ChatSendMessage("[MessageSendStart][UserSendStart]" & SendFrom & "[UserSendEnd][UserReceiveStart]" & SendTo & _
                            "[UserReceiveEnd][SendMatterStart][UserTalkStart]" & SendStr & "[UserTalkEnd][SendMatterEnd][MessageSendEnd]", Index)
                        End If
                        ' Result 2 means the send threw, and result 1 means the peer could not be
                        ' connected. Either way the message stays in the send box so it can be
                        ' sent again.
                        If SendDataResult = 2 Then
                            MsgBox("很抱歉,本次信息发送失败,如需要请重发", , "发送失败")
                            UserChatFormList(Index).rtxtSend.Focus()
                            Exit Sub
                        ElseIf SendDataResult = 1 Then
                            MsgBox("对方网络有问题...")
                            Exit Sub
                        End If
                        UserChatFormList(Index).rtxtReceive.SelectionColor = Color.DeepSkyBlue
                        UserChatFormList(Index).rtxtReceive.SelectionFont = New Font("tahoma", 10, FontStyle.Regular)
                        UserChatFormList(Index).rtxtReceive.AppendText(vbNewLine & Now.Hour.ToString + ":" & Now.Minute.ToString & _
                        ":" & Now.Second.ToString & "->>" & "我" & "说:" & vbNewLine)
                        Application.DoEvents()
                        UserChatFormList(Index).rtxtSend.SelectAll()
                        UserChatFormList(Index).rtxtReceive.Select(UserChatFormList(Index).rtxtReceive.Text.Length, 0)
                        ' The send box's own RTF is copied in through SelectedRtf, so the local
                        ' echo keeps its formatting.
                        UserChatFormList(Index).rtxtReceive.SelectedRtf = UserChatFormList(Index).rtxtSend.SelectedRtf
                        UserChatFormList(Index).rtxtReceive.Select(UserChatFormList(Index).rtxtReceive.Text.Length, 0)
                        UserChatFormList(Index).rtxtReceive.ScrollToCaret()
                        Application.DoEvents()
                        UserChatFormList(Index).rtxtSend.Clear()
                        SaveChatHistory(UsersInformationList(Index).Name, Index)
                        UserChatFormList(Index).rtxtSend.Focus()
                    Catch ex As Exception
                    End Try
                End If
            Next Index
        Catch

        End Try
    End Sub
#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For i As Integer = 0 To Dns.GetHostByName(Dns.GetHostName).AddressList.Length - 1
        Next i
        Dim SendFrom, SendTo As String
        SendFrom = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
        SendTo = UsersInformationList(0).Name & "," & UsersInformationList(0).PortIP
        ChatSendMessage("[MessageSendStart][UserSendStart]" & SendFrom & "[UserSendEnd][UserReceiveStart]" & SendTo & _
                        "[UserReceiveEnd][SendMatterStart][Join][SendMatterEnd][MessageSendEnd]", 0)
    End Sub
    Private Sub timCheckMeOnline_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timCheckMeOnline.Tick
        ' The timer stays off while the check runs. It is switched on again only when the ping
        ' succeeds or throws. After NetTestError it stays off until the next sign-in switches it
        ' on again.
        timCheckMeOnline.Enabled = False
        If JoinMySelfTest_Flag Then
            JoinMySelfTest_Flag = False
            JoinMySelfTest_ErrorCount += 1
        End If
        Try
            Dim MyNetWorktest As Ping = New Ping
            If MyNetWorktest.Send(UsersInformationList(0).PortIP, 200).Status <> IPStatus.Success Then
                NetTestError()
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        timCheckMeOnline.Enabled = True
    End Sub
    ''' <summary>
    ''' Logs out locally after a failed heartbeat. It removes every peer box, closes their windows,
    ''' shrinks all slot arrays back to slot 0 only, returns to the sign-in panel, and stops the
    ''' listener. Stopping the listener makes AcceptTcpClient throw, which ends the worker so a
    ''' later sign-in can start it again.
    ''' </summary>
    Private Sub NetTestError()
        Try
            MsgBox("你的网络异常,请检查你的网络情况或尝试重新登录")
            If UserChatBoxList.Length > 1 Then
                For i As UInteger = 1 To UserChatBoxList.Length - 1
                    If UserChatBoxDefineList(i) Then
                        PanelUserList.Controls.Remove(UserChatBoxList(i))
                        Try
                            UserChatFormList(i).Close()
                        Catch ex As Exception
                        End Try
                    End If
                Next i
                AboutArrayLengthRefresh(0, "Add")
            End If
            PanelUserList.Visible = False
            VScrollBar.Visible = False
            PanelStartup.Visible = True
            ClientListener.Stop()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub 退出程序ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 退出程序ToolStripMenuItem.Click
        If MsgBox("确定要退出本软件?", MsgBoxStyle.YesNo, "确定退出?") = MsgBoxResult.No Then
            Exit Sub
        End If
        ' Set first, so FormClosing lets the close through and the scan loop stops at its next
        ' address.
        MeIsClosed = True
        Try
            SendMeLeft()
        Catch ex As Exception
        End Try
        ' Each close is wrapped separately, so an empty or already closed slot does not stop the
        ' others from closing.
        For i As Integer = 0 To UserChatClientList.Length - 1
            Try
                If UserChatClientList(i).Connected Then
                    Try
                        UserChatClientList(i).Close()
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
            End Try
        Next i
        cmsNotifyIcon.Visible = False
        NotifyIconMe.Visible = False
        Close()
    End Sub
    Private Sub NotifyIconMe_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NotifyIconMe.DoubleClick
        Try
            ' Only restores the window when it was hidden to the tray. A double-click while the
            ' window is showing does nothing.
            If FormShowNotifyFlag Then
                FormShowNotifyFlag = False
                ShowInTaskbar = True
                Me.Show()
                NotifyIconMe.ShowBalloonTip(2000, "提醒你", "主窗口已显示", ToolTipIcon.None)
                NotifyIconMe.Text = "小林局域网聊天,感谢你的使用"
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub 显示主窗口ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 显示主窗口ToolStripMenuItem.Click
        Try
            ' Reuses the tray double-click path so both ways of restoring behave the same.
            NotifyIconMe_DoubleClick(Nothing, Nothing)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnFigSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFigSetting.Click
        MsgBox("功能完善中,请继续关注,谢谢你的支持^_^")
    End Sub
    Private Sub 关于本软件ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 关于本软件ToolStripMenuItem.Click
        Dim AboutForm As frmAbout = New frmAbout()
        AboutForm.ShowDialog()
    End Sub
    Private Sub 帮助ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 帮助ToolStripMenuItem.Click
        MsgBox("相关软件的使用问题,请看相关页信息联系本人,谢谢")
    End Sub
    Private Sub 开机与系统一起启动ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 开机与系统一起启动ToolStripMenuItem.Click
        ' The menu item sets the checkbox, whose handler updates the menu and its own side
        ' effects, and the new state is then saved to the config file. The two menu handlers below
        ' work the same way.
        ckbAutoStartup.Checked = 开机与系统一起启动ToolStripMenuItem.Checked
        SaveDefultConfig()
    End Sub
    Private Sub 软件启动后自动登录ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 软件启动后自动登录ToolStripMenuItem.Click
        ckbAutoSignIn.Checked = 软件启动后自动登录ToolStripMenuItem.Checked
        SaveDefultConfig()
    End Sub
    Private Sub 启动是否隐藏主窗口ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 启动是否隐藏主窗口ToolStripMenuItem.Click
        ckbShowForm.Checked = 启动是否隐藏主窗口ToolStripMenuItem.Checked
        SaveDefultConfig()
    End Sub
End Class
