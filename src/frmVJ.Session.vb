Option Compare Text

Imports System.Text
Imports System.Threading
Imports System.Security.Cryptography
Imports vjUSB.CHDKPTPRemote.cSession
Imports vjUSB.CHDKPTPRemote
Imports System.IO.Ports
Imports System.Threading.Thread
Imports vjUSB.CHDKPTP
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports vjUSB.CHDKPTPRemote.cProp
Imports VJControl.INIAccess
Imports VJAuto


Partial Public Class frmVJ
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Connects to the first USB camera found, checks its serial against a list of entries to set
    ''' capability flags and a status code, then fills the form's controls and runs a timer-driven
    ''' live preview that also drives 3D capture. InitSession creates the Session, clears the
    ''' camera, then calls IsValidSRNO. IsValidSRNO gathers entries from a built-in list, from GetA
    ''' (a file on the camera), from GetTKey (the INI files) and from GetSrNoList. On success
    ''' InitSession enables tmrPreview, whose ticks call pvGetImage and use Mode3D and a static
    ''' TickCounter to run a 250-frame sequence or a countdown capture. All of these share Session,
    ''' Live_Image, Mode3D and the display dimensions.
    ''' </summary>
    Private Function IsValidSRNO()
        On Error Resume Next
        Dim AXcTxt As String = Pat + "Act.txt"
        Dim AXpsw As String = ""
        Dim trimstr As String
        Dim LDuse As String = "20200101"
        Dim Duse As String = "02"
        Dim MiscUse As String = "0000"
        Dim i, iStart, iLoc As Long
        Dim TablValues() As String


        Session.CamProp.LD = maXXd
        Session.CamProp.Is27MP = False
        Session.CamProp.hasDeepLook = False
        Session.CamProp.Dses = 5
        ' trimstr is the MD5 hex of the serial between a fixed prefix and suffix; it is the key
        ' searched for in the entry list, and the search is case-insensitive.
        trimstr = ByteArrayToString(New Security.Cryptography.MD5CryptoServiceProvider().ComputeHash(System.Text.Encoding.ASCII.GetBytes("galneza-" + Session.CamProp.Serial + "JS3360")))
        ' A failed check only sets a status message; validation still goes on.
        If CheckEncryption(False) = False Then
            SetStatus("Decryption Module Failed - Upgrade Windows to Windows 10 or 11")
        End If
        Dim Apsw As String = GetA()

        Dim ListSRNO As String = GetSrNoList()
        Dim Tkey As String = GetTKey()

        AXpsw = "CA1D04D27FFD4391D9A144332A12736B|20201210|02|0000"
        AXpsw += ",03859B3CF9FBBE49E1897DBAB105D9E4|20210606|02|0000"
        AXpsw += ",25F75D4DABEBE61FDFFF6255FDA14A6B|20230202|02|00DL"
        AXpsw += ",2E13940E36E278BCEC6C7D5DABE1DFE0|20210909|02|0000"
        AXpsw += ",3D3643AAC6E1DB2FB3A563DCE2233054|20220909|02|00DL"
        AXpsw += "," & ""
        AXpsw += "," & Apsw
        AXpsw += "," & Tkey
        AXpsw += "," & ListSRNO
        AXpsw += ","

        Dim STXpsw As String = ""
        Dim FoundStr As String
        ' For each match, up to 100 characters are copied from the match and cut at the first
        ' comma to give one whole entry, which is appended to STXpsw with a leading comma. AXpsw
        ' is advanced 10 characters past the match so that the same match is not found again.
        iStart = InStr(AXpsw, trimstr, vbTextCompare)
        While iStart <> 0
            FoundStr = Mid(AXpsw, iStart, 100)
            AXpsw = Mid(AXpsw, iStart + 10)
            iStart = InStr(FoundStr, ",", vbTextCompare)
            FoundStr = FoundStr.Substring(0, iStart - 1)
            STXpsw += "," & FoundStr

            iStart = InStr(AXpsw, trimstr, vbTextCompare)
        End While

        iLoc = -1
        TablValues = Split(STXpsw, ",", -1, vbTextCompare)
        Dim validstr As String
        Dim TmpDte As Long = -1
        Dim LDVal As Long = 0

        AXpsw = TablValues(0)
        ' Keeps the entry with the largest yyyymmdd value; ties keep the earlier one. For example,
        ' if the key matches entries with codes 20210909|02|0000 and 20220909|02|00DL, the second
        ' wins and MiscUse becomes "00DL".
        For i = 0 To UBound(TablValues)
            validstr = ""
            validstr = Split(TablValues(i), "|", -1, vbTextCompare)(1)
            If Val(validstr) > LDVal Then
                LDVal = validstr
                TmpDte = i
                MiscUse = Split(TablValues(i), "|", -1, vbTextCompare)(3)
                LDuse = validstr
                Duse = Split(TablValues(i), "|", -1, vbTextCompare)(2)
                AXpsw = Split(TablValues(i), "|", -1, vbTextCompare)(0)

            End If
        Next

        ' AXpsw holds the winning entry's hash and stays empty if nothing matched; with Option
        ' Compare Text this equality ignores case.
        If AXpsw = trimstr Then


            ' Clears stale CSN and Remarks values from both INI files before they may be rewritten
            ' below.
            INIDelete(IniFile, "General", "CSN")
            INIDelete(AXcTxt, "General", "CSN")
            INIDelete(IniFile, "General", "Remarks")
            INIDelete(AXcTxt, "General", "Remarks")
            If LastRun < maXXdeepLook Then
                isDeepLook = True
                Session.CamProp.hasDeepLook = True
            End If

            Dim MaXXdHealthy As DateTime
            MaXXdHealthy = MaXXdHealthyAll
            ' LDuse is yyyymmdd, split into a 4-digit year, a 2-digit month and a 2-digit day.
            Session.CamProp.LD = DateSerial(Val(Mid(LDuse, 1, 4)), Val(Mid(LDuse, 5, 2)), Val(Mid(LDuse, 7, 2)))

            ' The entry's code takes effect only once LastRun is past the entry's date; before
            ' that the status stays Healthy_Limited. Duse is a string and is converted when
            ' assigned to Dses.
            If LastRun > Session.CamProp.LD Then
                Session.CamProp.Dses = Duse

                INIWrite(IniFile, "General", "CSN", Session.CamProp.Serial)
                INIWrite(AXcTxt, "General", "CSN", Session.CamProp.Serial)
                INIWrite(AXcTxt, "General", "Remarks", "ERR : " + Duse + "VJ Not Found - Check USB Connection")
            Else
                Session.CamProp.Dses = cSession.Dseses.Healthy_Limited

            End If

            ' The misc field carries flags: "DL" turns on DeepLook and "27" marks the camera as
            ' 27MP, on both the session and the form.
            If MiscUse.Contains("DL") Then
                Session.CamProp.hasDeepLook = True
                isDeepLook = True
            End If

            If MiscUse.Contains("27") Then
                Session.CamProp.Is27MP = True
                is27MP = True
            End If

            ' Codes 0 and 2 disconnect, log a remark, copy the serial to the clipboard and fail.
            ' Codes 1 and 4 only warn, and code 1 also relabels the focus checkbox.
            ' Healthy_Limited and 3 pass silently.
            Select Case Session.CamProp.Dses
                Case cSession.Dseses.Healthy_Limited

                Case 0
                    SetStatus("Warning : Camera Self Check Reports Code " + Duse)
                    Session.Disconnect()
                    INIWrite(AXcTxt, "General", "Remarks", "ERR : " + Duse + "Corrupted Response From Camera - Check USB Connection")
                    MsgBox("ERR : " + Duse + "Corrupted Response from Camera - Check Connection And Try again " + vbCrLf + "If Connection Fails again - Call Galneza")

                    Clipboard.SetText(Session.CamProp.Serial)
                    Return False

                Case 4
                    SetStatus("Warning : Camera Self Check Reports Code " + Duse)
                Case 2
                    SetStatus("Warning : Camera Self Check Reports Code " + Duse)
                    Session.Disconnect()
                    INIWrite(AXcTxt, "General", "Remarks", "ERR : " + Duse + "Corrupted Response From Camera - Check USB Connection")
                    MsgBox("ERR : " + Duse + "Corrupted Response from Camera - Check Connection And Try again " + vbCrLf + "If Connection Fails again - Call Galneza")

                    Clipboard.SetText(Session.CamProp.Serial)
                    Return False
                Case 1

                    MsgBox("Warning : Camera Self Check Reports Code " + Duse)
                    SetStatus("Warning : Camera Self Check Reports Code " + Duse)
                    chkLockFocus.Text = "Focus-"
                Case 3

            End Select

            ' InStr returns a position, so any nonzero value counts as True.
            If InStr(AXpsw, "5F9757D7673D140764DA04842552E5EB", vbTextCompare) Then
                NoRotate = True
            Else
                NoRotate = False
            End If

            Return True
        End If

        ' Reached only when no entry matched the key; the serial and a remark are recorded for
        ' later reference.
        INIWrite(IniFile, "General", "CSN", Session.CamProp.Serial)
        INIWrite(AXcTxt, "General", "CSN", Session.CamProp.Serial)
        INIWrite(AXcTxt, "General", "Remarks", "Invalid Cam Capabilities")

        Return False

    End Function

    ''' <summary>
    ''' Removes every "Check" in the text, case-insensitively, and uploads the rest as A/A.TXT on
    ''' the camera, which GetA reads back. If the camera was not connected, it connects only for the
    ''' upload, then rebuilds the whole session through InitSession and reloads the last-used
    ''' profile.
    ''' </summary>
    Private Sub UpdateATXT(UpdTXT As String)
        On Error Resume Next

        Dim WAScon As Boolean = Session.Connected
        UpdTXT = Replace(UpdTXT, "Check", "", 1, -1, vbTextCompare)

        Dim Ndat As Byte() = System.Text.Encoding.UTF8.GetBytes(UpdTXT)
        If WAScon = False Then
            Session.Connect()
        End If
        Session.UploadFile("A/A.TXT", Ndat)
        If WAScon = False Then
            Session.Disconnect()
            InitSession()
            LoadSettings("Profile-LastUsed")
            SetStatus("")
            WaitALittle(2, -1)
        End If

    End Sub
    ''' <summary>
    ''' Returns the built-in entries, followed by the decrypted contents of A/A.TXT when that file
    ''' exists on the camera.
    ''' </summary>
    Private Function GetA() As String
        On Error Resume Next
        Dim Rt As String
        Rt = "BECEFCF270E3022FE0CEA1DA8CB6733E|20201210|02|0000"
        Rt += ",03859B3CF9FBBE49E1897DBAB105D9E4|20201210|02|0000"
        Rt += "BB6F2D46DF9AE1D3682E7927153656E6|20221212|01|0000"


        Dim Adat As String
        Dim AXsCred As String = "<CREDENTIAL-PLACEHOLDER>"
        ' Lists the camera's A/ folder by running a script on the camera; if A.TXT is absent, only
        ' the built-in entries are returned.
        Dim afl As String = Session.ExecuteScript("return os.listdir('A/');", False)
        If InStr(afl, "A.TXT", vbTextCompare) = 0 Then
            Return Rt
        End If

        Adat = System.Text.Encoding.UTF8.GetString(Session.DownloadFile("A/A.TXT"))
        ' Strips the "Check" prefix that tmrPreview_Tick passes along, in case the file still
        ' carries it.
        If Adat.StartsWith("Check") Then
            Adat = Adat.Replace("Check", "")
        End If
        Rt += "," + AESDECtxt(Adat, "")

        Return Rt

    End Function
    ''' <summary>
    ''' Decrypts the TKey value from the main INI file and from Act.txt and joins them with no
    ''' separator between them.
    ''' </summary>
    Private Function GetTKey() As String
        On Error Resume Next

        Dim templine As String

        Dim AXcTxt As String = Pat + "Act.txt"
        templine = AESDECtxt(INIAccess.INIRead(IniFile, "General", "TKey", "", True), "")

        templine += AESDECtxt(INIAccess.INIRead(AXcTxt, "General", "TKey", "", True), "")

        Return templine
    End Function
    Private Sub InitSession()

        On Error Resume Next

        Mode3D = 0

        Dim wClient As New System.Net.WebClient
        ' Any download failure is ignored because of On Error Resume Next.
        wClient.DownloadFile("http://almevik.info/vjcontrol.act", "vjcontrol.bct")

        Connected_Device = Nothing
        ' Takes the first listed device. If the list is empty, the index error is skipped,
        ' Connected_Device stays Nothing and the next check exits.
        Connected_Device = cSession.ListDevices(True)(0)


        If Connected_Device Is Nothing Then
            Exit Sub
        End If

        SetStatus("Trying To Connect...")
        Session = New cSessionMN(Connected_Device)
        WaitALittle(1, -1)
        Text = INIAccess.Settings.AppName + " -  Ver : " + My.Application.Info.Version.ToString

        Session.CommunicationDelay = CommunicationDelay

        Session.Connect()

        Session.VJSize = VJSize

        SetStatus("Trying To Cleanup")
        ' The camera is cleaned up before the capability checks, so this happens even if
        ' validation then fails.
        Session.DeleteAll()
        ' When MDated reports true, setup stops with preview and capture disabled, before the
        ' serial is checked.
        If MDated(LastRun) = True Then
            MsgBox("INVALID SUPPORT FILES FOUND " + vbCrLf + vbCr + " Either Files are Corrupted or a Recent Windows Update Installed Incompatible Files" + vbCrLf + vbCrLf + "TRY INSTALLING THE LATEST UPDATE FROM http://galneza.co.in" + vbCrLf + vbCrLf + "if that fails - Contact Galneza - it may be a Hardware Issue", 0 + 0, "Invalid Windows Support Files Found")
            picPreview.Visible = False
            cmdCapture.Enabled = False
            cmdCapture3D.Enabled = False
            Exit Sub
        End If

        If IsValidSRNO() = False Then
            Session.Disconnect()
            MsgBox("Invalid Cam Capabilities - The Camera does not Respond to Software Command" + vbCrLf + "It Can Either be a Driver Issue or Hardware Issue - PLS CHECK WITH LATEST UPDATE FROM http://galneza.co.in", 0 + 0, "VirtuaJewel Does not Respond to Commands")
            ' Setting cmbTray to "srno" is what tmrPreview_Tick checks before picking up clipboard
            ' text that begins with "Check".
            cmbTray.Text = "srno"
            Clipboard.SetText(txtScript.Text)
            picPreview.Visible = False
            cmdCapture.Enabled = False
            cmdCapture3D.Enabled = False
            Exit Sub
        End If

        picPreview.Visible = True
        cmdCapture.Enabled = True
        cmdCapture3D.Enabled = True

        SetStatus(INIAccess.Settings.AppName + " found. Initializing...")
        WaitALittle(1, -1)

        Session.Mode = 1
        WaitALittle(1, -1)

        ' Cameras with mCam 430 are set to ISO 40.
        If Session.CamProp.mCam = 430 Then
            Session.ISO = "40"
            WaitALittle(1, -1)
        End If


        WaitALittle(1, -1)

        SetStatus("")

        ' Preview interval comes from the INI file, 200 ms by default.
        tmrPreview.Interval = INIAccess.INIRead(IniFile, "General", "PreviewFreq", 200, True)


        tmrPreview.Enabled = True


        SetStatus("Getting Parameters...")
        ' Zoom slider maximum is the zoom step count minus one, but never below 10.
        scrlZoom.Max = Session.getZoomSteps - 1
        If scrlZoom.Max < 10 Then scrlZoom.Max = 10

        cmbTv.Items.Clear()
        For Each T In Session.getTVSteps
            cmbTv.Items.Add(T)
        Next
        cmbAV.Items.Clear()
        For Each T In Session.getAVSteps
            cmbAV.Items.Add(T)
        Next

        cmbISO.Items.Clear()
        For Each t In Session.getISOSteps
            cmbISO.Items.Add(t)
        Next

        SetStatus("Getting Parameters...Done !")

        cmbMode.Items.Clear()
        cmbMode.Items.Add("Auto")
        cmbMode.Items.Add("Manual")
        cmbMode.Items.Add("Program")
        cmbMode.Items.Add("Video")
        cmbMode.Items.Add("3DHighRes")
        cmbMode.Items.Add("EDIA")
        cmbMode.Items.Add("360 Degree View")

        ' Up to five DeepLook presets and five 3DHR presets are read; missing ones default to "NA"
        ' and are skipped. The first comma field is shown in the mode list, and the full string is
        ' stored at the same index in DeepLook or v3DHR.
        Dim i As Int64
        For i = 1 To 5
            Dim Momstr As String = ""

            Momstr = INIAccess.INIRead(IniFile, "DeepLook", "DeepLook" & i.ToString, "NA", True)
            If Momstr = "NA" Then

            Else
                Dim fr3() As String = Split(Momstr, ",", -1, vbTextCompare)
                cmbMode.Items.Add("DeepLook - " & i & " : " & fr3(0))
                DeepLook(i) = Momstr
            End If

        Next


        For i = 1 To 5
            Dim Momstr As String = ""

            Momstr = INIAccess.INIRead(IniFile, "3DHR", "3DHR" & i.ToString, "NA", True)
            If Momstr = "NA" Then

            Else
                Dim fr3() As String = Split(Momstr, ",", -1, vbTextCompare)
                cmbMode.Items.Add("3DHR - " & i & " : " & fr3(0))
                v3DHR(i) = Momstr
            End If

        Next


        If Session Is Nothing = False Then Connected = True

        WaitALittle(1, -1)

        cmbProfile.Text = "LastUsed"

        ' Cameras whose serial contains this value are switched to AUTO capture mode by script.
        If InStr(Session.CamProp.Serial, "6E0F5CC5F09B4F8882612129A8B8C05E", vbTextCompare) > 0 Then
            Session.ExecuteScript("capmode=require('capmode').set('AUTO')", False)

        End If

        ' Called with Nothing arguments to run the status label's click logic directly.
        lblStatus_Click(Nothing, Nothing)
    End Sub
    Private Sub setKeepAlive(Optional Enable As Int64 = 0)

        Return

        On Error Resume Next

        If Enable = 0 Then
            tmrKeepAlive.Enabled = False
            Exit Sub
        End If

        Dim KP As Int64 = INIAccess.INIRead(IniFile, "General", "KeepAlive", 30, True)
        If KP <= 0 Then
            tmrKeepAlive.Enabled = False
            Exit Sub
        End If
        tmrKeepAlive.Interval = KP * 1000

        tmrKeepAlive.Enabled = True

    End Sub
    Private Sub EndSession()

        Try

            ' G16 cameras are put back in mode 0 before the serial ports and the session are
            ' closed.
            Select Case Session.CamType



                Case Cams.G16
                    Session.Mode = 0
            End Select
            VJPort2.Unload()
            VJPort2 = Nothing
            VJPort.Disconnect()
            ' Any exception skips the remaining teardown steps and is swallowed, so the fields
            ' after the failing step keep their values.
            WaitALittle(10, -1)
            Session.Disconnect()
            Session = Nothing
            Connected_Device = Nothing
            Connected = False
        Catch
        End Try

    End Sub

    Private Sub pvGetImage()
        If Session Is Nothing Then Return

        ' PreviewMethod -10 is resolved once: S3IS cameras use method 0 and all others use method
        ' 1.
        If PreviewMethod = -10 Then

            If Session.CamType = Cams.S3IS Then
                PreviewMethod = 0
            Else
                PreviewMethod = 1
            End If

        End If

        ' Method -1 fetches a full image once, then only refreshes the overlay into the same
        ' bitmap.
        If PreviewMethod = -1 Then
            Try
                If Live_Image Is Nothing Then
                    Live_Image = Session.GetLiveImageNew(Nothing)
                Else
                    Session.GetLiveOverlayNew(Live_Image)

                End If

            Catch ex As Exception
                SetStatus("could not get live image: " & ex.Message & vbLf & vbLf & ex.StackTrace.ToString)
                Exit Sub
            End Try
            picPreview.Invalidate(New Rectangle(0, 0, Display_Width, Display_Height))

        ElseIf PreviewMethod = 0 Then

            ' Method 0 counts frames in FPS and reuses Live_Image after the first fetch. DoEvents
            ' keeps the form responsive, which can re-enter the timer tick.
            FPS = FPS + 1
            Try
                If Live_Image Is Nothing Then
                    Live_Image = Session.GetLiveImage(Nothing)
                Else
                    Session.GetLiveImage(Live_Image)
                    Application.DoEvents()
                End If
            Catch ex As Exception
                MessageBox.Show("could not get live image: " & ex.Message & vbLf & vbLf & ex.StackTrace.ToString)
                Exit Sub
            End Try

            picPreview.Invalidate(New Rectangle(0, 0, Display_Width, Display_Height))
        ElseIf PreviewMethod = 1 Then


            Try
                ' Method 1 requests live data before each frame. On failure, Live_Image is
                ' replaced by a fresh image, unless the session was closed meanwhile.
                Session.GetLiveData(1)
                If Live_Image Is Nothing Then
                    Live_Image = Session.GetLiveImageNew(Nothing)
                Else
                    Session.GetLiveImageNew(Live_Image)
                End If


                picPreview.Invalidate(New Rectangle(0, 0, Display_Width, Display_Height))
            Catch ex As Exception
                If Session Is Nothing Then Exit Sub
                Live_Image = Session.GetLiveImageNew(Nothing)
            End Try

        End If


    End Sub


    Private Sub EvalWB_Click(sender As Object, e As EventArgs) Handles EvalWB.Click
        If Session Is Nothing Then Return
        Session.EvalWB()
    End Sub

    Private Sub tmrPreview_Tick(sender As Object, e As EventArgs) Handles tmrPreview.Tick
        On Error Resume Next
        ' IsDownloading and TickCounter are static, so they keep their values across ticks.
        ' IsDownloading stops a re-entered tick from running while a frame fetch or capture is in
        ' progress.
        Static IsDownloading As Boolean = False
        Static TickCounter As Int32
        Dim TrimStr As String
        If cmbTray.Text.ToUpper = "SRNO" Then
            TrimStr = Clipboard.GetText()
            If TrimStr.StartsWith("Check") = True Then
                Dim UpdTXT As String = TrimStr
                cmbTray.Text = ""
                cmbTray.Refresh()
                ' Overwriting the clipboard stops the same "Check" text from being processed again
                ' on the next tick.
                Clipboard.SetText("VirtuaJewelUPD")


                UpdateATXT(UpdTXT)

                cmbTray.Text = "Reset-OK"
            End If

        End If

        If picPreview.Visible = False Then Return

        If IsDownloading = True Then
            Return
        End If
        IsDownloading = True
        ' Display size is fetched only while the height is still zero, so normally once per
        ' session.
        If Display_Height = 0 Then
            Session.GetDisplayDimensions(Display_Width, Display_Height)
            WaitALittle(1, -1)
        End If

        ' Mode3D -1 saves one frame per tick as frame<TickCounter>.jpg, resized to a height of
        ' 0.75 times the width (for example 640 gives 480). The button shows the frames remaining,
        ' 250 minus TickCounter.
        If Mode3D = -1 Then
            pvGetImage()

            If TickCounter < 0 Then TickCounter = 1
            cmdCapture3D.Text = 250 - TickCounter
            Dim FrameBitmap As System.Drawing.Image
            FrameBitmap = New Bitmap(Live_Image, Live_Image.Width, Live_Image.Width * 0.75)


            FrameBitmap.Save(Path3D + "\frame" & TickCounter & ".jpg", System.Drawing.Imaging.ImageFormat.Jpeg)
            FrameBitmap.Dispose()

            TickCounter = TickCounter + 1
            ' After the last frame, gen3d.exe is started without waiting for it, with the frame
            ' prefix, a count of 249 and a new .JWL file name. The preview interval is then
            ' restored.
            If TickCounter > 250 Then

                tmrPreview.Interval = INIAccess.INIRead(IniFile, "General", "PreviewFreq", 200, True)

                Mode3D = 0
                cmdCapture3D.Text = "Cap 3D"
                Dim RetNewFileName As String = GetNewFileName(".JWL")
                Shell(Pat + "gen3d.exe " + Chr(34) + Path3D & "\frame" + Chr(34) + " 249 " + Chr(34) + RetNewFileName + Chr(34), AppWinStyle.MinimizedFocus, False)
                panelCapture.Enabled = True

                TickCounter = 0
            End If
        ElseIf Mode3D > 0 Then
            Mode3D -= 1
            cmdCapture3D.Text = Mode3D
            If Mode3D = 1 Then
                cmdCapture3D.Text = "Pls Wait"
                Select Case Session.CamType
                    ' These models capture by clicking 'video', while others use 'shoot_full';
                    ' G10, G16 and G9X also get an extra wait before downloading.
                    Case cSession.Cams.G10, cSession.Cams.G16, cSession.Cams.G9X, cSession.Cams.G7X2
                        Session.ExecuteScript("click 'video' sleep(100) set_aelock(0)", False)

                    Case Else
                        Session.ExecuteScript("click 'shoot_full' set_aelock(0)", False)

                End Select


                SetStatus("Capture Complete - Downloading - Pls Wait")

                Select Case Session.CamType

                    Case cSession.Cams.G10, cSession.Cams.G16, cSession.Cams.G9X
                        WaitALittle(5, -1)

                End Select

                WaitALittle(10, 10)
                Mode3D = 0
                tmrPreview.Interval = INIAccess.INIRead(IniFile, "General", "PreviewFreq", 200, False)

                ' After the capture has been downloaded, the controls are re-enabled and the
                ' current mode is applied again.
                DownloadAll(1, "")

                panelCapture.Enabled = True
                cmdCapture3D.Text = "Cap 3D"
                chkLockFocus.Checked = False
                SetStatus("")
                cmbMode_DropDownClosed(Nothing, Nothing)
            End If

            pvGetImage()
        Else
            pvGetImage()

            picPreview.Refresh()

            ' In normal preview TickCounter counts down; once it drops below -250, about every 50
            ' seconds at a 200 ms interval, 'display' is pressed and the count restarts at -1.
            TickCounter = TickCounter - 1
            If TickCounter < -250 Then
                Session.ExecuteScript("press('display')", False)

                TickCounter = -1
            End If


        End If


        IsDownloading = False
    End Sub

End Class
