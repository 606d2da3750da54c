' Receives one file over TCP into a local path and shows progress in this window. The owner sets
' IPAddress, PortNo, FileSize and FileOutPath, then sets ReceiveStartup to start tmrStartReceive.
' Each tick calls StartListen on the UI thread. It creates the listener once and re-arms the timer
' while no connection is pending. Once a client connects, it copies the stream into the file until
' TotalBytes reaches FileSize, a cancel is flagged or the peer closes. Application.DoEvents lets
' button clicks run between reads; the clicks set shared flags, raise events carrying the port
' number and dispose the form.
Imports System.Net.Sockets
Imports System.IO
Imports System.Threading

Public Class frmSendFileListener
    ''' <summary>
    ''' Shared by StartListen and btnCancel_Click. The click handler can close these while the read
    ''' loop is paused in DoEvents, so the loop then leaves through its cancel or Catch cleanup.
    ''' </summary>
    Private FileTcpClient As TcpClient
    Private FileListener As TcpListener
    Private _Thread As Thread
    Private ListenFirstStartUp As Boolean = False

    Private _IPAddress As String
    Private _PortNo As Integer
    ''' <summary>
    ''' Expected total in bytes. ReceiveFileStart rejects 0, and the read loop ends once TotalBytes
    ''' reaches this value.
    ''' </summary>
    Private _FileSize As UInt64
    ''' <summary>
    ''' Holds the bytes counted between the last two status updates, not a per-second figure.
    ''' StartListen divides it by the elapsed seconds for its own label, while ReceiveProgress shows
    ''' it as stored.
    ''' </summary>
    Private _FileReceiveSpeed As Integer
    ''' <summary>
    ''' TotalBytes at the previous status update, used as the baseline for the next difference.
    ''' </summary>
    Private _FileReceiveSpeed_Fore As UInt64
    Private _FileReceiveSpeedCountFlag As Boolean = False
    ''' <summary>
    ''' Running byte count. The class only ever adds to it, so one form instance serves one
    ''' transfer.
    ''' </summary>
    Private TotalBytes As UInt64 = 0
    Private _FileOutPath As String
    ''' <summary>
    ''' Becomes True only when the byte count reaches _FileSize, so an owner polling it can tell a
    ''' complete receive from a cancelled or failed one.
    ''' </summary>
    Private _ReceiveDisposeDone As Boolean = False
    ''' <summary>
    ''' Only ever goes from False to True, because the CancelFileReceive setter ignores False. Once
    ''' set, the receive ends at the next check and cannot be resumed.
    ''' </summary>
    Private _CancelFileReceive As Boolean = False
    Private _ClientConnected As Boolean = False

    ''' <summary>
    ''' Entry point for receiving. With a 20 ms interval the first tick runs almost at once; setting
    ''' False only stops a wait that is between ticks.
    ''' </summary>
    Public WriteOnly Property ReceiveStartup() As Boolean
        Set(ByVal value As Boolean)
            tmrStartReceive.Interval = 20
            tmrStartReceive.Enabled = value
        End Set
    End Property

    Private MebtnSendFileConsentClickFlag As Boolean = False
    Private MebtnSendFileCancelClickFlag As Boolean = False

    ''' <summary>
    ''' Set by the button clicks and readable or resettable by the owner, as a polled alternative to
    ''' the events.
    ''' </summary>
    Public Property ButtonConsent() As Boolean
        Get
            Return MebtnSendFileConsentClickFlag
        End Get
        Set(ByVal value As Boolean)
            MebtnSendFileConsentClickFlag = value
        End Set
    End Property

    Public Property ButtonCancel() As Boolean
        Get
            Return MebtnSendFileCancelClickFlag
        End Get
        Set(ByVal value As Boolean)
            MebtnSendFileCancelClickFlag = value
        End Set
    End Property

    Public WriteOnly Property CancelFileReceive() As Boolean
        Set(ByVal value As Boolean)
            If value = True Then
                _CancelFileReceive = value
            End If
        End Set
    End Property

    Public ReadOnly Property ClientConnected() As Boolean
        Get
            Return _ClientConnected
        End Get
    End Property

    Public ReadOnly Property ReceiveDisposeDone() As Boolean
        Get
            Return _ReceiveDisposeDone
        End Get
    End Property

    ''' <summary>
    ''' Returns the label text after its first colon. For example, setting FileOutPath to
    ''' C:\in\a.txt puts the prefix plus a.txt in the label, and this getter returns a.txt.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return lblName.Text.Substring(lblName.Text.IndexOf(":") + 1)
        End Get
        Set(ByVal value As String)
            lblName.Text = "文件:" & value
        End Set
    End Property

    Public Property FileStatusText() As String
        Get
            Return lblStatus.Text
        End Get
        Set(ByVal value As String)
            lblStatus.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The full path is where StartListen writes; only the part after the last backslash is shown
    ''' in the label.
    ''' </summary>
    Public Property FileOutPath() As String
        Get
            Return _FileOutPath
        End Get
        Set(ByVal value As String)
            _FileOutPath = value
            lblName.Text = "文件:" & value.Substring(value.LastIndexOf("\") + 1)
        End Set
    End Property

    ''' <summary>
    ''' The kB/MB choice uses a 1,000,000-byte threshold, while the units divide by 1024. For
    ''' example, 999,999 bytes shows as 976.56kB, and 1,000,000 shows as 0.95MB.
    ''' </summary>
    Public ReadOnly Property ReceiveProgress() As String
        Get
            If TotalBytes < 1000000 Then
                Return "已接收:" & CutToTwoDecimals((TotalBytes / 1024).ToString) & "kB" & "      速度:" & CutToTwoDecimals((_FileReceiveSpeed / 1024).ToString) & "kB/s"
            Else
                Return "已接收:" & CutToTwoDecimals((TotalBytes / 1024 / 1024).ToString) & "MB" & "      速度:" & CutToTwoDecimals((_FileReceiveSpeed / 1024 / 1024).ToString) & "MB/s"
            End If
        End Get
    End Property

    ''' <summary>
    ''' This is in progress-bar units, which are bytes divided by ProgressScale, not necessarily
    ''' bytes.
    ''' </summary>
    Public ReadOnly Property ProgressBarMax() As UInt64
        Get
            Return pgbProgressBar.Maximum
        End Get
    End Property

    Public ReadOnly Property ProgressBarValue() As UInt64
        Get
            Return pgbProgressBar.Value
        End Get
    End Property

    Public Property FormVisible() As Boolean
        Get
            Return Me.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.Visible = value
        End Set
    End Property

    Public Property FileSize() As UInt64
        Get
            Return _FileSize
        End Get
        Set(ByVal value As UInt64)
            _FileSize = value
            If _FileSize < 1000000 Then
                lblSize.Text = "文件大小:" & CutToTwoDecimals((_FileSize / 1024).ToString) & "kB"
            Else
                lblSize.Text = "文件大小:" & CutToTwoDecimals((_FileSize / 1024 / 1024).ToString) & "MB"
            End If
        End Set
    End Property

    Public Property PortNo() As Integer
        Get
            Return _PortNo
        End Get
        Set(ByVal value As Integer)
            _PortNo = value
        End Set
    End Property

    Public Property IPAddress() As String
        Get
            Return _IPAddress
        End Get
        Set(ByVal value As String)
            _IPAddress = value
        End Set
    End Property

    Public WriteOnly Property SendFileUserName() As String
        Set(ByVal value As String)
            Me.Text = "正在接收 " & value & " 的文件"
        End Set
    End Property

    ''' <summary>
    ''' Only validates; nothing is started, and the caller still has to set ReceiveStartup. The size
    ''' is checked before the IP. An unset IP also fails, because VB compares Nothing as equal to
    ''' "".
    ''' </summary>
    Public Function ReceiveFileStart() As String
        Try
            If _FileSize = 0 Then
                Return "必须设置要接收文件的实际大小"
            ElseIf _IPAddress = "" Then
                Return "IP不能为空"
            Else
                Return "接收文件启动成功"
            End If
        Catch ex As Exception
            Return "接收文件启动失败"
        End Try
    End Function

    ''' <summary>
    ''' Called on each timer tick until a connection is pending. The listener is kept in a field so
    ''' it is created only once, and once a client is accepted the whole transfer runs inside this
    ''' single call.
    ''' </summary>
    Private Sub StartListen()
        Try

            Dim BytesRead As Integer
            Dim Buf() As Byte

            Dim TcpStream As NetworkStream

            btnCancel.Text = "取消"

            btnAgree.Enabled = False
            If FileListener Is Nothing Then
                ' Parse throws on malformed text, and Start throws if the port is unavailable. The
                ' outer Catch then shows a message, and the timer stays off, so there is no retry.
                FileListener = New TcpListener(Net.IPAddress.Parse(_IPAddress), _PortNo)
                FileListener.Start()
            End If
            ' Until the sender connects, the timer looks again every tick, so the window stays
            ' responsive and a cancel ends the wait.
            If Not FileListener.Pending Then
                tmrStartReceive.Enabled = True
                Exit Sub
            End If
            FileTcpClient = FileListener.AcceptTcpClient
            _ClientConnected = True

            TcpStream = FileTcpClient.GetStream
            ' Create starts the file empty, whether or not it was there before.
            Dim FileOutStream As New FileStream(_FileOutPath, FileMode.Create, FileAccess.Write)
            ' ReDim with upper bound n gives n+1 elements, and Read fills at most Buf.Length.
            ReDim Buf(FileTcpClient.ReceiveBufferSize)

            ' ProgressBar.Maximum is an Integer, so a file over 2 GB is counted on the bar in units
            ' of ProgressScale bytes.
            Dim ProgressScale As UInt64 = _FileSize \ Integer.MaxValue + 1UL
            ' For example, with a _FileSize of 5,000,000,000, ProgressScale is 5,000,000,000 \
            ' 2,147,483,647 + 1 = 3, and Maximum is 1,666,666,666. For files up to
            ' Integer.MaxValue the scale is 1.
            pgbProgressBar.Maximum = _FileSize \ ProgressScale

            Dim ReceiveDone As Boolean = False
            Dim ReceiveSpeedSeconds As Integer = 0
            Dim Fore_Second As Integer = 0
            Dim Now_Second As Integer = 0
            ' This is the baseline second for the first speed interval.
            Fore_Second = Now.Second
            Do
                Try
                    ' Blocks the UI thread until data arrives or the connection ends, so the
                    ' window does not repaint during that wait.
                    BytesRead = TcpStream.Read(Buf, 0, Buf.Length)
                    If BytesRead > 0 Then
                        FileOutStream.Write(Buf, 0, BytesRead)
                        TotalBytes += BytesRead
                        Now_Second = Now.Second
                        ' This gets the elapsed seconds from Now.Second, which wraps at each
                        ' minute. For example, going from Fore_Second 58 to Now_Second 1 gives
                        ' ReceiveSpeedSeconds = 1 + 60 - 58 = 3.
                        If Now_Second > Fore_Second Then
                            ReceiveSpeedSeconds = Now_Second - Fore_Second
                        ElseIf Now_Second < Fore_Second Then
                            ReceiveSpeedSeconds = Now_Second + 60 - Fore_Second
                        End If
                        ' Speed and status only update once a second boundary has passed.
                        ' ReceiveSpeedSeconds is reset afterwards so the next read does not reuse
                        ' the old interval.
                        If ReceiveSpeedSeconds > 0 Then
                            Fore_Second = Now.Second
                            ' These are the bytes received since the last update, divided by
                            ' ReceiveSpeedSeconds below to get a per-second rate.
                            _FileReceiveSpeed = TotalBytes - _FileReceiveSpeed_Fore
                            _FileReceiveSpeed_Fore = TotalBytes
                            If TotalBytes < 1000000 Then
                                ' For example, 200,000 new bytes over 2 seconds gives 200000 /
                                ' 1024 / 2 = 97.65625, shown as 97.65 because CutToTwoDecimals
                                ' truncates.
                                lblStatus.Text = "已接收:" & CutToTwoDecimals((TotalBytes / 1024).ToString) & "kB" & "      速度:" & CutToTwoDecimals((_FileReceiveSpeed / 1024 / ReceiveSpeedSeconds).ToString) & "kB/秒"
                            Else
                                lblStatus.Text = "已接收:" & CutToTwoDecimals((TotalBytes / 1024 / 1024).ToString) & "MB" & "      速度:" & CutToTwoDecimals((_FileReceiveSpeed / 1024 / 1024 / ReceiveSpeedSeconds).ToString) & "MB/秒"
                            End If
                            ReceiveSpeedSeconds = 0
                            Application.DoEvents()
                        End If
                    Else
                        ' Zero bytes: the sender has closed the connection, and no more data comes.
                        _FileReceiveSpeed = 0
                        ' A close before _FileSize is reached ends through the cancel path below.
                        ' The form is disposed, and _ReceiveDisposeDone stays False.
                        _CancelFileReceive = True
                        Application.DoEvents()
                    End If
                    pgbProgressBar.Value = TotalBytes \ ProgressScale
                    Application.DoEvents()
                    ' Receiving counts as complete once TotalBytes reaches _FileSize.
                    If TotalBytes >= _FileSize Then
                        ReceiveDone = True
                        tmrStartReceive.Enabled = False
                        ' The loop exits after the cancel check below, which runs only if a click
                        ' during DoEvents set the flag.
                        _ReceiveDisposeDone = True
                    End If
                    ' The cancel flag is set by btnCancel_Click (run during DoEvents), by
                    ' CancelFileReceive or by a closed connection. It is checked after every read.
                    If _CancelFileReceive = True Then
                        Try
                            FileOutStream.Close()
                            FileTcpClient.Close()
                            FileListener.Stop()
                            ' Dispose runs from code already executing on this form, so Exit Sub
                            ' follows at once and no control is touched afterwards.
                            Me.Dispose()
                            Exit Sub
                        Catch ex As Exception
                            Me.Dispose()
                            Exit Sub
                        End Try
                    End If
                Catch ex As Exception
                    ' Any failure in reading, writing or updating controls ends here. Best-effort
                    ' cleanup runs and the form is disposed without a message.
                    Try
                        FileOutStream.Close()
                        FileTcpClient.Close()
                        FileListener.Stop()
                    Catch
                    End Try
                    Me.Dispose()
                    Exit Sub
                End Try
            Loop Until ReceiveDone = True
            ' After success the bar is filled, the total is shown, and the button text changes so
            ' the next click takes the completion branch of btnCancel_Click.
            pgbProgressBar.Value = pgbProgressBar.Maximum
            If TotalBytes < 1000000 Then
                lblStatus.Text = "接收完成,总收到:" & CutToTwoDecimals((TotalBytes / 1024).ToString) & "kB"
            ElseIf TotalBytes > 999999 Then
                lblStatus.Text = "接收完成,总收到:" & CutToTwoDecimals((TotalBytes / 1024 / 1024).ToString) & "MB"
            End If
            btnCancel.Text = "完成"
            Try
                FileOutStream.Close()
                FileTcpClient.Close()
                FileListener.Stop()
            Catch ex As Exception
            End Try
            FileTcpClient.Close()
        Catch ex As Exception
            ' This reaches failures before the loop: address parsing, listener start, accepting
            ' the client or opening the output file.
            MsgBox("抱歉,文件接收失败...")
        End Try
    End Sub

    ''' <summary>
    ''' Message is the button text of the path taken, and PortNo lets the owner match the event to
    ''' its transfer.
    ''' </summary>
    Public Event e_MebtnReceiveFileCancelMouseClick(ByVal Message As String, ByVal PortNo As Integer)
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' The button text serves as the state: StartListen sets one value when listening
            ' begins and the other after a complete receive.
            If btnCancel.Text = "完成" Then
                Try
                    FileTcpClient.Close()
                Catch ex As Exception
                End Try
                MebtnSendFileCancelClickFlag = True
                RaiseEvent e_MebtnReceiveFileCancelMouseClick("完成", _PortNo)
                Me.Dispose()
            ElseIf btnCancel.Text = "取消" Then
                ' Answering No leaves the listener and any transfer running.
                If MsgBox("确定要取消接收?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Try
                        ' The flag is set before closing, so the read loop sees it after DoEvents
                        ' returns rather than only failing on a closed stream.
                        _CancelFileReceive = True
                        FileListener.Stop()
                        FileTcpClient.Close()
                        lblStatus.Text = "请稍后,正在断开连接..."
                    Catch ex As Exception
                    End Try
                    MebtnSendFileCancelClickFlag = True
                    RaiseEvent e_MebtnReceiveFileCancelMouseClick("取消", _PortNo)
                    Me.Dispose()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' btnAgree is disabled once StartListen runs, so this event can only come before listening
    ''' starts.
    ''' </summary>
    Public Event e_MebtnSendFileReceiveMouseClick()
    Private Sub btnAgree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAgree.Click
        Try
            MebtnSendFileConsentClickFlag = True
            RaiseEvent e_MebtnSendFileReceiveMouseClick()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tmrStartReceive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrStartReceive.Tick
        Try
            Try
                ' Disabling first stops ticks that fire during StartListen's DoEvents calls from
                ' re-entering StartListen; StartListen re-enables the timer only while it is still
                ' waiting.
                tmrStartReceive.Enabled = False
                If _FileSize < 1000000 Then
                    lblSize.Text = "文件大小:" & CutToTwoDecimals((_FileSize / 1024).ToString) & "kB"
                ElseIf _FileSize > 999999 Then
                    lblSize.Text = "文件大小:" & CutToTwoDecimals((_FileSize / 1024 / 1024).ToString) & "MB"
                End If
            Catch ex As Exception
            End Try
            ' This runs on the UI thread. StartListen returns until the peer connects, and DoEvents
            ' keeps the window responsive while it receives.
            StartListen()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Truncates to at most two digits after the first ".", without rounding. "976.5615" gives
    ''' "976.56", and "3.5" stays "3.5" because Math.Min limits the length. A string with no "." is
    ''' returned unchanged, as ToString gives under a culture with a comma decimal separator.
    ''' </summary>
    Private Function CutToTwoDecimals(ByVal str As String)
        If str.Contains(".") = True Then
            Return str.Substring(0, str.IndexOf(".")) & str.Substring(str.IndexOf("."), Math.Min(3, str.Length - str.IndexOf(".")))
        Else
            Return str
        End If
    End Function

    Private Sub frmSendFileListener_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The window cannot be closed from its frame. It goes away through the Dispose calls in
        ' this class; closing for an application exit or a Windows shutdown goes ahead.
        e.Cancel = (e.CloseReason = CloseReason.UserClosing)
    End Sub

End Class
