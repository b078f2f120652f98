' Stand-in for the USB camera and its library (vjUSB), not the real thing. The camera is attached
' while the folder named by VJ_CAMERA_CARD exists; that folder is its memory card, so camera path
' "A/x/y" is file <card>/x/y. VJ_CAMERA_SERIAL gives the serial (default STANDIN-0001). Pictures,
' recordings (encoded with ffmpeg from PATH) and live views are drawn from the session's state.
Imports System.Diagnostics
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions

Namespace vjUSB.CHDKPTP
    ''' <summary>An attached camera: its card folder and serial.</summary>
    Public Class CHDKPTPDevice
        Friend ReadOnly Card, Serial As String
        Friend Sub New(card As String, serial As String)
            Me.Card = card : Me.Serial = serial
        End Sub
    End Class
End Namespace

Namespace vjUSB.CHDKPTPRemote
    Public Enum CamModel : Powershot_G16 = 16 : Powershot_S90 = 90 : End Enum

    Public Class cProp
        Public Serial As String
        Public mCam As CamModel = CamModel.Powershot_G16
        Public Dses As Long = cSession.Dseses.Healthy_Limited
        Public LD As Date
        Public Is27MP, hasDeepLook As Boolean
    End Class

    Public Class cSession
        Public Enum ShootingMode : modAuto : modProgram : modManual : modTv : modAv : Modus3DHR : End Enum
        Public Enum FocusMode : Auto : Manual : [Set] : End Enum
        Public Enum Resolutions : Max : Large : Big : Medium : Small : RAW : End Enum
        Public Enum Cams : G10 : G16 : G9X : G7X2 : S3IS : Powershot_A430 : Powershot_A4300 : Powershot_A450 : Powershot_S100 : Powershot_S2_IS : Powershot_S3_IS : Powershot_S5_IS : End Enum
        Public Enum Dseses As Long : Healthy_Limited = -2 : End Enum

        Private Const DispW = 480, DispH = 295, ZoomSteps = 32, Fps = 10
        ' Picture sizes by Resolutions value (RAW writes a Max-size JPG plus a TIFF-format .DNG).
        Private Shared ReadOnly ResW() As Integer = {2400, 2100, 1800, 1600, 640, 2400}
        Private Shared ReadOnly ResH() As Integer = {1800, 1400, 1200, 1200, 480, 1800}
        Private ReadOnly dev As CHDKPTP.CHDKPTPDevice, gate As New Object
        Private isOn, afLock, wbDone, showInfo As Boolean
        Private zoomPos, focus As Integer
        Private curMode As ShootingMode, afMode As FocusMode
        Private ae As Double?, recStart As Date?, live As Bitmap, lastKey As String = ""

        Public ReadOnly Property CamProp As New cProp
        Public ReadOnly Property CamType As Cams = Cams.G16
        Public Property TV As String = "1/15"
        Public Property AV As String = "8.0"
        Public Property ISO As String = "100"
        Public Property Resolution As Resolutions
        Public Property Mode As Integer
        Public Property CommunicationDelay As Integer
        Public Property VJSize As Integer
        Public Property DummyCapOnZoom As Boolean
        Public Property UpdatePreviewToSettings As Boolean

        Public Sub New(device As CHDKPTP.CHDKPTPDevice)
            dev = device : CamProp.Serial = device.Serial : focus = IdealFocus()
        End Sub

        ''' <summary>Empty without the card folder, one device with it.</summary>
        Public Shared Function ListDevices(Optional all As Boolean = False) As List(Of CHDKPTP.CHDKPTPDevice)
            Dim list As New List(Of CHDKPTP.CHDKPTPDevice), card = Environment.GetEnvironmentVariable("VJ_CAMERA_CARD")
            If Not String.IsNullOrEmpty(card) AndAlso Directory.Exists(card) Then list.Add(New CHDKPTP.CHDKPTPDevice(
                Path.GetFullPath(card).TrimEnd("/"c, "\"c), If(Environment.GetEnvironmentVariable("VJ_CAMERA_SERIAL"), "STANDIN-0001")))
            Return list
        End Function

        Public ReadOnly Property Connected As Boolean
            Get
                Return isOn
            End Get
        End Property

        Public Sub Connect()
            If Not Directory.Exists(dev.Card) Then Throw New IOException("No camera: card folder " & dev.Card & " is missing")
            isOn = True
        End Sub

        Public Sub Disconnect()
            isOn = False : recStart = Nothing
        End Sub

        ''' <summary>Every camera call starts here. The first call to find the card gone raises UsbErrorEvent.</summary>
        Private Sub Check()
            If Directory.Exists(dev.Card) Then
                If isOn Then Return
                Throw New IOException("Camera is not connected")
            End If
            Dim was = isOn, msg = "Camera removed: " & dev.Card & " is gone"
            Disconnect()
            If was Then
                Try
                    Global.LibUsbDotNet.UsbDevice.RaiseUsbError(Me, New Global.LibUsbDotNet.UsbError(msg))
                Catch ex As Exception
                    Throw New IOException(msg & " (and the UsbErrorEvent handler failed)", ex)
                End Try
            End If
            Throw New IOException(msg)
        End Sub

        Private Function CardPath(camPath As String) As String
            Check()
            Dim rel = Regex.Replace(If(camPath, "").Trim().Replace("\", "/"), "^A(/|$)", "", RegexOptions.IgnoreCase)
            Return Path.Combine(dev.Card, rel.Replace("/"c, Path.DirectorySeparatorChar))
        End Function

        ' ---- card files ----
        Public Function ListDir(camPath As String) As List(Of String)
            Dim root = CardPath(camPath)
            If Not Directory.Exists(root) Then Return New List(Of String)
            Return Directory.GetFiles(root, "*", SearchOption.AllDirectories).Select(
                Function(f) "A/" & f.Substring(dev.Card.Length + 1).Replace("\", "/")).OrderBy(Function(f) f, StringComparer.Ordinal).ToList()
        End Function

        Public Sub DownloadAndDelete(camPath As String, localFile As String, Optional overwrite As Boolean = True)
            Dim src = CardPath(camPath)
            File.Copy(src, localFile, overwrite) : File.Delete(src)
        End Sub

        Public Function DownloadFile(camPath As String) As Byte()
            Return File.ReadAllBytes(CardPath(camPath))
        End Function

        Public Sub UploadFile(camPath As String, data As Byte())
            Dim dst = CardPath(camPath)
            Directory.CreateDirectory(Path.GetDirectoryName(dst)) : File.WriteAllBytes(dst, data)
        End Sub

        Public Sub DeleteAll()
            Dim dcim = CardPath("A/DCIM")
            If Directory.Exists(dcim) Then Directory.Delete(dcim, True)
            Directory.CreateDirectory(dcim)
        End Sub

        ''' <summary>Next free number in DCIM/100VJCAM, e.g. .../IMG_0003.JPG.</summary>
        Private Function NextFile(prefix As String, ext As String) As String
            Dim dir = Directory.CreateDirectory(Path.Combine(CardPath("A/DCIM"), "100VJCAM")).FullName
            Dim n = Directory.GetFiles(dir).Select(Function(f) Regex.Match(Path.GetFileName(f), "^[A-Z]{3}_(\d{4})\.")).
                Where(Function(m) m.Success).Select(Function(m) CInt(m.Groups(1).Value)).DefaultIfEmpty(0).Max() + 1
            Return Path.Combine(dir, prefix & n.ToString("0000") & ext)
        End Function

        ' ---- settings ----
        Public Function getZoomSteps() As Integer
            Return ZoomSteps
        End Function
        Public Function getTVSteps() As List(Of String)
            Return "15 8 4 2 1 1/2 1/4 1/8 1/15 1/30 1/60 1/125 1/250 1/500 1/1000".Split(" "c).ToList()
        End Function
        Public Function getAVSteps() As List(Of String)
            Return "2.8 3.5 4.0 5.6 8.0 11.0".Split(" "c).ToList()
        End Function
        Public Function getISOSteps() As List(Of String)
            Return "40 80 100 200 400 800 1600".Split(" "c).ToList()
        End Function

        Public Property Zoom(Optional wait As Boolean = True) As Integer
            Get
                Return zoomPos
            End Get
            Set(value As Integer)
                Check() : zoomPos = Math.Max(0, Math.Min(ZoomSteps - 1, value))
            End Set
        End Property

        Public Sub setMode(newMode As ShootingMode)
            Check() : curMode = newMode
        End Sub
        Public Sub SetFocusMode(newMode As FocusMode)
            Check() : afMode = newMode
        End Sub
        Public Sub SetFocus(value As Integer)
            Check() : focus = value
        End Sub
        Public Sub EvalWB()
            Check() : wbDone = True
        End Sub
        Public Sub WaitForIdle()
            SyncLock gate
                Check()
            End SyncLock
        End Sub

        Private Function IdealFocus() As Integer
            Return 250 + 75 * zoomPos
        End Function
        Private Sub AutoFocus()
            If afMode = FocusMode.Auto AndAlso Not afLock Then focus = IdealFocus()
        End Sub

        ' ---- pictures ----
        Public Sub shoot(Optional count As Integer = 1)
            Check()
            SyncLock gate
                For i = 1 To count
                    AutoFocus()
                    Dim jpg = NextFile("IMG_", ".JPG")
                    Using bmp = Render(ResW(Resolution), ResH(Resolution), 0, Path.GetFileName(jpg))
                        Save(bmp, jpg, ImageFormat.Jpeg)
                        If Resolution = Resolutions.RAW Then Save(bmp, Path.ChangeExtension(jpg, ".DNG"), ImageFormat.Tiff)
                    End Using
                Next
            End SyncLock
        End Sub

        Private Shared Sub Save(bmp As Bitmap, file As String, format As ImageFormat)
            Using fs As New FileStream(file, FileMode.Create)
                bmp.Save(fs, format)
            End Using
        End Sub

        ''' <summary>Brightness 0..1 from Tv, Av and ISO (auto modes meter to 0.75), unless exposure is locked.</summary>
        Private Function Brightness() As Double
            If ae.HasValue Then Return ae.Value
            If curMode < ShootingMode.modManual OrElse curMode = ShootingMode.Modus3DHR Then Return 0.75
            Dim t = If(TV, "").Split("/"c), secs = If(t.Length = 2, Val(t(0)) / Math.Max(1, Val(t(1))), Val(t(0)))
            Dim ev = secs * Val(ISO) / Math.Max(1, Val(AV)) ^ 2 / (100 / 15 / 64)
            Return Math.Max(0.15, Math.Min(1, 0.75 + 0.12 * Math.Log(Math.Max(ev, 0.0001), 2)))
        End Function

        ''' <summary>A gold star on a gradient: size from zoom, outline blur from focus error, turned by angle, values printed.</summary>
        Private Function Render(w As Integer, h As Integer, angle As Single, label As String) As Bitmap
            Dim bmp As New Bitmap(w, h), k = Brightness() * 255, tint = If(wbDone, 0, 30)
            Dim shade = Function(f As Double) Color.FromArgb(CInt(Math.Min(255, f * k + tint)), CInt(f * k), CInt(Math.Max(0, f * k - tint)))
            Dim r = Math.Min(w, h) * (0.1 + 0.35 * zoomPos / (ZoomSteps - 1))
            Dim pts = Enumerable.Range(0, 10).Select(Function(i) New PointF(
                CSng(w / 2 + r * If(i Mod 2 = 0, 1, 0.45) * Math.Cos((angle + i * 36 - 90) * Math.PI / 180)),
                CSng(h / 2 + r * If(i Mod 2 = 0, 1, 0.45) * Math.Sin((angle + i * 36 - 90) * Math.PI / 180)))).ToArray()
            Using g = Graphics.FromImage(bmp), bg As New LinearGradientBrush(New Rectangle(0, 0, w, h), shade(1), shade(0.4), 90.0F),
                  pen As New Pen(Color.DarkGoldenrod, CSng((1 + Math.Min(30, Math.Abs(focus - IdealFocus()) / 25)) * h / 480)),
                  font As New Font(FontFamily.GenericSansSerif, h / 24.0F, GraphicsUnit.Pixel)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.FillRectangle(bg, 0, 0, w, h)
                g.FillPolygon(Brushes.Gold, pts) : g.DrawPolygon(pen, pts)
                g.DrawString(String.Format("{0}  Zoom {1}  Focus {2}  Tv {3}  Av {4}  ISO {5}", label, zoomPos, focus, TV, AV, ISO), font, Brushes.White, 4, 4)
            End Using
            Return bmp
        End Function

        ' ---- live view ----
        Private Function Angle() As Single
            Return If(recStart.HasValue, CSng((Date.Now - recStart.Value).TotalSeconds * 360 / 12), 0.0F)
        End Function

        Public Sub GetDisplayDimensions(ByRef width As Integer, ByRef height As Integer)
            Check() : width = DispW : height = DispH
        End Sub

        ''' <summary>Fetches a fresh live frame; the next GetLiveImage(New) hands it out.</summary>
        Public Sub GetLiveData(flags As Integer)
            Check()
            If live IsNot Nothing Then live.Dispose()
            live = Render(DispW, DispH, Angle(), If(recStart.HasValue, "REC", "LIVE"))
        End Sub

        ''' <summary>Draws the live frame into bmp, or returns a new bitmap when bmp is Nothing.</summary>
        Public Function GetLiveImageNew(bmp As Bitmap) As Bitmap
            If live Is Nothing Then GetLiveData(0) Else Check()
            Dim frame = live : live = Nothing
            If bmp Is Nothing Then Return frame
            Using f = frame, g = Graphics.FromImage(bmp)
                g.DrawImage(frame, 0, 0, bmp.Width, bmp.Height)
            End Using
            Return bmp
        End Function

        Public Function GetLiveImage(bmp As Bitmap) As Bitmap
            Return GetLiveImageNew(bmp)
        End Function

        ''' <summary>Mode, focus mode, recording and last key as a status line (toggled by the 'display' key).</summary>
        Public Function GetLiveOverlayNew(bmp As Bitmap) As Bitmap
            Check()
            If bmp Is Nothing Then bmp = New Bitmap(DispW, DispH)
            If Not showInfo Then Return bmp
            Using g = Graphics.FromImage(bmp), font As New Font(FontFamily.GenericSansSerif, 14, GraphicsUnit.Pixel)
                g.DrawString(String.Format("{0} {1} AF{2} AE{3} {4} {5}", curMode, afMode, If(afLock, "L", ""), If(ae.HasValue, "L", ""),
                    If(recStart.HasValue, "REC", ""), lastKey), font, Brushes.Yellow, 4, bmp.Height - 20)
            End Using
            Return bmp
        End Function

        ' ---- recording ----
        ''' <summary>Writes DCIM/100VJCAM/MVI_NNNN.MOV: 10 fps 640x480 MJPEG frames of the turning star, at least 1 s.</summary>
        Private Sub StopRecording()
            SyncLock gate
                Dim frames = CInt(Math.Ceiling(Math.Max(1, (Date.Now - recStart.Value).TotalSeconds) * Fps))
                recStart = Nothing
                Dim target = NextFile("MVI_", ".MOV"), tmp = Path.Combine(Path.GetTempPath(), "vjcam-" & Guid.NewGuid().ToString("N") & ".MOV")
                Dim psi As New ProcessStartInfo("ffmpeg", String.Format(
                    "-y -loglevel error -f image2pipe -framerate {0} -c:v mjpeg -i - -c:v mjpeg -q:v 3 ""{1}""", Fps, tmp)) With
                    {.UseShellExecute = False, .RedirectStandardInput = True}
                Using p = Process.Start(psi), ms As New MemoryStream()
                    For i = 0 To frames - 1
                        Using bmp = Render(640, 480, i * 30.0F / Fps, "MVI " & (i / Fps).ToString("0.0") & " s")
                            ms.SetLength(0) : bmp.Save(ms, ImageFormat.Jpeg) : ms.WriteTo(p.StandardInput.BaseStream)
                        End Using
                    Next
                    p.StandardInput.Close() : p.WaitForExit()
                    If p.ExitCode <> 0 OrElse Not File.Exists(tmp) Then Throw New IOException("ffmpeg could not encode the recording")
                End Using
                File.Copy(tmp, target) : File.Delete(tmp)
            End SyncLock
        End Sub

        ' ---- scripts ----
        ''' <summary>Answers the script calls it knows (a regex over the text, not Lua); the rest give "".</summary>
        Public Function ExecuteScript(script As String, Optional wait As Boolean = False) As String
            Check()
            Dim result = ""
            For Each m As Match In Regex.Matches(If(script, ""), "([A-Za-z_][\w.]*)\s*(?:\(([^()]*)\)|'([^']*)')")
                Dim fn = m.Groups(1).Value.ToLowerInvariant(), arg = (m.Groups(2).Value & m.Groups(3).Value).Trim().Trim("'"c, """"c)
                Select Case fn
                    Case "get_focus" : result = focus.ToString()
                    Case "set_focus" : focus = CInt(Val(arg))
                    Case "shoot_half" : AutoFocus()
                    Case "press", "click", "release" : Button(fn, arg.ToLowerInvariant())
                    Case "set_aflock" : afLock = Val(arg) <> 0
                    Case "set_aelock" : ae = If(Val(arg) <> 0, Brightness(), New Double?)
                    Case "os.listdir" : result = String.Join(",", Directory.GetFileSystemEntries(CardPath(arg)).Select(Function(f) Path.GetFileName(f)))
                    Case "os.remove" : File.Delete(CardPath(arg))
                    Case "shut_down" : Disconnect()
                    Case "post_levent_to_ui" : If arg = "PressPowerButton" Then Disconnect()
                    Case "set" : If arg.ToUpperInvariant() = "AUTO" Then curMode = ShootingMode.modAuto ' capmode.set('AUTO')
                End Select
                If Not isOn Then Exit For
            Next
            Return result
        End Function

        Private Sub Button(verb As String, key As String)
            If verb = "release" AndAlso key <> "shoot_full" AndAlso key <> "video" Then Return
            Select Case key
                Case "shoot_half" : AutoFocus()
                Case "shoot_full", "video"
                    If recStart.HasValue Then
                        If verb = "click" Then StopRecording()
                    ElseIf curMode = ShootingMode.Modus3DHR Then
                        If verb = "press" Then recStart = Date.Now
                    ElseIf key = "shoot_full" AndAlso verb <> "release" Then
                        shoot(1)
                    End If
                Case "zoom_in" : Zoom = zoomPos + 1
                Case "zoom_out" : Zoom = zoomPos - 1
                Case "display" : showInfo = Not showInfo
                Case Else : lastKey = key
            End Select
        End Sub
    End Class

    Public Class cSessionMN
        Inherits cSession

        Public Sub New(device As CHDKPTP.CHDKPTPDevice)
            MyBase.New(device)
        End Sub

        ''' <summary>The program calls the Zoom setter by its accessor name.</summary>
        Public Shadows Sub set_Zoom(wait As Boolean, value As Integer)
            Zoom(wait) = value
        End Sub
    End Class
End Namespace
