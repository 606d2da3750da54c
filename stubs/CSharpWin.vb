' Stand-in for the CSharpWin control library, which no registry serves. Only what the program
' calls: ChatRichTextBox.InsertImageUseImageOle and the CaptureImageTool dialog.
Imports System.IO
Imports System.Drawing.Imaging

Namespace Global.CSharpWin

    ''' <summary>
    ''' A RichTextBox that takes the picture of an image file into its text.
    ''' </summary>
    Public Class ChatRichTextBox
        Inherits RichTextBox

        ''' <summary>
        ''' Puts the picture of the image file at the caret, as RTF \pict data.
        ''' </summary>
        Public Sub InsertImageUseImageOle(ByVal path As String)
            Using PictureFile As FileStream = File.OpenRead(path), Picture As Image = Image.FromStream(PictureFile), PngStream As New MemoryStream()
                Picture.Save(PngStream, ImageFormat.Png)
                Dim PictHex As String = BitConverter.ToString(PngStream.ToArray()).Replace("-", "")
                Me.SelectedRtf = "{\rtf1{\pict\pngblip\picw" & Picture.Width & "\pich" & Picture.Height & _
                    "\picwgoal" & Picture.Width * 15 & "\pichgoal" & Picture.Height * 15 & " " & PictHex & "}}"
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Shows the screen as it was when the tool opened; dragging a rectangle closes it with OK and
    ''' Image set to that part. Esc or a right click closes it with Cancel.
    ''' </summary>
    Public Class CaptureImageTool
        Inherits Form

        Private ReadOnly ScreenImage As Bitmap
        Private StartPoint As Point
        Private Selection As Rectangle
        Private Selecting As Boolean = False
        Private _Image As Image

        Public ReadOnly Property Image() As Image
            Get
                Return _Image
            End Get
        End Property

        Public Sub New()
            Dim ScreenBounds As Rectangle = Screen.PrimaryScreen.Bounds
            ScreenImage = New Bitmap(ScreenBounds.Width, ScreenBounds.Height)
            Using G As Graphics = Graphics.FromImage(ScreenImage)
                G.CopyFromScreen(ScreenBounds.Location, Point.Empty, ScreenBounds.Size)
            End Using
            FormBorderStyle = FormBorderStyle.None
            StartPosition = FormStartPosition.Manual
            Bounds = ScreenBounds
            BackgroundImage = ScreenImage
            DoubleBuffered = True
            KeyPreview = True
            TopMost = True
            Cursor = Cursors.Cross
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            If (e.Button And MouseButtons.Right) = MouseButtons.Right Then
                DialogResult = DialogResult.Cancel
            ElseIf (e.Button And MouseButtons.Left) = MouseButtons.Left Then
                StartPoint = e.Location
                Selection = New Rectangle(e.Location, Size.Empty)
                Selecting = True
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If Selecting Then
                Selection = Rectangle.FromLTRB(Math.Min(StartPoint.X, e.X), Math.Min(StartPoint.Y, e.Y), _
                                               Math.Max(StartPoint.X, e.X), Math.Max(StartPoint.Y, e.Y))
                Invalidate()
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            If Selecting Then
                Selecting = False
                OnMouseMove(e)
                Selection.Intersect(New Rectangle(Point.Empty, ScreenImage.Size))
                If Selection.Width > 0 AndAlso Selection.Height > 0 Then
                    _Image = ScreenImage.Clone(Selection, ScreenImage.PixelFormat)
                    DialogResult = DialogResult.OK
                End If
            End If
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Escape Then DialogResult = DialogResult.Cancel
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Selecting Then
                Using SelectionPen As New Pen(Color.Red, 2)
                    e.Graphics.DrawRectangle(SelectionPen, Selection)
                End Using
            End If
        End Sub
    End Class

End Namespace
