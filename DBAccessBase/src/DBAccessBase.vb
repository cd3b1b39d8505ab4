' Wraps four ADO.NET providers (Oracle managed client, SqlClient, ODBC and OLE DB) behind one set
' of protected helpers that derived classes call to connect, run text SQL or stored procedures,
' and fill DataSets. The integer chosen at construction picks the provider: 0 is Oracle, 1 is
' SqlClient, 2 is ODBC, and any other value is OLE DB. The connection and transaction are held in
' private properties shared by the helpers, so the expected order is gOpenDB, optionally gTranSt,
' then queries or executes, then gCommit or gRollback, and finally gCloseDB or Dispose. Query and
' execute helpers without NoTrn in their name pass the held transaction to their command, while
' the NoTrn helpers leave it unset. Overloads without a parameter list branch on DBTypeNum, but
' overloads taking a typed parameter list go straight to that provider's connection.
Imports System.Data.SqlClient
Imports Oracle.ManagedDataAccess.Client

Public Class DBAccessBase
    Implements IDisposable
    ''' <summary>
    ''' Handed unchanged to the selected provider's connection constructor, so its format must suit
    ''' the provider that DBTypeNum picks.
    ''' </summary>
    Private Property conStr As String
    ''' <summary>
    ''' Provider selector tested by every branching method: 0 Oracle, 1 SqlClient, 2 ODBC, and the
    ''' Else branch for the rest, so 5 and -1 both select OLE DB.
    ''' </summary>
    Private Property DBTypeNum As Int32
    ''' <summary>
    ''' gOpenDB creates just the connection that DBTypeNum selects; the other three stay Nothing, so
    ''' calling a typed-list overload for a different provider dereferences or passes a Nothing
    ''' connection.
    ''' </summary>
    Private Property sqlCon As SqlConnection
    Private Property oraCon As OracleConnection
    Private Property oleCon As OleDb.OleDbConnection
    Private Property odbcCon As Odbc.OdbcConnection

    ''' <summary>
    ''' Each stays Nothing until gTranSt sets the one for the current provider; commands built while
    ''' it is Nothing carry no transaction.
    ''' </summary>
    Private Property sqltran As SqlTransaction
    Private Property oraTran As OracleTransaction
    Private Property oletran As OleDb.OleDbTransaction
    Private Property odbcTran As Odbc.OdbcTransaction

    ''' <summary>
    ''' Only stores settings; no connection is made until gOpenDB. Protected, so instances come from
    ''' derived classes.
    ''' </summary>
    Protected Sub New(strConStr As String, intDBType As Integer)
        DBTypeNum = intDBType
        conStr = strConStr
    End Sub

    ''' <summary>
    ''' Must run before gTranSt and the query helpers, since they use the connection field directly
    ''' and CreateCommand on a Nothing field raises NullReferenceException.
    ''' </summary>
    Protected Sub gOpenDB()
        If DBTypeNum = 0 Then
            ' Lazy creation: the object is built and opened only while the field is Nothing, so
            ' repeated calls reuse it, and after gCloseDB the kept object is not reopened here.
            If oraCon Is Nothing Then
                oraCon = New OracleConnection(conStr)
                oraCon.Open()
            End If
        ElseIf DBTypeNum = 1 Then
            If sqlCon Is Nothing Then
                sqlCon = New SqlConnection(conStr)
                sqlCon.Open()
            End If
        ElseIf DBTypeNum = 2 Then
            If odbcCon Is Nothing Then
                odbcCon = New Odbc.OdbcConnection(conStr)
                odbcCon.Open()
            End If
        Else
            If oleCon Is Nothing Then
                oleCon = New OleDb.OleDbConnection(conStr)
                oleCon.Open()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closes the selected connection but keeps the object in its field and does not dispose it; a
    ''' Nothing field is skipped, so calling this before gOpenDB does nothing.
    ''' </summary>
    Protected Sub gCloseDB()
        If DBTypeNum = 0 Then
            If oraCon IsNot Nothing Then
                oraCon.Close()
            End If
        ElseIf DBTypeNum = 1 Then
            If sqlCon IsNot Nothing Then
                sqlCon.Close()
            End If
        ElseIf DBTypeNum = 2 Then
            If odbcCon IsNot Nothing Then
                odbcCon.Close()
            End If
        Else
            If oleCon IsNot Nothing Then
                oleCon.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Starts a local transaction on the already open connection and keeps it in the provider's
    ''' field, where later commands pick it up; nothing new is begun while one is already held.
    ''' </summary>
    Protected Sub gTranSt()
        If DBTypeNum = 0 Then
            If oraTran Is Nothing Then
                oraTran = oraCon.BeginTransaction
            End If
        ElseIf DBTypeNum = 1 Then
            If sqltran Is Nothing Then
                sqltran = sqlCon.BeginTransaction
            End If
        ElseIf DBTypeNum = 2 Then
            If odbcTran Is Nothing Then
                odbcTran = odbcCon.BeginTransaction
            End If
        Else
            If oletran Is Nothing Then
                oletran = oleCon.BeginTransaction
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when gTranSt was not called for this provider, so callers can commit
    ''' unconditionally.
    ''' </summary>
    Protected Sub gCommit()
        'トランザクション開始時にはBeginTransaction()メソッドを呼び出す。
        If DBTypeNum = 0 Then
            If oraTran IsNot Nothing Then
                oraTran.Commit()
            End If
        ElseIf DBTypeNum = 1 Then
            If sqltran IsNot Nothing Then
                sqltran.Commit()
            End If
        ElseIf DBTypeNum = 2 Then
            If odbcTran IsNot Nothing Then
                odbcTran.Commit()
            End If
        Else
            If oletran IsNot Nothing Then
                oletran.Commit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same guard as gCommit: with no held transaction there is nothing to undo and no error is
    ''' raised.
    ''' </summary>
    Protected Sub gRollback()
        If DBTypeNum = 0 Then
            If oraTran IsNot Nothing Then
                oraTran.Rollback()
            End If
        ElseIf DBTypeNum = 1 Then
            If sqltran IsNot Nothing Then
                sqltran.Rollback()
            End If
        ElseIf DBTypeNum = 2 Then
            If odbcTran IsNot Nothing Then
                odbcTran.Rollback()
            End If
        Else
            If oletran IsNot Nothing Then
                oletran.Rollback()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs a text query on the selected provider inside the held transaction, if any, and returns
    ''' the filled DataSet; exceptions from the provider reach the caller after the Using blocks
    ''' dispose the command and adapter.
    ''' </summary>
    Protected Function gGetDsSql(sql As String) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            If DBTypeNum = 0 Then
                Using cmd = New Oracle.ManagedDataAccess.Client.OracleCommand(sql, oraCon)
                    ' OracleCommand's two-argument constructor takes no transaction, so it is
                    ' assigned afterwards; other providers take it in the constructor.
                    cmd.Transaction = oraTran
                    cmd.CommandType = Data.CommandType.Text
                    Using da = New Oracle.ManagedDataAccess.Client.OracleDataAdapter(cmd)
                        ' Fill adds one DataTable per result set, named Table, Table1 and so on,
                        ' so a batch with two SELECTs yields two tables.
                        da.Fill(ds)
                    End Using
                End Using
            ElseIf DBTypeNum = 1 Then
                Using cmd = New System.Data.SqlClient.SqlCommand(sql, sqlCon, sqltran)
                    Using da = New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(ds)
                    End Using
                End Using
            ElseIf DBTypeNum = 2 Then
                Using cmd = New System.Data.Odbc.OdbcCommand(sql, odbcCon, odbcTran)
                    Using da = New System.Data.Odbc.OdbcDataAdapter(cmd)
                        da.Fill(ds)
                    End Using
                End Using
            Else
                Using cmd = New System.Data.OleDb.OleDbCommand(sql, oleCon, oletran)
                    Using da = New System.Data.OleDb.OleDbDataAdapter(cmd)
                        da.Fill(ds)
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Bare Throw rethrows the same exception with its stack trace, so callers see the
            ' provider's error as is.
            Throw
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Oracle-only overload; the list is added in order, and ODP.NET binds by position unless
    ''' BindByName is set, which is not done here, so list order must match the placeholders in the
    ''' SQL.
    ''' </summary>
    Protected Function gGetDsSql(sql As String, lstoraBindParameter As List(Of OracleParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = New Oracle.ManagedDataAccess.Client.OracleCommand(sql, oraCon)
                cmd.Transaction = oraTran
                cmd.CommandType = Data.CommandType.Text
                ' Parameters are added as the same objects the caller passed, so values a
                ' statement writes back are visible on the caller's objects.
                For Each objparam In lstoraBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New Oracle.ManagedDataAccess.Client.OracleDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' ODBC-only overload; ODBC binds to ? markers by position, so the first list item fills the
    ''' first marker.
    ''' </summary>
    Protected Function gGetDsSql(sql As String, lstodbcBindParameter As List(Of Odbc.OdbcParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = New System.Data.Odbc.OdbcCommand(sql, odbcCon, odbcTran)
                For Each objparam In lstodbcBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New System.Data.Odbc.OdbcDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function
    Protected Function gGetDsSql(sql As String, lstsqlBindParameter As List(Of SqlParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = New System.Data.SqlClient.SqlCommand(sql, sqlCon, sqltran)
                For Each objparam In lstsqlBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New System.Data.SqlClient.SqlDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Calls an Oracle stored procedure by name inside the held transaction and fills a DataSet
    ''' from what it returns.
    ''' </summary>
    Protected Function gGetDsSql_S(strProcName As String, lstoraBindParameter As List(Of OracleParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            ' CreateCommand ties the command to oraCon, so gOpenDB with DBTypeNum 0 must have run
            ' first.
            Using cmd = oraCon.CreateCommand()
                cmd.Transaction = oraTran
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstoraBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New Oracle.ManagedDataAccess.Client.OracleDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' ODBC counterpart of the stored procedure fill; parameters bind by position, so list order
    ''' must follow the procedure's parameter order.
    ''' </summary>
    Protected Function gGetDsSql_S(strProcName As String, lstodbcBindParameter As List(Of Odbc.OdbcParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = odbcCon.CreateCommand()
                cmd.Transaction = odbcTran
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstodbcBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New Odbc.OdbcDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' SqlClient counterpart; the connection and transaction are assigned as properties rather than
    ''' through the constructor, with the same effect.
    ''' </summary>
    Protected Function gGetDsSql_S(strProcName As String, lstsqlBindParameter As List(Of SqlParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = New System.Data.SqlClient.SqlCommand
                cmd.Connection = sqlCon
                cmd.Transaction = sqltran
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstsqlBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Same as gGetDsSql but with no transaction on the command; with SqlClient, a command lacking
    ''' the transaction cannot run while its connection has a pending transaction, so use these
    ''' outside gTranSt and gCommit there.
    ''' </summary>
    Protected Function gGetDsSqlNoTrn(sql As String) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            If DBTypeNum = 0 Then
                Using cmd = New Oracle.ManagedDataAccess.Client.OracleCommand(sql, oraCon)
                    cmd.CommandType = Data.CommandType.Text
                    Using da = New Oracle.ManagedDataAccess.Client.OracleDataAdapter(cmd)
                        da.Fill(ds)
                    End Using
                End Using
            ElseIf DBTypeNum = 1 Then
                Using cmd = New System.Data.SqlClient.SqlCommand(sql, sqlCon)
                    Using da = New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(ds)
                    End Using
                End Using
            ElseIf DBTypeNum = 2 Then
                Using cmd = New System.Data.Odbc.OdbcCommand(sql, odbcCon)
                    Using da = New System.Data.Odbc.OdbcDataAdapter(cmd)
                        da.Fill(ds)
                    End Using
                End Using
            Else
                Using cmd = New System.Data.OleDb.OleDbCommand(sql, oleCon)
                    Using da = New System.Data.OleDb.OleDbDataAdapter(cmd)
                        da.Fill(ds)
                    End Using
                End Using
            End If
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Oracle text query with positional bind parameters and no transaction assigned to the
    ''' command.
    ''' </summary>
    Protected Function gGetDsSqlNoTrn(sql As String, lstoraBindParameter As List(Of OracleParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = New Oracle.ManagedDataAccess.Client.OracleCommand(sql, oraCon)
                cmd.CommandType = Data.CommandType.Text
                For Each objparam In lstoraBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New Oracle.ManagedDataAccess.Client.OracleDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' ODBC text query with positional ? parameters and no transaction assigned.
    ''' </summary>
    Protected Function gGetDsSqlNoTrn(sql As String, lstodbcBindParameter As List(Of Odbc.OdbcParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = New System.Data.Odbc.OdbcCommand(sql, odbcCon)
                cmd.CommandType = Data.CommandType.Text
                For Each objparam In lstodbcBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New System.Data.Odbc.OdbcDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Oracle stored procedure fill with no transaction assigned; parameters are added in list
    ''' order.
    ''' </summary>
    Protected Function gGetDsSqlNoTrn_S(strProcName As String, lstoraBindParameter As List(Of OracleParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = oraCon.CreateCommand()
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstoraBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New Oracle.ManagedDataAccess.Client.OracleDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' ODBC stored procedure fill with no transaction assigned; list order is the binding order.
    ''' </summary>
    Protected Function gGetDsSqlNoTrn_S(strProcName As String, lstOdbcBindParameter As List(Of Odbc.OdbcParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = odbcCon.CreateCommand()
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstOdbcBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New Odbc.OdbcDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function


    ''' <summary>
    ''' SqlClient text query with named parameters and no transaction, so the SqlClient rule above
    ''' on pending transactions applies.
    ''' </summary>
    Protected Function gGetDsSqlNoTrn(sql As String, lstsqlBindParameter As List(Of SqlParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = New System.Data.SqlClient.SqlCommand(sql, sqlCon)
                For Each objparam In lstsqlBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' SqlClient stored procedure fill with no transaction; only the connection is assigned to the
    ''' command.
    ''' </summary>
    Protected Function gGetDsSqlNoTrn_S(strProcName As String, lstsqlBindParameter As List(Of SqlParameter)) As System.Data.DataSet
        Dim ds As New DataSet
        Try
            Using cmd = New System.Data.SqlClient.SqlCommand()
                cmd.Connection = sqlCon
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstsqlBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                Using da = New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(ds)
                End Using
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function
    ''' <summary>
    ''' Runs a non-query statement on the selected provider inside the held transaction and returns
    ''' the provider's count: an UPDATE matching 3 rows returns 3, while statements other than
    ''' INSERT, UPDATE and DELETE usually report -1.
    ''' </summary>
    Protected Function gExecuteSql(sql As String) As Integer
        Dim intReturnCount As Integer
        Try
            If DBTypeNum = 0 Then
                Using cmd = New Oracle.ManagedDataAccess.Client.OracleCommand(sql, oraCon)
                    cmd.Transaction = oraTran
                    intReturnCount = cmd.ExecuteNonQuery()
                End Using
            ElseIf DBTypeNum = 1 Then
                Using cmd = New System.Data.SqlClient.SqlCommand(sql, sqlCon, sqltran)
                    intReturnCount = cmd.ExecuteNonQuery()
                End Using
            ElseIf DBTypeNum = 2 Then
                Using cmd = New System.Data.Odbc.OdbcCommand(sql, odbcCon, odbcTran)
                    intReturnCount = cmd.ExecuteNonQuery()
                End Using
            Else
                Using cmd = New System.Data.OleDb.OleDbCommand(sql, oleCon, oletran)
                    intReturnCount = cmd.ExecuteNonQuery()
                End Using
            End If
        Catch ex As Exception
            Throw
        End Try
        Return intReturnCount
    End Function

    ''' <summary>
    ''' Oracle-only execute with positional bind parameters, enlisted in the held transaction.
    ''' </summary>
    Protected Function gExecuteSql(sql As String, lstoraBindParameter As List(Of OracleParameter)) As Integer
        Dim intReturnCount As Integer
        Try
            Using cmd = New Oracle.ManagedDataAccess.Client.OracleCommand(sql, oraCon)
                cmd.Transaction = oraTran
                For Each objparam In lstoraBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                intReturnCount = cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return intReturnCount
    End Function

    ''' <summary>
    ''' Runs an Oracle stored procedure and hands back an open reader; the caller owns it and must
    ''' close it, and the connection stays busy with it until then.
    ''' </summary>
    Protected Function gExecuteReader(strProcName As String, lstoraBindParameter As List(Of OracleParameter)) As Oracle.ManagedDataAccess.Client.OracleDataReader
        Dim ExecuteReader As Oracle.ManagedDataAccess.Client.OracleDataReader
        Try
            Using cmd = oraCon.CreateCommand()
                cmd.Transaction = oraTran
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstoraBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                ' The reader outlives the Using block that disposes the command, so rows are read
                ' after this method returns.
                ExecuteReader = cmd.ExecuteReader
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ExecuteReader
    End Function
    ''' <summary>
    ''' ODBC-only execute; the transaction is assigned after construction and parameters bind by
    ''' position.
    ''' </summary>
    Protected Function gExecuteSql(sql As String, lstOdbcBindParameter As List(Of Odbc.OdbcParameter)) As Integer
        Dim intReturnCount As Integer
        Try
            Using cmd = New System.Data.Odbc.OdbcCommand(sql, odbcCon)
                cmd.Transaction = odbcTran
                For Each objparam In lstOdbcBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                intReturnCount = cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return intReturnCount
    End Function

    ''' <summary>
    ''' ODBC counterpart of gExecuteReader; the returned reader must be closed by the caller before
    ''' the connection runs another command.
    ''' </summary>
    Protected Function gExecuteReader(strProcName As String, lstOdbcBindParameter As List(Of Odbc.OdbcParameter)) As System.Data.Odbc.OdbcDataReader
        Dim ExecuteReader As System.Data.Odbc.OdbcDataReader
        Try
            Using cmd = odbcCon.CreateCommand()
                cmd.Transaction = odbcTran
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstOdbcBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                ExecuteReader = cmd.ExecuteReader
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ExecuteReader
    End Function
    ''' <summary>
    ''' SqlClient-only execute with named parameters, enlisted in the held transaction.
    ''' </summary>
    Protected Function gExecuteSql(sql As String, lstsqlBindParameter As List(Of SqlParameter)) As Integer
        Dim intReturnCount As Integer
        Try
            Using cmd = New System.Data.SqlClient.SqlCommand(sql, sqlCon, sqltran)
                For Each objparam In lstsqlBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                intReturnCount = cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return intReturnCount
    End Function

    ''' <summary>
    ''' Executes an Oracle stored procedure for its side effects; output and return-value parameters
    ''' in the caller's list hold their values after this returns, because the same objects were
    ''' added.
    ''' </summary>
    Protected Function gExecuteSql_S(strProcName As String, lstoraBindParameter As List(Of OracleParameter)) As Integer
        Dim intReturnCount As Integer
        Try
            Using cmd = oraCon.CreateCommand()
                cmd.Transaction = oraTran
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstoraBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                ' For a stored procedure the count reflects what the provider reports for the
                ' call, which need not equal the rows the procedure changed.
                intReturnCount = cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return intReturnCount
    End Function

    ''' <summary>
    ''' ODBC stored procedure execute inside the held transaction; list order is the binding order.
    ''' </summary>
    Protected Function gExecuteSql_S(strProcName As String, lstOdbcBindParameter As List(Of Odbc.OdbcParameter)) As Integer
        Dim intReturnCount As Integer
        Try
            Using cmd = odbcCon.CreateCommand()
                cmd.Transaction = odbcTran
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstOdbcBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                intReturnCount = cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return intReturnCount
    End Function
    ''' <summary>
    ''' SqlClient stored procedure execute; parameters bind by name, and output values land on the
    ''' caller's parameter objects.
    ''' </summary>
    Protected Function gExecuteSql_S(strProcName As String, lstsqlBindParameter As List(Of SqlParameter)) As Integer
        Dim intReturnCount As Integer
        Try
            Using cmd = sqlCon.CreateCommand()
                cmd.Transaction = sqltran
                cmd.CommandType = CommandType.StoredProcedure
                cmd.CommandText = strProcName
                For Each objparam In lstsqlBindParameter
                    cmd.Parameters.Add(objparam)
                Next
                intReturnCount = cmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            Throw
        End Try
        Return intReturnCount
    End Function

    ''' <summary>
    ''' Parameterless stored procedure call branching on DBTypeNum; with no match, intReturnCount
    ''' keeps its default of 0.
    ''' </summary>
    Protected Function gExecuteSql_S(strProcName As String) As Integer
        Dim intReturnCount As Integer
        Try
            If DBTypeNum = 0 Then
                Using cmd = oraCon.CreateCommand()
                    cmd.Transaction = oraTran
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = strProcName
                    intReturnCount = cmd.ExecuteNonQuery()
                End Using
            ElseIf DBTypeNum = 1 Then
                Using cmd = sqlCon.CreateCommand()
                    cmd.Transaction = sqltran
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = strProcName
                    intReturnCount = cmd.ExecuteNonQuery()
                End Using
            ElseIf DBTypeNum = 2 Then
                Using cmd = odbcCon.CreateCommand()
                    cmd.Transaction = odbcTran
                    cmd.CommandType = CommandType.StoredProcedure
                    cmd.CommandText = strProcName
                    intReturnCount = cmd.ExecuteNonQuery()
                End Using
            End If
        Catch ex As Exception
            Throw
        End Try
        Return intReturnCount
    End Function

    ''' <summary>
    ''' Dispose entry point: closes the selected connection first and then disposes a held
    ''' transaction; unlike gCloseDB it does not check the connection for Nothing, so gOpenDB must
    ''' have created it.
    ''' </summary>
    Protected Sub gDispose() Implements IDisposable.Dispose
        If DBTypeNum = 0 Then
            ' With SqlClient, closing a connection rolls back a transaction that gCommit has not
            ' committed, so uncommitted work is discarded here.
            oraCon.Close()
            If Not (oraTran Is Nothing) Then
                oraTran.Dispose()
            End If
        ElseIf DBTypeNum = 1 Then
            sqlCon.Close()
            If Not (sqltran Is Nothing) Then
                sqltran.Dispose()
            End If
        ElseIf DBTypeNum = 2 Then
            odbcCon.Close()
            If Not (odbcTran Is Nothing) Then
                odbcTran.Dispose()
            End If
        Else
            oleCon.Close()
            If Not (oletran Is Nothing) Then
                oletran.Dispose()
            End If
        End If
    End Sub

End Class
