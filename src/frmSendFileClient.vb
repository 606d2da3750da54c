' Sends one file over a TCP connection to a given address and port in a Windows Forms window that
' shows the file's name, size, progress and speed. The caller sets FilePath, IPAddress, PortNo and
' the label properties, can check the inputs with SendFileStart, and then sets SendStartup, whose
' timer tick runs SendStart on the UI thread. SendStart connects, opens the file and starts
' FileChunkRead_Sub on a second thread. The two share a 30,000,000-byte buffer split into three
' slots, with one flag per slot: the reader sets a flag once it has filled its slot, and the
' sender clears it once those bytes are written to the stream. The finish or cancel button and the
' failure paths end by disposing the form, and both loops watch for that.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Class frmSendFileClient
    ''' <summary>
    ''' Reader thread started by SendStart; it fills bytesToSend ahead of the sending loop.
    ''' </summary>
    Dim FileChunkRead_Thread As System.Threading.Thread
    ''' <summary>
    ''' Created with the form, so each form instance makes one connection; SendStart and
    ''' btnCancel_Click both close it.
    ''' </summary>
    Dim FileTcpClient As New TcpClient
    Private _FileSize As ULong
    Private _FilePath As String
    Private _IPAddress As String
    ''' <summary>
    ''' Port 801 is used unless the caller sets PortNo before the send starts.
    ''' </summary>
    Private _PortNo As Integer = 801
    ''' <summary>
    ''' These flags are only stored and exposed through ButtonConsent and ButtonCancel.
    ''' btnCancel_Click sets the cancel flag before disposing, so a caller can still read it
    ''' afterwards.
    ''' </summary>
    Private MebtnSendFileConsentClickFlag As Boolean = False
    Private MebtnSendFileCancelClickFlag As Boolean = False

    ''' <summary>
    ''' Waits i milliseconds, measured as a difference of timeGetTime readings, while pumping window
    ''' messages. TimeNow starts at 0, so an i of 0 or less returns at once.
    ''' </summary>
    Public Sub Delay(ByVal i As Integer)
        Dim TimeFirst As Long = timeGetTime()
        Dim TimeNow As Long

        Do While TimeNow < i
            TimeNow = timeGetTime() - TimeFirst
            System.Windows.Forms.Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Setting True arms the timer at 100 ms. Its first tick switches the timer off and runs
    ''' SendStart, so the send begins from the message loop and not inside the caller's code.
    ''' </summary>
    Public WriteOnly Property SendStartup() As Boolean
        Set(value As Boolean)
            tmrStartSendFile.Interval = 100
            tmrStartSendFile.Enabled = value
        End Set
    End Property

    Public Property ButtonConsent() As Boolean
        Get
            Return MebtnSendFileConsentClickFlag
        End Get
        Set(value As Boolean)
            MebtnSendFileConsentClickFlag = value
        End Set
    End Property

    Public Property ButtonCancel() As Boolean
        Get
            Return MebtnSendFileCancelClickFlag
        End Get
        Set(value As Boolean)
            MebtnSendFileCancelClickFlag = value
        End Set
    End Property

    Public Property PortNo() As Integer
        Get
            Return _PortNo
        End Get
        Set(value As Integer)
            _PortNo = value
        End Set
    End Property

    Public Property IPAddress() As String
        Get
            Return _IPAddress
        End Get
        Set(value As String)
            _IPAddress = value
        End Set
    End Property

    Public Property FilePath() As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            _FilePath = value
        End Set
    End Property

    Public WriteOnly Property FileName() As String
        Set(value As String)
            lblName.Text = "文件: " & value
        End Set
    End Property

    ''' <summary>
    ''' The string is converted into the ULong field, so it must hold a whole number. Below
    ''' 1,000,000 the label shows kB, otherwise MB; for example 1,500,000 gives 1500000/1024/1024 =
    ''' 1.4305..., shown as 1.43MB.
    ''' </summary>
    Public Property FileSize() As String
        Get
            Return _FileSize
        End Get
        Set(value As String)
            _FileSize = value
            If value < 1000000 Then
                lblSize.Text = "文件大小:" & CutToTwoDecimals(value / 1024) & "kB"
            Else
                lblSize.Text = "文件大小:" & CutToTwoDecimals(value / 1024 / 1024) & "MB"
            End If
        End Set
    End Property

    Public Property FormTitle() As String
        Get
            Return Me.Text
        End Get
        Set(value As String)
            Me.Text = "正在给 " & value & "发送文件..."
        End Set
    End Property

    Public Property FileStatusText() As String
        Get
            Return lblStatus.Text
        End Get
        Set(value As String)
            lblStatus.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the same window title that FormTitle sets, so whichever is set last is shown.
    ''' </summary>
    Public WriteOnly Property ReceiveName() As String
        Set(value As String)
            Me.Text = "发送文件到 " & value
        End Set
    End Property

    ''' <summary>
    ''' Only checks the inputs and returns a message; nothing is opened or sent here. An empty path
    ''' or a missing file is reported before the address is checked.
    ''' </summary>
    Public Function SendFileStart() As String
        Try
            If _FilePath = "" Or File.Exists(_FilePath) = False Then
                Return "文件不存在"
            End If
            If _IPAddress = "" Then
                Return "IP不能为空"
            End If
            Return "发送文件启动成功"
        Catch ex As Exception
            Return "发送文件启动失败"
        End Try
    End Function

    Dim FileChunkRead() As Byte
    ''' <summary>
    ''' Slot size in bytes. Both loops step through the file in groups of three slots, so group n
    ''' starts at n × 3 × FileChunkSize.
    ''' </summary>
    Const FileChunkSize As Integer = 10000000
    Dim fs As FileStream
    Dim bytesToSend() As Byte
    ''' <summary>
    ''' One flag per slot: True means the reader has filled the slot and it waits to be sent, and
    ''' False means the sender has finished with it.
    ''' </summary>
    Dim FileChunkReadFlag() As Boolean
    Dim SendFirstStartUp As Boolean = False
    ''' <summary>
    ''' Runs on its own thread and fills the slots in the same order the sender empties them, so it
    ''' is never more than three slots ahead. Any exception ends reading silently, and the sender
    ''' only moves on when a flag turns True.
    ''' </summary>
    Private Sub FileChunkRead_Sub()
        Try
            ' Group count example: a 25,000,000-byte file gives 25,000,000 \ 10,000,000 \ 3 = 0,
            ' so one group whose slots 0 and 1 are full and whose slot 2 holds the last 5,000,000
            ' bytes.
            For ProcessCount As ULong = 0 To CULng(fs.Length \ FileChunkSize \ 3)
                Dim FileLocation As ULong = ProcessCount * FileChunkSize * 3
                fs.Seek(FileLocation, SeekOrigin.Begin)
                ' Waits for SendStart to clear the slot before overwriting it. A send that stopped
                ' early has disposed the form, and reading stops too.
                For BufferCount As Byte = 0 To 2
                    Dim MoveReadLocation As UInteger = BufferCount * FileChunkSize
                    Do Until FileChunkReadFlag(BufferCount) = False
                        Application.DoEvents()
                        If Me.IsDisposed Then Exit Sub
                    Loop
                    ' More than one slot of file remains from this slot on, so the slot is filled
                    ' completely. Otherwise this is the file's last slot, including when exactly
                    ' one slot remains.
                    If fs.Length - FileLocation - MoveReadLocation > FileChunkSize Then
                        fs.Read(bytesToSend, MoveReadLocation, FileChunkSize)
                        FileChunkReadFlag(BufferCount) = True
                    Else
                        ' The later slots of this group must already be sent before the buffer is
                        ' resized, because ReDim Preserve replaces the array that the sender
                        ' reads.
                        If BufferCount = 0 Then
                            Do Until FileChunkReadFlag(BufferCount + 1) = False And FileChunkReadFlag(BufferCount + 2) = False
                                Application.DoEvents()
                                If Me.IsDisposed Then Exit Sub
                            Loop
                        ElseIf BufferCount = 1 Then
                            Do Until FileChunkReadFlag(BufferCount + 1) = False
                                Application.DoEvents()
                                If Me.IsDisposed Then Exit Sub
                            Loop
                        End If
                        ' Cuts the buffer so that it ends exactly at the end of the file. In the
                        ' 25,000,000-byte example the length becomes 25,000,000 and slot 2
                        ' receives bytes 20,000,000 to 24,999,999. The sender sizes the last slot
                        ' from this length.
                        ReDim Preserve bytesToSend(CInt(fs.Length - FileLocation) - 1)
                        fs.Read(bytesToSend, MoveReadLocation, bytesToSend.Length - MoveReadLocation)
                        FileChunkReadFlag(BufferCount) = True
                        Exit Sub
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private _FileSendSpeedCountFlag As Boolean = False
    Private _FileSendSpeed As Integer
    Private _FileSendSpeed_Fore As ULong
    ''' <summary>
    ''' Runs on the UI thread. Messages are pumped only in Delay and in the slot waits, so a cancel
    ''' click is handled there; after the form is disposed, those waits return.
    ''' </summary>
    Private Sub SendStart()
        Try
            Try
                Dim i As Byte = 0
                ' Retries every 50 ms and gives up after 11 tries, for example when the receiver
                ' does not listen or the user has cancelled.
                Do Until FileTcpClient.Connected = True
                    Application.DoEvents()
                    Try
                        FileTcpClient.Connect(_IPAddress, _PortNo)
                    Catch ex As Exception
                    End Try
                    i = i + 1
                    If i > 10 Then
                        Exit Do
                    End If
                    Delay(50)
                Loop
            Catch ex As Exception
            End Try
            If FileTcpClient.Connected = True Then
                ' Each write is at most this many bytes, reusing the client's receive buffer size
                ' as the piece size.
                Dim sendbyte As Integer = FileTcpClient.ReceiveBufferSize
                Dim SendStream As NetworkStream = FileTcpClient.GetStream
                fs = New FileStream(_FilePath, FileMode.Open, FileAccess.Read)
                ' Maximum is an Integer, so a file over 2 GB is counted on the bar in units of
                ' ProgressScale bytes.
                Dim ProgressScale As Long = fs.Length \ Integer.MaxValue + 1
                ' Example: a 3,221,225,472-byte file gives ProgressScale 3,221,225,472 \
                ' 2,147,483,647 + 1 = 2 and Maximum 1,610,612,736. Files up to Integer.MaxValue
                ' bytes use a scale of 1.
                pgbProgressBar.Maximum = fs.Length \ ProgressScale
                Dim numBytesSend As ULong = 0
                Try
                    ' Allocates all three slots before the reader starts; the reader may later
                    ' shrink the buffer for the last slot.
                    ReDim bytesToSend(FileChunkSize * 3 - 1)
                    ReDim FileChunkReadFlag(3)
                    FileChunkRead_Thread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf FileChunkRead_Sub))
                    FileChunkRead_Thread.Priority = Threading.ThreadPriority.Highest
                    FileChunkRead_Thread.Start()
                    Dim Fore_Second As Integer = 0
                    Dim Now_Second As Integer = 0
                    Dim SendSpeedSeconds As Integer = 0
                    Fore_Second = Now.Second
                    ' Walks the same groups and slots as FileChunkRead_Sub, so each slot index
                    ' matches the one that the reader filled.
                    For ProcessCount As ULong = 0 To CULng(fs.Length \ FileChunkSize \ 3)
                        Dim FileLocation As ULong = ProcessCount * FileChunkSize * 3
                        For BufferCount As Byte = 0 To 2
                            Dim MoveReadLocation As UInteger = BufferCount * FileChunkSize
                            ' Waits for the reader to fill this slot, showing the megabytes sent
                            ' so far.
                            Do Until FileChunkReadFlag(BufferCount) = True
                                Application.DoEvents()
                                If Me.IsDisposed Then Exit Sub
                                lblStatus.Text = "已发送:" & CutToTwoDecimals(numBytesSend / 1024 / 1024) & "MB" & " >请稍后,正在加速读入文件>>>"
                            Loop
                            If fs.Length - FileLocation - MoveReadLocation > FileChunkSize Then
                                Try
                                    ' Example with 65,536-byte pieces: 10,000,000 \ 65,536 = 152,
                                    ' so pieces 0 to 151 are full and piece 152 carries the
                                    ' remaining 10,000,000 − 152 × 65,536 = 38,528 bytes.
                                    For i As ULong = 0 To FileChunkSize \ sendbyte
                                        If FileChunkSize - i * sendbyte > sendbyte Then
                                            SendStream.Write(bytesToSend, i * sendbyte + MoveReadLocation, sendbyte)
                                            numBytesSend += sendbyte
                                        Else
                                            SendStream.Write(bytesToSend, i * sendbyte + MoveReadLocation, FileChunkSize - i * sendbyte)
                                            numBytesSend += FileChunkSize - i * sendbyte
                                        End If
                                        pgbProgressBar.Value = numBytesSend \ ProgressScale
                                    Next
                                Catch ex As Exception
                                    MsgBox("抱歉,文件发送失败...")
                                    Call Me.Dispose()
                                    Exit Sub
                                End Try
                                ' When the whole file has been sent, this leaves the whole send loop
                                ' and goes to the completion message.
                                If numBytesSend = fs.Length Then
                                    Exit Try
                                End If
                            Else
                                Try
                                    ' Length of the last slot, taken from the buffer length set by
                                    ' the reader. Once it is sent, Exit Try leaves both loops.
                                    Dim SlotBytes As ULong = bytesToSend.Length - MoveReadLocation
                                    For i As ULong = 0 To SlotBytes \ sendbyte
                                        If SlotBytes - i * sendbyte > sendbyte Then
                                            SendStream.Write(bytesToSend, i * sendbyte + MoveReadLocation, sendbyte)
                                            numBytesSend += sendbyte
                                        Else
                                            SendStream.Write(bytesToSend, i * sendbyte + MoveReadLocation, SlotBytes - i * sendbyte)
                                            numBytesSend += SlotBytes - i * sendbyte
                                        End If
                                        pgbProgressBar.Value = numBytesSend \ ProgressScale
                                    Next
                                Catch ex As Exception
                                    MsgBox("抱歉,文件发送失败...")
                                    Call Me.Dispose()
                                    Exit Sub
                                End Try
                                Exit Try
                            End If
                            ' Hands the slot back so that the reader can refill it with the next
                            ' group's data.
                            FileChunkReadFlag(BufferCount) = False
                            Now_Second = Now.Second
                            ' Now.Second wraps at 60. Example: from 58 to 2 gives 2 + 60 - 58 = 4
                            ' seconds. Within the same second the count stays 0, so the speed is
                            ' not updated.
                            If Now_Second > Fore_Second Then
                                SendSpeedSeconds = Now_Second - Fore_Second
                            ElseIf Now_Second < Fore_Second Then
                                SendSpeedSeconds = Now_Second + 60 - Fore_Second
                            End If
                            If SendSpeedSeconds > 0 Then
                                Fore_Second = Now.Second
                                ' Bytes sent since the last update, divided below by the elapsed
                                ' seconds. Updates only happen after whole slots, so the speed
                                ' covers at least one slot.
                                _FileSendSpeed = numBytesSend - _FileSendSpeed_Fore
                                _FileSendSpeed_Fore = numBytesSend
                                If numBytesSend < 1000000 Then
                                    lblStatus.Text = "已发送:" & CutToTwoDecimals(numBytesSend / 1024) & "kB" & "      速度:" & CutToTwoDecimals(_FileSendSpeed / 1024 / SendSpeedSeconds) & "kB/秒"
                                Else
                                    lblStatus.Text = "已发送:" & CutToTwoDecimals(numBytesSend / 1024 / 1024) & "MB" & "      速度:" & CutToTwoDecimals(_FileSendSpeed / 1024 / 1024 / SendSpeedSeconds) & "MB/秒"
                                End If
                                SendSpeedSeconds = 0
                                Application.DoEvents()
                            End If
                        Next
                    Next
                Catch ex As Exception
                    MsgBox("抱歉,文件发送失败...")
                    Call Me.Dispose()
                End Try
                ' Final status: totals under 1,000,000 bytes are shown in kB, larger ones in MB.
                If numBytesSend < 1000000 Then
                    lblStatus.Text = "发送完成,总发送:" & CutToTwoDecimals(numBytesSend / 1024) & "kB"
                ElseIf numBytesSend > 999999 Then
                    lblStatus.Text = "发送完成,总发送:" & CutToTwoDecimals(numBytesSend / 1024 / 1024) & "MB"
                End If
                pgbProgressBar.Value = pgbProgressBar.Maximum
                ' btnCancel_Click treats this text as the finished state.
                btnCancel.Text = "完成"
                Try
                    fs.Close()
                    FileTcpClient.Close()
                Catch ex As Exception
                End Try
            End If
            ' Also reached when no connection was made after the retries.
            FileTcpClient.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Event e_MebtnSendFileCancelMouseClick(ByVal Message As String)
    ''' <summary>
    ''' The button text chooses the action: 完成 after a send closes at once, while 取消 during a send
    ''' asks first. Closing the client stops further writes, and disposing the form makes
    ''' SendStart's waits return.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            If btnCancel.Text = "完成" Then
                Try
                    FileTcpClient.Close()
                Catch ex As Exception
                End Try
                MebtnSendFileCancelClickFlag = True
                RaiseEvent e_MebtnSendFileCancelMouseClick("完成")
                Call Me.Dispose()
            ElseIf btnCancel.Text = "取消" Then
                If MsgBox("确定要取消发送?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Try
                        FileTcpClient.Close()
                    Catch ex As Exception
                    End Try
                    MebtnSendFileCancelClickFlag = True
                    RaiseEvent e_MebtnSendFileCancelMouseClick("取消")
                    Call Me.Dispose()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmSendFileClient_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing from the title bar is refused; the window goes away through Dispose. Closing for
        ' an application exit or a Windows shutdown goes ahead.
        e.Cancel = (e.CloseReason = CloseReason.UserClosing)
    End Sub

    ''' <summary>
    ''' Disabled first, so that later ticks cannot run SendStart again while it pumps messages.
    ''' </summary>
    Private Sub tmrStartSendFile_Tick(sender As Object, e As EventArgs) Handles tmrStartSendFile.Tick
        Try
            tmrStartSendFile.Enabled = False
            btnCancel.Text = "取消"
            Call Me.SendStart()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Truncates a number's text to at most two digits after a '.' without rounding: 1.4305114
    ''' gives 1.43, and 12.5 stays 12.5. Text without a '.' comes back unchanged.
    ''' </summary>
    Private Function CutToTwoDecimals(ByVal str As String)
        If str.Contains(".") Then
            Return str.Substring(0, str.IndexOf(".")) & str.Substring(str.IndexOf("."), Math.Min(3, str.Length - str.IndexOf(".")))
        Else
            Return str
        End If
    End Function
End Class
