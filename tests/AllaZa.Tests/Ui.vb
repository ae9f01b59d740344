' Test helpers: find a form's control by name, as a user finds it on screen.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Ui
    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function
End Module
