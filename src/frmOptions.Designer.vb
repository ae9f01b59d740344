Partial Public Class frmOptions
    Inherits frmBase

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
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents cbEnableVersioning As System.Windows.Forms.CheckBox
    Friend WithEvents cbBuildOption As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtDatabase As System.Windows.Forms.TextBox
    Friend WithEvents txtServer As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Label3 = New System.Windows.Forms.Label
        Me.cbBuildOption = New System.Windows.Forms.ComboBox
        Me.cbEnableVersioning = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtDatabase = New System.Windows.Forms.TextBox
        Me.txtServer = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Name = "btnCancel"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(352, 190)
        Me.TabControl1.Controls.SetChildIndex(Me.TabPage2, 0)
        Me.TabControl1.Controls.SetChildIndex(Me.TabPage1, 0)
        '
        'btnOK
        '
        Me.btnOK.Name = "btnOK"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(344, 164)
        Me.TabPage1.Text = "General"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(104, 64)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.TabIndex = 0
        Me.TextBox2.Text = "TextBox2"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.cbBuildOption)
        Me.TabPage2.Controls.Add(Me.cbEnableVersioning)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(344, 164)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Versioning"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(32, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 48)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Update Version for Build types:"
        '
        'cbBuildOption
        '
        Me.cbBuildOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbBuildOption.Items.AddRange(New Object() {"Release Only", "Release and Debug", "Debug Only"})
        Me.cbBuildOption.Location = New System.Drawing.Point(128, 72)
        Me.cbBuildOption.Name = "cbBuildOption"
        Me.cbBuildOption.Size = New System.Drawing.Size(160, 21)
        Me.cbBuildOption.TabIndex = 2
        '
        'cbEnableVersioning
        '
        Me.cbEnableVersioning.Checked = True
        Me.cbEnableVersioning.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbEnableVersioning.Location = New System.Drawing.Point(32, 24)
        Me.cbEnableVersioning.Name = "cbEnableVersioning"
        Me.cbEnableVersioning.Size = New System.Drawing.Size(216, 24)
        Me.cbEnableVersioning.TabIndex = 0
        Me.cbEnableVersioning.Text = "Enable Versioning"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.txtDatabase)
        Me.GroupBox1.Controls.Add(Me.txtServer)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 128)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Database Settings"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(160, 96)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 23)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Test Connection"
        '
        'txtDatabase
        '
        Me.txtDatabase.Location = New System.Drawing.Point(160, 64)
        Me.txtDatabase.Name = "txtDatabase"
        Me.txtDatabase.Size = New System.Drawing.Size(144, 21)
        Me.txtDatabase.TabIndex = 8
        Me.txtDatabase.Text = "AllaZa"
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(160, 40)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(144, 21)
        Me.txtServer.TabIndex = 7
        Me.txtServer.Text = "dbserver.example"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(24, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Database"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(24, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Server"
        '
        'frmOptions
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(352, 230)
        Me.Name = "frmOptions"
        Me.Text = "AllaZa Options"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)

    End Sub

#End Region

End Class
