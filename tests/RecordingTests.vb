Imports VJControl

''' <summary>
''' Recordings through cmdCapture3D and the preview timer's countdown, and what they are turned
''' into by the stand-in programs: movies, 3D files, 360 views and DeepLook stacks.
''' </summary>
Public Class RecordingTests

    ''' <summary>
    ''' Starts a recording in the mode and lets the preview timer count down its last three ticks.
    ''' </summary>
    Private Function Record(ByVal Mode As String, Optional ByVal Seconds As String = "0") As frmVJ
        Dim F As frmVJ = Behind(Mode)
        Answer(DialogResult.OK, Seconds)
        Run(F, "cmdCapture3D_Click", Nothing, Nothing)
        Assert.True(Priv(F, "Mode3D") > 3)
        Priv(F, "Mode3D") = 3
        Assert.True(WaitFor(Function() Priv(F, "Mode3D") = 0, 30))
        Return F
    End Function

    <Fact>
    Public Sub VideoRecordingLandsAsAMovie()
        Fresh()
        Dim F As frmVJ = Record("Video", "2")
        Assert.True(File.Exists(Pics & "VJIMG0001.MOV"))
        Assert.Equal("Cap 3D", F.cmdCapture3D.Text)
        Assert.True(F.panelCapture.Enabled)
    End Sub

    <Fact>
    Public Sub HighRes3DRecordingEndsInAJwlHoldingItsFrames()
        Fresh()
        INIAccess.INIWrite(Bin & "/VJControl.ini", "General", "Rotate3D", "True")
        Dim F As frmVJ = Record("3DHighRes")
        Assert.True(Written(Pics & "VJIMG0001.JWL"))
        Dim Frames As Integer = Directory.GetFiles(Pics & "3DFrames").Length
        Assert.True(Frames > 2)
        ' Rotate3D: the 640x480 frames are cropped to 400x480 from x=240, then turned.
        Assert.Equal(New Size(480, 400), PicSize(Pics & "3DFrames\frame1.jpg"))
        Using R As New BinaryReader(File.OpenRead(Pics & "VJIMG0001.JWL"))
            R.ReadBytes(104)
            Assert.Equal(Frames, R.ReadInt32())
        End Using
        Assert.Contains("m1000" & vbLf & "M1000" & vbLf & "M0000" & vbLf & "m0000", Sent())
        Assert.False(File.Exists(Pics & "vjtemp.dl.mov"))
    End Sub

    <Fact>
    Public Sub EdiaAnd360RecordingsEndInTheirFiles()
        Fresh()
        Record("EDIA")
        Assert.True(Written(Pics & "VJIMG0001.JWL"))
        ' Into a folder whose name holds a space.
        Fresh()
        Pics = Pics.Replace("pics", "360 pics")
        Directory.CreateDirectory(Pics)
        Record("360 Degree View")
        Assert.True(File.Exists(Pics & "VJIMG0001.MOV"))
        Assert.NotEmpty(Directory.GetFiles(Pics & "VJIMG0001", "frame*.jpg"))
        Assert.True(File.Exists(Pics & "VJIMG0001-out.mov"))
    End Sub

    <Fact>
    Public Sub DeepLookStacksFramesIntoATifAndSavesItsParameters()
        Fresh()
        Dim F As frmVJ = MainWindow()
        Priv(F, "DeepLook")(1) = "Ring,2000,50,1,0,-1"
        F = Behind("DeepLook - 1 : Ring")
        Priv(F, "isDeepLook") = True
        Assert.Equal("2000,50,1,0,-1", F.txtDL.Text)
        F.txtDL.Text = "2200,75,2,0,-1"
        Run(F, "cmdCapture3D_Click", Nothing, Nothing)
        Assert.True(File.Exists(Pics & "VJIMG0001.tif"))
        Assert.Equal(Path.GetFullPath(Pics & "VJIMG0001.tif"), F.ThumbView1.Items(F.ThumbView1.Items.Count - 1).Name)
        Assert.Empty(Directory.GetFiles(Pics.TrimEnd("\"c), "vjtemp*"))
        Run(F, "butSaveDL_Click", Nothing, Nothing)
        Assert.Equal("Ring,2200,75,2,0,-1", INIAccess.INIRead(Bin & "/VJControl.ini", "DeepLook", "DeepLook1", "", False))
    End Sub

End Class
