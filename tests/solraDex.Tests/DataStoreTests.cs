using System;
using System.Data;
using Microsoft.VisualBasic;
using ReportDates;
using Xunit;

/// <summary>
/// The program's SQL Server path (licence type Individual, set behind the licence check) against
/// the running SQL Server stand-in.
/// </summary>
public class DataStoreTests
{
    public DataStoreTests()
    {
        ReportHelpers.elapsedTicks = 3;
    }

    [Fact]
    public void AccessInsertsUpdatesFillsAndDeletes()
    {
        long id = clsDataStore.Access.InsertStatement("insert into tblIMS_BoxTypes (prefix, CompanyId) values ('a', 101)");
        Assert.True(id > 0);
        Assert.Equal(1, clsDataStore.Access.UpdateStatement("update tblIMS_BoxTypes set prefix = 'b' where id = " + id));
        Assert.Equal("b", clsDataStore.Access.GetSingleValue("select prefix from tblIMS_BoxTypes where id = " + id));
        Assert.Equal(1, clsDataStore.Access.FillStatement("select * from tblIMS_BoxTypes where CompanyId = 101").Rows.Count);
        DataTable table = new DataTable();
        clsDataStore.Access.FillStatement("select id, prefix from tblIMS_BoxTypes where CompanyId = 101", ref table);
        Assert.Equal(id, Convert.ToInt64(table.Rows[0]["id"]));
        Collection checks = new Collection();
        checks.Add("select count(*) from tblIMS_BoxTypes where CompanyId = 101");
        Assert.False(clsDataStore.Access.CanDeleteStatements(checks));
        Assert.Equal(1, clsDataStore.Access.DeleteStatement("delete from tblIMS_BoxTypes where CompanyId = 101"));
        Assert.True(clsDataStore.Access.CanDeleteStatements(checks));
        Assert.Null(clsDataStore.Access.GetSingleValue("select prefix from tblIMS_BoxTypes where CompanyId = 101"));
    }

    [Fact]
    public void TransactionRollbackDropsTheInsertAndCommitKeepsIt()
    {
        clsDataStore.Access.Transaction txn = new clsDataStore.Access.Transaction();
        txn.BeginTransaction();
        long gone = txn.InsertStatement("insert into tblIMS_BoxTypes (prefix, CompanyId) values ('gone', 102)");
        Assert.Equal("gone", txn.GetSingleValue("select prefix from tblIMS_BoxTypes where id = " + gone));
        txn.RollbackTransaction();
        Assert.Equal(0, txn.FillStatement("select * from tblIMS_BoxTypes where CompanyId = 102").Rows.Count);
        txn.BeginTransaction();
        txn.InsertStatement("insert into tblIMS_BoxTypes (prefix, CompanyId) values ('kept', 102)");
        txn.UpdateStatement("update tblIMS_BoxTypes set prefix = 'kept2' where CompanyId = 102");
        txn.CommitTransaction();
        DataTable table = new DataTable();
        txn.FillStatement("select prefix from tblIMS_BoxTypes where CompanyId = 102", ref table);
        Assert.Equal("kept2", table.Rows[0]["prefix"]);
        Assert.Equal(1, txn.DeleteStatement("delete from tblIMS_BoxTypes where CompanyId = 102"));
    }

    [Fact]
    public void FailingStatementReachesTheCallerWithTheDatabaseMessage()
    {
        Exception e = Assert.ThrowsAny<Exception>(() => clsDataStore.Access.UpdateStatement("update nowhere set x = 1"));
        Assert.Contains("no such table: nowhere", e.Message);
        Assert.ThrowsAny<Exception>(() => new clsDataStore.Access.Transaction().CommitTransaction());
    }

    [Fact]
    public void ReleaseAppendsTheIdToEachPrefixOfTheCompany()
    {
        AppConfig.SessionHolder.CompanyId = 103;
        long a = clsDataStore.Access.InsertStatement("insert into tblIMS_BoxTypes (prefix, CompanyId) values ('p', 103)");
        long b = clsDataStore.Access.InsertStatement("insert into tblIMS_BoxTypes (prefix, CompanyId) values (null, 103)");
        long other = clsDataStore.Access.InsertStatement("insert into tblIMS_BoxTypes (prefix, CompanyId) values ('o', 104)");
        ReportHelpers.UpdateStoredValue();
        Assert.Equal("p_" + a, clsDataStore.Access.GetSingleValue("select prefix from tblIMS_BoxTypes where id = " + a));
        Assert.Equal("_" + b, clsDataStore.Access.GetSingleValue("select prefix from tblIMS_BoxTypes where id = " + b));
        Assert.Equal("o", clsDataStore.Access.GetSingleValue("select prefix from tblIMS_BoxTypes where id = " + other));
    }

    [Fact]
    public void LicenceTimerValueIsTheNumericMaximumOfTheCompanysIds()
    {
        AppConfig.SessionHolder.CompanyId = 105;
        clsDataStore.Access.UpdateStatement("insert into tblIMS_BoxTypes (id, prefix, CompanyId) values (90009, 'x', 105)");
        clsDataStore.Access.UpdateStatement("insert into tblIMS_BoxTypes (id, prefix, CompanyId) values (90010, 'y', 105)");
        Assert.Equal("90010", ReportHelpers.FetchSingleValue());
        // No row gives NULL, which the conversion refuses: the user sees the message and the
        // caller gets "".
        AppConfig.SessionHolder.CompanyId = 106;
        using (Dialogs dialogs = new Dialogs())
        {
            Assert.Equal("", ReportHelpers.FetchSingleValue());
            Assert.Single(dialogs.Texts);
        }
    }
}
