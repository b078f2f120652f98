Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO.FileSystem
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
  ' Paths are quoted so that spaces survive; Pat is the first argument.
  Shell("I:\MMBrowser4\RelCtrl """ + Pat + """ " + CStr(Frames) + " " + """" + Fil3D + """", AppWinStyle.MinimizedFocus)
 End Sub
End Class
