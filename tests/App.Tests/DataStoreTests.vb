''' <summary>
''' The VB data store's SQLite case, the store type that License uses for its local licence store.
''' </summary>
Public Class DataStoreTests
    Implements IDisposable

    ''' <summary>
    ''' Every test instance gets its own temporary database path, made unique by a fresh GUID, so
    ''' tests never share a SQLite file.
    ''' </summary>
    Private ReadOnly file As String = IO.Path.Combine(IO.Path.GetTempPath(), "destmcbox-" & Guid.NewGuid().ToString("N") & ".db")

    Private ReadOnly other As String = file & "-other.db"

    ''' <summary>
    ''' File.Delete does not throw when the file is absent, so cleanup works even if a test never
    ''' created one or both files.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        IO.File.Delete(file)
        IO.File.Delete(other)
    End Sub

    <Fact>
    Public Sub SqliteStoreInsertsReadsAndRollsBackOrCommits()
        Dim cs As New clsDataStore
        cs.Dbtype = clsDataStore.edbtype.Sqlite
        cs.Dbname = file
        cs.UpdateStatement("create table slots (id integer primary key autoincrement, val text)")
        ' Autoincrement numbers rows from 1, so the first insert returns 1 and the insert inside
        ' the transaction returns 2.
        Assert.Equal(1L, cs.InsertStatement("insert into slots (val) values ('a')"))
        cs.BeginTransaction()
        Assert.Equal(2L, cs.InsertStatement("insert into slots (val) values ('gone')"))
        cs.RollbackTransaction()
        cs.BeginTransaction()
        cs.InsertStatement("insert into slots (val) values ('kept')")
        cs.CommitTransaction()
        ' Only 'a' and 'kept' remain, which shows that rollback dropped 'gone' and commit kept its
        ' row.
        Dim dt As DataTable = cs.FillStatement("select val from slots order by id")
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("a", dt.Rows(0)("val"))
        Assert.Equal("kept", dt.Rows(1)("val"))
    End Sub

    <Fact>
    Public Sub ACheckOrAFailedCallLeavesNoConnectionForLaterCalls()
        Dim cs As New clsDataStore
        cs.Dbtype = clsDataStore.edbtype.Sqlite
        ' The path sits inside a folder that does not exist, so opening the database fails at
        ' BeginTransaction.
        cs.Dbname = IO.Path.Combine(file & "-missing", "x.db")
        Assert.ThrowsAny(Of Exception)(Sub() cs.BeginTransaction())
        cs.Dbname = file
        Assert.True(cs.IsDBServerConnected())
        cs.SpName = "nothing"
        Assert.ThrowsAny(Of Exception)(Function() cs.SpFill())
        ' After the failed SpFill, changing Dbname must take effect, so the store must not still
        ' hold its earlier connection.
        cs.Dbname = other
        cs.UpdateStatement("create table t (a)")
        Dim fresh As New clsDataStore
        fresh.Dbtype = clsDataStore.edbtype.Sqlite
        fresh.Dbname = other
        ' A separate store finds the table in the other file and it is empty; the select would
        ' fail if the create had not reached that file.
        Assert.Equal(0, fresh.FillStatement("select a from t").Rows.Count)
    End Sub
End Class
