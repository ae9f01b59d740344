Partial Class ucCodeLibrary
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
	 Friend WithEvents ctEntry As System.Windows.Forms.ContextMenu
	 Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
	 Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
	 Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
	 Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
	 Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
	 Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
	 Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
	 Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	 Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
	 Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
	 Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	 Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	 Friend WithEvents Panel2 As System.Windows.Forms.Panel
	 Friend WithEvents Panel3 As System.Windows.Forms.Panel
	 Friend WithEvents lvResults As System.Windows.Forms.ListView
	 Friend WithEvents Panel1 As System.Windows.Forms.Panel
	 Friend WithEvents Button2 As System.Windows.Forms.Button
	 Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
	 Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	 Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
	 Friend WithEvents pnlTop As System.Windows.Forms.Panel
	 Friend WithEvents Button1 As System.Windows.Forms.Button
	 Friend WithEvents btnRefresh As System.Windows.Forms.Button
	 Friend WithEvents Panel4 As System.Windows.Forms.Panel
	 Friend WithEvents tvMain As System.Windows.Forms.TreeView
	 Friend WithEvents txtSearch As System.Windows.Forms.TextBox
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucCodeLibrary))
		Me.ctEntry = New System.Windows.Forms.ContextMenu
		Me.MenuItem1 = New System.Windows.Forms.MenuItem
		Me.MenuItem5 = New System.Windows.Forms.MenuItem
		Me.MenuItem4 = New System.Windows.Forms.MenuItem
		Me.MenuItem9 = New System.Windows.Forms.MenuItem
		Me.MenuItem2 = New System.Windows.Forms.MenuItem
		Me.MenuItem7 = New System.Windows.Forms.MenuItem
		Me.MenuItem6 = New System.Windows.Forms.MenuItem
		Me.MenuItem3 = New System.Windows.Forms.MenuItem
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.Panel4 = New System.Windows.Forms.Panel
		Me.tvMain = New System.Windows.Forms.TreeView
		Me.pnlTop = New System.Windows.Forms.Panel
		Me.Button1 = New System.Windows.Forms.Button
		Me.btnRefresh = New System.Windows.Forms.Button
		Me.TabPage2 = New System.Windows.Forms.TabPage
		Me.Panel2 = New System.Windows.Forms.Panel
		Me.Panel3 = New System.Windows.Forms.Panel
		Me.lvResults = New System.Windows.Forms.ListView
		Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
		Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Button2 = New System.Windows.Forms.Button
		Me.txtSearch = New System.Windows.Forms.TextBox
		Me.TabControl1.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me.Panel4.SuspendLayout()
		Me.pnlTop.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.Panel3.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'ctEntry
		'
		Me.ctEntry.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem5, Me.MenuItem4, Me.MenuItem2, Me.MenuItem7, Me.MenuItem6, Me.MenuItem3})
		'
		'MenuItem1
		'
		Me.MenuItem1.Index = 0
		Me.MenuItem1.Text = "View..."
		'
		'MenuItem5
		'
		Me.MenuItem5.Index = 1
		Me.MenuItem5.Text = "-"
		'
		'MenuItem4
		'
		Me.MenuItem4.Index = 2
		Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem9})
		Me.MenuItem4.Text = "Add"
		'
		'MenuItem9
		'
		Me.MenuItem9.Index = 0
		Me.MenuItem9.Text = "Entry"
		'
		'MenuItem2
		'
		Me.MenuItem2.Index = 3
		Me.MenuItem2.Text = "Insert"
		'
		'MenuItem7
		'
		Me.MenuItem7.Index = 4
		Me.MenuItem7.Text = "Edit..."
		'
		'MenuItem6
		'
		Me.MenuItem6.Index = 5
		Me.MenuItem6.Text = "-"
		'
		'MenuItem3
		'
		Me.MenuItem3.Index = 6
		Me.MenuItem3.Text = "Delete"
		'
		'ImageList1
		'
		Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		'
		'TabControl1
		'
		Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
		Me.TabControl1.Controls.Add(Me.TabPage1)
		Me.TabControl1.Controls.Add(Me.TabPage2)
		Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TabControl1.Location = New System.Drawing.Point(0, 0)
		Me.TabControl1.Name = "TabControl1"
		Me.TabControl1.SelectedIndex = 0
		Me.TabControl1.Size = New System.Drawing.Size(392, 432)
		Me.TabControl1.TabIndex = 4
		'
		'TabPage1
		'
		Me.TabPage1.Controls.Add(Me.Panel4)
		Me.TabPage1.Controls.Add(Me.pnlTop)
		Me.TabPage1.Location = New System.Drawing.Point(4, 25)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Size = New System.Drawing.Size(384, 403)
		Me.TabPage1.TabIndex = 0
		Me.TabPage1.Text = "Browse"
		'
		'Panel4
		'
		Me.Panel4.Controls.Add(Me.tvMain)
		Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel4.Location = New System.Drawing.Point(0, 32)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(384, 371)
		Me.Panel4.TabIndex = 5
		'
		'tvMain
		'
		Me.tvMain.CausesValidation = False
		Me.tvMain.ContextMenu = Me.ctEntry
		Me.tvMain.Dock = System.Windows.Forms.DockStyle.Fill
		Me.tvMain.ImageIndex = 4
		Me.tvMain.ImageList = Me.ImageList1
		Me.tvMain.Location = New System.Drawing.Point(0, 0)
		Me.tvMain.Name = "tvMain"
		Me.tvMain.Size = New System.Drawing.Size(384, 371)
		Me.tvMain.TabIndex = 3
		'
		'pnlTop
		'
		Me.pnlTop.Controls.Add(Me.Button1)
		Me.pnlTop.Controls.Add(Me.btnRefresh)
		Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlTop.Location = New System.Drawing.Point(0, 0)
		Me.pnlTop.Name = "pnlTop"
		Me.pnlTop.Size = New System.Drawing.Size(384, 32)
		Me.pnlTop.TabIndex = 4
		'
		'Button1
		'
		Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.Button1.ImageIndex = 11
		Me.Button1.ImageList = Me.ImageList1
		Me.Button1.Location = New System.Drawing.Point(0, 1)
		Me.Button1.Name = "Button1"
		Me.Button1.Size = New System.Drawing.Size(24, 24)
		Me.Button1.TabIndex = 2
		'
		'btnRefresh
		'
		Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Popup
		Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
		Me.btnRefresh.Location = New System.Drawing.Point(29, 1)
		Me.btnRefresh.Name = "btnRefresh"
		Me.btnRefresh.Size = New System.Drawing.Size(24, 24)
		Me.btnRefresh.TabIndex = 0
		'
		'TabPage2
		'
		Me.TabPage2.Controls.Add(Me.Panel2)
		Me.TabPage2.Location = New System.Drawing.Point(4, 25)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Size = New System.Drawing.Size(384, 403)
		Me.TabPage2.TabIndex = 1
		Me.TabPage2.Text = "Search"
		Me.TabPage2.Visible = False
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.Panel3)
		Me.Panel2.Controls.Add(Me.Panel1)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel2.Location = New System.Drawing.Point(0, 0)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Size = New System.Drawing.Size(384, 403)
		Me.Panel2.TabIndex = 4
		'
		'Panel3
		'
		Me.Panel3.Controls.Add(Me.lvResults)
		Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel3.Location = New System.Drawing.Point(0, 32)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(384, 371)
		Me.Panel3.TabIndex = 5
		'
		'lvResults
		'
		Me.lvResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader1, Me.ColumnHeader3})
		Me.lvResults.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lvResults.FullRowSelect = True
		Me.lvResults.LargeImageList = Me.ImageList1
		Me.lvResults.Location = New System.Drawing.Point(0, 0)
		Me.lvResults.MultiSelect = False
		Me.lvResults.Name = "lvResults"
		Me.lvResults.Size = New System.Drawing.Size(384, 371)
		Me.lvResults.SmallImageList = Me.ImageList1
		Me.lvResults.Sorting = System.Windows.Forms.SortOrder.Ascending
		Me.lvResults.TabIndex = 1
		Me.lvResults.View = System.Windows.Forms.View.Details
		'
		'ColumnHeader2
		'
		Me.ColumnHeader2.Text = "Title"
		Me.ColumnHeader2.Width = 79
		'
		'ColumnHeader1
		'
		Me.ColumnHeader1.Text = "Date"
		Me.ColumnHeader1.Width = 129
		'
		'ColumnHeader3
		'
		Me.ColumnHeader3.Text = "User"
		Me.ColumnHeader3.Width = 191
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.Button2)
		Me.Panel1.Controls.Add(Me.txtSearch)
		Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel1.Location = New System.Drawing.Point(0, 0)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Size = New System.Drawing.Size(384, 32)
		Me.Panel1.TabIndex = 4
		'
		'Button2
		'
		Me.Button2.Location = New System.Drawing.Point(160, 8)
		Me.Button2.Name = "Button2"
		Me.Button2.Size = New System.Drawing.Size(40, 17)
		Me.Button2.TabIndex = 7
		Me.Button2.Text = "GO"
		'
		'txtSearch
		'
		Me.txtSearch.Location = New System.Drawing.Point(8, 8)
		Me.txtSearch.MaxLength = 20
		Me.txtSearch.Name = "txtSearch"
		Me.txtSearch.Size = New System.Drawing.Size(152, 20)
		Me.txtSearch.TabIndex = 2
		Me.txtSearch.Text = ""
		'
		'ucCodeLibrary
		'
		Me.Controls.Add(Me.TabControl1)
		Me.Name = "ucCodeLibrary"
		Me.Size = New System.Drawing.Size(392, 432)
		Me.TabControl1.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me.Panel4.ResumeLayout(False)
		Me.pnlTop.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.Panel2.ResumeLayout(False)
		Me.Panel3.ResumeLayout(False)
		Me.Panel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
