' Visual Studio stand-in: starts the host window, loads the add-in as Visual Studio does and unloads
' it when the window closes. Usage: VisualStudio.exe [solution folder [file to open]]
Module Program
    <STAThread>
    Sub Main(ByVal args As String())
        Application.EnableVisualStyles()
        Dim host As New DteHost(If(args.Length > 0, args(0), Nothing))
        If args.Length > 1 Then host.OpenDocument(args(1))
        host.Connect()
        Application.Run(host.MainWindow)
    End Sub
End Module
