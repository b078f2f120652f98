' Lists image files in a ListView and owner-draws them as tiles, each showing a thumbnail held in
' the item's Tag. The thumbnails are filled on a background worker from a DAO table keyed by file
' path, and are rebuilt when the stored date or size no longer matches the file. The paint handler
' queues items that still lack a thumbnail, and the worker serves that queue before each step of
' its walk over all items. AddFile and AddFolder restart the worker after adding items. TBDataBase
' must be set first, because DoWork opens its recordsets on Db.
Option Compare Text
Imports DAO
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Resources
Imports System.Windows.Forms
Public Class ThumbView

 Dim iC1 As New Collection
 ''' <summary>
 ''' Horizontal and vertical tile padding; DrawItem splits each one evenly on both sides of the
 ''' thumbnail area.
 ''' </summary>
 Dim pdH As Integer = 0
 Dim pdV As Integer = 10
 ''' <summary>
 ''' Border allowance; half of it is taken off the thumbnail box in SaveThumbnailToDB.
 ''' </summary>
 Dim pdB As Integer = 2
 ''' <summary>
 ''' Height of the caption strip under each tile, measured once with the control's Font.
 ''' </summary>
 Dim TH As Integer = TextRenderer.MeasureText("Testing", Font).Height + 1
 Dim tDAO As New DAO.DBEngine
 Public Db As Database
 ''' <summary>
 ''' Table-type recordset that DoWork opens for each run and closes at the end; Seek needs its
 ''' IDPath index.
 ''' </summary>
 Public dyThumb As Recordset
 Public dyData As Recordset
 ''' <summary>
 ''' Items that DrawItem found without a thumbnail; both the UI thread and the worker use it, always
 ''' under SyncLock on the collection itself.
 ''' </summary>
 Dim RequestedThumbs As New Collection
 ''' <summary>
 ''' Raised from DoWork, so handlers run on the worker thread; the last call passes 0, 0.
 ''' </summary>
 Public Event ProgressMsg(ByVal Prog As Long, ByVal Max As Long, ByVal Msg As String)

 Private TBDataBaseName As String
 ''' <summary>
 ''' Values match the subitem indexes written by AddFile and AddFolder, so ColumnComparator can use
 ''' them directly as SubItems indexes.
 ''' </summary>
 Public Enum lvSortOrder
  lvsName = 1
  lvsSize
  lvsDate
  lvsFullPath
  lvsKeyWords
  lvsRating
  lvsGroup
  lvsImageWidth
  lvsImageHeight
  lvsImageFormat
 End Enum

''' <summary>
''' Also empties the request queue, so the worker doesn't serve items that are no longer listed.
''' </summary>
Public Shadows Sub Clear()
 Me.BeginUpdate
 MyBase.Clear
 Me.EndUpdate
 SyncLock Me.RequestedThumbs
  Me.RequestedThumbs.Clear
 End SyncLock
End Sub
''' <summary>
''' Compares two ListViewItems by the subitem at the chosen index. The Date column is parsed as a
''' date, and every other column compares as text, so a Size of "10" sorts before "9".
''' </summary>
Public Class ColumnComparator : Implements IComparer
 ''' <summary>
 ''' With the parameterless constructor this stays 0, so items compare by their own text.
 ''' </summary>
 Private col As lvSortOrder = 0
 Private order As SortOrder = SortOrder.Ascending
 Public Sub New()
  MyBase.New()
 End Sub
 Public Sub New(ByVal column As lvSortOrder, Optional ByVal order As SortOrder = SortOrder.Ascending)
  MyBase.New()
  Me.col = column
  Me.order = order
 End Sub
 Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
  Dim x1 As ListViewItem = CType(x, ListViewItem)
  Dim y1 As ListViewItem = CType(y, ListViewItem)

  Dim bcomp As Integer
  If col = lvSortOrder.lvsDate Then
   ' The subitem text came from an implicit Date-to-String conversion when the item was added, and
   ' is parsed back here with the same culture.
   Dim date1 As Date = CType(x1.SubItems(col).Text, Date)
   Dim date2 As Date = CType(y1.SubItems(col).Text, Date)
   bcomp = date1.CompareTo(date2)
  Else
   bcomp = x1.SubItems(col).Text.CompareTo(y1.SubItems(col).Text)
  End If

  If Me.order = SortOrder.Descending Then bcomp *= -1
  Return bcomp
 End Function
End Class
''' <summary>
''' Adds one item whose Name (key) is the full path, which DoWork uses for the database seek and for
''' opening the file. Subitems 1 to 10 follow lvSortOrder, and the last six stay blank. It then
''' restarts the worker so the new item gets a thumbnail, and returns 0.
''' </summary>
Public Function AddFile(ByVal Fn As String)
 ' Turns off the process-wide cross-thread check, which DoWork relies on when it reads Items and
 ' calls RedrawItems from its own thread.
 System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
 Dim FInfo As IO.FileInfo = FileIO.FileSystem.GetFileInfo(Fn)
 Dim It As ListViewItem = Me.Items.Add(FInfo.FullName, FInfo.Name, "")
 It.SubItems.Add(FInfo.Name) '1
 It.SubItems.Add(FInfo.Length) '2
 It.SubItems.Add(FInfo.CreationTime) '3
 It.SubItems.Add(FInfo.FullName) '4
 It.SubItems.Add("") '5
 It.SubItems.Add("") '6
 It.SubItems.Add("") '7
 It.SubItems.Add("") '8
 It.SubItems.Add("") '9
 It.SubItems.Add("") '10
 It.ToolTipText = FInfo.FullName + vbCrLf + FInfo.Length.ToString
 ' RunWorkerAsync throws while the worker is busy, so this asks it to cancel and pumps messages
 ' until it has stopped.
 While Me.BackWork1.IsBusy
  Me.BackWork1.CancelAsync()
  System.Windows.Forms.Application.DoEvents()
 End While
 ' If the start still fails, it waits for the worker again and retries once.
 Try
  Me.BackWork1.RunWorkerAsync()
 Catch
  While Me.BackWork1.IsBusy
   Me.BackWork1.CancelAsync()
   System.Windows.Forms.Application.DoEvents()
  End While
  Me.BackWork1.RunWorkerAsync()
 End Try
 Return 0
End Function
''' <summary>
''' Returns 1000 for an empty folder name, otherwise 0. Adds every jpg, gif, bmp and png file from
''' the folder in date order, with the same subitem layout as AddFile.
''' </summary>
Public Function AddFolder(ByVal Folder As String)
 System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
 If Me.BackWork1.IsBusy Then Me.BackWork1.CancelAsync()
 System.Windows.Forms.Application.DoEvents()
 If Folder = "" Then Return 1000
 Folder = IO.Path.GetFullPath(Folder)
 Dim IList() As FFileInfo.FILE_INFO = FFileInfo.GetFiles(Folder, "|jpg|gif|bmp|png|")

 FFileInfo.QuickSort(IList, 0, CShort(UBound(IList)), FFileInfo.SortType.srtDate)
 Dim it As System.Windows.Forms.ListViewItem
 Dim ILI As FFileInfo.FILE_INFO
 For Each ILI In IList
  it = Me.Items.Add(ILI.FullPath, ILI.Filename, "")
  it.SubItems.Add(ILI.Filename) '1
  it.SubItems.Add(ILI.FileSize) '2
  it.SubItems.Add(ILI.FileDate) '3
  it.SubItems.Add(ILI.FullPath) '4
  it.SubItems.Add("") '5
  it.SubItems.Add("") '6
  it.SubItems.Add("") '7
  it.SubItems.Add("") '8
  it.SubItems.Add("") '9
  it.SubItems.Add("") '10
  it.ToolTipText = ILI.FullPath + vbCrLf + ILI.FileSize.ToString
 Next
 While Me.BackWork1.IsBusy
  Me.BackWork1.CancelAsync()
  System.Windows.Forms.Application.DoEvents()
 End While
 Try
  Me.BackWork1.RunWorkerAsync()
 Catch
  While Me.BackWork1.IsBusy
   Me.BackWork1.CancelAsync()
   System.Windows.Forms.Application.DoEvents()
  End While
  Me.BackWork1.RunWorkerAsync()
 End Try
 Return 0
End Function
 ''' <summary>
 ''' EnableNotifyMessage is needed for OnNotifyMessage to be called at all.
 ''' </summary>
 Public Sub New()
  MyBase.New()
  'This call is required by the Win Form Designer.
  InitializeComponent()
  Me.SetStyle(ControlStyles.EnableNotifyMessage, True)

  ' A width of -2 sizes each column to fit its header.
  ' Column n shows subitem n, so each column stands at its lvSortOrder value.
  Columns.Add("Filename", -2, HorizontalAlignment.Left) '0
  Columns.Add("Name", -2, HorizontalAlignment.Left)     '1
  Columns.Add("Size", -2, HorizontalAlignment.Left)     '2
  Columns.Add("Date", -2, HorizontalAlignment.Left)     '3
  Columns.Add("FullPath", -2, HorizontalAlignment.Left) '4
  Columns.Add("KeyWords", -2, HorizontalAlignment.Left) '5
  Columns.Add("Rating", -2, HorizontalAlignment.Left) '6
  Columns.Add("Group", -2, HorizontalAlignment.Left) '7
  Columns.Add("ImageWidth", -2, HorizontalAlignment.Left) '8
  Columns.Add("ImageHeight", -2, HorizontalAlignment.Left) '9
  Columns.Add("ImageFormat", -2, HorizontalAlignment.Left) '10

  'Add any initialization after the InitializeComponent()call

 End Sub

 ''' <summary>
 ''' The two message codes tested here are kept from the base handler, and all others are passed on.
 ''' </summary>
 Protected Overrides Sub OnNotifyMessage(ByVal m As Message)
  If m.Msg = &H100C Then

  ElseIf m.Msg = 20 Then

  Else
   MyBase.OnNotifyMessage(m)
  End If

 End Sub

 ''' <summary>
 ''' Left empty, so no background is erased; DrawItem paints each tile.
 ''' </summary>
 Protected Overrides Sub OnPaintBackground(ByVal pea As PaintEventArgs)

 End Sub

 Protected Overrides Sub OnPaint(ByVal pea As PaintEventArgs)
  MyBase.OnPaint(pea)

 End Sub

 Public Sub SetDatabase(ByVal TBName As String)

 End Sub

 ''' <summary>
 ''' Only Tile view is custom-drawn. With pdV 10, a TH of 14 and bounds (0,0,120,140), the thumbnail
 ''' area T is (0,5,120,116) and the caption S is (0,122,120,14). A 100x80 image is then drawn at
 ''' (10,23).
 ''' </summary>
 Private Sub ThumbView_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles Me.DrawItem
  On Error Resume Next
  If Me.View <> Windows.Forms.View.Tile Then
   e.DrawBackground()
   Return
  ElseIf e.State = 0 Then
   Return
  End If
  Dim R As Rectangle = e.Item.Bounds
  Dim T As Rectangle = New Rectangle(CInt(R.Left + Me.pdH / 2), CInt(R.Top + Me.pdV / 2), R.Width - Me.pdH, R.Height - Me.pdV - Me.TH)
  Dim S As Rectangle = New Rectangle(T.Left, T.Top + T.Height + 1, T.Width, TH)
  Static Img As Image
  If e.Item.Selected Then
   e.Graphics.FillRectangle(SystemBrushes.Highlight, T)
   If e.Item.Tag IsNot Nothing Then
    Img = CType( e.Item.Tag,Image )
    e.Graphics.DrawImageUnscaled(Img, T.Left + Int((T.Width - Img.Width) / 2), T.Top + Int((T.Height - Img.Height) / 2))
   Else
    ' The tile shows only its frame until the worker sets the Tag and redraws the item. The same
    ' item can be queued again on every repaint.
    SyncLock Me.RequestedThumbs
     Me.RequestedThumbs.Add(e.Item)
    End SyncLock
   End If
   e.Graphics.DrawRectangle(SystemPens.HotTrack, T)
   e.Graphics.FillRectangle(SystemBrushes.Highlight, S)
   TextRenderer.DrawText(e.Graphics, e.Item.Text, Font, S, SystemColors.ButtonHighlight, SystemColors.Highlight, TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordEllipsis)
   e.Graphics.DrawRectangle(SystemPens.HotTrack, S)
  Else
   e.Graphics.FillRectangle(SystemBrushes.ButtonFace, T)
   If e.Item.Tag IsNot Nothing Then
    Img = CType( e.Item.Tag,Image )
    e.Graphics.DrawImageUnscaled(Img, T.Left + Int((T.Width - Img.Width) / 2), T.Top + Int((T.Height - Img.Height) / 2))
   Else
    SyncLock Me.RequestedThumbs
     Me.RequestedThumbs.Add(e.Item)
    End SyncLock
   End If
   e.Graphics.DrawRectangle(SystemPens.ButtonShadow, T)
   e.Graphics.FillRectangle(SystemBrushes.ButtonFace, S)
   TextRenderer.DrawText(e.Graphics, e.Item.Text, Font, S, SystemColors.WindowText, SystemColors.ButtonFace, TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordEllipsis)
   e.Graphics.DrawRectangle(SystemPens.ButtonShadow, S)
  End If

  ' A focused item's caption is drawn over in HotTrack colours, whether or not it is selected.
  If (e.State And ListViewItemStates.Focused) <> 0 Then
   e.Graphics.FillRectangle(SystemBrushes.HotTrack, S)
   TextRenderer.DrawText(e.Graphics, e.Item.Text, Font, S, SystemColors.ButtonHighlight, SystemColors.HotTrack, TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordEllipsis)
   e.Graphics.DrawRectangle(SystemPens.HotTrack, S)
  End If

  e.Graphics.Dispose()
 End Sub

 Private Sub BackWork1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackWork1.DoWork
  On Error Resume Next
  Dim X As Integer
  Dim Coun As Integer
  ' Example: 200 items give 10, and since the test below uses ">", progress is reported every 11th
  ' item. 60 items give 3, which is raised to 1, so progress is reported every 2nd item.
  Dim ReportEvery As Integer = (Me.Items.Count / 20)
  If ReportEvery < 5 Then ReportEvery = 1

  dyThumb = Db.OpenRecordset("tblThumbnailVJ", RecordsetTypeEnum.dbOpenTable)
  If dyData IsNot Nothing Then dyData.Close()
  dyData = Db.OpenRecordset("select * from catalogue")
  dyThumb.Index = "IDPath"

  Dim Rt As ListViewItem
  Dim E0 As IEnumerator
  E0 = Me.Items.GetEnumerator
  Do While E0.MoveNext()
   Rt = CType(E0.Current(), ListViewItem)
   If Me.BackWork1.CancellationPending = True Then Exit Do
   ' Requests are served newest first, walking backwards so that Remove(X) doesn't shift entries
   ' still to be visited.
   If Me.RequestedThumbs.Count Then
    ' The paint handler adds to the queue on the UI thread, so the worker reads and changes it
    ' only under its lock. Drops the oldest requests so at most the newest 100 remain.
    SyncLock Me.RequestedThumbs
     For X = 1 To Me.RequestedThumbs.Count - 100
      Me.RequestedThumbs.Remove(1)
     Next
    End SyncLock
    For X = Me.RequestedThumbs.Count To 1 Step -1
     Dim LI As ListViewItem
     SyncLock Me.RequestedThumbs
      LI = Me.RequestedThumbs(X)
     End SyncLock
     If LI.Tag Is Nothing Then
      ' No record: make the thumbnail and store it. On a stored date or size that differs from the
      ' item's, the file has changed, so the record is replaced. Otherwise the stored JPEG bytes
      ' become the Tag.
      dyThumb.Seek("=", LI.Name)
      If dyThumb.NoMatch = True Then
       SaveThumbnailToDB(dyThumb, LI)
       Me.RedrawItems(LI.Index, LI.Index, False)
      Else
       Dim D As Date = CType(dyThumb.Fields("Date").Value, Date)
       Dim S As Long = CType(dyThumb.Fields("Size").Value, Long)
       If D <> CType(LI.SubItems(3).Text, Date) Or S <> CType(LI.SubItems(2).Text, Integer) Then
        dyThumb.Delete()
        SaveThumbnailToDB(dyThumb, LI)
        Me.RedrawItems(LI.Index, LI.Index, False)
       Else
        Dim ThumbData() As Byte = CType(dyThumb.Fields("Thumbnail").Value, Byte())
        LI.Tag = Image.FromStream(New MemoryStream(ThumbData), False, False)
        Me.RedrawItems(LI.Index, LI.Index, False)
       End If
      End If
      SyncLock Me.RequestedThumbs
       Me.RequestedThumbs.Remove(X)
      End SyncLock
     End If
    Next
   End If

   Coun += 1
   If Coun > ReportEvery Then
    RaiseEvent ProgressMsg(Rt.Index, Me.Items.Count, Rt.Name)
    Coun = 0
   End If
   ' The same lookup as for queued items, applied to the enumerated item if it still has no
   ' thumbnail.
   If Rt.Tag Is Nothing Then

    dyThumb.Seek("=", Rt.Name)
    If dyThumb.NoMatch = True Then
     If Rt.Tag Is Nothing Then
      SaveThumbnailToDB(dyThumb, Rt)
      Me.RedrawItems(Rt.Index, Rt.Index, True)
     End If
    Else
     Dim D As Date = CType(dyThumb.Fields("Date").Value, Date)
     Dim S As Long = CType(dyThumb.Fields("Size").Value, Long)
     If D <> CType(Rt.SubItems(3).Text, Date) Or S <> CType(Rt.SubItems(2).Text, Integer) Then
      dyThumb.Delete()
      SaveThumbnailToDB(dyThumb, Rt)
      Me.RedrawItems(Rt.Index, Rt.Index, False)
     Else
      If Rt.Tag Is Nothing Then
       Dim ThumbData() As Byte = CType(dyThumb.Fields("Thumbnail").Value, Byte())
       Rt.Tag = Image.FromStream(New MemoryStream(ThumbData), False, False)
       Me.RedrawItems(Rt.Index, Rt.Index, True)
      End If
     End If
    End If
   End If
  Loop
  If TypeOf E0 Is IDisposable Then
   TryCast(E0, IDisposable).Dispose()
  End If
  RaiseEvent ProgressMsg(0, 0, "Done Loading Thumbnails")
  If dyThumb IsNot Nothing Then
   dyThumb.Close()
   dyThumb = Nothing
  End If

 End Sub
 ''' <summary>
 ''' Scales the image to fit inside W x H, keeping its aspect when asked. Example: 400x300 into
 ''' 120x100 gives 400/300 &gt; 120/100, so the result is 120x90. A 50x50 image into the same box is
 ''' enlarged to 100x100. An image already exactly W x H is returned as it is.
 ''' </summary>
 Private Function GetThumb(ByRef Img As Image, ByVal W As Integer, ByVal H As Integer, Optional ByVal PreserveAspect As Boolean = True) As Image
  If Not Img.Width = W Or Not Img.Height = H Then
   Dim NW As Integer
   Dim NH As Integer
   If PreserveAspect Then
    If (Img.Width / Img.Height > W / H) Then
     NW = W
     NH = (W * Img.Height) / Img.Width
    Else
     NH = H
     NW = (H * Img.Width) / Img.Height
    End If
   Else
    NW = W
    NH = H
   End If
   Dim BMP As New Bitmap(NW, NH, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
   Dim GR As Graphics = Graphics.FromImage(BMP)
   GR.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
   GR.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None
   GR.DrawImage(Img, 0, 0, NW, NH)
   GR.Dispose()
   Return BMP
  Else
   Return Img
  End If
 End Function
''' <summary>
''' Any error from closing the previous Db is ignored. A database is opened only if the file exists;
''' otherwise just the name changes.
''' </summary>
Public Property TBDataBase() As String
 Get
  Return TBDataBaseName
 End Get
 Set(ByVal Value As String)
  On Error Resume Next
  Db.Close()
  Me.TBDataBaseName = Value
  If IO.File.Exists(Me.TBDataBaseName) Then
   Db = tDAO.OpenDatabase(TBDataBaseName)
   dyData = Db.OpenRecordset("select * from catalogue")
  End If
 End Set
End Property
''' <summary>
''' Tile 128x150 with TH 14 gives R as 124x122, so the thumbnail fits within 123x121. The Tag is set
''' before the record is written, and Date and Size are stored as the subitem text that DoWork later
''' compares.
''' </summary>
Public Sub SaveThumbnailToDB(ByRef tRec As Recordset, ByVal Itm As ListViewItem)
 Dim MS As New MemoryStream
 Dim R As New Rectangle(0, 0, Me.TileSize.Width - Me.pdH - 4, Me.TileSize.Height - Me.TH - Me.pdV - 4)
 Dim thum As Image
 Dim Img As Image
 On Error Resume Next
 Dim FS As New FileStream(Itm.Name, FileMode.Open, FileAccess.Read)
 Img = Image.FromStream(FS, False, False)
 thum = GetThumb(Img, CInt(R.Width - Me.pdB / 2), CInt(R.Height - Me.pdB / 2))
 ' The picture file is closed once its thumbnail is made, so it can be changed or deleted.
 If thum Is Img Then thum = New Bitmap(Img)
 Img.Dispose() : FS.Dispose()
 ' Any failure in opening, decoding or scaling the file is caught here and leaves a 1x1 blank
 ' thumbnail, so a record is still stored.
 If Err.Number Then
  Err.Clear()
  thum = New Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
 End If
 Itm.Tag = thum
 thum.Save(MS, Imaging.ImageFormat.Jpeg)
 Dim bytes() As Byte = MS.ToArray()
 tRec.AddNew()
 tRec.Fields("Path").Value = Itm.Name
 tRec.Fields("Thumbnail").AppendChunk(bytes)
 tRec.Fields("Date").Value = Itm.SubItems(3).Text
 tRec.Fields("Size").Value = Itm.SubItems(2).Text
 tRec.Update(1, False)
 MS.Dispose()
End Sub
''' <summary>
''' Always sorts ascending; assigning the sorter makes the ListView sort at once.
''' </summary>
Public Sub lvSort(ByVal sortCol As lvSortOrder)

 Me.ListViewItemSorter = New ThumbView.ColumnComparator(sortCol, SortOrder.Ascending)

End Sub
End Class
