Partial Class frmAddCodeEntry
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents cbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblCategory As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents UcRTFEditor1 As AllaZa.ucRTFEditor
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnPasteCode As System.Windows.Forms.Button
    Friend WithEvents txtPasteCode As System.Windows.Forms.TextBox
    Friend WithEvents btngrab As System.Windows.Forms.Button
    Friend WithEvents cbGrab As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddCodeEntry))
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cbGrab = New System.Windows.Forms.ComboBox
        Me.btngrab = New System.Windows.Forms.Button
        Me.btnPasteCode = New System.Windows.Forms.Button
        Me.txtPasteCode = New System.Windows.Forms.TextBox
        Me.cbType = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblUserName = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblCategory = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.UcRTFEditor1 = New AllaZa.ucRTFEditor
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(368, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.CausesValidation = False
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(448, 8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 350)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(536, 40)
        Me.Panel1.TabIndex = 10
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Help"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(16, 16)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(512, 320)
        Me.TabControl1.TabIndex = 26
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.cbType)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.lblUserName)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.lblCategory)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.txtCaption)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(504, 294)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.cbGrab)
        Me.GroupBox1.Controls.Add(Me.btngrab)
        Me.GroupBox1.Controls.Add(Me.btnPasteCode)
        Me.GroupBox1.Controls.Add(Me.txtPasteCode)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(488, 224)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Enter your code here"
        '
        'Button2
        '
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.ImageList = Me.ImageList1
        Me.Button2.Location = New System.Drawing.Point(296, 192)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 49
        Me.Button2.Text = "Clear"
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(20, 20)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Lime
        '
        'cbGrab
        '
        Me.cbGrab.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGrab.Items.AddRange(New Object() {"Selection", "Method", "File"})
        Me.cbGrab.Location = New System.Drawing.Point(96, 192)
        Me.cbGrab.Name = "cbGrab"
        Me.cbGrab.Size = New System.Drawing.Size(112, 21)
        Me.cbGrab.TabIndex = 48
        '
        'btngrab
        '
        Me.btngrab.CausesValidation = False
        Me.btngrab.Location = New System.Drawing.Point(8, 192)
        Me.btngrab.Name = "btngrab"
        Me.btngrab.Size = New System.Drawing.Size(88, 23)
        Me.btngrab.TabIndex = 47
        Me.btngrab.Text = "Grab Current..."
        '
        'btnPasteCode
        '
        Me.btnPasteCode.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnPasteCode.ImageIndex = 0
        Me.btnPasteCode.ImageList = Me.ImageList1
        Me.btnPasteCode.Location = New System.Drawing.Point(392, 192)
        Me.btnPasteCode.Name = "btnPasteCode"
        Me.btnPasteCode.Size = New System.Drawing.Size(88, 24)
        Me.btnPasteCode.TabIndex = 46
        Me.btnPasteCode.Text = "Paste"
        '
        'txtPasteCode
        '
        Me.txtPasteCode.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtPasteCode.Location = New System.Drawing.Point(8, 18)
        Me.txtPasteCode.Multiline = True
        Me.txtPasteCode.Name = "txtPasteCode"
        Me.txtPasteCode.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtPasteCode.Size = New System.Drawing.Size(472, 166)
        Me.txtPasteCode.TabIndex = 45
        Me.txtPasteCode.Text = ""
        Me.txtPasteCode.WordWrap = False
        '
        'cbType
        '
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.Items.AddRange(New Object() {"Code Snippet", "Class", "Windows Form", "Config File", "HTML", "Text", "User Control", "StyleSheet", "Component"})
        Me.cbType.Location = New System.Drawing.Point(328, 32)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(152, 21)
        Me.cbType.TabIndex = 36
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(288, 36)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 23)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Type"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "User:"
        '
        'lblUserName
        '
        Me.lblUserName.Location = New System.Drawing.Point(112, 8)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.TabIndex = 27
        Me.lblUserName.Text = "lblUserName"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(216, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 23)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Category"
        '
        'lblCategory
        '
        Me.lblCategory.Location = New System.Drawing.Point(272, 8)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(200, 23)
        Me.lblCategory.TabIndex = 29
        Me.lblCategory.Text = "Label4"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Caption"
        '
        'txtCaption
        '
        Me.txtCaption.Location = New System.Drawing.Point(56, 32)
        Me.txtCaption.MaxLength = 50
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(224, 21)
        Me.txtCaption.TabIndex = 30
        Me.txtCaption.Text = ""
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.UcRTFEditor1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(504, 294)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Description"
        '
        'UcRTFEditor1
        '
        Me.UcRTFEditor1.Location = New System.Drawing.Point(8, 8)
        Me.UcRTFEditor1.Name = "UcRTFEditor1"
        Me.UcRTFEditor1.RTFText = "{\rtf1\ansi\ansicpg1252\deff0\deflang2057{\fonttbl{\f0\fnil\fcharset222 Tahoma;}}" & _
        Chr(13) & Chr(10) & "{\*\generator Riched20 5.40.11.2210;}\viewkind4\uc1\pard\f0\fs17\par" & Chr(13) & Chr(10) & "}" & Chr(13) & Chr(10)
        Me.UcRTFEditor1.Size = New System.Drawing.Size(480, 280)
        Me.UcRTFEditor1.TabIndex = 0
        '
        'frmAddCodeEntry
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(536, 390)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmAddCodeEntry"
        Me.Text = "frmAddCodeEntry"
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
