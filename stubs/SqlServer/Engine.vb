' SQL Server stand-in: the T-SQL the project uses, translated and run on SQLite. Stored procedures
' are kept in each database's sys_procedures table and run statement by statement.

''' <summary>An error SQL Server would report, with its number and severity.</summary>
Public Class SqlServerError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Byte

    Public Sub New(ByVal number As Integer, ByVal severity As Byte, ByVal message As String)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class

''' <summary>One statement's outcome: a result set (Columns set) or a count of rows affected.</summary>
Public Class StatementResult
    Public Columns As List(Of String)
    Public DeclaredTypes As List(Of String)
    Public Rows As New List(Of Object())
    Public RowsAffected As Integer
End Class

''' <summary>A stored procedure parameter as CREATE PROCEDURE declares it.</summary>
Public Class ProcedureParameter
    Public Name As String
    Public DefaultValue As String
    Public IsOutput As Boolean
End Class

''' <summary>The databases of the data folder; a name with no file does not exist.</summary>
Public Class Catalog
    Private ReadOnly folder As String
    Private ReadOnly open As New Dictionary(Of String, Database)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal folder As String)
        Me.folder = folder
        Directory.CreateDirectory(folder)
    End Sub

    Private Function PathOf(ByVal name As String) As String
        Return Path.Combine(folder, name & ".db")
    End Function

    ''' <summary>Creates the database from a T-SQL script unless it exists already.</summary>
    Public Sub CreateFromSchema(ByVal name As String, ByVal schemaFile As String)
        If File.Exists(PathOf(name)) Then Return
        Dim db As New Database(PathOf(name))
        Try
            db.RunScript(File.ReadAllText(schemaFile))
        Catch
            db.Close()
            File.Delete(PathOf(name))
            Throw
        End Try
        SyncLock open
            open(name) = db
        End SyncLock
    End Sub

    ''' <summary>The named database, or Nothing when it does not exist; master always exists.</summary>
    Public Function Find(ByVal name As String) As Database
        If String.IsNullOrEmpty(name) Then name = "master"
        SyncLock open
            If Not open.ContainsKey(name) Then
                If Not File.Exists(PathOf(name)) AndAlso Not name.Equals("master", StringComparison.OrdinalIgnoreCase) Then Return Nothing
                ' master is opened or created as an empty SQLite file holding only sys_procedures,
                ' with none of SQL Server's system tables or views.
                open(name) = New Database(PathOf(name))
            End If
            Return open(name)
        End SyncLock
    End Function
End Class

Public Class Database
    Private ReadOnly connection As SqliteConnection

    Public Sub New(ByVal file As String)
        connection = New SqliteConnection("Data Source=" & file)
        connection.Open()
        Run("CREATE TABLE IF NOT EXISTS sys_procedures (name TEXT PRIMARY KEY COLLATE NOCASE, definition TEXT)", Nothing)
    End Sub

    Public Sub Close()
        connection.Close()
        SqliteConnection.ClearAllPools()
    End Sub

    ''' <summary>Runs a script of GO-separated batches; CREATE PROCEDURE batches are stored.</summary>
    Public Sub RunScript(ByVal script As String)
        For Each batch As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            If batch.Trim() = "" Then Continue For
            Dim definition As String = Regex.Replace(batch, "^(\s*--[^\n]*\n)*\s*", "")
            Dim header As Match = Regex.Match(definition, "^CREATE\s+PROC(EDURE)?\s+(\w+)", RegexOptions.IgnoreCase)
            If header.Success Then
                Dim values As New Dictionary(Of String, Object) From {{"@name", header.Groups(2).Value}, {"@definition", definition.Trim()}}
                SyncLock Me
                    Run("INSERT OR REPLACE INTO sys_procedures (name, definition) VALUES (@name, @definition)", values)
                End SyncLock
            Else
                ExecuteBatch(batch, Nothing)
            End If
        Next
    End Sub

    ''' <summary>Runs each statement of a batch with the given @parameters bound.</summary>
    Public Function ExecuteBatch(ByVal sql As String, ByVal values As Dictionary(Of String, Object)) As List(Of StatementResult)
        Dim results As New List(Of StatementResult)
        SyncLock Me
            For Each statement As String In SplitStatements(sql)
                ' SET NOCOUNT is dropped here and RowsAffected is still filled, unlike SQL Server,
                ' where SET NOCOUNT ON suppresses row-count messages.
                If Regex.IsMatch(statement, "^\s*SET\s+NOCOUNT\b", RegexOptions.IgnoreCase) Then Continue For
                results.Add(Run(Translate(statement), values))
            Next
        End SyncLock
        Return results
    End Function

    ''' <summary>
    ''' Runs a stored procedure. supplied maps the caller's parameter names to values; on return it
    ''' holds the final value of every declared parameter, OUTPUT ones included.
    ''' </summary>
    Public Function ExecuteProcedure(ByVal name As String, ByVal supplied As Dictionary(Of String, Object)) As List(Of StatementResult)
        Dim results As New List(Of StatementResult)
        SyncLock Me
            Dim found As StatementResult = Run("SELECT definition FROM sys_procedures WHERE name = @name", New Dictionary(Of String, Object) From {{"@name", name}})
            If found.Rows.Count = 0 Then Throw New SqlServerError(2812, 16, "Could not find stored procedure '" & name & "'.")
            Dim definition As Match = Regex.Match(CStr(found.Rows(0)(0)), "^\s*CREATE\s+PROC(EDURE)?\s+\w+\s*(?<params>.*?)\bAS\b(?<body>.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each parameter As ProcedureParameter In ParseParameters(definition.Groups("params").Value)
                If supplied.ContainsKey(parameter.Name) AndAlso supplied(parameter.Name) IsNot Nothing Then
                    values(parameter.Name) = supplied(parameter.Name)
                ElseIf parameter.DefaultValue IsNot Nothing Then
                    values(parameter.Name) = Run("SELECT " & Translate(parameter.DefaultValue), Nothing).Rows(0)(0)
                ElseIf parameter.IsOutput Then
                    values(parameter.Name) = DBNull.Value
                Else
                    Throw New SqlServerError(201, 16, "Procedure or function '" & name & "' expects parameter '" & parameter.Name & "', which was not supplied.")
                End If
            Next
            For Each statement As String In SplitStatements(definition.Groups("body").Value)
                Dim assignment As Match = Regex.Match(statement, "^\s*SET\s+(@\w+)\s*=(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                If Regex.IsMatch(statement, "^\s*(SET\s+NOCOUNT\b|BEGIN\s*$|END\s*$)", RegexOptions.IgnoreCase) Then
                    Continue For
                ElseIf assignment.Success Then
                    ' Only SET @name = expression assigns here. DECLARE goes to SQLite, which
                    ' rejects it, and SELECT @name = column runs as a query returning a
                    ' comparison, whereas SQL Server declares and assigns.
                    values(assignment.Groups(1).Value) = Run("SELECT " & Translate(assignment.Groups(2).Value), values).Rows(0)(0)
                Else
                    results.Add(Run(Translate(statement), values))
                End If
            Next
            ' Every declared parameter, input ones too, is copied back into supplied, unlike SQL
            ' Server, which returns values only for OUTPUT parameters.
            For Each key As String In values.Keys
                supplied(key) = values(key)
            Next
        End SyncLock
        Return results
    End Function

    Private Shared Function ParseParameters(ByVal text As String) As List(Of ProcedureParameter)
        Dim list As New List(Of ProcedureParameter)
        For Each m As Match In Regex.Matches(text, "(@\w+)\s+[\w]+(\s*\([^)]*\))?(\s*=\s*(?<default>'(?:[^']|'')*'|[^,\s]+))?(?<output>\s+OUT(PUT)?\b)?", RegexOptions.IgnoreCase)
            Dim parameter As New ProcedureParameter With {.Name = m.Groups(1).Value, .IsOutput = m.Groups("output").Success}
            If m.Groups("default").Success Then parameter.DefaultValue = m.Groups("default").Value
            list.Add(parameter)
        Next
        Return list
    End Function

    ''' <summary>Splits at semicolons outside string literals and drops -- comments.</summary>
    Private Shared Function SplitStatements(ByVal sql As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim current As New StringBuilder
        Dim quoted As Boolean = False
        For i As Integer = 0 To sql.Length - 1
            Dim c As Char = sql(i)
            If c = "'"c Then quoted = Not quoted
            If c = "-"c AndAlso Not quoted AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                ' A -- comment runs to the end of its line.
                Do While i + 1 < sql.Length AndAlso sql(i + 1) <> vbLf
                    i += 1
                Loop
            ElseIf c = ";"c AndAlso Not quoted Then
                statements.Add(current.ToString()) : current.Clear()
            Else
                current.Append(c)
            End If
        Next
        statements.Add(current.ToString())
        Return statements.Where(Function(s) s.Trim() <> "").ToList()
    End Function

    ''' <summary>T-SQL to SQLite: identity keys, (max) sizes, GETDATE, SCOPE_IDENTITY and + on strings.</summary>
    Public Shared Function Translate(ByVal sql As String) As String
        sql = Regex.Replace(sql, "\bint\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?", "INTEGER PRIMARY KEY AUTOINCREMENT", RegexOptions.IgnoreCase)
        sql = Regex.Replace(sql, "\(\s*max\s*\)", "", RegexOptions.IgnoreCase)
        ' GETDATE yields local time as text to the millisecond, rather than a datetime value as in
        ' SQL Server.
        sql = Regex.Replace(sql, "\bGETDATE\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f','now','localtime')", RegexOptions.IgnoreCase)
        ' SCOPE_IDENTITY and @@IDENTITY both become the connection's last inserted rowid, so the
        ' difference SQL Server keeps between them is lost.
        sql = Regex.Replace(sql, "\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY\b", "last_insert_rowid()", RegexOptions.IgnoreCase)
        ' A + beside a string literal joins strings; literals are matched whole so none is split.
        Dim tokens As List(Of Match) = Regex.Matches(sql, "'(?:[^']|'')*'|\+").Cast(Of Match)().ToList()
        Dim result As New StringBuilder(sql)
        For i As Integer = tokens.Count - 1 To 0 Step -1
            If tokens(i).Value <> "+" Then Continue For
            Dim afterLiteral As Boolean = i > 0 AndAlso tokens(i - 1).Value <> "+" AndAlso sql.Substring(tokens(i - 1).Index + tokens(i - 1).Length, tokens(i).Index - tokens(i - 1).Index - tokens(i - 1).Length).Trim() = ""
            Dim beforeLiteral As Boolean = i < tokens.Count - 1 AndAlso tokens(i + 1).Value <> "+" AndAlso sql.Substring(tokens(i).Index + 1, tokens(i + 1).Index - tokens(i).Index - 1).Trim() = ""
            ' + becomes || only beside a string literal. Two string columns or variables joined by
            ' + are added numerically by SQLite, unlike SQL Server, which concatenates them.
            If afterLiteral OrElse beforeLiteral Then result.Remove(tokens(i).Index, 1).Insert(tokens(i).Index, "||")
        Next
        Return result.ToString()
    End Function

    ''' <summary>Runs one SQLite statement, binding the @names it uses from values.</summary>
    Private Function Run(ByVal sql As String, ByVal values As Dictionary(Of String, Object)) As StatementResult
        Dim result As New StatementResult
        Using command As SqliteCommand = connection.CreateCommand()
            command.CommandText = sql
            For Each name As String In Regex.Matches(sql, "@\w+").Cast(Of Match)().Select(Function(m) m.Value).Distinct()
                Dim key As String = If(values Is Nothing, Nothing, values.Keys.FirstOrDefault(Function(k) String.Equals(k, name, StringComparison.OrdinalIgnoreCase)))
                If key Is Nothing Then Throw New SqlServerError(137, 15, "Must declare the scalar variable """ & name & """.")
                command.Parameters.AddWithValue(name, If(values(key), DBNull.Value))
            Next
            Try
                Using reader As SqliteDataReader = command.ExecuteReader()
                    If reader.FieldCount = 0 Then
                        result.RowsAffected = Math.Max(reader.RecordsAffected, 0)
                        Return result
                    End If
                    result.Columns = New List(Of String)
                    result.DeclaredTypes = New List(Of String)
                    For i As Integer = 0 To reader.FieldCount - 1
                        result.Columns.Add(reader.GetName(i))
                        Dim declared As String = ""
                        Try
                            declared = reader.GetDataTypeName(i)
                        Catch
                        End Try
                        result.DeclaredTypes.Add(declared)
                    Next
                    Do While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        reader.GetValues(row)
                        result.Rows.Add(row)
                    Loop
                    result.RowsAffected = result.Rows.Count
                End Using
            Catch ex As SqliteException
                ' Every SQLite failure, a key violation included, surfaces as number 50000 with
                ' severity 16, where SQL Server reports a specific number such as 2627.
                Throw New SqlServerError(50000, 16, ex.Message)
            End Try
        End Using
        Return result
    End Function
End Class
