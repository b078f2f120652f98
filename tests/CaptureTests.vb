''' <summary>
''' Still captures through cmdCapture, behind the licence check, and the post-processing that each
''' download passes through.
''' </summary>
Public Class CaptureTests

    <Fact>
    Public Sub CaptureSavesTheNextNumberedPictureWithItsThumbnailAndCopy()
        ' Fresh starts from an empty picture folder, so the file written below decides which
        ' number the capture gets.
        Fresh()
        Dim F As VJControl.frmVJ = Behind()
        Directory.CreateDirectory(Path.GetTempPath() & "vjtest/copy")
        F.txtCopyTo.Text = Path.GetTempPath() & "vjtest/copy"
        ' An existing VJIMG0001.JPG makes the capture take the next number, so the shot must land
        ' as VJIMG0002.JPG.
        File.WriteAllText(Pics & "VJIMG0001.JPG", "taken")
        F.cmdCapture_Click(Nothing, Nothing)
        ' No resolution is forced here, so the picture keeps the 2400 by 1800 size that the
        ' capture delivers.
        Assert.Equal(New Size(2400, 1800), PicSize(Pics & "VJIMG0002.JPG"))
        ' The new picture becomes the last tile, and its name is the picture's full path.
        Assert.Equal(Path.GetFullPath(Pics & "VJIMG0002.JPG"), F.ThumbView1.Items(F.ThumbView1.Items.Count - 1).Name)
        Assert.True(File.Exists(F.txtCopyTo.Text & "/VJIMG0002.JPG"))
        ' After the download, the card must hold no files at all, in any subfolder.
        Assert.Empty(Directory.GetFiles(Card, "*", SearchOption.AllDirectories))
        ' A camera in state 5 reports the failure and nothing is shot.
        Session(F).CamProp.Dses = 5
        F.cmdCapture_Click(Nothing, Nothing)
        ' No VJIMG0003 shows that the failed capture saved no picture.
        Assert.False(File.Exists(Pics & "VJIMG0003.JPG"))
        Assert.StartsWith("Capture Failed", F.lblCameraStatus.Text)
    End Sub

    <Fact>
    Public Sub ForcedResolutionScalesAndRotatesAndEHQMergesThreeFrames()
        Fresh()
        Dim F As VJControl.frmVJ = Behind()
        F.cmbResolution.Items.Add("Force - 800")
        ' The item is added before it is chosen, because Behind does not fill cmbResolution with
        ' it.
        F.cmbResolution.Text = "Force - 800"
        F.chkRotate.Checked = True
        F.cmdCapture_Click(Nothing, Nothing)
        ' Trace: 2400x1800 is scaled so its long side is 800, giving 800x600, and chkRotate then
        ' turns it into 600x800.
        Assert.Equal(New Size(600, 800), PicSize(Pics & "VJIMG0001.JPG"))
        F.chkRotate.Checked = False
        Priv(F, "is27MP") = True
        F.cmbResolution.Items.Add("EHQ - 1200")
        F.cmbResolution.Text = "EHQ - 1200"
        F.cmdCapture_Click(Nothing, Nothing)
        ' The three merged frames come out as one picture with its long side at 1200, and 1200x900
        ' keeps the 4:3 shape.
        Assert.Equal(New Size(1200, 900), PicSize(Pics & "VJIMG0002.JPG"))
        Assert.False(File.Exists(Pics & "VJIMG0003.JPG"))
        Assert.Empty(Directory.GetFiles(Card, "*", SearchOption.AllDirectories))
        ' TrimEnd drops the trailing backslash of Pics, and the folder must then hold no vjtemp
        ' files.
        Assert.Empty(Directory.GetFiles(Pics.TrimEnd("\"c), "vjtemp*"))
    End Sub

    <Fact>
    Public Sub TransparentBackgroundGivesAJpgAndAPngCutByTheBacklitShot()
        Fresh()
        Dim F As VJControl.frmVJ = Behind()
        F.AutoEnhance2.Checked = True
        F.cmdCapture_Click(Nothing, Nothing)
        ' Counted from the first b0100, the controller log must hold exactly b0100 and then a0000,
        ' so nothing is sent after them.
        Assert.Equal("b0100" & vbLf & "a0000" & vbLf, Sent().Substring(Sent().IndexOf("b0100")))
        Assert.Equal(New Size(2400, 1800), PicSize(Pics & "VJIMG0001.JPG"))
        ' The backslashes of Pics are turned into slashes before the PNG is opened; tmp.msk in the
        ' program folder is the backlit shot.
        Using Png As New Bitmap((Pics & "VJIMG0001.PNG").Replace("\", "/")), Mask As New Bitmap(Bin & "/tmp.msk")
            For Each P As Point In {New Point(5, 5), New Point(1200, 900)}
                Dim M As Color = Mask.GetPixel(P.X, P.Y)
                ' Alpha must be 255 minus the mask's grey level, within 2: a white mask pixel (765
                ' \ 3 = 255) needs an alpha of 0 to 2, and a black one needs 253 or more.
                Assert.InRange(CInt(Png.GetPixel(P.X, P.Y).A), 253 - (CInt(M.R) + M.G + M.B) \ 3, 257 - (CInt(M.R) + M.G + M.B) \ 3)
            Next
        End Using
        ' One capture gives two tiles, which fits both the JPG and the PNG being listed.
        Assert.Equal(2, F.ThumbView1.Items.Count)
        ' With the transparency locked, the backlit shot is kept and only the object is shot.
        Dim Kept() As Byte = File.ReadAllBytes(Bin & "/tmp.msk")
        F.chkLockTransparency.Checked = True
        F.cmdCapture_Click(Nothing, Nothing)
        Assert.True(File.Exists(Pics & "VJIMG0002.PNG"))
        ' Equal bytes before and after show that the mask is not rewritten while the transparency
        ' is locked.
        Assert.Equal(Kept, File.ReadAllBytes(Bin & "/tmp.msk"))
    End Sub

End Class
