Partial Class frmVJ
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmbProfile As System.Windows.Forms.ComboBox
    Friend WithEvents cmbResolution As System.Windows.Forms.ComboBox
    Friend WithEvents cmbMode As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTv As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAV As System.Windows.Forms.ComboBox
    Friend WithEvents cmbISO As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTray As System.Windows.Forms.ComboBox
    Friend WithEvents txtDestination As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents EvalWB As System.Windows.Forms.Button
    Friend WithEvents tmrPreview As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdCapture As System.Windows.Forms.Button
    Friend WithEvents cmdCapture3D As System.Windows.Forms.Button
    Friend WithEvents cmdAddProfile As System.Windows.Forms.Button
    Friend WithEvents cmdDeleteProfile As System.Windows.Forms.Button
    Friend WithEvents panelCapture As System.Windows.Forms.Panel
    Friend WithEvents ThumbView1 As VJControl.ThumbView
    Friend WithEvents scrlZoom As VJControl.ScrollSlow
    Friend WithEvents Folder1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents txtScript As System.Windows.Forms.TextBox
    Friend WithEvents scriptOutput As System.Windows.Forms.Label
    Friend WithEvents butcamS As System.Windows.Forms.Button
    Friend WithEvents tmrConnect As System.Windows.Forms.Timer
    Friend WithEvents lblCameraStatus As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents butCamRight As System.Windows.Forms.Button
    Friend WithEvents butCamLeft As System.Windows.Forms.Button
    Friend WithEvents butCamDown As System.Windows.Forms.Button
    Friend WithEvents butCamUP As System.Windows.Forms.Button
    Friend WithEvents butCamD As System.Windows.Forms.Button
    Friend WithEvents butCamM As System.Windows.Forms.Button
    Friend WithEvents butSave As System.Windows.Forms.Button
    Friend WithEvents txtCopyTo As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowseCopy As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents tmrFPS As System.Windows.Forms.Timer
    Friend WithEvents chkLockFocus As System.Windows.Forms.CheckBox
    Friend WithEvents scrlFocus As VJControl.ScrollSlow
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents AutoFocus As System.Windows.Forms.CheckBox
    Friend WithEvents FocusValue As System.Windows.Forms.TextBox
    Friend WithEvents tmrKeepAlive As System.Windows.Forms.Timer
    Friend WithEvents AutoEnhance As System.Windows.Forms.CheckBox
    Friend WithEvents ChkCurrentOnly As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label

End Class
