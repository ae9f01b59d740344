' Test helpers: find a form's control by name, answer a modal dialog, and point the add-in at the
' stand-ins (the SQL Server stand-in that tests/run.sh started, the Visual Studio stand-in).
Imports System.Linq
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ui
    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Runs answer on the first shown form of type T, from inside the modal loop that shows it.</summary>
    Public Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim form As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                   If form Is Nothing Then Return
                                   timer.Stop()
                                   answer(form)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Answers the next message box with the button captioned button; its text goes to said.</summary>
    Public Sub AnswerMessageBox(ByVal button As String, Optional ByVal said As List(Of String) = Nothing)
        WhenShown(Of Form)(Sub(box)
                               If box.GetType().Name <> "MessageBoxForm" Then Return
                               If said IsNot Nothing Then said.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                               box.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = button).PerformClick()
                           End Sub)
    End Sub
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
End Module
