Imports System.Data
Imports System.Data.SqlClient
Namespace Data.SQLBased
    ''' <summary>
    ''' Runs ad-hoc SQL text against SQL Server through one SqlConnection held by the instance. Each
    ''' method opens the connection on demand and, except GetDataReader, closes it again in its
    ''' Finally block. Failures are recorded in HasError and ErrorMessage and are rethrown, wrapped
    ''' in a new Exception, only when HandleExceptions is False. With the default of True, callers
    ''' must check HasError after each call, because the method then returns its type's default or a
    ''' sentinel value.
    ''' </summary>
    Public Class clsDbTier
#Region "properties and methods"
        Private pConnectionString As String
        ''' <summary>
        ''' Every method shares this one connection; because it is closed after each call,
        ''' OpenConnection can reopen it later with a changed ConnectionString.
        ''' </summary>
        Private Conn As SqlConnection = New SqlConnection
        Private command As SqlCommand
        ''' <summary>
        ''' GetDataReader sets this and hands it to the caller; the class never closes it itself.
        ''' </summary>
        Dim dr As SqlDataReader
#End Region
#Region "ErrorHandling"
        Private pErrorMessage As String
        ''' <summary>
        ''' Defaults to True, meaning SQL errors are turned into HasError and ErrorMessage instead
        ''' of propagating.
        ''' </summary>
        Private pHandleExceptions As Boolean = True
        Private pHasError As Boolean = False
        Public Property ErrorMessage() As String
            Get
                Return pErrorMessage
            End Get
            Set(ByVal Value As String)
                pErrorMessage = Value
            End Set
        End Property
        Public Property HasError() As Boolean
            Get
                Return pHasError
            End Get
            Set(ByVal Value As Boolean)
                pHasError = Value
            End Set
        End Property
        Public Property HandleExceptions() As Boolean
            Get
                Return pHandleExceptions
            End Get
            Set(ByVal Value As Boolean)
                pHandleExceptions = Value
            End Set
        End Property
        Public Property ConnectionString() As String
            Get
                ' An unset or empty value falls back to GetOptions.ConnectionString, so a string
                ' given to a constructor takes precedence only when it is non-empty.
                If pConnectionString <> "" Then
                    Return pConnectionString
                Else
                    Return GetOptions.ConnectionString
                End If
            End Get
            Set(ByVal Value As String)
                pConnectionString = Value
            End Set
        End Property

#End Region
#Region "constructors"
        Public Sub New()

        End Sub
        Public Sub New(ByVal ConnectionStr As String)
            ConnectionString = ConnectionStr
        End Sub
        Public Sub New(ByVal ConnectionStr As String, ByVal DoHandleExceptions As Boolean)
            ConnectionString = ConnectionStr
            HandleExceptions = DoHandleExceptions
        End Sub
#End Region
#Region "functions"
        ''' <summary>
        ''' Every Catch block calls this before deciding whether to rethrow, so the error state is
        ''' recorded in both modes.
        ''' </summary>
        Private Sub SetError(ByVal anErrorMessage)
            pHasError = True
            pErrorMessage = anErrorMessage
            Trace.Write(anErrorMessage)
        End Sub
        ''' <summary>
        ''' Every public query method calls this, so HasError describes only the most recent call.
        ''' </summary>
        Public Sub ClearError()
            pHasError = False
            pErrorMessage = ""
        End Sub
        Public Sub OpenConnection()
            ' The string is assigned only while the connection is not open, because SqlConnection
            ' refuses a ConnectionString change on an open connection. An already open connection,
            ' such as one still used by a GetDataReader result, is reused as it is.
            If Conn.State <> ConnectionState.Open Then
                Conn.ConnectionString = ConnectionString
                Conn.Open()
            End If
        End Sub

        Public Function GetDataSet(ByVal Sql As String) As DataSet

            ClearError()

            Dim Command As SqlCommand
            Dim DA As SqlDataAdapter

            ' OpenConnection runs before the Try, so a failure to connect propagates as the
            ' original exception whatever HandleExceptions says, and HasError is not set.
            OpenConnection()
            Command = New SqlCommand(Sql, Conn)
            DA = New SqlDataAdapter(Sql, Conn)

            Dim DS As New DataSet

            Try
                ' Fill names the first result table "Table" and any further result sets "Table1",
                ' "Table2" and so on.
                DA.Fill(DS)
                Return DS
            Catch ex As SqlException
                SetError(ex.Message)
                ' When exceptions are handled, the function falls through its end and returns
                ' Nothing, so callers must test HasError or check for Nothing.
                If _
                    HandleExceptions = False Then Throw  _
                    New Exception("Error in GetDataSet : " + ex.Message, ex)
            Finally
                ' Fill leaves an already open connection open, so this Close is what actually
                ' releases it after success as well as failure.
                Conn.Close()
            End Try


        End Function
        ''' <summary>
        ''' Declared without a return type, so it returns Object; on success that is a DataView over
        ''' the table that Fill stored under tblName, and Nothing after a handled SqlException.
        ''' </summary>
        Public Function GetDataGrid(ByVal Sql As String, ByVal tblName As String)
            ClearError()
            Dim Command As SqlCommand
            Dim DA As SqlDataAdapter
            OpenConnection()
            Command = New SqlCommand(Sql, Conn)
            DA = New SqlDataAdapter(Sql, Conn)
            Dim DS As New DataSet
            Try
                DA.Fill(DS, tblName)
                Dim dataView As New DataView(DS.Tables(tblName))
                Return dataView
            Catch ex As SqlException
                SetError(ex.Message)
                If _
                    HandleExceptions = False Then Throw  _
                    New Exception("Error in GetDataGrid : " + ex.Message, ex)
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Works like GetDataSet, except that the first result set is stored under tblName instead
        ''' of "Table".
        ''' </summary>
        Public Function GetData(ByVal Sql As String, ByVal tblName As String) As DataSet
            ClearError()
            Dim Command As SqlCommand
            Dim DA As SqlDataAdapter
            OpenConnection()
            Command = New SqlCommand(Sql, Conn)
            DA = New SqlDataAdapter(Sql, Conn)
            Dim DS As New DataSet
            Try
                DA.Fill(DS, tblName)
                Return DS
            Catch ex As SqlException
                SetError(ex.Message)
                If _
                    HandleExceptions = False Then Throw  _
                    New Exception("Error in GetData : " + ex.Message, ex)
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' The returned reader keeps the shared connection open, so the caller must close it before
        ''' calling any other method on this instance; every other method closes Conn in its Finally
        ''' block, which would cut the reader off.
        ''' </summary>
        Public Function GetDataReader(ByVal Sql As String) As SqlDataReader
            Try
                ClearError()
                OpenConnection()
                command = New SqlCommand(Sql, Conn)
                ' CloseConnection ties the connection's lifetime to the reader, so closing the
                ' reader closes Conn; for that reason the Finally block below is empty.
                dr = command.ExecuteReader(CommandBehavior.CloseConnection)
                Return dr
            Catch ex As SqlException
                SetError(ex.Message)
                If HandleExceptions = False Then
                    Throw New Exception("Error in GetDataReader : " + ex.Message, ex)
                End If
            Finally

            End Try
        End Function

        ''' <summary>
        ''' Returns the first column of the first row as text: "" when the query yields no row or a
        ''' NULL, and "-1" after a handled SqlException.
        ''' </summary>
        Public Function GetDataScalar(ByVal Sql As String) As String
            Dim result
            Try
                ClearError()
                OpenConnection()
                command = New SqlCommand(Sql, Conn)
                result = command.ExecuteScalar
                If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                    Return result.ToString
                Else : Return ""
                End If
            Catch ex As SqlException
                ' Assigning -1 to this String function stores "-1"; with HandleExceptions False
                ' the value is never seen, because the wrapped exception is thrown.
                GetDataScalar = -1
                SetError(ex.Message)
                If HandleExceptions = False Then
                    Throw  _
                        New Exception("Error in GetDataScalar : " + ex.Message, ex)
                End If
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Returns True only when the statement ran without a SqlException; the affected row count
        ''' is discarded, and other exception types are not caught.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal CommandText As String) As Boolean
            Dim sqlCmd As SqlCommand
            ExecuteNonQuery = False
            OpenConnection()
            ClearError()
            sqlCmd = New SqlCommand
            sqlCmd.Connection = Conn
            sqlCmd.CommandText = CommandText
            Try
                sqlCmd.ExecuteNonQuery()
                ExecuteNonQuery = True
            Catch ex As SqlException
                SetError(ex.Message)
                ExecuteNonQuery = False
                If _
                    HandleExceptions = False Then Throw  _
                    New Exception("Error in ExecuteNonQuery : " +  _
                                  ex.Message, ex)
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Converts the first column of the first row to Integer; a query with no row gives 0,
        ''' since Nothing converts to 0.
        ''' </summary>
        Public Function GetCount(ByVal Sql As String) As Integer
            Try
                OpenConnection()
                ClearError()
                Dim cmd As New SqlCommand(Sql, Conn)
                Dim result As Integer
                ' A NULL or non-numeric result makes this conversion throw, and the broad Catch
                ' turns that into a return value of 0 with HasError set.
                result = cmd.ExecuteScalar
                Return result
            Catch ex As Exception
                GetCount = 0
                SetError(ex.Message)
                If HandleExceptions = False Then
                    Throw New Exception("Error in GetCount : " + ex.Message, ex)
                End If
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Returns the number of rows the statement affected; after a handled failure the function
        ''' ends without assigning a value and returns 0.
        ''' </summary>
        Public Function AddData(ByVal Sql As String) As Integer
            ClearError()
            OpenConnection()
            Try
                Dim Cmd As New SqlCommand(Sql, Conn)
                Dim result As Integer
                result = Cmd.ExecuteNonQuery()
                Return result
            Catch ex As Exception
                SetError(ex.Message)
                If HandleExceptions = False Then
                    Throw New Exception("Error in AddData : " + ex.Message, ex)
                End If
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Has no declared return type and never assigns one, so it returns Nothing; success or
        ''' failure is visible only through HasError.
        ''' </summary>
        Public Function UpdateData(ByVal Sql As String)
            OpenConnection()
            ClearError()
            Try
                Dim Cmd As New SqlCommand(Sql, Conn)
                Dim result As Integer
                result = Cmd.ExecuteNonQuery()

            Catch ex As Exception
                SetError(ex.Message)
                If HandleExceptions = False Then
                    Throw New Exception("Error in UpdateData : " + ex.Message, ex)
                End If
            Finally
                Conn.Close()
            End Try
        End Function

        ''' <summary>
        ''' Same shape as UpdateData: the affected row count is read but not returned.
        ''' </summary>
        Public Function DeleteData(ByVal Sql As String)
            OpenConnection()
            ClearError()
            Try
                Dim Cmd As New SqlCommand(Sql, Conn)
                Dim result As Integer
                result = Cmd.ExecuteNonQuery()

            Catch ex As Exception
                SetError(ex.Message)
                If HandleExceptions = False Then
                    Throw New Exception("Error in DeleteData : " + ex.Message, ex)
                End If
            Finally
                Conn.Close()
            End Try

        End Function

        Public Function GetLatestRecordID(ByVal Table As String,  _
                ByVal Field As String, ByVal Where As String) As Integer
            OpenConnection()
            ClearError()
            Dim newSql As String
            ' Table and Field are placed into the SQL text as given. Where is appended after a
            ' space unchanged, so it must carry the WHERE keyword itself: Table "Orders", Field
            ' "OrderID" and Where "where CustID = 5" give "select Max(OrderID) as MaxID from
            ' Orders where CustID = 5".
            newSql = "select Max(" & Field & ") as MaxID from " & Table
            If Where <> "" Then
                newSql = newSql & " " & Where
            End If
            Dim Command As New SqlCommand(newSql, Conn)
            Dim dr As SqlDataReader
            Try
                dr = command.ExecuteReader
                ' Without a GROUP BY in Where, the aggregate returns one row even when nothing
                ' matches, with MaxID NULL; if no row is read, the function returns 0.
                If dr.Read() Then
                    If Not IsDBNull(dr.Item("MaxID")) Then
                        GetLatestRecordID = dr.Item("MaxID")
                        ' Example: a maximum of 41 returns 42, while a NULL maximum or one below
                        ' 1, such as 0 or -3, returns 1, so a read row never yields less than 1.
                        If GetLatestRecordID < 1 Then
                            GetLatestRecordID = 1
                        Else : GetLatestRecordID = GetLatestRecordID + 1
                        End If
                    Else : GetLatestRecordID = 1
                    End If
                End If
            Catch ex As Exception
                ' -1 marks a handled failure and differs from every successful result.
                GetLatestRecordID = -1
                SetError(ex.Message)
                If HandleExceptions = False Then
                    Throw New Exception("Error in DeleteData : " + ex.Message, ex)
                End If
            Finally
                ' This local dr is still Nothing when ExecuteReader failed, hence the check before
                ' closing it.
                If Not dr Is Nothing Then dr.Close()
                Conn.Close()
            End Try

        End Function
#End Region

    End Class
End Namespace
