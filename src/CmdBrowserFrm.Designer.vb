Partial Public Class CmdBrowserFrm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents infoTreeView As System.Windows.Forms.TreeView
	Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents informationButton As System.Windows.Forms.Button
    Friend WithEvents searchTextBox As System.Windows.Forms.TextBox
    Friend WithEvents searchButton As System.Windows.Forms.Button
    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.infoTreeView = New System.Windows.Forms.TreeView
        Me.informationButton = New System.Windows.Forms.Button
        Me.searchTextBox = New System.Windows.Forms.TextBox
        Me.searchButton = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.closeButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'infoTreeView
        '
        Me.infoTreeView.HideSelection = False
        Me.infoTreeView.ImageIndex = -1
        Me.infoTreeView.Name = "infoTreeView"
        Me.infoTreeView.SelectedImageIndex = -1
        Me.infoTreeView.Size = New System.Drawing.Size(424, 256)
        Me.infoTreeView.TabIndex = 0
        '
        'informationButton
        '
        Me.informationButton.Location = New System.Drawing.Point(126, 264)
        Me.informationButton.Name = "informationButton"
        Me.informationButton.TabIndex = 1
        Me.informationButton.Text = "&Information"
        '
        'searchTextBox
        '
        Me.searchTextBox.Location = New System.Drawing.Point(48, 312)
        Me.searchTextBox.Name = "searchTextBox"
        Me.searchTextBox.Size = New System.Drawing.Size(288, 20)
        Me.searchTextBox.TabIndex = 4
        Me.searchTextBox.Text = ""
        '
        'searchButton
        '
        Me.searchButton.Location = New System.Drawing.Point(344, 312)
        Me.searchButton.Name = "searchButton"
        Me.searchButton.TabIndex = 5
        Me.searchButton.Text = "&Search"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(0, 312)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 23)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "S&earch:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 288)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 8)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        '
        'closeButton
        '
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.closeButton.Location = New System.Drawing.Point(223, 264)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.TabIndex = 2
        Me.closeButton.Text = "Close"
        '
        'CmdBrowserFrm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(424, 342)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.closeButton, Me.GroupBox1, Me.Label1, Me.searchButton, Me.searchTextBox, Me.informationButton, Me.infoTreeView})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CmdBrowserFrm"
        Me.ShowInTaskbar = False
        Me.Text = "Command Browser"
        Me.ResumeLayout(False)

    End Sub

End Class
