Partial Public Class ucRTFEditor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        LoadFonts()
    End Sub

    Public Function TextEmpty() As Boolean
        ' Counts plain-text characters only, so RTF formatting with no text still reads as empty;
        ' paragraph marks are formatting too (Mono's RichTextBox gives an empty \par one).
        If RichTextBox1.Text.Trim(ControlChars.Cr, ControlChars.Lf).Length = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Property RTFText()
        Get
            Return Me.RichTextBox1.Rtf
        End Get
        Set(ByVal Value)
            Me.RichTextBox1.Rtf = Value
        End Set
    End Property


    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Cases are positions in ToolBar1.Buttons, in the designer's AddRange order. The
        ' separators at 3, 7, 10, 13 and 17 match no case. Adding or reordering buttons shifts
        ' every case.
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0 'Font
                Me.SetFontDialog()
            Case 1 'Insert Image
                Me.InsertImage(e.Button)
            Case 2 'Bullet
                Me.SetBulleted(e.Button)
            Case 4 'Cut
                RichTextBox1.Cut()
            Case 5 'Copy
                RichTextBox1.Copy()
            Case 6 'Paste
                RichTextBox1.Paste()
            Case 8 'Indent
                RichTextBox1.SelectionIndent = RichTextBox1.SelectionIndent + 1
            Case 9 'Deindent
                RichTextBox1.SelectionIndent = RichTextBox1.SelectionIndent - 1
            Case 11 'Undo
                RichTextBox1.Undo()
            Case 12 'Redo
                RichTextBox1.Redo()
            Case 14 'Centre
                RichTextBox1.SelectionAlignment = HorizontalAlignment.Center
            Case 15 'Left Justify
                RichTextBox1.SelectionAlignment = HorizontalAlignment.Left
            Case 16 'Right justify
                RichTextBox1.SelectionAlignment = HorizontalAlignment.Right
            Case 18 'WordWrap
                RichTextBox1.WordWrap = Not RichTextBox1.WordWrap
                If RichTextBox1.WordWrap Then
                    RichTextBox1.ScrollBars = RichTextBoxScrollBars.Vertical
                Else
                    RichTextBox1.ScrollBars = RichTextBoxScrollBars.Both
                End If

                ' The button state is flipped rather than read from WordWrap, so it stays in step
                ' only because Load starts both at True.
                tbbWordWrap.Pushed = Not tbbWordWrap.Pushed
        End Select
    End Sub
    Private Sub RichTextBox1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub LoadFonts()
        'Called by new


    End Sub

    Private Sub SetBulleted(ByRef Button As System.Windows.Forms.ToolBarButton)
        If Not Me.RichTextBox1.Font Is Nothing Then
            Me.RichTextBox1.SelectionBullet = Not Me.RichTextBox1.SelectionBullet
        End If
    End Sub


    Private Sub InsertImage(ByRef Button As System.Windows.Forms.ToolBarButton)
        Dim Fd As New OpenFileDialog
        Fd.Filter = "Image Files(*.BMP)|*.BMP;"
        If Fd.ShowDialog() = DialogResult.OK Then
            Dim image As New Bitmap(Fd.FileName)
            ' The image is inserted through the clipboard, so whatever the user had copied is
            ' replaced.
            Clipboard.SetDataObject(image)
            RichTextBox1.Paste()
        End If
    End Sub


    Private Sub RichTextBox1_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' SelectionFont is Nothing when the selection mixes fonts.
    ''' </summary>
    Private Sub SetFontDialog()
        ' Create an instance of the font dialog box.
        Dim Fd As New FontDialog()

        ' Set the current selection and insertion font into the dialog box.
        Fd.Font = RichTextBox1.SelectionFont

        ' Show the font dialog box.  If the user clicks OK, continue.
        If (Fd.ShowDialog = DialogResult.OK) Then

            ' Set the current selection and insertion font to 
            ' the selected font.
            RichTextBox1.SelectionFont = New Font(Fd.Font, Fd.Font.Style)
        End If
    End Sub

    Private Sub ToolBar1_ButtonClick_1(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)

    End Sub

    ''' <summary>
    ''' Overrides the designer's WordWrap = False, and tbbWordWrap must start pushed to match it.
    ''' </summary>
    Private Sub ucRTFEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RichTextBox1.WordWrap = True
        tbbWordWrap.Pushed = True
    End Sub

    Private Sub RichTextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox1.TextChanged

    End Sub


    Private Sub RichTextBox1_SelectionChanged1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox1.SelectionChanged
        ' Keeps the bullet button in step with the paragraph under the caret, including after
        ' SetBulleted toggles it.
        If Me.RichTextBox1.SelectionBullet Then
            Me.TbbBullet.Pushed = True
        Else
            Me.TbbBullet.Pushed = False
        End If
    End Sub
End Class
