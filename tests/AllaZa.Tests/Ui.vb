' Test helpers: find a form's control by name, answer a modal dialog, drive the code library's tree
' menu, and point the add-in at the stand-ins (the SQL Server stand-in that tests/run.sh started,
' the Visual Studio stand-in).
Imports System.Drawing
Imports System.Linq
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ui
    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs answer on the first shown form of type T that match accepts, from inside the
    ''' modal loop that shows it.</summary>
    Public Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T), Optional ByVal match As Func(Of T, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim form As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso (match Is Nothing OrElse match(f)))
                                   If form Is Nothing Then Return
                                   timer.Stop()
                                   answer(form)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next message box with the button captioned button; its text goes to said.</summary>
    Public Sub AnswerMessageBox(ByVal button As String, Optional ByVal said As List(Of String) = Nothing)
        WhenShown(Of Form)(Sub(box)
                               If said IsNot Nothing Then said.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                               box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                           End Sub, Function(f) f.GetType().Name = "MessageBoxForm")
    End Sub

    ''' <summary>Runs each step on the UI thread, in turn, once no message box is open; a step that
    ''' shows a modal dialog lets the next ones run inside it.</summary>
    Public Sub InSteps(ByVal ParamArray steps As Action())
        Dim queue As New Queue(Of Action)(steps)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   If queue.Count = 0 Then
                                       timer.Stop()
                                   ElseIf Not Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm") Then
                                       queue.Dequeue()()
                                   End If
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Raises a control's event as its own input would, through its On... method.</summary>
    Public Sub Raise(ByVal control As Control, ByVal onMethod As String, ByVal e As EventArgs)
        control.GetType().GetMethod(onMethod, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {e})
    End Sub

    ''' <summary>Right-clicks the tree at node (its empty area for Nothing) and picks caption from the
    ''' context menu that builds.</summary>
    Public Sub ChooseFromMenu(ByVal library As Control, ByVal node As TreeNode, ByVal caption As String)
        Dim tree As TreeView = Find(Of TreeView)(library, "tvMain")
        tree.ExpandAll()
        Dim at As Point = If(node Is Nothing, New Point(5, tree.ClientSize.Height - 5), New Point(node.Bounds.X + 2, node.Bounds.Y + 2))
        Raise(tree, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, at.X, at.Y, 0))
        tree.ContextMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = caption).PerformClick()
    End Sub

    ''' <summary>The tree node with that text, searched depth first.</summary>
    Public Function NodeNamed(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.Text = text Then Return node
            Dim found As TreeNode = NodeNamed(node.Nodes, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
End Module

Public Module StandIn
    Public ReadOnly Property Server() As String
        Get
            Return "127.0.0.1," & Environment.GetEnvironmentVariable("ALLAZA_TEST_DB_PORT")
        End Get
    End Property

    Public Sub UseDatabase()
        SaveSetting("AllaZa", "General", "DBServer", Server)
        SaveSetting("AllaZa", "General", "Database", "AllaZa")
    End Sub

    ''' <summary>A single value read with SQL whose values are passed as parameters @p0, @p1, ...</summary>
    Public Function Scalar(ByVal sql As String, ByVal ParamArray values As Object()) As String
        Dim query As New AllaZa.Data.SqlParameterBased.clsDBSQLParameterBased
        For i As Integer = 0 To values.Length - 1
            query.AddParameter("@p" & i, values(i), ParameterDirection.Input)
        Next
        Return CStr(query.SelectDataTable(sql).Rows(0)(0))
    End Function

    ''' <summary>Gives the Windows-style account running the tests its tbluser row.</summary>
    Public Sub EnsureRegistered()
        UseDatabase()
        Dim auth As New AllaZa.clsWinAuthentication
        If auth.AuthenticateUser(True) Then Return
        Dim sp As New AllaZa.Data.StoredProcedure.clsDBTierStoredProc
        sp.AddParameter("@WinDomain", auth.WinDomain, ParameterDirection.Input)
        sp.AddParameter("@WinUser", auth.WinUser, ParameterDirection.Input)
        sp.AddParameter("@Email", "", ParameterDirection.Input)
        sp.AddParameter("@FirstName", auth.WinUser, ParameterDirection.Input)
        sp.AddParameter("@LastName", "", ParameterDirection.Input)
        sp.AddParameter("@NotifyEmail", 1, ParameterDirection.Input)
        sp.AddParameter("@NotifyNetSend", 1, ParameterDirection.Input)
        sp.AddParameter("@User_id", 0, ParameterDirection.Output)
        sp.ExecuteNonQuery("proc_Inserttbluser")
    End Sub

    ''' <summary>The Visual Studio stand-in with the add-in loaded, as its start does.</summary>
    Public Function LoadAddIn(Optional ByVal solutionFolder As String = Nothing) As DteHost
        EnsureRegistered()
        Dim host As New DteHost(solutionFolder)
        host.Connect()
        Return host
    End Function

    ''' <summary>The host's window shown, so that the code library in its tool window loads.</summary>
    Public Function OpenLibrary(ByVal host As DteHost) As AllaZa.ucCodeLibrary
        host.MainWindow.Show()
        Application.DoEvents()
        Return CType(CType(host.WindowList.ToolWindows(0).Object, Control).Controls(0), AllaZa.ucCodeLibrary)
    End Function
End Module
