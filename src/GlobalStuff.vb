Imports System.Drawing.Imaging
Imports System.IO

''' <summary>
''' Post-processing that every downloaded picture passes through before it is shown and copied.
''' </summary>
Public Module GlobalStuff

    ''' <summary>
    ''' Returns the extension without its dot, for "/" and "\" paths alike: "A/DCIM/X.MOV" gives
    ''' "MOV", and a name without a dot gives "".
    ''' </summary>
    Public Function ExtensionFromPath(ByVal FilePath As String) As String
        Dim Name As String = FileNameFromPath(FilePath)
        If Name.LastIndexOf(".") < 0 Then Return ""
        Return Name.Substring(Name.LastIndexOf(".") + 1)
    End Function

    ''' <summary>
    ''' Returns the file name without folder and extension: "C:\a\VJIMG0001.MOV" gives "VJIMG0001".
    ''' </summary>
    Public Function FileBaseNameFromPath(ByVal FilePath As String) As String
        Dim Name As String = FileNameFromPath(FilePath)
        If Name.LastIndexOf(".") < 0 Then Return Name
        Return Name.Substring(0, Name.LastIndexOf("."))
    End Function

    Private Function FileNameFromPath(ByVal FilePath As String) As String
        Return FilePath.Substring(Math.Max(FilePath.LastIndexOf("/"), FilePath.LastIndexOf("\")) + 1)
    End Function

    Private Function LoadPic(ByVal FilePath As String) As Bitmap
        Using FS As New FileStream(FilePath, FileMode.Open, FileAccess.Read)
            Return New Bitmap(Image.FromStream(FS))
        End Using
    End Function

    Private Sub SavePic(ByVal Pic As Image, ByVal FilePath As String, ByVal Format As ImageFormat)
        Using FS As New FileStream(FilePath, FileMode.Create)
            Pic.Save(FS, Format)
        End Using
    End Sub

    ''' <summary>
    ''' Writes Destination as a JPEG made from Source. FilesInSet above 1 averages the burst files
    ''' Source1 to SourceN into one picture; -2 takes tmp.msk (the backlit shot) and tmp2.msk (the
    ''' object shot) and also writes a PNG beside the JPEG whose transparency comes from the
    ''' backlit shot. Resolution -1 keeps the size; any other number, or text starting with one
    ''' ("1600", " - 6000"), is the width to scale to. AutoEnhance stretches the levels, and Rotate
    ''' turns the picture by 270 degrees as the preview does.
    ''' </summary>
    Public Sub NormalizePic(ByVal Source As String, ByVal Destination As String, ByVal Zoom As Integer, ByVal Resolution As Object, ByVal CamType As Integer, ByVal AutoEnhance As Boolean, ByVal FilesInSet As Long, ByVal Rotate As Boolean)
        Dim Pic As Bitmap
        Dim Mask As Bitmap = Nothing
        If FilesInSet = -2 Then
            Mask = LoadPic("tmp.msk")
            Pic = LoadPic("tmp2.msk")
        ElseIf FilesInSet > 1 Then
            Pic = MergePics(Source, FilesInSet)
        Else
            Pic = LoadPic(Source)
        End If
        If AutoEnhance Then StretchLevels(Pic)
        Dim Width As Integer = Math.Abs(CInt(Val(Resolution)))
        If Width > 1 And Width <> Pic.Width Then
            Pic = New Bitmap(Pic, Width, CInt(Pic.Height * Width / Pic.Width))
        End If
        If Rotate Then
            Pic.RotateFlip(RotateFlipType.Rotate270FlipNone)
            If Mask IsNot Nothing Then Mask.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End If
        SavePic(Pic, Destination, ImageFormat.Jpeg)
        If Mask IsNot Nothing Then
            ' Bright background in the backlit shot becomes transparent, the dark object opaque.
            Dim Cut As New Bitmap(Pic)
            Dim C() As Byte = Pixels(Cut)
            Dim M() As Byte = Pixels(New Bitmap(Mask, Cut.Width, Cut.Height))
            For i As Integer = 0 To C.Length - 1 Step 4
                C(i + 3) = 255 - (CInt(M(i)) + M(i + 1) + M(i + 2)) \ 3
            Next
            SetPixels(Cut, C)
            SavePic(Cut, Path.ChangeExtension(Destination, ".PNG"), ImageFormat.Png)
        End If
    End Sub

    ''' <summary>
    ''' The picture's bytes in blue, green, red, alpha order, four to a pixel.
    ''' </summary>
    Private Function Pixels(ByVal Pic As Bitmap) As Byte()
        Dim Data As BitmapData = Pic.LockBits(New Rectangle(0, 0, Pic.Width, Pic.Height), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
        Dim Bytes(Data.Stride * Pic.Height - 1) As Byte
        Runtime.InteropServices.Marshal.Copy(Data.Scan0, Bytes, 0, Bytes.Length)
        Pic.UnlockBits(Data)
        Return Bytes
    End Function

    Private Sub SetPixels(ByVal Pic As Bitmap, ByVal Bytes() As Byte)
        Dim Data As BitmapData = Pic.LockBits(New Rectangle(0, 0, Pic.Width, Pic.Height), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        Runtime.InteropServices.Marshal.Copy(Bytes, 0, Data.Scan0, Bytes.Length)
        Pic.UnlockBits(Data)
    End Sub

    ''' <summary>
    ''' Averages Source1 to SourceN pixel by pixel, all at the size of the first.
    ''' </summary>
    Private Function MergePics(ByVal Source As String, ByVal Count As Long) As Bitmap
        Dim Merged As Bitmap = LoadPic(Source & "1")
        Dim Sum(Merged.Width * Merged.Height * 4 - 1) As Integer
        For i As Integer = 1 To Count
            Dim P() As Byte = Pixels(If(i = 1, Merged, New Bitmap(LoadPic(Source & i.ToString), Merged.Width, Merged.Height)))
            For k As Integer = 0 To P.Length - 1
                Sum(k) += P(k)
            Next
        Next
        Dim Avg(Sum.Length - 1) As Byte
        For k As Integer = 0 To Sum.Length - 1
            Avg(k) = Sum(k) \ Count
        Next
        SetPixels(Merged, Avg)
        Return Merged
    End Function

    ''' <summary>
    ''' Stretches each colour channel so its darkest value becomes 0 and its brightest 255.
    ''' </summary>
    Private Sub StretchLevels(ByVal Pic As Bitmap)
        Dim P() As Byte = Pixels(Pic)
        Dim Lo() As Integer = {255, 255, 255}
        Dim Hi() As Integer = {0, 0, 0}
        For i As Integer = 0 To P.Length - 1
            If i Mod 4 < 3 Then Lo(i Mod 4) = Math.Min(Lo(i Mod 4), P(i)) : Hi(i Mod 4) = Math.Max(Hi(i Mod 4), P(i))
        Next
        For i As Integer = 0 To P.Length - 1
            Dim k As Integer = i Mod 4
            If k < 3 AndAlso Hi(k) > Lo(k) Then P(i) = (CInt(P(i)) - Lo(k)) * 255 \ (Hi(k) - Lo(k))
        Next
        SetPixels(Pic, P)
    End Sub

End Module
