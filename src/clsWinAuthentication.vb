' Identifies the current Windows user and checks that user against the tbluser table, optionally
' registering a missing user through a stored procedure. AuthenticateUser splits the Windows
' account name into domain and user, then LoadUserDetails looks up the matching row and fills
' UserID and FirstName. When no row is found and SilentMode is False, a dialog is shown, and if it
' reports a user was added, authentication is retried. AddNewUser inserts a record built from
' WinUser and WinDomain, so those must be set first, and re-authenticates on success.
Imports System.Security.Principal

Public Class clsWinAuthentication
    ''' <summary>
    ''' Shared by every LoadUserDetails lookup and created with the connection string when the
    ''' object is built.
    ''' </summary>
    Private aclsDB As New Data.SQLBased.clsDbTier(GetOptions.ConnectionString)
    Private pUserID As Integer
    Private pWinUser As String
    Private pWinDomain As String
    Private pFirstName As String

    Property UserID() As Integer
        Get
            Return pUserID
        End Get
        Set(ByVal value As Integer)
            pUserID = value
        End Set
    End Property

    Property WinUser() As String
        Get
            Return pWinUser
        End Get
        Set(ByVal value As String)
            pWinUser = value
        End Set
    End Property

    Property WinDomain() As String

        Get
            Return pWinDomain

        End Get
        Set(ByVal value As String)
            pWinDomain = value
        End Set
    End Property

    Property FirstName() As String
        Get
            Return pFirstName
        End Get
        Set(ByVal value As String)
            pFirstName = value
        End Set
    End Property

    Public Function AddNewUser() As Boolean
        Dim adb As New Data.StoredProcedure.clsDBTierStoredProc
        adb.ConnectionString = GetOptions.ConnectionString
        'Build a user record with winUser


        adb.AddParameter("@WinDomain", WinDomain, ParameterDirection.Input)
        adb.AddParameter("@WinUser", WinUser, ParameterDirection.Input)
        adb.AddParameter("@Email", WinUser.ToString & "@" & WinDomain.ToString & ".com", ParameterDirection.Input)
        ' FirstName is filled with the Windows user name, and LastName is left empty.
        adb.AddParameter("@FirstName", WinUser, ParameterDirection.Input)

        adb.AddParameter("@LastName", "", ParameterDirection.Input)
        adb.AddParameter("@NotifyEmail", 1, ParameterDirection.Input)
        adb.AddParameter("@NotifyNetSend", 1, ParameterDirection.Input)

        ' The 1 only seeds the output parameter. The returned id is not read here because
        ' AuthenticateUser reloads UserID from the table.
        adb.AddParameter("@User_id", 1, ParameterDirection.Output)
        Try

            adb.HandleExceptions = True
            adb.ExecuteNonQuery("proc_Inserttbluser")
            If adb.HasError Then
                Trace.Write("error adding user " & adb.ErrorMessage)
                Return False
            Else
                MsgBox("Added " & WinUser & " as a new user successfully.")
                ' Reloads the new row into UserID and FirstName. The result is ignored.
                Me.AuthenticateUser(False)
                Return True

            End If
        Catch ex As Exception
            Return False

        End Try
    End Function


    Public Sub GetUserDetails()
        Dim strUser As String()

        Dim winUser As WindowsPrincipal = New WindowsPrincipal(WindowsIdentity.GetCurrent)
        strUser = winUser.Identity.Name.Split("\"c)

        pWinUser = strUser(1)
        pWinDomain = strUser(0)


    End Sub

    Public Function AuthenticateUser(ByVal SilentMode As Boolean) As Boolean
        Dim blnHasAccess As Boolean = False
        Dim strUser As String()
        Try
            Dim winUser As WindowsPrincipal = New WindowsPrincipal(WindowsIdentity.GetCurrent)
            strUser = winUser.Identity.Name.Split("\"c)

            pWinUser = strUser(1)
            pWinDomain = strUser(0)


            blnHasAccess = winUser.Identity.IsAuthenticated
            If blnHasAccess Then
                ' Zero means either no matching row or a failed lookup, and both deny access.
                If LoadUserDetails(winUser) = 0 Then

                    blnHasAccess = False

                    If SilentMode = False Then
                        Dim frm As New frmAbout
                        frm.ShowDialog()
                        If frm.UserAdded Then
                            ' Recurses after the dialog adds a user, so the dialog repeats while
                            ' no row is found and UserAdded stays true.
                            blnHasAccess = AuthenticateUser(SilentMode)
                        End If
                    End If
                End If
            Else
                blnHasAccess = False
            End If
        Finally
            ' Assigning the function name in Finally supplies the return value when the Try block
            ' completes.
            AuthenticateUser = blnHasAccess

        End Try
    End Function

    Private Function LoadUserDetails(ByVal aUser As WindowsPrincipal) As Integer
        Dim rec As System.Data.SqlClient.SqlDataReader = Nothing
        Dim strSQL As String
        Try
            ' Matches the row whose concatenated domain and user equals the full Windows name.
            ' Single quotes are doubled so that a name containing one stays a valid SQL literal.
            strSQL = "select * from tbluser where WinDomain + '\' + WinUser = '" & aUser.Identity.Name.Replace("'", "''") & "'"
            rec = aclsDB.GetDataReader(strSQL)
            If rec.Read Then
                ' Only the first matching row is used.
                pUserID = CInt(rec("User_ID").ToString)
                LoadUserDetails = pUserID
                pFirstName = rec("FirstName").ToString
            Else
                Return 0
            End If
        Catch ex As Exception
            Trace.Write("You have most likely a connectivity problem : " & ex.Message)
            ' A failure returns 0, the same as a missing user.
            Return 0

        Finally
            ' Closes the reader on every path, including the early returns.
            If rec IsNot Nothing Then rec.Close()

        End Try
    End Function
End Class
