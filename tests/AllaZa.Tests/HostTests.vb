Imports System.IO
Imports System.Linq
Imports AllaZa
Imports Microsoft.Office.Core

''' <summary>
''' Loads the add-in into DteHost and checks what it adds to the host, what it removes on
''' disconnect, what its commands open, and how it rewrites AssemblyInfo.vb version attributes when
''' a build runs. Solution writes a throw-away solution folder whose projects each hold one
''' AssemblyInfo.vb. LoadAddIn connects the host to that folder, Build raises the build, and
''' AssemblyInfo reads the file back. Versioning options live in the per-user settings under
''' AllaZa\Versioning and persist between tests, so tests that need them write them before building.
''' </summary>
Public Class HostTests
    ''' <summary>
    ''' Captions come back in the order the collection holds them, so the assertions also check menu
    ''' order.
    ''' </summary>
    Private Shared Function Captions(ByVal controls As CommandBarControls) As String()
        Return controls.Items.Select(Function(c) c.Caption).ToArray()
    End Function

    ''' <summary>
    ''' The add-in's popup is reached through MenuBar, then Tools, then its own caption. After
    ''' Disconnect this lookup no longer finds the popup, so tests keep the control from before.
    ''' </summary>
    Private Shared Function AddInPopup(ByVal host As DteHost) As CommandBarControl
        Return host.Bars("MenuBar").Controls("Tools").Controls("CodeManager Tools")
    End Function

    ' Loading the add-in creates the output pane, the tool window with the code library, the
    ' toolbar and the Tools popup.
    <Fact>
    Public Sub LoadingTheAddIn()
        Dim host As DteHost = LoadAddIn()
        Assert.Contains("Initialised CodeManager Addin successfully", host.WindowList.OutputPane("CodeManager").Text.ToString())
        Dim window As WindowHost = host.WindowList.ToolWindows.Single()
        Assert.True(window.Visible)
        ' The tool window's hosted object holds the code library as its first child control.
        Assert.IsType(Of ucCodeLibrary)(CType(window.Object, Control).Controls(0))
        Assert.Equal(New String() {"Code Manager", "Options"}, Captions(host.Bars("CodeManager Tools").Controls))
        Assert.Equal(New String() {"&Code Manager", "Options", "Help"}, Captions(AddInPopup(host).Controls))
        host.Disconnect()
    End Sub

    ' Unloading removes the menu items, the popup and the toolbar, and hides the tool window; a
    ' later build no longer reaches the add-in.
    <Fact>
    Public Sub UnloadingTheAddIn()
        Dim folder As String = Solution("1.0.41.0")
        Dim host As DteHost = LoadAddIn(folder)
        ' Taken before Disconnect, because afterwards the popup is gone from Tools and could not
        ' be looked up to check that it was emptied.
        Dim popup As CommandBarControl = AddInPopup(host)
        host.Disconnect()
        Assert.Empty(popup.Controls.Items)
        Assert.Empty(host.Bars("MenuBar").Controls("Tools").Controls.Items)
        Assert.Null(host.Bars("CodeManager Tools"))
        Assert.False(host.WindowList.ToolWindows.Single().Visible)
        host.Build("Release")
        Assert.Contains("AssemblyVersion(""1.0.41.0"")", AssemblyInfo(folder, 0))
    End Sub

    ' Menu and toolbar commands: Code Manager shows the tool window again, closed while its tree has
    ' the focus, Options opens frmOptions, Help frmAbout.
    <Fact>
    Public Sub MenuAndToolbarCommands()
        Dim host As DteHost = LoadAddIn()
        Dim window As WindowHost = host.WindowList.ToolWindows.Single()
        Dim tree As TreeView = Find(Of TreeView)(OpenLibrary(host), "tvMain")
        ' The tree holds the focus while the window is hidden, which is the case the Code Manager
        ' command must recover from.
        Assert.True(tree.Focus())
        window.Visible = False
        host.Bars("CodeManager Tools").Controls("Code Manager").Execute()
        Assert.True(window.Visible)
        Assert.True(tree.Visible)

        Dim optionsShown As Boolean
        ' Set before Execute because frmOptions is shown modally, and Execute only returns once
        ' the form closes.
        WhenShown(Of frmOptions)(Sub(f)
                                     optionsShown = True
                                     f.Close()
                                 End Sub)
        AddInPopup(host).Controls("Options").Execute()
        Assert.True(optionsShown)

        AddInPopup(host).Controls("Help").Execute()
        ' Help shows frmAbout modeless, so Execute returns and the form is then found among the
        ' open forms.
        Dim about As frmAbout = Application.OpenForms.OfType(Of frmAbout)().Single()
        Assert.False(about.Modal)
        Assert.StartsWith("CodeManager", about.Controls.OfType(Of Label)().Single().Text)
        about.Close()
        host.MainWindow.Close()
    End Sub

    Private Shared Function Solution(ByVal ParamArray versions As String()) As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        For i As Integer = 0 To versions.Length - 1
            Dim project As String = Path.Combine(folder, "Project" & i)
            Directory.CreateDirectory(project)
            File.WriteAllText(Path.Combine(project, "Project" & i & ".vbproj"), "<Project />")
            File.WriteAllText(Path.Combine(project, "AssemblyInfo.vb"), "<Assembly: AssemblyVersion(""" & versions(i) & """)>" & vbCrLf)
        Next
        Return folder
    End Function

    Private Shared Function AssemblyInfo(ByVal folder As String, ByVal project As Integer) As String
        Return File.ReadAllText(Path.Combine(folder, "Project" & project, "AssemblyInfo.vb"))
    End Function

    ' Build-number versioning: a Release build raises the build number and sets the revision to
    ' ddMM; a "*" build field becomes 0.0.
    <Fact>
    Public Sub ReleaseBuildRaisesTheBuildNumber()
        SaveSetting("AllaZa", "Versioning", "Enabled", "True")
        ' BuildOption 0 is the Release Only choice, as BuildsVersioningLeavesAlone shows by
        ' skipping a Debug build under it.
        SaveSetting("AllaZa", "Versioning", "BuildOption", "0")
        Dim folder As String = Solution("1.0.41.0", "1.0.*")
        Dim host As DteHost = LoadAddIn(folder)
        host.Build("Release")
        ' Build 41 becomes 42, and the revision is the current day and month as four digits in
        ' ddMM form.
        Assert.Contains("AssemblyVersion(""1.0.42." & Format(Now, "ddMM") & """)", AssemblyInfo(folder, 0))
        ' A wildcard build field cannot be raised, so 1.0.* is written out as 1.0.0.0.
        Assert.Contains("AssemblyVersion(""1.0.0.0"")", AssemblyInfo(folder, 1))
        Assert.Contains("Updated version information successfully.", host.WindowList.OutputPane("CodeManager").Text.ToString())
        host.Disconnect()
    End Sub

    ' Versioning switched off, or a Debug build under "Release Only", leaves the file as it was.
    <Fact>
    Public Sub BuildsVersioningLeavesAlone()
        Dim folder As String = Solution("1.0.41.0")
        Dim host As DteHost = LoadAddIn(folder)
        ' Settings are changed after the host is connected, so the add-in must read them when each
        ' build starts rather than at load.
        SaveSetting("AllaZa", "Versioning", "Enabled", "False")
        host.Build("Release")
        SaveSetting("AllaZa", "Versioning", "Enabled", "True")
        SaveSetting("AllaZa", "Versioning", "BuildOption", "0")
        ' A Debug build with BuildOption 0 is the Release Only case, so it is skipped.
        host.Build("Debug")
        Assert.Contains("AssemblyVersion(""1.0.41.0"")", AssemblyInfo(folder, 0))
        Dim pane As String = host.WindowList.OutputPane("CodeManager").Text.ToString()
        Assert.Contains("Versioning: Disabled in options", pane)
        Assert.Contains("Version update skipped for this configuration.", pane)
        host.Disconnect()
    End Sub

    ' The command browser lists the host's commands and bars, finds a command and shows its
    ' information; Find Next climbs out of a menu's last item to the next bar.
    <Fact>
    Public Sub CommandBrowser()
        Dim host As DteHost = LoadAddIn()
        Dim browser As New CmdBrowserFrm(host.Dte)
        browser.Show()
        Dim tree As TreeView = Find(Of TreeView)(browser, "infoTreeView")
        ' Root node 0 lists commands and root node 1 lists command bars.
        Assert.Contains("Build.BuildRelease", tree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Dim menuBar As TreeNode = tree.Nodes(1).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "MenuBar")
        Assert.Contains("&Tools", menuBar.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))

        Find(Of TextBox)(browser, "searchTextBox").Text = "BuildRelease"
        Find(Of Button)(browser, "searchButton").PerformClick()
        Assert.Equal("Build.BuildRelease", tree.SelectedNode.Text)
        Dim info As String = Nothing
        ' Registered before the click because the information form is modal.
        WhenShown(Of CommandInformationFrm)(Sub(f)
                                                info = f.Controls.OfType(Of TextBox)().Single().Text
                                                f.Close()
                                            End Sub)
        Find(Of Button)(browser, "informationButton").PerformClick()
        Assert.Contains("Name: Build.BuildRelease", info)
        Assert.Contains("GUID: " & CommandsHost.CommandSet, info)

        ' One answer covers the single message box expected, the one Find Next shows when no match
        ' is left.
        Dim said As New List(Of String)
        AnswerMessageBox("OK", said)
        Find(Of TextBox)(browser, "searchTextBox").Text = "Code Manager"
        Find(Of Button)(browser, "searchButton").PerformClick()
        ' The first match is the Code Manager item in the add-in popup. Its parents are the popup,
        ' then Tools, then MenuBar.
        Assert.Equal("MenuBar", tree.SelectedNode.Parent.Parent.Parent.Text)
        ' Find Next from the popup's last item climbs to the next bar, the CodeManager Tools
        ' toolbar under the Tool Bars node.
        Find(Of Button)(browser, "searchButton").PerformClick()
        Assert.Equal("CodeManager Tools", tree.SelectedNode.Parent.Text)
        Assert.Equal("Tool Bars", tree.SelectedNode.Parent.Parent.Text)
        ' The third search finds no further match and reports Search Complete.
        Find(Of Button)(browser, "searchButton").PerformClick()
        Assert.Equal(New String() {"Search Complete"}, said.ToArray())
        browser.Close()
        host.Disconnect()
    End Sub
End Class
