Imports VJControl

''' <summary>
''' Zoom, focus, profiles, the camera's buttons and script box, the tray commands and the USB
''' error, behind the licence check.
''' </summary>
Public Class ControlTests

    <Fact>
    Public Sub ZoomAndFocusReachTheCamera()
        Fresh()
        Dim F As frmVJ = Behind()
        ' A value set from code is reported at once, so the session zoom and the box, written with
        ' a leading "=", follow without delay.
        F.scrlZoom.value = 5
        Assert.Equal(5, Session(F).Zoom)
        Assert.Equal("=5", F.ZoomValue.Text)
        F.ZoomValue.Text = "7"
        ' Return in the zoom box sends the typed number as the zoom.
        Run(F, "ZoomValue_KeyPress", F.ZoomValue, New KeyPressEventArgs(ChrW(Keys.Return)))
        Assert.Equal(7, Session(F).Zoom)
        F.ZoomValue.Text = "=9"
        ' With "=9" in the box, "." ignores the "=", sets zoom 9 and then captures, so
        ' VJIMG0001.JPG appears.
        Run(F, "ZoomValue_KeyPress", F.ZoomValue, New KeyPressEventArgs("."c))
        Assert.Equal(9, Session(F).Zoom)
        Assert.True(File.Exists(Pics & "VJIMG0001.JPG"))
        ' "." in an empty box: zoom 0, then the capture.
        F.ZoomValue.Text = ""
        Run(F, "ZoomValue_KeyPress", F.ZoomValue, New KeyPressEventArgs("."c))
        Assert.Equal(0, Session(F).Zoom)
        Assert.True(File.Exists(Pics & "VJIMG0002.JPG"))
        ' "-" in the zoom box is expected to end with AutoEnhance2 checked.
        Run(F, "ZoomValue_KeyPress", F.ZoomValue, New KeyPressEventArgs("-"c))
        Assert.True(F.AutoEnhance2.Checked)
        ' Turning autofocus off reads the camera's focus into FocusValue, and the focus slider
        ' takes the same number.
        F.AutoFocus.Checked = False
        Assert.Equal(Session(F).ExecuteScript("return get_focus()", False), F.FocusValue.Text)
        Assert.Equal(CInt(F.FocusValue.Text), F.scrlFocus.value)
        F.FocusValue.Text = "9000"
        ' Enter on KeyUp sends 9000 to the camera, and the slider follows it.
        Run(F, "FocusValue_KeyUp", F.FocusValue, New KeyEventArgs(Keys.Enter))
        Assert.Equal("9000", Session(F).ExecuteScript("return get_focus()", False))
        Assert.Equal(9000, F.scrlFocus.value)
    End Sub

    <Fact>
    Public Sub ProfilesAreAddedSelectedAndDeleted()
        Fresh()
        ' Manual mode is chosen so that the Tv and ISO lists can be changed.
        Dim F As frmVJ = Behind("Manual")
        ' Yes answers the dialogs that the profile buttons open from here on.
        Answer(DialogResult.Yes)
        F.cmbTv.SelectedIndex = 2
        F.cmbISO.SelectedIndex = 1
        Run(F, "LEDarm_Click", Nothing, Nothing)
        F.cmbProfile.Text = "Rings"
        Run(F, "cmdAddProfile_Click", Nothing, Nothing)
        ' LEDarm sends A0255 on one click, so clicking again after the save changes the arm light;
        ' choosing the profile must bring back the saved white.
        Run(F, "LEDarm_Click", Nothing, Nothing)
        Dim Tv As String = F.cmbTv.Text
        F.cmbTv.SelectedIndex = 0
        F.cmbISO.SelectedIndex = 0
        ' The selection is cleared first, so choosing Rings is a real change and its saved values
        ' are applied.
        F.cmbProfile.SelectedIndex = -1
        F.cmbProfile.SelectedItem = "Rings"
        Assert.Equal(Tv, F.cmbTv.Text)
        Assert.Equal(Tv, Session(F).TV)
        Assert.Equal(F.cmbISO.Items(1), Session(F).ISO)
        Assert.Equal(Color.FromArgb(255, 255, 255), F.LEDarm.BackColor)
        Run(F, "cmdDeleteProfile_Click", Nothing, Nothing)
        Assert.DoesNotContain("Rings", F.cmbProfile.Items.Cast(Of String))
        Assert.DoesNotContain("Profile-Rings", INIAccess.GetINISectionNames(Bin & "/VJControl.ini", 1000))
        Tv = F.cmbTv.Text
        ' Closing writes the current Tv into the Profile-LastUsed section of VJControl.ini.
        F.Close()
        Assert.Equal(Tv, INIAccess.INIRead(Bin & "/VJControl.ini", "Profile-LastUsed", "TV", "", False))
    End Sub

    <Fact>
    Public Sub CameraButtonsScriptBoxAndDisconnect()
        Fresh()
        Dim F As frmVJ = Behind()
        F.txtScript.Text = "set_focus(1234) return get_focus()"
        ' ChrW(13) is Enter, which runs the script on the camera and shows its reply.
        Run(F, "txtScript_KeyPress", F.txtScript, New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("1234", F.scriptOutput.Text)
        Run(F, "butZoomPlus_Click", Nothing, Nothing)
        Assert.Equal(1, Session(F).Zoom)
        ' butSave leaves the session in place but disconnected.
        Run(F, "butSave_Click", Nothing, Nothing)
        Assert.False(Session(F).Connected)
        ' Button2 drops the session altogether.
        Run(F, "Button2_Click", Nothing, Nothing)
        Assert.Null(Session(F))
        ' Enter in the script box with no camera leaves the last reply.
        Run(F, "txtScript_KeyPress", F.txtScript, New KeyPressEventArgs(ChrW(13)))
        Assert.Equal("1234", F.scriptOutput.Text)
        ' With the session gone, the connect timer is running again; it is stopped here so it does
        ' not reconnect while later tests run.
        Assert.True(F.tmrConnect.Enabled)
        F.tmrConnect.Enabled = False
    End Sub

    <Fact>
    Public Sub TrayCommandsShowPanelsSerialActivationAndCalibration()
        Fresh()
        Dim F As frmVJ = Behind()
        Answer(DialogResult.OK)
        ' Each tray command is typed into cmbTray and sent with Enter.
        Dim Tray = Sub(Text As String)
                       F.cmbTray.Text = Text
                       Run(F, "cmbTray_KeyPress", F.cmbTray, New KeyPressEventArgs(ChrW(13)))
                   End Sub
        Tray("butons")
        Assert.True(F.pnlButtons.Visible)
        Tray("show")
        Assert.True(F.txtScript.Visible)
        Assert.False(F.pnlButtons.Visible)
        Tray("srno")
        Assert.Equal(Session(F).CamProp.Serial, F.txtScript.Text)
        ' "Check" followed by text writes that text into A.TXT on the card.
        Tray("CheckABC123")
        Assert.Equal("ABC123", File.ReadAllText(Card & "/A.TXT"))
        ' This command is expected to give exactly three calibration shots, M000 to M002, in the
        ' ~Caliberation folder.
        Tray("measure 1 0 2 1")
        Assert.Equal({"M000.jpg", "M001.jpg", "M002.jpg"}, Directory.GetFiles(Pics & "~Caliberation").Select(Function(P) Path.GetFileName(P)).OrderBy(Function(P) P))
    End Sub

    <Fact>
    Public Sub RemovingTheCameraEndsTheSession()
        Fresh()
        ' Only this test's window listens, as the one window of the program does.
        GetType(LibUsbDotNet.UsbDevice).GetField("UsbErrorEventEvent", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        Dim F As frmVJ = Behind()
        ' The timer is stopped so that the one tick below is the only one.
        F.tmrPreview.Enabled = False
        ' Deleting the card folder is how the camera is removed.
        Directory.Delete(Card, True)
        Run(F, "tmrPreview_Tick", Nothing, Nothing)
        Assert.Null(Session(F))
        ' Losing the camera drops the session and also disposes the window.
        Assert.True(F.IsDisposed)
    End Sub

End Class
