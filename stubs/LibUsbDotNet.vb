' Stand-in for the USB camera's transport library (LibUsbDotNet), not the real thing. It only
' carries the error event that the camera stand-in (vjUSB.vb) raises when the camera goes away.
Namespace LibUsbDotNet

    Public Class UsbDevice
        ''' <summary>Raised, with the session as sender, when a call finds the camera gone.</summary>
        Public Shared Event UsbErrorEvent As EventHandler(Of UsbError)

        Friend Shared Sub RaiseUsbError(sender As Object, e As UsbError)
            RaiseEvent UsbErrorEvent(sender, e)
        End Sub
    End Class

    Public Class UsbError
        Inherits EventArgs

        Public ReadOnly Property Description As String

        Friend Sub New(description As String)
            Me.Description = description
        End Sub

        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

End Namespace
