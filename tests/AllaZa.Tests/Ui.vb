' Test helpers: find a form's control by name, as a user finds it on screen.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ui
    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function
End Module

' Points the add-in's settings at the SQL Server stand-in that tests/run.sh started.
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
End Module
