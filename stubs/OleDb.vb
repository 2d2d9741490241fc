' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which Mono does not implement: the
' classes and members the program calls. Each statement is handed to SQLite through
' Mono.Data.Sqlite on the file named by Data Source, after the Jet dialect the code writes is
' turned into SQLite's (delete *, yes/no, bare Index, "5and", deep "in (select" nesting, "?" bound
' by position).
' Compiled as source into the program so that it wins over Mono's own types.
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As Guid = New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public Class OleDbConnection
        Implements IDisposable

        Private ReadOnly strfile As String
        Friend sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            ' Only the Data Source value is read, with each backslash turned into the platform's
            ' separator; the provider and every other key are ignored, where the real connection
            ' hands the whole string to the provider.
            Dim m As Match = Regex.Match(connectionString, "Data Source\s*=\s*([^;]+)", RegexOptions.IgnoreCase)
            strfile = m.Groups(1).Value.Trim().Replace("\"c, IO.Path.DirectorySeparatorChar)
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If sqlite Is Nothing Then Return ConnectionState.Closed
                Return sqlite.State
            End Get
        End Property

        Public Sub Open()
            If Not IO.File.Exists(strfile) Then Throw New IO.FileNotFoundException("Could not find file '" & strfile & "'.")
            sqlite = New SqliteConnection("Data Source=" & strfile & ";Version=3")
            sqlite.Open()
            Using cmd As New SqliteCommand("PRAGMA synchronous=OFF; PRAGMA journal_mode=MEMORY", sqlite)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            If sqlite IsNot Nothing Then sqlite.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>Only OleDbSchemaGuid.Tables: one row per user table, column TABLE_NAME.</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            ' The schema and restrictions arguments are ignored: user tables always come back,
            ' with only the TABLE_NAME and TABLE_TYPE columns. The real method returns the rowset
            ' its Guid names, filtered by the restrictions and with more columns.
            Dim dt As New DataTable("Tables")
            Using cmd As New SqliteCommand("select name as TABLE_NAME, 'TABLE' as TABLE_TYPE from sqlite_master where type='table' and name not like 'sqlite_%'", sqlite)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    dt.Load(rdr)
                End Using
            End Using
            Return dt
        End Function
    End Class

    ''' <summary>The values given, in order: Jet binds "?" by position whatever name they carry.</summary>
    Public Class OleDbParameterCollection
        Inherits List(Of Object)

        ''' <summary>
        ''' Adds the bare value and returns nothing, whereas the real AddWithValue returns the
        ''' OleDbParameter it creates.
        ''' </summary>
        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal conn As OleDbConnection)
            CommandText = cmdText
            Connection = conn
        End Sub

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Prepare().ExecuteReader())
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Prepare()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' Empty, unlike the real command's Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Friend Function Prepare() As SqliteCommand
            If Connection Is Nothing OrElse Connection.sqlite Is Nothing Then
                Throw New InvalidOperationException("ExecuteReader: Connection property has not been initialized.")
            End If
            Dim cmd As New SqliteCommand(JetSql.Translate(CommandText, Connection.sqlite), Connection.sqlite)
            For Each v As Object In Parameters
                cmd.Parameters.Add(New SqliteParameter With {.Value = If(v, DBNull.Value)})
            Next
            Return cmd
        End Function
    End Class

    Public Class OleDbDataReader
        Implements IDisposable
        Private ReadOnly rdr As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            rdr = reader
        End Sub

        Public Function Read() As Boolean
            Return rdr.Read()
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return rdr.HasRows
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return rdr.FieldCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return GetValue(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return GetValue(rdr.GetOrdinal(name))
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return rdr.GetName(i)
        End Function

        Public Function GetFieldType(ByVal i As Integer) As Type
            Return rdr.GetFieldType(i)
        End Function

        ''' <summary>Values typed as Jet returns them: yes/no as Boolean, also where it was stored as text.</summary>
        Public Function GetValue(ByVal i As Integer) As Object
            If rdr.GetFieldType(i) Is GetType(Boolean) AndAlso Not rdr.IsDBNull(i) Then
                Try
                    Return rdr.GetBoolean(i)
                Catch ex As InvalidCastException
                    ' Stored as text ("True", "False"): Mono reads only numbers as Boolean.
                    Dim raw As String = rdr.GetString(i).Trim()
                    Return Not (raw = "" OrElse String.Equals(raw, "False", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(raw, "no", StringComparison.OrdinalIgnoreCase))
                End Try
            End If
            Return rdr.GetValue(i)
        End Function

        Public Sub Close()
            rdr.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable
        Public Property SelectCommand As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal conn As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, conn)
        End Sub

        Public Function Fill(ByVal dt As DataTable) As Integer
            Using rdr As SqliteDataReader = SelectCommand.Prepare().ExecuteReader()
                dt.Load(rdr)
            End Using
            ' Counts every row of dt, including any it held before the call, where the real Fill
            ' returns only the rows it added or refreshed.
            Return dt.Rows.Count
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>Turns the Jet SQL the program writes into SQLite's.</summary>
    Friend Module JetSql
        Private ReadOnly deletestar As New Regex("\bdelete\s*\*\s*from\b", RegexOptions.IgnoreCase)
        Private ReadOnly yesno As New Regex("(?<![\w\[.@$])(yes|no)(?![\w\]])", RegexOptions.IgnoreCase)
        ' Bare Index and a number glued to and/or occur in the exam program's SQL (001_MiveMex).
        Private ReadOnly bareindex As New Regex("(?<![\w\[.])Index(?![\w\]])", RegexOptions.IgnoreCase)
        Private ReadOnly gluedand As New Regex("(\d)(and|or)\b", RegexOptions.IgnoreCase)
        Private ReadOnly subselect As New Regex("\(\s*select\b", RegexOptions.IgnoreCase)
        ' SQLite's parser refuses "in (select" nested about nine deep; deeper ones are run first.
        Private Const MaxNesting As Integer = 7

        Public Function Translate(ByVal sql As String, ByVal conn As SqliteConnection) As String
            sql = OutsideQuotes(sql, Function(s)
                                         s = deletestar.Replace(s, "delete from")
                                         ' Yes becomes 1 and No becomes 0, while Jet's Yes is -1,
                                         ' so the translated statement compares with 1 where Jet
                                         ' would compare with -1.
                                         s = yesno.Replace(s, Function(m) If(m.Value.ToLower() = "yes", "1", "0"))
                                         s = bareindex.Replace(s, "[Index]")
                                         Return gluedand.Replace(s, "$1 $2")
                                     End Function)
            ' Unlike Jet, which runs the statement as one query, subqueries nested more than
            ' MaxNesting deep are run ahead of it, deepest first, and replaced by literal value
            ' lists, so their values are read before the outer statement runs.
            Do While Nesting(sql) > MaxNesting
                sql = MaterializeInnermost(sql, conn)
            Loop
            Return sql
        End Function

        ''' <summary>Applies f to the parts of sql that are not inside '...' literals.</summary>
        Private Function OutsideQuotes(ByVal sql As String, ByVal f As Func(Of String, String)) As String
            Dim sb As New StringBuilder()
            Dim parts As String() = sql.Split("'"c)
            For i As Integer = 0 To parts.Length - 1
                If i > 0 Then sb.Append("'"c)
                sb.Append(If(i Mod 2 = 0, f(parts(i)), parts(i)))
            Next
            Return sb.ToString()
        End Function

        ''' <summary>Positions of "(select" outside quotes, each with its closing parenthesis.</summary>
        Private Function Subqueries(ByVal sql As String) As List(Of Integer())
            Dim found As New List(Of Integer())
            Dim open As New Stack(Of Integer)
            Dim inquote As Boolean = False
            For i As Integer = 0 To sql.Length - 1
                Dim c As Char = sql(i)
                If c = "'"c Then
                    inquote = Not inquote
                ElseIf Not inquote AndAlso c = "("c Then
                    open.Push(If(subselect.Match(sql, i).Index = i AndAlso subselect.Match(sql, i).Success, i, -1))
                ElseIf Not inquote AndAlso c = ")"c AndAlso open.Count > 0 Then
                    Dim start As Integer = open.Pop()
                    If start >= 0 Then found.Add(New Integer() {start, i, Enumerable.Count(open, Function(x) x >= 0)})
                End If
            Next
            Return found
        End Function

        Private Function Nesting(ByVal sql As String) As Integer
            Dim depth As Integer = 0
            For Each q As Integer() In Subqueries(sql)
                depth = Math.Max(depth, q(2) + 1)
            Next
            Return depth
        End Function

        ''' <summary>Runs the deepest subquery and puts its values in its place as a literal list.</summary>
        Private Function MaterializeInnermost(ByVal sql As String, ByVal conn As SqliteConnection) As String
            Dim deepest As Integer() = Subqueries(sql).OrderByDescending(Function(q) q(2)).First()
            Dim inner As String = sql.Substring(deepest(0) + 1, deepest(1) - deepest(0) - 1)
            Dim values As New List(Of String)
            Using cmd As New SqliteCommand(inner, conn)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        Dim v As Object = CType(rdr, IDataRecord).GetValue(0)
                        If TypeOf v Is String Then
                            values.Add("'" & CStr(v).Replace("'", "''") & "'")
                        ElseIf v Is DBNull.Value Then
                            values.Add("NULL")
                        Else
                            values.Add(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                        End If
                    End While
                End Using
            End Using
            Return sql.Substring(0, deepest(0)) & "(" & String.Join(",", values) & ")" & sql.Substring(deepest(1) + 1)
        End Function
    End Module
End Namespace
