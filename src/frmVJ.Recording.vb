' Drives camera capture and control for the frmVJ form. The capture button starts a recording by
' sending a button-press script to Session, and for the timed modes it sets Mode3D before
' re-arming tmrPreview. Other handlers pass buttons, focus, resolution and free-form scripts to
' Session. The Generate routines turn a recorded movie under txtDestination into a numbered frame
' sequence and run external tools on it. Almost every handler returns early while Session is
' Nothing, and tmrConnect keeps retrying until that changes. Option Compare Text makes the = and
' <> tests, Select Case on strings and Replace case-insensitive, but the .NET StartsWith calls
' stay case-sensitive.
Option Compare Text

Imports System.Environment
Imports System.IO
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports vjUSB
Imports VJControl.INIAccess
Imports VJControl.modTest

Partial Public Class frmVJ
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Picks a capture path from cmbMode. DeepLook modes capture synchronously through CaptureDeep.
   ''' The other modes start a camera recording with a press script and, for the timed ones, set
   ''' Mode3D from the duration. On Error Resume Next makes a failing statement, such as a bad
   ''' conversion, continue at the next statement.
   ''' </summary>
   Private Sub cmdCapture3D_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCapture3D.Click
      On Error Resume Next
      Dim DeepLookParams() As Object

      If cmbMode.SelectedItem.ToString.StartsWith("DeepLook") Then
         If Session Is Nothing Then Exit Sub
         ' The panel is disabled and keep-alive turned off while CaptureDeep runs, so a second
         ' capture cannot start. Both are restored once it returns.
         panelCapture.Enabled = False
         setKeepAlive(False)
         lblCameraStatus.Visible = True
         ' The leading comma leaves DeepLookParams(0) empty, so fields start at index 1, and the
         ' trailing zeros pad short input. For example, "3,5" gives 3 and 5 at indexes 1 and 2, and
         ' 0 at indexes 3 to 5.
         DeepLookParams = Split("," + txtDL.Text + ",0,0,0,0,0", ",")
         ' Only fields 1 to 5 are used, so any extra comma-separated values in txtDL are ignored.
         CaptureDeep(DeepLookParams(1), DeepLookParams(2), DeepLookParams(3), DeepLookParams(4), DeepLookParams(5))
         SetStatus("")
         setKeepAlive(True)
         panelCapture.Enabled = True
      Else

         ' Keep-alive is off while capture is set up. The button-caption, zero-seconds and limit
         ' exits turn it back on themselves, and the call at the end of this branch restores it on
         ' the other paths.
         setKeepAlive(False)
         If cmdCapture3D.Text <> "Cap 3D" Then setKeepAlive(True) : Exit Sub
         If cmbMode.Text = "Video" Or cmbMode.Text = "360 Degree View" Then
            Dim sec As Int64
            If cmbMode.Text = "360 Degree View" Then
               sec = 20
            Else
               ' InputBox returns an empty string on Cancel, and CInt of that raises an error that
               ' is skipped. That leaves sec at 0, so the next check exits.
               sec = CInt(InputBox("Enter Seconds To Record For - 0 will Cancel", "Generating High Resolution " + cmbMode.Text, "0"))
            End If
            If Val(sec) = 0 Then setKeepAlive(True) : Exit Sub
            ' Recordings are capped at 300 seconds; 360 Degree View always uses 20.
            If sec > 300 Then
               MsgBox("300(seconds) Is the max currently available")
               setKeepAlive(True)
               Exit Sub
            End If
            Dim Res As MsgBoxResult = MsgBox("Start Rotation ..." + vbNewLine + "Press Ok To Start Capture For " & sec & " seconds", MsgBoxStyle.OkCancel)
            If Res = MsgBoxResult.Ok Then
               ' tmrPreview is stopped before the press script and restarted with a 1000 ms
               ' interval after it, so no tick runs while the press is being sent.
               tmrPreview.Enabled = False
               ' Mode3D is the duration plus two, e.g. 30 seconds gives 32. The other timed
               ' branches reach the same figure as seconds * 1000 / interval + 2.
               Mode3D = sec + 2
               SetStatus("Capturing HiRes " + cmbMode.Text & " - Pls wait")
               ' The listed camera types start recording with the 'video' button, held for 500 ms.
               ' Every other type gets a full shutter press held for 250 ms. The same choice is
               ' repeated in each branch below.
               Select Case Session.CamType
                  Case CHDKPTPRemote.cSession.Cams.Powershot_A430, CHDKPTPRemote.cSession.Cams.Powershot_A450, CHDKPTPRemote.cSession.Cams.Powershot_S100, CHDKPTPRemote.cSession.Cams.Powershot_S2_IS, CHDKPTPRemote.cSession.Cams.Powershot_S3_IS, CHDKPTPRemote.cSession.Cams.Powershot_S5_IS
                     Session.ExecuteScript("press('video') sleep(500) release('video') ", False)
                  Case Else
                     Session.ExecuteScript("press('shoot_full') sleep(250) release('shoot_full')", False)
               End Select
               tmrPreview.Interval = 1000
               tmrPreview.Enabled = True
               panelCapture.Enabled = False
            End If
         ElseIf cmbMode.Text = "3DHighRes" Then
            Dim Seconds As Object

            ' The duration is fixed at 50 seconds. With the 1000 ms interval set below, Mode3D
            ' becomes 50 * 1000 / 1000 + 2 = 52.
            Seconds = 50
            tmrPreview.Interval = 1000
            If Val(Seconds) = 0 Then Exit Sub
            ' Setting Checked raises chkLockFocus_CheckedChanged, which sends set_aflock(1) to the
            ' camera.
            If Not chkLockFocus.Checked Then chkLockFocus.Checked = True
            Dim res As MsgBoxResult = MsgBox("Press Ok to Start Capture for " & Seconds & " seconds", MsgBoxStyle.OkCancel)
            If res = MsgBoxResult.Ok Then
               ' Each VJPort2 command is followed by WaitALittle(1). That pauses
               ' CommunicationDelay milliseconds, doubled on one camera type, before the next
               ' step.
               VJPort2.SendCommand("m1000")
               WaitALittle(1)
               VJPort2.SendCommand("M1000")
               WaitALittle(1)
               tmrPreview.Enabled = False
               Mode3D = ((Seconds * 1000) / tmrPreview.Interval) + 2
               SetStatus("Capturing HiRes 3D Pls wait")
               Select Case Session.CamType
                  Case CHDKPTPRemote.cSession.Cams.Powershot_A430, CHDKPTPRemote.cSession.Cams.Powershot_A450, CHDKPTPRemote.cSession.Cams.Powershot_S100, CHDKPTPRemote.cSession.Cams.Powershot_S2_IS, CHDKPTPRemote.cSession.Cams.Powershot_S3_IS, CHDKPTPRemote.cSession.Cams.Powershot_S5_IS
                     Session.ExecuteScript("press('video') sleep(500) release('video') ", False)
                  Case Else
                     Session.ExecuteScript("press('shoot_full') sleep(250) release('shoot_full')", False)
               End Select
               tmrPreview.Enabled = True
               panelCapture.Enabled = False
            End If
         ElseIf cmbMode.Text = "EDIA" Then
            Dim Seconds As Object

            ' The duration is fixed at 120 seconds, giving Mode3D = 120 * 1000 / 1000 + 2 = 122.
            ' This branch neither forces focus lock nor sends VJPort2 commands.
            Seconds = 120
            tmrPreview.Interval = 1000
            If Val(Seconds) = 0 Then Exit Sub
            Dim res As MsgBoxResult = MsgBox("Press Ok to Start Capture for " & Seconds & " seconds", MsgBoxStyle.OkCancel)
            If res = MsgBoxResult.Ok Then
               tmrPreview.Enabled = False
               Mode3D = ((Seconds * 1000) / tmrPreview.Interval) + 2
               SetStatus("Capturing EDIA Pls wait")
               Select Case Session.CamType
                  Case CHDKPTPRemote.cSession.Cams.Powershot_A430, CHDKPTPRemote.cSession.Cams.Powershot_A450, CHDKPTPRemote.cSession.Cams.Powershot_S100, CHDKPTPRemote.cSession.Cams.Powershot_S2_IS, CHDKPTPRemote.cSession.Cams.Powershot_S3_IS, CHDKPTPRemote.cSession.Cams.Powershot_S5_IS
                     Session.ExecuteScript("press('video') sleep(500) release('video') ", False)
                  Case Else
                     Session.ExecuteScript("press('shoot_full') sleep(250) release('shoot_full')", False)
               End Select
               tmrPreview.Enabled = True
               panelCapture.Enabled = False
            End If
         ElseIf cmbMode.SelectedItem.ToString.StartsWith("3DHR") Then
            Dim pars() As Object
            Dim indx As Int64
            If Session Is Nothing Then Exit Sub
            tmrPreview.Interval = 1000
            panelCapture.Enabled = False
            setKeepAlive(False)
            lblCameraStatus.Visible = True
            ' Mid takes the single character at position 8 of the mode name and converts it to the
            ' v3DHR index. Mode names must therefore carry a digit there.
            indx = Mid(cmbMode.SelectedItem.ToString, 8, 1)
            ' With no leading comma, pars(0) is the entry's first field and pars(1) its second,
            ' which is used as seconds. The appended zeros keep pars(1) present for a one-field
            ' entry. E.g. "a,40" gives Mode3D = 40 * 1000 / 1000 + 2 = 42.
            pars = Split(v3DHR(indx) + ",0,0,0,0,0", ",")
            tmrPreview.Enabled = False
            Mode3D = ((Val(pars(1)) * 1000) / tmrPreview.Interval) + 2
            SetStatus("Capturing HiRes 3D Pls wait")
            Select Case Session.CamType
               Case CHDKPTPRemote.cSession.Cams.Powershot_A430, CHDKPTPRemote.cSession.Cams.Powershot_A450, CHDKPTPRemote.cSession.Cams.Powershot_S100, CHDKPTPRemote.cSession.Cams.Powershot_S2_IS, CHDKPTPRemote.cSession.Cams.Powershot_S3_IS, CHDKPTPRemote.cSession.Cams.Powershot_S5_IS
                  Session.ExecuteScript("press('video') sleep(500) release('video') ", False)
               Case Else
                  Session.ExecuteScript("press('shoot_full') sleep(250) release('shoot_full')", False)
            End Select
            tmrPreview.Enabled = True
            panelCapture.Enabled = False
         Else
            ' Any other mode only starts a recording. Mode3D is left unchanged and the preview
            ' timer runs at 1 s.
            SetStatus("Capturing HiRes Video - Pls wait")
            Select Case Session.CamType
               Case CHDKPTPRemote.cSession.Cams.Powershot_A430, CHDKPTPRemote.cSession.Cams.Powershot_A450, CHDKPTPRemote.cSession.Cams.Powershot_S100, CHDKPTPRemote.cSession.Cams.Powershot_S2_IS, CHDKPTPRemote.cSession.Cams.Powershot_S3_IS, CHDKPTPRemote.cSession.Cams.Powershot_S5_IS
                  Session.ExecuteScript("press('video') sleep(500) release('video') ", False)
               Case Else
                  Session.ExecuteScript("press('shoot_full') sleep(250) release('shoot_full')", False)
            End Select
            tmrPreview.Interval = 1000
            tmrPreview.Enabled = True
         End If
         setKeepAlive(True)
      End If
   End Sub

   Private Sub scrlZoom_ValueChangedImmediate(ByVal Value As Integer) Handles scrlZoom.ValueChangedImmediate

      ' Updates the zoom label while the slider moves; no camera command is sent here.
      ZoomValue.Text = Value
   End Sub

   ''' <summary>
   ''' Acts only on Enter and treats the tray text as a command chosen by its first word. show and
   ''' butons switch between the script box and the button panel. measure runs GetMeasurementPics,
   ''' srno shows and copies the serial, and Check passes the text to UpdateATXT. Any other text
   ''' hides both.
   ''' </summary>
   Private Sub cmbTray_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmbTray.KeyPress
      On Error Resume Next
      Dim pars() As String
      Select Case e.KeyChar
         Case Chr(6)
            Exit Sub
         Case vbCr
            If cmbTray.Text.StartsWith("show") Then
               txtScript.Visible = True
               pnlButtons.Visible = False
            ElseIf cmbTray.Text.StartsWith("butons") Then
               txtScript.Visible = False
               pnlButtons.Visible = True
            ElseIf cmbTray.Text.StartsWith("measure") Then
               ' The format is "measure zoom start stop step" with single spaces. A missing or
               ' non-numeric field raises an error that is skipped, so the default stays. E.g.
               ' "measure 25 0 0 2" gives zoom 25, start 0, stop scrlZoom.Max and step 2.
               pars = Split(cmbTray.Text, " ")
               Dim dStart As Int32 = 0
               Dim dStop As Int32 = scrlZoom.Max
               Dim dZoom As Int32 = pars(1)
               dStart = pars(2)
               If Val(pars(3)) > 0 Then dStop = pars(3)
               Dim dStep As Int32 = 1
               If Val(pars(4)) > 0 Then dStep = pars(4)
               ' A zoom of 0, including a missing or non-numeric one, shows the usage hint and
               ' stops.
               If dZoom = 0 Then MsgBox("Provide Zoom at which you will enable Lens eg measure 25") : Exit Sub
               GetMeasurementPics(dZoom, dStart, dStop, dStep)
            ElseIf cmbTray.Text.StartsWith("srno") Then
               txtScript.Text = Session.CamProp.Serial
               txtScript.Visible = True
               Clipboard.SetText(txtScript.Text)
            ElseIf cmbTray.Text.StartsWith("Check") Then
               ' The text is kept before the box is cleared and repainted, so UpdateATXT still
               ' receives the full command.
               Dim sInst As String = cmbTray.Text
               cmbTray.Text = ""
               cmbTray.Refresh()
               Clipboard.SetText("TorteDexUPD")
               UpdateATXT(sInst)
            Else
               txtScript.Visible = False
               pnlButtons.Visible = False
            End If
      End Select
   End Sub

   Private Sub txtScript_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScript.KeyPress
      If Session Is Nothing Then Exit Sub
      Dim ch As Char
      ch = e.KeyChar
      If ch = vbCr Then
         ' Enter sends the whole box as a camera script and shows what it returns. Marking the key
         ' handled keeps Enter out of the text box. Selecting up to the first 100 characters lets
         ' the next typing replace the script.
         scriptOutput.Text = Session.ExecuteScript(txtScript.Text, False)
         txtScript.SelectionStart = 0
         txtScript.SelectionLength = 100
         e.Handled = True
      Else
         Exit Sub
      End If
   End Sub

   Private Sub cmbResolution_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbResolution.DropDownClosed
      On Error Resume Next
      If Session Is Nothing Then Exit Sub
      ' With no selection the first list item is used. If the list is empty, the skipped error
      ' leaves the name empty, which the Select below treats as Max.
      Dim ResolutionName As String = cmbResolution.SelectedItem
      If ResolutionName = "" Then ResolutionName = cmbResolution.Items(0).ToString
      ' One specific serial is always forced to Max, whatever is selected.
      If Session.CamProp.Serial = "6E0F5CC5F09B4F8882612129A8B8C05E" Then
         Session.Resolution = CHDKPTPRemote.cSession.Resolutions.Max
      Else
         ' Labels match case-insensitively, and any label not listed also maps to Max.
         Select Case ResolutionName
            Case "Max", ""
               Session.Resolution = CHDKPTPRemote.cSession.Resolutions.Max
            Case "Large(6MP)"
               Session.Resolution = CHDKPTPRemote.cSession.Resolutions.Large
            Case "Big(4MP)"
               Session.Resolution = CHDKPTPRemote.cSession.Resolutions.Big
            Case "Medium(2MP)"
               Session.Resolution = CHDKPTPRemote.cSession.Resolutions.Medium
            Case "Small(640 X 480)"
               Session.Resolution = CHDKPTPRemote.cSession.Resolutions.Small
            Case "RAW"
               Session.Resolution = CHDKPTPRemote.cSession.Resolutions.RAW
            Case Else
               Session.Resolution = CHDKPTPRemote.cSession.Resolutions.Max
         End Select
      End If
   End Sub

   Private Sub cmdAddProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddProfile.Click
      On Error Resume Next
      Dim ProfileName As String
      ' Settings are saved under "Profile-" plus the name. The name is then removed and re-added,
      ' so an existing entry is moved to the end rather than duplicated.
      If cmbProfile.Text = "" Then MsgBox("You must Supply a profile name") : Exit Sub
      ProfileName = cmbProfile.Text
      SaveSettings("Profile-" & cmbProfile.Text)
      cmbProfile.Items.Remove(cmbProfile.Text)
      cmbProfile.Items.Add(ProfileName)
      cmbProfile.Text = ProfileName
   End Sub

   ''' <summary>
   ''' Polls for a camera. The timer is stopped while InitSession runs so ticks cannot overlap, and
   ''' it restarts only if no session resulted. Once connected, preview starts unless debug.txt
   ''' exists in the current directory.
   ''' </summary>
   Private Sub tmrConnect_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrConnect.Tick
      tmrConnect.Enabled = False
      InitSession()
      If Session Is Nothing Then
         tmrConnect.Enabled = True
         panelCapture.Enabled = False
      Else
         panelCapture.Enabled = True
         lblCameraStatus.Visible = False
         If Dir("debug.txt") = "" Then tmrPreview.Enabled = True
      End If
   End Sub

   Private Sub cmbResolution_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbResolution.SelectedIndexChanged
   End Sub

   ''' <summary>
   ''' Keeps ThumbView1 filling the area beside panelCapture and above ChkCurrentOnly, using fixed
   ''' 40 and 60 pixel margins.
   ''' </summary>
   Private Sub frmVJ_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
      ThumbView1.Width = Me.Width - panelCapture.Width - 40
      ThumbView1.Height = Me.Height - ChkCurrentOnly.Height - 60
   End Sub

   ''' <summary>
   ''' The camera buttons below each send one button-press script and do nothing without a session.
   ''' </summary>
   Private Sub butCamDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCamDown.Click
      If Session Is Nothing Then Exit Sub
      Session.ExecuteScript("press 'down'", False)
   End Sub

   Private Sub butCamD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCamD.Click
      If Session Is Nothing Then Exit Sub
      Session.ExecuteScript("press 'display'", False)
   End Sub

   Private Sub butcamS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcamS.Click
      If Session Is Nothing Then Exit Sub
      Session.ExecuteScript("press 'set'", False)
   End Sub

   Private Sub butCamUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCamUP.Click
      If Session Is Nothing Then Exit Sub
      Session.ExecuteScript("press 'up'", False)
   End Sub

   Private Sub butCamLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCamLeft.Click
      If Session Is Nothing Then Exit Sub
      Session.ExecuteScript("press 'left'", False)
   End Sub

   Private Sub butCamRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCamRight.Click
      If Session Is Nothing Then Exit Sub
      Session.ExecuteScript("press 'right'", False)
   End Sub

   Private Sub butCamM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCamM.Click
      If Session Is Nothing Then Exit Sub
      Session.ExecuteScript("press 'menu'", False)
   End Sub

   Private Sub butSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSave.Click
      If Session Is Nothing Then Exit Sub
      ' mCam 430 is powered off with a power-button UI event; other cameras use shut_down().
      If Session.CamProp.mCam = 430 Then
         Session.ExecuteScript("post_levent_to_ui('PressPowerButton')", False)
      Else
         Session.ExecuteScript("shut_down()", False)
      End If
   End Sub


   Private Sub cmdBrowseCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowseCopy.Click

      ' Opens the picker at the current copy path. The result is copied back even on Cancel, when
      ' SelectedPath keeps the starting value.
      Folder1.SelectedPath = txtCopyTo.Text
      Folder1.ShowDialog()
      txtCopyTo.Text = Folder1.SelectedPath
   End Sub

   Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
   End Sub

   Private Sub tmrFPS_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrFPS.Tick
      ' Clears FPS on every tick, so it holds only what was counted since the previous tick.
      FPS = 0
   End Sub

   Private Sub chkLockFocus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLockFocus.CheckedChanged
      If Session Is Nothing Then Exit Sub
      If chkLockFocus.Checked Then
         Session.ExecuteScript("set_aflock(1)", False)
      Else
         Session.ExecuteScript("set_aflock(0)", False)
      End If
   End Sub

   Private Sub cmdAutofocus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
      If Session Is Nothing Then Exit Sub
      ' Half-presses the shutter and holds it for 800 ms within the script.
      Session.ExecuteScript("press 'Shoot_half' sleep(800)", False)
   End Sub

   Private Sub AutoFocus_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoFocus.CheckedChanged
      On Error Resume Next
      If Session Is Nothing Then Exit Sub
      ' Auto mode disables the manual slider. Manual mode reads the camera's current focus with
      ' get_focus and loads it into the label and slider, so manual changes start from there.
      If AutoFocus.Checked Then
         Session.SetFocusMode(CHDKPTPRemote.cSession.FocusMode.Auto)
         scrlFocus.Enabled = False
      Else
         Session.SetFocusMode(CHDKPTPRemote.cSession.FocusMode.Set)
         scrlFocus.Enabled = True
         FocusValue.Text = Session.ExecuteScript("return get_focus()", False)

         scrlFocus.value = FocusValue.Text
      End If
   End Sub
   Private Sub scrlFocus_ValueChanged(ByVal Value As Integer) Handles scrlFocus.ValueChanged
      If Session Is Nothing Then Exit Sub
      If AutoFocus.Checked Then Exit Sub
      FocusValue.Text = Value
      ' Adapts the slider range. When the value reaches the maximum and is under 100000, the
      ' maximum doubles, e.g. 5000 to 10000. Otherwise a maximum above 20000 falls back to 20000
      ' once the value drops below 10000.
      If scrlFocus.value = scrlFocus.Max And scrlFocus.value < 100000 Then scrlFocus.Max = scrlFocus.Max * 2 Else If scrlFocus.max > 20000 And scrlFocus.value < 10000 Then scrlFocus.max = 20000
      Session.ExecuteScript("set_focus(" & Value.ToString & ")", False)
   End Sub

   ''' <summary>
   ''' Renames vjtemp.dl in txtDestination to .mov and extracts it into 3DFrames as frame1.jpg,
   ''' frame2.jpg and so on. gen3d.exe is then run on those frames with 1500 and a fresh .JWL name.
   ''' Paths are joined by plain concatenation, so txtDestination must end with a separator.
   ''' </summary>
   Private Sub GenerateEDIA()
      On Error Resume Next
      Dim fil, OutDir, fname, cmd As String
      Dim i As Int32
      fil = txtDestination.Text + "vjtemp.dl"

      OutDir = txtDestination.Text + "3DFrames"
      MkDir(OutDir)
      ' Deletes frames 1 to 300 left from an earlier run. Files that do not exist raise errors
      ' that are skipped.
      For i = 1 To 300
         Kill(OutDir + "\frame" & i & ".jpg")
      Next
      ' Any older .mov is removed first, because Rename raises an error when the target exists.
      Kill(fil + ".mov")
      Rename(fil, fil + ".mov")
      fil = fil + ".mov"
      fname = GetNewFileName(".JWL")
      SetStatus("PreProcessing EDIA " + fname)
      ' The command template is read from the EDIA key in IniFile's General section, and the
      ' default is written there on first use. Because Replace is case-insensitive here, "<out>"
      ' also matches the "<Out>" in the template. Pat is prefixed to the command.
      cmd = INIRead(IniFile, "General", "EDIA", "<none>", False)
      If cmd = "<none>" Then
         cmd = "ffmpeg -i " + Chr(34) + "<fil>" + Chr(34) + " -r 10.1 -f image2 -vcodec mjpeg -qscale 0 " + Chr(34) + "<Out>" + Chr(34)
         INIWrite(IniFile, "General", "EDIA", cmd)
      End If
      cmd = Pat & Replace(Replace(cmd, "<fil>", fil), "<out>", OutDir + "\frame%d.jpg")
      ' Extraction is waited for before gen3d.exe starts. gen3d.exe is launched without waiting,
      ' and the movie is deleted straight after.
      Shell(cmd, AppWinStyle.Hide, True)
      SetStatus("Generating EDIA file : " + fname)
      Shell(Pat + "gen3d.exe " + Chr(34) + OutDir + "\frame" + Chr(34) + " 1500 " + Chr(34) + fname + Chr(34), AppWinStyle.MinimizedFocus)
      Kill(fil)

   End Sub
   ''' <summary>
   ''' Extracts up to 290 frames of movFile into a folder named after its base name under
   ''' txtDestination, then runs ccfld.exe on that folder. The frames are re-encoded with an unsharp
   ''' filter into &lt;name&gt;-out.mov, and each step is waited for. ChDir(Pat) sets the current
   ''' directory to Pat before the bare tool names are launched.
   ''' </summary>
   Private Sub Generate360(ByVal movFile As String)
      On Error Resume Next
      Dim fname As String
      fname = FileBaseNameFromPath(movFile)
      SetStatus(movFile & " Saved")
      ChDir(Pat)
      MkDir(txtDestination.Text & fname & "")
      SetStatus("Creating Image Sequence ....")
      Shell("ffmpeg -i " & Chr(34) & movFile & Chr(34) & " -q:v 0 -frames 290 " & Chr(34) & txtDestination.Text & fname & "\frame%d.jpg" & Chr(34), AppWinStyle.Hide, True)
      SetStatus("Adjusting Sequence ....")
      Shell("ccfld.exe " & Chr(34) & txtDestination.Text & fname & Chr(34), AppWinStyle.NormalFocus, True)
      SetStatus("Creating Output Video" & txtDestination.Text & fname & "-out.mov")
      Shell("ffmpeg -i " & Chr(34) & txtDestination.Text & fname & "\frame%d.jpg" & Chr(34) & " -y -q:v 0 -frames 290 -vf  " + Chr(34) + "unsharp" + Chr(34) + " " & Chr(34) & txtDestination.Text & fname & "-out.mov" & Chr(34), AppWinStyle.Hide, True)
      SetStatus("Ready! ")
   End Sub

   ''' <summary>
   ''' Follows the same steps as GenerateEDIA but extracts at 5.05 frames per second and reads the
   ''' 3DCommand key. The default template scales frames to 720 lines high on one camera type, and
   ''' 249 is passed to gen3d.exe.
   ''' </summary>
   Private Sub GenerateHR3D()
      On Error Resume Next
      Dim fil, OutDir, fname, cmd As String
      Dim i As Int32
      fil = txtDestination.Text + "vjtemp.dl"
      OutDir = txtDestination.Text + "3DFrames"
      MkDir(OutDir)
      For i = 1 To 300
         Kill(OutDir + "\frame" & i & ".jpg")
      Next
      Kill(fil + ".mov")
      Rename(fil, fil + ".mov")
      fil = fil + ".mov"
      fname = GetNewFileName(".JWL")
      SetStatus("PreProcessing 3D " + fname)
      cmd = INIRead(IniFile, "General", "3DCommand", "<none>", False)
      If cmd = "<none>" Then
         If Session.CamType = CHDKPTPRemote.cSession.Cams.Powershot_A4300 Then
            cmd = "ffmpeg -i " + Chr(34) + "<fil>" + Chr(34) + " -r 5.05 -f image2 -vcodec mjpeg -qscale 0 -vf scale=-1:720 " + Chr(34) + "<Out>" + Chr(34)
         Else
            cmd = "ffmpeg -i " + Chr(34) + "<fil>" + Chr(34) + " -r 5.05 -f image2 -vcodec mjpeg -qscale 0 " + Chr(34) + "<Out>" + Chr(34)
         End If
         INIWrite(IniFile, "General", "3DCommand", cmd)
      End If
      cmd = Pat & Replace(Replace(cmd, "<fil>", fil), "<out>", OutDir + "\frame%d.jpg")
      Shell(cmd, AppWinStyle.Hide, True)
      SetStatus("Generating 3D file : " + fname)
      Dim Rotate3D As Boolean
      ' Rotate3D defaults to False when the key is absent, and frames change only when NoRotate is
      ' False and Rotate3D is set. The crop runs before the rotation because its 800x720+240+0
      ' geometry refers to the unrotated frame.
      Rotate3D = INIRead(IniFile, "General", "Rotate3D", False, True)
      If Not NoRotate Then
         If Rotate3D Then
            SetStatus("ReOrienting..." & fname)
            Shell(Pat & "plugins\gm\gm.exe mogrify -crop 800x720+240+0 " & Chr(34) & OutDir & "\*.jpg" & Chr(34), AppWinStyle.Hide, True)
            Application.DoEvents()
            WaitALittle(1)
            Shell(Pat & "plugins\gm\gm.exe mogrify -rotate -90 " & Chr(34) & OutDir & "\*.jpg" & Chr(34), AppWinStyle.Hide, True)
         End If
      End If
      ' M0000 is sent before gen3d.exe is launched and m0000 after the movie is deleted,
      ' bracketing the launch.
      VJPort2.SendCommand("M0000")
      Shell(Pat + "gen3d.exe " + Chr(34) + OutDir + "\frame" + Chr(34) + " 249 " + Chr(34) + fname + Chr(34), AppWinStyle.MinimizedFocus)
      Kill(fil)
      VJPort2.SendCommand("m0000")

   End Sub

   ''' <summary>
   ''' Empty text hides the label. Otherwise Refresh repaints it at once, so the message shows even
   ''' when a blocking step follows.
   ''' </summary>
   Private Sub SetStatus(ByVal Status As String)
      If Status = "" Then
         lblCameraStatus.Visible = False
      Else
         lblCameraStatus.Text = Status
         lblCameraStatus.Visible = True
         lblCameraStatus.Refresh()
      End If
   End Sub

   ''' <summary>
   ''' Blocks the calling thread for CommunicationDelay times a step count. One camera type uses
   ''' twice Steps, and S100Steps, when supplied, replaces Steps for its type. All other cases,
   ''' including no session, use Steps.
   ''' </summary>
   Private Sub WaitALittle(ByVal Steps As Int64, Optional ByVal S100Steps As Int64 = -1)
      Dim t As Int64
      t = Steps
      If Session Is Nothing Then
      ElseIf Session.CamType = CHDKPTPRemote.cSession.Cams.Powershot_A4300 Then
         t = Steps * 2
      ElseIf Session.CamType = CHDKPTPRemote.cSession.Cams.Powershot_S100 Then
         If S100Steps <> -1 Then t = S100Steps
      End If
      ' For example, CommunicationDelay 100 with Steps 1 waits 100 ms, or 200 ms on an A4300.
      Threading.Thread.Sleep(CommunicationDelay * t)

   End Sub
End Class
