' Stand-in for System.Data.OleDb (the Jet/Access provider), which Mono does not implement. Each project
' compiles this file as its own Friend copy of the namespace, so the code binds to it in place of the
' framework's classes. It hands every statement on to SQLite through Mono.Data.Sqlite; the .mdb file
' named by "Data Source" is a SQLite database. Only the members the code calls are here.
'
' What it does for the Access SQL the code sends:
' - "DELETE * FROM" becomes "DELETE FROM"; yes/true and no/false outside quotes become 1 and 0.
' - ? placeholders are bound by position; the names given to AddWithValue are ignored.
' - Text compares without case, as in Jet: every text column (TEXT, MEMO, VARCHAR, CHAR ...) gets
'   COLLATE NOCASE. CREATE TABLE and ALTER TABLE ... ADD statements are rewritten so (MEMO becomes TEXT,
'   so numeric-looking text stays text); tables made by the SQL files are rewritten in the schema when
'   a connection opens or finds the schema changed.
' - SQLite's parser takes fewer nested subqueries than Jet: past its depth the innermost
'   "(SELECT ...)" is run first and replaced by the list of its values.
' - A reader reads its whole result at once, so several readers may stay open on one connection
'   while other statements run.
' - Values come back by the declared column type: text types as String, whole-number types as Int32,
'   YESNO/BOOLEAN/BIT as Boolean, other numbers as Decimal; a column with no declared type (count(*),
'   max(...)) takes the type of its values (whole numbers as Int32). Booleans are stored as 0/1.
' - The password and the other keys of the connection string are ignored.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    ''' <summary>
    ''' A connection to the SQLite file named by "Data Source" (a Windows path: "\" becomes "/").
    ''' </summary>
    Friend Class OleDbConnection
        Implements IDisposable

        Public Property ConnectionString As String
        Friend db As SqliteConnection
        Private version As Long = -1

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(db Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Sub Open()
            If db IsNot Nothing Then Throw New InvalidOperationException("The connection was not closed.")
            Dim path As String = ""
            For Each part As String In ConnectionString.Split(";"c)
                Dim kv() As String = part.Split("="c)
                If kv.Length = 2 AndAlso String.Equals(kv(0).Trim(), "Data Source", StringComparison.OrdinalIgnoreCase) Then
                    path = Regex.Replace(kv(1).Trim().Replace("\", "/"), "/{2,}", "/")
                End If
            Next
            ' Jet does not make a missing database file.
            If Not IO.File.Exists(path) Then Throw New OleDbException("Could not find file '" & path & "'.", Nothing)
            db = New SqliteConnection("Data Source=" & path)
            db.Open()
            ' Writes do not wait for the disk, so that a statement at a time stays as quick as in Jet.
            Run("PRAGMA synchronous = OFF")
            CheckSchema()
        End Sub

        ''' <summary>
        ''' Gives every text column of the tables made outside this class COLLATE NOCASE, by editing the
        ''' CREATE TABLE text kept in sqlite_master, and re-sorts the indexes. It runs at Open and, when the
        ''' schema has changed since, before a statement (the tables may be made again from the SQL files).
        ''' </summary>
        Friend Sub CheckSchema()
            If Scalar("PRAGMA schema_version") = version Then Return
            Dim fixes As New List(Of String())
            Using c As New SqliteCommand("SELECT name, sql FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%'", db)
                Using r As SqliteDataReader = c.ExecuteReader()
                    While r.Read()
                        Dim fixedsql As String = OleDbCommand.NoCase(r.GetString(1))
                        If fixedsql <> r.GetString(1) Then fixes.Add(New String() {r.GetString(0), fixedsql})
                    End While
                End Using
            End Using
            If fixes.Count > 0 Then
                Dim newversion As Long = Scalar("PRAGMA schema_version") + 1
                Run("BEGIN IMMEDIATE")
                Run("PRAGMA writable_schema = ON")
                For Each fix As String() In fixes
                    Using c As New SqliteCommand("UPDATE sqlite_master SET sql = @s WHERE type = 'table' AND name = @n", db)
                        c.Parameters.AddWithValue("@s", fix(1))
                        c.Parameters.AddWithValue("@n", fix(0))
                        c.ExecuteNonQuery()
                    End Using
                Next
                Run("PRAGMA schema_version = " & newversion)
                Run("PRAGMA writable_schema = OFF")
                Run("COMMIT")
                Run("REINDEX")
            End If
            version = Scalar("PRAGMA schema_version")
        End Sub

        Private Function Scalar(ByVal sql As String) As Long
            Using c As New SqliteCommand(sql, db)
                Return CLng(c.ExecuteScalar())
            End Using
        End Function

        Private Sub Run(ByVal sql As String)
            Using c As New SqliteCommand(sql, db)
                c.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            If db IsNot Nothing Then db.Dispose()
            db = Nothing
            version = -1
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        ''' <summary>
        ''' The table list (OleDbSchemaGuid.Tables only): TABLE_NAME and TABLE_TYPE "TABLE". The restrictions
        ''' {catalog, schema, name, type} filter by name, without case.
        ''' </summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            Dim name As Object = Nothing
            If restrictions IsNot Nothing AndAlso restrictions.Length > 2 Then name = restrictions(2)
            Dim c As New OleDbCommand("SELECT name AS TABLE_NAME, 'TABLE' AS TABLE_TYPE FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%'" & If(name Is Nothing, "", " AND name = ? COLLATE NOCASE"), Me)
            If name IsNot Nothing Then c.Parameters.AddWithValue("?", name)
            Dim dt As New DataTable("Tables")
            Call New OleDbDataAdapter(c).Fill(dt)
            Return dt
        End Function
    End Class

    Friend NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
    End Class

    ''' <summary>
    ''' Raised for any database error, with SQLite's message.
    ''' </summary>
    Friend Class OleDbException
        Inherits Common.DbException

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    ''' <summary>
    ''' The values given to AddWithValue, in order; their names are not used.
    ''' </summary>
    Friend Class OleDbParameterCollection
        Friend values As New List(Of Object)

        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            values.Add(value)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return values.Count
            End Get
        End Property
    End Class

    Friend Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String
        Public Property Connection As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(ByVal cmdText As String)
            CommandText = cmdText
        End Sub

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            CommandText = cmdText
            Me.Connection = connection
        End Sub

        Public Function ExecuteNonQuery() As Integer
            Return Execute(ToSqlite(), Function(c) c.ExecuteNonQuery())
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return Execute(ToSqlite(), Function(c)
                                           Using r As SqliteDataReader = c.ExecuteReader()
                                               Return New OleDbDataReader(r)
                                           End Using
                                       End Function)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        ''' <summary>
        ''' Runs sql with each @pN bound to the N-th value given to AddWithValue. SQLite's parser has a fixed
        ''' depth, which the command lookups nesting nine or ten "IN (SELECT ...)" pass: then the innermost
        ''' subquery is run first and the list of its values put in its place, until the statement parses.
        ''' </summary>
        Private Function Execute(Of T)(ByVal sql As String, ByVal run As Func(Of SqliteCommand, T)) As T
            Do
                Try
                    Using c As New SqliteCommand(sql, Connection.db)
                        For k As Integer = 1 To Parameters.Count
                            Dim v As Object = Parameters.values(k - 1)
                            If v Is Nothing Then
                                v = DBNull.Value
                            ElseIf TypeOf v Is Boolean Then
                                v = If(CBool(v), 1L, 0L)
                            ElseIf (TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal) AndAlso CDec(v) = Math.Truncate(CDec(v)) Then
                                ' A whole number goes in as one, so a text column gets "10", not "10.0", as in Jet.
                                v = CLng(v)
                            End If
                            c.Parameters.AddWithValue("@p" & k, v)
                        Next
                        Return run(c)
                    End Using
                Catch ex As SqliteException
                    If Not ex.Message.Contains("parser stack overflow") Then Throw New OleDbException(ex.Message, ex)
                End Try
                ' The first subquery to close is an innermost one.
                Dim opens As New Stack(Of Integer)
                Dim i As Integer = 0
                Do
                    If i >= sql.Length Then Throw New OleDbException("parser stack overflow", Nothing)
                    If sql(i) = "'"c Then
                        i = sql.IndexOf("'"c, i + 1)
                        If i < 0 Then i = sql.Length
                    ElseIf sql(i) = "("c Then
                        opens.Push(If(Regex.IsMatch(sql.Substring(i + 1), "^\s*SELECT\b", RegexOptions.IgnoreCase), i, -1))
                    ElseIf sql(i) = ")"c AndAlso opens.Count > 0 AndAlso opens.Peek() >= 0 Then
                        Exit Do
                    ElseIf sql(i) = ")"c AndAlso opens.Count > 0 Then
                        opens.Pop()
                    End If
                    i += 1
                Loop
                Dim s As Integer = opens.Peek()
                Dim values As List(Of String) = Execute(sql.Substring(s + 1, i - s - 1), AddressOf ValueList)
                sql = sql.Substring(0, s) & "(" & String.Join(",", values) & ")" & sql.Substring(i + 1)
            Loop
        End Function

        Private Shared Function ValueList(ByVal c As SqliteCommand) As List(Of String)
            Dim list As New List(Of String)
            Using r As SqliteDataReader = c.ExecuteReader()
                While r.Read()
                    Dim v As Object = r.GetValue(0)
                    list.Add(If(IsDBNull(v), "NULL", If(TypeOf v Is String, "'" & CStr(v).Replace("'", "''") & "'", Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
            Return list
        End Function

        ''' <summary>
        ''' CommandText in SQLite's words: Access words and types turned into SQLite's, and the Nth ? into @pN.
        ''' </summary>
        Private Function ToSqlite() As String
            If Connection Is Nothing OrElse Connection.db Is Nothing Then
                Throw New InvalidOperationException("The command needs an open connection.")
            End If
            Connection.CheckSchema()
            Dim sql As String = Regex.Replace(CommandText, "^\s*DELETE\s+\*\s*FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            Dim sb As New Text.StringBuilder
            Dim count As Integer = 0
            Dim i As Integer = 0
            While i < sql.Length
                Dim ch As Char = sql(i)
                If ch = "'"c OrElse ch = """"c OrElse ch = "["c Then
                    ' Quoted text and [names] are copied as they are ('' inside text ends one piece and opens the next).
                    Dim j As Integer = sql.IndexOf(If(ch = "["c, "]"c, ch), i + 1)
                    If j < 0 Then j = sql.Length - 1
                    sb.Append(sql, i, j - i + 1)
                    i = j + 1
                ElseIf ch = "?"c Then
                    count += 1
                    sb.Append("@p" & count)
                    i += 1
                ElseIf Char.IsLetter(ch) OrElse ch = "_"c Then
                    Dim j As Integer = i
                    While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c)
                        j += 1
                    End While
                    Select Case sql.Substring(i, j - i).ToLowerInvariant()
                        Case "yes", "true"
                            sb.Append("1")
                        Case "no", "false"
                            sb.Append("0")
                        Case Else
                            sb.Append(sql, i, j - i)
                    End Select
                    i = j
                Else
                    sb.Append(ch)
                    i += 1
                End If
            End While
            sql = sb.ToString()
            If Regex.IsMatch(sql, "^\s*(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase) Then sql = NoCase(sql)
            If count > Parameters.Count Then Throw New OleDbException("No value given for one or more required parameters.", Nothing)
            Return sql
        End Function

        ''' <summary>
        ''' Gives each text column declared in a CREATE TABLE or ALTER TABLE ... ADD statement the type TEXT
        ''' and COLLATE NOCASE, unless it names a collation already.
        ''' </summary>
        Friend Shared Function NoCase(ByVal sql As String) As String
            Return Regex.Replace(sql, "((?:\(|,|\bADD(?:\s+COLUMN)?)\s*(?:\[[^\]]*\]|""[^""]*""|`[^`]*`|\w+)\s+)\w*(?:TEXT|CHAR|MEMO|CLOB|STRING)\w*(?:\s*\(\s*\d+\s*\))?(?!\s*\()(?!\s+COLLATE\b)", "$1TEXT COLLATE NOCASE", RegexOptions.IgnoreCase)
        End Function
    End Class

    ''' <summary>
    ''' The whole result of a statement, read at once. Item, GetValue and the type follow the declared column
    ''' type (see the top of the file).
    ''' </summary>
    Friend Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly names As New List(Of String)
        Private ReadOnly types As New List(Of Type)
        Private ReadOnly rows As New List(Of Object())
        Private current As Integer = -1

        Friend Sub New(ByVal r As SqliteDataReader)
            For i As Integer = 0 To r.FieldCount - 1
                names.Add(r.GetName(i))
                types.Add(TypeOfDeclared(r.GetDataTypeName(i)))
            Next
            While r.Read()
                Dim row(names.Count - 1) As Object
                For i As Integer = 0 To names.Count - 1
                    Dim v As Object = r.GetValue(i)
                    ' A column with no declared type (an expression) takes the type of its first value.
                    If types(i) Is Nothing AndAlso Not IsDBNull(v) Then types(i) = If(TypeOf v Is String, GetType(String), If(TypeOf v Is Long, GetType(Integer), GetType(Decimal)))
                    row(i) = v
                Next
                rows.Add(row)
            End While
            For i As Integer = 0 To names.Count - 1
                If types(i) Is Nothing Then types(i) = GetType(Integer)
                For Each row As Object() In rows
                    row(i) = ToType(row(i), types(i))
                Next
            Next
        End Sub

        Private Shared Function TypeOfDeclared(ByVal decl As String) As Type
            decl = decl.ToUpperInvariant()
            If decl = "" Then Return Nothing
            For Each t As String In {"TEXT", "CHAR", "MEMO", "CLOB", "STRING"}
                If decl.Contains(t) Then Return GetType(String)
            Next
            For Each t As String In {"YESNO", "BOOL", "BIT", "LOGICAL"}
                If decl.Contains(t) Then Return GetType(Boolean)
            Next
            For Each t As String In {"INT", "LONG", "SHORT", "BYTE", "COUNTER", "AUTOINCREMENT"}
                If decl.Contains(t) Then Return GetType(Integer)
            Next
            Return GetType(Decimal)
        End Function

        Private Shared Function ToType(ByVal v As Object, ByVal t As Type) As Object
            If IsDBNull(v) OrElse v.GetType() Is t Then Return v
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim d As Decimal
            If t Is GetType(String) Then Return Convert.ToString(v, inv)
            If TypeOf v Is String Then
                ' Text kept in a number column: read it as a number when it is one, else leave it as text.
                Select Case CStr(v).ToLowerInvariant()
                    Case "true", "yes"
                        d = 1
                    Case "false", "no"
                        d = 0
                    Case Else
                        If Not Decimal.TryParse(CStr(v), Globalization.NumberStyles.Float, inv, d) Then Return v
                End Select
            Else
                d = Convert.ToDecimal(v, inv)
            End If
            If t Is GetType(Boolean) Then Return d <> 0
            If t Is GetType(Integer) AndAlso d = Math.Truncate(d) AndAlso Math.Abs(d) <= Integer.MaxValue Then Return CInt(d)
            Return d
        End Function

        Public Function Read() As Boolean
            If current < rows.Count Then current += 1
            Return current < rows.Count
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return rows.Count > 0
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return names.Count
            End Get
        End Property

        Public Function GetName(ByVal i As Integer) As String
            Return names(i)
        End Function

        Public Function GetFieldType(ByVal i As Integer) As Type
            Return types(i)
        End Function

        Public Function GetValue(ByVal i As Integer) As Object
            If current < 0 OrElse current >= rows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
            Return rows(current)(i)
        End Function

        Default Public ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return GetValue(i)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Dim i As Integer = names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
                If i < 0 Then Throw New IndexOutOfRangeException(name)
                Return GetValue(i)
            End Get
        End Property

        Public Sub Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Sub New(ByVal selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        ''' <summary>
        ''' Adds the result's rows to the table, and the columns it lacks (a name given twice by a join is
        ''' numbered: ref, ref1). A closed connection is opened for the time of the fill.
        ''' </summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim wasclosed As Boolean = SelectCommand.Connection IsNot Nothing AndAlso SelectCommand.Connection.db Is Nothing
            If wasclosed Then SelectCommand.Connection.Open()
            Dim r As OleDbDataReader
            Try
                r = SelectCommand.ExecuteReader()
            Finally
                If wasclosed Then SelectCommand.Connection.Close()
            End Try
            Dim cols(r.FieldCount - 1) As DataColumn
            Dim used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 0 To r.FieldCount - 1
                Dim name As String = r.GetName(i)
                Dim k As Integer = 0
                While used.Contains(name)
                    k += 1
                    name = r.GetName(i) & k
                End While
                used.Add(name)
                cols(i) = If(dataTable.Columns(name), dataTable.Columns.Add(name, r.GetFieldType(i)))
            Next
            Dim n As Integer = 0
            While r.Read()
                Dim row As DataRow = dataTable.NewRow()
                For i As Integer = 0 To cols.Length - 1
                    row(cols(i)) = r(i)
                Next
                dataTable.Rows.Add(row)
                n += 1
            End While
            Return n
        End Function
    End Class

End Namespace
