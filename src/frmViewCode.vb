' Shows one stored code entry and lets the user copy it to the clipboard or insert it into the
' editor's active document. Assigning CodeEntryID runs proc_SelectCodeEntry and fills the
' description, author, date, type, code text and caption from the first row returned. Nothing can
' be inserted unless ApplicationObject has been set before Insert is clicked. After the form
' closes, InsertSuccess tells the caller whether the code went in.
Option Strict Off
Option Explicit On 
Imports System
Imports Microsoft.VisualBasic
Public Class frmViewCode

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#Region " Properties "

  Private pApplicationObject As EnvDTE.DTE
  Public Property ApplicationObject() As EnvDTE.DTE
    Get       'get
      Return pApplicationObject
    End Get   'get
    Set(ByVal Value As EnvDTE.DTE)
      pApplicationObject = Value
    End Set   'set
  End Property   'ApplicationObject

  ''' <summary>
  ''' Only the setter does any work: assigning an ID loads that entry into the form.
  ''' </summary>
  Public Property CodeEntryID() As Integer
    Get       'get
    End Get   'get
    Set(ByVal Value As Integer)   'set
      InitialiseCodeDetails(Value)
    End Set   'set
  End Property   'CodeEntryID

  Private pInsertSuccess As Boolean
  Public Property InsertSuccess() As Boolean
    Get       'get
      Return pInsertSuccess
    End Get   'get
    Set(ByVal Value As Boolean)   'set
      pInsertSuccess = Value
    End Set   'set
  End Property   'InsertSuccess

#End Region

#Region " Form Methods "

  Private Sub InitialiseCodeDetails(ByVal CodeEntryID As Integer)
    Dim drCode As SqlClient.SqlDataReader

    ' Each load resets the insert mode to index 0, which is insert at cursor.
    cbInsertAs.SelectedIndex = 0

    Try
      With New AllaZa.Data.StoredProcedure.clsDBTierStoredProc
        .ClearParameters()
        .AddParameter("@CodeEntryID", CodeEntryID, ParameterDirection.Input)
        drCode = .GetDataReader("proc_SelectCodeEntry")

        ' After a database error the controls keep their earlier contents, and the Finally block
        ' still closes any reader that was returned.
        If .HasError Then
          Exit Try
        End If

        ' Only the first row is used; if no row matches, the fields stay unchanged.
        If drCode.Read Then
          rtfDesc.Rtf = drCode.Item("LongDesc")
          lblAddedBy.Text = drCode.Item("firstname") & " " & drCode.Item("lastname")
          lblDateAdded.Text = drCode.Item("DateAdded")
          lblCodeEntryType.Text = drCode.Item("CodeEntryDescription")
          rtxtCode.Text = drCode.Item("CodeText")
          Me.Text = "Viewing Code : " & drCode.Item("ShortDesc")
        End If
      End With
    Catch
    Finally
      If Not drCode Is Nothing Then
        drCode.Close()
      End If
    End Try
  End Sub

#End Region

#Region " Form Control Events "

  Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.Close()
  End Sub

  Private Sub btnClose_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
    Me.Close()
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

  End Sub

  Private Sub btnInsert_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInsert.Click
    ' This is cleared first, so a click that inserts nothing reports False.
    pInsertSuccess = False

    ' With no document open in the editor nothing is inserted.
    If Not pApplicationObject Is Nothing AndAlso Not ApplicationObject.ActiveDocument Is Nothing Then
      ' Any index other than 0 appends the code near the end of the document instead.
      If cbInsertAs.SelectedIndex = 0 Then 'insert at cursor
        Dim oSelection As EnvDTE.TextSelection

        oSelection = TryCast(ApplicationObject.ActiveDocument.Selection, EnvDTE.TextSelection)
        If Not oSelection Is Nothing Then
          ' Collapsing to the end leaves the cursor after the inserted text.
          oSelection.Insert(rtxtCode.Text, EnvDTE.vsInsertFlags.vsInsertFlagsCollapseToEnd)
          pInsertSuccess = True
        End If
      Else  'add to end of module
        Dim oDocument As EnvDTE.TextDocument
        Dim oEditPoint As EnvDTE.EditPoint
        Dim oUtilities As Utilities

        oDocument = TryCast(ApplicationObject.ActiveDocument.Object(""), EnvDTE.TextDocument)
        If Not oDocument Is Nothing Then
          oEditPoint = oDocument.EndPoint.CreateEditPoint()

          oUtilities = New Utilities(ApplicationObject)
          'adjust for blank line or line containing "End Module"
          oEditPoint.LineUp(1)
          oEditPoint.Insert(rtxtCode.Text)
          pInsertSuccess = True
        End If
      End If
    End If

    ' The form closes whether or not anything was inserted, and the caller then checks
    ' InsertSuccess.
    Me.Close()
  End Sub

  Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    ' Everything is selected first so that Copy puts the whole code text on the clipboard.
    rtxtCode.SelectAll()
    rtxtCode.Copy()
  End Sub

#End Region

End Class
