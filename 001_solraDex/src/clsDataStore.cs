/*
 * Runs SQL text against a database through ADO.NET provider factories, choosing SQL Server or OLE
 * DB each time from two static counters. The nested Access class gives stateless helpers: each
 * opens its own connection from DataBaseDetails.connstr (or tempconnstr), runs one command or
 * fill, and releases everything in finally. The nested Transaction class keeps a connection and
 * transaction in fields: after BeginTransaction its statement methods join that transaction until
 * CommitTransaction or RollbackTransaction releases it; without it each call opens and closes a
 * private connection. Every catch rethrows the caught exception.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Data.SqlClient;
using Microsoft.VisualBasic;

public class clsDataStore
{
    /// <summary>
    /// Picks the provider for every connection, command and adapter created below. Both comparisons
    /// use the non-short-circuit |, so both static fields are read each time; if either matches,
    /// SqlClientFactory is returned, otherwise OleDbFactory. The choice is made again on every call
    /// and never cached.
    /// </summary>
    private static DbProviderFactory GetDataStoreFactory()
    {
        if (ReportDates.ReportHelpers.elapsedTicks == 3L | ReportDates.ReportHelpers.processedCount == 4L)
        {
            return System.Data.SqlClient.SqlClientFactory.Instance;
        }
        else
        {
            return System.Data.OleDb.OleDbFactory.Instance;
        }
    }

    /// <summary>
    /// Stateless helpers: each method builds, uses and disposes its own connection, so calls are
    /// independent and share nothing.
    /// </summary>
    public class Access
    {
        public static long InsertStatement(string sqlQuery)
        {
            DbConnection Conn = clsDataStore.GetDataStoreFactory().CreateConnection();
            DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
            try
            {
                // DataBaseDetails.connstr is read on every call, so a change to it takes effect on
                // the next call.
                Conn.ConnectionString = DataBaseDetails.connstr;
                Conn.Open();
                Cmd.CommandText = sqlQuery;
                Cmd.Connection = Conn;
                Cmd.ExecuteNonQuery();
                // The same command object is reused; only its text changes, so it keeps the
                // connection set above.
                Cmd.CommandText = "SELECT @@IDENTITY";
                // The value is read as the long return type, so keys past the Int32 range fit.
                return Convert.ToInt64(Cmd.ExecuteScalar());
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                // Runs on success and failure alike; Close on a connection that never opened does
                // nothing, so this block still runs through when Open threw.
                Cmd.Dispose();
                Conn.Close();
                Conn.Dispose();
                Conn = null;
            }
        }

        /// <summary>
        /// Returns the affected-row count from ExecuteNonQuery; the value is taken before finally
        /// closes the connection.
        /// </summary>
        public static int UpdateStatement(string sqlQuery)
        {
            DbConnection Conn = clsDataStore.GetDataStoreFactory().CreateConnection();
            DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
            try
            {
                Conn.ConnectionString = DataBaseDetails.connstr;
                Conn.Open();
                Cmd.CommandText = sqlQuery;
                Cmd.Connection = Conn;
                return Cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                Conn.Close();
                Cmd.Dispose();
                Conn.Dispose();
                Conn = null;
            }
        }

        /// <summary>
        /// Same flow as UpdateStatement: one connection per call, returning the row count the
        /// provider reports for the delete.
        /// </summary>
        public static int DeleteStatement(string sqlQuery)
        {
            DbConnection Conn = clsDataStore.GetDataStoreFactory().CreateConnection();
            DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
            try
            {
                Conn.ConnectionString = DataBaseDetails.connstr;
                Conn.Open();
                Cmd.CommandText = sqlQuery;
                Cmd.Connection = Conn;
                return Cmd.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                Conn.Close();
                Cmd.Dispose();
                Conn.Dispose();
                Conn = null;
            }
        }

        /// <summary>
        /// Returns a new DataTable filled by a data adapter. The connection is opened first, so
        /// Fill leaves it open and the finally block has to release it.
        /// </summary>
        public static DataTable FillStatement(string sqlQuery)
        {
            DataTable dt = new DataTable();
            DbConnection Conn = clsDataStore.GetDataStoreFactory().CreateConnection();
            DbDataAdapter da = clsDataStore.GetDataStoreFactory().CreateDataAdapter();
            DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
            try
            {
                Conn.ConnectionString = DataBaseDetails.connstr;
                Conn.Open();
                Cmd.CommandText = sqlQuery;
                Cmd.Connection = Conn;
                da.SelectCommand = Cmd;
                da.Fill(dt);
                return dt;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                // Dispose also closes the connection, which is why there is no separate Close call
                // here.
                Conn.Dispose();
                Cmd.Dispose();
                da.Dispose();
                Conn = null;
            }
        }

        /// <summary>
        /// Fills the caller's table instead of creating one, so rows are added to, or where the
        /// table has a primary key merged into, whatever it already holds; the table reference
        /// itself is never replaced.
        /// </summary>
        public static void FillStatement(string sqlQuery, ref DataTable Filltable)
        {
            DbConnection Conn = clsDataStore.GetDataStoreFactory().CreateConnection();
            DbDataAdapter da = clsDataStore.GetDataStoreFactory().CreateDataAdapter();
            DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
            try
            {
                Conn.ConnectionString = DataBaseDetails.connstr;
                Conn.Open();
                Cmd.CommandText = sqlQuery;
                Cmd.Connection = Conn;
                da.SelectCommand = Cmd;
                da.Fill(Filltable);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                da.Dispose();
                Conn.Dispose();
                Cmd.Dispose();
                Conn = null;
            }
        }

        // For temporary DB connection
        public static void FillStatement_Temp(string sqlQuery, ref DataTable Filltable)
        {
            DbConnection Conn = clsDataStore.GetDataStoreFactory().CreateConnection();
            DbDataAdapter da = clsDataStore.GetDataStoreFactory().CreateDataAdapter();
            DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
            try
            {
                Conn.ConnectionString = DataBaseDetails.tempconnstr;
                Conn.Open();
                Cmd.CommandText = sqlQuery;
                Cmd.Connection = Conn;
                da.SelectCommand = Cmd;
                da.Fill(Filltable);
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                da.Dispose();
                Conn.Dispose();
                Cmd.Dispose();
                Conn = null;
            }
        }

        /// <summary>
        /// Runs each query in turn as a scalar and returns false at the first result above zero,
        /// skipping the rest; true means every query gave zero or less, and an empty collection
        /// also gives true. A null scalar (no rows) converts to 0, while DBNull or a non-numeric
        /// value throws. Items must be strings, since the foreach casts each one. Example: counts
        /// 0, 3, 5 return false after the second query; the third never runs.
        /// </summary>
        public static bool CanDeleteStatements(Collection colsqlQueries)
        {
            DbConnection Conn = clsDataStore.GetDataStoreFactory().CreateConnection();
            DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
            try
            {
                Conn.ConnectionString = DataBaseDetails.connstr;
                Conn.Open();
                // One command and connection serve all queries; only CommandText changes per item.
                Cmd.Connection = Conn;
                foreach (string sqlQuery in colsqlQueries)
                {
                    Cmd.CommandText = sqlQuery;
                    if (Convert.ToInt32(Cmd.ExecuteScalar()) > 0)
                    {
                        return false;
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                Conn.Close();
                Cmd.Dispose();
                Conn.Dispose();
                Conn = null;
            }
        }

        /// <summary>
        /// Returns ExecuteScalar's raw object: first column of the first row, null when there are
        /// no rows, DBNull.Value when that cell is NULL; callers convert it themselves.
        /// </summary>
        public static object GetSingleValue(string sqlQuery)
        {
            DbConnection Conn = clsDataStore.GetDataStoreFactory().CreateConnection();
            DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
            try
            {
                Conn.ConnectionString = DataBaseDetails.connstr;
                Conn.Open();
                Cmd.CommandText = sqlQuery;
                Cmd.Connection = Conn;
                return Cmd.ExecuteScalar();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                Conn.Close();
                Conn.Dispose();
                Cmd.Dispose();
                Conn = null;
            }
        }

        /// <summary>
        /// Carries a connection and transaction between calls. Call order: BeginTransaction, any
        /// statement methods, then one of CommitTransaction or RollbackTransaction. While cn is
        /// set, each statement joins txn on that connection; while cn is null, each statement opens
        /// its own connection, runs outside any transaction and closes it again.
        /// </summary>
        public class Transaction
        {
            /// <summary>
            /// Non-null only between BeginTransaction and commit or rollback, or during a statement
            /// call that opened its own connection.
            /// </summary>
            private DbConnection cn;
            private DbTransaction txn;
            /// <summary>
            /// Stored-procedure parameters queued by SpAddParameters; null until the first add and
            /// reset to null by SpFill.
            /// </summary>
            private DataTable parmTable;
            /// <summary>
            /// Procedure name SpFill runs; unlike the parameters, it persists across SpFill calls.
            /// </summary>
            public string SpName { get; set; }

            /// <summary>
            /// Opens a new connection and starts a transaction on it, storing both so the statement
            /// methods below detect cn and enlist in txn.
            /// </summary>
            public void BeginTransaction()
            {
                try
                {
                    cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                    cn.ConnectionString = DataBaseDetails.connstr;
                    cn.Open();
                    txn = cn.BeginTransaction();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
            }

            /// <summary>
            /// Commits, then disposes the transaction and connection and clears both fields, so
            /// later statement calls go back to opening their own connections. Without a prior
            /// BeginTransaction, txn is null and this throws NullReferenceException.
            /// </summary>
            public void CommitTransaction()
            {
                try
                {
                    txn.Commit();
                    txn.Dispose();
                    cn.Dispose();
                    cn = null;
                    txn = null;
                }
                catch (Exception ex)
                {
                    throw ex;
                }
            }

            /// <summary>
            /// Undoes every statement run since BeginTransaction and releases the same resources as
            /// CommitTransaction, leaving the instance ready for another BeginTransaction.
            /// </summary>
            public void RollbackTransaction()
            {
                try
                {
                    txn.Rollback();
                    txn.Dispose();
                    cn.Dispose();
                    cn = null;
                    txn = null;
                }
                catch (Exception ex)
                {
                    throw ex;
                }
            }

            public long InsertStatement(string sqlQuery)
            {
                bool TxnOn = false;
                DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
                try
                {
                    if (cn == null)
                    {
                        TxnOn = true;
                        cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                        cn.ConnectionString = DataBaseDetails.connstr;
                        cn.Open();
                    }
                    else
                    {
                        // SqlClient refuses to run a command on a connection with a pending local
                        // transaction unless the command carries that transaction.
                        Cmd.Transaction = txn;
                    }
                    Cmd.CommandText = sqlQuery;
                    Cmd.Connection = cn;
                    Cmd.ExecuteNonQuery();
                    Cmd.CommandText = "SELECT @@IDENTITY";
                    return Convert.ToInt64(Cmd.ExecuteScalar());
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    if (TxnOn)
                    {
                        cn.Close();
                        cn.Dispose();
                        cn = null;
                    }
                    Cmd.Dispose();
                }
            }

            /// <summary>
            /// Same connection handling as InsertStatement; returns the affected-row count, which
            /// inside a transaction covers changes not yet committed.
            /// </summary>
            public int UpdateStatement(string sqlQuery)
            {
                bool TxnOn = false;
                DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
                try
                {
                    if (cn == null)
                    {
                        TxnOn = true;
                        cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                        cn.ConnectionString = DataBaseDetails.connstr;
                        cn.Open();
                    }
                    else
                    {
                        Cmd.Transaction = txn;
                    }
                    Cmd.CommandText = sqlQuery;
                    Cmd.Connection = cn;
                    return Cmd.ExecuteNonQuery();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    if (TxnOn)
                    {
                        cn.Close();
                        cn.Dispose();
                        cn = null;
                    }
                    Cmd.Dispose();
                }
            }

            /// <summary>
            /// Same as UpdateStatement for a delete; inside a transaction the rows stay deleted
            /// only if CommitTransaction follows.
            /// </summary>
            public int DeleteStatement(string sqlQuery)
            {
                bool TxnOn = false;
                DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
                try
                {
                    if (cn == null)
                    {
                        TxnOn = true;
                        cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                        cn.ConnectionString = DataBaseDetails.connstr;
                        cn.Open();
                    }
                    else
                    {
                        Cmd.Transaction = txn;
                    }
                    Cmd.CommandText = sqlQuery;
                    Cmd.Connection = cn;
                    return Cmd.ExecuteNonQuery();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    if (TxnOn)
                    {
                        cn.Close();
                        cn.Dispose();
                        cn = null;
                    }
                    Cmd.Dispose();
                }
            }

            /// <summary>
            /// The adapter's SelectCommand is the Cmd created here, so setting Transaction,
            /// CommandText and Connection through da.SelectCommand configures that same object.
            /// </summary>
            public DataTable FillStatement(string sqlQuery)
            {
                bool TxnOn = false;
                DbDataAdapter da = clsDataStore.GetDataStoreFactory().CreateDataAdapter();
                DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
                try
                {
                    DataTable dt = new DataTable();
                    da.SelectCommand = Cmd;
                    if (cn == null)
                    {
                        TxnOn = true;
                        cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                        cn.ConnectionString = DataBaseDetails.connstr;
                        cn.Open();
                    }
                    else
                    {
                        da.SelectCommand.Transaction = txn;
                    }
                    da.SelectCommand.CommandText = sqlQuery;
                    da.SelectCommand.Connection = cn;
                    da.Fill(dt);
                    return dt;
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    if (TxnOn)
                    {
                        cn.Close();
                        cn.Dispose();
                        cn = null;
                    }
                    da.Dispose();
                }
            }

            /// <summary>
            /// Fills the caller's table through a command created straight into the adapter;
            /// connection and transaction rules match InsertStatement.
            /// </summary>
            public void FillStatement(string sqlQuery, ref DataTable FillTable)
            {
                bool TxnOn = false;
                DbDataAdapter da = clsDataStore.GetDataStoreFactory().CreateDataAdapter();
                try
                {
                    da.SelectCommand = clsDataStore.GetDataStoreFactory().CreateCommand();
                    if (cn == null)
                    {
                        TxnOn = true;
                        cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                        cn.ConnectionString = DataBaseDetails.connstr;
                        cn.Open();
                    }
                    else
                    {
                        da.SelectCommand.Transaction = txn;
                    }
                    da.SelectCommand.CommandText = sqlQuery;
                    da.SelectCommand.Connection = cn;
                    da.Fill(FillTable);
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    if (TxnOn)
                    {
                        cn.Close();
                        cn.Dispose();
                        cn = null;
                    }
                    da.Dispose();
                }
            }

            /// <summary>
            /// Transactional form of Access.CanDeleteStatements with the same
            /// stop-at-first-positive rule; inside a transaction the checks see that transaction's
            /// own uncommitted changes.
            /// </summary>
            public bool CanDeleteStatements(Collection colsqlQueries)
            {
                bool TxnOn = false;
                DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
                try
                {
                    if (cn == null)
                    {
                        TxnOn = true;
                        cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                        cn.ConnectionString = DataBaseDetails.connstr;
                        cn.Open();
                    }
                    else
                    {
                        Cmd.Transaction = txn;
                    }
                    Cmd.Connection = cn;
                    foreach (string sqlQuery in colsqlQueries)
                    {
                        Cmd.CommandText = sqlQuery;
                        if (Convert.ToInt32(Cmd.ExecuteScalar()) > 0)
                        {
                            return false;
                        }
                    }
                    return true;
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    if (TxnOn)
                    {
                        cn.Close();
                        cn.Dispose();
                        cn = null;
                    }
                    Cmd.Dispose();
                }
            }

            /// <summary>
            /// Returns the raw scalar as Access.GetSingleValue does, but through the shared
            /// connection and transaction when one is open.
            /// </summary>
            public object GetSingleValue(string sqlQuery)
            {
                bool TxnOn = false;
                DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
                try
                {
                    if (cn == null)
                    {
                        TxnOn = true;
                        cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                        cn.ConnectionString = DataBaseDetails.connstr;
                        cn.Open();
                    }
                    else
                    {
                        Cmd.Transaction = txn;
                    }
                    Cmd.CommandText = sqlQuery;
                    Cmd.Connection = cn;
                    return Cmd.ExecuteScalar();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    if (TxnOn)
                    {
                        cn.Close();
                        cn.Dispose();
                        cn = null;
                    }
                    Cmd.Dispose();
                }
            }

            /// <summary>
            /// Queues a name/value pair for the next SpFill, creating the two-column holding table
            /// on first use. Duplicate names become separate rows; nothing reaches the database
            /// here.
            /// </summary>
            public void SpAddParameters(string ParameterName, object ParameterValue)
            {
                try
                {
                    if (parmTable == null)
                    {
                        parmTable = new DataTable();
                        parmTable.Columns.Add("ParameterName");
                        parmTable.Columns.Add("ParameterValue");
                    }
                    DataRow row = parmTable.NewRow();
                    row["ParameterName"] = ParameterName;
                    row["ParameterValue"] = ParameterValue;
                    parmTable.Rows.Add(row);
                }
                catch (Exception ex)
                {
                    throw ex;
                }
            }

            /// <summary>
            /// Runs the stored procedure named by SpName and returns its first result set as a
            /// DataTable. CommandType.StoredProcedure makes CommandText a procedure name rather
            /// than SQL text, and each queued row becomes one parameter, added in queue order.
            /// </summary>
            public DataTable SpFill()
            {
                bool TxnOn = false;
                DbCommand Cmd = clsDataStore.GetDataStoreFactory().CreateCommand();
                DbDataAdapter da = clsDataStore.GetDataStoreFactory().CreateDataAdapter();
                try
                {
                    DataTable dt = new DataTable();
                    if (cn == null)
                    {
                        TxnOn = true;
                        cn = clsDataStore.GetDataStoreFactory().CreateConnection();
                        cn.ConnectionString = DataBaseDetails.connstr;
                        cn.Open();
                    }
                    else
                    {
                        Cmd.Transaction = txn;
                    }
                    Cmd.CommandText = SpName;
                    Cmd.CommandType = CommandType.StoredProcedure;
                    Cmd.Connection = cn;
                    if (parmTable != null)
                    {
                        foreach (DataRow dr in parmTable.Rows)
                        {
                            // CallByName calls Add late-bound on the provider's concrete parameter
                            // collection with name and value, so the two-argument overload is
                            // found at run time; the DbParameterCollection base has no such
                            // overload.
                            Interaction.CallByName(Cmd.Parameters, "Add", CallType.Method, dr["ParameterName"], dr["ParameterValue"]);
                        }
                    }
                    da.SelectCommand = Cmd;
                    da.Fill(dt);
                    return dt;
                }
                catch (Exception ex)
                {
                    throw ex;
                }
                finally
                {
                    // An owned connection is closed here, on success and on failure alike.
                    if (TxnOn)
                    {
                        cn.Close();
                        cn.Dispose();
                        cn = null;
                    }
                    da.Dispose();
                    Cmd.Dispose();
                    // Queued parameters are cleared whether the procedure succeeded or threw, so
                    // each set serves one SpFill only; SpName is kept.
                    if (parmTable != null)
                    {
                        parmTable.Dispose();
                    }
                    parmTable = null;
                }
            }
        }
    }
}
