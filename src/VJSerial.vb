' Scans serial ports for a device whose reply to a probe contains a marker, then keeps that port
' open. FindVJ sets sPort and ComP, which SendCommand needs; without sPort it returns "No VJ".
' Runtime errors are skipped by On Error Resume Next, and isEnabled False makes both return
' Nothing.
Option Compare Text
Imports System.IO.Ports

Public Class VJSerial
    Public sPort As String = ""
    Public ComP As SerialPort

    Public CmdLeftTop As String
    Public CmdLeftBottom As String
    Public CmdRight As String

    Public CmdCam As String
    Public CmdCamReset As String

    Public CmdMotorV As String
    Public CmdMotorH As String

    Public LastResponse As String 'Port:comX
    Public isEnabled As Boolean = True

    Public Function FindVJ()
        On Error Resume Next
        If Not isEnabled Then Return Nothing

        Static Re As String
        ' Re is not cleared per port, so the marker is searched in all replies read during this
        ' call.
        Re = ""
        sPort = ""
        LastResponse = ""
        For Each PN As String In My.Computer.Ports.SerialPortNames

            Err.Clear()
            ComP = My.Computer.Ports.OpenSerialPort(PN)
            If ComP Is Nothing Then
                MsgBox(Err.Description)

            End If
            ' A silent port costs about five one-second timeouts before it is closed.
            ComP.ReadTimeout = 1000
            ComP.DtrEnable = True
            For k As Integer = 1 To 5
                Err.Clear()
                ComP.Write("ZZZZZ")
                Re &= ComP.ReadLine()


                ' Compared as text, so the marker matches in any letter case.
                If InStr(Re, "VirtuaJewel", CompareMethod.Text) > 0 Then
                    LastResponse = "Port:" & PN
                    sPort = PN
                    Return PN
                End If

            Next

            ' A port that did not answer is closed before the next one is tried.
            ComP.Close()
        Next
        Return ""
    End Function
    Public Function SendCommand(ByVal Cmd As String) As String
        On Error Resume Next
        If Not isEnabled Then Return Nothing

        Dim Re As String
        If sPort = "" Then Return "No VJ"
        Dim O As String = ""
        ComP.WriteLine(Cmd)
        wait(5)
        Re = ComP.ReadLine()
        O &= Re & vbCrLf : wait(5)
        Return O
    End Function

    Private Sub wait(ByVal QSecs As Integer)
        ' The loop runs Passes plus one times, so wait(5) sleeps 51 times 25 ms, about 1.3
        ' seconds, while still pumping UI events.
        Dim Passes As Integer = QSecs * 10
        For k As Integer = 0 To Passes
            System.Threading.Thread.Sleep(25)
            Application.DoEvents()
        Next

    End Sub


    Public Sub Disconnect()
        On Error Resume Next
        ComP.Close()
        Me.Finalize()

    End Sub
End Class
