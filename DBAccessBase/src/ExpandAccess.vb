Namespace Global.DBAccessExpand

    ''' <summary>
    ''' Data-access classes for the programs, one per kind of database, each handing on to the
    ''' Protected members of DBAccessBase.
    ''' </summary>
    Public Class ExpandAccess

        ''' <summary>
        ''' Oracle (kind 0).
        ''' </summary>
        Public Class OraAccess
            Inherits Global.DBAccessBase.DBAccessBase

            ''' <summary>
            ''' Passes kind 0 with the connection string to the base constructor, which keeps both
            ''' for the g members this class calls.
            ''' </summary>
            Public Sub New(strConStr As String)
                MyBase.New(strConStr, 0)
            End Sub

            ''' <summary>
            ''' The tests call these wrappers in one order: DBOpen, BegenTrn, the Execute calls,
            ''' then CommintTrn or RollbackTrn, then DBClose.
            ''' </summary>
            Public Sub DBOpen()
                gOpenDB()
            End Sub

            Public Sub DBClose()
                gCloseDB()
            End Sub

            Public Sub BegenTrn()
                gTranSt()
            End Sub

            Public Sub CommintTrn()
                gCommit()
            End Sub

            Public Sub RollbackTrn()
                gRollback()
            End Sub

            ''' <summary>
            ''' Overload with no bind list, for procedures that take no arguments, such as
            ''' UPDATE_MASTER_DATA_01 in the tests.
            ''' </summary>
            Public Function Execute_S(strProcName As String) As Integer
                Return gExecuteSql_S(strProcName)
            End Function

            Public Function Execute_S(strProcName As String, lstoraBindParameter As List(Of Oracle.ManagedDataAccess.Client.OracleParameter)) As Integer
                Return gExecuteSql_S(strProcName, lstoraBindParameter)
            End Function

            ''' <summary>
            ''' The caller walks the returned reader with Read and then calls Close, as ReadCursor
            ''' in the tests does.
            ''' </summary>
            Public Function ExecuteReader_S(strProcName As String, lstoraBindParameter As List(Of Oracle.ManagedDataAccess.Client.OracleParameter)) As Oracle.ManagedDataAccess.Client.OracleDataReader
                Return gExecuteReader(strProcName, lstoraBindParameter)
            End Function

        End Class

    End Class

End Namespace
