Option Strict On

''' <summary>
''' Form showing one file transfer. Callers fill its labels and progress through properties, and
''' they learn the user's choice either from the ButtonConsent and ButtonCancel flags or from the
''' two events raised by the buttons.
''' </summary>
Public Class frmSendFileStatusBox

#Region "Variable"
    Private MebtnSendFileConsentClickFlag As Boolean = False '是否同意接收，这是一个内部标识，它的作用是与例子中的布尔变量按钮的作用一致，是为了确定什么时候开始发送，不要理解为是否点击了
    Private MebtnSendFileCancelClickFlag As Boolean = False '是否点击了取消文件发送
    ''' <summary>
    ''' Number of bytes per progress bar step, so byte counts beyond Integer range still fit the
    ''' bar's Integer Maximum.
    ''' </summary>
    Private ProgressScale As ULong = 1 '进度条的Maximum是Integer,超过2GB的文件按ProgressScale个字节一格计算
#End Region
#Region "Property At Client Code define"
    Public WriteOnly Property FormTitle() As String 'FormTitle，可写入的
        Set(ByVal value As String)
            Me.Text = value '给窗体标题与发送目标赋值，其实我这里是想做一个动态窗体的事，发送目标已经写在标题上了
        End Set
    End Property

    Public WriteOnly Property ProgressBarMax() As ULong 'ProgressBarMax 值是多少，这是为了设定进度条的最大范围，是一个例子中设定好了的，自己可以修改时设定，也可以自己为一个文件发送时
        Set(ByVal value As ULong)
            ' Example: 5,000,000,000 \ 2,147,483,647 = 2, so the scale is 3 and Maximum is
            ' 1,666,666,666. A value of 1000 gives a scale of 1. Set this before ProgressBarValue,
            ' because that property divides by the scale.
            ProgressScale = value \ CULng(Integer.MaxValue) + 1UL
            Me.pgbFileSendProgressBar.Maximum = CInt(value \ ProgressScale)
        End Set
    End Property

    Public WriteOnly Property ProgressBarValue() As ULong '进度条的值，这个值应该为后面循环发送的文件大小 像 MebProgressBarMAX 一样 它的作用是显示已发送大小，顺便修改进度条
        Set(ByVal value As ULong)
            ' With a scale of 3, 4,000,000,000 gives 1,333,333,333. A result above Maximum makes
            ' ProgressBar.Value throw ArgumentOutOfRangeException.
            Me.pgbFileSendProgressBar.Value = CInt(value \ ProgressScale)
        End Set
    End Property

    ''' <summary>
    ''' The OK button also sets this flag to True, and the setter lets a caller reset it.
    ''' </summary>
    Public Property ButtonConsent() As Boolean '是否真要发送文件
        Get
            Return MebtnSendFileConsentClickFlag
            '看上面代码中有一个 MebtnSendFileConsentClickFlag 覆盖Get
            '假如是 True 就说明可以发送文件了，否则要通知他人取消
        End Get
        Set(ByVal value As Boolean)
            MebtnSendFileConsentClickFlag = value
            '覆盖设置
        End Set
    End Property

    Public Property ButtonCancel() As Boolean '是否取消的发送，发送方一般不能取消接收，但可以取消发送
        Get
            Return MebtnSendFileCancelClickFlag
        End Get
        Set(ByVal value As Boolean)
            MebtnSendFileCancelClickFlag = value
        End Set
    End Property

    Public Property FileName() As String 'FileName 发送文件的文件名 这是为了通过网络传过来的文件名给对方看，应该知道发的什么东西，我这里还包含了一个路径（有的人不想给看：“文件路径”，是我自己添加的）
        Set(ByVal value As String)
            Me.lblSendFileName.Text = "文件:" & value
            '唉，发送过来的是一个 FileInfo 对象，包含各种属性，或者基本数据类型，自己声明换过来就行了
        End Set
        Get
            ' The text is cut after the first colon, which is the prefix's own, so "文件:C:\a.txt"
            ' returns "C:\a.txt". Text with no colon is returned whole, because -1 + 1 = 0.
            Return Me.lblSendFileName.Text.Substring(Me.lblSendFileName.Text.IndexOf(":") + 1)
        End Get
    End Property

    Public Property FileSize() As String 'FileSize 发送文件的大小，一般要与进度条联系起来，这个问题是要验证是否大于设定值，就是不想让人家发大文件，所以提供一个属性
        Set(ByVal value As String)
            Me.lblSendFileSize.Text = "大小:" & value
            '先以 B 为单位，实际使用的时候，应转换单位，要不然都是 B 看着多的吓人，转单位先把这个属性值转换出来。然后给这个属性设置好转换后的值
        End Set
        Get
            ' The same prefix stripping as FileName: everything after the first colon is returned.
            Return Me.lblSendFileSize.Text.Substring(Me.lblSendFileSize.Text.IndexOf(":") + 1)
        End Get
    End Property

    Public Property FileStatusText() As String '发送状态文字，一般显示“准备发送。。。。。。” 或者“正在发送。。。。。。”
        Set(ByVal value As String)
            Me.lblStatus.Text = value '只要发送状态变更，就给这个属性设定一个值
        End Set
        Get
            Return Me.lblStatus.Text
        End Get
    End Property

    Public Property FilePath() As String 'FilePath 发送文件路径 为了接收后保存时不需要选择地址，也可能最后发送的时候给对方看，给对方说发的什么文件
        Set(ByVal value As String)
            Me.lblSendFilePath.Text = value
        End Set
        Get
            Return Me.lblSendFilePath.Text
        End Get
    End Property
#End Region
#Region "Code and click local form"
    Private Sub frmSendFileStatusBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Tooltips copy the label text at Load, so values set after the form loads do not
            ' update them.
            ToolTip.SetToolTip(lblSendFileName, lblSendFileName.Text)
            ToolTip.SetToolTip(lblSendFileSize, lblSendFileSize.Text)
            ToolTip.SetToolTip(btnSendFileCancel, "取消接收")
            ToolTip.SetToolTip(btnSendFileOK, "同意接收")

            ' Value / Maximum is computed as a Double. For example, 1/3 gives "33.33…", and
            ' splitting at "." leaves "33". A Maximum of 0 gives 0/0 = NaN.
            Dim percent As String = ((pgbFileSendProgressBar.Value / pgbFileSendProgressBar.Maximum) * 100).ToString()
            ToolTip.SetToolTip(pgbFileSendProgressBar, "已处理百分之:" & percent.Split("."c)(0))
        Catch ex As Exception

        End Try
    End Sub
#Region "Click Form Send File Button Event"
    ' ##############################################################################################
    Public Event e_MebtnSendFileReceiveMouseClick()
    ' 最后修改时间 10-4-22 初次设置
    ' 说明：我们要求表单的触发事件能够传递到用户界面上，可以使用这个事件
    ' 参数: 
    ' ##############################################################################################
    Private Sub btnSendFileOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendFileOK.Click '同意接收事件
        Try
            ' The flag is set before the event is raised, so handlers that read ButtonConsent
            ' already see True. Exceptions thrown by handlers are swallowed.
            MebtnSendFileConsentClickFlag = True '同意发送
            RaiseEvent e_MebtnSendFileReceiveMouseClick()
        Catch ex As Exception

        End Try
    End Sub

    ' ##############################################################################################
    Public Event e_MebtnSendFileCancelMouseClick()
    ' 最后修改时间 10-4-22 初次设置
    ' 说明：我们要求表单的触发事件能够传递到用户界面上，可以使用这个事件
    ' 参数: 
    ' ##############################################################################################
    Private Sub btnSendFileCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendFileCancel.Click '取消发送事件
        Try
            ' As with OK, ButtonCancel is already True when handlers run, and their exceptions are
            ' swallowed here.
            MebtnSendFileCancelClickFlag = True '取消发送
            RaiseEvent e_MebtnSendFileCancelMouseClick()
        Catch ex As Exception

        End Try
    End Sub
#End Region
#End Region
End Class
