<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmscreen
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
Me.PicMain = New System.Windows.Forms.PictureBox()
Me.Label1 = New System.Windows.Forms.Label()
CType(Me.PicMain,System.ComponentModel.ISupportInitialize).BeginInit
Me.SuspendLayout
'
'PicMain
'
Me.PicMain.Location = New System.Drawing.Point(166, 82)
Me.PicMain.Name = "PicMain"
Me.PicMain.Size = New System.Drawing.Size(439, 242)
Me.PicMain.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
Me.PicMain.TabIndex = 0
Me.PicMain.TabStop = false
'
'Label1
'
Me.Label1.Dock = System.Windows.Forms.DockStyle.Bottom
Me.Label1.ForeColor = System.Drawing.Color.Coral
Me.Label1.Location = New System.Drawing.Point(0, 398)
Me.Label1.Name = "Label1"
Me.Label1.Size = New System.Drawing.Size(766, 16)
Me.Label1.TabIndex = 1
Me.Label1.Text = "Filename"
Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
'
'frmscreen
'
Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
Me.BackColor = System.Drawing.Color.Black
Me.ClientSize = New System.Drawing.Size(766, 414)
Me.ControlBox = false
Me.Controls.Add(Me.Label1)
Me.Controls.Add(Me.PicMain)
Me.DoubleBuffered = true
Me.KeyPreview = true
Me.Name = "frmscreen"
Me.ShowInTaskbar = false
Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
CType(Me.PicMain,System.ComponentModel.ISupportInitialize).EndInit
Me.ResumeLayout(false)

End Sub
    Friend WithEvents PicMain As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
