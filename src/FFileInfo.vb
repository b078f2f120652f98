Imports System
Imports System.Collections.Generic
Imports System.IO
''' <summary>
''' Folder listing for the thumbnail browser: the files of one folder filtered by extension, and a sort
''' over the listed entries.
''' </summary>
Public NotInheritable Class FFileInfo

 Public Structure FILE_INFO
  ''' <summary>Name with extension, without the folder.</summary>
  Public Filename As String
  Public FullPath As String
  ''' <summary>Length in bytes.</summary>
  Public FileSize As Long
  ''' <summary>Last write time, local.</summary>
  Public FileDate As Date
 End Structure

 Public Enum SortType
  srtName
  srtSize
  srtDate
 End Enum

 Private Sub New()
 End Sub

 ''' <summary>
 ''' Files directly in Folder whose extension, any case, is in Extensions written as "|jpg|png|".
 ''' Subfolders are not searched. A missing folder or no match gives an empty array, never Nothing.
 ''' </summary>
 Public Shared Function GetFiles(ByVal Folder As String, ByVal Extensions As String) As FILE_INFO()
  If Not Directory.Exists(Folder) Then Return New FILE_INFO() {}
  Dim Found As New List(Of FILE_INFO)
  For Each F As FileInfo In New DirectoryInfo(Folder).GetFiles()
   Dim Ext As String = F.Extension.TrimStart("."c)
   If Ext <> "" AndAlso Extensions.IndexOf("|" & Ext & "|", StringComparison.OrdinalIgnoreCase) >= 0 Then
    Found.Add(New FILE_INFO With {.Filename = F.Name, .FullPath = F.FullName, .FileSize = F.Length, .FileDate = F.LastWriteTime})
   End If
  Next
  Return Found.ToArray()
 End Function

 ''' <summary>
 ''' Sorts List(First) to List(Last) in place, ascending: by date oldest first, by size smallest first,
 ''' by name A to Z ignoring case. Nothing happens when Last is below First (e.g. an empty list, where
 ''' UBound is -1).
 ''' </summary>
 Public Shared Sub QuickSort(ByVal List() As FILE_INFO, ByVal First As Integer, ByVal Last As Integer, ByVal Sort As SortType)
  If List Is Nothing OrElse Last <= First Then Return
  Dim Compare As Comparison(Of FILE_INFO)
  Select Case Sort
   Case SortType.srtDate : Compare = Function(A, B) A.FileDate.CompareTo(B.FileDate)
   Case SortType.srtSize : Compare = Function(A, B) A.FileSize.CompareTo(B.FileSize)
   Case Else : Compare = Function(A, B) String.Compare(A.Filename, B.Filename, StringComparison.OrdinalIgnoreCase)
  End Select
  ' Array.Sort is an introspective sort: a quicksort that falls back to heapsort on bad input.
  Array.Sort(List, First, Last - First + 1, Comparer(Of FILE_INFO).Create(Compare))
 End Sub
End Class
