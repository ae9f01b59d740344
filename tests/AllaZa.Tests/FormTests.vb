Imports System.Linq
Imports AllaZa
Imports AllaZa.Data.SqlParameterBased

''' <summary>
''' Drives the sign-in, the RTF editor control and the test harness form as a user would, against
''' the test database. Modal windows are answered by WhenShown and AnswerMessageBox handlers. Each
''' handler is registered before the call that shows its window, because that call does not return
''' until the window closes. Each handler answers one window and then stops. Each test sets up its
''' own database rows by deleting or inserting them, so its assertions do not depend on earlier
''' runs.
''' </summary>
Public Class FormTests
    ' Sign-in: an account with no tbluser row gets the about box, registers there and is signed in
    ' with its id and first name; a registered one goes straight in.
    <Fact>
    Public Sub UnknownUserRegistersThroughTheAboutBox()
        UseDatabase()
        Dim forget As New clsDBSQLParameterBased
        forget.AddParameter("@domain", "EXAMPLE", ParameterDirection.Input)
        forget.AddParameter("@user", "coder", ParameterDirection.Input)
        ' Deleting this row makes the account unknown again, so the about box appears on every
        ' run.
        forget.SelectDataTable("delete from tbluser where WinDomain = @domain and WinUser = @user")
        Dim said As New List(Of String)
        ' Registered first because the about box is modal. The message-box answer is set up inside
        ' it, just before Register is clicked, so it catches the confirmation that Register shows.
        WhenShown(Of frmAbout)(Sub(f)
                                   AnswerMessageBox("OK", said)
                                   f.Controls.OfType(Of Button)().Single(Function(b) b.Text = "Register").PerformClick()
                               End Sub)
        Dim auth As New clsWinAuthentication
        Assert.True(auth.AuthenticateUser(False))
        Assert.Equal(New String() {"Added coder as a new user successfully."}, said.ToArray())
        Assert.Equal("coder", auth.FirstName)
        Assert.Equal("coder@EXAMPLE.com", Scalar("select Email from tbluser where User_ID = @p0", auth.UserID))

        Dim again As New clsWinAuthentication
        ' The second sign-in finds the row the first one inserted and returns the same id. No
        ' handler is registered here, so no dialog may appear.
        Assert.True(again.AuthenticateUser(True))
        Assert.Equal(auth.UserID, again.UserID)
    End Sub

    ' The RTF editor control: its toolbar buttons, and TextEmpty for formatting with no text. (Mono's
    ' RichTextBox keeps no bullets or indents, so those buttons are not checked here.)
    <Fact>
    Public Sub RtfEditorToolbar()
        Dim form As New Form
        Dim editor As New ucRTFEditor
        form.Controls.Add(editor)
        form.Show()
        Dim box As RichTextBox = Find(Of RichTextBox)(editor, "RichTextBox1")
        Dim bar As ToolBar = Find(Of ToolBar)(editor, "ToolBar1")
        ' Buttons are pressed by index through OnButtonClick. The assertions below show that 14
        ' centres, 16 right-aligns, 15 left-aligns, and 18 turns word wrap off with both scroll
        ' bars.
        Dim press As Action(Of Integer) = Sub(i) Raise(bar, "OnButtonClick", New ToolBarButtonClickEventArgs(bar.Buttons(i)))
        ' This text has bold formatting and two paragraph marks but no characters, and TextEmpty
        ' still counts it as empty.
        editor.RTFText = "{\rtf1\ansi\b\par\par}"
        Assert.True(editor.TextEmpty())

        box.Text = "Hello world"
        Assert.False(editor.TextEmpty())
        box.Select(0, 5)
        press(14)
        Assert.Equal(HorizontalAlignment.Center, box.SelectionAlignment)
        press(16)
        Assert.Equal(HorizontalAlignment.Right, box.SelectionAlignment)
        press(15)
        Assert.Equal(HorizontalAlignment.Left, box.SelectionAlignment)
        press(18)
        Assert.False(box.WordWrap)
        Assert.Equal(RichTextBoxScrollBars.Both, box.ScrollBars)

        box.Select(0, 5)
        ' Button 5 copies, 4 cuts and 6 pastes. The paste lands at the caret that the cut left at
        ' 0, which restores the start of the text.
        press(5)
        Assert.Equal("Hello", Clipboard.GetText())
        press(4)
        Assert.Equal(" world", box.Text)
        press(6)
        Assert.StartsWith("Hello world", box.Text)

        Dim dialogs As New List(Of String)
        For Each button As Integer In New Integer() {0, 1}
            ' The match accepts only the dialog form type, so the harness form itself is never
            ' closed.
            WhenShown(Of Form)(Sub(f)
                                   dialogs.Add(f.Text)
                                   f.Close()
                               End Sub, Function(f) f.GetType().Name = "DialogForm")
            press(button)
        Next
        Assert.Equal(New String() {"Font", "Open"}, dialogs.ToArray())
        form.Close()
    End Sub

    ' The test harness form opens with the code library inside, loaded from the database.
    <Fact>
    Public Sub TestHarnessShowsTheCodeLibrary()
        EnsureRegistered()
        Dim name As String = "Harness " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim id As Integer
        ' A uniquely named category keeps the assertion independent of any other rows.
        Call New clsCodeDBFunctions().InsertToDBCodeCategory(id, name, 0, -1, Nothing)
        Dim form As New frmTestUserControls
        form.Show()
        ' DoEvents lets the load work run, so the tree is filled before it is read.
        Application.DoEvents()
        Dim library As ucCodeLibrary = form.Controls.OfType(Of ucCodeLibrary)().Single()
        Assert.NotNull(NodeNamed(Find(Of TreeView)(library, "tvMain").Nodes, name))
        form.Close()
    End Sub
End Class
