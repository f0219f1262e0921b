Imports System.Configuration

''' <summary>
''' The VB data store's SQL Server case against the running SQL Server stand-in, at the address in
''' the program's settings.
''' </summary>
Public Class SqlDataStoreTests
    ''' <summary>
    ''' Each call makes a new store set up from the SqlServer, SqlDatabase, SqlLogin and SqlPassword
    ''' app settings.
    ''' </summary>
    Private Shared Function NewStore() As clsDataStore
        Dim cs As New clsDataStore
        cs.Dbtype = clsDataStore.edbtype.Sql
        cs.DbServer = ConfigurationManager.AppSettings("SqlServer")
        cs.Dbname = ConfigurationManager.AppSettings("SqlDatabase")
        cs.Dblogin = ConfigurationManager.AppSettings("SqlLogin")
        cs.Dbpassword = ConfigurationManager.AppSettings("SqlPassword")
        Return cs
    End Function

    <Fact>
    Public Sub SqlStoreRunsStatementsAndTransactions()
        Dim cs As clsDataStore = NewStore()
        cs.BeginTransaction()
        ' CompanyId 201 tags the test rows, so the counts and the delete below touch only them.
        Dim id As Long = cs.InsertStatement("insert into tblIMS_BoxTypes (prefix, CompanyId) values ('vb', 201)")
        ' The read inside the open transaction sees the uncommitted insert, so GetSingleValue must
        ' use the transaction's connection.
        Assert.Equal("vb", cs.GetSingleValue("select prefix from tblIMS_BoxTypes where id = " & id))
        cs.RollbackTransaction()
        Assert.Equal(0, cs.FillStatement("select * from tblIMS_BoxTypes where CompanyId = 201").Rows.Count)
        cs.BeginTransaction()
        id = cs.InsertStatement("insert into tblIMS_BoxTypes (prefix, CompanyId) values ('vb', 201)")
        ' UpdateStatement returns the number of affected rows, which is 1 for the row just
        ' inserted.
        Assert.Equal(1, cs.UpdateStatement("update tblIMS_BoxTypes set prefix = isnull(null, 'vb2') where id = " & id))
        cs.CommitTransaction()
        Dim dt As New DataTable
        cs.FillStatement("select prefix from tblIMS_BoxTypes where CompanyId = 201", dt)
        Assert.Equal("vb2", dt.Rows(0)("prefix"))
        Dim col As New Collection
        col.Add("select count(*) from tblIMS_BoxTypes where CompanyId = 201")
        ' While a tagged row exists the count check gives False; after the delete removes that one
        ' row, it gives True.
        Assert.False(cs.CanDeleteStatements(col))
        Assert.Equal(1, cs.DeleteStatement("delete from tblIMS_BoxTypes where CompanyId = 201"))
        Assert.True(cs.CanDeleteStatements(col))
        ' The server date is compared with the local Today, so this assertion holds only when both
        ' are on the same day.
        Assert.Equal(Today, cs.GetServerDate().Date)
        ' A store that has made no earlier calls must still be able to connect.
        Assert.True(NewStore().IsDBServerConnected())
    End Sub
End Class
