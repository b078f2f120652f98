Imports VJControl

''' <summary>
''' The lights and motors on the stand-in controller, and the live preview and camera settings.
''' </summary>
Public Class LightTests

    <Fact>
    Public Sub SlidersTogglesAndMotorsSendTheirCommands()
        Fresh()
        Dim F As frmVJ = MainWindow()
        ' COM3 is emptied so that only this test's commands are compared.
        File.WriteAllText(Ports & "/COM3", "")
        F.ScrollLT.value = 128
        F.ScrollR.value = 7
        F.ScrollLB.value = 30
        F.ScrollBL.value = 255
        F.ScrollMaster.value = 90
        ' LEDLBottom is clicked twice, and the log shows it switching on (l0255) and then off
        ' (l0000).
        For Each Click As String In {"LEDLBottom_Click", "LEDLBottom_Click", "LEDarm_Click", "MotorV_Click", "MotorH_Click", "MotorV_DoubleClick", "lblCamTop_Click", "lblCamBottom_Click", "lblCamStop_Click"}
            Run(F, Click, Nothing, Nothing)
        Next
        ' Each slider sends a letter and its value in four digits, so ScrollLT at 128 gives L0128;
        ' the nine clicks then add one command each, in click order.
        Assert.Equal("L0128 R0007 l0030 B0255 E0090 l0255 l0000 A0255 M0255 m0255 N1234 T1234 D1234 O1234", Sent().Replace(vbLf, " ").Trim())
        ' LEDLtop's colour follows its slider, so 128 gives grey 128,128,128.
        Assert.Equal(Color.FromArgb(128, 128, 128), F.LEDLtop.BackColor)
    End Sub

    <Fact>
    Public Sub StatusLabelScanReportsThePortOrClickToScan()
        Fresh()
        Dim F As frmVJ = MainWindow()
        ' Loading the window finds the COM3 that Fresh wrote.
        Assert.Equal("Found : COM3", F.lblStatus.Text)
        Assert.True(F.PanelAuto.Visible)
        File.Delete(Ports & "/COM3")
        ' With no port left, a click on the label scans and reports Click To Scan.
        Run(F, "lblStatus_Click", Nothing, Nothing)
        Assert.Equal("Click To Scan", F.lblStatus.Text)
        F.ScrollLT.value = 40
        File.WriteAllText(Ports & "/COM5", "")
        Run(F, "lblStatus_Click", Nothing, Nothing)
        Assert.Equal("Found : COM5", F.lblStatus.Text)
        ' Once COM5 is found, the lights are sent to it, ScrollLT's 40 included and the other two
        ' at 0.
        Assert.Equal("L0040 R0000 l0000", File.ReadAllText(Ports & "/COM5").Replace(vbLf, " ").Trim())
    End Sub

    <Fact>
    Public Sub BacklightValuesFromTheDialogAreStored()
        Fresh()
        Dim F As frmVJ = MainWindow()
        ' "200,80" is typed into the input box, and its two numbers go to BackLight and
        ' BackLight2.
        Answer(DialogResult.OK, "200,80")
        Run(F, "lblAutoBL_DoubleClick", Nothing, Nothing)
        Assert.Equal("BL :200 , 80", F.lblAutoBL.Text)
        Assert.Equal("200", INIAccess.INIRead(Bin & "/VJControl.ini", "General", "BackLight", "", False))
        Assert.Equal("80", INIAccess.INIRead(Bin & "/VJControl.ini", "General", "BackLight2", "", False))
        Answer(DialogResult.OK, "300")
        Run(F, "lblAutoBL_DoubleClick", Nothing, Nothing)
        ' 300 is held at 255, and a single number is shown on its own.
        Assert.Equal("BL :255", F.lblAutoBL.Text)
    End Sub

    <Fact>
    Public Sub PreviewShowsTheLiveImageAndTheCombosReachTheCamera()
        Fresh()
        Dim F As frmVJ = Behind("Manual")
        ' One preview tick fetches a live image and a display width.
        Run(F, "tmrPreview_Tick", Nothing, Nothing)
        Assert.NotNull(Priv(F, "Live_Image"))
        Assert.True(Priv(F, "Display_Width") > 0)
        Assert.True(F.cmbTv.Enabled)
        F.cmbTv.SelectedIndex = 3
        Run(F, "cmbTv_DropDownClosed", Nothing, Nothing)
        Assert.Equal(F.cmbTv.Text, Session(F).TV)
        F.cmbResolution.SelectedItem = "Small(640 X 480)"
        Run(F, "cmbResolution_DropDownClosed", Nothing, Nothing)
        F.cmdCapture_Click(Nothing, Nothing)
        ' The Small(640 X 480) resolution gives a picture of exactly 640x480.
        Assert.Equal(New Size(640, 480), PicSize(Pics & "VJIMG0001.JPG"))
        F.cmbMode.SelectedItem = "Auto"
        Run(F, "cmbMode_DropDownClosed", Nothing, Nothing)
        ' Switching back to Auto disables the Tv list and the 3D capture button.
        Assert.False(F.cmbTv.Enabled)
        Assert.False(F.cmdCapture3D.Enabled)
    End Sub

End Class
