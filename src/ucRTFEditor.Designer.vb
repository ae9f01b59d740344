Partial Public Class ucRTFEditor
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents TbbBullet As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbFont As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbImage As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSep7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSep8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbIndent As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbDeIndent As System.Windows.Forms.ToolBarButton
    Friend WithEvents sep5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbUndo As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRedo As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbCentre As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbLeftJustify As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRightJustify As System.Windows.Forms.ToolBarButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents tbbWordWrap As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ucRTFEditor))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbbFont = New System.Windows.Forms.ToolBarButton
        Me.tbbImage = New System.Windows.Forms.ToolBarButton
        Me.TbbBullet = New System.Windows.Forms.ToolBarButton
        Me.tbbSep7 = New System.Windows.Forms.ToolBarButton
        Me.tbbCut = New System.Windows.Forms.ToolBarButton
        Me.tbbCopy = New System.Windows.Forms.ToolBarButton
        Me.tbbPaste = New System.Windows.Forms.ToolBarButton
        Me.tbbSep8 = New System.Windows.Forms.ToolBarButton
        Me.tbbIndent = New System.Windows.Forms.ToolBarButton
        Me.tbbDeIndent = New System.Windows.Forms.ToolBarButton
        Me.sep5 = New System.Windows.Forms.ToolBarButton
        Me.tbbUndo = New System.Windows.Forms.ToolBarButton
        Me.tbbRedo = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbbCentre = New System.Windows.Forms.ToolBarButton
        Me.tbbLeftJustify = New System.Windows.Forms.ToolBarButton
        Me.tbbRightJustify = New System.Windows.Forms.ToolBarButton
        Me.tbbWordWrap = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(20, 20)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Lime
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(480, 280)
        Me.Panel2.TabIndex = 12
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(480, 280)
        Me.Panel1.TabIndex = 14
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.RichTextBox1)
        Me.Panel4.Controls.Add(Me.Panel3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(480, 280)
        Me.Panel4.TabIndex = 0
        '
        'RichTextBox1
        '
        Me.RichTextBox1.AcceptsTab = True
        Me.RichTextBox1.BulletIndent = 1
        Me.RichTextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox1.Location = New System.Drawing.Point(0, 32)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(480, 248)
        Me.RichTextBox1.TabIndex = 21
        Me.RichTextBox1.Text = ""
        Me.RichTextBox1.WordWrap = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ToolBar1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(480, 32)
        Me.Panel3.TabIndex = 15
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ToolBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbFont, Me.tbbImage, Me.TbbBullet, Me.tbbSep7, Me.tbbCut, Me.tbbCopy, Me.tbbPaste, Me.tbbSep8, Me.tbbIndent, Me.tbbDeIndent, Me.sep5, Me.tbbUndo, Me.tbbRedo, Me.ToolBarButton1, Me.tbbCentre, Me.tbbLeftJustify, Me.tbbRightJustify, Me.ToolBarButton2, Me.tbbWordWrap})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(20, 20)
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(480, 34)
        Me.ToolBar1.TabIndex = 12
        '
        'tbbFont
        '
        Me.tbbFont.ImageIndex = 17
        '
        'tbbImage
        '
        Me.tbbImage.ImageIndex = 16
        '
        'TbbBullet
        '
        Me.TbbBullet.ImageIndex = 4
        '
        'tbbSep7
        '
        Me.tbbSep7.ImageIndex = 14
        Me.tbbSep7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbCut
        '
        Me.tbbCut.ImageIndex = 11
        '
        'tbbCopy
        '
        Me.tbbCopy.ImageIndex = 12
        '
        'tbbPaste
        '
        Me.tbbPaste.ImageIndex = 13
        '
        'tbbSep8
        '
        Me.tbbSep8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbIndent
        '
        Me.tbbIndent.ImageIndex = 9
        '
        'tbbDeIndent
        '
        Me.tbbDeIndent.ImageIndex = 10
        '
        'sep5
        '
        Me.sep5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbUndo
        '
        Me.tbbUndo.ImageIndex = 14
        '
        'tbbRedo
        '
        Me.tbbRedo.ImageIndex = 15
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbCentre
        '
        Me.tbbCentre.ImageIndex = 5
        '
        'tbbLeftJustify
        '
        Me.tbbLeftJustify.ImageIndex = 6
        '
        'tbbRightJustify
        '
        Me.tbbRightJustify.ImageIndex = 8
        '
        'tbbWordWrap
        '
        Me.tbbWordWrap.ImageIndex = 18
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ucRTFEditor
        '
        Me.Controls.Add(Me.Panel2)
        Me.Name = "ucRTFEditor"
        Me.Size = New System.Drawing.Size(480, 280)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
