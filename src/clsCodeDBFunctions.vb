' Reads and writes a tree of code entries and their categories: it fills a TreeView from the
' category rows, adds, renames, counts and deletes categories, reads single columns of an entry,
' logs usage and fills a ListView with search results. Stored-procedure calls go through aClsDB in
' a fixed order: ClearParameters, AddParameter, execute, then check HasError. Plain SQL text goes
' through aClsDBSQL. ConnectionWorks probes the database and has the versioning helper create or
' update its settings.
Imports AllaZa.Data.StoredProcedure
Imports AllaZa.Data.SQLBased
Imports AllaZa.Data
Imports VSLangProj
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms

Public Class clsCodeDBFunctions

#Region " Members "
    ''' <summary>
    ''' One instance serves every method, so its parameter list and HandleExceptions value persist
    ''' between calls; each stored-procedure method clears the parameters first.
    ''' </summary>
    Private aClsDB As New clsDBTierStoredProc
    Private aClsDBSQL As New clsDbTier
    Private aMaintainDatabaseVersioning As New MaintainDatabaseVersioning
#End Region

    ''' <summary>
    ''' Returns True only if a connection opens. On success the settings are updated; when the state
    ''' is not open, or on any exception, they are created instead.
    ''' </summary>
    Function ConnectionWorks() As Boolean
        Try
            Dim Connect As New SqlConnection(GetOptions.ConnectionString)
            Connect.Open()
            If Not Connect.State = ConnectionState.Open Then
                aMaintainDatabaseVersioning.CreateDatabaseSettings()
                Return False
            Else
                Connect.Close()
                aMaintainDatabaseVersioning.UpdateDatabaseSettings()
                Return True
            End If
        Catch ex As Exception
            'Failed to connect to database
            aMaintainDatabaseVersioning.CreateDatabaseSettings()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each row becomes a node tagged with a clsNodeTag. It is placed under the first node,
    ''' searched depth-first, whose EntryID equals its ParentNodeID, and becomes a root if none
    ''' matches. Parents must therefore come before children in the result: rows (1, parent 0) then
    ''' (2, parent 1) nest 2 under 1, but in reverse order both end up as roots.
    ''' </summary>
    Sub LoadTree(ByVal tvMain As TreeView)
        aClsDB.ConnectionString = GetOptions.ConnectionString
        Dim dr As SqlClient.SqlDataReader
        Try
            ' Unlike the insert, log and search calls, this one runs with HandleExceptions off,
            ' and the Try has no Catch, so anything thrown reaches the caller.
            aClsDB.HandleExceptions = False
            aClsDB.ClearParameters()
            dr = aClsDB.GetDataReader("proc_SelectCodeCategories")
            tvMain.Nodes.Clear()
            Do While dr.Read

                Dim aNode As New System.Windows.Forms.TreeNode
                Dim aParentID As Integer
                aParentID = dr("ParentNodeID")
                Dim nt As New clsNodeTag
                aNode.Text = dr("DisplayCaption")
                ' Category rows without a code entry get CodeEntryID -1 and IsCode False. EntryID
                ' always holds the CodeCategoryID, which is what parent lookups match on.
                If Not IsDBNull(dr("CodeEntryID")) Then
                    nt.CodeEntryID = dr("CodeEntryID")
                Else
                    nt.CodeEntryID = -1
                End If
                nt.CodeText = ""
                nt.EntryID = dr("CodeCategoryID")
                nt.IsCode = Not IsDBNull(dr("CodeEntryID"))
                aNode.Tag = nt
                ' A missing or zero IconID uses image 0 normally and image 1 when selected. Any
                ' other value, such as 5, is used for both.
                If IsDBNull(dr("IconID")) OrElse dr("IconID") = 0 Then
                    aNode.SelectedImageIndex = 1
                    aNode.ImageIndex = 0
                Else
                    aNode.SelectedImageIndex = dr("IconID")
                    aNode.ImageIndex = dr("IconID")
                End If

                'We'll bind the node to the tree here
                Dim added As Boolean = False
                If tvMain.GetNodeCount(True) > 0 Then
                    Dim xNode As TreeNode
                    For Each xNode In tvMain.Nodes
                        added = Me.CheckRecursive(xNode, aParentID, aNode)
                        If added = True Then
                            Exit For
                        End If
                    Next
                End If
                If added = False Then
                    tvMain.Nodes.Add(aNode)
                End If
            Loop
        Finally
            ' dr stays Nothing if GetDataReader threw before returning a reader.
            If Not dr Is Nothing Then dr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Pre-order search from n: the first node whose tag EntryID equals ParentnodeID receives
    ''' addnode as its last child, and True stops the callers' loops. Every node's Tag must be a
    ''' clsNodeTag, because the cast is not guarded.
    ''' </summary>
    Private Function CheckRecursive(ByVal n As TreeNode, ByVal ParentnodeID As Integer, ByRef addnode As TreeNode) As Boolean
        Dim ReturnValue As Boolean = False
        Dim nt As clsNodeTag
        nt = CType(n.Tag, clsNodeTag)
        If nt.EntryID = ParentnodeID Then
            n.Nodes.Add(addnode)
            ReturnValue = True
        Else
            Dim xNode As TreeNode
            For Each xNode In n.Nodes
                ReturnValue = Me.CheckRecursive(xNode, ParentnodeID, addnode)
                If ReturnValue = True Then Exit For
            Next
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' A Nothing CodeEntryID selects proc_AddCategoryEntry without that parameter; any other value
    ''' selects proc_AddCodeCategoryEntry. The new id comes back through the output parameter into
    ''' the ByRef CodeCategoryID. The result is False on a recorded error or on an exception.
    ''' </summary>
    Function InsertToDBCodeCategory(ByRef CodeCategoryID As Integer, ByVal DisplayCaption As String, ByVal IconID As Integer, ByVal ParentNodeID As Integer, ByVal CodeEntryID As Object) As Boolean
        Try
            With aClsDB
                .HandleExceptions = True
                .ClearParameters()
                .AddParameter("@CodeCategoryID", CodeCategoryID, ParameterDirection.Output)
                .AddParameter("@DisplayCaption", DisplayCaption, ParameterDirection.Input)
                .AddParameter("@IconID", IconID, ParameterDirection.Input)
                .AddParameter("@ParentNodeID", ParentNodeID, ParameterDirection.Input)
                If Not CodeEntryID Is Nothing Then
                    .AddParameter("@CodeEntryID", CodeEntryID, ParameterDirection.Input)
                    .ExecuteNonQuery("proc_AddCodeCategoryEntry")
                Else
                    .ExecuteNonQuery("proc_AddCategoryEntry")
                End If
                ' This value is read before the error check, so CodeCategoryID is overwritten even
                ' when the insert failed.
                CodeCategoryID = .GetOutputParameterValue("@CodeCategoryID")
                If .HasError = True Then
                    InsertToDBCodeCategory = False
                    Trace.Write("Error saving code category: " & .ErrorMessage)
                Else
                    InsertToDBCodeCategory = True
                End If
            End With
        Catch ex As Exception
            InsertToDBCodeCategory = False
        End Try
    End Function

    ''' <summary>
    ''' The integer id is formatted into the query text. On failure the message is traced and the
    ''' exception is rethrown to the caller.
    ''' </summary>
    Function GetCodeText(ByVal EntryID As Integer) As String
        Try
            Dim aStr As String
            aStr = "Select Codetext from TblCodeEntry where EntryID = " & EntryID.ToString
            GetCodeText = aClsDBSQL.GetDataScalar(aStr)
        Catch ex As Exception
            Trace.Write("Unable to retrieve text for Code : " & ex.Message)
            GetCodeText = ""
            Throw
        End Try
    End Function

    Function GetCodeEntryTypeID(ByVal EntryID As Integer) As Integer
        Try
            Dim aStr As String
            aStr = "Select EntryTypeID from TblCodeEntry where EntryID = " & EntryID.ToString
            GetCodeEntryTypeID = CInt(aClsDBSQL.GetDataScalar(aStr))
        Catch ex As Exception
            Trace.Write("Unable to retrieve text for Code : " & ex.Message)
            Throw
        End Try
    End Function

    Function GetCodeDescription(ByVal EntryID As Integer) As String
        Try
            Dim aStr As String
            aStr = "Select LongDesc from TblCodeEntry where EntryID = " & EntryID.ToString
            GetCodeDescription = aClsDBSQL.GetDataScalar(aStr)
        Catch ex As Exception
            Trace.Write("Unable to retrieve text for Code : " & ex.Message)
            GetCodeDescription = ""
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Has no Try block of its own. It runs aClsDB with HandleExceptions True and reports a
    ''' recorded failure only to trace output.
    ''' </summary>
    Sub LogCodeUsage(ByVal CodeEntryID As Integer, ByVal UserID As Integer)
        With aClsDB
            .HandleExceptions = True
            .ClearParameters()
            .AddParameter("@UserID", UserID, ParameterDirection.Input)
            .AddParameter("@CodeEntryID", CodeEntryID, ParameterDirection.Input)
            .ExecuteNonQuery("proc_LogCodeUsage")
            If .HasError = True Then
                Trace.Write("Error logging code usage: " & .ErrorMessage)
            End If
        End With
    End Sub

    Function GetCodeEntryUserID(ByVal CodeEntryID As Integer) As Integer
        Try
            Dim aStr As String
            Dim bStr As String
            aStr = "Select UserID from tblCodeEntry where EntryID = " & CodeEntryID.ToString
            bStr = aClsDBSQL.GetDataScalar(aStr)
            Return CInt(bStr)
        Catch ex As Exception
            Trace.Write("Unable to retrieve text for Code : " & ex.Message)
            ' Throw ex restarts the exception's stack trace at this method, unlike the bare Throw
            ' used in the methods above.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Does not set HandleExceptions, so it runs with whatever value the previous aClsDB call left.
    ''' </summary>
    Sub DeleteCodeEntry(ByVal CodeEntryID As Integer)
        With aClsDB
            .ClearParameters()
            .AddParameter("@CodeEntryID", CodeEntryID, ParameterDirection.Input)
            .ExecuteNonQuery("proc_DeleteCodeEntry")
            If .HasError = True Then
                Trace.Write("Unable to delete code entry : " & .ErrorMessage)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Counts only direct children: tblCodeCategory rows whose ParentNodeID is this id.
    ''' Grandchildren are not included.
    ''' </summary>
    Function CountCodeEntriesForCategory(ByVal CodeCategoryID As Integer) As Integer
        Dim sql As String
        Try
            sql = "Select count(*) as total from tblCodeCategory where ParentNodeID = " & CodeCategoryID.ToString
            Return CInt(aClsDBSQL.GetDataScalar(sql))
        Catch ex As Exception
            Trace.Write("Unable to run sql : " & sql & ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Removes only the category's own row, with no error handling here. Rows that name it as their
    ''' ParentNodeID are not touched by this statement.
    ''' </summary>
    Sub DeleteCodeCategoryEntry(ByVal CodeCategoryID As Integer)
        Dim sql As String
        sql = "Delete from tblCodeCategory where CodeCategoryID = " & CodeCategoryID.ToString
        aClsDBSQL.ExecuteNonQuery(sql)
    End Sub

    Sub UpdateCodeCategoryName(ByVal CatName As String, ByVal EntryID As Integer)
        Dim sql As String
        Try
            ' Single quotes are doubled so the name stays one string literal; for example, it's
            ' becomes 'it''s'.
            sql = "Update tblCodeCategory set DisplayCaption = '" & Replace(CatName, "'", "''") & "' where codecategoryid = " & EntryID.ToString
            aClsDBSQL.ExecuteNonQuery(sql)
        Catch ex As Exception
            Trace.Write("Unable to UpdateCodeCategoryName : " & sql & ex.Message)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The list is cleared before the error check, so a failed search leaves it empty. Each row
    ''' adds an item with the caption, the IconID image and the EntryID tag, then the short added
    ''' date and the full name as subitems, in that order. The empty Catch swallows any exception,
    ''' such as a DBNull in a typed column, and keeps the items added so far.
    ''' </summary>
    Sub RunSearch(ByVal SearchText As String, ByRef lvResults As ListView)
        Dim lvItem As ListViewItem
        Dim da As DateTime
        Dim dr As SqlClient.SqlDataReader
        Try
            With aClsDB
                .HandleExceptions = True
                .ClearParameters()
                .AddParameter("@SearchText", SearchText, ParameterDirection.Input)
                dr = .GetDataReader("proc_SearchCode")
                lvResults.Items.Clear()
                If .HasError = True Then
                    Exit Sub
                End If
                Do While dr.Read
                    lvItem = lvResults.Items.Add(dr("DisplayCaption"))
                    lvItem.ImageIndex = dr("IconID")
                    lvItem.Tag = dr("EntryID")
                    da = dr("DateAdded")
                    lvItem.SubItems.Add(da.ToShortDateString)
                    lvItem.SubItems.Add(dr("FirstName") & " " & dr("LastName"))
                Loop
            End With
        Catch
        Finally
            If Not dr Is Nothing Then dr.Close()
        End Try
    End Sub

End Class
