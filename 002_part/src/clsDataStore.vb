''' <summary>
''' Runs SQL against an Access, SQL Server or SQLite database, picking the ADO.NET provider factory
''' and connection string from Dbtype and the connection properties. Each statement method checks
''' whether _oConn is set: if so it runs inside the shared transaction from BeginTransaction,
''' otherwise it opens a connection of its own and closes it in Finally. A transaction needs the
''' order BeginTransaction, any statement calls, then CommitTransaction or RollbackTransaction,
''' which clear the shared fields. Stored procedures need SpName set and SpAddParameters called once
''' per parameter before SpFill, which uses up the parameter list.
''' </summary>
Public Class clsDataStore

#Region " Private Vars "

    ''' <summary>
    ''' Set only between BeginTransaction and its commit or rollback, or while a statement method is
    ''' using a connection it opened itself. Whether it is Nothing decides whether a method opens
    ''' its own connection.
    ''' </summary>
    Private _oConn As Common.DbConnection

    ''' <summary>
    ''' The open transaction on _oConn, which each command gets while _oConn is set.
    ''' </summary>
    Private _oTran As Common.DbTransaction

    ''' <summary>
    ''' Name and value rows collected by SpAddParameters, turned into command parameters and then
    ''' cleared by SpFill.
    ''' </summary>
    Private _Table As DataTable

    ''' <summary>
    ''' Name of the stored procedure that SpFill runs, kept across calls.
    ''' </summary>
    Private _spName As String
    Private _dbtype As Integer
    Private _dbname As String
    Private _dbserver As String
    Private _dblogin As String
    Private _dbpassword As String

#End Region

#Region " Properties "

    ''' <summary>
    ''' The enum is stored as an Integer; the Select Case blocks compare it with the edbtype members.
    ''' </summary>
    Public Property Dbtype() As edbtype
        Get
            Return _dbtype
        End Get
        Set(ByVal Value As edbtype)
            _dbtype = Value
        End Set
    End Property

    Public Property Dbname() As String
        Get
            Return _dbname
        End Get
        Set(ByVal Value As String)
            _dbname = Value
        End Set
    End Property

    Public Property DbServer() As String
        Get
            Return _dbserver
        End Get
        Set(ByVal Value As String)
            _dbserver = Value
        End Set
    End Property

    Public Property Dblogin() As String
        Get
            Return _dblogin
        End Get
        Set(ByVal Value As String)
            _dblogin = Value
        End Set
    End Property

    Public Property Dbpassword() As String
        Get
            Return _dbpassword
        End Get
        Set(ByVal Value As String)
            _dbpassword = Value
        End Set
    End Property
    ''' <summary>
    ''' An unset _dbtype is 0, which matches no member, so GetDbProviderFactory and GetconString
    ''' return Nothing until Dbtype is assigned.
    ''' </summary>
    Public Enum edbtype
        Access = 1
        Sql = 2
        Sqlite = 3
    End Enum

    Public Property SpName() As String
        Get
            Return _spName
        End Get
        Set(ByVal Value As String)
            _spName = Value
        End Set
    End Property

#End Region

#Region " Private Functions "
    ''' <summary>
    ''' Every connection, command and adapter in the class is created from the factory returned
    ''' here, so all objects used in one call come from the same provider.
    ''' </summary>
    Private Function GetDbProviderFactory() As Common.DbProviderFactory

        Dim dbprovfact As Common.DbProviderFactory = Nothing

        ' Any value other than the three edbtype members returns Nothing, so the caller's
        ' CreateConnection or CreateCommand fails.
        Select Case _dbtype

            Case edbtype.Access

                dbprovfact = System.Data.OleDb.OleDbFactory.Instance

            Case edbtype.Sql

                dbprovfact = System.Data.SqlClient.SqlClientFactory.Instance

            Case edbtype.Sqlite

                dbprovfact = Mono.Data.Sqlite.SqliteFactory.Instance

        End Select

        Return dbprovfact
    End Function

    ''' <summary>
    ''' Values are joined in as they stand; for Sql with login u, password p, name db and server srv
    ''' the result is "Persist Security Info=True;User ID=u;Password=p;Initial Catalog=db;Data
    ''' Source=srv".
    ''' </summary>
    Private Function GetconString() As String

        ' For Access and SQLite, _dbname is the database file path and login, password and server
        ' are ignored. For a type other than the three edbtype members the function returns Nothing.
        Select Case _dbtype

            Case edbtype.Access

                GetconString = "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;Data Source=" & _dbname

            Case edbtype.Sql

                GetconString = "Persist Security Info=True;User ID=" & _dblogin & _
                        ";Password=" & _dbpassword & _
                        ";Initial Catalog=" & _dbname & ";Data Source=" & _
                        _dbserver

            Case edbtype.Sqlite

                ' The SQLite store is the file _dbname; login, password and server are ignored.
                GetconString = "Data Source=" & _dbname

        End Select

    End Function

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Opens the shared connection and starts a transaction on it. Until CommitTransaction or
    ''' RollbackTransaction, every statement method finds _oConn set and runs its command in _oTran
    ''' instead of opening its own connection.
    ''' </summary>
    Public Sub BeginTransaction()

        Try
            _oConn = GetDbProviderFactory.CreateConnection
            _oConn.ConnectionString = GetconString()
            _oConn.Open()

            ' If opening or BeginTransaction throws, the Catch below disposes whatever connection
            ' was created.
            _oTran = _oConn.BeginTransaction()
        Catch ex As Exception
            ' A connection that did not open is not kept, so later calls open their own again.
            If Not IsNothing(_oConn) Then _oConn.Dispose()
            _oConn = Nothing
            Throw ex
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Needs an earlier BeginTransaction; without one, _oTran is Nothing and Commit throws a
    ''' NullReferenceException, but Finally still runs.
    ''' </summary>
    Public Sub CommitTransaction()

        Try
            _oTran.Commit()
        Catch ex As Exception

            Throw ex
        Finally
            ' Clearing both fields, even after a failed commit, makes later calls open their own
            ' connections again.
            If Not IsNothing(_oTran) Then _oTran.Dispose()
            If Not IsNothing(_oConn) Then _oConn.Dispose()
            _oConn = Nothing
            _oTran = Nothing
        End Try

    End Sub
    ''' <summary>
    ''' Same precondition as CommitTransaction: without an open transaction, Rollback is called on
    ''' Nothing and throws.
    ''' </summary>
    Public Sub RollbackTransaction()

        Try
            _oTran.Rollback()
        Catch ex As Exception

            Throw ex
        Finally
            ' Clearing both fields, even after a failed rollback, makes later calls open their own
            ' connections again.
            If Not IsNothing(_oTran) Then _oTran.Dispose()
            If Not IsNothing(_oConn) Then _oConn.Dispose()
            _oConn = Nothing
            _oTran = Nothing
        End Try


    End Sub

    Public Function IsDBServerConnected() As Boolean
        ' The check opens a connection of its own and closes it again, so the shared transaction
        ' fields are left as they are.
        Dim _checkConn As Common.DbConnection = Nothing
        Try
            _checkConn = GetDbProviderFactory.CreateConnection
            _checkConn.ConnectionString = GetconString()
            _checkConn.Open()
            ' ConnectionState.Open has the value 1, so CBool gives True once Open succeeds. Any
            ' exception, including a Dbtype that yields no factory, leads to False instead.
            Return CBool(_checkConn.State)
        Catch
            Return False
        Finally
            If Not IsNothing(_checkConn) Then _checkConn.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Runs one insert and returns the key it generated, using the shared transaction when one is
    ''' open.
    ''' </summary>
    Public Function InsertStatement(ByVal sqlQuery As String) As Long

        ' Records whether this call opened _oConn, so Finally closes only that connection and
        ' leaves a transaction's connection open for later calls.
        Dim _ownConnection As Boolean = False

        ' Created before Try, so if the factory is Nothing the exception leaves the method before
        ' any cleanup is needed.
        Dim _command As Common.DbCommand = GetDbProviderFactory.CreateCommand()

        Try

            If IsNothing(_oConn) Then
                _ownConnection = True

                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                ' Providers such as SqlClient refuse to run a command on a connection with a
                ' pending local transaction unless the command's Transaction is that transaction.
                _command.Transaction = _oTran
            End If

            _command.CommandText = sqlQuery
            _command.Connection = _oConn

            _command.ExecuteNonQuery()

            ' @@IDENTITY (last_insert_rowid() for SQLite) must run on the same connection straight
            ' after the insert, so it returns the key generated by that insert. If the insert
            ' produced no identity, @@IDENTITY yields NULL and CLng throws, while last_insert_rowid()
            ' gives the connection's last key before it, 0 when there was none.
            _command.CommandText = If(_dbtype = edbtype.Sqlite, "SELECT last_insert_rowid()", "SELECT @@IDENTITY")

            ' CLng converts whatever numeric type the provider returns for the identity query, for
            ' example a Decimal from SQL Server.
            InsertStatement = CLng(_command.ExecuteScalar())


        Catch ex As Exception

            Throw ex

        Finally

            ' Only a connection opened in this call is closed and cleared, on success and on
            ' failure alike.
            If _ownConnection Then

                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _command.Dispose()

        End Try


    End Function

    ''' <summary>
    ''' Same connection handling as InsertStatement. ExecuteNonQuery returns the rows affected, for
    ''' example 0 when the WHERE clause matched nothing.
    ''' </summary>
    Public Function UpdateStatement(ByVal sqlQuery As String) As Integer

        Dim _ownConnection As Boolean = False

        Dim _command As Common.DbCommand = GetDbProviderFactory.CreateCommand()

        Try

            If IsNothing(_oConn) Then
                _ownConnection = True

                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                _command.Transaction = _oTran
            End If

            _command.CommandText = sqlQuery
            _command.Connection = _oConn

            'this procedure returns number of rows affected

            UpdateStatement = _command.ExecuteNonQuery()


        Catch ex As Exception

            Throw ex

        Finally
            If _ownConnection Then

                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _command.Dispose()

        End Try


    End Function
    ''' <summary>
    ''' Identical in flow to UpdateStatement and returns the number of deleted rows, 0 when none
    ''' matched.
    ''' </summary>
    Public Function DeleteStatement(ByVal sqlQuery As String) As Integer

        Dim _ownConnection As Boolean = False

        Dim _command As Common.DbCommand = GetDbProviderFactory.CreateCommand()

        Try

            If IsNothing(_oConn) Then
                _ownConnection = True

                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                _command.Transaction = _oTran
            End If

            _command.CommandText = sqlQuery
            _command.Connection = _oConn

            'this procedure returns number of rows affected

            DeleteStatement = _command.ExecuteNonQuery()

        Catch ex As Exception

            Throw ex

        Finally
            If _ownConnection Then

                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _command.Dispose()

        End Try


    End Function

    ''' <summary>
    ''' Runs a query and returns its rows in a new DataTable; a query that matches nothing gives a
    ''' table with zero rows.
    ''' </summary>
    Public Function FillStatement(ByVal sqlQuery As String) As DataTable

        Dim _ownConnection As Boolean = False

        Dim _oAd As Common.DbDataAdapter = GetDbProviderFactory.CreateDataAdapter

        Dim _command As Common.DbCommand = GetDbProviderFactory.CreateCommand

        Try

            Dim _ds As New DataTable

            If IsNothing(_oConn) Then
                _ownConnection = True

                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                _command.Transaction = _oTran
            End If
            _command.CommandText = sqlQuery
            _command.Connection = _oConn

            _oAd.SelectCommand = _command
            ' The adapter only opens and closes connections that are closed when Fill starts, so
            ' the already-open _oConn stays open for the Finally block or the transaction.
            _oAd.Fill(_ds)

            Return _ds

        Catch ex As Exception

            Throw ex
        Finally
            If _ownConnection Then
                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _oAd.Dispose()
            _command.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Fills a table supplied by the caller instead of creating one. Fill adds rows to what the
    ''' table already holds, merging by primary key if it has one, so repeated calls build up unless
    ''' the caller clears the table.
    ''' </summary>
    Public Sub FillStatement(ByVal sqlQuery As String, ByRef FillTable As DataTable)

        Dim _ownConnection As Boolean = False

        Dim _oAd As Common.DbDataAdapter = GetDbProviderFactory.CreateDataAdapter

        Try

            _oAd.SelectCommand = GetDbProviderFactory.CreateCommand

            If IsNothing(_oConn) Then
                _ownConnection = True
                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                _oAd.SelectCommand.Transaction = _oTran
            End If

            _oAd.SelectCommand.CommandText = sqlQuery
            _oAd.SelectCommand.Connection = _oConn

            _oAd.Fill(FillTable)

        Catch ex As Exception

            Throw ex
        Finally
            If _ownConnection Then

                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _oAd.Dispose()

        End Try

    End Sub
    ''' <summary>
    ''' Runs each query as a scalar, expecting a count, and returns False at the first count above
    ''' 0. For counts 0 then 3, the second query returns False and the rest are not run. True means
    ''' every count was 0 or the collection was empty.
    ''' </summary>
    Public Function CanDeleteStatements(ByVal colsqlQueries As Collection) As Boolean

        Dim _ownConnection As Boolean = False

        Dim _command As Common.DbCommand = GetDbProviderFactory.CreateCommand

        Try

            If IsNothing(_oConn) Then
                _ownConnection = True
                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                _command.Transaction = _oTran
            End If
            _command.Connection = _oConn

            Dim sqlQuery As String

            For Each sqlQuery In colsqlQueries

                _command.CommandText = sqlQuery

                ' A query that returns no row gives Nothing, which CInt turns into 0, so it does
                ' not block deletion.
                If CInt(_command.ExecuteScalar()) > 0 Then

                    ' Returning from inside Try still runs Finally, so a connection this call
                    ' opened is closed.
                    Return False

                End If

            Next

            Return True

        Catch ex As Exception
            Throw ex
        Finally

            If _ownConnection Then

                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _command.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Returns the first column of the first row, Nothing when the query returns no rows and
    ''' DBNull.Value when that value is NULL.
    ''' </summary>
    Public Function GetSingleValue(ByVal sqlQuery As String) As Object

        Dim _ownConnection As Boolean = False

        Dim _command As Common.DbCommand = GetDbProviderFactory.CreateCommand

        Try

            If IsNothing(_oConn) Then
                _ownConnection = True
                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                _command.Transaction = _oTran
            End If

            _command.CommandText = sqlQuery
            _command.Connection = _oConn

            GetSingleValue = _command.ExecuteScalar()

        Catch ex As Exception
            Throw ex

        Finally
            If _ownConnection Then

                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _command.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Adds one stored procedure parameter to the list SpFill reads, creating the two-column table
    ''' on first use. Rows keep the order they were added in, and a repeated name adds a second row.
    ''' </summary>
    Public Sub SpAddParameters(ByVal ParameterName As String, ByVal ParameterValue As Object)

        Try

            If IsNothing(_Table) Then
                _Table = New DataTable
                _Table.Columns.Add("name")
                _Table.Columns.Add("value")
            End If

            Dim _rowParameter As DataRow

            _rowParameter = _Table.NewRow()

            _rowParameter("name") = ParameterName
            _rowParameter("value") = ParameterValue

            _Table.Rows.Add(_rowParameter)

        Catch ex As Exception
            Throw ex
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Runs _spName as a stored procedure with the collected parameters and returns its result
    ''' rows. The parameter table is disposed and cleared in Finally whether the call succeeds or
    ''' not, so parameters must be added again before each call, while _spName stays set.
    ''' </summary>
    Public Function SpFill() As DataTable

        Dim _ownConnection As Boolean = False

        Dim _command As Common.DbCommand = GetDbProviderFactory.CreateCommand
        Dim _oAd As Common.DbDataAdapter = GetDbProviderFactory.CreateDataAdapter()

        Try

            Dim _ds As New DataTable

            If IsNothing(_oConn) Then
                _ownConnection = True
                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                _command.Transaction = _oTran
            End If


            _command.CommandText = _spName
            _command.CommandType = CommandType.StoredProcedure
            _command.Connection = _oConn

            If Not IsNothing(_Table) Then
                ' Each row becomes one provider parameter, in the order SpAddParameters added
                ' them.
                For Each _rowParameter As DataRow In _Table.Rows
                    Dim _parameter As Common.DbParameter = _command.CreateParameter()
                    _parameter.ParameterName = CStr(_rowParameter("name"))
                    _parameter.Value = _rowParameter("value")
                    _command.Parameters.Add(_parameter)
                Next
            End If

            _oAd.SelectCommand = _command

            _oAd.Fill(_ds)

            Return _ds

        Catch ex As Exception

            Throw ex

        Finally

            ' A connection this call opened is closed on success and on failure alike.
            If _ownConnection Then
                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _oAd.Dispose()
            _command.Dispose()

            If Not IsNothing(_Table) Then
                _Table.Dispose()
            End If
            _Table = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Asks the database for its current date and time with a query written for each type, so the
    ''' value comes from the server and not from the local clock.
    ''' </summary>
    Public Function GetServerDate() As Date
        Dim _ownConnection As Boolean = False
        Dim _command As Common.DbCommand = GetDbProviderFactory.CreateCommand()

        Try
            If IsNothing(_oConn) Then
                _ownConnection = True

                _oConn = GetDbProviderFactory.CreateConnection
                _oConn.ConnectionString = GetconString()
                _oConn.Open()
            Else
                _command.Transaction = _oTran
            End If


            If _dbtype = edbtype.Access Then
                ' The Access query reads one row of TUSERS, so it returns a value only when that
                ' table exists and holds at least one row.
                _command.CommandText = "SELECT TOP 1 GETDATE() AS DUMMYDT FROM TUSERS"
            ElseIf _dbtype = edbtype.Sql Then
                _command.CommandText = "SELECT GETDATE() AS DUMMYDT"
            ElseIf _dbtype = edbtype.Sqlite Then
                ' SQLite returns the date as text, which CDate converts to a Date.
                _command.CommandText = "SELECT datetime('now', 'localtime') AS DUMMYDT"
            End If

            _command.Connection = _oConn

            Return CDate(_command.ExecuteScalar())


        Catch ex As Exception

            Throw ex

        Finally
            If _ownConnection Then
                _oConn.Close()
                _oConn.Dispose()

                _oConn = Nothing

            End If

            _command.Dispose()

        End Try

    End Function

#End Region

End Class
