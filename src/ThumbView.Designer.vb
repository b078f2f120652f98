Partial Class ThumbView
 Inherits System.Windows.Forms.ListView

 Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
  If disposing Then
   If (Not (components) Is Nothing) Then
    components.Dispose()
   End If
  End If
  MyBase.Dispose(disposing)
 End Sub

 Private components As System.ComponentModel.Container = Nothing

 Private Sub InitializeComponent()
  Me.BackWork1 = New System.ComponentModel.BackgroundWorker
  Me.SuspendLayout()
  '
  'BackWork1
  '
  Me.BackWork1.WorkerSupportsCancellation = True
  Me.ResumeLayout(False)

 End Sub
 Friend WithEvents BackWork1 As System.ComponentModel.BackgroundWorker
End Class
