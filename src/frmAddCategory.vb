''' <summary>
''' Asks for a category name. TitleText is the dialog's title; CategoryName the name typed.
''' </summary>
Public Class frmAddCategory
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtCategoryName As New System.Windows.Forms.TextBox
    Friend WithEvents btnOK As New System.Windows.Forms.Button
    Friend WithEvents btnCancel As New System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Dim lblName As New System.Windows.Forms.Label
        lblName.Text = "Category name"
        lblName.Location = New System.Drawing.Point(8, 12)
        txtCategoryName.Location = New System.Drawing.Point(8, 32)
        txtCategoryName.Size = New System.Drawing.Size(272, 20)
        btnOK.Text = "OK"
        btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        btnOK.Location = New System.Drawing.Point(124, 64)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        btnCancel.Location = New System.Drawing.Point(205, 64)
        Me.Controls.AddRange(New Control() {lblName, txtCategoryName, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.ClientSize = New System.Drawing.Size(288, 96)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Add Category"
    End Sub

    Public Property TitleText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    Public Property CategoryName() As String
        Get
            Return txtCategoryName.Text
        End Get
        Set(ByVal Value As String)
            txtCategoryName.Text = Value
        End Set
    End Property
End Class
