''' <summary>
''' The build's expiry dates and the reading of the hidden licence lists. The decryption module is
''' not part of this build, so no hidden list yields text here and the checks refuse.
''' </summary>
Module modTest

    ''' <summary>
    ''' The build's expiry date; MDated is true for any day after it.
    ''' </summary>
    Public maXXd As Date = #2/2/2023#
    ''' <summary>
    ''' DeepLook is allowed to a valid camera only while the last run is before this date.
    ''' </summary>
    Public maXXdeepLook As Date = #2/2/2023#
    Public MaXXdHealthyAll As Date = #2/2/2023#

    ''' <summary>
    ''' The expiry check: true once the given date is past the build's expiry date.
    ''' </summary>
    Public Function MDated(ByVal RunDate As Date) As Boolean
        Return RunDate > maXXd
    End Function

    ''' <summary>
    ''' Tells whether decryption is available. It is not in this build.
    ''' </summary>
    Public Function CheckEncryption(ByVal Silent As Boolean) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Reads an encrypted licence text. Without the decryption module it yields no text.
    ''' </summary>
    Public Function AESDECtxt(ByVal Txt As String, ByVal Key As String) As String
        Return ""
    End Function

End Module
