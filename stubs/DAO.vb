' Stand-in for DAO (the COM data access library): a small file-backed table store. The database file
' is a System.Data.DataSet saved as XML with its schema; each unique constraint of a table serves as a
' named index for Seek. Only what the thumbnail cache uses is here.
Imports System.Data
Imports System.Text.RegularExpressions
Imports Microsoft.VisualBasic.CompilerServices
Namespace DAO

 Public Enum RecordsetTypeEnum
  dbOpenTable = 1
 End Enum
 Public Class DBEngine
  ''' <summary>Loads the whole file; it must exist and be in this stand-in's format.</summary>
  Public Function OpenDatabase(ByVal Name As String) As Database
   Return New Database(Name)
  End Function
 End Class
 ''' <summary>A database file held in memory; every Update and Delete writes the whole file back. All access
 ''' locks the DataSet, as the thumbnail worker uses the database from its own thread.</summary>
 Public Class Database
  Friend ReadOnly Data As New DataSet
  Friend ReadOnly FileName As String
  Friend Closed As Boolean
  Friend Sub New(ByVal Name As String)
   FileName = IO.Path.GetFullPath(Name)
   Data.ReadXml(FileName, XmlReadMode.ReadSchema)
  End Sub
  ''' <summary>Name is a table name or "select * from table"; either gives a recordset over all rows of
  ''' the table, positioned on the first row. Type is ignored.</summary>
  Public Function OpenRecordset(ByVal Name As String, Optional ByVal Type As Object = Nothing) As Recordset
   Dim M As Match = Regex.Match(Name, "^\s*select\s+\*\s+from\s+\[?([^\s\[\];]+)\]?\s*;?\s*$", RegexOptions.IgnoreCase)
   If M.Success Then Name = M.Groups(1).Value
   SyncLock Data
    If Closed Then Throw New InvalidOperationException("The database is closed.")
    If Not Data.Tables.Contains(Name) Then Throw New ArgumentException("No table '" & Name & "' in " & FileName & ".")
    Return New Recordset(Me, Data.Tables(Name))
   End SyncLock
  End Function
  ''' <summary>Everything is already saved; recordsets opened from here stop working.</summary>
  Public Sub Close()
   Closed = True
  End Sub
  Friend Sub Save()
   Data.WriteXml(FileName, XmlWriteMode.WriteSchema)
  End Sub
 End Class
 ''' <summary>A cursor over one table. Fields read and write the current row, or the new row between
 ''' AddNew and Update; changes to the current row need no Edit call and are kept only by Update.</summary>
 Public Class Recordset
  Private ReadOnly Db As Database
  Friend ReadOnly Table As DataTable
  Private View As DataView
  Private IndexName As String
  Private Cur As DataRow
  Private Added As DataRow
  Private Closed As Boolean
  Friend ReadOnly Lock As Object
  ''' <summary>True when the last Seek found no row; the current row is then undefined.</summary>
  Public NoMatch As Boolean
  Public ReadOnly Fields As Fields
  Friend Sub New(ByVal Db As Database, ByVal Table As DataTable)
   Me.Db = Db : Me.Table = Table : Lock = Db.Data : Fields = New Fields(Me)
   If Table.Rows.Count > 0 Then Cur = Table.Rows(0)
  End Sub
  ''' <summary>The row Fields work on; ForEdit starts an edit of the current row.</summary>
  Friend Function Row(ByVal ForEdit As Boolean) As DataRow
   Check()
   If Added IsNot Nothing Then Return Added
   If Cur Is Nothing OrElse Cur.RowState = DataRowState.Detached Then Throw New InvalidOperationException("No current record.")
   If ForEdit AndAlso Not Cur.HasVersion(DataRowVersion.Proposed) Then Cur.BeginEdit()
   Return Cur
  End Function
  Private Sub Check() ' DAO would raise "Object invalid or no longer set".
   If Closed OrElse Db.Closed Then Throw New InvalidOperationException("The recordset is closed.")
  End Sub
  ''' <summary>Drops an unfinished AddNew or unsaved field changes.</summary>
  Private Sub Cancel()
   Check()
   Added = Nothing
   If Cur IsNot Nothing AndAlso Cur.RowState <> DataRowState.Detached AndAlso Cur.HasVersion(DataRowVersion.Proposed) Then Cur.CancelEdit()
  End Sub
  ''' <summary>Name of a unique index (constraint) of the table, used by Seek.</summary>
  Public Property Index As String
   Get
    Return IndexName
   End Get
   Set(ByVal Name As String)
    SyncLock Lock
     Dim U As UniqueConstraint = TryCast(Table.Constraints(Name), UniqueConstraint)
     If U Is Nothing Then Throw New ArgumentException("'" & Name & "' is not an index of " & Table.TableName & ".")
     View = New DataView(Table, "", String.Join(",", U.Columns.Select(Function(C) "[" & C.ColumnName & "]")), DataViewRowState.CurrentRows)
     IndexName = Name
    End SyncLock
   End Set
  End Property
  ''' <summary>Only "=" is supported. Text keys match regardless of case. The found row becomes current.</summary>
  Public Sub Seek(ByVal Comparison As String, ByVal ParamArray Key() As Object)
   If Comparison.Trim() <> "=" Then Throw New NotSupportedException("Seek supports only ""="".")
   SyncLock Lock
    Cancel()
    If View Is Nothing Then Throw New InvalidOperationException("Set Index before Seek.")
    Dim I As Integer = View.Find(Key) : NoMatch = I < 0
    Cur = If(NoMatch, Nothing, View(I).Row)
   End SyncLock
  End Sub
  Public Sub AddNew()
   SyncLock Lock : Cancel() : Added = Table.NewRow() : End SyncLock
  End Sub
  ''' <summary>Stores the new row or the changed current row and writes the file. Both arguments are ignored.</summary>
  Public Sub Update(Optional ByVal UpdateType As Integer = 1, Optional ByVal Force As Boolean = False)
   SyncLock Lock
    Dim R As DataRow = Row(False)
    If R Is Added Then
     Table.Rows.Add(R) : Added = Nothing
    ElseIf R.HasVersion(DataRowVersion.Proposed) Then
     R.EndEdit()
    Else
     Throw New InvalidOperationException("Update without AddNew or a changed field.")
    End If
    Db.Save()
   End SyncLock
  End Sub
  ''' <summary>Removes the current row and writes the file; there is no current row afterwards.</summary>
  Public Sub Delete()
   SyncLock Lock
    Cancel()
    Table.Rows.Remove(Row(False)) : Cur = Nothing
    Db.Save()
   End SyncLock
  End Sub
  Public Sub Close()
   SyncLock Lock
    If Not Closed AndAlso Not Db.Closed Then Cancel()
    Closed = True
   End SyncLock
  End Sub
 End Class
 Public Class Fields
  Private ReadOnly Rs As Recordset
  Friend Sub New(ByVal Rs As Recordset)
   Me.Rs = Rs
  End Sub
  ''' <summary>A column by name (any case) or by zero-based position.</summary>
  Default Public ReadOnly Property Item(ByVal Index As Object) As Field
   Get
    Dim C As DataColumn = If(TypeOf Index Is String, Rs.Table.Columns(CStr(Index)), Rs.Table.Columns(CInt(Index)))
    If C Is Nothing Then Throw New ArgumentException("No field '" & CStr(Index) & "' in " & Rs.Table.TableName & ".")
    Return New Field(Rs, C)
   End Get
  End Property
 End Class
 Public Class Field
  Private ReadOnly Rs As Recordset
  Private ReadOnly Col As DataColumn
  Friend Sub New(ByVal Rs As Recordset, ByVal Col As DataColumn)
   Me.Rs = Rs : Me.Col = Col
  End Sub
  ''' <summary>DBNull when empty. Values set are converted to the column type as Visual Basic converts
  ''' them, so date and number text is read in the current culture.</summary>
  Public Property Value As Object
   Get
    SyncLock Rs.Lock : Return Rs.Row(False)(Col) : End SyncLock
   End Get
   Set(ByVal V As Object)
    SyncLock Rs.Lock
     Rs.Row(True)(Col) = If(V Is Nothing OrElse V Is DBNull.Value, DBNull.Value, Conversions.ChangeType(V, Col.DataType))
    End SyncLock
   End Set
  End Property
  ''' <summary>Adds bytes to the end of a binary field (Thumbnail).</summary>
  Public Sub AppendChunk(ByVal Data As Object)
   SyncLock Rs.Lock
    Dim R As DataRow = Rs.Row(True)
    Dim Old As Byte() = If(R.IsNull(Col), New Byte() {}, CType(R(Col), Byte()))
    R(Col) = Old.Concat(CType(Data, Byte())).ToArray()
   End SyncLock
  End Sub
 End Class
End Namespace
