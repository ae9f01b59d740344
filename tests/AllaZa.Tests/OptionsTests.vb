Imports AllaZa

Public Class OptionsTests
    ' Job 4: OK saves the dialog's fields to the per-user settings and a new dialog loads them back;
    ' Cancel saves nothing.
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
        Find(Of TextBox)(again, "txtServer").Text = "elsewhere"
        Find(Of Button)(again, "btnCancel").PerformClick()
        Assert.Equal("127.0.0.1", GetSetting("AllaZa", "General", "DBServer", ""))
    End Sub
End Class
