<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWait
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmWait))
        Me.lblCameraStatus = New System.Windows.Forms.Label()
        Me.tmrConnect = New System.Windows.Forms.Timer(Me.components)
        Me.counter = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblCameraStatus
        '
        Me.lblCameraStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCameraStatus.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblCameraStatus.Location = New System.Drawing.Point(12, 9)
        Me.lblCameraStatus.Name = "lblCameraStatus"
        Me.lblCameraStatus.Size = New System.Drawing.Size(380, 28)
        Me.lblCameraStatus.TabIndex = 43
        Me.lblCameraStatus.Text = "Trying to detect Device - Ensure that it is on"
        Me.lblCameraStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrConnect
        '
        Me.tmrConnect.Enabled = True
        Me.tmrConnect.Interval = 1000
        '
        'counter
        '
        Me.counter.AutoSize = True
        Me.counter.Location = New System.Drawing.Point(379, 50)
        Me.counter.Name = "counter"
        Me.counter.Size = New System.Drawing.Size(13, 13)
        Me.counter.TabIndex = 44
        Me.counter.Text = "0"
        Me.counter.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(35, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(319, 13)
        Me.Label1.TabIndex = 45
        Me.Label1.Text = "If it is ON - Turn OFF - Wait 5 secs - Turn On  to Reset"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmWait
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 72)
        Me.Controls.Add(Me.counter)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblCameraStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmWait"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Searching for Device"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCameraStatus As System.Windows.Forms.Label
    Friend WithEvents tmrConnect As System.Windows.Forms.Timer
    Friend WithEvents counter As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
