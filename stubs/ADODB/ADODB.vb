' Stands in for ADODB, Microsoft's ActiveX Data Objects COM library, which is not to be had here.
' It hands all the work to SQLite through Mono.Data.Sqlite, and accepts the Jet (Access) SQL the program sends:
' DELETE * FROM, Yes/No/True/False (-1/0, as Jet stores them), #date# literals, numbers run into the next word, and Expr1000 column names.
Option Strict Off

Imports System.Collections
Imports System.Collections.Generic
Imports System.Data
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace ADODB

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum

    Public Enum CursorTypeEnum
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
    End Enum

    Public Enum DataTypeEnum
        adDouble = 5
        adVarWChar = 202
    End Enum

    Public Enum ParameterDirectionEnum
        adParamInput = 1
    End Enum

    Public Class Connection
        Private Db As SqliteConnection
        Private Tx As SqliteTransaction

        Public Sub Open(connectionString As String)
            Db = New SqliteConnection(connectionString)
            Db.Open()
        End Sub

        Public Sub Close()
            Opened().Close()
        End Sub

        Public ReadOnly Property State As ObjectStateEnum
            Get
                If Db IsNot Nothing AndAlso Db.State = ConnectionState.Open Then Return ObjectStateEnum.adStateOpen
                Return ObjectStateEnum.adStateClosed
            End Get
        End Property

        Public Function Execute(sql As String) As Recordset
            Dim rs As New Recordset()
            rs.Load(Me, sql, Nothing)
            Return rs
        End Function

        ' The statements run between BeginTrans and CommitTrans are kept together; RollbackTrans undoes them.
        ' BeginTrans gives the nesting level, 1.
        Public Function BeginTrans() As Integer
            ' This always returns 1, unlike ADO, which returns the new nesting level.
            Tx = Opened().BeginTransaction()
            Return 1
        End Function

        Public Sub CommitTrans()
            Tx.Commit()
            Tx = Nothing
        End Sub

        Public Sub RollbackTrans()
            Tx.Rollback()
            Tx = Nothing
        End Sub

        Private Function Opened() As SqliteConnection
            If State <> ObjectStateEnum.adStateOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Return Db
        End Function

        ' A SQLite command for sql with the values bound to its ? marks by position.
        Friend Function NewCommand(sql As String, values As IEnumerable) As SqliteCommand
            Dim cmd As SqliteCommand = Opened().CreateCommand()
            cmd.CommandText = sql
            If values IsNot Nothing Then
                For Each v As Object In values
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = If(v Is Nothing, DBNull.Value, v)})
                Next
            End If
            Return cmd
        End Function
    End Class

    Public Class Recordset
        Friend Class Row
            Public Values As Object()
            Public Original As Object() ' Nothing for a row made by AddNew
            Public Changed As Boolean()

            Public Sub New(values As Object(), isNew As Boolean)
                Me.Values = values
                If Not isNew Then Original = CType(values.Clone(), Object())
                ReDim Changed(values.Length - 1)
            End Sub
        End Class

        Private Conn As Connection
        Private Source As String
        Private Names As New List(Of String)
        Private Rows As New List(Of Row)
        Private Pos As Integer

        ''' <summary>
        ''' The cursorType and lockType arguments are ignored, and every row is read into memory.
        ''' Update then works on any recordset, unlike ADO, which refuses to update a read-only
        ''' lock.
        ''' </summary>
        Public Sub Open(source As String, activeConnection As Connection, Optional cursorType As CursorTypeEnum = -1, Optional lockType As LockTypeEnum = -1)
            Load(activeConnection, source, Nothing)
        End Sub

        Public ReadOnly Property EOF As Boolean
            Get
                Return Pos >= Rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            Pos += 1
        End Sub

        ''' <summary>
        ''' This clears the rows, so EOF turns True and Fields throws "Item cannot be found". ADO
        ''' instead raises "Operation is not allowed when the object is closed".
        ''' </summary>
        Public Sub Close()
            Names.Clear()
            Rows.Clear()
            Pos = 0
        End Sub

        Public ReadOnly Property Fields(name As String) As Field
            Get
                Dim i As Integer = Names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & name)
                Return New Field(Me, i)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Field
            Get
                Return Fields(name)
            End Get
        End Property

        Public Sub AddNew()
            Dim v(Names.Count - 1) As Object
            For i As Integer = 0 To v.Length - 1
                v(i) = DBNull.Value
            Next
            Rows.Add(New Row(v, True))
            Pos = Rows.Count - 1
        End Sub

        ' Writes the current row to the table after FROM in the source SQL: an INSERT after AddNew,
        ' otherwise an UPDATE located by the row's original values, as ADO's optimistic update does.
        Public Sub Update()
            Dim r As Row = Current()
            ' Only the table named after the first FROM in the source SQL is written, whatever the
            ' query joins.
            Dim table As String = Regex.Match(Source, "\bFROM\s+(\[[^\]]*\]|[\w.]+)", RegexOptions.IgnoreCase).Groups(1).Value
            Dim cols As New List(Of String)
            Dim values As New List(Of Object)
            For i As Integer = 0 To Names.Count - 1
                If r.Changed(i) Then
                    cols.Add("[" & Names(i) & "]")
                    values.Add(r.Values(i))
                End If
            Next
            Dim sql As String
            If r.Original Is Nothing Then
                If cols.Count = 0 Then
                    sql = "INSERT INTO " & table & " DEFAULT VALUES"
                Else
                    sql = "INSERT INTO " & table & " (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", Enumerable.Repeat("?", cols.Count)) & ")"
                End If
            Else
                ' An existing row with no changed field is left alone, and nothing is sent to the
                ' database.
                If cols.Count = 0 Then Return
                Dim where As New List(Of String)
                For i As Integer = 0 To Names.Count - 1
                    If IsDBNull(r.Original(i)) Then
                        where.Add("[" & Names(i) & "] IS NULL")
                    Else
                        where.Add("[" & Names(i) & "] = ?")
                        values.Add(r.Original(i))
                    End If
                Next
                sql = "UPDATE " & table & " SET " & String.Join(" = ?, ", cols) & " = ? WHERE " & String.Join(" AND ", where)
            End If
            Using cmd As SqliteCommand = Conn.NewCommand(sql, values)
                If cmd.ExecuteNonQuery() = 0 Then Throw New InvalidOperationException("Row cannot be located for updating. Some values may have been changed since it was last read.")
            End Using
            r.Original = CType(r.Values.Clone(), Object())
            ReDim r.Changed(Names.Count - 1)
        End Sub

        Friend Function Current() As Row
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
            Return Rows(Pos)
        End Function

        ' Runs sql (Jet SQL) with values bound to its ? marks and loads every row it returns.
        Friend Sub Load(cn As Connection, sql As String, values As IEnumerable)
            Close()
            Conn = cn
            Source = sql
            Using cmd As SqliteCommand = cn.NewCommand(Jet(sql), values), rd As SqliteDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To rd.FieldCount - 1
                    Dim n As String = rd.GetName(i)
                    ' A column name that is not a plain identifier becomes Expr1000 plus its
                    ' position, so an unnamed third column is Expr1002 even when it is the first
                    ' expression. Jet counts only the expressions.
                    If Not Regex.IsMatch(n, "^[A-Za-z_][A-Za-z0-9_]*$") Then n = "Expr" & (1000 + i)
                    Names.Add(n)
                Next
                While rd.Read()
                    Dim v(rd.FieldCount - 1) As Object
                    rd.GetValues(v)
                    Rows.Add(New Row(v, False))
                End While
            End Using
        End Sub

        ' Turns the Jet SQL the program sends into SQLite's; text inside '...' and [...] is left alone.
        Private Shared Function Jet(sql As String) As String
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim j As Integer
                If c = "'"c OrElse c = "["c Then
                    j = sql.IndexOf(If(c = "["c, "]"c, "'"c), i + 1)
                    If j < 0 Then j = sql.Length - 1
                    sb.Append(sql, i, j - i + 1)
                    i = j + 1
                ElseIf c = "#"c Then
                    j = sql.IndexOf("#"c, i + 1)
                    Dim d As DateTime
                    If j > 0 AndAlso (DateTime.TryParse(sql.Substring(i + 1, j - i - 1), CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse
                                      DateTime.TryParse(sql.Substring(i + 1, j - i - 1), CultureInfo.CurrentCulture, DateTimeStyles.None, d)) Then
                        sb.Append(d.ToString("\'yyyy-MM-dd HH:mm:ss\'", CultureInfo.InvariantCulture))
                        i = j + 1
                    Else
                        sb.Append(c)
                        i += 1
                    End If
                Else
                    j = sql.IndexOfAny("'[#".ToCharArray(), i)
                    If j < 0 Then j = sql.Length
                    Dim t As String = sql.Substring(i, j - i)
                    t = Regex.Replace(t, "\bDELETE\s*\*\s*FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
                    t = Regex.Replace(t, "(?<![\w.])(\d+(\.\d+)?)(?=[A-Za-z_])", "$1 ")
                    t = Regex.Replace(t, "\b(yes|true)\b", "-1", RegexOptions.IgnoreCase)
                    t = Regex.Replace(t, "\b(no|false)\b", "0", RegexOptions.IgnoreCase)
                    sb.Append(t)
                    i = j
                End If
            End While
            Return sb.ToString()
        End Function
    End Class

    Public Class Field
        Private Owner As Recordset
        Private Index As Integer

        Friend Sub New(owner As Recordset, index As Integer)
            Me.Owner = owner
            Me.Index = index
        End Sub

        Public Property Value As Object
            Get
                Return Owner.Current().Values(Index)
            End Get
            Set(v As Object)
                Dim r As Recordset.Row = Owner.Current()
                r.Values(Index) = v
                r.Changed(Index) = True
            End Set
        End Property
    End Class

    Public Class Command
        Public Property ActiveConnection As Connection
        Public Property CommandText As String
        Public Property CommandType As CommandTypeEnum
        Public ReadOnly Property Parameters As New Parameters()

        Public Function CreateParameter(name As String, type As DataTypeEnum, direction As ParameterDirectionEnum, Optional size As Integer = 0, Optional value As Object = Nothing) As Parameter
            ' The direction and size arguments are ignored.
            Return New Parameter() With {.Name = name, .Type = type, .Value = value}
        End Function

        ' Binds the appended parameters, each converted to its type, to the ? marks by position.
        Public Function Execute() As Recordset
            Dim values As New List(Of Object)
            For Each p As Parameter In Parameters.Items
                If p.Value Is Nothing OrElse IsDBNull(p.Value) Then
                    values.Add(DBNull.Value)
                ElseIf p.Type = DataTypeEnum.adDouble Then
                    values.Add(CDbl(p.Value))
                ElseIf p.Type = DataTypeEnum.adVarWChar Then
                    values.Add(CStr(p.Value))
                Else
                    values.Add(p.Value)
                End If
            Next
            Return Execute(Nothing, values.ToArray())
        End Function

        ' Binds the values of the array parameters to the ? marks by position.
        Public Function Execute(recordsAffected As Object, parameters As Object) As Recordset
            Dim rs As New Recordset()
            rs.Load(ActiveConnection, CommandText, parameters)
            Return rs
        End Function
    End Class

    Public Class Parameters
        Friend Items As New List(Of Parameter)

        Public Sub Append(p As Parameter)
            Items.Add(p)
        End Sub
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property Value As Object
    End Class

End Namespace
