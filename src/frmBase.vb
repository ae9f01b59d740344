''' <summary>
''' Base of the option dialogs: a TabControl above OK and Cancel. OK calls SaveSettings and closes
''' with DialogResult.OK; Cancel closes without saving.
''' </summary>
Public Class frmBase
    Inherits System.Windows.Forms.Form

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Size = New System.Drawing.Size(352, 190)
        Me.TabPage1.Text = "General"
        Me.btnOK.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btnOK.Location = New System.Drawing.Point(184, 198)
        Me.btnOK.Text = "OK"
        Me.btnCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(268, 198)
        Me.btnCancel.Text = "Cancel"
        Me.ClientSize = New System.Drawing.Size(352, 230)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Empty here, so OK on a form that does not override it saves nothing. It runs before
    ''' DialogResult is set, so an exception thrown in it skips the close.
    ''' </summary>
    Public Overridable Sub SaveSettings()
    End Sub

    ''' <summary>
    ''' btnOK has no DialogResult of its own, so this handler alone closes the form with OK.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        SaveSettings()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
