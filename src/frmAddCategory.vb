''' <summary>
''' Asks for a category name. TitleText is the dialog's title; CategoryName the name typed.
''' </summary>
Public Class frmAddCategory
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtCategoryName As System.Windows.Forms.TextBox
    ''' <summary>
    ''' OK closes the dialog with no check on the text, so CategoryName can come back empty or
    ''' blank. The callers take it as it is.
    ''' </summary>
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.txtCategoryName = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.lblName.Text = "Category name"
        Me.lblName.Location = New System.Drawing.Point(8, 12)
        Me.txtCategoryName.Location = New System.Drawing.Point(8, 32)
        Me.txtCategoryName.Size = New System.Drawing.Size(272, 20)
        Me.btnOK.Text = "OK"
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(124, 64)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(205, 64)
        Me.ClientSize = New System.Drawing.Size(288, 96)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtCategoryName)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "Add Category"
    End Sub

    ''' <summary>
    ''' TitleText is the form's own Text. It stays "Add Category" unless a caller sets it, as the
    ''' rename handler does.
    ''' </summary>
    Public Property TitleText() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' This reads and writes the text box directly, so a value set before ShowDialog prefills the
    ''' field.
    ''' </summary>
    Public Property CategoryName() As String
        Get
            Return txtCategoryName.Text
        End Get
        Set(ByVal Value As String)
            txtCategoryName.Text = Value
        End Set
    End Property
End Class
