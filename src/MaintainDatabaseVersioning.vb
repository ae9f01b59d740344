''' <summary>
''' Runs a database setup script. ExecuteScript joins a CREATE TABLE statement for lkpTestTable and
''' an INSERT of one row into one semicolon-separated batch. It then sends that batch through
''' clsDbTier.ExecuteNonQuery in a single call.
''' </summary>
Public Class MaintainDatabaseVersioning

    Public Sub UpdateDatabaseSettings()
    End Sub

    Public Sub CreateDatabaseSettings()
    End Sub

    Private Sub ExecuteScript()
        Dim ado As New Data.SQLBased.clsDbTier
        Dim strSql As String
        strSql = "CREATE TABLE [dbo].[lkpTestTable] ([StatusID] [int] IDENTITY (1, 1) NOT NULL ,"
        strSql += "[StatusDescription] [nvarchar] (50) COLLATE SQL_Latin1_General_CP1_CI_AS NOT NULL "
        strSql += ") ON [PRIMARY]"
        strSql += "; "
        strSql += "insert into lkpTestTable (StatusDescription) VALUES ('Arselicked')"
        ado.ExecuteNonQuery(strSql)
    End Sub

End Class
