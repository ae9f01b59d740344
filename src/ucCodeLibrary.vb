' A user control that shows a tree of code categories and code entries, lets the user insert, add,
' edit, rename and delete them through a context menu, and searches entries into a list view.
' Database work goes to a clsCodeDBFunctions instance, and the current user's identity comes from
' a clsWinAuthentication instance; both are created with the control. Each tree node's Tag holds a
' clsNodeTag. Its IsCode flag picks which context menu a mouse press builds, and its EntryID and
' CodeEntryID identify the node's row and its code entry. On load the connection is checked first,
' and the tree and user are loaded only when it works. Status and error text goes to a Visual
' Studio Output window pane found by name through the DTE object.
Option Explicit On 
Imports EnvDTE


Public Class ucCodeLibrary

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

	''' <summary>
	''' win, OW and OWp are filled lazily by AddOutputWindow. OWp stays Nothing until a pane named
	''' CodeManager is found in the Output window.
	''' </summary>
	Private win As EnvDTE.Window
	Private OW As EnvDTE.OutputWindow
	Private OWp As EnvDTE.OutputWindowPane
    Dim pApplicationObject As EnvDTE.DTE
	Public Property ApplicationObject() As EnvDTE.DTE
		Get
			' The getter reads clsSharedTest.ApplicationObject, not the field the setter writes.
			Return clsSharedTest.ApplicationObject
		End Get
		Set(ByVal pNewValue As EnvDTE.DTE)
			pApplicationObject = pNewValue
		End Set
    End Property
    ''' <summary>
    ''' Shared by every handler for all database reads and writes.
    ''' </summary>
    Private aCodeDBFunctions As New clsCodeDBFunctions
    ''' <summary>
    ''' Supplies UserID and FirstName for ownership checks, usage logging and new entries.
    ''' AuthenticateUser is called on it during load only when the connection works.
    ''' </summary>
    Private aClsWinAuth As New clsWinAuthentication

    Private Sub ucCodeLibrary_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialiseControl()
    End Sub
    ''' <summary>
    ''' LoadTree and AuthenticateUser run only when ConnectionWorks returns True. On failure the
    ''' options dialog is shown, but LoadTree is not retried when it closes; the Refresh button
    ''' reloads the tree.
    ''' </summary>
    Private Sub InitialiseControl()
        If Me.aCodeDBFunctions.ConnectionWorks() Then
            'load results
            LoadTree()
            AuthenticateUser()
        Else
            'do something, ensure user realises the config is not set up
            Me.WriteToOutputPane("Connection not set up for CodeManager")
            'display options page
            Dim fOptions As New frmOptions
            fOptions.ShowDialog()
        End If
    End Sub
    Private Sub AuthenticateUser()
        Me.aClsWinAuth.AuthenticateUser(False)
    End Sub
    Private Sub LoadTree()
        Me.aCodeDBFunctions.LoadTree(Me.tvMain)
    End Sub
    ''' <summary>
    ''' Shared by double-click and the View menu item. With no selection it does nothing, and a
    ''' category node is ignored: only a node whose tag has IsCode set opens the insert dialog.
    ''' </summary>
    Private Sub InsertCodeFromTree()
        Dim Node As TreeNode
        Node = Me.tvMain.SelectedNode
        If Node Is Nothing Then Exit Sub
        Dim tag As clsNodeTag
        tag = CType(Node.Tag, clsNodeTag)
        If tag.IsCode Then
            Me.InsertCodeToIDE(tag.CodeEntryID)
        End If
    End Sub
    Private Sub handleViewClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.InsertCodeFromTree()
    End Sub

    ''' <summary>
    ''' Usage is logged against the current user only when the dialog returns OK and the form
    ''' reports InsertSuccess. Any exception from the dialog or the log call is written to the
    ''' output pane instead of propagating.
    ''' </summary>
    Private Sub InsertCodeToIDE(ByVal CodeEntryID As Integer)
        Try
            Dim fCodeView As New frmViewCode
            ' Reads clsSharedTest.ApplicationObject directly, which is the same value the
            ' ApplicationObject getter returns.
            fCodeView.ApplicationObject = clsSharedTest.ApplicationObject
            fCodeView.CodeEntryID = CodeEntryID
            Dim result As DialogResult
            result = fCodeView.ShowDialog
            If result = DialogResult.OK Then
                If fCodeView.InsertSuccess Then
                    Me.aCodeDBFunctions.LogCodeUsage(CodeEntryID, Me.aClsWinAuth.UserID)
                End If
            End If
        Catch ex As Exception
            Me.WriteToOutputPane("Error inserting code : " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Opens frmAddCodeEntry prefilled from the database by the node's CodeEntryID, with the node
    ''' text as both category name and caption. The entry's text, type and description are fetched
    ''' with three separate calls before the dialog opens.
    ''' </summary>
    Private Sub handleEditClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim fCode As New frmAddCodeEntry
        Dim nodeTag As New clsNodeTag
        Dim Node As TreeNode
        Node = Me.tvMain.SelectedNode
        nodeTag = CType(Node.Tag, clsNodeTag)
        fCode.UserName = Me.aClsWinAuth.FirstName
        fCode.UserID = Me.aClsWinAuth.UserID
        'the node text is the category name
        fCode.CategoryName = Node.Text
        fCode.ApplicationObject = Me.ApplicationObject
        fCode.CodeText = Me.aCodeDBFunctions.GetCodeText(nodeTag.CodeEntryID)
        'pass in the associated code entry id, if any
        fCode.CodeEntryID = nodeTag.CodeEntryID
        'get the entry type id
        fCode.CodeTypeID = Me.aCodeDBFunctions.GetCodeEntryTypeID(nodeTag.CodeEntryID)
        fCode.CodeCaption = Node.Text
        fCode.CodeDescription = Me.aCodeDBFunctions.GetCodeDescription(nodeTag.CodeEntryID)
        ' True here and False in AddEntry separate editing an existing entry from adding a new
        ' one. It is called after every field is set.
        fCode.SetForUpdate(True)
        Dim result As DialogResult
        result = fCode.ShowDialog
        If result = DialogResult.OK Then
            ' On success the node caption and the tag's cached CodeText are refreshed in place, so
            ' the tree matches without a reload.
            If fCode.CodeUpdated Then
                Node.Text = fCode.CodeCaption
                nodeTag.CodeText = fCode.CodeText
                'update the node text to the new title
                'the fCode has determined that it was successfull.
                Me.aCodeDBFunctions.UpdateCodeCategoryName(fCode.CodeCaption, nodeTag.EntryID)
                Me.WriteToOutputPane("Code Entry Updated : " & fCode.CodeCaption)
            Else
                Me.WriteToOutputPane("error saving code")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renames a category. The dialog is prefilled with the current node text, and on OK the
    ''' selected node is read again, relabelled, and the new name is saved against its tag's
    ''' EntryID.
    ''' </summary>
    Private Sub handleEditCategoryClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim nodeTag As New clsNodeTag
        Dim fCategory As New frmAddCategory
        fCategory.TitleText = "Edit Category Name"
        Dim result As DialogResult
        Dim Node As TreeNode
        Node = Me.tvMain.SelectedNode
        fCategory.CategoryName = Node.Text
        result = fCategory.ShowDialog
        If result = DialogResult.OK Then
            Dim CategoryName As String
            CategoryName = fCategory.CategoryName
            Node = Me.tvMain.SelectedNode
            Node.Text = CategoryName
            nodeTag = CType(Node.Tag, clsNodeTag)
            Me.aCodeDBFunctions.UpdateCodeCategoryName(CategoryName, nodeTag.EntryID)
            Me.WriteToOutputPane("Category renamed : " & CategoryName)
        End If
    End Sub

    Private Sub handleDeleteCategoryClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim Node As TreeNode
            Node = Me.tvMain.SelectedNode
            Dim tag As clsNodeTag
            tag = CType(Node.Tag, clsNodeTag)
            Dim hasNoCodeEntries As Boolean
            ' A category is deletable only when CountCodeEntriesForCategory reports exactly zero
            ' entries for its EntryID.
            hasNoCodeEntries = (Me.aCodeDBFunctions.CountCodeEntriesForCategory(tag.EntryID) = 0)
            If hasNoCodeEntries Then
                'confirm the delete
                If MsgBox("Are you sure you wish to delete this code category?", MsgBoxStyle.YesNo, "Delete Code Entry") = MsgBoxResult.Yes Then
                    ' The database row is deleted before the node is removed. If the delete
                    ' throws, the Catch skips Remove, so the tree still shows the category and the
                    ' error goes to the output pane.
                    Me.aCodeDBFunctions.DeleteCodeCategoryEntry(tag.EntryID)
                    Me.tvMain.SelectedNode.Remove()
                End If
            Else
                MsgBox("Whilst there are entries listed for this category, you cannot delete the category, you do not have permission to delete it. You must delete all the entries first.", MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            Me.WriteToOutputPane("Error deleting code entry : " & ex.Message)
        Finally
        End Try
    End Sub
    Private Sub handleDeleteClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim Node As TreeNode
            Node = Me.tvMain.SelectedNode
            Dim tag As clsNodeTag
            tag = CType(Node.Tag, clsNodeTag)
            Dim IsUser As Boolean
            ' Deletion is allowed only when the current user's UserID equals the owner ID stored
            ' for the entry.
            IsUser = (Me.aClsWinAuth.UserID = Me.aCodeDBFunctions.GetCodeEntryUserID(tag.CodeEntryID))
            If IsUser Then
                'confirm the delete
                If MsgBox("Are you sure you wish to delete this code entry?", MsgBoxStyle.YesNo, "Delete Code Entry") = MsgBoxResult.Yes Then
                    ' As with categories, the database delete comes first, so a failure leaves the
                    ' node in the tree.
                    Me.aCodeDBFunctions.DeleteCodeEntry(tag.CodeEntryID)
                    Me.tvMain.SelectedNode.Remove()
                End If
            Else
                MsgBox("You are not the user who creating this code entry, and do not have permissions to delete it", MsgBoxStyle.OKOnly + MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            Me.WriteToOutputPane("Error deleting code entry : " & ex.Message)
        Finally
        End Try
    End Sub
    Private Sub tvMain_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvMain.DoubleClick
        Me.InsertCodeFromTree()
    End Sub
    ''' <summary>
    ''' Runs on every mouse button press, so both the selection and ctEntry's items follow the node
    ''' under the pointer. Pressing on empty space clears the selection and yields the Root menu.
    ''' </summary>
    Private Sub tvMain_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvMain.MouseDown
        Dim Node As TreeNode
        'before opening the context menu, select the node nearest the mouse down
        Node = Me.tvMain.GetNodeAt(e.X, e.Y)
        Me.tvMain.SelectedNode = Node
        If Not Node Is Nothing Then
            Dim tag As clsNodeTag
            tag = CType(Node.Tag, clsNodeTag)
            If tag.IsCode Then
                Me.BuildContextMenu(CodeMenuType.Code)
            Else
                Me.BuildContextMenu(CodeMenuType.Category)
            End If
        Else
            Me.BuildContextMenu(CodeMenuType.Root)
        End If
    End Sub
    ''' <summary>
    ''' Each call clears ctEntry and adds new MenuItem objects. Handlers attached earlier belong to
    ''' the discarded items, so a click fires exactly one handler.
    ''' </summary>
    Private Sub BuildContextMenu(ByVal CodeType As CodeMenuType)
        'determine whether the selected node is a code entry, code categegory or root
        Me.ctEntry.MenuItems.Clear()
        If CodeType = CodeMenuType.Code Then
            'build a different context menu
            Dim miView As MenuItem
            miView = Me.ctEntry.MenuItems.Add("View...")
            AddHandler miView.Click, AddressOf handleViewClick
            Dim ehEdit As MenuItem
            ehEdit = Me.ctEntry.MenuItems.Add("Edit...")
            AddHandler ehEdit.Click, AddressOf handleEditClick
            Dim ehDelete As MenuItem
            ehDelete = Me.ctEntry.MenuItems.Add("Delete")
            AddHandler ehDelete.Click, AddressOf handleDeleteClick
        ElseIf CodeType = CodeMenuType.Category Then
            Dim ehAdd As MenuItem
            ehAdd = Me.ctEntry.MenuItems.Add("Add Code...")
            AddHandler ehAdd.Click, AddressOf handleAddEntryClick
            Dim ehAddChild As MenuItem
            ehAddChild = Me.ctEntry.MenuItems.Add("Add Category...")
            AddHandler ehAddChild.Click, AddressOf handleAddCategoryClick
            ' A caption of "-" makes a separator line, so it gets no handler.
            Dim ehSep As MenuItem = Me.ctEntry.MenuItems.Add("-")
            Dim ehRename As MenuItem
            ehRename = Me.ctEntry.MenuItems.Add("Rename")
            AddHandler ehRename.Click, AddressOf handleEditCategoryClick
            Dim ehDeleteCategory As MenuItem
            ehDeleteCategory = Me.ctEntry.MenuItems.Add("Delete")
            AddHandler ehDeleteCategory.Click, AddressOf handleDeleteCategoryClick
        ElseIf CodeType = CodeMenuType.Root Then
            Dim miAddRoot As MenuItem
            miAddRoot = Me.ctEntry.MenuItems.Add("Add Root Category")
            AddHandler miAddRoot.Click, AddressOf handleAddRootCategoryClick
        End If


    End Sub

    ''' <summary>
    ''' Adds a top-level category by passing -1 as the parent, where a child category passes its
    ''' parent's EntryID. CategoryID is 0 before the call and is read back afterward as the new
    ''' node's EntryID.
    ''' </summary>
    Private Sub handleAddRootCategoryClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim fCategory As New frmAddCategory
        Dim result As DialogResult
        result = fCategory.ShowDialog
        If result = DialogResult.OK Then
            Dim CategoryName As String
            CategoryName = fCategory.CategoryName
            Dim nCategory As New TreeNode
            Dim nodeTag As New clsNodeTag
            nodeTag.CodeText = CategoryName
            nodeTag.IsCode = False
            Dim CategoryID As Integer
            Me.aCodeDBFunctions.InsertToDBCodeCategory(CategoryID, CategoryName, 0, -1, Nothing)
            nodeTag.EntryID = CategoryID
            nCategory.Tag = nodeTag
            nCategory.Text = CategoryName
            ' Categories use image 1 normally and image 0 when selected, the same pair used by
            ' handleAddCategoryClick.
            nCategory.SelectedImageIndex = 0
            nCategory.ImageIndex = 1
            Me.tvMain.Nodes.Add(nCategory)
            Me.tvMain.SelectedNode = nCategory
            Me.WriteToOutputPane("Category added : " & CategoryName)
        End If
    End Sub

    ''' <summary>
    ''' Adds a child under the selected category, using the selected node's tag EntryID as ParentID
    ''' and expanding that node so the new child is visible.
    ''' </summary>
    Private Sub handleAddCategoryClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim fCategory As New frmAddCategory
        Dim result As DialogResult
        result = fCategory.ShowDialog
        If result = DialogResult.OK Then
            Dim CategoryName As String
            CategoryName = fCategory.CategoryName
            Dim nCategory As New TreeNode
            Dim nodeTag As New clsNodeTag
            Dim Node As TreeNode
            Node = Me.tvMain.SelectedNode
            nodeTag.CodeText = CategoryName
            nodeTag.IsCode = False
            Dim ParentID As Integer
            Dim nodeTagParent As clsNodeTag
            If Node Is Nothing Then
                ParentID = 0
            Else
                nodeTagParent = CType(Node.Tag, clsNodeTag)
                ParentID = nodeTagParent.EntryID
            End If
            Dim CategoryID As Integer
            ' As with root categories, the new row's ID is read back from CategoryID after the
            ' call.
            Me.aCodeDBFunctions.InsertToDBCodeCategory(CategoryID, CategoryName, 0, ParentID, Nothing)
            'selected node is the parent
            nodeTag.EntryID = CategoryID
            nCategory.Tag = nodeTag
            nCategory.Text = CategoryName
            nCategory.SelectedImageIndex = 0
            nCategory.ImageIndex = 1
            Node.Nodes.Add(nCategory)
            Node.Expand()
            Me.tvMain.SelectedNode = nCategory
            Me.WriteToOutputPane("Category added : " & CategoryName)
        End If

    End Sub
    Private Sub handleAddEntryClick(ByVal sender As Object, ByVal e As System.EventArgs)
        'get the currenlt selected node
        Me.AddEntry()
    End Sub
    ''' <summary>
    ''' Prefills frmAddCodeEntry with the current user, the selected category name and the editor's
    ''' selected text. Only if the form reports CodeSaved does it insert a tree row linking the
    ''' saved code entry to the selected category and add a matching child node.
    ''' </summary>
    Private Sub AddEntry()
        '+++++ Add a new category item +++++
        Dim fCodeEntry As New frmAddCodeEntry
        fCodeEntry.UserName = Me.aClsWinAuth.FirstName
        fCodeEntry.UserID = Me.aClsWinAuth.UserID
        '+++++ determine the selected node +++++
        Dim Node As TreeNode
        Node = tvMain.SelectedNode
        'the node text is the category name
        fCodeEntry.CategoryName = Node.Text
        fCodeEntry.ApplicationObject = Me.ApplicationObject
        ' False opens the form as a new entry, unlike handleEditClick.
        fCodeEntry.SetForUpdate(False)
        '
        '+++++ Get the selected text from the main IDE +++++
        Dim Sel As EnvDTE.TextSelection
        ' With no open text document the code text is left unset. Otherwise the editor's current
        ' selection prefills the form.
        If (Not Me.ApplicationObject.ActiveDocument Is Nothing) Then
            Sel = TryCast(Me.ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)
            If Not Sel Is Nothing Then fCodeEntry.CodeText = Sel.Text
        End If
        '
        Dim result As DialogResult
        '
        '+++++ Display code entry form +++++
        result = fCodeEntry.ShowDialog
        '
        '+++++ Receive Category name +++++
        If result = DialogResult.OK Then
            If fCodeEntry.CodeSaved Then

                Dim CategoryName As String
                CategoryName = fCodeEntry.CodeCaption

                Dim nCategory As New TreeNode
                Dim nodeTag As New clsNodeTag
                nodeTag.CodeText = fCodeEntry.CodeText
                nodeTag.IsCode = True
                nodeTag.CodeEntryID = fCodeEntry.CodeEntryID

                'Below are icons
                'Offset by 2 
                'However, file type numbers start at zero so offset must be considered when 
                'plugging in node.

                nCategory.SelectedImageIndex = fCodeEntry.CodeTypeID + 2
                nCategory.ImageIndex = fCodeEntry.CodeTypeID + 2

                Dim CodeEntryID As Integer
                Dim ParentID As Integer
                If Node Is Nothing Then
                    ParentID = 0
                Else
                    Dim nodeTagParent As clsNodeTag
                    'selected node is the parent
                    nodeTagParent = CType(Node.Tag, clsNodeTag)
                    ParentID = nodeTagParent.EntryID
                End If
                'ParentID contains correct ID

                Me.aCodeDBFunctions.InsertToDBCodeCategory(CodeEntryID, CategoryName, nCategory.ImageIndex, ParentID, fCodeEntry.CodeEntryID)

                'Important, if this is an item that relates to code, 
                'then reference the codeEntryID given to this new object from the database.
                nodeTag.EntryID = CodeEntryID
                nCategory.Tag = nodeTag
                nCategory.Text = CategoryName
                Node.Nodes.Add(nCategory)
                Node.Expand()
                Me.tvMain.SelectedNode = nCategory
                Me.WriteToOutputPane("Code Entry added : " & CategoryName)
            Else
                Me.WriteToOutputPane("error saving code")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Looks up the Output tool window and keeps the last pane named CodeManager it meets. It never
    ''' creates a pane, so if none exists OWp stays Nothing and messages reach only Trace.
    ''' </summary>
    Public Sub AddOutputWindow()
        If ApplicationObject Is Nothing Then Return
        win = ApplicationObject.Windows.Item(EnvDTE.Constants.vsWindowKindOutput)
        OW = CType(win.Object, EnvDTE.OutputWindow)
        Dim tempOW As EnvDTE.OutputWindowPane
        For Each tempOW In OW.OutputWindowPanes
            If tempOW.Name = "CodeManager" Then OWp = tempOW
        Next
    End Sub
    ''' <summary>
    ''' Does nothing, not even Trace, when no DTE object is available. Otherwise it traces the
    ''' message and repeats the pane lookup on every call while OWp is Nothing.
    ''' </summary>
    Private Sub WriteToOutputPane(ByVal Message As String)
        If Me.ApplicationObject Is Nothing Then Exit Sub
        Trace.Write(Message)
        If Me.OWp Is Nothing Then Me.AddOutputWindow()
        If Not Me.OWp Is Nothing Then Me.OWp.OutputString(Message & vbLf)
    End Sub

    ''' <summary>
    ''' The search box text is passed unchanged, and clsCodeDBFunctions.RunSearch fills lvResults.
    ''' </summary>
    Private Sub Button2_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.RunSearch(Me.txtSearch.Text)
    End Sub
    Private Sub RunSearch(ByVal SearchText As String)
        Me.aCodeDBFunctions.RunSearch(SearchText, Me.lvResults)
    End Sub
    ''' <summary>
    ''' Opens the options dialog on demand. The tree is not reloaded when the dialog closes.
    ''' </summary>
    Private Sub Button1_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim fOptions As New frmOptions
        fOptions.ShowDialog()
    End Sub

    Private Sub btnRefresh_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Me.LoadTree()
    End Sub

    ''' <summary>
    ''' Each result item's Tag holds a code entry ID. It is converted with CInt and sent through the
    ''' same insert path the tree uses.
    ''' </summary>
    Private Sub lvResults_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvResults.DoubleClick
        Dim SelectedItem As ListViewItem
        SelectedItem = Me.lvResults.SelectedItems.Item(0)
        If Not SelectedItem Is Nothing Then
            Me.InsertCodeToIDE(CInt(SelectedItem.Tag))
        End If
    End Sub
End Class
