Imports AllaZa.Data.SQLBased
Imports AllaZa.Data.SqlParameterBased
Imports AllaZa.Data.StoredProcedure

Public Class DataTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts by pointing the settings at
    ''' the database through UseDatabase.
    ''' </summary>
    Public Sub New()
        UseDatabase()
    End Sub

    ' Data access: a stored procedure's OUTPUT parameter, read back by SQL text and a parameter;
    ' collected parameters serve a second call too.
    <Fact>
    Public Sub StoredProcedureSqlTextAndParameterisedSql()
        Dim sp As New clsDBTierStoredProc
        ' The procedure fills in the new category's id here, replacing the 0 passed in.
        sp.AddParameter("@CodeCategoryID", 0, ParameterDirection.Output)
        sp.AddParameter("@DisplayCaption", "Data test", ParameterDirection.Input)
        sp.AddParameter("@IconID", 0, ParameterDirection.Input)
        sp.AddParameter("@ParentNodeID", -1, ParameterDirection.Input)
        sp.ExecuteNonQuery("proc_AddCategoryEntry")
        Dim first As Integer = CInt(sp.GetOutputParameterValue("@CodeCategoryID"))
        ' The same object runs the procedure again with the parameters it already holds. A second
        ' category is added, and its id, one past the first, is read back.
        sp.ExecuteNonQuery("proc_AddCategoryEntry")
        Assert.False(sp.HasError, sp.ErrorMessage)
        Dim id As Integer = CInt(sp.GetOutputParameterValue("@CodeCategoryID"))
        Assert.Equal(first + 1, id)

        ' GetDataScalar returns text, which is compared with the id as a string. The highest id is
        ' this test's second row only while no other insert runs at the same time.
        Assert.Equal(CStr(id), New clsDbTier().GetDataScalar("select max(CodeCategoryID) from tblCodeCategory"))
        Dim parameterised As New clsDBSQLParameterBased
        parameterised.AddParameter("@id", id, ParameterDirection.Input)
        Dim table As DataTable = parameterised.SelectDataTable("select DisplayCaption, ParentNodeID from tblCodeCategory where CodeCategoryID = @id")
        Assert.False(parameterised.HasError, parameterised.ErrorMessage)
        Assert.Equal("Data test", table.Rows(0)("DisplayCaption"))
        Assert.Equal(-1, table.Rows(0)("ParentNodeID"))
        ' A second SelectDataTable on the same object reuses the @id parameter added above.
        Assert.Equal(1, parameterised.SelectDataTable("select DisplayCaption from tblCodeCategory where CodeCategoryID = @id").Rows.Count)
    End Sub

    ' Closing a reader frees its connection: with a pool of one, the next call gets it.
    <Fact>
    Public Sub ClosingAReaderFreesItsConnection()
        ' With a pool of one connection and a 3-second timeout, a reader whose connection stayed
        ' open would make the next call wait for the pool and fail. SqlClient pools by exact
        ' connection string, so the clsDbTier calls below share this same one-connection pool.
        Dim onePooled As String = AllaZa.GetOptions.ConnectionString & ";Max Pool Size=1;Connect Timeout=3"
        Dim sp As New clsDBTierStoredProc
        sp.ConnectionString = onePooled
        sp.GetDataReader("proc_SelectCodeCategories").Close()
        sp.GetDataReader("proc_SelectCodeCategories").Close()
        Assert.False(sp.HasError, sp.ErrorMessage)
        Call New clsDbTier(onePooled).GetDataReader("select 1").Close()
        Assert.Equal("1", New clsDbTier(onePooled).GetDataScalar("select 1"))
    End Sub

    ' A failing call is only recorded when HandleExceptions is True, and thrown when it is False.
    <Fact>
    Public Sub FailingProcedureSetsHasErrorOrThrows()
        ' With HandleExceptions at its default, the failure is not thrown; it is recorded in
        ' HasError and in an ErrorMessage that names the missing procedure.
        Dim sp As New clsDBTierStoredProc
        sp.ExecuteNonQuery("proc_NoSuchProcedure")
        Assert.True(sp.HasError)
        Assert.Contains("proc_NoSuchProcedure", sp.ErrorMessage)
        sp.HandleExceptions = False
        Assert.ThrowsAny(Of Exception)(Sub() sp.ExecuteNonQuery("proc_NoSuchProcedure"))
    End Sub

    ' The data access library's other calls: counts, data sets, the latest id, and stored
    ' procedures' data sets.
    <Fact>
    Public Sub CountsDataSetsAndLatestId()
        Dim tier As New clsDbTier
        ' lkpCodeEntryType is expected to hold 9 rows with a highest id of 9. With a filter that
        ' matches no row, GetLatestRecordID is expected to give 1.
        Assert.Equal(9, tier.GetCount("select count(*) from lkpCodeEntryType"))
        Assert.Equal(9, tier.GetDataSet("select * from lkpCodeEntryType").Tables(0).Rows.Count)
        Assert.Equal(9, tier.GetLatestRecordID("lkpCodeEntryType", "EntryTypeID", ""))
        Assert.Equal(1, tier.GetLatestRecordID("lkpCodeEntryType", "EntryTypeID", "where EntryTypeID < 0"))

        Dim sp As New clsDBTierStoredProc
        Dim found As DataSet = sp.GetDataSet("proc_SearchCode", "@SearchText", "no such text anywhere")
        Assert.Equal(0, found.Tables(0).Rows.Count)
        Dim usage As Integer = tier.GetCount("select count(*) from tblCodeUsage")
        ' The parameters follow the procedure name inline as names and values, here with a
        ' direction between the two pairs. Calling proc_LogCodeUsage through GetDataSet still adds
        ' one usage row.
        sp.GetDataSet("proc_LogCodeUsage", "@UserID", 1, ParameterDirection.Input, "@CodeEntryID", 1)
        Assert.False(sp.HasError, sp.ErrorMessage)
        Assert.Equal(usage + 1, tier.GetCount("select count(*) from tblCodeUsage"))
    End Sub
End Class
