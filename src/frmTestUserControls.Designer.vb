Partial Public Class frmTestUserControls
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents UcCodeLibrary1 As ucCodeLibrary
    Friend WithEvents UcCodeLibrary2 As ucCodeLibrary
    Friend WithEvents UcCodeLibrary3 As ucCodeLibrary
    Friend WithEvents SqlConnection1 As System.Data.SqlClient.SqlConnection
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.UcCodeLibrary3 = New ucCodeLibrary
        Me.SqlConnection1 = New System.Data.SqlClient.SqlConnection
        Me.SuspendLayout()
        '
        'UcCodeLibrary3
        '
        Me.UcCodeLibrary3.ApplicationObject = Nothing
        Me.UcCodeLibrary3.Location = New System.Drawing.Point(40, 32)
        Me.UcCodeLibrary3.Name = "UcCodeLibrary3"
        Me.UcCodeLibrary3.Size = New System.Drawing.Size(184, 432)
        Me.UcCodeLibrary3.TabIndex = 0
        '
        'SqlConnection1
        '
        Me.SqlConnection1.ConnectionString = "workstation id=dbserver.example;packet size=4096;user id=sa;data source=dbserver.example;persist securit" & _
        "y info=False;initial catalog=AllaZa"
        '
        'frmTestUserControls
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(264, 502)
        Me.Controls.Add(Me.UcCodeLibrary3)
        Me.Name = "frmTestUserControls"
        Me.Text = "frmTestUserControls"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
