' DesignerGenerated marks this partial class as form-designer output. The plain Dim fields above
' components are class-level state, and Dim at class level makes them Private.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmVJ
    Inherits System.Windows.Forms.Form

    Dim NoRotate As Boolean
    Dim Pat As String
    Dim Path3D As String
    ''' <summary>
    ''' Set once the destination folder's thumbnails have been loaded on start.
    ''' </summary>
    Dim ThumbsLoaded As Boolean
    Dim Connected_Device As vjUSB.CHDKPTP.CHDKPTPDevice
    Dim Session As vjUSB.CHDKPTPRemote.cSessionMN
    Dim VJPort2 As VJAuto.ClsMegReg
    Dim Live_Image As Bitmap
    Dim Live_Overlay As Bitmap
    Dim Display_Width As Integer
    Dim Display_Height As Integer
    Dim Mode3D As Integer
    Dim FPS As Long
    Dim DebugMode As Long
    ''' <summary>
    ''' UseAuto is typed Object, so member calls through it are late-bound and resolved at run time
    ''' rather than checked when compiling.
    ''' </summary>
    Dim UseAuto As Object
    Dim FileNameCount As String
    Dim ImgPrefix As String

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this method by default.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures MyBase.Dispose still runs if disposing the components throws, so the
        ' form's own resources are released either way.
        Try
            ' The components are disposed only on an explicit Dispose (disposing True), not during
            ' finalization. components can be Nothing when the form holds no non-visual
            ' components.
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' The designer adds non-visual components to this container, and the Dispose override releases
    ''' them all together.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents on each designer field lets handlers attach through Handles clauses. Assigning a
    ''' new object to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents ChkLockExposure As System.Windows.Forms.CheckBox
    Friend WithEvents ZoomValue As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents AutoEnhance2 As System.Windows.Forms.CheckBox
    Friend WithEvents PanelAuto As System.Windows.Forms.Panel
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkRotate As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents MotorV As System.Windows.Forms.PictureBox
    Friend WithEvents MotorH As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents LEDbl As System.Windows.Forms.PictureBox
    Friend WithEvents LEDarm As System.Windows.Forms.PictureBox
    Friend WithEvents LEDRight As System.Windows.Forms.PictureBox
    Friend WithEvents LEDLBottom As System.Windows.Forms.PictureBox
    Friend WithEvents LEDLtop As System.Windows.Forms.PictureBox
    Friend WithEvents ScrollBL As ScrollSlow
    Friend WithEvents ScrollMaster As ScrollSlow
    Friend WithEvents ScrollLB As ScrollSlow
    Friend WithEvents ScrollR As ScrollSlow
    Friend WithEvents ScrollLT As ScrollSlow
    Friend WithEvents picLink As System.Windows.Forms.PictureBox
    Friend WithEvents lblCamStop As System.Windows.Forms.Label
    Friend WithEvents lblCamBottom As System.Windows.Forms.Label
    Friend WithEvents lblCamTop As System.Windows.Forms.Label
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents lblAutoBL As System.Windows.Forms.Label
    Friend WithEvents txtDL As System.Windows.Forms.TextBox
    ''' <summary>
    ''' BackgroundWorker raises ProgressChanged and RunWorkerCompleted on the thread that started
    ''' it, while DoWork runs on a pool thread and must not touch these controls.
    ''' </summary>
    Friend WithEvents Worker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents LEDbls As System.Windows.Forms.PictureBox
    Friend WithEvents chkUseVS As System.Windows.Forms.CheckBox
    Friend WithEvents chkLockTransparency As System.Windows.Forms.CheckBox
    Friend WithEvents ButZoomMinus As System.Windows.Forms.Button
    Friend WithEvents butZoomPlus As System.Windows.Forms.Button
    Friend WithEvents butSaveDL As System.Windows.Forms.Button

End Class
