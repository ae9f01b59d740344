Imports AllaZa

''' <summary>
''' Exercises frmOptions against the per-user AllaZa settings and the test database. OK writes the
''' fields, and a second instance reads them back on load, while Cancel leaves the stored values
''' untouched. Test Connection reports success, or the server's error, in a message box.
''' </summary>
Public Class OptionsTests
    ' Options: OK saves the dialog's fields to the per-user settings and a new dialog loads them
    ' back; Cancel saves nothing.
    <Fact>
    Public Sub OkSavesAndCancelDoesNot()
        Dim form As New frmOptions
        form.Show()
        Find(Of TextBox)(form, "txtServer").Text = "127.0.0.1"
        Find(Of TextBox)(form, "txtDatabase").Text = "AllaZa"
        Find(Of CheckBox)(form, "cbEnableVersioning").Checked = False
        Find(Of ComboBox)(form, "cbBuildOption").SelectedIndex = 2
        Find(Of Button)(form, "btnOK").PerformClick()
        Assert.Equal(DialogResult.OK, form.DialogResult)

        Dim again As New frmOptions
        again.Show()
        Assert.Equal("127.0.0.1", Find(Of TextBox)(again, "txtServer").Text)
        Assert.Equal("AllaZa", Find(Of TextBox)(again, "txtDatabase").Text)
        Assert.False(Find(Of CheckBox)(again, "cbEnableVersioning").Checked)
        Assert.Equal(2, Find(Of ComboBox)(again, "cbBuildOption").SelectedIndex)
        ' The server is edited before Cancel so that the stored value can show the edit was
        ' discarded.
        Find(Of TextBox)(again, "txtServer").Text = "elsewhere"
        Find(Of Button)(again, "btnCancel").PerformClick()
        Assert.Equal(DialogResult.Cancel, again.DialogResult)
        Assert.Equal("127.0.0.1", GetSetting("AllaZa", "General", "DBServer", ""))
        again.Close()
    End Sub

    ' Test Connection opens a connection with the typed server and database and says how it went.
    <Fact>
    Public Sub TestConnectionReportsTheOutcome()
        Dim form As New frmOptions
        form.Show()
        Find(Of TextBox)(form, "txtServer").Text = Server
        Dim said As New List(Of String)
        ' AnswerMessageBox is registered again on each pass because each handler answers one box
        ' and then stops.
        For Each database As String In New String() {"AllaZa", "NoSuchDatabase"}
            Find(Of TextBox)(form, "txtDatabase").Text = database
            AnswerMessageBox("OK", said)
            Find(Of Button)(form, "Button1").PerformClick()
        Next
        Assert.Equal("Connection Worked!", said(0))
        ' The failure text carries the server's own error message after the prefix.
        Assert.StartsWith("Connection Failed : Cannot open database ""NoSuchDatabase""", said(1))
        form.Close()
    End Sub
End Class
