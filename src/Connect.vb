' Connects a Visual Studio add-in to the IDE. On startup it authenticates the user, opens an
' output pane, hosts a user control in a tool window, and adds a toolbar and a Tools submenu whose
' clicks open that window, an options dialog or an about form. Build events are hooked so that,
' before each project configuration builds, registry settings decide whether the VersionControl
' object updates build numbers. OnConnection must run first, because the build handler and the
' tool window commands rely on the DTE, output pane, VersionControl and window it stores.
' OnDisconnection deletes the controls and drops the event objects that setup created. The Add*
' helpers pass icons through the clipboard and append temporary controls at the end unless a
' position is given.
Imports System.Runtime.InteropServices
Imports Extensibility
Imports EnvDTE
Imports Microsoft.Office.Core

''' <summary>
''' The fixed Guid and ProgId give the class its COM identity, which the host uses to create it, so
''' changing either breaks an existing registration.
''' </summary>
<GuidAttribute("E234E677-5C28-44D9-9459-67CDD97AC74A"), ProgIdAttribute("AllaZa.Connect")> _
Public Class Connect

    Implements Extensibility.IDTExtensibility2
    Implements IDTCommandTarget

#Region "Variables"
    ''' <summary>
    ''' Raises the per-project build events; set in OnConnection and cleared in OnDisconnection.
    ''' </summary>
    Dim WithEvents buildEvents As EnvDTE.BuildEvents
    ''' <summary>
    ''' Each CommandBarEvents field receives Click for exactly one toolbar button or menu item.
    ''' Holding it in a WithEvents field attaches its Handles routine and keeps the event object
    ''' referenced while the control exists.
    ''' </summary>
    Dim WithEvents commandBarEventsCmdViewCodeLib As EnvDTE.CommandBarEvents
    Dim WithEvents commandBarEventsCmdOptions As EnvDTE.CommandBarEvents
    Dim WithEvents commandBarEventsOptions As EnvDTE.CommandBarEvents
    Dim WithEvents commandBarEventsAbout As EnvDTE.CommandBarEvents
    Dim WithEvents commandBarEventsCodeLib As EnvDTE.CommandBarEvents

    Private applicationObject As DTE
    Private addInInstance As AddIn
    ''' <summary>
    ''' Tool window that hosts the user control; OpenAddInForm shows it again and OnDisconnection
    ''' hides it.
    ''' </summary>
    Private windowToolWindow As EnvDTE.Window
    ''' <summary>
    ''' Host control returned through CreateToolWindow's out argument, used to load the user control
    ''' from this assembly.
    ''' </summary>
    Private objControl As VSUserControlHostLib.IVSUserControlHostCtl
    Dim VersionControl As VersionControl
    Dim OutputWindowPane As OutputWindowPane
    Dim objCommandBarControl As Microsoft.Office.Core.CommandBarControl

    ''' <summary>
    ''' TBar and cmdbarObj end up pointing at the same toolbar; buttons are added through TBar and
    ''' OnDisconnection deletes it through cmdbarObj.
    ''' </summary>
    Dim TBar As Microsoft.Office.Core.CommandBar

    ''' <summary>
    ''' Serves only as an image source: ImageList1 supplies icons 0 and 1, and the form is disposed
    ''' as soon as OnConnection has built the toolbar and menus.
    ''' </summary>
    Private afrmResources As New frmResources


    Dim mnuAbout As Microsoft.Office.Core.CommandBarControl
    Dim mnuOptions As Microsoft.Office.Core.CommandBarControl
    Dim mnuCodeLibrary As Microsoft.Office.Core.CommandBarControl
    Dim mnuAddCodeShortCut As Microsoft.Office.Core.CommandBarControl
    Dim mcbViewCodeLibrary As Microsoft.Office.Core.CommandBarControl
    Dim mcbOptions As Microsoft.Office.Core.CommandBarControl

    ''' <summary>
    ''' Popup under the Tools menu that the three menu items are added to.
    ''' </summary>
    Dim mnuAllaZaPlaceHolder As Microsoft.Office.Core.CommandBarControl

    Private cmdbarObj As Microsoft.Office.Core.CommandBar

    Dim objAddIn As AddIn ' Holds our add-in object reference

#End Region

    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

        'The AddIn is going to go away, but it will not unload until
        'after this method returns. There is sometimes an attempt
        'by VS to save state or ask users for information if it needs
        'to be saved, but that cannot happen after this method has been
        'called, so if an add-in needs a state saved, it is a good idea
        'to do it in the OnDisconnect method which gets called immediately
        'after this method.

    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete


    End Sub

    ''' <summary>
    ''' Undoes what OnConnection built. Each control is checked for Nothing because setup may have
    ''' stopped part way, or never run when authentication failed or the connect mode did not match.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        Try
            ' Dropping the event objects detaches their Handles clauses, so an unloaded add-in gets
            ' no more build or command bar events. OnConnection attaches them again.
            buildEvents = Nothing
            commandBarEventsCmdViewCodeLib = Nothing
            commandBarEventsCmdOptions = Nothing
            commandBarEventsOptions = Nothing
            commandBarEventsAbout = Nothing
            commandBarEventsCodeLib = Nothing

            'Delete any created toolbar buttons
            If Not (mnuAbout Is Nothing) Then
                mnuAbout.Delete()
            End If

            'Delete any created toolbar buttons
            If Not (mnuOptions Is Nothing) Then
                mnuOptions.Delete()
            End If

            'Delete any created toolbar buttons
            If Not (mnuCodeLibrary Is Nothing) Then
                mnuCodeLibrary.Delete()
            End If

            'Delete any created toolbar buttons
            If Not (mcbViewCodeLibrary Is Nothing) Then
                mcbViewCodeLibrary.Delete()
            End If

            'Delete any created toolbar buttons
            If Not (mcbOptions Is Nothing) Then
                mcbOptions.Delete()
            End If

            'Delete any created toolbar buttons
            If Not (mnuAllaZaPlaceHolder Is Nothing) Then
                mnuAllaZaPlaceHolder.Delete()
            End If

            'Remove the AllaZa window from the Visual Studio interface
            If Not (windowToolWindow Is Nothing) Then
                windowToolWindow.Visible = False
            End If


            'Delete any created toolbars
            If Not (cmdbarObj Is Nothing) Then
                cmdbarObj.Delete()
            End If

            ' The pane is cleared last so the Catch below can still report a failure from any
            ' earlier step.
            If Not (OutputWindowPane Is Nothing) Then
                OutputWindowPane = Nothing
            End If

        Catch ex As Exception
            'We tried to delete ... not the end of the world ... there must be something wrong with our buttons.

            OutputWindowPane.OutputString("Error deleting menus : " & ex.Message)
        End Try


    End Sub


    ''' <summary>
    ''' Full setup runs only when the add-in loads at or after IDE startup; in any other connect
    ''' mode only the DTE and add-in references are stored.
    ''' </summary>
    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        Dim objAuth As New clsWinAuthentication

        Dim strToolWindowGuid As String = "{858C3FCD-8B39-4540-A592-F31C1520B174}"

        applicationObject = CType(application, DTE)
        addInInstance = CType(addInInst, AddIn)

        Dim objctlTemp As Object

        ' Because And and Or do not short-circuit, AuthenticateUser runs for every connect mode,
        ' but the body runs only when the mode matches and it returns True.
        If (connectMode = Extensibility.ext_ConnectMode.ext_cm_Startup Or connectMode = Extensibility.ext_ConnectMode.ext_cm_AfterStartup) And objAuth.AuthenticateUser(False) Then

            objAddIn = CType(addInInst, AddIn)


            Try

                Dim objAssembly As Reflection.Assembly

                Dim objEvents As Events

                objEvents = applicationObject.Events

                Dim window As OutputWindow = CType(applicationObject.Windows.Item(EnvDTE.Constants.vsWindowKindOutput).Object, OutputWindow)

                ' Creates a pane named CodeManager; every status and error message from this class
                ' is written there.
                OutputWindowPane = window.OutputWindowPanes.Add("CodeManager")

                buildEvents = objEvents.BuildEvents


                ' VersionControl gets the DTE and pane before any UI is built, so it is ready when
                ' the first build event fires.
                clsSharedTest.ApplicationObject = applicationObject
                VersionControl = New VersionControl
                VersionControl.DTE = applicationObject
                VersionControl.OutputWindowPane = OutputWindowPane


                'Create the VS toolwindow for the addin with a UserControl inside it

                windowToolWindow = applicationObject.Windows.CreateToolWindow(addInInstance, "VSUserControlHost.VSUserControlHostCtl", "FormAddin Tools", strToolWindowGuid, objctlTemp)

                ' CreateToolWindow above hands back the host control through objctlTemp; the
                ' window is shown before the user control is loaded into it.
                windowToolWindow.Visible = True

                objControl = CType(objctlTemp, VSUserControlHostLib.IVSUserControlHostCtl)

                objAssembly = Reflection.Assembly.GetExecutingAssembly()

                ' Loads the AllaZa.ucCodeLibrary type from this assembly's own file, so that class
                ' must live in the same assembly.
                objControl.HostUserControl(objAssembly.Location, "AllaZa.ucCodeLibrary")
                windowToolWindow.Activate()

                ' The toolbar must exist before its buttons are added. The Finally disposes the
                ' resource form only after all icons have been pasted, even if a step throws.
                Try
                    CreateOfficeToolBar()

                    CreateOfficeToolBarButtons()

                    SetupOfficeMenus()

                Finally
                    afrmResources.Dispose()
                End Try

                OutputWindowPane.OutputString("Initialised CodeManager Addin successfully" & vbLf)
            Catch eX As System.Exception
                OutputWindowPane.OutputString("Error initialising CodeManager Addin : " & eX.Message & vbLf)
            Finally

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Commands are driven through CommandBarEvents rather than named commands, so Exec leaves
    ''' handled False.
    ''' </summary>
    Sub Exec(ByVal cmdName As String, ByVal executeOption As EnvDTE.vsCommandExecOption, ByRef varIn As Object, ByRef varOut As Object, ByRef handled As Boolean) Implements EnvDTE.IDTCommandTarget.Exec
        handled = False
        If (executeOption = vsCommandExecOption.vsCommandExecOptionDoDefault) Then
        End If
    End Sub

    ''' <summary>
    ''' Shared target of the toolbar's Code Manager button and the Code Manager menu item; it brings
    ''' back the tool window created in OnConnection.
    ''' </summary>
    Private Function OpenAddInForm() As Boolean


        windowToolWindow.Activate()
        windowToolWindow.Visible = True

        Return True
    End Function
    ''' <summary>
    ''' Modeless, so it returns True as soon as the form is shown.
    ''' </summary>
    Private Function OpenAboutForm() As Boolean

        Dim frmAbout As New frmAbout
        frmAbout.Show()

        Return True
    End Function
    ''' <summary>
    ''' Modal: blocks until the dialog closes, then reports the click as handled.
    ''' </summary>
    Private Function OpenOptionsForm() As Boolean

        Dim frmOptions As New frmOptions

        frmOptions.ShowDialog()

        Return True

    End Function
    ''' <summary>
    ''' Modal like OpenOptionsForm and returns True once the dialog closes.
    ''' </summary>
    Private Function OpenVersionOptionsForm() As Boolean

        Dim frmVersionOptions As New frmVersionOptions

        frmVersionOptions.ShowDialog()

        Return True

    End Function
    ''' <summary>
    ''' Modal; returns True once the wizard dialog closes.
    ''' </summary>
    Private Function OpenDeploymentForm() As Boolean

        Dim frmDeploy As New frmDeploymentWizard

        frmDeploy.ShowDialog()

        Return True

    End Function

    ''' <summary>
    ''' Reports unsupported only when no status text is requested; otherwise statusOption is left as
    ''' passed in.
    ''' </summary>
    Sub QueryStatus(ByVal cmdName As String, ByVal neededText As EnvDTE.vsCommandStatusTextWanted, ByRef statusOption As EnvDTE.vsCommandStatus, ByRef commandText As Object) Implements EnvDTE.IDTCommandTarget.QueryStatus
        If neededText = EnvDTE.vsCommandStatusTextWanted.vsCommandStatusTextWantedNone Then
            statusOption = EnvDTE.vsCommandStatus.vsCommandStatusUnsupported
        End If
    End Sub

    Private Sub AddAddInCmdbar()


    End Sub
    Private Sub buildEvents_OnBuildBegin(ByVal Scope As EnvDTE.vsBuildScope, ByVal Action As EnvDTE.vsBuildAction) Handles buildEvents.OnBuildBegin

        'No custom code is required for OnBuildBegin, see buildEvents_OnBuildProjConfigBegin()

    End Sub
    Private Sub buildEvents_OnBuildDone(ByVal Scope As EnvDTE.vsBuildScope, ByVal Action As EnvDTE.vsBuildAction) Handles buildEvents.OnBuildDone

        'No custom code is required for OnBuildDone, see buildEvents_OnBuildProjConfigDone()

    End Sub

    ''' <summary>
    ''' Runs before each project configuration builds and reads its settings from the VB registry
    ''' area under AllaZa, Versioning.
    ''' </summary>
    Private Sub buildEvents_OnBuildProjConfigBegin(ByVal Project As String, ByVal ProjectConfig As String, ByVal Platform As String, ByVal SolutionConfig As String) Handles buildEvents.OnBuildProjConfigBegin

        Dim intBuildOption As Integer

        ' A missing or non-numeric BuildOption makes CInt throw, so the option falls back to 0.
        Try
            intBuildOption = CInt(GetSetting("AllaZa", "Versioning", "BuildOption", ""))
        Catch ex As System.Exception
            intBuildOption = 0
        End Try


        ' Versioning stays off unless Enabled reads as True; the default string False keeps it off
        ' when the value is absent.
        If CBool(GetSetting("AllaZa", "Versioning", "Enabled", "False")) Then

            ' BuildOption 0 versions Release only, 1 versions both, and 2 versions Debug only. For
            ' example, ProjectConfig Release with option 1 passes because 1 < 2, while Debug with
            ' option 0 fails because 0 is not > 0. The match is a case-sensitive substring test,
            ' so a configuration containing neither word is skipped.
            If ((ProjectConfig.IndexOf("Release") > -1 And intBuildOption < 2) Or (ProjectConfig.IndexOf("Debug") > -1 And intBuildOption > 0)) Then
                VersionControl.BuildNumberAutomation(Project)

            Else
                OutputWindowPane.OutputString("Version update skipped for this configuration." & vbLf)
            End If

        Else
            OutputWindowPane.OutputString("Versioning: Disabled in options " & vbLf)
        End If

    End Sub

    Private Sub buildEvents_OnBuildProjConfigDone(ByVal Project As String, ByVal ProjectConfig As String, ByVal Platform As String, ByVal SolutionConfig As String, ByVal Success As Boolean) Handles buildEvents.OnBuildProjConfigDone

        'No custom code required for OnBuildProjConfigDone.

    End Sub

    ''' <summary>
    ''' Toolbar Code Manager button; the menu item of the same name has its own handler that does
    ''' the same.
    ''' </summary>
    Private Sub commandBarEvents_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles commandBarEventsCmdViewCodeLib.Click

        handled = OpenAddInForm()

    End Sub
    Private Sub commandBarEventsCmdOptions_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles commandBarEventsCmdOptions.Click

        handled = OpenOptionsForm

    End Sub
    Private Sub commandBarEventsAbout_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles commandBarEventsAbout.Click

        handled = OpenAboutForm

    End Sub
    Private Sub commandBarEventsOptions_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles commandBarEventsOptions.Click

        handled = OpenOptionsForm

    End Sub
    Private Sub commandBarEventsCodeLib_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles commandBarEventsCodeLib.Click

        handled = OpenAddInForm

    End Sub


    ''' <summary>
    ''' Docks the bar at the top. If AddOfficeToolBar fails, TBar is Nothing and adding the buttons
    ''' then fails inside that method's own Catch.
    ''' </summary>
    Private Sub CreateOfficeToolBar()

        TBar = AddOfficeToolBar(applicationObject, "CodeManager Tools", False)
        cmdbarObj = TBar
    End Sub
    Private Sub CreateOfficeToolBarButtons()

        'Full Version
        Try
            ' Icon 0 marks Code Manager and icon 1 marks Options, matching the menu items in
            ' SetupOfficeMenus.
            mcbViewCodeLibrary = AddOfficeToolBarButton(applicationObject, TBar, "Code Manager", afrmResources.ImageList1.Images.Item(0))

            commandBarEventsCmdViewCodeLib = applicationObject.Events.CommandBarEvents(mcbViewCodeLibrary)

            mcbOptions = AddOfficeToolBarButton(applicationObject, TBar, "Options", afrmResources.ImageList1.Images.Item(1))
            commandBarEventsCmdOptions = applicationObject.Events.CommandBarEvents(mcbOptions)
        Catch e As Exception
            OutputWindowPane.OutputString(e.Message)
        End Try


    End Sub

    Private Sub SetupOfficeMenus()

        Try
            Dim objTopLevelMenu As Microsoft.Office.Core.CommandBarControl
            ' Finds the built-in Tools menu by caption on the MenuBar command bar; a failure here
            ' skips all menu items and is only written to the pane.
            objTopLevelMenu = CType(applicationObject.CommandBars("MenuBar").Controls("Tools"), Microsoft.Office.Core.CommandBarControl)

            ' Position 1 puts the popup first in Tools, and sep sets BeginGroup on it.
            mnuAllaZaPlaceHolder = AddOfficePopupMenu(applicationObject, objTopLevelMenu, "CodeManager Tools", 1, True)


            mnuCodeLibrary = AddOfficeMenuItem(applicationObject, mnuAllaZaPlaceHolder, "&Code Manager", 0, False, afrmResources.ImageList1.Images.Item(0))
            commandBarEventsCodeLib = applicationObject.Events.CommandBarEvents(mnuCodeLibrary)
            mnuOptions = AddOfficeMenuItem(applicationObject, mnuAllaZaPlaceHolder, "Options", 0, False, afrmResources.ImageList1.Images.Item(1))
            commandBarEventsOptions = applicationObject.Events.CommandBarEvents(mnuOptions)
            ' No bitmap is passed, so AddOfficeMenuItem gives Help a fixed built-in face instead
            ' of pasting an icon.
            mnuAbout = AddOfficeMenuItem(applicationObject, mnuAllaZaPlaceHolder, "Help")
            commandBarEventsAbout = applicationObject.Events.CommandBarEvents(mnuAbout)


        Catch e As Exception
            OutputWindowPane.OutputString(e.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Adds a temporary button to a popup menu. Any icon travels through the clipboard and
    ''' PasteFace, so SetDataObject must come first. With pos 0 and 2 existing items, Before becomes
    ''' 3 and the item is appended. If Add throws, Nothing is returned; if a later step throws, the
    ''' partly set-up item is returned.
    ''' </summary>
    Function AddOfficeMenuItem(ByVal VBE As DTE, ByVal Menu As Microsoft.Office.Core.CommandBarControl, ByVal Caption As String, Optional ByVal pos As Byte = 0, Optional ByVal sep As Boolean = False, Optional ByVal Bitmap As Object = Nothing) As Microsoft.Office.Core.CommandBarControl


        Const conMaxPos As Integer = 32  'Max position allowed by Office Commandbars

        Dim miTemp As Microsoft.Office.Core.CommandBarControl

        Try

            If Not (Bitmap Is Nothing) Then
                System.Windows.Forms.Clipboard.SetDataObject(Bitmap)
            End If

            If (pos = 0) Then
                pos = Menu.Controls.Count + 1
            End If

            ' Temporary controls are not kept in the host's saved command bar layout, so they are
            ' recreated on each connection.
            miTemp = Menu.Controls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlButton, Before:=pos, Temporary:=True)

            miTemp.Caption = Caption
            If sep Then
                miTemp.BeginGroup = True
            End If

            If Not (Bitmap Is Nothing) Then
                miTemp.Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                miTemp.PasteFace()
            Else
                miTemp.faceid = 983

            End If

            Return miTemp
        Catch End_Ex As Exception
            Return miTemp
        End Try

    End Function
    ''' <summary>
    ''' Same pattern as AddOfficeMenuItem, but it creates a popup whose Controls collection later
    ''' receives the menu items, and no icon is set.
    ''' </summary>
    Function AddOfficePopupMenu(ByVal VBE As DTE, ByVal Menu As Microsoft.Office.Core.CommandBarControl, ByVal Caption As String, Optional ByVal pos As Byte = 0, Optional ByVal sep As Boolean = False) As Microsoft.Office.Core.CommandBarControl


        Const conMaxPos As Integer = 32  'Max position allowed by Office Commandbars

        Dim miTemp As Microsoft.Office.Core.CommandBarControl

        Try

            If (pos = 0) Then pos = Menu.Controls.Count + 1

            miTemp = Menu.Controls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlPopup, Before:=pos, Temporary:=True)

            miTemp.Caption = Caption
            If sep Then miTemp.BeginGroup = True
            Return miTemp
        Catch End_Ex As Exception
            Return miTemp
        End Try

    End Function

    ''' <summary>
    ''' Floating False docks the bar at the top, and Temporary True on Add keeps it out of the saved
    ''' layout. On failure Nothing is returned.
    ''' </summary>
    Function AddOfficeToolBar(ByVal VBE As DTE, ByVal Caption As String, Optional ByVal Floating As Boolean = False) As Microsoft.Office.Core.CommandBar

        Dim bPos As Byte
        Dim tbTemp As Microsoft.Office.Core.CommandBar

        Try
            If (Floating) Then
                bPos = MsoBarPosition.msoBarFloating
            Else
                bPos = MsoBarPosition.msoBarTop
            End If

            tbTemp = CType(VBE.CommandBars, Microsoft.Office.Core.CommandBars).Add(Caption, bPos, , True)

            tbTemp.Visible = True


            Return tbTemp

        Catch End_Ex As Exception
            Return tbTemp
        End Try


    End Function

    ''' <summary>
    ''' Needs both a caption and an image. If either is missing, nothing is added and the function
    ''' reaches its end, returning Nothing. Otherwise the image goes to the clipboard and is pasted
    ''' as the button face.
    ''' </summary>
    Function AddOfficeToolBarButton(ByVal VBE As DTE, ByVal ToolBar As Microsoft.Office.Core.CommandBar, ByVal Caption As String, ByVal Bitmap As Image, Optional ByVal pos As Byte = 0, Optional ByVal sep As Boolean = False) As Microsoft.Office.Core.CommandBarControl

        Dim miTemp As Microsoft.Office.Core.CommandBarButton

        Try

            If Caption <> "" And Not Bitmap Is Nothing Then

                System.Windows.Forms.Clipboard.SetDataObject(Bitmap)

                If (pos = 0) Then pos = ToolBar.Controls.Count + 1

                miTemp = CType(ToolBar.Controls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlButton, Before:=pos, Temporary:=True), Microsoft.Office.Core.CommandBarButton)

                miTemp.Caption = Caption
                If sep Then miTemp.BeginGroup = True

                If Caption <> "" Then
                    miTemp.Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                Else
                    miTemp.Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIcon
                End If

                miTemp.PasteFace()


                Return miTemp

            End If
        Catch End_Ex As Exception
            Return miTemp
        End Try


    End Function
    ''' <summary>
    ''' Like AddOfficeToolBarButton, but accepts any object the clipboard can hold as the icon and
    ''' always uses the icon-and-caption style.
    ''' </summary>
    Function AddOfficeToolBarIconAndCaption(ByVal VBE As DTE, ByVal ToolBar As Microsoft.Office.Core.CommandBar, ByVal Caption As String, ByVal Bitmap As Object, Optional ByVal pos As Byte = 0, Optional ByVal sep As Boolean = False) As Microsoft.Office.Core.CommandBarControl

        Dim miTemp As Microsoft.Office.Core.CommandBarControl

        Try
            If Caption <> "" And Not Bitmap Is Nothing Then

                System.Windows.Forms.Clipboard.SetDataObject(Bitmap)

                If (pos = 0) Then pos = ToolBar.Controls.Count + 1

                miTemp = ToolBar.Controls.Add(Type:=Microsoft.Office.Core.MsoControlType.msoControlButton, Before:=pos, Temporary:=True)

                miTemp.Caption = Caption

                If sep Then miTemp.BeginGroup = True

                miTemp.Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                miTemp.PasteFace()

                Return miTemp

            End If

        Catch End_Ex As Exception
            Return miTemp
        End Try

    End Function


End Class
