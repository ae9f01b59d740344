''' <summary>
''' Shows the named command's name, GUID, ID and key bindings, read from the DTE's Commands.
''' </summary>
Public Class CommandInformationFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtInfo As New System.Windows.Forms.TextBox
    Friend WithEvents closeButton As New System.Windows.Forms.Button

    Public Sub New(ByVal dteInstance As EnvDTE.DTE, ByVal commandName As String)
        MyBase.New()
        Dim cmd As EnvDTE.Command = dteInstance.Commands.Item(commandName)
        Dim info As String = "Name: " & cmd.Name & vbCrLf & "GUID: " & cmd.Guid & vbCrLf & "ID: " & cmd.ID & vbCrLf & "Bindings:"
        Dim binding As Object
        For Each binding In CType(cmd.Bindings, Object())
            info &= vbCrLf & "    " & CStr(binding)
        Next
        txtInfo.Multiline = True
        txtInfo.ReadOnly = True
        txtInfo.ScrollBars = ScrollBars.Vertical
        txtInfo.Text = info
        txtInfo.Location = New System.Drawing.Point(8, 8)
        txtInfo.Size = New System.Drawing.Size(376, 160)
        closeButton.Text = "Close"
        closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        closeButton.Location = New System.Drawing.Point(309, 176)
        Me.Controls.AddRange(New Control() {txtInfo, closeButton})
        Me.CancelButton = closeButton
        Me.ClientSize = New System.Drawing.Size(392, 208)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Command Information"
    End Sub
End Class
