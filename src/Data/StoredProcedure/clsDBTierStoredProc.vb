Imports System.Data
Imports System.Data.SqlClient
Namespace Data.StoredProcedure

	''' <summary>
	''' Calls SQL Server stored procedures and opens a new SqlConnection for each call, closing it
	''' before returning except in GetDataReader, whose reader owns it. GetDataSet takes up to three
	''' parameters inline; the other execute methods use the SqlParameter objects collected by
	''' AddParameter. Those objects stay in pParamCollection across calls until ClearParameters is
	''' called.
	''' </summary>
	Public Class clsDBTierStoredProc
		Private pErrorMessage As String
		Private pHandleExceptions As Boolean = True
		Private pHasError As Boolean = False
		Private pConstr As String = ""
		''' <summary>
		''' Holds SqlParameter objects; each execute method attaches these same objects to its
		''' command, so values the server writes into them can be read afterwards through
		''' GetOutputParameterValue.
		''' </summary>
		Private pParamCollection As ArrayList = New ArrayList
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

		Private Sub SetError(ByVal anErrorMessage)
			pHasError = True
			pErrorMessage = anErrorMessage
			Trace.Write(anErrorMessage)
		End Sub
		Public Sub ClearError()
			pHasError = False
			pErrorMessage = ""
		End Sub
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
				' An unset or empty value falls back to GetOptions.ConnectionString.
				If pConstr <> "" Then
					Return pConstr
				Else
					Return GetOptions.ConnectionString
				End If
			End Get
			Set(ByVal Value As String)
				pConstr = Value
			End Set
		End Property

		Public Function GetDataSet(ByVal ProcedureName As String,  _
								   Optional ByVal ParameterName1 As String = "",  _
								   Optional ByRef ParameterValue1 As Object = Nothing,  _
								   Optional ByVal ParameterDirection1 As  _
	ParameterDirection = ParameterDirection.Input,  _
								   Optional ByVal ParameterName2 As String = "",  _
								   Optional ByRef ParameterValue2 As Object = Nothing,  _
								   Optional ByVal ParameterDirection2 As  _
	ParameterDirection = ParameterDirection.Input,  _
								   Optional ByVal ParameterName3 As String = "",  _
								   Optional ByRef ParameterValue3 As Object = Nothing,  _
								   Optional ByVal ParameterDirection3 As _
	ParameterDirection = ParameterDirection.Input) As DataSet
			Dim Connect As SqlConnection
			Dim DA As New System.Data.SqlClient.SqlDataAdapter
			Dim DS As New DataSet

			Try
				ClearError()
				Connect = New SqlConnection(ConnectionString)
				DA.SelectCommand = New SqlCommand(ProcedureName, Connect)
				DA.SelectCommand.CommandType = CommandType.StoredProcedure
				If ParameterValue1 Is Nothing = False Then
					Dim dataParam As New SqlParameter
					dataParam.Direction = ParameterDirection1
					dataParam.ParameterName = ParameterName1
					dataParam.Value = ParameterValue1
					DA.SelectCommand.Parameters.Add(dataParam)
				End If
				If ParameterValue2 Is Nothing = False Then
					Dim dataParam2 As New SqlParameter
					dataParam2.Direction = ParameterDirection2
					dataParam2.ParameterName = ParameterName2
					dataParam2.Value = ParameterValue2
					DA.SelectCommand.Parameters.Add(dataParam2)
				End If
				If ParameterValue3 Is Nothing = False Then
					Dim dataParam3 As New SqlParameter
					dataParam3.Direction = ParameterDirection3
					dataParam3.ParameterName = ParameterName3
					dataParam3.Value = ParameterValue3
					DA.SelectCommand.Parameters.Add(dataParam3)
				End If

				Connect.Open()
				DA.Fill(DS)
			Catch ex As Exception
				SetError(ex.Message)
				If HandleExceptions = False Then
					Throw New Exception("Error in ExecuteSPReader : " +  _
										ex.Message, ex)
				End If
			Finally
				If Connect Is Nothing = False Then
					Connect.Close()
				End If
				' Assigned in Finally, so a DataSet is returned after handled errors too, empty or
				' partly filled; an empty result is no proof of success, so check HasError.
				GetDataSet = DS
				' Only slots whose direction is Output are copied back into the ByRef arguments;
				' InputOutput and ReturnValue slots keep the caller's original value.
				If (ParameterValue1 Is Nothing = False) And  _
				 (ParameterDirection1 = ParameterDirection.Output) Then
					ParameterValue1 = DA.SelectCommand.Parameters.Item(ParameterName1).Value
				End If
				If (ParameterValue2 Is Nothing = False) And  _
				 (ParameterDirection2 = ParameterDirection.Output) Then
					ParameterValue2 =  _
				  DA.SelectCommand.Parameters.Item(ParameterName2).Value
				End If
				If (ParameterValue3 Is Nothing = False) And  _
				 (ParameterDirection3 = ParameterDirection.Output) Then
					ParameterValue3 =  _
					  DA.SelectCommand.Parameters.Item(ParameterName3).Value
				End If
			End Try
		End Function


		''' <summary>
		''' Returns Nothing and only empties the collection; call it before adding parameters for a
		''' different procedure, since the execute methods leave the collection intact.
		''' </summary>
		Public Function ClearParameters()
			pParamCollection.Clear()
		End Function

		''' <summary>
		''' Parameters are kept in call order and are attached to later commands in that order with
		''' the direction given here.
		''' </summary>
		Public Function AddParameter(ByVal ParameterName As String,  _
									 ByVal ParameterValue As Object,  _
									 ByVal ParameterDirection As  _
									 ParameterDirection)
			Dim myParam As SqlParameter
			myParam = New SqlParameter
			myParam.Direction = ParameterDirection
			myParam.ParameterName = ParameterName
			myParam.Value = ParameterValue
			pParamCollection.Add(myParam)
		End Function
		''' <summary>
		''' Searches the collected parameters in order and returns the Value of the first one whose
		''' name matches, or Nothing when none matches; it is meaningful only after an execute
		''' method has run.
		''' </summary>
		Public Function GetOutputParameterValue(ByVal ParameterName  _
		  As String)
			Dim param As New SqlParameter
			Dim value
			For Each param In pParamCollection
				If param.ParameterName = ParameterName Then
					value = param.Value
					Exit For
				End If
			Next
			Return value
		End Function

		''' <summary>
		''' Fills one DataTable from the first result set; after a handled error the table returned
		''' is empty rather than Nothing.
		''' </summary>
		Public Function GetDataTable(ByVal ProcedureName As String) As _
								DataTable
			Dim mySQLAdapter As New SqlDataAdapter
			Dim myDataTable As New DataTable
			Dim myConnection As SqlConnection
			Dim dataParam As SqlParameter
			Try
				ClearError()
				myConnection = New SqlConnection(ConnectionString)
				mySQLAdapter.SelectCommand = New SqlCommand(ProcedureName,  _
															myConnection)
				mySQLAdapter.SelectCommand.CommandType =  _
				 CommandType.StoredProcedure
				' The collected objects themselves are added, not copies, so they belong to this
				' command until the Clear below detaches them.
				For Each dataParam In pParamCollection
					mySQLAdapter.SelectCommand.Parameters.Add(dataParam)
				Next
				myConnection.Open()
				mySQLAdapter.Fill(myDataTable)
			Catch ex As Exception
				SetError(ex.Message)
				If HandleExceptions = False Then
					Throw New Exception("Error in GetDataTable : " +  _
										ex.Message, ex)
				End If
			Finally
				If myConnection Is Nothing = False Then
					myConnection.Close()
				End If
				GetDataTable = myDataTable
				' SelectCommand is still Nothing when the SqlConnection constructor failed, for
				' example on a malformed connection string, and then the copy-back is skipped.
				If Not mySQLAdapter.SelectCommand Is Nothing Then
					For Each dataParam In pParamCollection
						' For non-Output parameters, the value is read from the command's
						' parameter of the same name, which is the same object; Output parameters
						' are skipped but still hold what the server returned, because they are
						' that shared object too.
						If dataParam.Direction <> ParameterDirection.Output  _
						  Then
							dataParam.Value =  _
						  mySQLAdapter.SelectCommand.Parameters(dataParam. _
								ParameterName).Value
						End If
					Next
					' Frees the collected parameters for the next call.
					mySQLAdapter.SelectCommand.Parameters.Clear()
				End If
			End Try
		End Function


		''' <summary>
		''' Returns the first column of the first row, DBNull.Value for a NULL, and Nothing when
		''' there are no rows or after a handled error.
		''' </summary>
		Public Function ExecuteScalar(ByVal ProcedureName As String) _
			As Object
			Dim conn As SqlConnection
			Dim myScalar As Object
			Dim command As SqlCommand
			Dim dataParam As SqlParameter
			Try
				ClearError()
				conn = New SqlConnection(ConnectionString)
				command = New SqlCommand(ProcedureName, conn)
				command.CommandType = CommandType.StoredProcedure
				For Each dataParam In pParamCollection
					command.Parameters.Add(dataParam)
				Next

				conn.Open()
				myScalar = command.ExecuteScalar
			Catch ex As Exception
				SetError(ex.Message)
				If HandleExceptions = False Then
					Throw New Exception("Error in ExecuteScalar : " +  _
										ex.Message, ex)
				End If

			Finally
				If conn Is Nothing = False Then
					conn.Close()
				End If
				If Not command Is Nothing Then
					For Each dataParam In pParamCollection
						If dataParam.Direction <> ParameterDirection.Output  _
						  Then
							dataParam.Value =  _
						  command.Parameters(dataParam.ParameterName).Value
						End If
					Next
					' Frees the collected parameters for the next call.
					command.Parameters.Clear()
				End If
			End Try
			ExecuteScalar = myScalar
		End Function

		''' <summary>
		''' Returns the count from ExecuteNonQuery, which SqlClient reports as -1 when the procedure
		''' sets NOCOUNT ON; it is 0 when a handled error occurs before execution completes.
		''' </summary>
		Public Function ExecuteNonQuery(ByVal ProcedureName As String)  _
			As Integer
			Dim conn As SqlConnection
			Dim Cmd As SqlCommand
			Dim rowsAff As Integer
			Dim dataParam As SqlParameter
			Try
				ClearError()
				conn = New SqlConnection(ConnectionString)
				Cmd = New SqlCommand(ProcedureName, conn)
				Cmd.CommandType = CommandType.StoredProcedure
				For Each dataParam In pParamCollection
					Cmd.Parameters.Add(dataParam)
				Next
				conn.Open()
				rowsAff = Cmd.ExecuteNonQuery

			Catch ex As Exception
				SetError(ex.Message)
				If HandleExceptions = False Then
					Throw New Exception("Error in ExecuteScalar : " +  _
										ex.Message, ex)
				End If
			Finally
				If conn Is Nothing = False Then
					conn.Close()
				End If
				' Cmd is Nothing only when the connection could not be constructed; then no
				' parameters were attached and there is nothing to detach.
				If Not Cmd Is Nothing Then
					For Each dataParam In pParamCollection
						If dataParam.Direction <> ParameterDirection.Output  _
						  Then
							dataParam.Value =  _
						  Cmd.Parameters(dataParam.ParameterName).Value
						End If
					Next
					' Frees the collected parameters for the next call.
					Cmd.Parameters.Clear()
				End If
			End Try
			ExecuteNonQuery = rowsAff
		End Function

		''' <summary>
		''' Output parameter values reach the collected objects only after the caller closes the
		''' returned reader, because SqlClient fills output parameters when the reader is closed.
		''' </summary>
		Public Function GetDataReader(ByVal ProcedureName As String) _
			As SqlDataReader
			Dim reader As SqlDataReader
			Dim dataParam As SqlParameter
			Dim Connect As SqlConnection
			Try
				ClearError()
				Connect = New SqlConnection(ConnectionString)
				Dim Command As New SqlCommand(ProcedureName, Connect)
				Command.CommandType = CommandType.StoredProcedure
				For Each dataParam In pParamCollection
					Command.Parameters.Add(dataParam)
				Next
				Connect.Open()
				' Closing the reader closes its connection.
				reader = Command.ExecuteReader(CommandBehavior.CloseConnection)

			Catch ex As Exception
				SetError(ex.Message)
				' On failure no reader owns the connection, so it is closed here; on success it is
				' left open for the reader.
				If Not Connect Is Nothing Then Connect.Close()
				If HandleExceptions = False Then
					Throw New Exception("Error in ExecuteScalar : " +  _
										ex.Message, ex)
				End If
			Finally

				' Assigned in Finally, so a handled error returns Nothing.
				GetDataReader = reader
			End Try
		End Function

	End Class
End Namespace
