''' <summary>
''' Shows a paged picker of expression images in a 7-column by 6-row grid, 42 per page, and reports
''' which image was chosen. ExpressionLoad fills Panel1 for the page held in _PageCount. The next
''' and back buttons move that page and reload it. A click on a cell raises e_PictureMouse_Click
''' with the image's page-wide number, then closes the form. Losing focus also closes it, after
''' raising e_MeIsClose. Because _PageCount is Shared, a new panel opens on the page the last one
''' was left on.
''' </summary>
Public Class frmExpressionPanel
    Private Shared _PageCount As Byte
    ''' <summary>
    ''' Highest page index, so pages 0 to 5 can be reached: six pages of 42 images.
    ''' </summary>
    Private _PageCountMax As Byte = 5
    ''' <summary>
    ''' Indexed by page-wide image number, so only the current page's slice holds boxes.
    ''' </summary>
    Private ImageList() As PictureBox
    Public Event e_PictureMouse_Click(ByVal ImageCount As UShort)
    Public Event e_MeIsClose()

    Private Sub ExpressionPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Try
            Dim G As Graphics = e.Graphics
            ' A 4-pixel pen with alpha 210, so the red border is slightly transparent.
            Dim p As New Pen(Color.FromArgb(210, 250, 10, 20), 4)
            G.DrawLine(p, 0, 0, Me.Width - 1, 0)
            G.DrawLine(p, Me.Width - 1, 0, Me.Width - 1, Me.Height - 1)
            G.DrawLine(p, Me.Width - 1, Me.Height - 1, 0, Me.Height - 1)
            G.DrawLine(p, 0, Me.Height - 1, 0, 0)
            p.Dispose()

        Catch ex As Exception

        End Try
    End Sub
    Private Sub ExpressionLoad(ByVal Page As Byte)
        ' First image number on this page; for example, page 2 starts at 84.
        Dim PageImageCount As UShort = Page * 42
        ' Sized to reach the end of this page, for example 126 entries for page 2. ReDim without
        ' Preserve drops earlier pages' boxes.
        ReDim ImageList(((Page + 1) * 42) - 1)
        Try
            If Panel1.Controls.Count > 0 Then
                Panel1.Controls.Clear()
                Application.DoEvents()
                ' A page button pressed during DoEvents has loaded its own page; this one stops.
                If Page <> _PageCount Then Exit Sub
            End If
        Catch ex As Exception

        End Try
        Dim FilePath As String = System.Windows.Forms.Application.StartupPath
        For Row As Byte = 0 To 5

            For Column As Byte = 0 To 6
                ImageList(PageImageCount) = New PictureBox
                ImageList(PageImageCount).SizeMode = PictureBoxSizeMode.StretchImage
                ImageList(PageImageCount).Width = 40
                ImageList(PageImageCount).Height = 40
                ' Cells are 40 px squares. On page 2, row 1 column 3 sits at (120, 40) and holds
                ' image 84 + 7 + 3 = 94.
                ImageList(PageImageCount).Location = New Point(Column * ImageList(PageImageCount).Width, Row * ImageList(PageImageCount).Height)
                Panel1.Controls.Add(ImageList(PageImageCount))
                ImageList(PageImageCount).BackColor = Color.White
                AddHandler ImageList(PageImageCount).MouseClick, AddressOf PictureMouse_Click
                '表情图像文件的路径
                Dim UserFacePath As String = System.IO.Path.Combine(FilePath, "ExpressionImage", PageImageCount.ToString & ".gif")
                If System.IO.File.Exists(UserFacePath) = True Then
                    ImageList(PageImageCount).Image = Image.FromFile(UserFacePath)
                Else
                    ' When the numbered gif is absent, a built-in image is shown instead, so every
                    ' cell still shows a picture.
                    ImageList(PageImageCount).Image = My.Resources.Resources._23
                End If
                ' Yields after each cell so a page button click is handled mid-load; the check
                ' below then abandons this stale page.
                Application.DoEvents()
                If Page <> _PageCount Then Exit Sub
                PageImageCount += 1
            Next
        Next
    End Sub
    Private Sub PictureMouse_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The images are placed in Panel1, so the mouse is taken relative to Panel1 too.
        Dim MousePoint As Point = Panel1.PointToClient(MousePosition)
        For Cell As Byte = 0 To 41
            ' Maps the cell to the number ExpressionLoad gave it; for example, cell 10 on page 1
            ' is 52.
            Dim ImageIndex As UShort = ((_PageCount * 42) + Cell)
            ' Finds the cell under the pointer by testing each 40-px square instead of using the
            ' sender.
            If MousePoint.X > ImageList(ImageIndex).Location.X And MousePoint.X < ImageList(ImageIndex).Width + ImageList(ImageIndex).Location.X And MousePoint.Y > ImageList(ImageIndex).Location.Y And MousePoint.Y < ImageList(ImageIndex).Width + ImageList(ImageIndex).Location.Y Then
                RaiseEvent e_PictureMouse_Click(ImageIndex)
                Me.Close()
            End If


        Next
    End Sub
    Private Sub ExpressionPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ExpressionLoad(_PageCount)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any focus loss or deactivation dismisses the panel, raising e_MeIsClose first.
    ''' </summary>
    Private Sub frmExpressionPanel_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus, Me.Deactivate
        RaiseEvent e_MeIsClose()
        Me.Close()
    End Sub

    Private Sub btnNextPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNextPage.Click
        btnBackPage.Enabled = True
        ' Moves only below the last page. The check after it also disables the button if the page
        ' was already at the maximum.
        If _PageCount < _PageCountMax Then
            _PageCount += 1
            If _PageCount = _PageCountMax Then
                btnNextPage.Enabled = False
            End If
            ExpressionLoad(_PageCount)
        End If
        If _PageCount = _PageCountMax Then
            btnNextPage.Enabled = False
        End If
    End Sub

    Private Sub btnBackPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBackPage.Click
        btnNextPage.Enabled = True
        ' Mirrors the next-page logic, stopping at page 0.
        If _PageCount > 0 Then
            _PageCount -= 1
            If _PageCount = 0 Then
                btnBackPage.Enabled = False
            End If
            ExpressionLoad(_PageCount)
        End If
        If _PageCount = 0 Then
            btnBackPage.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Exposes the shared page index, which carries over between panel instances.
    ''' </summary>
    Public ReadOnly Property PageCount As Byte
        Get
            Return _PageCount
        End Get
    End Property
End Class
