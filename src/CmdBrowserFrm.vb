Imports System.Runtime.InteropServices
Imports Office = Microsoft.Office.Core

''' <summary>
''' ComVisible(False) keeps this form out of the COM type library even if the assembly itself is
''' exposed to COM.
''' </summary>
<ComVisible(False)> _
Public Class CmdBrowserFrm

	' The DTE instance
    Private m_dteInstance As EnvDTE.DTE

    '''This is a custom structure to hold the data associated with a CommandBarControl object.
    '''The data is the name of the command (EnvDTE.Command) behind the control.
    Public Structure commandBarControlData
        ''' <summary>
        ''' Stored boxed in TreeNode.Tag and unboxed with DirectCast in informationButton_Click. A
        ''' Tag of Nothing means the command lookup failed for that button.
        ''' </summary>
        Public commandName As String
    End Structure

    ''' <summary>
    ''' dteInstance must not be Nothing. The Load handler and both details paths use it.
    ''' </summary>
    Public Sub New(ByVal dteInstance As EnvDTE.DTE)
        MyBase.New()

        'Save off some important objects
        m_dteInstance = dteInstance

        ' This call Is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Event Handlers "

    ' This traverses a command bar and adds its controls to the tool bars
    ' portion of the tree.
    Private Sub WalkCommandBars(ByVal currNode As TreeNode, _
                     ByVal cmdBar As Office.CommandBar)
        ' Every bar and popup gets its own node under currNode. Buttons become its children, and a
        ' popup's bar nests one level deeper.
        Dim cmdBarNode As TreeNode = currNode.Nodes.Add(cmdBar.Name)


        ' Cycle through the actual controls on the Command Bar
        Dim cmdBarControl As Office.CommandBarControl
        ' Controls that are neither buttons nor popups get no node.
        For Each cmdBarControl In cmdBar.Controls
            ' Check to see if the CommandBarControl is a CommandBarButton
            If cmdBarControl.Type = Office.MsoControlType.msoControlButton Then
                ' The node is added before the lookup, so a button whose command cannot be
                ' resolved still appears, with Tag left Nothing.
                Dim cmdBarButtonNode As TreeNode = cmdBarNode.Nodes.Add(cmdBarControl.Caption)

                ' Stash some useful data off in the node so we can easily create a
                ' command window with information about the command.
                Try
                    Dim cmdName As String
                    Dim cmdID As Integer
                    Dim cmdBarCtrlData As CmdBrowserFrm.commandBarControlData

                    ' Get the name of the command
                    m_dteInstance.Commands.CommandInfo(cmdBarControl, cmdName, cmdID)
                    ' CommandInfo returns the command set GUID and the ID. Together they pick out
                    ' the command whose Name is stored here.
                    cmdBarCtrlData.commandName = m_dteInstance.Commands.Item(cmdName, cmdID).Name

                    ' Tag is set only when both DTE calls succeed.
                    cmdBarButtonNode.Tag = cmdBarCtrlData
                Catch e As Exception
                    'Ignore exceptions here...
                End Try
            ElseIf cmdBarControl.Type = Office.MsoControlType.msoControlPopup Then
                ' Since this is a popup, recurse back into this method to traverse
                ' the new list of controls.
                ' A popup is a CommandBar within a CommandBar. The only real difference
                ' for our purposes here is that instead of a "fixed" location for it,
                ' a popup's location is "relative" to the CommandBar it is contained in.
                Dim cmdBarPopup As Office.CommandBarPopup
                ' An msoControlPopup control is a CommandBarPopup, so this cast holds.
                cmdBarPopup = CType(cmdBarControl, Office.CommandBarPopup)

                ' Recursion depth follows the nesting of submenus.
                WalkCommandBars(cmdBarNode, cmdBarPopup.CommandBar)
            End If
        Next
    End Sub

	Private Sub CmdBrowserFrm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		' Add the two main nodes, they will hold all of the command information
        Dim commandNode As TreeNode = infoTreeView.Nodes.Add("Commands")
        ' "Commands" and "Tool Bars" are matched literally in informationButton_Click. Renaming
        ' either here needs the same change there.
        Dim commandBarNode As TreeNode = infoTreeView.Nodes.Add("Tool Bars")

		' Add each of the Commands, to the Command node.
        Dim cmd As EnvDTE.Command
        For Each cmd In m_dteInstance.Commands
            ' For some reason, the first command has no name, so we will not add 
			' a node for that command, since it's invalid.
            If cmd.Name <> Nothing Then
                ' In VB string comparison Nothing equals "", so both null and empty names are
                ' skipped.
                commandNode.Nodes.Add(cmd.Name)
            End If
        Next

		' Add all of the commandbars
        Dim cmdBar As Office.CommandBar
        For Each cmdBar In m_dteInstance.CommandBars
            ' Each top-level bar becomes a direct child of "Tool Bars".
            WalkCommandBars(commandBarNode, cmdBar)
        Next
	End Sub


    ''' <summary>
    ''' Opens a modal details form for a command node, or for a toolbar button node whose Tag holds
    ''' a command name.
    ''' </summary>
    Private Sub informationButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles informationButton.Click
		' Get the selected node
        Dim selectNode As TreeNode = Me.infoTreeView.SelectedNode

        ' Root nodes have no Parent, so selecting "Commands" or "Tool Bars" itself is rejected
        ' here. This also keeps the loop below from reading Parent of Nothing.
        If selectNode Is Nothing OrElse selectNode.Parent Is Nothing Then
            MsgBox("Cannot get information for the currently selected node", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Command Browser")
            Return
        End If

		' Get the parent of the node we clicked so we can determine whether
		' it is a command, toolbar or menu.
        Dim selectNodeParent As TreeNode = selectNode

        ' Climbs until the node is a direct child of a root, whose Parent then names the branch.
        ' For example, Tool Bars > Menu Bar > File stops at Menu Bar, whose Parent is "Tool Bars".
        Do Until selectNodeParent.Parent.Parent Is Nothing
            selectNodeParent = selectNodeParent.Parent
        Loop

		'  Determine which type of node is selected.
        If selectNodeParent.Parent.Text = "Commands" Then
			' This is most likely a command.

            ' Make a new info form to hold all of our information.
            Dim cmdInfoForm As New CommandInformationFrm(m_dteInstance, infoTreeView.SelectedNode.Text)

            ' Make our window visible.
            cmdInfoForm.ShowDialog(Me)
        ElseIf selectNodeParent.Parent.Text = "Tool Bars" Then
            'This is a toolbar
			' First, we need to make sure that this item even has
            ' some data we care about. Otherwise, we're wasting our time.
            If selectNode.Tag Is Nothing Then
                MsgBox("Cannot get information for the currently selected node", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Command Browser")
			Else
		        ' Get the data we need to show the command.
				' Pull the data out of the node.
                Dim cmdBarCtrlData As CmdBrowserFrm.commandBarControlData = DirectCast(selectNode.Tag, CmdBrowserFrm.commandBarControlData)

                ' Make a new info form to hold all of our information.
                Dim cmdInfoForm As New CommandInformationFrm(m_dteInstance, cmdBarCtrlData.commandName)

                ' ShowDialog blocks until the details form closes.
                cmdInfoForm.ShowDialog(Me)
            End If
        End If

    End Sub

	' Used to find the next node to search.
    Private Function FindNextNode(ByVal searchNode As TreeNode) As TreeNode
		' Keep executing until we find the node to be searched next, this will 
		' search the entire tree.
        Do Until searchNode Is Nothing
            ' One step of a depth-first preorder walk: first child, else next sibling, else the
            ' next sibling of the nearest ancestor that has one. Nothing is returned after the
            ' last node.
            Dim nodeCollect As ICollection = searchNode.Nodes
            If nodeCollect.Count = 0 Then
                ' The selected node has no children, go to the next sibling.
                If searchNode.NextNode Is Nothing Then
                    ' There is no next sibling, go up to the parent node and look
                    ' for its next sibling
                    Dim nextSearchNode As TreeNode = searchNode.Parent.NextNode
                    If nextSearchNode Is Nothing Then
                        'there is no next sibling, go up to the parent node
                        ' and look for its next sibling
                        nextSearchNode = searchNode.Parent
                        If nextSearchNode Is Nothing Then
                            Return Nothing
                        Else
                            ' Climbs until an ancestor has a following sibling. Reaching the top
                            ' level means the walk is done.
                            Do While nextSearchNode.NextNode Is Nothing
                                nextSearchNode = nextSearchNode.Parent
                                If nextSearchNode Is Nothing Then
                                    Return Nothing
                                End If
                            Loop
                            Return nextSearchNode.NextNode
                        End If
                    Else
                        Return nextSearchNode
                    End If
                Else
                    Return searchNode.NextNode
                End If
            Else
                ' Children come before siblings, so the order matches the order of the tree on
                ' screen.
                Return searchNode.Nodes.Item(0)
            End If
        Loop

        Return Nothing
	End Function

	''' <summary>
	''' When this runs, searchNode is already Nothing, so the next click restarts from the first
	''' root node.
	''' </summary>
	Private Sub ItemNotFound()
		'The string was not found
        MsgBox("Search Complete", MsgBoxStyle.OKOnly Or MsgBoxStyle.Information, "Command Browser")
		' Enable the search button again
		searchButton.Enabled = True
        searchButton.Text = "&Search"
	End Sub

    ' The node where the last search stopped
    Private searchNode As TreeNode

    ' When the user clicks the search button
    Private Sub searchButton_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles searchButton.Click
		' Disable the search button so the user does not try to search again while a 
		' search is already in progress
        searchButton.Enabled = False
        searchButton.Text = "Searching..."
        ' With no previous match, the search starts at the first root and tests that node itself.
        ' Otherwise it steps past the previous match first.
        If searchNode Is Nothing Then
            ' This is the first search so initialize everything
            searchNode = infoTreeView.Nodes.Item(0)
        Else
            ' Already searched for at least one node with this criteria, so search for
            ' the next one in the list
            searchNode = FindNextNode(searchNode)
            If searchNode Is Nothing Then
                ItemNotFound()
                Return
            End If
        End If

        While Not searchNode Is Nothing
            ' Check to see if the Node contains the text we want.  We also want
			' to check to see if the text contains the string with the ampersand (&)
			' in there. That is what designates the mnemonic on most of the menu items.
            Dim cleanNodeStr As String = searchNode.Text.Replace("&", "")

            ' IndexOf is case-sensitive, so "file" does not match "File". Stripping ampersands
            ' lets "Save As" match "Save &As". Empty search text matches every node, because
            ' IndexOf("") is 0.
            If (searchNode.Text.IndexOf(searchTextBox.Text) <> -1) Or (cleanNodeStr.IndexOf(searchTextBox.Text) <> -1) Then
                ' Found the next node, display it
                searchNode.Expand()
                ' EnsureVisible expands collapsed ancestors and scrolls. The designer sets
                ' HideSelection False, so the match stays highlighted.
                searchNode.EnsureVisible()
                infoTreeView.SelectedNode = searchNode

                ' searchNode keeps pointing at the match so that Find Next resumes after it.
                Exit While
            End If

            searchNode = FindNextNode(searchNode)

            If searchNode Is Nothing Then
                ItemNotFound()
                Return
            End If

        End While

        ' The item was found
        ' Change the button to allow the user to search for the next
        ' item that contains the key word
		searchButton.Text = "Find &Next"

		' Enable the search button again
        searchButton.Enabled = True

    End Sub

    ' When the user types more text in the search text box, change the search button
    ' text back, so when the user clicks it the search will start again
    ' from the beginning
    Private Sub searchTextBox_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles searchTextBox.TextChanged
        searchButton.Text = "&Search"
        ' Clearing searchNode makes the next click start again from the first root.
        searchNode = Nothing
    End Sub
#End Region
End Class
