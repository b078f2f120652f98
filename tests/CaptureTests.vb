''' <summary>
''' Still captures through cmdCapture, behind the licence check.
''' </summary>
Public Class CaptureTests

    <Fact>
    Public Sub CaptureSavesTheNextNumberedPictureWithItsThumbnail()
        Fresh()
        Dim F As VJControl.frmVJ = Behind()
        File.WriteAllText(Pics & "VJIMG0001.JPG", "taken")
        F.cmdCapture_Click(Nothing, Nothing)
        Assert.True(File.Exists(Pics & "VJIMG0002.JPG"))
        Assert.Equal(New Size(2400, 1800), PicSize(Pics & "VJIMG0002.JPG"))
        Assert.Equal(Path.GetFullPath(Pics & "VJIMG0002.JPG"), F.ThumbView1.Items(F.ThumbView1.Items.Count - 1).Name)
        Assert.Empty(Directory.GetFiles(Card, "*", SearchOption.AllDirectories))
    End Sub

End Class
