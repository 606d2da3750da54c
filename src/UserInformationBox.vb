' Shows one user as a tile with a nickname, mood text and a picture, coloured for online or
' offline and highlighted while the mouse hovers. The tile and all three child controls share the
' same mouse handlers, so hovering, pressing or double-clicking any part acts on the whole tile.
' Hovering saves the current back colour once and paints the tile pink; leaving restores the saved
' colour. A double-click sets a flag that BoxDoubleClick can read and raises e_MouseDoubleClick.
Imports System.Windows.Forms


Public Class UserInformationBox


#Region "属性"

    Private MeBackColor As Color 'Form 背景色,临时变量,退出控件区时使用。
    ''' <summary>
    ''' This is True while the pink highlight is showing. It makes sure only the colour from before
    ''' the hover is saved, never the pink itself.
    ''' </summary>
    Private MeBackColorFlag As Boolean = False
    Private MeDoubleClick As Boolean = False
    '双击事件
    Public Property BoxDoubleClick() As Boolean
        Get
            Return MeDoubleClick
        End Get
        Set(ByVal value As Boolean)
            MeDoubleClick = value
        End Set
    End Property
    '昵称
    Public Property LabelText() As String
        Get
            ' An empty nickname is reported as the literal text "Null", not as an empty string.
            If Me.lblText.Text = "" Then
                Return "Null"
            Else
                Return Me.lblText.Text
            End If
        End Get
        Set(ByVal Value As String)
            Me.lblText.Text = Value
        End Set
    End Property

    Public Property MoodText() As String
        Get
            Return txtMood.Text
        End Get
        Set(ByVal Value As String)
            txtMood.Text = Value
        End Set
    End Property
    Public Property Picture() As Image
        Get
            Return Me.picPicture.Image
        End Get
        Set(ByVal Value As Image)
            Me.picPicture.Image = Value
        End Set
    End Property

    Public Property FormBackColor() As Color
        Get

        End Get
        Set(ByVal Value As Color)
            Me.lblText.BackColor = Value
        End Set
    End Property
    Public Property FrontColor() As Color
        Get
            Return Me.lblText.ForeColor
        End Get
        Set(ByVal Value As Color)
            Me.lblText.ForeColor = Value
        End Set
    End Property
    Public WriteOnly Property OnLineColor() As Boolean
        Set(ByVal Value As Boolean)
            If Value = False Then
                Me.BackColor = Color.LightGray
                ' The label and the mood box copy the tile's own colour so the whole tile reads as
                ' one colour. The picture switches to the offline or online resource.
                Me.lblText.BackColor = Me.BackColor
                Me.txtMood.BackColor = Me.BackColor
                Me.picPicture.Image = My.Resources.IceOffLine_jpg
            Else
                Me.BackColor = Color.LightSkyBlue
                Me.lblText.BackColor = Me.BackColor
                Me.txtMood.BackColor = Me.BackColor
                Me.picPicture.Image = My.Resources.IceOnLine_jpg
            End If
        End Set
    End Property
#End Region

    Public Event e_FormSizeChange() '定义事件

    Private Sub UserInformationBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave, lblText.MouseLeave, txtMood.MouseLeave, picPicture.MouseLeave
        ' Moving from the tile onto a child also raises the tile's MouseLeave, so the colour is
        ' briefly restored. The child's MouseMove then saves the restored colour again and
        ' re-highlights, because the flag is cleared here.
        Me.BackColor = MeBackColor
        Me.lblText.BackColor = Me.BackColor
        Me.txtMood.BackColor = Me.BackColor
        MeBackColorFlag = False
    End Sub

    Private Sub UserInformationBox_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, lblText.MouseMove, txtMood.MouseMove, picPicture.MouseMove
        If MeBackColorFlag = False Then
            MeBackColorFlag = True
            MeBackColor = Me.BackColor
        End If

        Me.BackColor = Color.LightPink
        Me.lblText.BackColor = Me.BackColor
        Me.txtMood.BackColor = Me.BackColor
    End Sub

    Private Sub txtMood_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMood.MouseClick
        ' Clicking the mood box turns on its vertical scroll bar, then hands focus back to the
        ' tile.
        txtMood.ScrollBars = ScrollBars.Vertical
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Runs on MouseDown for the control and all children.
    ''' </summary>
    Private Sub UserInformationBox_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtMood.MouseDown, Me.MouseDown, picPicture.MouseDown, lblText.MouseDown
        ' A press on any part of the tile gives focus to the tile itself.
        Me.Focus()
    End Sub

    Public Event e_MouseDoubleClick() '定义事件

    Private Sub UserInformationBox_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick, lblText.MouseDoubleClick, txtMood.MouseDoubleClick, picPicture.MouseDoubleClick
        ' The flag is set before the event is raised, so listeners see BoxDoubleClick as True. It
        ' stays True until someone resets it through the property.
        MeDoubleClick = True
        RaiseEvent e_MouseDoubleClick()        '触发事件
    End Sub


End Class
