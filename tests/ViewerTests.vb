''' <summary>
''' The picture viewer frmscreen, opened from frmVJ's thumbnails.
''' </summary>
Public Class ViewerTests

    <Fact>
    Public Sub EnterOnAThumbnailShowsThatPictureInTheViewer()
        ' Each test starts from the main form returned by ThumbTests.Shown; its thumbnail list
        ' holds three items, indexes 0 to 2.
        Dim F As VJControl.frmVJ = ThumbTests.Shown()
        F.ThumbView1.FocusedItem = F.ThumbView1.Items(1)
        Run(F, "ThumbView1_KeyPress", F.ThumbView1, New KeyPressEventArgs(ChrW(Keys.Enter)))
        ' The test reads the default frmscreen instance from My.Forms and expects the Enter key to
        ' have shown that instance.
        Dim S As VJControl.frmscreen = VJControl.My.MyProject.Forms.frmscreen
        Assert.True(S.Visible)
        ' Item 1 is a.jpg, and the label holds its full path.
        Assert.Equal(Path.GetFullPath(Pics & "a.jpg"), S.Label1.Text)
        Assert.Equal(New Size(90, 60), S.PicMain.Image.Size)
        S.Dispose()
    End Sub

    <Fact>
    Public Sub ViewerKeysWrapAroundTheListZoomAndClose()
        Dim F As VJControl.frmVJ = ThumbTests.Shown()
        Dim S As VJControl.frmscreen = VJControl.My.MyProject.Forms.frmscreen
        F.ThumbView1.FocusedItem = F.ThumbView1.Items(0)
        S.ShowPic(F.ThumbView1.FocusedItem.Name)
        Dim Before As Image = S.PicMain.Image
        ' PageUp from index 0 wraps to the last item, index 2.
        Key(S, Keys.PageUp)
        ' The picture shown before is released.
        Assert.Throws(Of ArgumentException)(Function() Before.Width)
        Assert.Equal(2, F.ThumbView1.FocusedItem.Index)
        Assert.Equal(F.ThumbView1.Items(2).Name, S.Label1.Text)
        ' PageDown from index 2 wraps back to index 0.
        Key(S, Keys.PageDown)
        Assert.Equal(0, F.ThumbView1.FocusedItem.Index)
        ' A wheel delta of +120 steps back like PageUp, from 0 to 2.
        Run(S, "frmscreen_MouseWheel", S, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 120))
        Assert.Equal(2, F.ThumbView1.FocusedItem.Index)
        Key(S, Keys.D2)
        ' Item 2's picture is 60x90, so D2 doubles it to 120x180, and Shift+D2 halves it to 30x45.
        Assert.Equal(New Size(120, 180), S.PicMain.Size)
        Key(S, Keys.D2 Or Keys.Shift)
        Assert.Equal(New Size(30, 45), S.PicMain.Size)
        Key(S, Keys.Escape)
        ' Escape disposes the viewer, so this test does not call Dispose.
        Assert.True(S.IsDisposed)
    End Sub

    <Fact>
    Public Sub TabTurnsTheShownPicture()
        Dim F As VJControl.frmVJ = ThumbTests.Shown()
        Dim S As VJControl.frmscreen = VJControl.My.MyProject.Forms.frmscreen
        S.ShowPic(F.ThumbView1.Items(2).Name)
        WaitFor(Function() False, 0.5) ' the viewer paints the picture, as before any key the user presses
        Key(S, Keys.Tab)
        ' Turning the 60x90 picture swaps both the box and the image to 90x60.
        Assert.Equal(New Size(90, 60), S.PicMain.Size)
        Assert.Equal(New Size(90, 60), S.PicMain.Image.Size)
        S.Dispose()
    End Sub

    ''' <summary>
    ''' Sends a key to the viewer's KeyDown handler without real keyboard input.
    ''' </summary>
    Private Shared Sub Key(ByVal S As VJControl.frmscreen, ByVal K As Keys)
        Run(S, "frmscreen_KeyDown", S, New KeyEventArgs(K))
    End Sub

End Class
