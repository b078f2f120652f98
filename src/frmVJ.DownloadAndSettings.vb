' Moves captured files off the connected camera into the destination folder and turns them into
' finished images or videos according to the selected mode and resolution. It also keeps camera
' settings and named profiles in step with the INI file. DownloadAll drives the main path: it
' lists A/DCIM, downloads to a temporary name under txtDestination, takes a final name from
' GetNewFileName, then hands stills to NormalizePic and videos to the mode-specific generators or
' ffmpeg. The drop-down handlers and LoadSettings push values onto Session, and most of them
' return early when the USB error handler has cleared it. Option Compare Text makes the Select
' Case matches on mode text and extensions case-insensitive.
Option Compare Text

Imports VJControl.GlobalStuff
Imports VJControl.modTest
Imports System.IO
Imports System.IO.Ports
Imports vjUSB
Imports LibUsbDotNet
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Data.OleDb

Partial Public Class frmVJ
    Inherits System.Windows.Forms.Form

	Dim Connected As Boolean = False

	Dim VJPort As New VJSerial()

	Dim VJSize As Long = 9
	Dim isDeepLook As Boolean = False
	Dim is27MP As Boolean = False
	Dim RAWEnabled As Boolean = False
	Dim VideoEnabled As Boolean = False
	Dim CommunicationDelay As Long = 0

    Dim DeepLook(5) As String
    Dim v3DHR(5) As String

    Public LastRun As Date = Now()

    ''' <summary>
    ''' Changed only by LoadSettings, which reads it from the General section, and only for a
    ''' Powershot S90.
    ''' </summary>
    Dim PreviewMethod As Integer = 1

	''' <summary>
	''' NosFilesInSet selects the download shape: 1 is one file, a value above 1 is a burst of that
	''' many files, and -2 is a bracketed pair merged into one output. A non-empty FName replaces
	''' the generated output name.
	''' </summary>
	Private Sub DownloadAll(Optional ByVal NosFilesInSet As Long = 1, Optional ByVal FName As String = "")
        ' With On Error Resume Next, a Kill on a temp file that does not exist, or a failed
        ' transfer, does not stop the loop. Later steps then run on whatever is on disk.
        On Error Resume Next
        If Session Is Nothing Then Exit Sub
        Dim FilesOnCam As List(Of String) = Session.ListDir("A/DCIM")
		Dim DLFile As String = txtDestination.Text & "vjtemp.dl"
		For Each F As String In FilesOnCam
			' Only listing entries that contain a slash are treated as files to fetch.
			If F.LastIndexOf("/") <> -1 Then
				' Clears any leftover temp file so the next download writes a fresh copy.
				Kill(DLFile)
				Dim SaveAs As String = ""
				If Len(FName) > 0 Then
					SaveAs = FName
				Else
					' The extension comes from the camera path, upper-cased and given a leading
					' dot, so videos and stills are numbered in the same series.
					SaveAs = GetNewFileName("." & UCase(ExtensionFromPath(F)))
				End If
				Select Case cmbMode.Text
					Case "3DHighRes"
						SetStatus("Saving 3D Raw File ...")
					Case "EDIA"
						SetStatus("Downloading EDIA - Pls Wait")
					Case "360 Degree View"
						SetStatus("Downloading 360 Degree View - Pls Wait")
					Case Else
						SetStatus("Downloading Image - Pls Wait")
				End Select
				' In a burst, file ii is always FilesOnCam(ii - 1) and is saved as vjtemp.dl plus
				' ii, whatever F is. With 3, the first three listed files become vjtemp.dl1 to
				' vjtemp.dl3.
				If NosFilesInSet > 1 Then
					Dim curFile As String = ""
					Dim curBurst As String = ""
					For ii As Integer = 1 To NosFilesInSet
						curFile = DLFile & ii.ToString
						curBurst = FilesOnCam(ii - 1)
						Kill(curFile)
						Session.DownloadAndDelete(curBurst, curFile, True)
					Next
				ElseIf NosFilesInSet = -2 Then 'bracketed set saved as 1
					Dim tmpfile As String = "tmp.msk"
					Dim CamFile As String = ""
					If chkLockTransparency.Checked = False Or Len(Dir("tmp.msk")) = 0 Then
						Kill(tmpfile)
						CamFile = FilesOnCam(0)
						Session.DownloadAndDelete(CamFile, tmpfile, True)
					End If
					tmpfile = "tmp2.msk"
					Kill(tmpfile)
					CamFile = FilesOnCam(FilesOnCam.Count - 1)
					Session.DownloadAndDelete(CamFile, tmpfile, True)
					NormalizePic("tmp.msk", SaveAs, scrlZoom.value, -1, Session.CamType, False, NosFilesInSet, chkRotate.Checked)
					If Len(Dir(SaveAs)) > 0 Then
						ThumbView1.AddFile(SaveAs)
						ThumbView1.Items(ThumbView1.Items.Count - 1).EnsureVisible()
						ThumbView1.Items(ThumbView1.Items.Count - 1).Selected = True
						ThumbView1.Items(ThumbView1.Items.Count - 1).Focused = True
					End If
					' NormalizePic may also write a PNG beside the JPG, and a -back.jpg next to
					' that. Each one is added to the thumbnails only if it exists. The text
					' compare lets lower-case .jpg names match too.
					Dim PngFile As String = Replace(SaveAs, ".JPG", ".PNG", , , vbTextCompare)
					If Len(Dir(PngFile)) > 0 Then
						ThumbView1.AddFile(PngFile)
						ThumbView1.Items(ThumbView1.Items.Count - 1).EnsureVisible()
						ThumbView1.Items(ThumbView1.Items.Count - 1).Selected = True
						ThumbView1.Items(ThumbView1.Items.Count - 1).Focused = True
						If Len(Dir(Replace(PngFile, ".png", "-back.jpg", , , vbTextCompare))) > 0 Then
							ThumbView1.AddFile(Replace(PngFile, ".png", "-back.jpg", , , vbTextCompare))
						End If
					End If
					' A bracketed pair uses the whole listing, so the loop ends after one set.
					Exit For
				Else
                    Session.DownloadAndDelete(F, DLFile, True)
				End If
				' The extension of the camera file, not the temp file, decides how the download is
				' finished.
				Select Case UCase(ExtensionFromPath(F))
					Case "JPG"
						' For a Force or EHQ resolution, the text after the prefix (from index 8
						' or index 3) is passed as the resolution argument. EHQ also passes the
						' set size and never rotates.
						If cmbResolution.Text.StartsWith("Force") Then
							NormalizePic(DLFile, SaveAs, scrlZoom.value, cmbResolution.Text.Substring(8), Session.CamType, AutoEnhance.Checked, 1, chkRotate.Checked)
						ElseIf cmbResolution.Text.StartsWith("EHQ") Then
							SetStatus("Developing Digital Negative...")
							NormalizePic(DLFile, SaveAs, scrlZoom.value, cmbResolution.Text.Substring(3), Session.CamType, AutoEnhance.Checked, NosFilesInSet, False)
						Else
							' A DeepLook burst returns here before the cleanup Kill, so the
							' numbered burst files stay in the destination for later processing.
							If cmbMode.SelectedItem.ToString().StartsWith("DeepLook") And NosFilesInSet > 1 Then
								Exit Sub
							End If
							If NosFilesInSet = -2 Then
								NormalizePic("tmp.msk", SaveAs, scrlZoom.value, -1, Session.CamType, False, NosFilesInSet, False)
								Exit Sub
							End If
							' Only for this one camera serial does the resolution index map to a
							' fixed value. Index 0 gives -1, indexes 1 to 4 give the listed
							' values, and any other index leaves 0.
							If Session.CamProp.Serial = "6E0F5CC5F09B4F8882612129A8B8C05E" Then
								Dim dT As Integer = 0
								Select Case cmbResolution.SelectedIndex
									Case 0
										dT = -1
									Case 1
										dT = -2800
									Case 2
										dT = -2250
									Case 3
										dT = -1700
									Case 4
										dT = -640
								End Select
								NormalizePic(DLFile, SaveAs, scrlZoom.value, dT, Session.CamType, AutoEnhance.Checked, 1, chkRotate.Checked)
							Else
								NormalizePic(DLFile, SaveAs, scrlZoom.value, -1, Session.CamType, AutoEnhance.Checked, 1, chkRotate.Checked)
							End If
						End If
						' Output is registered only if NormalizePic produced the file. The newly
						' added item is last in the list, so Count - 1 selects and reveals it.
						If Len(Dir(SaveAs)) > 0 Then
							ThumbView1.AddFile(SaveAs)
							ThumbView1.Items(ThumbView1.Items.Count - 1).EnsureVisible()
							ThumbView1.Items(ThumbView1.Items.Count - 1).Selected = True
							ThumbView1.Items(ThumbView1.Items.Count - 1).Focused = True
							' A copy target ending in .JPG is treated as one file and overwritten
							' on every download. Any other target is treated as a folder: "D:\out"
							' becomes "D:\out\" plus the file name.
							If txtCopyTo.Text.Length > 0 Then
								If txtCopyTo.Text.EndsWith(".JPG", StringComparison.OrdinalIgnoreCase) Then
									My.Computer.FileSystem.CopyFile(SaveAs, txtCopyTo.Text, True)
								Else
									My.Computer.FileSystem.CopyFile(SaveAs, IIf(txtCopyTo.Text.EndsWith("\"), txtCopyTo.Text, txtCopyTo.Text & "\") & Path.GetFileName(SaveAs), True)
								End If
							End If

						End If
						' Removes vjtemp.dl and the burst files vjtemp.dl1, vjtemp.dl2 and so on from the destination.
						Kill(DLFile & "*")
					Case "MOV", "AVI", "MP4"
						Select Case cmbMode.Text
							Case "3DHighRes"
								If F.ToUpper().EndsWith(".THM") Then
								Else
									GenerateHR3D()
									WaitALittle(1, -1)
								End If
							Case "EDIA"
								GenerateEDIA()
								WaitALittle(1, -1)

							Case "360 Degree View"
								' The 360 generator receives the final name, so the temp file is
								' renamed first.
								Rename(DLFile, SaveAs)
								Generate360(SaveAs)
								WaitALittle(1, -1)
							Case Else
								If chkRotate.CheckState = CheckState.Checked Then
									SetStatus("Rotating Video - Pls wait")
									' The third Shell argument makes the call block until ffmpeg
									' exits. ffmpeg writes the rotated copy to SaveAs and is told
									' to overwrite it with -y.
									Call Shell("ffmpeg -i """ & DLFile & """ -vf ""transpose=cclock"" """ & SaveAs & """ -y", AppWinStyle.Hide, True)
									SetStatus("Done ")
								Else
									Rename(DLFile, SaveAs)
								End If
						End Select
					Case Else
						' Files of other types are simply renamed, but only for a single download;
						' in a burst the method ends instead.
						If NosFilesInSet = 1 Then
							Rename(DLFile, SaveAs)
						Else
							Exit Sub
						End If

				End Select
				' A burst has used up its listed files, so the loop stops here.
				If NosFilesInSet > 1 Then Exit For
			End If
		Next
	End Sub

	''' <summary>
	''' The selection is sent to the camera only when the list closes, not on each change while
	''' scrolling.
	''' </summary>
	Private Sub cmbTv_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTv.DropDownClosed
        If Session Is Nothing Then Exit Sub
        Session.TV = cmbTv.SelectedItem
	End Sub

    Private Sub cmbAV_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAV.DropDownClosed
        If Session Is Nothing Then Exit Sub
        Session.AV = cmbAV.SelectedItem
    End Sub

    Private Sub cmbISO_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbISO.DropDownClosed
        If Session Is Nothing Then Exit Sub
        Session.ISO = cmbISO.SelectedItem
    End Sub

	''' <summary>
	''' The USB error handler is attached before anything else, so a device fault during startup
	''' still reaches it. The startup path gets a trailing backslash because the INI and thumbnail
	''' database paths are built by plain concatenation.
	''' </summary>
	Public Sub New()
        MyBase.New()
		InitializeComponent()
        AddHandler UsbDevice.UsbErrorEvent, AddressOf UsbDevice_UsbErrorEvent
        Pat = System.Windows.Forms.Application.StartupPath
        If Not Pat.EndsWith("\") Then Pat += "\"
        ThumbView1.TBDataBase = Pat & "thumbs.mdb"
        IniFile = Pat & "VJControl.ini"
		LoadProfiles()
	End Sub
	''' <summary>
	''' Every INI section named Profile-Name adds Name to the profile list; Substring(8) drops the
	''' eight-character prefix.
	''' </summary>
	Private Sub LoadProfiles()
        On Error Resume Next
        Dim Sections() As String = INIAccess.GetINISectionNames(IniFile, 1000)
		For ii As Long = 0 To Sections.Length - 1
			If (Sections(ii).StartsWith("Profile-")) Then
				cmbProfile.Items.Add(Sections(ii).Substring(8))
			End If
		Next
	End Sub


	Private Sub ThumbView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThumbView1.DoubleClick
		' Item Name holds the full file path, so it can be opened directly; the delete handler
		' relies on the same thing.
		frmscreen.ShowPic(ThumbView1.FocusedItem.Name)
		frmscreen.Show()
	End Sub

	Private Sub ThumbView1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ThumbView1.KeyPress
        On Error Resume Next
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                frmscreen.ShowPic(ThumbView1.FocusedItem.Name)
                frmscreen.Show()
        End Select
	End Sub

	Private Sub ThumbView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ThumbView1.KeyUp
        On Error Resume Next

        Select Case e.KeyCode
            Case Keys.F5
                ThumbView1.Refresh()
            Case Keys.Delete

                If MessageBox.Show("Are You Sure you want To delete these pics", "Deleting Files", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.No Then Exit Sub
                ' Removing an item shrinks the selection, so index 0 always points to the next
                ' one. Because errors are ignored, a file that cannot be deleted is still removed
                ' from the list, which lets the loop end.
                Do Until ThumbView1.SelectedItems.Count = 0
                    Kill(ThumbView1.SelectedItems(0).Name)
                    ThumbView1.Items.Remove(ThumbView1.SelectedItems(0))
                Loop
		End Select
	End Sub

    Private Sub ThumbView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ThumbView1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' The dummy-capture flag is refreshed on every change. With zoom disabled, the camera is left
    ''' alone but the label still shows the value, and the pause after each move gives the camera
    ''' time to settle.
    ''' </summary>
    Private Sub scrlZoom_ValueChanged(ByVal Value As Integer) Handles scrlZoom.ValueChanged
        On Error Resume Next
        If Session Is Nothing Then Exit Sub
        Session.DummyCapOnZoom = INIAccess.Settings.DummyCaptureOnZoom
        If Not INIAccess.Settings.DisableZoom Then Session.Zoom(False) = Value
        ZoomValue.Text = "=" & Value
        If Me.ActiveControl.Name = ZoomValue.Name Then ZoomValue.SelectAll()
        WaitALittle(2, -1)
    End Sub

    ''' <summary>
    ''' The handler detaches itself first so further USB errors during shutdown do not run it again.
    ''' It then starts detectvj.exe and exits the application.
    ''' </summary>
    Private Sub UsbDevice_UsbErrorEvent(ByVal sender As Object, ByVal e As UsbError)
        RemoveHandler UsbDevice.UsbErrorEvent, AddressOf UsbDevice_UsbErrorEvent
        Session.Disconnect()
        Session = Nothing
        Connected_Device = Nothing
        tmrPreview.Enabled = False
        SetStatus("Disconnected .... waiting For Input")
        tmrConnect.Enabled = True
        Shell("detectvj.exe", AppWinStyle.NormalFocus, False)
        Application.Exit()
        Me.Close()
    End Sub

	''' <summary>
	''' Returns the first free number from 1 to FileNameCount, zero-padded to four digits. With
	''' numbers 0001 to 0003 already taken, it returns number 0004 with the given extension. It
	''' returns an empty string when every number is taken, and FileNameCount defaults to 2000 in
	''' LoadSettings.
	''' </summary>
	Private Function GetNewFileName(Optional ByVal Ext As String = ".JPG") As String
		For i As Integer = 1 To CInt(FileNameCount)
            If Dir(txtDestination.Text & ImgPrefix & Format(i, "0000") & Ext) = "" Then
                Return txtDestination.Text & ImgPrefix & Format(i, "0000") & Ext
            End If
        Next
		MsgBox("Cannot Generate New Filename - Increase FilenameCount In VJControl.ini")
		Return ""
    End Function

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Folder1.SelectedPath = txtDestination.Text
        Folder1.ShowDialog()
        txtDestination.Text = Folder1.SelectedPath
        ' Other methods append file names directly to the destination, so it must end in a
        ' backslash.
        If Not txtDestination.Text.EndsWith("\") Then txtDestination.Text &= "\"
        ThumbView1.Clear()
        If Not ChkCurrentOnly.Checked Then ThumbView1.AddFolder(txtDestination.Text)
    End Sub

	''' <summary>
	''' Writes the current state under the given section. LEDARM keeps only the red channel, because
	''' LoadSettings rebuilds a grey from that one value. FileNameCount and PreviewMethod are read
	''' but never written here.
	''' </summary>
	Private Sub SaveSettings(ByVal SettingName As String)

        INIAccess.INIWrite(IniFile, SettingName, "ShootingMode", cmbMode.SelectedItem)
        INIAccess.INIWrite(IniFile, SettingName, "Resolution", cmbResolution.SelectedItem)
        INIAccess.INIWrite(IniFile, SettingName, "TV", cmbTv.SelectedItem)
        INIAccess.INIWrite(IniFile, SettingName, "AV", cmbAV.SelectedItem)
        INIAccess.INIWrite(IniFile, SettingName, "ISO", cmbISO.SelectedItem)
        INIAccess.INIWrite(IniFile, SettingName, "SaveTo", txtDestination.Text)
        INIAccess.INIWrite(IniFile, SettingName, "CopyTo", txtCopyTo.Text)
        INIAccess.INIWrite(IniFile, SettingName, "DebugMode", DebugMode)
        INIAccess.INIWrite(IniFile, SettingName, "Zoom", scrlZoom.value)

        INIAccess.INIWrite(IniFile, SettingName, "AutoEnhance", AutoEnhance.Checked)
        INIAccess.INIWrite(IniFile, SettingName, "AutoEnhance2", AutoEnhance2.Checked)
        INIAccess.INIWrite(IniFile, SettingName, "ShowCurrentThumbsOnly", ChkCurrentOnly.CheckState)

        INIAccess.INIWrite(IniFile, SettingName, "LEDARM", LEDarm.BackColor.R)
        INIAccess.INIWrite(IniFile, SettingName, "BackLight", ScrollBL.value)
        INIAccess.INIWrite(IniFile, SettingName, "LeftTopLight", ScrollLT.value)
        INIAccess.INIWrite(IniFile, SettingName, "LeftBottomLight", ScrollLB.value)
        INIAccess.INIWrite(IniFile, SettingName, "RightLight", ScrollR.value)
        INIAccess.INIWrite(IniFile, SettingName, "AutoBL", lblAutoBL.Text)
        If txtDL.Visible Then
            INIAccess.INIWrite(IniFile, SettingName, "DefaultDL", txtDL.Text)
        End If
    End Sub
    ''' <summary>
    ''' Preview updates are turned off before any setting changes. The S90 preview method is read
    ''' even when no profile name is given.
    ''' </summary>
    Private Sub LoadSettings(ByVal SettingName As String)
        On Error Resume Next
        Session.UpdatePreviewToSettings = False

        If Session.CamProp.mCam = vjUSB.CHDKPTPRemote.CamModel.Powershot_S90 Then
            PreviewMethod = INIAccess.INIRead(IniFile, "General", "PreviewMethod", -10, True)
        End If
        If SettingName.Length = 0 Then Exit Sub
        txtDestination.Text = INIAccess.INIRead(IniFile, SettingName, "SaveTo", Pat, True)
        txtCopyTo.Text = INIAccess.INIRead(IniFile, SettingName, "CopyTo", "", True)
        cmbMode.Text = INIAccess.INIRead(IniFile, SettingName, "ShootingMode", "Manual", False)
        cmbResolution.Text = INIAccess.INIRead(IniFile, SettingName, "Resolution", "Max", False)
        cmbTv.Text = INIAccess.INIRead(IniFile, SettingName, "TV", "1/15", False)
        cmbAV.Text = INIAccess.INIRead(IniFile, SettingName, "AV", "8.0", False)
        cmbISO.Text = INIAccess.INIRead(IniFile, SettingName, "ISO", "40", False)
        cmbMode.SelectedItem = cmbMode.Text
        ' The mode handler is called directly so that loading a profile applies the mode just as a
        ' user selection would.
        cmbMode_DropDownClosed(Nothing, Nothing)
        DebugMode = INIAccess.INIRead(IniFile, SettingName, "DebugMode", 0, False)
        If DebugMode > 0 Then
            Button1.Visible = True
        End If
        ' -1 means no stored zoom, which leaves the scrollbar as it is.
        Dim tZoom As Long = INIAccess.INIRead(IniFile, SettingName, "Zoom", "-1", False)
        If tZoom <> -1 Then
            scrlZoom.value = tZoom
        End If
        AutoEnhance.Checked = CBool(INIAccess.INIRead(IniFile, SettingName, "AutoEnhance", False, False))
        AutoEnhance2.Checked = CBool(INIAccess.INIRead(IniFile, SettingName, "AutoEnhance2", False, False))
        ChkCurrentOnly.Checked = CBool(INIAccess.INIRead(IniFile, SettingName, "ShowCurrentThumbsOnly", True, False))
        FileNameCount = INIAccess.INIRead(IniFile, SettingName, "FileNameCount", 2000, True)
        Dim ArmLevel As String = INIAccess.INIRead(IniFile, SettingName, "LEDARM", 0, True)
        ' One stored level is used for all three channels, for example 128 gives the colour (128,
        ' 128, 128).
        LEDarm.BackColor = Color.FromArgb(CInt(ArmLevel), CInt(ArmLevel), CInt(ArmLevel))

        WaitALittle(2, -1)

        ' Setting each light's value does not send it, so each handler is called by hand, with a
        ' pause between lights.
        ScrollBL.value = INIAccess.INIRead(IniFile, SettingName, "BackLight", 0, True)
        ScrollBL_ValueChanged(ScrollBL.value)
        WaitALittle(2, -1)
        ScrollLT.value = INIAccess.INIRead(IniFile, SettingName, "LeftTopLight", 0, True)
        ScrollLT_ValueChanged(ScrollLT.value)

        WaitALittle(2, -1)
        ScrollLB.value = INIAccess.INIRead(IniFile, SettingName, "LeftBottomLight", 0, True)
        ScrollLB_ValueChanged(ScrollLB.value)

        WaitALittle(2, -1)
        ScrollR.value = INIAccess.INIRead(IniFile, SettingName, "RightLight", 0, True)
        ScrollR_ValueChanged(ScrollR.value)

        lblAutoBL.Text = INIAccess.INIRead(IniFile, SettingName, "AutoBL", lblAutoBL.Text, True)
        If txtDL.Visible Then
            txtDL.Text = INIAccess.INIRead(IniFile, SettingName, "DefaultDL", txtDL.Text, True)
        End If

    End Sub
End Class
