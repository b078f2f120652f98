Imports VJControl

''' <summary>
''' The start on frmWait, the main window's load from VJControl.ini, and the connect that the
''' licence checks refuse.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub SearchingWindowOpensTheMainWindowOnceTheCameraIsAttached()
        Fresh()
        ' Without the card folder the camera counts as not attached, so frmWait keeps searching.
        Directory.Delete(Card)
        Dim W As New frmWait
        W.Show()
        Assert.Equal("1", W.counter.Text)
        Assert.False(VJControl.My.MyProject.Forms.frmVJ.Visible)
        Answer(DialogResult.OK)
        ' Creating the card attaches the camera, and within 3 seconds frmWait closes and the main
        ' window is shown.
        Directory.CreateDirectory(Card)
        Assert.True(WaitFor(Function() W.IsDisposed, 3))
        Assert.True(VJControl.My.MyProject.Forms.frmVJ.Visible)
    End Sub

    <Fact>
    Public Sub MainWindowFollowsTheIni()
        Fresh()
        Dim Ini As String = Bin & "/VJControl.ini"
        INIAccess.INIWrite(Ini, "General", "AppName", "Studio")
        INIAccess.INIWrite(Ini, "General", "VJ_Automatic", "False")
        INIAccess.INIWrite(Ini, "General", "RAWEnabled", "True")
        ' Each ForceResolution value becomes a list entry after the fixed sizes and RAW: 1600 as
        ' "Force - 1600" and EHQ3000 as "EHQ - EHQ3000".
        INIAccess.INIWrite(Ini, "ForceResolution", "ForceResolution", "1600")
        INIAccess.INIWrite(Ini, "ForceResolution", "ForceResolution2", "EHQ3000")
        Dim F As frmVJ = MainWindow()
        Assert.StartsWith("Studio -  Ver : ", F.Text)
        ' With this ini, PanelAuto is hidden and AutoEnhance2 is disabled.
        Assert.False(F.PanelAuto.Visible)
        Assert.False(F.AutoEnhance2.Enabled)
        Assert.Equal({"Max", "Large(6MP)", "Big(4MP)", "Medium(2MP)", "Small(640 X 480)", "RAW", "Force - 1600", "EHQ - EHQ3000"}, F.cmbResolution.Items.Cast(Of String)())
        Assert.Equal("EHQ - EHQ3000", F.cmbResolution.Text)
    End Sub

    <Fact>
    Public Sub ConnectingIsRefusedByTheExpiryCheck()
        Fresh()
        ' The camera serial is taken from this variable, and this serial is one that the expiry
        ' check refuses.
        Environment.SetEnvironmentVariable("VJ_CAMERA_SERIAL", "6E0F5CC5F09B4F8882612129A8B8C05E")
        Dim F As frmVJ = MainWindow()
        Answer(DialogResult.OK)
        Run(F, "tmrConnect_Tick", Nothing, Nothing)
        ' The variable is cleared right after the tick so that later tests connect with the
        ' default serial.
        Environment.SetEnvironmentVariable("VJ_CAMERA_SERIAL", Nothing)
        Assert.False(F.cmdCapture.Enabled)
        Assert.False(F.cmdCapture3D.Enabled)
        Assert.False(F.picPreview.Visible)
        ' A refused connect leaves capture off, the preview hidden and the mode list empty.
        Assert.Empty(F.cmbMode.Items)
    End Sub

End Class
