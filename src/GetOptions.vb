Public Class GetOptions

    ''' <summary>
    ''' The string is rebuilt from the AllaZa settings on every read. A value assigned through Set
    ''' is overwritten by the next Get.
    ''' </summary>
    Shared Property ConnectionString() As String
        Get
            Dim server As String
            Dim dbname As String
            Try
                ' A missing or unreadable setting yields an empty name rather than an error.
                server = GetSetting("AllaZa", "General", "DBServer", "")
            Catch ex As Exception
                server = ""
            End Try
            Try
                dbname = GetSetting("AllaZa", "General", "Database", "")
            Catch ex As Exception
                dbname = ""
            End Try
            pConnectionString = "user id=" & GetSetting("AllaZa", "General", "DBUser", "allaza") & ";password=" & GetSetting("AllaZa", "General", "DBPassword", "YOUR_DB_PASSWORD") & ";data source=" & server & ";persist security info=False;initial catalog=" & dbname
            Return pConnectionString
        End Get
        Set(ByVal Value As String)
            pConnectionString = Value
        End Set
    End Property
    Private Shared pConnectionString As String

End Class
