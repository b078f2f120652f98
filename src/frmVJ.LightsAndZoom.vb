' Handlers for the main form's camera and rig controls. Focus, zoom, exposure lock and shutter
' half-press reach the camera as script text through Session.ExecuteScript. LEDs, motors and
' triggers go to VJPort2 as a letter plus a four-digit field. GetMeasurementPics loops over zoom,
' shooting and downloading to build a calibration set. Profiles, backlight and DeepLook values
' live in IniFile. Option Compare Text makes = and InStr ignore case, as in the cmbMode checks
' when painting.
Option Compare Text

Imports vjUSB
Imports vjUSB.CHDKPTPRemote


Partial Public Class frmVJ
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Acts only on Enter, with a live session and manual focus. Val reads the leading number, so
    ''' "350mm" sends set_focus(350).
    ''' </summary>
    Private Sub FocusValue_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FocusValue.KeyUp
        If e.KeyValue = Keys.Enter Then
            If Session Is Nothing Then
                Exit Sub
            End If
            If AutoFocus.Checked Then Exit Sub

            Session.ExecuteScript("set_focus(" & Val(FocusValue.Text) & ")", False)

            'actually the next is not necessary, timer will take care, but it looks nicer this way
            If Val(FocusValue.Text) > scrlFocus.Max Then scrlFocus.Max = 1.3 * Val(FocusValue.Text)
            ' Max is raised before the value is set, e.g. 1000 typed with Max 800 gives Max 1300,
            ' so the bar can hold the typed value.
            scrlFocus.value = Val(FocusValue.Text)

            FocusValue.SelectAll()              'hope that it helps at least if you get hit twice
            e.Handled = True

        End If
    End Sub

    ''' <summary>
    ''' Each tick half-presses the shutter by script.
    ''' </summary>
    Private Sub tmrKeepAlive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrKeepAlive.Tick
        Session.ExecuteScript("press('shoot_half')", False)

    End Sub


    ''' <summary>
    ''' Unchecking reloads the thumbnails from the whole destination folder; checking leaves them as
    ''' they are.
    ''' </summary>
    Private Sub ChkCurrentOnly_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkCurrentOnly.CheckedChanged
        If ChkCurrentOnly.Checked = False Then
            ThumbView1.Clear()
            ThumbView1.AddFolder(txtDestination.Text)
        End If
    End Sub

    ''' <summary>
    ''' Both lock boxes share this handler, but the state sent always follows ChkLockExposure, so
    ''' toggling chkLockTransparency just resends that box's lock state.
    ''' </summary>
    Private Sub ChkLockExposure_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkLockExposure.CheckedChanged, chkLockTransparency.CheckedChanged
        If ChkLockExposure.Checked Then
            Session.ExecuteScript("set_aelock(1)", False)
        Else
            Session.ExecuteScript("set_aelock(0)", False)
        End If
    End Sub

    ''' <summary>
    ''' Enter moves the zoom bar, "." moves to the typed zoom and captures, and "-" toggles
    ''' AutoEnhance2. Each sets Handled so the key is not typed; other keys edit the text normally.
    ''' </summary>
    Private Sub ZoomValue_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ZoomValue.KeyPress

        Select Case e.KeyChar
            Case Chr(Keys.Return)
                scrlZoom.value = Val(ZoomValue.Text)
                Application.DoEvents()
                ZoomValue.SelectAll()
                e.Handled = True
            Case "."c
                ' A leading "=" is dropped, so "=12" and "12" both mean zoom 12. The lens moves
                ' and waits only when the bar differs, so repeating "." at the same zoom captures
                ' at once.
                If Val(scrlZoom.value) <> Val(If(ZoomValue.Text.StartsWith("="), ZoomValue.Text.Substring(1), ZoomValue.Text)) Then
                    scrlZoom.value = Val(If(ZoomValue.Text.StartsWith("="), ZoomValue.Text.Substring(1), ZoomValue.Text))
                    ' With DisableZoom set, only the bar moves and the lens stays put.
                    If Not INIAccess.Settings.DisableZoom Then
                        Session.Zoom = scrlZoom.value
                    End If
                    WaitALittle(2)
                End If
                Application.DoEvents()
                Call cmdCapture_Click(Nothing, Nothing)

                ZoomValue.Focus()
                ZoomValue.SelectAll()
                e.Handled = True
            Case "-"c
                AutoEnhance2.Checked = Not AutoEnhance2.Checked
                Application.DoEvents()
                ZoomValue.Focus()
                ZoomValue.SelectAll()
                e.Handled = True
        End Select


    End Sub


    ''' <summary>
    ''' Clears the ~Caliberation folder, appended directly to the destination text, then shoots and
    ''' downloads one frame per zoom step as M&lt;zoom&gt;.jpg. A StartZoom or EndZoom of 0 means
    ''' the bar's current value or its Max. Example: BreakZoom 40, range 30 to 60, step 10 shoots at
    ''' 30, 40, 50 and 60, with the lens prompt shown once, just before the 40 shot.
    ''' </summary>
    Private Sub GetMeasurementPics(ByVal BreakZoom As Integer, Optional ByVal StartZoom As Integer = 0, Optional ByVal EndZoom As Integer = 0, Optional ByVal Steps As Integer = 1)
        ' MkDir raises an error when the folder exists, and Kill does when no files match;
        ' resuming lets the series start in both cases.
        On Error Resume Next
        Dim Stop_Questions_Asked As Boolean = False

        Dim fdir As String
        fdir = txtDestination.Text & "~Caliberation\"
        MkDir(fdir)
        ' Emptying the folder means the Dir check below can only find a file written in this run.
        Kill(fdir & "*.*")
        If StartZoom = 0 Then StartZoom = scrlZoom.value
        If EndZoom = 0 Then EndZoom = scrlZoom.Max

        MsgBox("Remove the Lens (Set Mode) on the camera")
        Application.DoEvents()
        For i As Integer = StartZoom To EndZoom Step Steps
            ' The flag keeps this to one prompt, although every later zoom is also at or above
            ' BreakZoom.
            If i >= BreakZoom And Stop_Questions_Asked = False Then
                MsgBox("Put the lens in Front of the camera (Small Items Mode)")
                Stop_Questions_Asked = True
            End If

            scrlZoom.value = i
            WaitALittle(1)
            SetStatus("Capturing at Zoom " & i)
            Session.shoot(1)
            WaitALittle(5, 15)
            Session.WaitForIdle()
            ' The reported focus is only shown in the box; set_focus goes out on an Enter key-up,
            ' so nothing is sent back here.
            FocusValue.Text = Session.ExecuteScript("return get_focus()", False)
            Call pvGetImage()
            ' Zoom 7 is saved as M007.jpg, the name the existence check looks for.
            DownloadAll(1, fdir & "M" & Format(i, "000") & ".jpg")
            ' A frame that did not arrive ends the series, so no success is reported for it.
            If Len(Dir(fdir & "M" & Format(i, "000") & ".jpg")) = 0 Then
                SetStatus("Calibration failed at Zoom " & i)
                Exit Sub
            End If
            txtScript.Enabled = True
            txtScript.Refresh()
            Application.DoEvents()

            ' Unless the tray text starts with "measure", each step asks whether to stop.
            ' Answering No writes "measure <BreakZoom>" into the box, so the remaining steps run
            ' without asking.
            If Not cmbTray.Text.StartsWith("measure") Then
                Dim answer As Integer
                answer = MsgBox("Do you want to stop", vbYesNo, "Calibration in progress")
                If answer = vbYes Then
                    SetStatus("Stopped at Zoom " & i)
                    Exit Sub
                Else
                    cmbTray.Text = "measure " & BreakZoom
                End If
            End If
            WaitALittle(2)
        Next
        SetStatus("Calibration Pictures stored in " & fdir)
        MsgBox("Calibration Pictures done")

    End Sub


    ''' <summary>
    ''' Because errors are resumed past, the connect timer is re-enabled even when there is no
    ''' session to disconnect.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        On Error Resume Next
        tmrPreview.Enabled = False
        Session.Disconnect()
        Session = Nothing
        tmrConnect.Enabled = True
    End Sub

    ''' <summary>
    ''' After confirmation, removes the selected profile from the list and its
    ''' "Profile-&lt;name&gt;" section from IniFile.
    ''' </summary>
    Private Sub cmdDeleteProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDeleteProfile.Click
        On Error Resume Next
        Dim ProfileName As String, Answer As Long
        ProfileName = CStr(cmbProfile.SelectedItem)
        Answer = MsgBox("Are You Sure You Want To Delete The Profile " & ProfileName, vbYesNo)
        If Answer = vbYes Then
            cmbProfile.Items.Remove(cmbProfile.SelectedItem)
            INIAccess.INIDelete(IniFile, "Profile-" & ProfileName)
        End If
    End Sub

    ''' <summary>
    ''' The static level starts at 0 and flips between 0 and 255 on each click, whatever the bar
    ''' shows: with the bar dragged to 100 and the stored level 255, a click sets 0. Only the bar is
    ''' set here; the port command comes from its ValueChanged handler.
    ''' </summary>
    Private Sub LEDLtop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LEDLtop.Click
        On Error Resume Next
        Static ledTopLevel As Integer

        VJPort2.SendCommand("s")            'switch all off

        If ledTopLevel = 0 Then
            ledTopLevel = 255
        Else
            ledTopLevel = 0
        End If
        ScrollLT.value = ledTopLevel

    End Sub


    Private Sub LEDRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LEDRight.Click
        Static ledRightLevel As Integer

        If ledRightLevel = 0 Then
            ledRightLevel = 255
        Else
            ledRightLevel = 0
        End If
        ScrollR.value = ledRightLevel

    End Sub

    Private Sub LEDLBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LEDLBottom.Click
        Static ledBottomLevel As Integer

        If ledBottomLevel = 0 Then
            ledBottomLevel = 255
        Else
            ledBottomLevel = 0
        End If
        ScrollLB.value = ledBottomLevel

    End Sub

    Private Sub LEDbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LEDbl.Click
        Static backLightLevel As Integer

        If backLightLevel = 0 Then
            backLightLevel = 255
        Else
            backLightLevel = 0
        End If
        ScrollBL.value = backLightLevel

    End Sub

    ''' <summary>
    ''' Greys the swatch to the level and sends it zero-padded, e.g. 128 gives "L0128". Above 255,
    ''' FromArgb raises an error that is resumed past, so the command still goes out.
    ''' </summary>
    Private Sub ScrollLT_ValueChanged(ByVal Value As Integer) Handles ScrollLT.ValueChanged
        On Error Resume Next
        LEDLtop.BackColor = Color.FromArgb(Value, Value, Value)
        VJPort2.SendCommand("L" & Format(Value, "0000"))
    End Sub

    Private Sub ScrollR_ValueChanged(ByVal Value As Integer) Handles ScrollR.ValueChanged
        On Error Resume Next
        LEDRight.BackColor = Color.FromArgb(Value, Value, Value)
        VJPort2.SendCommand("R" & Format(Value, "0000"))
    End Sub

    Private Sub ScrollLB_ValueChanged(ByVal Value As Integer) Handles ScrollLB.ValueChanged
        On Error Resume Next
        LEDLBottom.BackColor = Color.FromArgb(Value, Value, Value)
        ' A lowercase "l" addresses the bottom LED, an uppercase "L" the top.
        VJPort2.SendCommand("l" & Format(Value, "0000"))
    End Sub

    Private Sub ScrollBL_ValueChanged(ByVal Value As Integer) Handles ScrollBL.ValueChanged

        LEDbl.BackColor = Color.FromArgb(Value, Value, Value)
        VJPort2.SendCommand("B" & Format(Value, "0000"))

    End Sub

    ''' <summary>
    ''' The arm has no bar, so the toggle colours the button and sends "A0255" or "A0000" itself.
    ''' </summary>
    Private Sub LEDarm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LEDarm.Click
        Static armLevel As Integer

        If armLevel = 0 Then
            armLevel = 255
        Else
            armLevel = 0
        End If
        LEDarm.BackColor = Color.FromArgb(armLevel, armLevel, armLevel)
        VJPort2.SendCommand("A" & Format(armLevel, "0000"))

    End Sub

    ''' <summary>
    ''' On sends "M0255" with a pale yellow button, off sends "M0000" with olive; MotorH does the
    ''' same with "m".
    ''' </summary>
    Private Sub MotorV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MotorV.Click
        Static motorVState As Integer

        If motorVState = 0 Then
            motorVState = 255
            MotorV.BackColor = Color.FromArgb(255, 255, 192)
        Else
            motorVState = 0
            MotorV.BackColor = Color.Olive
        End If
        VJPort2.SendCommand("M" & Format(motorVState, "0000"))

    End Sub


    Private Sub MotorH_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MotorH.Click
        Static motorHState As Integer

        If motorHState = 0 Then
            motorHState = 255
            MotorH.BackColor = Color.FromArgb(255, 255, 192)
        Else
            motorHState = 0
            MotorH.BackColor = Color.Olive
        End If
        VJPort2.SendCommand("m" & Format(motorHState, "0000"))

    End Sub

    ''' <summary>
    ''' A port number above 0 counts as found. The top, right and bottom LED levels are then resent
    ''' so the rig matches the bars; backlight, master and arm levels are not.
    ''' </summary>
    Private Sub lblStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblStatus.Click
        On Error Resume Next
        Dim PortNumber As Long

        PortNumber = VJPort2.FindVJ("")
        If PortNumber > 0 Then
            lblStatus.Text = "Found : COM" & PortNumber

            VJPort2.SendCommand("L" & Format(ScrollLT.value, "0000"))
            VJPort2.SendCommand("R" & Format(ScrollR.value, "0000"))
            VJPort2.SendCommand("l" & Format(ScrollLB.value, "0000"))

        Else
            lblStatus.Text = "Click To Scan"
        End If

    End Sub

    ''' <summary>
    ''' Fixed commands always carry 1234 in the four-digit field.
    ''' </summary>
    Private Sub lblCamBottom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCamBottom.Click
        VJPort2.SendCommand("D1234")
    End Sub

    Private Sub lblCamTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCamTop.Click
        VJPort2.SendCommand("T1234")
    End Sub

    Private Sub ScrollMaster_ValueChanged(ByVal Value As Integer) Handles ScrollMaster.ValueChanged
        LEDbls.BackColor = Color.FromArgb(Value, Value, Value)
        VJPort2.SendCommand("E" & Format(Value, "0000"))
    End Sub

    Private Sub lblCamStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCamStop.Click
        VJPort2.SendCommand("O1234")
    End Sub

    Private Sub MotorV_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MotorV.DoubleClick
        VJPort2.SendCommand("N1234")    'turn off all motors
    End Sub


    ''' <summary>
    ''' Takes "first" or "first,second", prefilled with the label text after its first colon; empty
    ''' or zero input cancels. Val reads the leading number, so "200 , 180" gives BLAuto 200 and
    ''' BLAuto2 180.
    ''' </summary>
    Private Sub lblAutoBL_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblAutoBL.DoubleClick
        On Error Resume Next
        Dim NewValue As String
        NewValue = InputBox("New Value for Backlight for Transparency : BackLight Value", "AutoBL Value", Mid(lblAutoBL.Text, InStr(lblAutoBL.Text, ":") + 1))
        If NewValue = "" Then Exit Sub
        If Val(NewValue) = 0 Then Exit Sub
        ' Over 250 snaps to 255 and keeps any part after the comma: "252,100" becomes "255,100",
        ' and "300" becomes "255".
        If Val(NewValue) > 250 Then NewValue = 255 & Mid(NewValue, InStr(NewValue & ",", ","))
        Settings.BLAuto = Val(NewValue)
        If Settings.BLAuto > 250 Then Settings.BLAuto = 255
        INIAccess.INIWrite(IniFile, "General", "BackLight", Settings.BLAuto)
        lblAutoBL.Text = "BL :" & Settings.BLAuto
        ' Without a comma, BLAuto2 and its INI key keep their old values.
        If InStr(NewValue, ",") > 0 Then
            Settings.BLAuto2 = Val(Split(NewValue, ",")(1))
            INIAccess.INIWrite(IniFile, "General", "BackLight2", Settings.BLAuto2)
            INIAccess.INIWrite(IniFile, "General", "BackLight", Settings.BLAuto)
            lblAutoBL.Text = "BL :" & Settings.BLAuto & " , " & Settings.BLAuto2
        End If
    End Sub

    ''' <summary>
    ''' For camera type 530 in 3DHighRes or Video mode, the frame is stretched to twice the display
    ''' height. Otherwise, with rotation on, a copy is rotated and squeezed to 60 pixels in from
    ''' each side. A centre frame then marks the middle fifth: at 640x480 it sits at 256,192 and is
    ''' 128x96. The overlay is drawn last.
    ''' </summary>
    Private Sub picPreview_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picPreview.Paint
        On Error Resume Next

        If CInt(Session.CamType) = 530 And ((cmbMode.Text = "3DHighRes") Or (cmbMode.Text = "Video")) Then
            If Not Live_Image Is Nothing Then
                e.Graphics.DrawImage(Live_Image, 0, 0, Display_Width, Display_Height * 2)

            End If

        Else

            If chkRotate.CheckState = CheckState.Checked Then                  'need to rotate
                ' Rotating a clone leaves Live_Image unrotated for later paints.
                Dim rotated As Bitmap = CType(Live_Image.Clone(), Bitmap)
                rotated.RotateFlip(RotateFlipType.Rotate270FlipNone)
                If Not rotated Is Nothing Then
                    e.Graphics.DrawImage(rotated, 60, 0, Display_Width - 120, Display_Height)
                End If
                rotated.Dispose()
            Else
                If Not Live_Image Is Nothing Then
                    e.Graphics.DrawImage(Live_Image, 0, 0, Display_Width, Display_Height)

                End If
            End If
        End If

        ' Create pen.
        Dim framePen As New Pen(Color.AntiqueWhite, 0.1)
        ' Draw rectangle to screen.
        e.Graphics.DrawRectangle(framePen, New Rectangle(0.4 * Display_Width, 0.4 * Display_Height, 0.2 * Display_Width, 0.2 * Display_Height))
        framePen.Dispose()

        If Not Live_Overlay Is Nothing Then
            e.Graphics.DrawImage(Live_Overlay, 0, 0, Display_Width, Display_Height)
        End If

    End Sub

    ''' <summary>
    ''' Each press steps the zoom by script; the zoom bar is not touched here.
    ''' </summary>
    Private Sub butZoomPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butZoomPlus.Click
        On Error Resume Next
        Session.ExecuteScript("click('zoom_in')", False)
    End Sub

    Private Sub ButZoomMinus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButZoomMinus.Click
        On Error Resume Next
        Session.ExecuteScript("click('zoom_out')", False)
    End Sub

    ''' <summary>
    ''' Shows the argument order that a "measure" entry uses, matching GetMeasurementPics'
    ''' parameters.
    ''' </summary>
    Private Sub cmbTray_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbTray.TextChanged
        If cmbTray.Text.StartsWith("measure") Then SetStatus("measure BreakZoom <StartZoom> <EndZoom> <Step>")
    End Sub

    Private Sub cmbProfile_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbProfile.SelectedIndexChanged
        SetStatus("Please Wait Loading profile " & cmbProfile.SelectedItem)
        LoadSettings("Profile-" & cmbProfile.SelectedItem)
        SetStatus("")
        WaitALittle(2)
    End Sub

    ''' <summary>
    ''' The 12th character of the DeepLook mode name is the slot index. The entry keeps its text
    ''' through the first comma and takes the box text after it: "a,old" plus "new" gives "a,new".
    ''' With no comma, the entry becomes the box text alone. It is saved as key
    ''' DeepLook&lt;index&gt;.
    ''' </summary>
    Private Sub butSaveDL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSaveDL.Click
        On Error Resume Next
        Dim item As String = cmbMode.SelectedItem
        If item.StartsWith("DeepLook") Then
            item = Mid(item, 1, 12)
            Dim index As Long = Mid(cmbMode.SelectedItem.ToString, 12, 1)
            DeepLook(index) = Strings.Left(DeepLook(index), InStr(DeepLook(index), ",")) & txtDL.Text
            INIAccess.INIWrite(IniFile, "DeepLook", "DeepLook" & index.ToString, DeepLook(index))
        End If
    End Sub
End Class
