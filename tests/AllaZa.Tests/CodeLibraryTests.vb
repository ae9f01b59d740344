Imports System.Linq
Imports AllaZa

''' <summary>
''' Each test drives the add-in's code library through its own host, creating categories and entries
''' through the library's menus and checking both the tree and the database rows. xUnit builds a new
''' instance, and so a new host and library, for each test and calls Dispose after it.
''' </summary>
Public Class CodeLibraryTests
    Implements IDisposable
    Private ReadOnly host As DteHost
    Private ReadOnly library As ucCodeLibrary
    Private ReadOnly tree As TreeView
    ''' <summary>
    ''' The first eight hex digits of a new GUID, appended to every caption a test creates, so that
    ''' lookups by name and row checks find this test's rows and not rows left in the same database
    ''' by other tests or runs.
    ''' </summary>
    Private ReadOnly unique As String = Guid.NewGuid().ToString("N").Substring(0, 8)

    Public Sub New()
        host = LoadAddIn()
        library = OpenLibrary(host)
        tree = Find(Of TreeView)(library, "tvMain")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing the main window ends this test's host.
        host.MainWindow.Close()
    End Sub

    Private Function AddCategory(ByVal parent As TreeNode, ByVal name As String) As TreeNode
        ' The dialog handler is registered before the menu choice that opens the dialog, and it
        ' accepts the name through the dialog's accept button. The new node is then looked up by
        ' its name, so a caption that is not unique could return another node.
        WhenShown(Of frmAddCategory)(Sub(f)
                                         f.CategoryName = name
                                         f.AcceptButton.PerformClick()
                                     End Sub)
        ' With no parent the root menu item is chosen; otherwise the category goes under parent.
        ChooseFromMenu(library, parent, If(parent Is Nothing, "Add Root Category", "Add Category..."))
        Return NodeNamed(tree.Nodes, name)
    End Function

    ''' <summary>
    ''' type is the index chosen in cbType, which EditCodeEntry reads back as the entry's
    ''' CodeTypeID. The description is a minimal RTF document, and later tests look for "About " and
    ''' the caption in it.
    ''' </summary>
    Private Function AddEntry(ByVal category As TreeNode, ByVal caption As String, ByVal code As String, Optional ByVal type As Integer = 0) As TreeNode
        WhenShown(Of frmAddCodeEntry)(Sub(f)
                                          Find(Of TextBox)(f, "txtPasteCode").Text = code
                                          f.CodeDescription = "{\rtf1\ansi About " & caption & ".\par}"
                                          Find(Of TextBox)(f, "txtCaption").Text = caption
                                          Find(Of ComboBox)(f, "cbType").SelectedIndex = type
                                          Find(Of Button)(f, "btnOK").PerformClick()
                                      End Sub)
        ChooseFromMenu(library, category, "Add Code...")
        Return NodeNamed(category.Nodes, caption)
    End Function

    ''' <summary>
    ''' A code entry's node carries two ids: CodeEntryID for its tblCodeEntry row, and EntryID,
    ''' which the tests match with CodeCategoryID because they expect each entry also to have a
    ''' tblCodeCategory row that holds its caption.
    ''' </summary>
    Private Shared Function EntryOf(ByVal node As TreeNode) As Integer
        Return CType(node.Tag, clsNodeTag).CodeEntryID
    End Function

    Private Shared Function CategoryOf(ByVal node As TreeNode) As Integer
        Return CType(node.Tag, clsNodeTag).EntryID
    End Function

    Private Function OpenDocument(ByVal text As String) As TextBox
        ' The text goes into a new temporary file that the host opens. The host's editor box is
        ' returned so that tests can set its selection and read its text afterwards.
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, text)
        host.OpenDocument(file)
        Return host.MainWindow.Editor
    End Function

    Private Shared Function Count(ByVal table As String) As Integer
        ' The table name is concatenated into the SQL, so only the literal table names in this
        ' class are passed.
        Return CInt(Scalar("select count(*) from " & table))
    End Function

    ' Adding a code entry checks its fields: an empty code, description or caption is refused with
    ' its message, the dialog stays open and nothing is stored; then the entry is saved.
    <Fact>
    Public Sub AddCodeEntryChecksItsFields()
        Dim category As TreeNode = AddCategory(Nothing, "Checks " & unique)
        Dim caption As String = "Entry " & unique
        Dim said As New List(Of String)
        Dim entries As Integer = Count("tblCodeEntry")
        Dim storedWhileRefused As New List(Of Integer)
        ' The four steps act on the one open dialog. The first click has no code, the second has
        ' code but no description, and the third has a description but an emptied caption. Each
        ' refusal's message is answered OK and recorded in said, in that order.
        WhenShown(Of frmAddCodeEntry)(Sub(f)
                                          Dim ok As Button = Find(Of Button)(f, "btnOK")
                                          InSteps(Sub()
                                                      AnswerMessageBox("OK", said)
                                                      ok.PerformClick()
                                                  End Sub,
                                                  Sub()
                                                      Find(Of TextBox)(f, "txtPasteCode").Text = "Dim x As Integer"
                                                      AnswerMessageBox("OK", said)
                                                      ok.PerformClick()
                                                  End Sub,
                                                  Sub()
                                                      f.CodeDescription = "{\rtf1\ansi Declares x.\par}"
                                                      Find(Of TextBox)(f, "txtCaption").Text = ""
                                                      AnswerMessageBox("OK", said)
                                                      ok.PerformClick()
                                                  End Sub,
                                                  Sub()
                                                      ' This is measured before the last, valid click, so
                                                      ' the single 0 recorded shows that none of the three
                                                      ' refused clicks stored a row.
                                                      storedWhileRefused.Add(Count("tblCodeEntry") - entries)
                                                      Find(Of TextBox)(f, "txtCaption").Text = caption
                                                      ' No message answer is set up for this click, and
                                                      ' said must end with exactly the three refusals.
                                                      ok.PerformClick()
                                                  End Sub)
                                      End Sub)
        ChooseFromMenu(library, category, "Add Code...")
        Assert.Equal(New String() {"You must enter some code", "You must enter a description", "You must enter a caption"}, said.ToArray())
        Assert.Equal(New Integer() {0}, storedWhileRefused.ToArray())
        Assert.Equal(entries + 1, Count("tblCodeEntry"))
        Assert.NotNull(NodeNamed(category.Nodes, caption))
    End Sub

    ' When the database cannot be reached at start, the code library says so in the output pane and
    ' shows the Options dialog.
    <Fact>
    Public Sub LibraryWithoutAConnectionShowsTheOptions()
        ' The second host is loaded before the server setting changes, and its library is opened
        ' only afterwards. The library of this test's own host was already opened in the
        ' constructor.
        Dim other As DteHost = LoadAddIn()
        Dim optionsShown As Boolean
        ' SaveSetting keeps the value in the registry, where it outlasts the test. The Finally
        ' block therefore resets it through UseDatabase, or later tests would use this address
        ' too. Port 1 after the comma is expected to have no server answering.
        SaveSetting("AllaZa", "General", "DBServer", "127.0.0.1,1")
        Try
            WhenShown(Of frmOptions)(Sub(f)
                                         optionsShown = True
                                         f.Close()
                                     End Sub)
            Dim otherLibrary As ucCodeLibrary = OpenLibrary(other)
            Assert.True(optionsShown)
            ' With no connection the tree stays empty.
            Assert.Equal(0, Find(Of TreeView)(otherLibrary, "tvMain").Nodes.Count)
            Assert.Contains("Connection not set up for CodeManager", other.WindowList.OutputPane("CodeManager").Text.ToString())
        Finally
            UseDatabase()
            other.MainWindow.Close()
        End Try
    End Sub

    ' At start the library loads the tree nested by parent, with code entries' icons, and the
    ' Refresh button loads it again from the database; a category without an icon gets image 0.
    <Fact>
    Public Sub TreeLoadsNestedAndRefreshes()
        Dim root As TreeNode = AddCategory(Nothing, "Root " & unique)
        Dim child As TreeNode = AddCategory(root, "Child " & unique)
        ' Entry type 3 is expected to show image 5 after the reload, just as type 6 shows image 8
        ' in AddCodeEntryGrabsFromTheEditor.
        AddEntry(child, "Leaf " & unique, "x = 1", 3)
        Dim later As Integer
        ' This category is inserted straight through the data layer, so the tree does not show it
        ' until Refresh. later receives the new id; after the caption come 0 as the icon and the
        ' root's id as the parent.
        Call New clsCodeDBFunctions().InsertToDBCodeCategory(later, "Later " & unique, 0, CategoryOf(root), Nothing)
        Dim noIcon As New AllaZa.Data.SqlParameterBased.clsDBSQLParameterBased
        noIcon.AddParameter("@id", later, ParameterDirection.Input)
        ' The update is run through SelectDataTable to make the row's IconID null, which is the
        ' case expected to give image 0.
        noIcon.SelectDataTable("update tblCodeCategory set IconID = null where CodeCategoryID = @id")
        Find(Of Button)(library, "btnRefresh").PerformClick()
        ' Refresh replaces the nodes, so the root is found again by name, and NotSame shows that
        ' the old node was not kept.
        Dim reloaded As TreeNode = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Root " & unique)
        Assert.NotSame(root, reloaded)
        ' Child, created first, is expected before Later.
        Assert.Equal(New String() {"Child " & unique, "Later " & unique}, reloaded.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
        Assert.Equal(0, reloaded.Nodes(1).ImageIndex)
        Dim leaf As TreeNode = reloaded.Nodes(0).Nodes(0)
        Assert.Equal("Leaf " & unique, leaf.Text)
        Assert.Equal(5, leaf.ImageIndex)
        Assert.True(CType(leaf.Tag, clsNodeTag).IsCode)
    End Sub

    ' A row whose parent comes after it in proc_SelectCodeCategories is added at the root.
    <Fact>
    Public Sub RowBeforeItsParentLandsAtTheRoot()
        Dim db As New clsCodeDBFunctions
        Dim early, parent As Integer
        ' This is the id the next insert is expected to get, one past the current highest. Early
        ' is stored pointing at that id before any row has it, and the Assert below confirms that
        ' Parent took it. The test fails if another insert lands in between.
        Dim nextId As Integer = New AllaZa.Data.SQLBased.clsDbTier().GetLatestRecordID("tblCodeCategory", "CodeCategoryID", "") + 1
        db.InsertToDBCodeCategory(early, "Early " & unique, 0, nextId, Nothing)
        db.InsertToDBCodeCategory(parent, "Parent " & unique, 0, -1, Nothing)
        Assert.Equal(nextId, parent)
        ' LoadTree fills the test's tree directly, without the Refresh button.
        db.LoadTree(tree)
        Assert.Contains("Early " & unique, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.Equal(0, NodeNamed(tree.Nodes, "Parent " & unique).Nodes.Count)
    End Sub

    ' Categories: Add Root Category, Add Category..., Rename and Delete, each stored.
    <Fact>
    Public Sub CategoriesAddRenameDelete()
        Dim root As TreeNode = AddCategory(Nothing, "Cat " & unique)
        ' Scalar returns text, so the root's parent id -1 is compared as the string "-1"; @p0
        ' takes the value passed after the SQL.
        Assert.Equal("-1", Scalar("select ParentNodeID from tblCodeCategory where CodeCategoryID = @p0", CategoryOf(root)))
        Dim child As TreeNode = AddCategory(root, "Sub " & unique)
        Dim id As Integer = CategoryOf(child)
        Assert.Equal(CStr(CategoryOf(root)), Scalar("select ParentNodeID from tblCodeCategory where CodeCategoryID = @p0", id))
        ' Rename reuses the add-category dialog, answered the same way as in AddCategory.
        WhenShown(Of frmAddCategory)(Sub(f)
                                         f.CategoryName = "Renamed " & unique
                                         f.AcceptButton.PerformClick()
                                     End Sub)
        ChooseFromMenu(library, child, "Rename")
        ' The node's text changes in place, so the node held from before shows the new name.
        Assert.Equal("Renamed " & unique, child.Text)
        Assert.Equal("Renamed " & unique, Scalar("select DisplayCaption from tblCodeCategory where CodeCategoryID = @p0", id))
        ' Delete first asks for confirmation, so Yes is set up before the menu choice.
        AnswerMessageBox("Yes")
        ChooseFromMenu(library, child, "Delete")
        Assert.Equal("0", Scalar("select count(*) from tblCodeCategory where CodeCategoryID = @p0", id))
        Assert.Null(NodeNamed(tree.Nodes, "Renamed " & unique))
    End Sub

    ' A category that still holds entries is refused with its message and kept.
    <Fact>
    Public Sub CategoryWithEntriesIsNotDeleted()
        Dim root As TreeNode = AddCategory(Nothing, "Full " & unique)
        AddEntry(root, "Kept " & unique, "y = 2")
        Dim said As New List(Of String)
        ' Only OK is set up and said must hold a single message. Deleting a category that has
        ' entries therefore shows the refusal without first asking for confirmation.
        AnswerMessageBox("OK", said)
        ChooseFromMenu(library, root, "Delete")
        Assert.StartsWith("Whilst there are entries listed for this category", said.Single())
        Assert.Equal("1", Scalar("select count(*) from tblCodeCategory where CodeCategoryID = @p0", CategoryOf(root)))
        Assert.NotNull(NodeNamed(tree.Nodes, "Full " & unique))
    End Sub

    ' Adding a code entry: the editor's selection prefills the code; Method, File, Clear and Paste
    ' fill it; the entry is saved under its category with the icon of its type.
    <Fact>
    Public Sub AddCodeEntryGrabsFromTheEditor()
        Dim category As TreeNode = AddCategory(Nothing, "Grab " & unique)
        Dim editor As TextBox = OpenDocument("Module M" & vbCrLf & "    Sub A()" & vbCrLf & "        Dim a = 1" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Dim whole As String = editor.Text
        ' The selected line is what the dialog is expected to show in its code box when it opens.
        editor.Select(whole.IndexOf("Dim a = 1"), "Dim a = 1".Length)
        Dim grabbed As New List(Of String)
        WhenShown(Of frmAddCodeEntry)(Sub(f)
                                          Dim code As TextBox = Find(Of TextBox)(f, "txtPasteCode")
                                          grabbed.Add(code.Text)
                                          ' cbGrab index 1 grabs the method around the selection,
                                          ' with its indentation and no trailing line break, and
                                          ' index 2 grabs the whole file, as the expected array
                                          ' below shows.
                                          For mode As Integer = 1 To 2
                                              Find(Of ComboBox)(f, "cbGrab").SelectedIndex = mode
                                              Find(Of Button)(f, "btngrab").PerformClick()
                                              grabbed.Add(code.Text)
                                          Next
                                          ' Button2 on this dialog clears the code box, giving ""
                                          ' before Paste fills it from the clipboard.
                                          Find(Of Button)(f, "Button2").PerformClick()
                                          grabbed.Add(code.Text)
                                          Clipboard.SetText("Pasted " & unique)
                                          Find(Of Button)(f, "btnPasteCode").PerformClick()
                                          grabbed.Add(code.Text)
                                          f.CodeDescription = "{\rtf1\ansi Grabbed.\par}"
                                          Find(Of TextBox)(f, "txtCaption").Text = "Grabbed " & unique
                                          Find(Of ComboBox)(f, "cbType").SelectedIndex = 6
                                          Find(Of Button)(f, "btnOK").PerformClick()
                                      End Sub)
        ChooseFromMenu(library, category, "Add Code...")
        Dim method As String = "    Sub A()" & vbCrLf & "        Dim a = 1" & vbCrLf & "    End Sub"
        Assert.Equal(New String() {"Dim a = 1", method, whole, "", "Pasted " & unique}, grabbed.ToArray())
        Dim node As TreeNode = NodeNamed(category.Nodes, "Grabbed " & unique)
        Assert.Equal(8, node.ImageIndex)
        ' The stored code is the last text in the box, which is the pasted text.
        Assert.Equal("Pasted " & unique, Scalar("select CodeText from tblCodeEntry where EntryID = @p0", EntryOf(node)))
    End Sub

    ' Editing a code entry: Edit... shows the stored entry; OK stores the change and renames the
    ' node.
    <Fact>
    Public Sub EditCodeEntry()
        Dim category As TreeNode = AddCategory(Nothing, "Edit " & unique)
        Dim entry As TreeNode = AddEntry(category, "Before " & unique, "a = 1", 2)
        Dim shown As New List(Of String)
        WhenShown(Of frmAddCodeEntry)(Sub(f)
                                          ' The description is checked only for the text AddEntry
                                          ' put in, not for the whole RTF.
                                          shown.AddRange(New String() {f.Text, Find(Of TextBox)(f, "txtPasteCode").Text, CStr(f.CodeTypeID), CStr(CStr(f.CodeDescription).Contains("About Before"))})
                                          Find(Of TextBox)(f, "txtCaption").Text = "After " & unique
                                          Find(Of TextBox)(f, "txtPasteCode").Text = "a = 2"
                                          Find(Of Button)(f, "btnOK").PerformClick()
                                      End Sub)
        ChooseFromMenu(library, entry, "Edit...")
        Assert.Equal(New String() {"Edit Code", "a = 1", "2", "True"}, shown.ToArray())
        Assert.Equal("After " & unique, entry.Text)
        Assert.Equal("a = 2", Scalar("select CodeText from tblCodeEntry where EntryID = @p0", EntryOf(entry)))
        ' The new caption is stored in the entry's tblCodeCategory row, which is found through
        ' CategoryOf.
        Assert.Equal("After " & unique, Scalar("select DisplayCaption from tblCodeCategory where CodeCategoryID = @p0", CategoryOf(entry)))
    End Sub

    ' Deleting a code entry: the author deletes an entry, with the tree row that shows it.
    <Fact>
    Public Sub AuthorDeletesEntry()
        Dim category As TreeNode = AddCategory(Nothing, "Del " & unique)
        Dim entry As TreeNode = AddEntry(category, "Gone " & unique, "z = 3")
        AnswerMessageBox("Yes")
        ChooseFromMenu(library, entry, "Delete")
        ' Both the entry's tblCodeEntry row and its tblCodeCategory row are expected to be gone,
        ' along with its node under the category.
        Assert.Equal("0", Scalar("select count(*) from tblCodeEntry where EntryID = @p0", EntryOf(entry)))
        Assert.Equal("0", Scalar("select count(*) from tblCodeCategory where CodeCategoryID = @p0", CategoryOf(entry)))
        Assert.Empty(category.Nodes)
    End Sub

    ' Anyone but the author gets the refusal and the entry stays.
    <Fact>
    Public Sub OnlyTheAuthorDeletes()
        Dim category As TreeNode = AddCategory(Nothing, "Mine " & unique)
        Dim entry As TreeNode = AddEntry(category, "Theirs " & unique, "w = 4")
        ' The entry is rewritten through proc_UpdateCodeEntry with UserID -7, an id expected to
        ' differ from that of the user running the library. The other fields repeat the entry's
        ' values.
        Dim sp As New AllaZa.Data.StoredProcedure.clsDBTierStoredProc
        sp.AddParameter("@CodeEntryID", EntryOf(entry), ParameterDirection.Input)
        sp.AddParameter("@LongDesc", "{\rtf1 x}", ParameterDirection.Input)
        sp.AddParameter("@UserID", -7, ParameterDirection.Input)
        sp.AddParameter("@ShortDesc", "Theirs " & unique, ParameterDirection.Input)
        sp.AddParameter("@EntryTypeID", 0, ParameterDirection.Input)
        sp.AddParameter("@CodeText", "w = 4", ParameterDirection.Input)
        sp.AddParameter("@DateAdded", Now, ParameterDirection.Input)
        sp.ExecuteNonQuery("proc_UpdateCodeEntry")
        Dim said As New List(Of String)
        AnswerMessageBox("OK", said)
        ChooseFromMenu(library, entry, "Delete")
        Assert.StartsWith("You are not the user", said.Single())
        Assert.Equal("1", Scalar("select count(*) from tblCodeEntry where EntryID = @p0", EntryOf(entry)))
        ' The same node object remains, so the tree was not rebuilt.
        Assert.Same(entry, category.Nodes(0))
    End Sub

    ' Viewing and inserting code: View... shows the entry; Insert puts the code at the caret, then
    ' (double-click) at the end of the module; Copy; each insert logs one usage row.
    <Fact>
    Public Sub ViewAndInsertCode()
        Dim category As TreeNode = AddCategory(Nothing, "View " & unique)
        Dim entry As TreeNode = AddEntry(category, "Shown " & unique, "' inserted", 5)
        Dim editor As TextBox = OpenDocument("Module M" & vbCrLf & "End Module" & vbCrLf)
        ' The caret sits at the very start, where the first Insert puts the code with no line
        ' break added, giving "' insertedModule M".
        editor.Select(0, 0)
        Dim usage As Integer = Count("tblCodeUsage")
        Dim seen As New List(Of String)
        WhenShown(Of frmViewCode)(Sub(f)
                                      seen.AddRange(New String() {f.Text, Find(Of Label)(f, "lblAddedBy").Text.Trim(), Find(Of Label)(f, "lblCodeEntryType").Text, Find(Of RichTextBox)(f, "rtxtCode").Text, Find(Of RichTextBox)(f, "rtfDesc").Text.Trim(), CStr(IsDate(Find(Of Label)(f, "lblDateAdded").Text))})
                                      ' Button1 copies the code to the clipboard, which is read
                                      ' back as the next seen value.
                                      Find(Of Button)(f, "Button1").PerformClick()
                                      seen.Add(Clipboard.GetText())
                                      Find(Of Button)(f, "btnInsert").PerformClick()
                                  End Sub)
        ChooseFromMenu(library, entry, "View...")
        Assert.Equal(New String() {"Viewing Code : Shown " & unique, "coder", "Text", "' inserted", "About Shown " & unique & ".", "True", "' inserted"}, seen.ToArray())
        Assert.StartsWith("' insertedModule M", editor.Text)
        Assert.Equal(usage + 1, Count("tblCodeUsage"))

        WhenShown(Of frmViewCode)(Sub(f)
                                      ' Insert-as index 1 puts the code at the end of the module,
                                      ' just before End Module, again with no line break.
                                      Find(Of ComboBox)(f, "cbInsertAs").SelectedIndex = 1
                                      Find(Of Button)(f, "btnInsert").PerformClick()
                                  End Sub)
        ' The double-click acts on the selected node, so the entry is selected first. Raise is
        ' given the name of the tree's OnDoubleClick method to simulate a user's double-click.
        tree.SelectedNode = entry
        Raise(tree, "OnDoubleClick", EventArgs.Empty)
        Assert.EndsWith("' insertedEnd Module" & vbCrLf, editor.Text)
        ' The second insert adds one more usage row.
        Assert.Equal(usage + 2, Count("tblCodeUsage"))
    End Sub

    ' Closing the view without inserting, or Insert with no document open, logs no usage.
    <Fact>
    Public Sub ViewWithoutInsertLogsNoUsage()
        Dim category As TreeNode = AddCategory(Nothing, "Look " & unique)
        Dim entry As TreeNode = AddEntry(category, "Only looked " & unique, "v = 5")
        Dim usage As Integer = Count("tblCodeUsage")
        WhenShown(Of frmViewCode)(Sub(f) Find(Of Button)(f, "btnClose").PerformClick())
        ChooseFromMenu(library, entry, "View...")
        ' This host has no document open, since the constructor opens none, so Insert has nowhere
        ' to put the code. The test expects neither a usage row nor an error line in the output
        ' pane.
        WhenShown(Of frmViewCode)(Sub(f) Find(Of Button)(f, "btnInsert").PerformClick())
        ChooseFromMenu(library, entry, "View...")
        Assert.Equal(usage, Count("tblCodeUsage"))
        Assert.DoesNotContain("Error inserting code", host.WindowList.OutputPane("CodeManager").Text.ToString())
    End Sub

    ' Search finds an entry by a word of its caption, with title, date and user, and a double-click
    ' opens it; a word that matches nothing empties the list.
    <Fact>
    Public Sub SearchFindsEntries()
        Dim category As TreeNode = AddCategory(Nothing, "Search " & unique)
        ' The caption has no space, so the whole caption is one word to search for.
        AddEntry(category, "Title" & unique, "u = 6")
        ' Tab 1 holds the search controls. Button2 here is the library's search button, not the
        ' dialog's Button2.
        Find(Of TabControl)(library, "TabControl1").SelectedIndex = 1
        Dim results As ListView = Find(Of ListView)(library, "lvResults")
        Dim search As Action(Of String) = Sub(word)
                                              Find(Of TextBox)(library, "txtSearch").Text = word
                                              Find(Of Button)(library, "Button2").PerformClick()
                                          End Sub
        search("Title" & unique)
        Dim hit As ListViewItem = results.Items.Cast(Of ListViewItem)().Single()
        Assert.Equal("Title" & unique, hit.Text)
        Assert.True(IsDate(hit.SubItems(1).Text))
        Assert.Equal("coder", hit.SubItems(2).Text.Trim())
        ' The double-click opens the selected result, so the hit is selected first.
        hit.Selected = True
        Dim opened As String = Nothing
        WhenShown(Of frmViewCode)(Sub(f)
                                      opened = f.Text
                                      f.Close()
                                  End Sub)
        Raise(results, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal("Viewing Code : Title" & unique, opened)

        ' A search that matches nothing must clear the earlier hit rather than leave it listed.
        search("None" & unique)
        Assert.Equal(0, results.Items.Count)
    End Sub
End Class
