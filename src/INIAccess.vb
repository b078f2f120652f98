Option Compare Text

''' <summary>
''' Reads and writes plain ini files. Section and key names match without regard to case, as
''' Windows does, and a missing file reads as empty.
''' </summary>
Public Module INIAccess

    ''' <summary>
    ''' The program's own ini file, VJControl.ini beside the executable. frmVJ sets it on start.
    ''' </summary>
    Public IniFile As String

    ''' <summary>
    ''' Values frmVJ loads once from the General and ControlCommands sections.
    ''' </summary>
    Public Structure SettingsType
        Dim cmdArmLight As String
        Dim cmdBackLit As String
        Dim cmdCameraPower As String
        Dim cmdCameraReset As String
        Dim cmdLeftTop As String
        Dim cmdLeftBottom As String
        Dim cmdRight As String
        Dim cmdMotorV As String
        Dim cmdMotorH As String
        Dim DisableZoom As Boolean
        Dim BLAuto As Single
        Dim BLAuto2 As Single
        Dim AppName As String
        Dim DummyCaptureOnZoom As Boolean
    End Structure

    Public Settings As SettingsType

    Private Function ReadLines(ByVal File As String) As List(Of String)
        If IO.File.Exists(File) Then Return New List(Of String)(IO.File.ReadAllLines(File))
        Return New List(Of String)
    End Function

    Private Function SectionOf(ByVal Line As String) As String
        Line = Line.Trim()
        If Line.StartsWith("[") And Line.EndsWith("]") Then Return Line.Substring(1, Line.Length - 2).Trim()
        Return Nothing
    End Function

    Private Function KeyOf(ByVal Line As String) As String
        Dim Eq As Integer = Line.IndexOf("=")
        If Eq < 0 Or Line.TrimStart().StartsWith(";") Then Return Nothing
        Return Line.Substring(0, Eq).Trim()
    End Function

    ''' <summary>
    ''' Finds the line of a key inside a section: returns its index, or -1 with Last set to the
    ''' line after which the key would go (-1 when the section is missing).
    ''' </summary>
    Private Function FindKey(ByVal Lines As List(Of String), ByVal Section As String, ByVal Key As String, ByRef Last As Integer) As Integer
        Dim Inside As Boolean = False
        Last = -1
        For i As Integer = 0 To Lines.Count - 1
            Dim S As String = SectionOf(Lines(i))
            If S IsNot Nothing Then
                Inside = (S = Section)
                If Inside Then Last = i
            ElseIf Inside Then
                If Lines(i).Trim() <> "" Then Last = i
                If KeyOf(Lines(i)) = Key Then Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns the value of Key, or Default when it is missing. WriteDefault stores Default in the
    ''' file when the key is missing, so the ini shows every setting that was read.
    ''' </summary>
    Public Function INIRead(ByVal File As String, ByVal Section As String, ByVal Key As String, ByVal [Default] As Object, ByVal WriteDefault As Boolean) As String
        Dim Last As Integer
        Dim Lines As List(Of String) = ReadLines(File)
        Dim i As Integer = FindKey(Lines, Section, Key, Last)
        If i >= 0 Then Return Lines(i).Substring(Lines(i).IndexOf("=") + 1).Trim()
        If WriteDefault Then INIWrite(File, Section, Key, [Default])
        Return CStr([Default])
    End Function

    ''' <summary>
    ''' Sets Key to Value, adding the section and the key when they are missing.
    ''' </summary>
    Public Sub INIWrite(ByVal File As String, ByVal Section As String, ByVal Key As String, ByVal Value As Object)
        Dim Last As Integer
        Dim Lines As List(Of String) = ReadLines(File)
        Dim i As Integer = FindKey(Lines, Section, Key, Last)
        Dim Line As String = Key & "=" & CStr(Value)
        If i >= 0 Then
            Lines(i) = Line
        ElseIf Last >= 0 Then
            Lines.Insert(Last + 1, Line)
        Else
            Lines.Add("[" & Section & "]")
            Lines.Add(Line)
        End If
        IO.File.WriteAllLines(File, Lines)
    End Sub

    ''' <summary>
    ''' Removes one key, or the whole section with its keys when Key is left out.
    ''' </summary>
    Public Sub INIDelete(ByVal File As String, ByVal Section As String, Optional ByVal Key As String = Nothing)
        Dim Lines As List(Of String) = ReadLines(File)
        Dim Inside As Boolean = False
        Dim Kept As New List(Of String)
        For Each Line As String In Lines
            Dim S As String = SectionOf(Line)
            If S IsNot Nothing Then Inside = (S = Section)
            If Not Inside Then
                Kept.Add(Line)
            ElseIf Key IsNot Nothing AndAlso (S IsNot Nothing OrElse KeyOf(Line) <> Key) Then
                Kept.Add(Line)
            End If
        Next
        If Kept.Count <> Lines.Count Then IO.File.WriteAllLines(File, Kept)
    End Sub

    ''' <summary>
    ''' Returns the names of all sections in file order, as many as fit in Size characters.
    ''' </summary>
    Public Function GetINISectionNames(ByVal File As String, ByVal Size As Integer) As String()
        Dim Names As New List(Of String)
        Dim Used As Integer = 0
        For Each Line As String In ReadLines(File)
            Dim S As String = SectionOf(Line)
            If S IsNot Nothing Then
                Used += S.Length + 1
                If Used > Size Then Exit For
                Names.Add(S)
            End If
        Next
        Return Names.ToArray()
    End Function

End Module
