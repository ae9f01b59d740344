' Visual Studio stand-in: the DTE automation object handed to the add-in, its events and commands,
' and the start and stop of the add-in (created by ProgId, as Visual Studio does).
Imports EnvDTE
Imports Microsoft.Office.Core

Public Class DteHost
    Public ReadOnly Dte As EnvDTE.DTE
    Public ReadOnly Bars As New CommandBars
    Public ReadOnly WindowList As WindowsHost
    Public ReadOnly EventList As New EventsHost
    Public ReadOnly CommandList As New CommandsHost
    Public ReadOnly SolutionFolder As SolutionHost
    Public ReadOnly MainWindow As MainWindow
    ' The open document, Nothing when none is open.
    Public Document As DocumentHost
    Private addIn As Extensibility.IDTExtensibility2
    Private custom As Array = New Object() {}

    Public Sub New(ByVal solutionPath As String)
        Dte = Adapter.Wrap(Of EnvDTE.DTE)(Me)
        If solutionPath IsNot Nothing Then SolutionFolder = New SolutionHost(Me, solutionPath)
        WindowList = New WindowsHost(Me)
        MainWindow = New MainWindow(Me)
    End Sub

    Public ReadOnly Property Events() As EventsHost
        Get
            Return EventList
        End Get
    End Property

    Public ReadOnly Property Windows() As WindowsHost
        Get
            Return WindowList
        End Get
    End Property

    Public ReadOnly Property CommandBars() As Object
        Get
            Return Bars
        End Get
    End Property

    Public ReadOnly Property Commands() As CommandsHost
        Get
            Return CommandList
        End Get
    End Property

    Public ReadOnly Property ActiveDocument() As DocumentHost
        Get
            Return Document
        End Get
    End Property

    Public ReadOnly Property Solution() As SolutionHost
        Get
            Return SolutionFolder
        End Get
    End Property

    ''' <summary>"VBProjects" and "CSharpProjects": the solution's projects of that language.</summary>
    Public Function GetObject(ByVal name As String) As Object
        If SolutionFolder Is Nothing Then Return New List(Of EnvDTE.Project)
        Return SolutionFolder.ProjectsOfKind(If(name = "VBProjects", ".vbproj", If(name = "CSharpProjects", ".csproj", "")))
    End Function

    Public Sub ExecuteCommand(ByVal commandName As String, ByVal commandArgs As String)
        ' commandArgs is ignored, so the named command runs just as it does from its menu, unlike
        ' Visual Studio, which hands the arguments to the command.
        CommandList.Item(commandName, -1).Execute()
    End Sub

    Public Sub OpenDocument(ByVal path As String)
        Document = New DocumentHost(Me, IO.Path.GetFullPath(path))
        MainWindow.ShowDocument(Document)
    End Sub

    ''' <summary>Raises the build events for every project of the solution.</summary>
    Public Sub Build(ByVal configuration As String)
        Dim pane As OutputPaneHost = WindowList.OutputPane("Build")
        Dim projects As List(Of ProjectHost) = If(SolutionFolder Is Nothing, New List(Of ProjectHost), SolutionFolder.Projects.Items)
        EventList.Build.Run(configuration, projects, pane)
    End Sub

    Public Sub Connect()
        addIn = CType(CreateObject("AllaZa.Connect"), Extensibility.IDTExtensibility2)
        ' The add-in gets an AddIn object with no members, so any call on it throws
        ' NotImplementedException. OnStartupComplete also follows OnConnection here even in
        ' ext_cm_AfterStartup mode, where Visual Studio does not call it.
        addIn.OnConnection(Dte, Extensibility.ext_ConnectMode.ext_cm_AfterStartup, Adapter.Wrap(Of EnvDTE.AddIn)(New AddInHost), custom)
        addIn.OnStartupComplete(custom)
    End Sub

    Public Sub Disconnect()
        If addIn Is Nothing Then Return
        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        addIn = Nothing
    End Sub
End Class

''' <summary>The add-in's AddIn object; the add-in only hands it back to CreateToolWindow.</summary>
Public Class AddInHost
End Class

Public Class EventsHost
    Public ReadOnly Build As New BuildEventsHost

    Public ReadOnly Property BuildEvents() As EnvDTE.BuildEvents
        Get
            Return Build
        End Get
    End Property

    Public ReadOnly Property CommandBarEvents(ByVal control As Object) As EnvDTE.CommandBarEvents
        Get
            Return New CommandBarEventsHost(CType(control, CommandBarControl))
        End Get
    End Property
End Class

Public Class BuildEventsHost
    Implements EnvDTE.BuildEvents
    Public Event OnBuildBegin As _dispBuildEvents_OnBuildBeginEventHandler Implements _dispBuildEvents_Event.OnBuildBegin
    Public Event OnBuildDone As _dispBuildEvents_OnBuildDoneEventHandler Implements _dispBuildEvents_Event.OnBuildDone
    Public Event OnBuildProjConfigBegin As _dispBuildEvents_OnBuildProjConfigBeginEventHandler Implements _dispBuildEvents_Event.OnBuildProjConfigBegin
    Public Event OnBuildProjConfigDone As _dispBuildEvents_OnBuildProjConfigDoneEventHandler Implements _dispBuildEvents_Event.OnBuildProjConfigDone

    Public Sub Run(ByVal configuration As String, ByVal projects As List(Of ProjectHost), ByVal pane As OutputPaneHost)
        ' Nothing is compiled: every project is reported as a successful Any CPU build, unlike
        ' Visual Studio, whose events follow a real build.
        RaiseEvent OnBuildBegin(vsBuildScope.vsBuildScopeSolution, vsBuildAction.vsBuildActionBuild)
        For Each project As ProjectHost In projects
            pane.OutputString("------ Build started: Project: " & project.Name & ", Configuration: " & configuration & " Any CPU ------" & vbLf)
            RaiseEvent OnBuildProjConfigBegin(project.UniqueName, configuration, "Any CPU", configuration)
            RaiseEvent OnBuildProjConfigDone(project.UniqueName, configuration, "Any CPU", configuration, True)
        Next
        pane.OutputString("========== Build: " & projects.Count & " succeeded ==========" & vbLf)
        RaiseEvent OnBuildDone(vsBuildScope.vsBuildScopeSolution, vsBuildAction.vsBuildActionBuild)
    End Sub
End Class

''' <summary>Raises Click whenever its command-bar control is clicked.</summary>
Public Class CommandBarEventsHost
    Implements EnvDTE.CommandBarEvents
    Public Event Click As _dispCommandBarControlEvents_ClickEventHandler Implements _dispCommandBarControlEvents_Event.Click

    Public Sub New(ByVal control As CommandBarControl)
        AddHandler control.Click, AddressOf OnControlClick
    End Sub

    Private Sub OnControlClick(ByVal control As CommandBarControl)
        ' Handled and CancelDefault start False and whatever handlers set is dropped, so
        ' cancelling does not stop the command's own Click handler, unlike Office, where
        ' CancelDefault cancels the control's built-in action.
        Dim handled, cancelDefault As Boolean
        RaiseEvent Click(control, handled, cancelDefault)
    End Sub
End Class

''' <summary>The host's own named commands, each behind a menu control.</summary>
Public Class CommandsHost
    Implements IEnumerable
    Public Const CommandSet As String = "{8F1B3A64-2C0E-4B8C-9A3E-6D3C1F0B7A21}"
    Public ReadOnly Items As New List(Of CommandHost)
    Private ReadOnly controls As New Dictionary(Of CommandBarControl, CommandHost)

    ''' <summary>Adds a named command and its control on the given menu.</summary>
    Public Sub Add(ByVal menu As CommandBarControl, ByVal caption As String, ByVal name As String, ByVal binding As String, ByVal action As Action)
        Dim command As New CommandHost With {.Name = name, .Guid = CommandSet, .ID = Items.Count + 1, .Action = action}
        command.Bindings = If(binding = "", New Object() {}, New Object() {"Global::" & binding})
        Items.Add(command)
        Dim control As CommandBarControl = menu.Controls.Add(MsoControlType.msoControlButton)
        control.Caption = caption
        controls(control) = command
        AddHandler control.Click, Sub(c) command.Execute()
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.Select(Function(c) Adapter.Wrap(Of EnvDTE.Command)(c)).ToList().GetEnumerator()
    End Function

    Public Sub CommandInfo(ByVal commandBarControl As Object, ByRef guid As String, ByRef id As Integer)
        Dim command As CommandHost = Nothing
        If Not controls.TryGetValue(CType(commandBarControl, CommandBarControl), command) Then Throw New ArgumentException("The control has no command.")
        guid = command.Guid
        id = command.ID
    End Sub

    ''' <summary>By name, or by command-set GUID and ID when an ID is given.</summary>
    Public Function Item(ByVal index As Object, ByVal id As Integer) As CommandHost
        Dim found As CommandHost = Items.Find(Function(c) If(id = -1, c.Name = CStr(index), c.Guid = CStr(index) AndAlso c.ID = id))
        If found Is Nothing Then Throw New ArgumentException("There is no command " & CStr(index) & ".")
        Return found
    End Function
End Class

Public Class CommandHost
    Public Name As String
    Public Guid As String
    Public ID As Integer
    ''' <summary>
    ''' Bindings is only stored: no key press runs the command, unlike Visual Studio, where bindings
    ''' become keyboard shortcuts.
    ''' </summary>
    Public Bindings As Object
    Public Action As Action

    Public Sub Execute()
        Action()
    End Sub
End Class
