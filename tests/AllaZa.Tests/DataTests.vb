Imports AllaZa.Data.SQLBased
Imports AllaZa.Data.SqlParameterBased
Imports AllaZa.Data.StoredProcedure

Public Class DataTests
    Public Sub New()
        UseDatabase()
    End Sub

    ' Job 18: a stored procedure's OUTPUT parameter, read back with SQL text and with a parameter.
    <Fact>
    Public Sub StoredProcedureSqlTextAndParameterisedSql()
        Dim sp As New clsDBTierStoredProc
        sp.AddParameter("@CodeCategoryID", 0, ParameterDirection.Output)
        sp.AddParameter("@DisplayCaption", "Data test", ParameterDirection.Input)
        sp.AddParameter("@IconID", 0, ParameterDirection.Input)
        sp.AddParameter("@ParentNodeID", -1, ParameterDirection.Input)
        sp.ExecuteNonQuery("proc_AddCategoryEntry")
        Assert.False(sp.HasError, sp.ErrorMessage)
        Dim id As Integer = CInt(sp.GetOutputParameterValue("@CodeCategoryID"))
        Assert.True(id > 0)

        Assert.Equal("Data test", New clsDbTier().GetDataScalar("select DisplayCaption from tblCodeCategory where CodeCategoryID = " & id))
        Dim parameterised As New clsDBSQLParameterBased
        parameterised.AddParameter("@id", id, ParameterDirection.Input)
        Dim table As DataTable = parameterised.SelectDataTable("select DisplayCaption, ParentNodeID from tblCodeCategory where CodeCategoryID = @id")
        Assert.False(parameterised.HasError, parameterised.ErrorMessage)
        Assert.Equal("Data test", table.Rows(0)("DisplayCaption"))
        Assert.Equal(-1, table.Rows(0)("ParentNodeID"))
    End Sub

    ' A failing call is only recorded when HandleExceptions is True, and thrown when it is False.
    <Fact>
    Public Sub FailingProcedureSetsHasErrorOrThrows()
        Dim sp As New clsDBTierStoredProc
        sp.ExecuteNonQuery("proc_NoSuchProcedure")
        Assert.True(sp.HasError)
        Assert.Contains("proc_NoSuchProcedure", sp.ErrorMessage)
        sp.HandleExceptions = False
        Assert.ThrowsAny(Of Exception)(Sub() sp.ExecuteNonQuery("proc_NoSuchProcedure"))
    End Sub

    <Fact>
    Public Sub UnknownDatabaseIsRefusedAtLogin()
        Dim tier As New clsDbTier("user id=a;password=b;data source=" & Server & ";initial catalog=NoSuchDb;ConnectRetryCount=0", False)
        Dim thrown As Exception = Assert.ThrowsAny(Of Exception)(Sub() tier.GetDataScalar("select 1"))
        Assert.Contains("Cannot open database ""NoSuchDb""", thrown.Message)
    End Sub
End Class
