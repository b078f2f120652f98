' Stand-in for VJAuto, the library of the machine's serial light and turntable controller. It is not
' the real controller: the machine's serial ports are stood for by the folder named in the
' environment variable VJ_SERIAL_PORTS, where a file COM<n> is a controller attached on port n.
' Every command sent to port n is appended to that file as one line.
Namespace VJAuto

    Public Class ClsMegReg

        ''' <summary>The COM port number of the controller, 0 when none was found.</summary>
        Public Property VJPort As Integer

        Private Function PortFile(ByVal Port As Integer) As String
            Dim Folder As String = Environment.GetEnvironmentVariable("VJ_SERIAL_PORTS")
            If String.IsNullOrEmpty(Folder) Then Return ""
            Return Path.Combine(Folder, "COM" & Port)
        End Function

        ''' <summary>
        ''' Scans the ports (or only the named one, as "COM3") and returns the port number of the
        ''' first attached controller, or 0.
        ''' </summary>
        Public Function FindVJ(ByVal PortName As String) As Integer
            VJPort = 0
            For Port As Integer = 1 To 256
                If (PortName = "" OrElse PortName.ToUpper() = "COM" & Port) AndAlso PortFile(Port) <> "" AndAlso File.Exists(PortFile(Port)) Then
                    VJPort = Port
                    Exit For
                End If
            Next
            Return VJPort
        End Function

        ''' <summary>
        ''' Sends one command line to the controller; returns "No VJ" when no controller is attached
        ''' on VJPort.
        ''' </summary>
        Public Function SendCommand(ByVal Cmd As String) As String
            If VJPort <= 0 OrElse PortFile(VJPort) = "" OrElse Not File.Exists(PortFile(VJPort)) Then Return "No VJ"
            File.AppendAllText(PortFile(VJPort), Cmd & vbLf)
            Return "OK"
        End Function

        Public Sub Unload()
            VJPort = 0
        End Sub

    End Class

End Namespace
