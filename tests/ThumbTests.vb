Imports System.Drawing.Imaging

''' <summary>
''' The thumbnail browser as frmVJ uses it: ThumbView1 showing the destination folder, its cache in
''' thumbs.mdb, the Delete key and sorting.
''' </summary>
Public Class ThumbTests

    ''' <summary>
    ''' In Pics: c.PNG (square, oldest), a.jpg (wide), b.jpg (tall, newest) and a text file.
    ''' </summary>
    Friend Shared Sub Pictures()
        Picture("a.jpg", 90, 60, #1/2/2024#)
        Picture("b.jpg", 60, 90, #1/3/2024#)
        Picture("c.PNG", 60, 60, #1/1/2024#)
        File.WriteAllText(Pics & "notes.txt", "not a picture")
    End Sub

    Friend Shared Sub Picture(ByVal Name As String, ByVal W As Integer, ByVal H As Integer, ByVal Written As Date)
        Using B As New Bitmap(W, H), S As New FileStream(Pics & Name, FileMode.Create)
            B.Save(S, If(Name.EndsWith(".PNG"), ImageFormat.Png, ImageFormat.Jpeg))
        End Using
        File.SetLastWriteTime(Pics & Name, Written)
    End Sub

    ''' <summary>
    ''' The main window showing the pictures of its destination folder, their thumbnails loaded.
    ''' </summary>
    Friend Shared Function Shown() As VJControl.frmVJ
        Fresh()
        Pictures()
        Dim F As VJControl.frmVJ = MainWindow()
        F.txtDestination.Text = Pics
        F.ChkCurrentOnly.Checked = False
        Loaded(F)
        Return F
    End Function

    Private Shared Sub Loaded(ByVal F As VJControl.frmVJ)
        Assert.True(WaitFor(Function() Not F.ThumbView1.BackWork1.IsBusy AndAlso F.ThumbView1.Items.Cast(Of ListViewItem).All(Function(I) I.Tag IsNot Nothing)))
    End Sub

    Private Shared Sub Reload(ByVal F As VJControl.frmVJ)
        F.ChkCurrentOnly.Checked = True
        F.ChkCurrentOnly.Checked = False
        Loaded(F)
    End Sub

    Private Shared Function Names(ByVal F As VJControl.frmVJ) As String
        Return String.Join(" ", F.ThumbView1.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
    End Function

    Private Shared Function Shape(ByVal I As Image) As String
        Return If(I.Width = 1, "blank", If(I.Width > I.Height, "wide", If(I.Width < I.Height, "tall", "square")))
    End Function

    <Fact>
    Public Sub UncheckingCurrentOnlyShowsThePicturesOfTheFolderOldestFirstWithTheirThumbnails()
        Dim F As VJControl.frmVJ = Shown()
        Assert.Equal("c.PNG a.jpg b.jpg", Names(F))
        Assert.Equal({"square", "wide", "tall"}, F.ThumbView1.Items.Cast(Of ListViewItem).Select(Function(I) Shape(I.Tag)))
    End Sub

    <Fact>
    Public Sub ThumbnailsComeFromTheCacheUntilThePictureChangesSizeOrDate()
        Dim F As VJControl.frmVJ = Shown()
        Dim A As String = Pics & "a.jpg", Written As Date = File.GetLastWriteTime(A)
        ' Other content, same size and date: the cached thumbnail shows.
        File.WriteAllBytes(A, New Byte(CInt(New FileInfo(A).Length) - 1) {})
        File.SetLastWriteTime(A, Written)
        Reload(F)
        Assert.Equal("wide", Shape(F.ThumbView1.Items(1).Tag))
        ' A new date alone: made again, from content that is no picture.
        File.SetLastWriteTime(A, Written.AddHours(1))
        Reload(F)
        Assert.Equal("blank", Shape(F.ThumbView1.Items(1).Tag))
        ' A new size alone.
        Picture("a.jpg", 60, 150, Written.AddHours(1))
        Reload(F)
        Assert.Equal("tall", Shape(F.ThumbView1.Items(1).Tag))
    End Sub

    <Fact>
    Public Sub DeleteKeyDeletesTheSelectedPicturesOnlyWhenConfirmed()
        Dim F As VJControl.frmVJ = Shown()
        F.ThumbView1.Items(0).Selected = True
        F.ThumbView1.Items(2).Selected = True
        Answer(DialogResult.No)
        Run(F, "ThumbView1_KeyUp", F.ThumbView1, New KeyEventArgs(Keys.Delete))
        Assert.Equal("c.PNG a.jpg b.jpg", Names(F))
        Assert.True(File.Exists(Pics & "c.PNG") And File.Exists(Pics & "b.jpg"))
        Answer(DialogResult.Yes)
        Run(F, "ThumbView1_KeyUp", F.ThumbView1, New KeyEventArgs(Keys.Delete))
        Assert.Equal("a.jpg", Names(F))
        Assert.Equal({"a.jpg", "notes.txt"}, New DirectoryInfo(Pics).GetFiles().Select(Function(I) I.Name).OrderBy(Function(N) N))
    End Sub

    <Fact>
    Public Sub LvSortOrdersTheTilesByTheChosenColumn()
        Dim F As VJControl.frmVJ = Shown()
        F.ThumbView1.lvSort(VJControl.ThumbView.lvSortOrder.lvsName)
        Assert.Equal("a.jpg b.jpg c.PNG", Names(F))
        ' A new ThumbView in details view shows each value under its own header.
        Dim T As New VJControl.ThumbView With {.View = View.Details}
        T.AddFile(Pics & "a.jpg")
        Dim Size As Integer = T.Columns.Cast(Of ColumnHeader).First(Function(C) C.Text = "Size").Index
        Assert.Equal(CStr(New FileInfo(Pics & "a.jpg").Length), T.Items(0).SubItems(Size).Text)
        F.ThumbView1.lvSort(VJControl.ThumbView.lvSortOrder.lvsDate)
        Assert.Equal("c.PNG a.jpg b.jpg", Names(F))
    End Sub

End Class
