''' <summary>
''' Dialog for adding or editing a code library entry. The caller sets the properties and
''' SetForUpdate, shows the form, then reads CodeSaved or CodeUpdated, and CodeEntryID after an add.
''' </summary>
Public Class frmAddCodeEntry

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    '********************************************************************************
    ' Class:    frmAddCodeEntry
    '
    ' Descrip:  This class allows a user to add a piece of code to the code database
    '           by clicking the save code button.
    '
    '********************************************************************************

#Region "Properties"

    '-- Gets or sets the RtfText
    Public Property CodeDescription() As String
        Get
            ' The description is stored as RTF markup, not plain text.
            Return UcRTFEditor1.RTFText
        End Get
        Set(ByVal Value As String)
            UcRTFEditor1.RTFText = Value
        End Set
    End Property

    '-- True if we are in update mode
    Public Property UpdateOnSave() As Boolean
        Get
            UpdateOnSave = pUpdateOnSave
        End Get
        Set(ByVal Value As Boolean)
            pUpdateOnSave = Value
        End Set
    End Property
    Private pUpdateOnSave As Boolean

    '-- Gets or sets whether or not the SP was successful
    Public Property CodeUpdated() As Boolean
        Get
            CodeUpdated = pCodeUpdated
        End Get
        Set(ByVal Value As Boolean)
            pCodeUpdated = Value
        End Set
    End Property
    Private pCodeUpdated As Boolean

    '-- Gets or sets whether or not the sp was successful
    Public Property CodeSaved() As Boolean
        Get
            CodeSaved = pCodeSaved
        End Get
        Set(ByVal Value As Boolean)
            pCodeSaved = Value
        End Set
    End Property
    Private pCodeSaved As Boolean

    '-- Gets or sets the category of this code entry
    Public Property CategoryName() As String
        Get
            CategoryName = lblCategory.Text
        End Get
        Set(ByVal Value As String)
            lblCategory.Text = Value
        End Set
    End Property

    '-- Gets or sets the caption to be used
    Public Property CodeCaption() As String
        Get
            CodeCaption = txtCaption.Text
        End Get
        Set(ByVal Value As String)
            txtCaption.Text = Value
        End Set
    End Property

    '-- Gets or sets the code text to save in the database
    Public Property CodeText() As String
        Get
            ' This returns the value last assigned, not what is now in txtPasteCode. Saving reads
            ' the textbox through GetCodeToSave instead.
            CodeText = pCodeText
        End Get
        Set(ByVal Value As String)
            pCodeText = Value
            txtPasteCode.Text = Value
        End Set
    End Property
    Private pCodeText As String

    '-- Gets or sets the User Name
    Public Property UserName() As String
        Get
            UserName = lblUserName.Text
        End Get
        Set(ByVal Value As String)
            lblUserName.Text = Value
        End Set
    End Property

    '-- Gets or sets the User ID
    Public Property UserID() As String
        Get
            UserID = pUserID
        End Get
        Set(ByVal Value As String)
            pUserID = Value
        End Set
    End Property
    Private pUserID As String

    '-- Gets or sets the code entry id
    Public Property CodeEntryID() As Integer
        Get
            CodeEntryID = pCodeEntryID
        End Get
        Set(ByVal Value As Integer)
            pCodeEntryID = Value
        End Set
    End Property
    Private pCodeEntryID As Integer

    '-- get or sets the code type id
    Public Property CodeTypeID() As Integer
        Get
            ' This returns the live combo index, not pCodeTypeID, so it is -1 when nothing is
            ' selected.
            CodeTypeID = cbType.SelectedIndex
        End Get
        Set(ByVal Value As Integer)
            pCodeTypeID = Value
            ' Valid values are -1 to 8 for the nine items. Anything else makes the ComboBox throw
            ' ArgumentOutOfRangeException.
            cbType.SelectedIndex = Value
        End Set
    End Property
    Private pCodeTypeID As Integer

    '-- gets or sets the application object from addin
    Property ApplicationObject() As EnvDTE.DTE
        Get
            ' The value given to the setter is discarded, and the getter always reads
            ' clsSharedTest.ApplicationObject.
            ApplicationObject = clsSharedTest.ApplicationObject
        End Get
        Set(ByVal Value As EnvDTE.DTE)
        End Set
    End Property

#End Region

#Region "Save Button"

    '********************************************************************************
    ' Procedure:    btnOK_Click
    '
    ' Descrip:      Either saves or updates a code entry in the tblCodeEntry table
    '               depending on the UpdateOnSave property
    '               
    ' Called By:    frmAddCodeEntry_Closing, once the checks there have passed
    ' Calls:        SaveCode
    '               UpdateCode
    ' Parameters:   sender
    '               e
    '
    '********************************************************************************
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' btnOK has DialogResult OK, so pressing it closes the form; the save or update runs from
        ' frmAddCodeEntry_Closing only after its checks, so a refused entry is never stored.
        If Not UpdateOnSave Then
            '-- Save this code
            SaveCode()
        Else
            '-- Update this code
            UpdateCode()
        End If

    End Sub

    '********************************************************************************
    ' Procedure:    SaveCode
    '
    ' Descrip:      Saves a code entry to the tblCodeEntry table
    '               
    ' Called By:    btnOK_click
    ' Calls:
    ' Parameters:
    '
    '********************************************************************************
    Private Sub SaveCode()

        Dim sp As Data.StoredProcedure.clsDBTierStoredProc
        Dim output As Integer

        Try

            sp = New Data.StoredProcedure.clsDBTierStoredProc
            With sp
                .ClearParameters()

                '-- Add parameters
                .AddParameter("@LongDesc", UcRTFEditor1.RTFText, ParameterDirection.Input)
                .AddParameter("@UserID", pUserID, ParameterDirection.Input)
                .AddParameter("@ShortDesc", txtCaption.Text, ParameterDirection.Input)
                ' The stored type ID is the position in cbType, so reordering its items changes
                ' the IDs written. For example, "Code Snippet" is stored as 0 and "Component" as
                ' 8.
                .AddParameter("@EntryTypeID", cbType.SelectedIndex, ParameterDirection.Input)
                .AddParameter("@CodeText", GetCodeToSave, ParameterDirection.Input)

                ' output is still 0 here and only fills the Output direction slot. The new ID
                ' comes back through GetOutputParameterValue.
                .AddParameter("@CodeEntryID", output, ParameterDirection.Output)

                '-- Run sp
                .ExecuteNonQuery("proc_AddCodeEntry")

                '-- Get output 
                pCodeEntryID = .GetOutputParameterValue("@CodeEntryID")

                '-- Check for error
                If .HasError Then
                    CodeSaved = False
                    MessageBox.Show("Error saving code : " & .ErrorMessage)
                Else
                    CodeSaved = True
                End If

            End With


        Catch ex As Exception
            ' An exception leaves CodeSaved False and is shown, as in the HasError branch.
            CodeSaved = False
            MessageBox.Show("Error saving code : " & ex.Message)
        End Try

    End Sub

    '********************************************************************************
    ' Procedure:    UpdateCode
    '
    ' Descrip:      Updates a record to the tblCodeEntry table
    '               
    ' Called By:    btnOK_click
    ' Calls:
    ' Parameters:
    '
    ' Revisions:    10/02/03 - Added @CodeEntryID parameter
    '
    '********************************************************************************
    Private Sub UpdateCode()

        Try

            With New Data.StoredProcedure.clsDBTierStoredProc
                .ClearParameters()

                '-- Add parameters
                .AddParameter("@CodeEntryID", pCodeEntryID, ParameterDirection.Input)
                .AddParameter("@LongDesc", UcRTFEditor1.RTFText, ParameterDirection.Input)
                .AddParameter("@UserID", pUserID, ParameterDirection.Input)
                .AddParameter("@ShortDesc", txtCaption.Text, ParameterDirection.Input)
                .AddParameter("@EntryTypeID", cbType.SelectedIndex, ParameterDirection.Input)
                .AddParameter("@CodeText", GetCodeToSave, ParameterDirection.Input)
                ' Now() is local machine time.
                .AddParameter("@DateAdded", Now(), ParameterDirection.Input)

                '-- Run sp
                .ExecuteNonQuery("proc_UpdateCodeEntry")

                '-- Check for error
                If .HasError Then
                    pCodeUpdated = False
                    MessageBox.Show("Error updating code : " & .ErrorMessage)
                Else
                    pCodeUpdated = True
                End If

            End With


        Catch ex As Exception
            ' An exception leaves pCodeUpdated False and is shown, as in the HasError branch.
            pCodeUpdated = False
            MessageBox.Show("Error updating code : " & ex.Message)
        End Try

    End Sub

    '********************************************************************************
    ' Procedure:    GetCodeToSave
    '
    ' Descrip:      Returns the code from the code textbox in a string
    '
    ' Called By:    SaveCode
    '               UpdateCode
    ' Calls:
    ' Parameters:
    '
    ' Returns:      string
    '********************************************************************************
    Private Function GetCodeToSave() As String
        GetCodeToSave = txtPasteCode.Text
    End Function

#End Region

#Region "Form Loading"

    '********************************************************************************
    ' Procedure:    frmAddCodeEntry_Load
    '
    ' Descrip:      Selects the code type and the default grab mode
    ' Called By:    
    ' Calls:
    ' Parameters:
    ' Revisions:    
    '********************************************************************************
    Private Sub frmAddCodeEntry_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' pCodeTypeID starts at 0, so a new form selects "Code Snippet" unless a negative value
        ' was assigned. This reapplies the value set before the form loaded.
        If pCodeTypeID > -1 Then
            cbType.SelectedIndex = pCodeTypeID
        End If

        '-- Set some defaults
        cbGrab.SelectedIndex = 0

    End Sub

    '********************************************************************************
    ' Procedure:    SetForUpdate
    '
    ' Descrip:      Changes the form for an update from add if true parameter is passed
    ' Called By:
    ' Calls:
    ' Parameters:   UpdateMe        boolean to denote if this is an update event
    ' Revisions:    
    '********************************************************************************
    Public Sub SetForUpdate(ByVal UpdateMe As Boolean)
        'Change the form caption and text.
        If UpdateMe Then
            Me.Text = "Edit Code"
            ' pUpdateOnSave defaults to False, so without this call OK adds a new entry.
            UpdateOnSave = True
        Else
            Me.Text = "Add Code"
            UpdateOnSave = False
        End If
    End Sub

#End Region

#Region "Code Grab"

    '******************************************************************************
    ' procedure:    btnPasteCode_Click_1
    ' Called By:
    ' Calls:
    ' Parameters:   sender
    '               e
    ' Revisions:    
    '******************************************************************************
    Private Sub btnPasteCode_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    '******************************************************************************
    ' procedure:    btngrab_Click
    ' Descrip:      Button to grab the current selection, method or file from the IDE
    ' Called By:
    ' Calls:
    ' Parameters:   sender
    '               e
    ' Revisions:    
    '******************************************************************************
    Private Sub btngrab_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btngrab.Click
        Dim oTextSel As EnvDTE.TextSelection
        Dim oTextDoc As EnvDTE.TextDocument
        Dim sText As String
        Dim oUtils As Utilities

        Try
            If Not ApplicationObject Is Nothing Then

                ' With no grab mode selected (index -1), nothing happens. Each mode replaces the
                ' whole textbox rather than appending.
                If cbGrab.SelectedIndex = 0 Then
                    '-- Grab the current selection in the editor
                    oTextSel = CType(ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)
                    txtPasteCode.Text = oTextSel.Text
                ElseIf cbGrab.SelectedIndex = 1 Then
                    oUtils = New Utilities(ApplicationObject)
                    ' The "Method" text comes from Utilities.GetWholeProc for the active editor.
                    txtPasteCode.Text = oUtils.GetWholeProc()

                ElseIf cbGrab.SelectedIndex = 2 Then
                    oTextSel = CType(ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)
                    ' This changes the user's selection in the editor to the whole document and
                    ' leaves it that way.
                    oTextSel.SelectAll()
                    txtPasteCode.Text = oTextSel.Text
                End If
            End If
        Catch

        End Try
    End Sub

    '******************************************************************************
    ' procedure:    btnPasteCode_Click
    ' Descrip:      Gets code from clipboard and pastes it into textbox
    ' Called By:
    ' Calls:
    ' Parameters:   sender
    '               e
    ' Revisions:    
    '******************************************************************************
    Private Sub btnPasteCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPasteCode.Click
        ' Clipboard text replaces any text selected in the textbox, or is inserted at the caret.
        txtPasteCode.Paste()
    End Sub

    '******************************************************************************
    ' procedure:    Button2_Click_1
    ' Descrip:      Removes all text from codetextbox
    ' Called By:
    ' Calls:
    ' Parameters:   sender
    '               e
    ' Revisions:    
    '******************************************************************************
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Only the textbox is cleared. pCodeText keeps its last value.
        txtPasteCode.Clear()
    End Sub

#End Region

#Region "Paste"

#End Region

#Region "Field Validation"

    '********************************************************************************
    ' Procedure:    txtPasteCode_Validating
    '               
    ' Called By:    
    ' Calls:
    ' Parameters:   sender
    '               e
    '********************************************************************************
    Private Sub txtPasteCode_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtPasteCode.Validating

    End Sub

    '******************************************************************************
    ' procedure:    txtCaption_Validating
    '               
    ' Called By:
    ' Calls:
    ' Parameters:   sender
    '               e
    ' Revisions:    
    '******************************************************************************
    Private Sub txtCaption_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCaption.Validating

    End Sub

    '******************************************************************************
    ' procedure:    UcRTFEditor1_Validating
    '               
    ' Called By:
    ' Calls:
    ' Parameters:   sender
    '               e
    ' Revisions:    
    '******************************************************************************
    Private Sub UcRTFEditor1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles UcRTFEditor1.Validating

    End Sub

    '******************************************************************************
    ' procedure:    frmAddCodeEntry_Closing
    '
    ' Descrip:      Validates our form before we allow it to unload. Ensures we
    '               have some code, a description and a caption
    '
    ' Called By:
    ' Calls:
    ' Parameters:   sender
    '               e
    ' Revisions:    09/24/03 - added code to validate code
    '******************************************************************************
    Private Sub frmAddCodeEntry_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Cancel skips every check. btnCancel also has CausesValidation False, so leaving by
        ' Cancel is never blocked.
        If Not Me.DialogResult = DialogResult.Cancel Then

            '-- Make sure someone didnt just click the button without pasting..
            If txtPasteCode.Text = "" Then
                MsgBox("You must enter some code")
                ' Setting e.Cancel keeps the dialog open so the user can correct the entry. The
                ' checks run in order and report only the first missing field.
                e.Cancel = True

                '-- Make sure we have a valid RTF Entry
            ElseIf UcRTFEditor1.TextEmpty = True Then
                MsgBox("You must enter a description")
                e.Cancel = True

            ElseIf txtCaption.Text = "" Then
                MsgBox("You must enter a caption")
                e.Cancel = True
            ElseIf Me.DialogResult = DialogResult.OK Then
                btnOK_Click(Me, e)
            End If

        End If

    End Sub

#End Region

End Class
