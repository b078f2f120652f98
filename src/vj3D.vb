Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Runtime.Serialization.Formatters.Binary
Public Class vj3D

 ''' <summary>
 ''' Serializable for BinaryFormatter; fixed strings hold 50 characters.
 ''' </summary>
 <Serializable()> _
 Public Structure Var3D
  <VBFixedString(50)> Dim fName As String
  <VBFixedString(50)> Dim FCpyWrite As String
  Dim FVersion As Integer
  Dim Frames As Integer
  Dim FramesH As Integer
  Dim FramesV As Integer
 End Structure
 ''' <summary>
 ''' Starts the external generator and returns without waiting for it.
 ''' </summary>
 Public Shared Sub Generate3D(ByVal Pat As String, ByVal Frames As Integer, ByVal Fil3D As String)
  Dim V3d As Var3D
  Dim F3DPOS() As Long
  Dim i As Long
  Dim FileNumber As Long
  FileNumber = FreeFile()

  For i = 1 To Frames
  Next
  ' Paths are quoted so that spaces survive; Pat is the first argument.
  Shell("I:\MMBrowser4\RelCtrl """ + Pat + """ " + CStr(Frames) + " " + """" + Fil3D + """", AppWinStyle.MinimizedFocus)

  Dim bformat As BinaryFormatter
  Dim ff As System.IO.MemoryStream
  Dim ff1 As System.IO.FileStream
  Dim ffB As System.IO.BinaryWriter
  Dim by() As Byte

  Dim k As Long
  Dim i1 As Long
 End Sub
End Class
