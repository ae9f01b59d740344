' SQL Server stand-in (stubs/SqlServer): listens on 127.0.0.1 and speaks enough TDS 7.4 for the
' add-in's System.Data.SqlClient. Each database is one SQLite file in the data folder.
' Usage: SqlServer [--port 1433] [--data folder] [--schema file.sql --database Name]
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Sub Main(ByVal args As String())
        Dim port As Integer = 1433
        Dim dataFolder As String = "sqldata"
        Dim schema As String = Nothing
        Dim database As String = Nothing
        For i As Integer = 0 To args.Length - 2 Step 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : dataFolder = args(i + 1)
                Case "--schema" : schema = args(i + 1)
                Case "--database" : database = args(i + 1)
            End Select
        Next
        Dim catalog As New Catalog(dataFolder)
        If schema IsNot Nothing AndAlso database IsNot Nothing Then catalog.CreateFromSchema(database, schema)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Call New TdsSession(client, catalog).Run())
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub
End Module
