' Visual Studio stand-in: the main window. Its menu bar and toolbars are drawn from the CommandBars,
' with the editor, the Output window and the tool windows below them.
Imports Microsoft.Office.Core

Public Class MainWindow
    Inherits Form
    Private ReadOnly host As DteHost
    Public ReadOnly Editor As New TextBox
    Public ReadOnly ToolTabs As New TabControl
    Private ReadOnly menuBar As New MenuStrip
    Private ReadOnly toolbars As New Panel
    Private ReadOnly outputPanes As New ComboBox
    Private ReadOnly outputText As New TextBox
    Private ReadOnly toolPages As New Dictionary(Of WindowHost, TabPage)
    Private closingDown As Boolean

    Public Sub New(ByVal host As DteHost)
        Me.host = host
        Text = "Visual Studio stand-in"
        Size = New Size(1100, 760)
        Editor.Multiline = True
        Editor.ScrollBars = ScrollBars.Both
        Editor.WordWrap = False
        Editor.Dock = DockStyle.Fill
        Editor.Font = New Font(FontFamily.GenericMonospace, 9)
        outputPanes.DropDownStyle = ComboBoxStyle.DropDownList
        outputPanes.Dock = DockStyle.Top
        outputText.Multiline = True
        outputText.ReadOnly = True
        outputText.ScrollBars = ScrollBars.Vertical
        outputText.Dock = DockStyle.Fill
        ToolTabs.Dock = DockStyle.Fill
        toolbars.Dock = DockStyle.Top
        toolbars.AutoSize = True

        Dim main As New SplitContainer With {.Dock = DockStyle.Fill}
        Dim left As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        left.Panel1.Controls.Add(Editor)
        left.Panel2.Controls.Add(outputText)
        left.Panel2.Controls.Add(outputPanes)
        left.Panel2.Controls.Add(New Label With {.Text = "Output", .Dock = DockStyle.Top, .Height = 18})
        main.Panel1.Controls.Add(left)
        main.Panel2.Controls.Add(ToolTabs)
        Controls.Add(main)
        Controls.Add(toolbars)
        Controls.Add(menuBar)
        MainMenuStrip = menuBar
        main.SplitterDistance = 660
        left.SplitterDistance = 430

        Dim bar As CommandBar = host.Bars.Add("MenuBar")
        Dim fileMenu As CommandBarControl = bar.Controls.Add(MsoControlType.msoControlPopup)
        fileMenu.Caption = "&File"
        host.CommandList.Add(fileMenu, "&Open File...", "File.OpenFile", "Ctrl+O", AddressOf OpenFile)
        host.CommandList.Add(fileMenu, "E&xit", "File.Exit", "Alt+F4", AddressOf Close)
        Dim buildMenu As CommandBarControl = bar.Controls.Add(MsoControlType.msoControlPopup)
        buildMenu.Caption = "&Build"
        host.CommandList.Add(buildMenu, "Build &Release", "Build.BuildRelease", "", Sub() host.Build("Release"))
        host.CommandList.Add(buildMenu, "Build &Debug", "Build.BuildDebug", "Ctrl+Shift+B", Sub() host.Build("Debug"))
        bar.Controls.Add(MsoControlType.msoControlPopup).Caption = "&Tools"
        AddHandler ToolTabs.MouseUp, AddressOf ToolTabMouseUp
        AddHandler host.Bars.Changed, AddressOf DrawBars
        AddHandler host.WindowList.OutputPanes.Changed, AddressOf ShowPane
        AddHandler outputPanes.SelectedIndexChanged, Sub() ShowPane(host.WindowList.OutputPanes.Item(CStr(outputPanes.SelectedItem)))
        DrawBars()
    End Sub

    Private Sub DrawBars()
        If closingDown Then Return
        menuBar.Items.Clear()
        For Each control As CommandBarControl In host.Bars("MenuBar").Controls
            menuBar.Items.Add(MenuItemOf(control))
        Next
        toolbars.Controls.Clear()
        For Each bar As CommandBar In host.Bars
            If bar.Name = "MenuBar" OrElse Not bar.Visible Then Continue For
            Dim strip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
            For Each control As CommandBarControl In bar.Controls
                ' Only Face is drawn, so a FaceId alone leaves the button without an icon, unlike
                ' Office, where FaceId picks a built-in image.
                Dim button As New ToolStripButton(control.Caption, control.Face)
                button.DisplayStyle = If(control.Style = MsoButtonStyle.msoButtonIcon, ToolStripItemDisplayStyle.Image, ToolStripItemDisplayStyle.ImageAndText)
                AddHandler button.Click, Sub() control.Execute()
                strip.Items.Add(button)
            Next
            toolbars.Controls.Add(strip)
        Next
    End Sub

    Private Function MenuItemOf(ByVal control As CommandBarControl) As ToolStripMenuItem
        Dim item As New ToolStripMenuItem(control.Caption, control.Face)
        If control.Controls Is Nothing Then
            AddHandler item.Click, Sub() control.Execute()
        Else
            For Each child As CommandBarControl In control.Controls
                If child.BeginGroup AndAlso item.DropDownItems.Count > 0 Then item.DropDownItems.Add(New ToolStripSeparator)
                item.DropDownItems.Add(MenuItemOf(child))
            Next
        End If
        Return item
    End Function

    Private Sub ShowPane(ByVal pane As OutputPaneHost)
        If pane Is Nothing Then Return
        If Not outputPanes.Items.Contains(pane.Name) Then outputPanes.Items.Add(pane.Name)
        If CStr(outputPanes.SelectedItem) <> pane.Name Then outputPanes.SelectedItem = pane.Name
        outputText.Text = pane.Text.ToString().Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        outputText.Select(outputText.TextLength, 0)
        outputText.ScrollToCaret()
    End Sub

    Public Sub AddToolWindow(ByVal window As WindowHost)
        ' A tool window becomes a tab beside the editor rather than a dockable, floatable window
        ' as in Visual Studio.
        Dim page As New TabPage(window.Caption)
        Dim content As Control = CType(window.Object, Control)
        content.Dock = DockStyle.Fill
        page.Controls.Add(content)
        toolPages(window) = page
    End Sub

    Public Sub ShowToolWindow(ByVal window As WindowHost, ByVal visible As Boolean)
        Dim page As TabPage = toolPages(window)
        If visible AndAlso Not ToolTabs.TabPages.Contains(page) Then ToolTabs.TabPages.Add(page)
        ' The editor takes the focus first, or Mono's TabControl enters the tab it no longer has.
        If Not visible Then Editor.Select()
        If Not visible AndAlso ToolTabs.TabPages.Contains(page) Then ToolTabs.TabPages.Remove(page)
        If visible Then ToolTabs.SelectedTab = page
    End Sub

    ''' <summary>A right click on a tool window's tab offers Close, which hides that window.</summary>
    Private Sub ToolTabMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button <> MouseButtons.Right Then Return
        For i As Integer = 0 To ToolTabs.TabCount - 1
            If Not ToolTabs.GetTabRect(i).Contains(e.Location) Then Continue For
            Dim window As WindowHost = toolPages.First(Function(p) p.Value Is ToolTabs.TabPages(i)).Key
            Dim menu As New ContextMenuStrip
            menu.Items.Add("Close", Nothing, Sub() window.Visible = False)
            menu.Show(ToolTabs, e.Location)
        Next
    End Sub

    Public Sub ShowDocument(ByVal document As DocumentHost)
        Text = document.Name & " - Visual Studio stand-in"
    End Sub

    Private Sub OpenFile()
        Using dialog As New OpenFileDialog
            If dialog.ShowDialog(Me) = DialogResult.OK Then host.OpenDocument(dialog.FileName)
        End Using
    End Sub

    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        MyBase.OnFormClosing(e)
        closingDown = True
        host.Disconnect()
    End Sub
End Class
