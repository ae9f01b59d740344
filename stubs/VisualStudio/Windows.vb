' Visual Studio stand-in: the Windows collection, tool windows and the Output window with its panes.
Imports EnvDTE

Public Class WindowsHost
    Private ReadOnly host As DteHost
    Public ReadOnly Output As WindowHost
    Public ReadOnly OutputPanes As New OutputPanesHost
    Public ReadOnly ToolWindows As New List(Of WindowHost)

    Public Sub New(ByVal host As DteHost)
        Me.host = host
        Output = New WindowHost(host, "Output", Adapter.Wrap(Of OutputWindow)(New OutputWindowHost(OutputPanes)))
    End Sub

    Public Function Item(ByVal index As Object) As WindowHost
        ' Only the Output window kind resolves here and any other index throws, whereas Visual
        ' Studio's Windows.Item also finds its other windows.
        If String.Equals(CStr(index), Constants.vsWindowKindOutput, StringComparison.OrdinalIgnoreCase) Then Return Output
        Throw New ArgumentException("There is no window " & CStr(index) & ".")
    End Function

    ''' <summary>Creates the control by its ProgId inside a new tool window, handed back through DocObj.</summary>
    Public Function CreateToolWindow(ByVal addInInst As Object, ByVal progID As String, ByVal caption As String, ByVal guidPosition As String, ByRef docObj As Object) As WindowHost
        ' The add-in instance and position GUID are ignored in this stub, unlike Visual Studio,
        ' which places the window by that GUID; here the object is created from its ProgId with
        ' CreateObject and the window is added to the host form.
        docObj = CreateObject(progID)
        Dim window As New WindowHost(host, caption, docObj)
        ToolWindows.Add(window)
        host.MainWindow.AddToolWindow(window)
        Return window
    End Function

    ''' <summary>The named Output pane, created when missing.</summary>
    Public Function OutputPane(ByVal name As String) As OutputPaneHost
        Dim found As OutputPaneHost = OutputPanes.Items.Find(Function(p) p.Name = name)
        Return If(found, OutputPanes.Add(name))
    End Function
End Class

Public Class WindowHost
    Private ReadOnly host As DteHost
    Public ReadOnly Caption As String
    Public ReadOnly [Object] As Object
    Private pVisible As Boolean

    Public Sub New(ByVal host As DteHost, ByVal caption As String, ByVal content As Object)
        Me.host = host
        Me.Caption = caption
        Me.Object = content
    End Sub

    Public Property Visible() As Boolean
        Get
            Return pVisible
        End Get
        Set(ByVal value As Boolean)
            pVisible = value
            host.MainWindow.ShowToolWindow(Me, value)
        End Set
    End Property

    Public Sub Activate()
        Visible = True
    End Sub
End Class

Public Class OutputWindowHost
    Public ReadOnly OutputWindowPanes As OutputPanesHost

    Public Sub New(ByVal panes As OutputPanesHost)
        OutputWindowPanes = panes
    End Sub
End Class

Public Class OutputPanesHost
    Implements IEnumerable
    Public ReadOnly Items As New List(Of OutputPaneHost)
    ' Raised when a pane is added or written to.
    Public Event Changed(ByVal pane As OutputPaneHost)

    Public Function Add(ByVal name As String) As OutputPaneHost
        Dim pane As New OutputPaneHost(Me, name)
        Items.Add(pane)
        RaiseEvent Changed(pane)
        Return pane
    End Function

    Public Sub OnChanged(ByVal pane As OutputPaneHost)
        RaiseEvent Changed(pane)
    End Sub

    Public Function Item(ByVal index As Object) As OutputPaneHost
        If TypeOf index Is String Then Return Items.Find(Function(p) p.Name = CStr(index))
        Return Items(CInt(index) - 1)
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Items.Select(Function(p) Adapter.Wrap(Of OutputWindowPane)(p)).ToList().GetEnumerator()
    End Function
End Class

Public Class OutputPaneHost
    Private ReadOnly panes As OutputPanesHost
    Public ReadOnly Name As String
    Public ReadOnly Text As New Text.StringBuilder

    Public Sub New(ByVal panes As OutputPanesHost, ByVal name As String)
        Me.panes = panes
        Me.Name = name
    End Sub

    Public Sub OutputString(ByVal value As String)
        Text.Append(value)
        panes.OnChanged(Me)
    End Sub
End Class
