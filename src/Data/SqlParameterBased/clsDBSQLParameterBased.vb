' Runs a parameterized SQL query and returns its rows as a DataTable. Callers build the parameter
' list with ClearParameters and AddParameter, then call SelectDataTable, which attaches the list
' to a new command, fills a table and closes the connection. Failures set HasError and
' ErrorMessage, and HandleExceptions decides whether they are also rethrown, wrapped, to the
' caller. When no connection string has been assigned, the one built by GetOptions is used.
Imports System.Data
Imports System.Data.SqlClient

Namespace Data.SqlParameterBased
    Public Class clsDBSQLParameterBased
#Region " Members "
        Private pErrorMessage As String
        Private pHandleExceptions As Boolean = True
        Private pHasError As Boolean = False
        Private pConstr As String = ""
        ''' <summary>
        ''' Holds SqlParameter objects in insertion order. SelectDataTable does not empty it, so
        ''' parameters carry over to the next query until ClearParameters is called.
        ''' </summary>
        Private pParamCollection As New ArrayList
#End Region

#Region " Properties "
        Property ErrorMessage() As String
            Get
                Return pErrorMessage
            End Get
            Set(ByVal Value As String)
                pErrorMessage = Value
            End Set
        End Property

        Property HasError() As Boolean
            Get
                Return pHasError
            End Get
            Set(ByVal Value As Boolean)
                pHasError = Value
            End Set
        End Property

        ''' <summary>
        ''' Also writes the message to trace output, so errors stay visible even when
        ''' HandleExceptions swallows them.
        ''' </summary>
        Private Sub SetError(ByVal anErrorMessage)
            pHasError = True
            pErrorMessage = anErrorMessage
            Trace.Write(anErrorMessage)
        End Sub

        Sub ClearError()
            pHasError = False
            pErrorMessage = ""
        End Sub

        Property HandleExceptions() As Boolean
            Get
                Return pHandleExceptions
            End Get
            Set(ByVal Value As Boolean)
                pHandleExceptions = Value
            End Set
        End Property

        Property ConnectionString() As String
            Get
                ' An empty string means none was assigned, so each read then falls back to the
                ' string GetOptions rebuilds from settings.
                If pConstr <> "" Then
                    Return pConstr
                Else
                    Return AllaZa.GetOptions.ConnectionString
                End If
            End Get
            Set(ByVal Value As String)
                pConstr = Value
            End Set
        End Property

#End Region

#Region " Methods "
        Function ClearParameters()
            pParamCollection.Clear()
        End Function

        Function AddParameter(ByVal ParameterName As String, ByVal ParameterValue As Object, ByVal ParameterDirection As ParameterDirection)
            Dim p As New SqlParameter
            p.Direction = ParameterDirection
            p.ParameterName = ParameterName
            p.Value = ParameterValue
            pParamCollection.Add(p)

        End Function

        Function SelectDataTable(ByVal SQL As String) As DataTable
            Dim con As SqlConnection
            Dim da As New SqlDataAdapter
            Dim p As SqlParameter
            Dim dt As New DataTable
            Dim dt2 As New DataTable
            Try
                ClearError()

                con = New SqlConnection(Me.ConnectionString())

                da.SelectCommand = New SqlCommand(SQL, con)
                ' A SqlParameter can belong to only one command at a time; the Finally block
                ' detaches them again so the next call can add the same objects.
                For Each p In pParamCollection
                    da.SelectCommand.Parameters.Add(p)
                Next
                con.Open()
                da.Fill(dt2)

            Catch e As Exception
                SetError(e.Message)
                ' With HandleExceptions True the error is only recorded, and the table, empty or
                ' partly filled, is still returned.
                If HandleExceptions = True Then
                Else
                    Throw New Exception("Error in GetDataTable : " & e.Message, e)
                End If
            Finally
                ' con stays Nothing if creating the connection threw, for example on a malformed
                ' connection string.
                If Not con Is Nothing Then con.Close()
                ' Frees the collected parameters for the next call.
                If Not da.SelectCommand Is Nothing Then da.SelectCommand.Parameters.Clear()
                SelectDataTable = dt2
            End Try
        End Function

#End Region
    End Class
End Namespace
