''' <summary>
''' About box. Shown modally by clsWinAuthentication for a Windows user with no row yet, it offers
''' Register, which adds the user; UserAdded tells the caller whether that worked.
''' </summary>
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblAbout As System.Windows.Forms.Label
    Friend WithEvents btnRegister As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    ''' <summary>
    ''' Only btnRegister_Click sets this. It stays False after Close, and also when AddNewUser
    ''' reports failure.
    ''' </summary>
    Private pUserAdded As Boolean

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblAbout = New System.Windows.Forms.Label
        Me.btnRegister = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblAbout.Text = "CodeManager" & vbCrLf & "A shared code library for Visual Studio, kept in SQL Server." & vbCrLf & vbCrLf & "Version " & GetType(frmAbout).Assembly.GetName().Version.ToString()
        Me.lblAbout.Location = New System.Drawing.Point(12, 12)
        Me.lblAbout.Size = New System.Drawing.Size(296, 80)
        Me.btnRegister.Text = "Register"
        Me.btnRegister.Location = New System.Drawing.Point(152, 100)
        Me.btnClose.Text = "Close"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(233, 100)
        Me.ClientSize = New System.Drawing.Size(320, 132)
        Me.Controls.Add(Me.lblAbout)
        Me.Controls.Add(Me.btnRegister)
        Me.Controls.Add(Me.btnClose)
        Me.CancelButton = Me.btnClose
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "About CodeManager"
    End Sub

    Public ReadOnly Property UserAdded() As Boolean
        Get
            Return pUserAdded
        End Get
    End Property

    Private Sub frmAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Registration is offered only when sign-in found no user, which shows this box modally.
        btnRegister.Visible = Me.Modal
    End Sub

    Private Sub btnRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        Dim auth As New clsWinAuthentication
        ' GetUserDetails runs on the fresh instance before AddNewUser. Only the Boolean from
        ' AddNewUser decides whether the box closes.
        auth.GetUserDetails()
        pUserAdded = auth.AddNewUser()
        ' On failure the box stays open, so the user can press Register again or close it. The
        ' result then stays Cancel through btnClose.
        If pUserAdded Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' A button's DialogResult closes only a modal form, so this explicit Close is what shuts
        ' the box when it is shown modelessly.
        Me.Close()
    End Sub
End Class
