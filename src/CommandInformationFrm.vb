''' <summary>
''' Shows the named command's name, GUID, ID and key bindings, read from the DTE's Commands.
''' </summary>
Public Class CommandInformationFrm
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents closeButton As System.Windows.Forms.Button

    Public Sub New(ByVal dteInstance As EnvDTE.DTE, ByVal commandName As String)
        MyBase.New()
        InitializeComponent()
        ' cmd is used with no check for Nothing, so commandName must be a name that Commands.Item
        ' can resolve.
        Dim cmd As EnvDTE.Command = dteInstance.Commands.Item(commandName)
        Dim info As String = "Name: " & cmd.Name & vbCrLf & "GUID: " & cmd.Guid & vbCrLf & "ID: " & cmd.ID & vbCrLf & "Bindings:"
        Dim binding As Object
        ' Bindings comes back as an Object array, and each element goes through CStr. A command
        ' with no bindings leaves the text ending at "Bindings:".
        For Each binding In CType(cmd.Bindings, Object())
            info &= vbCrLf & "    " & CStr(binding)
        Next
        txtInfo.Text = info
    End Sub

    Private Sub InitializeComponent()
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.closeButton = New System.Windows.Forms.Button
        Me.txtInfo.Multiline = True
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.ScrollBars = ScrollBars.Vertical
        Me.txtInfo.Location = New System.Drawing.Point(8, 8)
        Me.txtInfo.Size = New System.Drawing.Size(376, 160)
        Me.closeButton.Text = "Close"
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.closeButton.Location = New System.Drawing.Point(309, 176)
        Me.ClientSize = New System.Drawing.Size(392, 208)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.closeButton)
        Me.CancelButton = Me.closeButton
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Command Information"
    End Sub
End Class
