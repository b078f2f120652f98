''' <summary>
''' Status codes as Long: Healthy is -1, NoWork 0, and the remaining members count up from 1 to 5.
''' </summary>
Module Srno
    Enum Dseses As Long
        Healthy = -1
        NoWork = 0
        nFocus
        nConnect
        nZoom
        nBright
        nCapture
    End Enum
End Module
