' Shows a file transfer's path, name, size and progress, with consent and cancel buttons. A button
' click sets a flag that ButtonConsent or ButtonCancel can read, then raises that button's event,
' so a caller can either handle the event or poll the flag. Progress is fed in bytes through
' ProgressBarMax and then ProgressBarValue, which share one scale factor so that sizes beyond
' Integer range fit the bar. The tooltips are set once, at load.
Imports System.Windows.Forms

Public Class SendFileStatusBox

    ' Maximum is Integer, so a size over 2 GB is counted in units of ProgressScale bytes.
    Private ProgressScale As ULong = 1
    Public WriteOnly Property ProgressBarMax() As ULong
        Set(ByVal value As ULong)
            ' Example: for 5,000,000,000 bytes, 5,000,000,000 \ 2,147,483,647 = 2, plus 1 gives a
            ' scale of 3 and a Maximum of 1,666,666,666. Any size below Integer.MaxValue keeps the
            ' scale at 1.
            ProgressScale = value \ Integer.MaxValue + 1UL
            Me.pgbFileSendProgressBar.Maximum = value \ ProgressScale
        End Set
    End Property
    ''' <summary>
    ''' Set ProgressBarMax first, because the value is divided by the scale it computed. A value
    ''' above the maximum makes the ProgressBar throw.
    ''' </summary>
    Public WriteOnly Property ProgressBarValue() As ULong
        Set(ByVal value As ULong)
            Me.pgbFileSendProgressBar.Value = value \ ProgressScale
        End Set
    End Property
    Private _FileSize As String = ""
    Private _FileName As String = ""

    Private MebtnSendFileConsentClickFlag As Boolean = False
    Public Property ButtonConsent() As Boolean
        Get
            Return MebtnSendFileConsentClickFlag
        End Get
        Set(ByVal Value As Boolean)
            MebtnSendFileConsentClickFlag = Value
        End Set
    End Property
    Private MebtnSendFileCancelClickFlag As Boolean = False
    Public Property ButtonCancel() As Boolean
        Get
            Return MebtnSendFileCancelClickFlag
        End Get
        Set(ByVal Value As Boolean)
            MebtnSendFileCancelClickFlag = Value
        End Set
    End Property
    Public Property FilePath() As String
        Get
            Return lblSendFilePath.Text
        End Get
        Set(ByVal Value As String)
            lblSendFilePath.Text = Value
        End Set
    End Property

    Private Sub SendFileStatusBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The tooltips copy the label texts as they are at load, so the name and size labels
            ' must be filled in before the form is shown.
            Me.ToolTip.SetToolTip(Me.lblSendFileName, Me.lblSendFileName.Text)
            Me.ToolTip.SetToolTip(Me.lblSendFileSize, Me.lblSendFileSize.Text)
            Me.ToolTip.SetToolTip(Me.btnSendFileCancel, "取消接收")
            Me.ToolTip.SetToolTip(Me.btnSendFileOK, "同意接收")
            Dim PercentString As String = (Me.pgbFileSendProgressBar.Value / Me.pgbFileSendProgressBar.Maximum * 100).ToString
            ' This keeps only the integer part of the percentage. For example, 37.5 becomes "37".
            If PercentString.IndexOf(".") >= 0 Then PercentString = PercentString.Substring(0, PercentString.IndexOf("."))
            Me.ToolTip.SetToolTip(Me.pgbFileSendProgressBar, "已处理百分之:" & PercentString)
        Catch ex As Exception
        End Try
    End Sub


    Public Event e_MebtnSendFileReceiveMouseClick() '定义事件
    Private Sub btnSendFileOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendFileOK.Click
        Try
            ' The flag is set before the event is raised, so handlers can already read
            ' ButtonConsent as True. The class never clears the flag; only the property setter
            ' resets it.
            MebtnSendFileConsentClickFlag = True
            RaiseEvent e_MebtnSendFileReceiveMouseClick() '触发事件
        Catch ex As Exception

        End Try

    End Sub

    Public Event e_MebtnSendFileCancelMouseClick() '定义事件
    Private Sub btnSendFileCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendFileCancel.Click
        Try
            MebtnSendFileCancelClickFlag = True
            RaiseEvent e_MebtnSendFileCancelMouseClick() '触发事件
        Catch ex As Exception
        End Try
    End Sub

End Class
