' Drives camera capture from the form: the mode drop-down maps the chosen text to a camera
' shooting mode and enables the matching controls, and the capture button takes single, three-shot
' or background-plus-object captures. CaptureDeep runs a focus sweep. It shoots one frame per
' focus step, downloads and renames the frames, and passes them to an external TT command that
' writes a single .tif, which is then added to the thumbnail view. These paths share Session, the
' status line and the destination folder in txtDestination. DisablePanel brackets each capture,
' and setKeepAlive(1) is called before the panel is re-enabled. Option Compare Text makes the "="
' and Select Case string tests below case-insensitive.
Option Compare Text
Imports vjUSB.CHDKPTPRemote
Imports VJControl.INIAccess
Partial Public Class frmVJ
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Every capture path reaches this handler, directly or through cmdCapture_Click on first use,
    ''' so the mode is always pushed to the camera before the first shot. Because of On Error Resume
    ''' Next, a failing step, such as an empty ISO, TV or AV selection, is skipped and the rest
    ''' still runs.
    ''' </summary>
    Private Sub cmbMode_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbMode.DropDownClosed
        On Error Resume Next
        If Session Is Nothing Then
            Exit Sub

        End If

        cmdCapture.Enabled = True
        Dim DL_NUM As Long
        ' An empty selection falls back to "Auto", and so does "Program" when Session.CamType is
        ' 510.
        If cmbMode.SelectedItem = Nothing Then
            cmbMode.SelectedItem = "Auto"
        End If
        If (Session.CamType = 510) And cmbMode.SelectedItem = "Program" Then
            cmbMode.SelectedItem = "Auto"
        End If
        Dim Modus As String = cmbMode.SelectedItem
        ' A DeepLook entry carries its slot number as its 12th character. For "DeepLook - 3",
        ' Mid(...,12,1) gives "3", so DL_NUM = 3, and Mid(Modus,1,12) keeps the whole 12-character
        ' label for the Select Case.
        If Modus.StartsWith("DeepLook") Then

            Modus = Mid(Modus, 1, 12)
            DL_NUM = CLng(Mid(cmbMode.SelectedItem.ToString, 12, 1))

            ' Shows the text after the first comma of the DeepLook entry in the editable box, and
            ' narrows the mode list to make room for it and its save button.
            txtDL.Text = Mid(DeepLook(DL_NUM), InStr(DeepLook(DL_NUM), ",") + 1)
            txtDL.Visible = True
            butSaveDL.Visible = True
            cmbMode.Width = cmbAV.Width / 2 - 10
        Else
            txtDL.Visible = False
            butSaveDL.Visible = False
            cmbMode.Width = cmbAV.Width
        End If
        ' Trims to 8 characters, so "3DHR - 1" stays whole and matches its Case below.
        If Modus.StartsWith("3DHR") Then
            Modus = Mid(Modus, 1, 8)
        End If
        Select Case Modus
            Case "Auto"
                cmdCapture3D.Enabled = False
                cmbTv.Enabled = False
                cmbAV.Enabled = False
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.modAuto) ' = "auto")
                Session.ISO = cmbISO.SelectedItem
                scrlZoom.Enabled = True
            Case "3DHighRes"
                cmdCapture3D.Enabled = True
                cmdCapture3D.Text = "Cap 3D"
                cmdCapture.Enabled = False
                cmbTv.Enabled = False
                cmbAV.Enabled = False
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.Modus3DHR) '"3DHR"
                Session.ISO = cmbISO.SelectedItem
                scrlZoom.Enabled = True
            Case "EDIA"
                cmdCapture3D.Enabled = True
                cmdCapture3D.Text = "Cap 3D"
                cmdCapture.Enabled = False
                cmbTv.Enabled = False
                cmbAV.Enabled = False
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.Modus3DHR) '"3DHR"
                Session.ISO = cmbISO.SelectedItem
                scrlZoom.Enabled = True
            ' These modes use the 3DHR camera mode but leave both capture buttons and the TV and
            ' AV lists enabled, and they send no ISO.
            Case "Video", "360 Degree View", "3DHR - 1", "3DHR - 2", "3DHR - 3", "3DHR - 4", "3DHR - 5"
                cmdCapture3D.Enabled = True
                cmdCapture3D.Text = "Cap 3D"
                cmdCapture.Enabled = True
                cmbTv.Enabled = True
                cmbAV.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.Modus3DHR) '"3DHR"
                scrlZoom.Enabled = True
            ' Video2 disables zoom and does not touch the capture buttons, so they keep whatever
            ' state the code above left them in.
            Case "Video2"
                cmbTv.Enabled = False
                cmbAV.Enabled = False
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.Modus3DHR) '"3DHR"
                Session.ISO = cmbISO.SelectedItem
                scrlZoom.Enabled = False

            Case "aProgram"
                cmdCapture3D.Enabled = False
                cmdCapture3D.Text = "Cap 3D"
                cmbTv.Enabled = False
                cmbAV.Enabled = False
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.modProgram)
                Session.ISO = cmbISO.SelectedItem
                scrlZoom.Enabled = True
            ' Manual, Program and DeepLook entries all run in manual camera mode with ISO, TV and
            ' AV taken from the lists. Only DeepLook enables the second capture button.
            Case "Manual", "Program"
                cmdCapture3D.Enabled = False
                cmdCapture3D.Text = "Cap DL"
                cmbTv.Enabled = True
                cmbAV.Enabled = True
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.modManual) ' = "M"
                Session.ISO = cmbISO.SelectedItem
                Session.TV = cmbTv.SelectedItem
                Session.AV = cmbAV.SelectedItem
                scrlZoom.Enabled = True
            Case "DeepLook - 1", "DeepLook - 2", "DeepLook - 3", "DeepLook - 4", "DeepLook - 5"
                cmdCapture3D.Enabled = True
                cmdCapture3D.Text = "Cap DL"

                cmbTv.Enabled = True
                cmbAV.Enabled = True
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.modManual) ' = "M"
                Session.ISO = cmbISO.SelectedItem
                Session.TV = cmbTv.SelectedItem
                Session.AV = cmbAV.SelectedItem
                scrlZoom.Enabled = True
            Case "TV - Exposure Priority"
                cmdCapture3D.Enabled = False
                cmdCapture3D.Text = "Cap 3D"
                cmbTv.Enabled = True
                cmbAV.Enabled = False
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.modTv) ' = "Tv"
                Session.ISO = cmbISO.SelectedItem
                Session.TV = cmbTv.SelectedItem
                scrlZoom.Enabled = True
            Case "AV - Aperture Priority"
                cmdCapture3D.Enabled = False
                cmdCapture3D.Text = "Cap 3D"
                cmbTv.Enabled = False
                cmbAV.Enabled = True
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.modAv) ' = "Av"
                Session.ISO = cmbISO.SelectedItem
                Session.AV = cmbAV.SelectedItem
                scrlZoom.Enabled = True
            ' Any unlisted label gets program mode. Its TV and AV lists are enabled, but their
            ' values are not sent.
            Case Else
                cmdCapture3D.Enabled = False
                cmdCapture3D.Text = "Cap 3D"
                cmbTv.Enabled = True
                cmbAV.Enabled = True
                cmbISO.Enabled = True
                Session.setMode(vjUSB.CHDKPTPRemote.cSession.ShootingMode.modProgram)
                Session.ISO = cmbISO.SelectedItem
                scrlZoom.Enabled = True
        End Select
        ' Re-runs the resolution handler so resolution settings are applied on top of the new
        ' mode. The live image field is then cleared.
        cmbResolution_DropDownClosed(Nothing, Nothing)
        Live_Image = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when the caller must abandon the capture. That happens when CamProp.Dses
    ''' is 5, after a 5-second wait and a failure message. When Dses is 1 it switches to manual
    ''' focus and flips focus to the opposite extreme, then returns False so the shot proceeds. Any
    ''' other value does nothing.
    ''' </summary>
    Public Function ChkDses() As Boolean
        Dim finished As Boolean
        finished = False

        If Session.CamProp.Dses = 1 Then

            Session.SetFocusMode(cSession.FocusMode.Manual)
            WaitALittle(1, -1)
            Dim FV As Long
            FV = Session.ExecuteScript("return get_focus()", False)
            ' Worked example: a reported focus of 400 is above 350, so focus goes to 10. A focus
            ' of 200 goes to 65000.
            If FV > 350 Then

                Session.SetFocus(10)
            Else
                Session.SetFocus(65000)
            End If
        ElseIf Session.CamProp.Dses = 5 Then
            SetStatus("Capturing ...")
            System.Threading.Thread.Sleep(5000)
            SetStatus("Capture Failed .... No Data Received - Error -n" & _
               "Capture" & vbCrLf & Session.CamProp.Serial.ToString())
            ChkDses = True
            finished = True
        End If
        ChkDses = finished
    End Function

    ''' <summary>
    ''' Set after the first capture click, so the mode handler runs automatically only once per form
    ''' instance.
    ''' </summary>
    Dim ModeApplied As Boolean
    Public Sub cmdCapture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCapture.Click
        On Error Resume Next
        If Session Is Nothing Then
            Exit Sub
        End If
        If Not ModeApplied Then
            cmbMode_DropDownClosed(sender, e)
            ModeApplied = True
        End If
        If ChkDses() Then Exit Sub
        ' EHQ resolution on a 27MP machine shoots a burst of three and downloads all three.
        If cmbResolution.Text.StartsWith("EHQ") And is27MP = True Then
            Dim Images As Long
            Images = 3
            DisablePanel(True)
            SetStatus("Capturing ...")
            Session.shoot(Images)
            SetStatus("Capture Complete.")
            ' Waits after shooting, then blocks until the camera is idle, so the focus read-back
            ' and downloads do not overlap image processing.
            WaitALittle(5, 15)
            Session.WaitForIdle()
            FocusValue.Text = Session.ExecuteScript("return get_focus()", False)
            SetStatus("Downloading ...")
            pvGetImage()
            DownloadAll(Images, "")
            SetStatus("Download Complete !!")
            SetStatus("")
            setKeepAlive(1)
            DisablePanel(False)

        Else
            ' Transparency capture. First a background frame is taken under the backlight level
            ' from the settings, then the object frame under the "a0000" command, and both are
            ' downloaded with DownloadAll(-2).
            If AutoEnhance2.Checked And UseAuto = True Then
                Dim AEval As String
                DisablePanel(True)
                ' The background is reshot unless the lock box is ticked and tmp.msk exists in the
                ' current directory. Dir returns an empty string when the file is missing.
                If Not chkLockTransparency.Checked Or Len(Dir("tmp.msk")) = 0 Then
                    SetStatus("Ready to Capture Pure White Background Image")
                    If chkUseVS.Checked Then
                        ' Example: BLAuto "75" gives Val 75, formatted as "0075", so "e0075" is
                        ' sent. The "e" prefix is used with chkUseVS and "b" without it.
                        AEval = "e" & (Format((Val(INIAccess.Settings.BLAuto)), "0000")) '0000 turns off the shift exp so that can be controlled by normal luminanace send
                        VJPort2.SendCommand(AEval)
                    Else
                        AEval = "b" & (Format((Val(INIAccess.Settings.BLAuto)), "0000")) '0000 turns off the shift exp so that can be controlled by normal luminanace send
                        VJPort2.SendCommand(AEval)

                    End If
                    SetStatus("Ready To Shoot With Transparent BG")
                    Session.shoot(1)
                    WaitALittle(5, 15)
                    Session.WaitForIdle()
                    SetStatus("Capturing")

                    ' Sent before the object frame so it is lit under the "a" setting rather than
                    ' the backlight level.
                    AEval = "a" & ("0000") '0000 turns off the shift exp so that can be controlled by normal luminanace send
                    VJPort2.SendCommand(AEval)
                    pvGetImage()
                End If
                Session.shoot(1)
                SetStatus("Downloading Transparent Background Image...")
                WaitALittle(5, 15)

                Session.WaitForIdle()
                DownloadAll(-2, "")
                SetStatus("")
                setKeepAlive(1)
                DisablePanel(False)
            Else
                ' Default path: one shot, a focus read-back into FocusValue, then a download of
                ' that single image.
                DisablePanel(True)
                SetStatus("Capturing ...")
                Session.shoot(1)
                SetStatus("Capture Complete.")

                WaitALittle(5, 15)
                Session.WaitForIdle()
                FocusValue.Text = Session.ExecuteScript("return get_focus()", False)
                SetStatus("Downloading ...")
                pvGetImage()

                DownloadAll(1, "")
                SetStatus("Download Complete !!")
                SetStatus("")
                setKeepAlive(1)
                DisablePanel(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Disabling the panel also sends setKeepAlive(0) and shows the camera status label. Enabling
    ''' does not restore keep-alive, so each capture path calls setKeepAlive(1) itself before
    ''' re-enabling.
    ''' </summary>
    Public Sub DisablePanel(ByVal toDisable As Boolean)
        On Error Resume Next

        If toDisable Then
            panelCapture.Enabled = False
            setKeepAlive(0)
            lblCameraStatus.Visible = True
        Else
            panelCapture.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Focus sweep. Passing BackIterations = -1 turns on shutter rotation and then treats the
    ''' back-step count as 0. StartFocus -1 reads the autofocus position, and 0 takes the value
    ''' shown in FocusValue. SetZoom of -1 or 0 leaves zoom alone.
    ''' </summary>
    Private Sub CaptureDeep(Optional ByVal StartFocus As Long = 2200, Optional ByVal tStep As Long = 75, Optional ByVal _
    Iterations As Long = 8, Optional ByVal BackIterations As Long = 2, Optional ByVal SetZoom As Long = -1)
        On Error Resume Next
        Dim AutoBLCapture As Boolean
        If BackIterations = -1 Then 'This will rotate the shutter speeds
            AutoBLCapture = True
            BackIterations = 0
        End If
        Dim MSKFile As String
        MSKFile = "" 'initializes MSKFile
        If isDeepLook = False Then
            MsgBox("DeepLook Is not Enabled with this VirtuaJewel Machine - Contact Galneza")
            Exit Sub
        End If
        If Session Is Nothing Then
            Exit Sub
        End If
        ' Takes a backlight frame and downloads it as vjtemp.msk for ae2.bat. The file is deleted
        ' before each download, so if A/DCIM lists several files the last one listed becomes the
        ' mask.
        If AutoEnhance2.Checked Then
            Dim EX As List(Of String)
            VJPort2.SendCommand("b" & (Format((Val(INIAccess.Settings.BLAuto)), "0000"))) '0000 turns off the shift exp so that can be controlled by normal luminanace send
            pvGetImage()

            Session.shoot(1)
            WaitALittle(5, 15)
            Session.WaitForIdle()
            VJPort2.SendCommand("a0000") '0000 turns off the shift exp so that can be controlled by normal luminanace send
            pvGetImage()
            EX = Session.ListDir("A/DCIM")
            MSKFile = txtDestination.Text & "vjtemp.msk"
            Dim f As String
            For Each f In EX
                Kill(MSKFile)
                Session.DownloadAndDelete(f, MSKFile, True)
            Next
        End If
        Dim FileName As String
        Dim FileType As String
        FileName = ""
        FileName = GetNewFileName(".tif")
        FileType = "jpg"
        ' RAW resolutions produce DNG frames, and every other resolution produces jpg.
        If cmbResolution.Text.StartsWith("RAW") Then
            FileType = "DNG"
        End If
        If Not (SetZoom = -1) And Not (SetZoom = 0) Then
            Session.set_Zoom(False, SetZoom)
            WaitALittle(10, 10)
            Session.ExecuteScript("shoot_half()", False)
            Application.DoEvents()
        End If
        Dim DLFile As String
        ' Clears the camera and any old temp frames so the later wildcard picks up only this
        ' sweep's frames. If any temp file survives, the sweep stops before shooting.
        Session.DeleteAll()
        DLFile = txtDestination.Text & "vjtemp.dl"
        Kill(DLFile)
        Kill(txtDestination.Text & "vjtemp*." & FileType)
        Kill(DLFile & "*")
        If (Len(Dir(DLFile & "*", FileAttribute.Normal)) > 0 Or Len(Dir(txtDestination.Text & "vjtemp*." & FileType, FileAttribute.Normal)) > 0) Then
            MsgBox("Failed to Cleanup Temporary Files - Restart Application and Try Again", MsgBoxStyle.Critical)
            Exit Sub
        End If
        If StartFocus = -1 Then
            SetStatus("determining Focus")

            Session.SetFocusMode(cSession.FocusMode.Auto)
            Session.ExecuteScript("shoot_half()", False)

            StartFocus = Session.ExecuteScript("return get_focus()", False)
            SetStatus("Focus at - " & StartFocus)
        Else
            If StartFocus = 0 Then
                StartFocus = FocusValue.Text
            End If
        End If

        Session.SetFocusMode(cSession.FocusMode.Manual)
        Dim FocusWasLocked As Boolean
        FocusWasLocked = chkLockFocus.Checked

        ' Defaults worked through: 2200 - 2*75 = 2050, and the loop runs 2050 to 2650 in steps of
        ' 75, giving 9 shots. The number of shots is always Iterations + 1, and k counts them.
        StartFocus = StartFocus - (BackIterations * tStep)
        Dim k As Long
        k = 0
        Dim TVcounter As Long
        TVcounter = 1
        Dim i As Long
        For i = StartFocus To StartFocus + (tStep * Iterations) Step tStep
            SetStatus("setting Focus - " & i)
            ' TVcounter cycles 2, 3, 4, 0, 1, …, so the TV index offset cycles -1, 0, +1, -3, -2
            ' around the selected shutter speed. That is five neighbouring speeds, each of which
            ' must exist in the list.
            If AutoBLCapture Then
                TVcounter = TVcounter + 1
                TVcounter = TVcounter Mod 5
                Session.TV = cmbTv.Items(cmbTv.SelectedIndex + TVcounter - 3)
            End If
            Session.ExecuteScript("set_focus(" & i & ") sleep(200)", False)
            Session.shoot(1)
            WaitALittle(10, 10)
            Application.DoEvents()
            Me.Refresh()
            k += 1
        Next

        Session.WaitForIdle() 'then wait for the camera to process everything

        Dim f2 As String
        ' In DNG mode the camera's JPG copies are removed first, so only the raw frames are
        ' counted and downloaded.
        If FileType = "DNG" Then
            Dim f As List(Of String)
            f = Session.ListDir("A/DCIM")
            For Each f2 In f
                If f2.Contains(".JPG") Then
                    Session.ExecuteScript("os.remove ('" & f2 & "')", False)
                End If
            Next
        End If
        Session.WaitForIdle()
        DownloadAll(k, "")
        Dim ii As Long
        ' The downloads arrive as vjtemp.dl1 … vjtemp.dlk. They are renamed to vjtemp1.ext …
        ' vjtempk.ext to match the wildcard passed to TT.
        For ii = 1 To k
            Rename(txtDestination.Text & "vjtemp.dl" & ii.ToString(), txtDestination.Text & "vjtemp" & ii.ToString() & "." & FileType)
        Next
        Dim Cmd1 As String
        Cmd1 = INIRead(IniFile, "General", "CMD1", "TT -o <outfile> <infile>", True)
        Cmd1 = "TT -o <outfile> <infile>"
        ' Both placeholders are quoted so paths containing spaces survive. Shell hides the window
        ' and waits with no time limit until TT exits.
        Cmd1 = Replace(Cmd1, "<infile>", """" & txtDestination.Text & "vjtemp*." & FileType & """")
        Cmd1 = Replace(Cmd1, "<outfile>", """" & FileName & """")
        Shell(Cmd1, AppWinStyle.Hide, True, -1)
        ' Post-processing and thumbnail display happen only if TT actually wrote the output file.
        If Len(Dir(FileName, FileAttribute.Normal)) > 0 Then
            If AutoEnhance2.Checked Then

                Dim strPath As String
                strPath = Application.StartupPath

                If Not strPath.EndsWith("\") Then
                    strPath = strPath & "\"
                End If

                ' ae2.bat receives the mask, the stacked tif, the uppercased tif name without
                ' ".TIF" as an output base, and the second backlight setting.
                Shell(strPath & "ae2.bat """ & MSKFile & """ """ & FileName & """ """ & Replace(UCase(FileName), ".TIF", "") & """ " & INIAccess.Settings.BLAuto2, AppWinStyle.NormalFocus, True, -1)
            End If
            ThumbView1.AddFile(FileName)
            ThumbView1.Items(ThumbView1.Items.Count - 1).EnsureVisible()
            ThumbView1.Items(ThumbView1.Items.Count - 1).Selected = True
            ThumbView1.Items(ThumbView1.Items.Count - 1).Focused = True
        End If
        ' Temp frames are always removed, and focus is returned to auto. The lock-focus checkbox
        ' is restored to the state it had before the sweep.
        Kill(txtDestination.Text & "vjtemp*.*")
        Kill(txtDestination.Text & "*.dl")
        Session.SetFocusMode(cSession.FocusMode.Auto)
        chkLockFocus.Checked = FocusWasLocked
    End Sub
End Class
