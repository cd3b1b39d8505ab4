' Stand-in for Oracle.ManagedDataAccess (ODP.NET for .NET Framework), which is not served here, and
' for the Oracle server, which does not run here. Only the members that DBAccessBase.vb and
' OutMstDataTool.vb call; the work is handed to Npgsql against the PostgreSQL server that
' stubs/oracle-db.sh starts. An Oracle package name maps to a PostgreSQL schema, so PKG.PROC runs as
' CALL PKG.PROC(...), and a RefCursor output is the procedure's OUT refcursor.

Public Class OracleConnectionStringBuilder
    Inherits Common.DbConnectionStringBuilder

    Public Property DataSource As String
        Get
            Return Me("Data Source")
        End Get
        Set(value As String)
            Me("Data Source") = value
        End Set
    End Property

    Public Property UserID As String
        Get
            Return Me("User Id")
        End Get
        Set(value As String)
            Me("User Id") = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return Me("Password")
        End Get
        Set(value As String)
            Me("Password") = value
        End Set
    End Property

    Public Property ConnectionTimeout As Integer
        Get
            Return Me("Connection Timeout")
        End Get
        Set(value As Integer)
            Me("Connection Timeout") = value
        End Set
    End Property

    Public Property PersistSecurityInfo As Boolean
        Get
            Return Me("Persist Security Info")
        End Get
        Set(value As Boolean)
            Me("Persist Security Info") = value
        End Set
    End Property
End Class

Public Class OracleConnection
    Friend ReadOnly Npgsql As NpgsqlConnection
    ' The transaction begun on this connection and not yet ended: a cursor lives only inside one.
    Friend Active As OracleTransaction

    ''' <summary>
    ''' Data Source is Oracle's easy-connect form host[:port]/name, read as PostgreSQL host, port
    ''' and database.
    ''' </summary>
    Public Sub New(connectionString As String)
        Dim ora As New OracleConnectionStringBuilder With {.ConnectionString = connectionString}
        Dim source As String() = ora.DataSource.Split("/"c)
        Dim hostPort As String() = source(0).Split(":"c)
        Dim pg As New NpgsqlConnectionStringBuilder With {
            .Host = hostPort(0), .Database = source(1), .Username = ora.UserID, .Password = ora.Password}
        If hostPort.Length > 1 Then pg.Port = Integer.Parse(hostPort(1))
        If ora.ContainsKey("Connection Timeout") Then pg.Timeout = ora.ConnectionTimeout
        If ora.ContainsKey("Persist Security Info") Then pg.PersistSecurityInfo = ora.PersistSecurityInfo
        Npgsql = New NpgsqlConnection(pg.ConnectionString)
    End Sub

    Public Sub Open()
        Try
            Npgsql.Open()
        Catch ex As NpgsqlException
            Throw New OracleException(ex)
        End Try
    End Sub

    Public Sub Close()
        Active = Nothing
        Npgsql.Close()
    End Sub

    Public Function BeginTransaction() As OracleTransaction
        Active = New OracleTransaction(Me, Npgsql.BeginTransaction())
        Return Active
    End Function

    Public Function CreateCommand() As OracleCommand
        Return New OracleCommand(String.Empty, Me)
    End Function
End Class

Public Class OracleTransaction
    Implements IDisposable
    Private ReadOnly Connection As OracleConnection
    Private ReadOnly Npgsql As NpgsqlTransaction

    Friend Sub New(con As OracleConnection, tran As NpgsqlTransaction)
        Connection = con
        Npgsql = tran
    End Sub

    Public Sub Commit()
        Npgsql.Commit()
        Connection.Active = Nothing
    End Sub

    Public Sub Rollback()
        Npgsql.Rollback()
        Connection.Active = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Npgsql.Dispose()
    End Sub
End Class

Public Enum OracleDbType
    NVarchar2
    RefCursor
End Enum

Public Class OracleParameter
    Public Property ParameterName As String
    Public Property OracleDbType As OracleDbType
    Public Property Value As Object
    Public Property Direction As ParameterDirection

    Public Sub New(parameterName As String, oraType As OracleDbType, direction As ParameterDirection)
        Me.ParameterName = parameterName
        OracleDbType = oraType
        Me.Direction = direction
    End Sub

    ''' <summary>The size is taken and not used: PostgreSQL binds the value as it is.</summary>
    Public Sub New(parameterName As String, oraType As OracleDbType, size As Integer, val As Object, direction As ParameterDirection)
        Me.New(parameterName, oraType, direction)
        Value = val
    End Sub
End Class

Public Class OracleCommand
    Implements IDisposable
    Public Property CommandText As String
    Public Property CommandType As CommandType = CommandType.Text
    Public Property Transaction As OracleTransaction
    Public ReadOnly Property Parameters As New List(Of OracleParameter)
    Private ReadOnly Connection As OracleConnection

    Public Sub New(commandText As String, connection As OracleConnection)
        Me.CommandText = commandText
        Me.Connection = connection
    End Sub

    ''' <summary>
    ''' A stored procedure runs as CALL name(...): inputs bound in list order, NULL in place of each
    ''' output. Text runs as it is, its parameters bound by name.
    ''' </summary>
    Private Function ToNpgsql() As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(CommandText, Connection.Npgsql)
        Dim args As New List(Of String)
        For Each p In Parameters
            If CommandType = CommandType.StoredProcedure AndAlso p.Direction = ParameterDirection.Output Then
                args.Add("NULL")
            Else
                Dim name As String = If(CommandType = CommandType.StoredProcedure, "p" & args.Count, p.ParameterName)
                args.Add("@" & name)
                cmd.Parameters.AddWithValue(name, If(p.Value, DBNull.Value))
            End If
        Next
        If CommandType = CommandType.StoredProcedure Then
            cmd.CommandText = "CALL " & CommandText & "(" & String.Join(", ", args) & ")"
        End If
        Return cmd
    End Function

    Public Function ExecuteNonQuery() As Integer
        Try
            Using cmd = ToNpgsql()
                Return cmd.ExecuteNonQuery()
            End Using
        Catch ex As NpgsqlException
            Throw New OracleException(ex)
        End Try
    End Function

    ''' <summary>
    ''' The rows of each RefCursor output, as ODP.NET hands back a REF CURSOR, or else the rows of
    ''' the statement itself. Read whole, so they stay readable after the command is disposed.
    ''' </summary>
    Friend Function ReadTables() As List(Of DataTable)
        Dim tables As New List(Of DataTable)
        Dim local As NpgsqlTransaction = Nothing
        Try
            If Connection.Active Is Nothing Then local = Connection.Npgsql.BeginTransaction()
            Dim result As New DataTable
            Using cmd = ToNpgsql()
                Using reader = cmd.ExecuteReader()
                    result.Load(reader)
                End Using
            End Using
            Dim cursors = Parameters.Where(Function(p) p.OracleDbType = OracleDbType.RefCursor AndAlso p.Direction <> ParameterDirection.Input).ToList()
            For Each p In cursors
                Dim table As New DataTable
                Dim cursorName As String = result.Rows(0)(p.ParameterName).ToString()
                Using fetch As New NpgsqlCommand("FETCH ALL FROM """ & cursorName.Replace("""", """""") & """", Connection.Npgsql)
                    Using reader = fetch.ExecuteReader()
                        table.Load(reader)
                    End Using
                End Using
                tables.Add(table)
            Next
            If cursors.Count = 0 Then tables.Add(result)
            If local IsNot Nothing Then local.Commit()
        Catch ex As NpgsqlException
            Throw New OracleException(ex)
        Finally
            If local IsNot Nothing Then local.Dispose()
        End Try
        Return tables
    End Function

    Public Function ExecuteReader() As OracleDataReader
        Return New OracleDataReader(ReadTables()(0))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class OracleDataAdapter
    Implements IDisposable
    Private ReadOnly Command As OracleCommand

    Public Sub New(command As OracleCommand)
        Me.Command = command
    End Sub

    ''' <summary>Adds one table per result, named Table, Table1 and so on.</summary>
    Public Function Fill(ds As DataSet) As Integer
        Dim count As Integer = 0
        For Each table In Command.ReadTables()
            table.TableName = If(ds.Tables.Count = 0, "Table", "Table" & ds.Tables.Count)
            ds.Tables.Add(table)
            count += table.Rows.Count
        Next
        Return count
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class OracleDataReader
    Private ReadOnly Table As DataTable
    Private Position As Integer = -1

    Friend Sub New(table As DataTable)
        Me.Table = table
    End Sub

    Public ReadOnly Property FieldCount As Integer
        Get
            Return Table.Columns.Count
        End Get
    End Property

    Public ReadOnly Property HasRows As Boolean
        Get
            Return Table.Rows.Count > 0
        End Get
    End Property

    Default Public ReadOnly Property Item(index As Integer) As Object
        Get
            Return Table.Rows(Position)(index)
        End Get
    End Property

    Public Function Read() As Boolean
        Position += 1
        Return Position < Table.Rows.Count
    End Function

    Public Sub Close()
    End Sub
End Class

''' <summary>What callers get when the database refuses a statement or the connection.</summary>
Public Class OracleException
    Inherits Common.DbException

    Friend Sub New(inner As NpgsqlException)
        MyBase.New(inner.Message, inner)
    End Sub
End Class
