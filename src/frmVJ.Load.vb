' Form load and shutdown for the main window. On load it fills Settings and globals from IniFile,
' with a default for each key, and decides whether the automatic device path is on, from the
' VJ_Automatic value. When it is on, a ClsMegReg object finds or is given a COM port, which is
' shown in lblStatus. The load also fills cmbResolution and loads the destination folder's
' thumbnails once. Closing passes "Profile-LastUsed" to SaveSettings, and disposal calls
' EndSession. Option Compare Text makes = comparisons ignore case, so "na" matches "NA", but
' StartsWith("EHQ") stays case-sensitive.
Option Compare Text
Imports vjUSB
Imports LibUsbDotNet
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports VJAuto
Imports System.Text

Partial Public Class frmVJ
    Inherits System.Windows.Forms.Form

    Private Sub frmVJ_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Disposed
        EndSession()
    End Sub

    Private Sub frmVJ_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' On Error Resume Next lets each later statement run even when an earlier one raises an
        ' error.
        On Error Resume Next

        Session.Disconnect()
        If Session Is Nothing Then Exit Sub
        SaveSettings("Profile-LastUsed")


    End Sub

    Private Sub frmVJ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With On Error Resume Next, a failing INIRead or conversion skips only that statement, so
        ' the rest of the load still runs.
        On Error Resume Next


        Settings.cmdArmLight = INIRead(IniFile, "ControlCommands", "CommandArmLight", "A", True)
        Settings.cmdBackLit = INIRead(IniFile, "ControlCommands", "CommandBackLight", "B", True)
        Settings.cmdCameraPower = INIRead(IniFile, "ControlCommands", "CommandCamPower", "C", True)
        Settings.cmdCameraReset = INIRead(IniFile, "ControlCommands", "CommandCamReset", "c", True)

        Settings.cmdLeftTop = INIRead(IniFile, "ControlCommands", "CommandLeftTopLight", "L", True)
        Settings.cmdLeftBottom = INIRead(IniFile, "ControlCommands", "CommandLeftBottomLight", "l", True)
        Settings.cmdRight = INIRead(IniFile, "ControlCommands", "CommandRightLight", "R", True)

        Settings.cmdMotorV = INIRead(IniFile, "ControlCommands", "CommandMotorV", "M", True)
        Settings.cmdMotorH = INIRead(IniFile, "ControlCommands", "CommandMotorH", "m", True)

        Settings.DisableZoom = INIRead(IniFile, "General", "DisableZoom", "False", True)

        Settings.BLAuto = INIRead(IniFile, "General", "BackLight", 100, True)
        lblAutoBL.Text = "BL :" & Settings.BLAuto

        Settings.BLAuto2 = INIRead(IniFile, "General", "BackLight2", 0, True)
        ' A BackLight2 of zero shows only the first value. Otherwise both are shown: BackLight 100
        ' with BackLight2 40 gives "BL :100 , 40".
        If Settings.BLAuto2 = 0.0F Then

        Else
            lblAutoBL.Text = "BL :" & Settings.BLAuto & " , " & Settings.BLAuto2

        End If


        Settings.AppName = INIRead(IniFile, "General", "AppName", "VirtuaJewel 3D", True)
        Settings.DummyCaptureOnZoom = INIRead(IniFile, "General", "DummyCapOnZoom", "False", True)
        Session.DummyCapOnZoom = Settings.DummyCaptureOnZoom


        Me.Text = Settings.AppName & " -  Ver : " & _
                My.Application.Info.Version.ToString

        VJSize = INIRead(IniFile, "General", "VJSize", 9, True)
        CommunicationDelay = INIRead(IniFile, "General", "CommunicationDelay", 150, True)

        UseAuto = INIRead(IniFile, "General", "VJ_Automatic", "False", True)

        If UseAuto = True Then

            VJPort2 = New ClsMegReg
            PanelAuto.Visible = True
            Me.VJPort.isEnabled = True
            Me.AutoEnhance2.Enabled = True

        Else '- Part Of Future Feature : Allow Customer To Enter Number Of Port
            If Val(UseAuto) > 0 Then

                VJPort2 = New ClsMegReg
                PanelAuto.Visible = True
                Me.VJPort.isEnabled = True
                Me.AutoEnhance2.Enabled = True
            Else
                VJPort2 = Nothing
                PanelAuto.Visible = False
                Me.VJPort.isEnabled = False
                Me.AutoEnhance2.Enabled = False
            End If

        End If

        ImgPrefix = INIRead(IniFile, "General", "ImagePrefix", "VJIMG", True)

        ' Calls the resize handler directly, with no sender or arguments, after PanelAuto
        ' visibility has been set.
        frmVJ_Resize(Nothing, Nothing)

        LoadResolutions()

        If UseAuto = True Then

            ' FindVJ runs only in the True case and needs the VJPort2 instance created above. A
            ' resulting VJPort of zero or less turns UseAuto off.
            VJPort2.FindVJ("")

            If VJPort2.VJPort > 0 Then

                lblStatus.Text = "Found : COM" & VJPort2.VJPort
                lblStatus.Tag = VJPort2.VJPort
                lblStatus.Refresh()

            Else

                UseAuto = False 'No VJ
            End If
        Else

            If Val(UseAuto) > 0 Then

                ' Uses the configured number directly without searching. For example, "3" gives
                ' VJPort 3, lblStatus "Found : COM3" and Tag 3.
                VJPort2.VJPort = CInt(Val(UseAuto))

                If VJPort2.VJPort > 0 Then

                    lblStatus.Text = "Found : COM" & VJPort2.VJPort
                    lblStatus.Tag = VJPort2.VJPort
                    lblStatus.Refresh()

                Else

                    UseAuto = False 'No VJ
                End If
            End If
        End If

        'Force Load Thumbs for Current Session Folders ----

        If ThumbsLoaded = False Then

            ' Setting the flag before loading means the thumbnail load runs only once while the
            ' flag stays True.
            ThumbsLoaded = True

            ThumbView1.Clear()

            If (ChkCurrentOnly.Checked = False) Then

                ThumbView1.AddFolder(txtDestination.Text)

            End If

        End If

    End Sub

    Private Sub LoadResolutions()

        ' Clearing first keeps repeated calls from adding duplicate entries.
        cmbResolution.Items.Clear()

        cmbResolution.Items.Add("Max")
        cmbResolution.Items.Add("Large(6MP)")
        cmbResolution.Items.Add("Big(4MP)")
        cmbResolution.Items.Add("Medium(2MP)")
        cmbResolution.Items.Add("Small(640 X 480)")

        RAWEnabled = INIRead(IniFile, "General", "RAWEnabled", "False", True)

        If RAWEnabled Then cmbResolution.Items.Add("RAW")

        Dim ForcedResolution As String = INIRead(IniFile, "ForceResolution", "ForceResolution", "NA", True)


        ' "NA", the default, means the key is absent, so nothing is added. An unnumbered value
        ' starting with EHQ is added as is, and any other value gets the "Force - " prefix.
        If ForcedResolution = "NA" Then

        ElseIf ForcedResolution.StartsWith("EHQ") Then

            cmbResolution.Items.Add(ForcedResolution)
            cmbResolution.Text = ForcedResolution

        Else

            cmbResolution.Items.Add("Force - " & ForcedResolution)
            cmbResolution.Text = ("Force - " & ForcedResolution)

        End If


        ' Reads ForceResolution1 to ForceResolution5. Each entry found also sets Text, so the last
        ' one read becomes the selection. For example, "EHQ1" becomes "EHQ - EHQ1".
        For lngIter As Long = 1 To 5

            ForcedResolution = INIRead(IniFile, "ForceResolution", "ForceResolution" & lngIter.ToString, "NA", True)


            If ForcedResolution = "NA" Then

            ElseIf ForcedResolution.StartsWith("EHQ") Then

                cmbResolution.Items.Add("EHQ - " & ForcedResolution)
                cmbResolution.Text = ("EHQ - " & ForcedResolution)

            Else

                cmbResolution.Items.Add("Force - " & ForcedResolution)
                cmbResolution.Text = ("Force - " & ForcedResolution)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Converts each byte to two uppercase hex digits, so {10, 255} gives "0AFF" and an empty array
    ''' gives "".
    ''' </summary>
    Private Function ByteArrayToString(ByVal arrInput() As Byte) As String

        Dim strOutput As New StringBuilder(arrInput.Length)

        For i As Integer = 0 To arrInput.Length - 1

            strOutput.Append(arrInput(i).ToString("X2"))

        Next

        Return strOutput.ToString()

    End Function


    ''' <summary>
    ''' Joins the AESDECtxt output of vjcontrol.bct and vjcontrol.act under Pat, then turns line
    ''' breaks into commas to give one comma-separated list. Because of On Error Resume Next, a
    ''' failed read or decode does not stop the method, which returns whatever string has been
    ''' built.
    ''' </summary>
    Private Function GetSrNoList() As String
        On Error Resume Next

        Dim str As String = modTest.AESDECtxt(My.Computer.FileSystem.ReadAllText(Pat & "vjcontrol.bct"), "")
        str = str + modTest.AESDECtxt(My.Computer.FileSystem.ReadAllText(Pat & "vjcontrol.act"), "")

        If Len(str) > 0 Then
            str = Replace(str, vbCrLf, ",")
        End If

        Return str

    End Function

End Class
