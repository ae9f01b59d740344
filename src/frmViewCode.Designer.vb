Partial Class frmViewCode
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

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblDateAdded As System.Windows.Forms.Label
    Friend WithEvents lblAddedBy As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents lblCodeEntryType As System.Windows.Forms.Label
    Friend WithEvents rtfDesc As System.Windows.Forms.RichTextBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents rtxtCode As System.Windows.Forms.RichTextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents cbInsertAs As System.Windows.Forms.ComboBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmViewCode))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.rtxtCode = New System.Windows.Forms.RichTextBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.rtfDesc = New System.Windows.Forms.RichTextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.btnInsert = New System.Windows.Forms.Button
        Me.cbInsertAs = New System.Windows.Forms.ComboBox
        Me.btnClose = New System.Windows.Forms.Button
        Me.lblCodeEntryType = New System.Windows.Forms.Label
        Me.lblDateAdded = New System.Windows.Forms.Label
        Me.lblAddedBy = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(528, 350)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.TabControl1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.rtxtCode)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(520, 324)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Code"
        '
        'rtxtCode
        '
        Me.rtxtCode.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtxtCode.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtxtCode.Location = New System.Drawing.Point(0, 0)
        Me.rtxtCode.Name = "rtxtCode"
        Me.rtxtCode.ReadOnly = True
        Me.rtxtCode.Size = New System.Drawing.Size(520, 324)
        Me.rtxtCode.TabIndex = 5
        Me.rtxtCode.Text = ""
        Me.rtxtCode.WordWrap = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.Panel2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(520, 332)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Description"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(520, 332)
        Me.Panel1.TabIndex = 3
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.rtfDesc)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(520, 332)
        Me.Panel4.TabIndex = 2
        '
        'rtfDesc
        '
        Me.rtfDesc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtfDesc.Location = New System.Drawing.Point(0, 0)
        Me.rtfDesc.Name = "rtfDesc"
        Me.rtfDesc.ReadOnly = True
        Me.rtfDesc.Size = New System.Drawing.Size(520, 332)
        Me.rtfDesc.TabIndex = 0
        Me.rtfDesc.Text = ""
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(520, 332)
        Me.Panel2.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.ImageIndex = 0
        Me.Button1.ImageList = Me.ImageList1
        Me.Button1.Location = New System.Drawing.Point(320, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 23)
        Me.Button1.TabIndex = 8
        Me.Button1.Text = "Copy"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(20, 20)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Lime
        '
        'btnInsert
        '
        Me.btnInsert.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnInsert.Location = New System.Drawing.Point(16, 8)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.TabIndex = 6
        Me.btnInsert.Text = "Insert"
        '
        'cbInsertAs
        '
        Me.cbInsertAs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbInsertAs.Items.AddRange(New Object() {"At cursor", "At end of module"})
        Me.cbInsertAs.Location = New System.Drawing.Point(96, 8)
        Me.cbInsertAs.Name = "cbInsertAs"
        Me.cbInsertAs.Size = New System.Drawing.Size(184, 21)
        Me.cbInsertAs.TabIndex = 7
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(440, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "Close"
        '
        'lblCodeEntryType
        '
        Me.lblCodeEntryType.Location = New System.Drawing.Point(168, 32)
        Me.lblCodeEntryType.Name = "lblCodeEntryType"
        Me.lblCodeEntryType.Size = New System.Drawing.Size(144, 16)
        Me.lblCodeEntryType.TabIndex = 4
        '
        'lblDateAdded
        '
        Me.lblDateAdded.Location = New System.Drawing.Point(328, 32)
        Me.lblDateAdded.Name = "lblDateAdded"
        Me.lblDateAdded.Size = New System.Drawing.Size(192, 16)
        Me.lblDateAdded.TabIndex = 2
        '
        'lblAddedBy
        '
        Me.lblAddedBy.Location = New System.Drawing.Point(16, 32)
        Me.lblAddedBy.Name = "lblAddedBy"
        Me.lblAddedBy.Size = New System.Drawing.Size(144, 23)
        Me.lblAddedBy.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.btnInsert)
        Me.Panel3.Controls.Add(Me.cbInsertAs)
        Me.Panel3.Controls.Add(Me.Button1)
        Me.Panel3.Controls.Add(Me.btnClose)
        Me.Panel3.Controls.Add(Me.lblDateAdded)
        Me.Panel3.Controls.Add(Me.lblAddedBy)
        Me.Panel3.Controls.Add(Me.lblCodeEntryType)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 350)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(528, 56)
        Me.Panel3.TabIndex = 9
        '
        'frmViewCode
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(528, 406)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel3)
        Me.Name = "frmViewCode"
        Me.Text = "View Code"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
