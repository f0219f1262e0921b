Public Class DataStoreTests
    Implements IDisposable

    Private ReadOnly file As String = IO.Path.Combine(IO.Path.GetTempPath(), "destmcbox-" & Guid.NewGuid().ToString("N") & ".db")

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(file)
    End Sub

    Private Function NewStore() As clsDataStore
        Dim cs As New clsDataStore
        cs.Dbtype = clsDataStore.edbtype.Sqlite
        cs.Dbname = file
        cs.UpdateStatement("create table slots (id integer primary key autoincrement, val text)")
        Return cs
    End Function

    <Fact>
    Public Sub SqliteStoreInsertsReadsUpdatesAndDeletes()
        Dim cs As clsDataStore = NewStore()
        Assert.Equal(1L, cs.InsertStatement("insert into slots (val) values ('a')"))
        Assert.Equal(2L, cs.InsertStatement("insert into slots (val) values ('b')"))
        Assert.Equal(1, cs.UpdateStatement("update slots set val = 'c' where id = 2"))
        Dim dt As DataTable = cs.FillStatement("select id, val from slots order by id")
        Assert.Equal("c", dt.Rows(1)("val"))
        Assert.Equal("a", cs.GetSingleValue("select val from slots where id = 1"))
        Assert.Equal(1, cs.DeleteStatement("delete from slots where id = 1"))
        Dim col As New Collection
        col.Add("select count(*) from slots where id = 1")
        Assert.True(cs.CanDeleteStatements(col))
        Assert.Equal(Today, cs.GetServerDate().Date)
    End Sub

    <Fact>
    Public Sub SqliteRollbackDropsTheInsertAndCommitKeepsIt()
        Dim cs As clsDataStore = NewStore()
        cs.BeginTransaction()
        cs.InsertStatement("insert into slots (val) values ('gone')")
        cs.RollbackTransaction()
        cs.BeginTransaction()
        cs.InsertStatement("insert into slots (val) values ('kept')")
        cs.CommitTransaction()
        Dim dt As New DataTable
        cs.FillStatement("select val from slots", dt)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal("kept", dt.Rows(0)("val"))
    End Sub

    <Fact>
    Public Sub FailingStatementReachesTheCaller()
        Dim cs As clsDataStore = NewStore()
        Assert.ThrowsAny(Of Exception)(Sub() cs.UpdateStatement("update nowhere set x = 1"))
    End Sub
End Class
