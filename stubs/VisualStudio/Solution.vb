' Visual Studio stand-in: the solution opened from a folder, and its *.vbproj / *.csproj projects.
Public Class SolutionHost
    Public ReadOnly Folder As String
    Public ReadOnly FullName As String
    Public ReadOnly Projects As ProjectsHost

    Public Sub New(ByVal host As DteHost, ByVal folder As String)
        Me.Folder = IO.Path.GetFullPath(folder)
        Dim solutionFiles As String() = IO.Directory.GetFiles(Me.Folder, "*.sln")
        FullName = If(solutionFiles.Length > 0, solutionFiles(0), IO.Path.Combine(Me.Folder, IO.Path.GetFileName(Me.Folder) & ".sln"))
        Projects = New ProjectsHost(host)
        ' Projects come from every *.*proj file found under the folder, sorted by path, whereas
        ' Visual Studio loads the projects listed in the solution file.
        For Each file As String In IO.Directory.GetFiles(Me.Folder, "*.*proj", IO.SearchOption.AllDirectories).OrderBy(Function(f) f)
            Projects.Items.Add(New ProjectHost(Me, file))
        Next
    End Sub

    Public Function ProjectsOfKind(ByVal extension As String) As List(Of EnvDTE.Project)
        Return Projects.Items.Where(Function(p) IO.Path.GetExtension(p.FullName) = extension).Select(Function(p) Adapter.Wrap(Of EnvDTE.Project)(p)).ToList()
    End Function
End Class

Public Class ProjectsHost
    Public ReadOnly DTE As Object
    Public ReadOnly Items As New List(Of ProjectHost)

    Public Sub New(ByVal host As DteHost)
        DTE = host
    End Sub
End Class

Public Class ProjectHost
    Public ReadOnly Name As String
    Public ReadOnly FullName As String
    Public ReadOnly UniqueName As String
    Public ReadOnly Properties As New PropertiesHost

    Public Sub New(ByVal solution As SolutionHost, ByVal file As String)
        FullName = file
        Name = IO.Path.GetFileNameWithoutExtension(file)
        UniqueName = file.Substring(solution.Folder.Length).TrimStart(IO.Path.DirectorySeparatorChar)
        Properties.Items.Add(New PropertyHost With {.Name = "FullPath", .Value = IO.Path.GetDirectoryName(file) & IO.Path.DirectorySeparatorChar})
    End Sub
End Class

Public Class PropertiesHost
    Public ReadOnly Items As New List(Of PropertyHost)

    Public Function Item(ByVal index As Object) As PropertyHost
        Dim found As PropertyHost = Items.Find(Function(p) p.Name = CStr(index))
        If found Is Nothing Then Throw New ArgumentException("There is no property " & CStr(index) & ".")
        Return found
    End Function
End Class

Public Class PropertyHost
    Public Name As String
    Public Value As Object
End Class
