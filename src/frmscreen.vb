' Shows one picture at a time from the thumbnail list on frmVJ, and lets the user pan, zoom,
' rotate, flip and step through the pictures with the keyboard and mouse wheel. ShowPic loads a
' file into a bitmap of its own, sizes and centres the PictureBox PicMain, then hands the bitmap
' to it. The key handlers change PicMain's bounds or rotate and flip its image in place.
' Navigation moves the focused item of frmVJ.ThumbView1 and reloads the picture named by that
' item's Name, so that focused item is the shared record of which picture is current. Creating the
' form shows it at once, and a click, Escape or Enter scrolls the list to the current item and
' disposes the form.
Imports System.IO

Public Class frmscreen
   
    Private Sub frmscreen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click
        ' Closing scrolls the thumbnail list so the picture last shown is on screen there, then
        ' hides and disposes this form; the Escape/Enter key branch and a click on PicMain do the
        ' same.
        frmVJ.ThumbView1.FocusedItem.EnsureVisible()
        Me.Visible = False
        Dispose()

    End Sub
    ''' <summary>
    ''' Each key sets PicMain's bounds against this form's Width and Height. Most branches hide
    ''' PicMain while they change Location and Size, so it shows once in its new place rather than
    ''' repainting at each step.
    ''' </summary>
    Private Sub frmscreen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim x As Single

        Select Case e.KeyCode
            Case Keys.Right
                ' Arrows pan by one fortieth of the box's size. Right moves the picture left, and
                ' only while its right edge stays past the form's centre. With an 800-pixel-wide
                ' box the step is 20, so a box at Left -300 on a 1024-wide form moves to -320,
                ' since 500-20 > 512 is false... the check is Left+Width-step, here -300+800-20 =
                ' 480, which is not more than 512, so it stays put.
                If PicMain.Left + PicMain.Width - PicMain.Width / 40 > Width / 2 Then PicMain.Left = PicMain.Left - PicMain.Width / 40
            Case Keys.Left
                ' Left moves the picture right only while its left edge stays left of the form's
                ' centre. Up and Down below apply the same rules to the top and bottom edges.
                If PicMain.Left + PicMain.Width / 40 < Width / 2 Then PicMain.Left = PicMain.Left + PicMain.Width / 40
            Case Keys.Up
                If PicMain.Top + PicMain.Height / 40 < Height / 2 Then PicMain.Top = PicMain.Top + PicMain.Height / 40
            Case Keys.Down
                If PicMain.Top + PicMain.Height - PicMain.Height / 40 > Height / 2 Then PicMain.Top = PicMain.Top - PicMain.Height / 40

            ' A digit sets the box to that many times the image's own size, centred on the form.
            ' Zoom mode scales the image to fill the box. For the digit 1, Shift is not checked.
            ' Example: form 1024x768, image 400x300, key 2 gives a box of 800x600 at (112, 84).
            ' Point takes integers, so the halved offsets are rounded.
            Case Keys.NumPad1, Keys.D1
                PicMain.Visible = False
                x = 1
                PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                PicMain.Width = PicMain.Image.Width * x
                PicMain.Height = PicMain.Image.Height * x
                PicMain.SizeMode = PictureBoxSizeMode.Zoom
                PicMain.Visible = True

            Case Keys.NumPad2, Keys.D2
                ' With Shift held, a digit gives the reciprocal scale. Shift+2 turns a 400x300
                ' image into a 200x150 box.
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    x = 1 / 2
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    x = 2
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                End If
            Case Keys.NumPad3, Keys.D3
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    x = 0.3
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    x = 3
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                End If
            Case Keys.NumPad4, Keys.D4
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    x = 1 / 4
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    x = 4
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                End If
            Case Keys.NumPad5, Keys.D5
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    x = 1 / 5
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    x = 5
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                End If
            Case Keys.NumPad6, Keys.D6
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    x = 1 / 6
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    x = 6
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                End If
            Case Keys.NumPad7, Keys.D7
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    x = 1 / 7
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    x = 7
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                End If
            Case Keys.NumPad8, Keys.D8
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    x = 1 / 8
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    x = 8
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                End If
            Case Keys.NumPad9, Keys.D9
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    x = 1 / 9
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    x = 9
                    PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                    PicMain.Width = PicMain.Image.Width * x
                    PicMain.Height = PicMain.Image.Height * x
                    PicMain.SizeMode = PictureBoxSizeMode.Zoom
                    PicMain.Visible = True
                End If

            Case Keys.Subtract, Keys.OemMinus
                PicMain.Visible = False
                ' The current scale comes from widths alone, and the height then follows the
                ' image's aspect. Example: a 400-wide image in an 800-wide box gives 2, and minus
                ' then gives 1.9, a 760x570 box for a 400x300 image.
                x = PicMain.Width / PicMain.Image.Width
                x = x * 0.95
                PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                PicMain.Width = PicMain.Image.Width * x
                PicMain.Height = PicMain.Image.Height * x
                PicMain.SizeMode = PictureBoxSizeMode.Zoom
                PicMain.Visible = True
            Case Keys.Add, Keys.Oemplus
                PicMain.Visible = False
                ' Plus grows the scale by 5%, so 2 becomes 2.1 and a 400x300 image becomes
                ' 840x630, re-centred.
                x = PicMain.Width / PicMain.Image.Width
                x = x * (1.05)
                PicMain.Location = New Point((Width - x * PicMain.Image.Width) / 2, (Height - x * PicMain.Image.Height) / 2)
                PicMain.Width = PicMain.Image.Width * x
                PicMain.Height = PicMain.Image.Height * x
                PicMain.SizeMode = PictureBoxSizeMode.Zoom
                PicMain.Visible = True

            ' Page Down steps to the next thumbnail and wraps to the first past the end. With 10
            ' items, index 9 becomes 10, which is reset to 0. The new focused item's Name is then
            ' loaded as a file path.
            Case Keys.Next
                Dim i As Integer

                i = frmVJ.ThumbView1.FocusedItem.Index + 1
                PicMain.Visible = False
                If i > frmVJ.ThumbView1.Items.Count - 1 Then i = 0
                If i < 0 Then i = frmVJ.ThumbView1.Items.Count - 1
                frmVJ.ThumbView1.FocusedItem = frmVJ.ThumbView1.Items(i)
                ShowPic(frmVJ.ThumbView1.FocusedItem.Name)
                PicMain.Visible = True
                PicMain.Refresh()
            Case Keys.Prior
                Dim i As Integer
                ' Page Up steps back, and from index 0 the value -1 wraps to the last item.
                i = frmVJ.ThumbView1.FocusedItem.Index - 1
                PicMain.Visible = False
                If i > frmVJ.ThumbView1.Items.Count - 1 Then i = 0
                If i < 0 Then i = frmVJ.ThumbView1.Items.Count - 1
                frmVJ.ThumbView1.FocusedItem = frmVJ.ThumbView1.Items(i)
                ShowPic(frmVJ.ThumbView1.FocusedItem.Name)
                PicMain.Visible = True
                PicMain.Refresh()

            Case Keys.Escape, Keys.Enter
                ' Escape or Enter ends the view in the same way as a click.
                frmVJ.ThumbView1.FocusedItem.EnsureVisible()
                Me.Visible = False
                Dispose()

            Case Keys.Tab
                ' Tab turns the picture a quarter turn, clockwise without Shift and anticlockwise
                ' with it. The box's width and height are swapped and it is re-centred before the
                ' image turns, so a 800x600 box becomes 600x800.
                If e.Modifiers = Keys.Shift Then
                    PicMain.Visible = False
                    Dim OldHeight As Long

                    OldHeight = PicMain.Height
                    PicMain.Height = PicMain.Width
                    PicMain.Width = OldHeight

                    PicMain.Location = New Point((Width - PicMain.Width) / 2, (Height - PicMain.Height) / 2)

                    ' RotateFlip changes the image object itself, so its Width and Height swap
                    ' too. Later zoom keys read PicMain.Image sizes, so they keep the turned
                    ' shape.
                    PicMain.Image.RotateFlip(RotateFlipType.Rotate270FlipNone)
                    PicMain.Visible = True
                Else
                    PicMain.Visible = False
                    Dim OldHeight As Long

                    OldHeight = PicMain.Height
                    PicMain.Height = PicMain.Width
                    PicMain.Width = OldHeight

                    PicMain.Location = New Point((Width - PicMain.Width) / 2, (Height - PicMain.Height) / 2)

                    PicMain.Image.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    PicMain.Visible = True
                End If
            Case Keys.V
                ' A half turn followed by a horizontal mirror amounts to a vertical flip. The
                ' image is changed in place, so Refresh is needed to repaint it.
                PicMain.Image.RotateFlip(RotateFlipType.Rotate180FlipX)
                PicMain.Refresh()

            Case Keys.H
                ' H mirrors the image left to right, also in place.
                PicMain.Image.RotateFlip(RotateFlipType.RotateNoneFlipX)
                PicMain.Refresh()
            Case Keys.F
                ' F stretches the box over the whole form. The size mode is left as it was, so
                ' after any zoom key Zoom keeps the picture's aspect.
                PicMain.Visible = False
                PicMain.Location = New Point(0, 0)
                PicMain.Width = Width
                PicMain.Height = Height
                PicMain.Visible = True
        End Select
    End Sub

    Private Sub frmscreen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub frmscreen_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        Dim i As Integer

        ' Windows reports 120 of Delta per wheel notch, and the division is rounded into an
        ' Integer. Turning the wheel away from the user gives a positive count and steps back
        ' through the list, so a Delta of 240 moves two items earlier.
        WheelNotches = e.Delta / 120
        PicMain.Visible = False
        i = frmVJ.ThumbView1.FocusedItem.Index - WheelNotches
        ' Out-of-range indexes snap to the first or last item rather than wrapping by the
        ' overshoot. Three notches back from index 8 of 10 gives 11, which becomes 0.
        If i > frmVJ.ThumbView1.Items.Count - 1 Then i = 0
        If i < 0 Then i = frmVJ.ThumbView1.Items.Count - 1
        frmVJ.ThumbView1.FocusedItem = frmVJ.ThumbView1.Items(i)
        ShowPic(frmVJ.ThumbView1.FocusedItem.Name)
        PicMain.Visible = True
        PicMain.Refresh()
    End Sub

    ''' <summary>
    ''' Holds the notch count of the latest wheel event. It is read only inside the wheel handler.
    ''' </summary>
    Private WheelNotches As Integer

    Private Sub frmscreen_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Any resize makes the box cover the whole form again, dropping any pan or zoom offset.
        PicMain.Location = New Point(0, 0)
        PicMain.Width = Width
        PicMain.Height = Height
    End Sub

    ''' <summary>
    ''' Loads the file named FN and shows it in PicMain, sized to fit the form or at its own size.
    ''' </summary>
    Sub ShowPic(ByVal FN As String)
        ' An error skips to the next statement instead of reaching the caller, so a bad file does
        ' not stop the key or wheel handler that called this.
        On Error Resume Next
        Dim rImage As Image

        ' A relative name is resolved against the process's current directory, and the full path
        ' is what Label1 displays.
        FN = Path.GetFullPath(FN)
        ' The picture is copied into a bitmap of its own and the file and its decoded image closed,
        ' so the file can be changed while it is shown and the copy can be turned. The two False
        ' arguments turn off embedded colour management and up-front validation of the image data.
        Using FS As New FileStream(FN, FileMode.Open, FileAccess.Read), Src As Image = Image.FromStream(FS, False, False)
            rImage = New Bitmap(Src)
        End Using
        Label1.Text = FN

        ' An image taller or wider than the form gets a box covering the whole form. Otherwise it
        ' keeps its own pixel size.
        If rImage.Height > Height Or rImage.Width > Width Then
            PicMain.Location = New Point(0, 0)
            PicMain.Width = Width
            PicMain.Height = Height

        Else
            Dim x As Integer

            x = 1
            ' An image that fits is centred at scale 1. A 640x480 image on a 1024x768 form sits at
            ' (192, 144).
            PicMain.Location = New Point((Width - x * rImage.Width) / 2, (Height - x * rImage.Height) / 2)
            PicMain.Width = rImage.Width * x
            PicMain.Height = rImage.Height * x

        End If


        ' The image is set last, so it first paints in a box already sized for it. The picture shown
        ' before is released.
        If PicMain.Image IsNot Nothing Then PicMain.Image.Dispose()
        PicMain.Image = rImage
    End Sub

    Private Sub PicMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicMain.Click
        ' A click on the picture itself closes the view, like a click on the form.
        frmVJ.ThumbView1.FocusedItem.EnsureVisible()
        Me.Visible = False
        Dispose()
    End Sub

    ''' <summary>
    ''' The form shows itself as soon as it is constructed, so callers only need to create it.
    ''' </summary>
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Show()
    End Sub


End Class
