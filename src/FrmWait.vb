''' <summary>
''' Polls for a camera: loading runs the timer handler at once, which counts the attempt, pauses the
''' timer and takes the first listed device. If there is one it opens frmVJ and closes; if not, the
''' timer is re-enabled to retry.
''' </summary>
Public Class frmWait
    Dim Connected_Device As vjUSB.CHDKPTP.CHDKPTPDevice = Nothing

    Private Sub tmrConnect_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrConnect.Tick
        On Error Resume Next
        Dim i As Integer
        i = Val(counter.Text) + 1
        counter.Text = i.ToString
        tmrConnect.Enabled = False
        Connected_Device = Nothing
        Connected_Device = vjUSB.CHDKPTPRemote.cSession.ListDevices(True)(0)

        If Not (Connected_Device Is Nothing) Then
            frmVJ.Show()
            Me.Close()
            Exit Sub
        End If
        tmrConnect.Enabled = True
    End Sub

    Private Sub frmWait_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call tmrConnect_Tick(Nothing, Nothing)
    End Sub


End Class
