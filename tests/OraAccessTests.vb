''' <summary>
''' DBAccessBase through OraAccess against the stand-in server, parameters bound as the form binds them.
''' </summary>
Public Class OraAccessTests

    Public Sub New()
        ' xUnit builds a new instance for each Fact, so each Fact gets its own work folder and
        ' runs ResetRows before it touches the database.
        NewWorkFolder(True)
        ResetRows()
    End Sub

    Private Shared Function CursorParam() As List(Of OracleParameter)
        ' The cursor is an output parameter: the procedure fills it, and ExecuteReader_S hands
        ' back its rows.
        Return New List(Of OracleParameter) From {New OracleParameter("O_CURSOR_MST_DATA", OracleDbType.RefCursor, ParameterDirection.Output)}
    End Function

    Private Shared Function TypeParam(strType As String) As List(Of OracleParameter)
        ' Size 2 is passed as the form passes it; the input is the type code the procedure works
        ' on.
        Return New List(Of OracleParameter) From {New OracleParameter("I_TYPE", OracleDbType.NVarchar2, 2, strType, ParameterDirection.Input)}
    End Function

    ''' <summary>Each row read as the form reads it, its fields joined by |.</summary>
    Private Shared Function ReadCursor(db As ExpandAccess.OraAccess, strProcName As String) As List(Of String)
        Dim rows As New List(Of String)
        ' Each cursor is read to the end and closed before the next call on the same connection.
        Dim dr As OracleDataReader = db.ExecuteReader_S(strProcName, CursorParam())
        While dr.Read()
            Dim fields As New List(Of String)
            For i As Integer = 0 To dr.FieldCount - 1
                fields.Add(Convert.ToString(dr(i)))
            Next
            rows.Add(String.Join("|", fields))
        End While
        dr.Close()
        Return rows
    End Function

    <Fact>
    Public Sub EachCursorProcedureReturnsTheRowsInOrder()
        Using db As New ExpandAccess.OraAccess(OraConnectionString())
            db.DBOpen()
            db.BegenTrn()
            ' The expected lists fix both the field order of each row and the order of the rows
            ' the procedure returns.
            Assert.Equal({"色|2|1|赤", "色|2|2|青", "形|4|1|丸"}, ReadCursor(db, "SELECT_DROPDOWN_LIST_CURSOR.GET_DROPDOWN_LIST"))
            Assert.Equal({"色|B|3|4|定義|D6"}, ReadCursor(db, "SELECT_DROPDOWN_DEFINITION_CURSOR.GET_DROPDOWN_DEFINITION"))
            Assert.Equal({"E1|既設1", "E2|既設2"}, ReadCursor(db, "SELECT_EXIST_DATA_CURSOR.GET_EXIST_DATA"))
            Assert.Equal({"C1|組合せ1"}, ReadCursor(db, "SELECT_COMBINATION_DATA_CURSOR.GET_COMBINATION_DATA"))
            ' The master row has fifteen fields with only the first and last set, so the empty
            ' fields between them show as a run of bars.
            Assert.Equal({"OLD||||||||||||||OLD15"}, ReadCursor(db, "SELECT_MASTER_DATA_CURSOR.GET_MASTER_DATA"))
            db.CommintTrn()
            db.DBClose()
        End Using
    End Sub

    <Fact>
    Public Sub UpdMasterDateSetsOnlyItsOwnTypeAndLastRunListsThemInTypeOrder()
        ' The seeded type 5 row, dated 2001, lets the test show that updating type 3 leaves other
        ' types alone.
        Sql("INSERT INTO MASTER_DATE VALUES ('5', '2001-02-03 04:05:06')")
        Using db As New ExpandAccess.OraAccess(OraConnectionString())
            db.DBOpen()
            db.BegenTrn()
            ' Type 3 gets the current time. LAST_RUN lists 3 before 5, so the new stamp comes
            ' first and the seeded one second, both as yyyy/MM/dd HH:mm:ss.
            db.Execute_S("UPD_MASTER_DATE", TypeParam("3"))
            Dim lastRun As List(Of String) = ReadCursor(db, "SELECT_LAST_RUN_CURSOR.GET_LAST_RUN")
            db.CommintTrn()
            db.DBClose()
            Assert.Equal(2, lastRun.Count)
            Assert.Matches("^" & Now.ToString("yyyy/MM/dd") & " \d\d:\d\d:\d\d$", lastRun(0))
            Assert.Equal("2001/02/03 04:05:06", lastRun(1))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateMasterData01ReplacesEMasterDataWithTheMasterRows()
        Using db As New ExpandAccess.OraAccess(OraConnectionString())
            db.DBOpen()
            db.BegenTrn()
            db.Execute_S("UPDATE_MASTER_DATA_01")
            db.CommintTrn()
            db.DBClose()
        End Using
        ' Read after the commit and DBClose, so the rows show what the procedure left in the
        ' table.
        Dim rows As DataTable = Sql("SELECT ITEM1, ITEM15 FROM E_MASTER_DATA ORDER BY ITEM1")
        ' The OLD row is gone, and M1 and M2 replace it, each with its own ITEM15 value.
        Assert.Equal({"M1|v15", "M2|v16"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)))
    End Sub

    <Fact>
    Public Sub RollbackLeavesNothingBehind()
        Using db As New ExpandAccess.OraAccess(OraConnectionString())
            db.DBOpen()
            db.BegenTrn()
            db.Execute_S("UPDATE_MASTER_DATA_01")
            db.Execute_S("UPD_MASTER_DATE", TypeParam("2"))
            ' Both changes sit in one transaction, so the rollback removes the MASTER_DATE row and
            ' keeps OLD as the only master row.
            db.RollbackTrn()
            db.DBClose()
        End Using
        Assert.Equal(0, Sql("SELECT * FROM MASTER_DATE").Rows.Count)
        Assert.Equal("OLD", Sql("SELECT ITEM1 FROM E_MASTER_DATA").Rows.Cast(Of DataRow).Single()(0))
    End Sub

    <Fact>
    Public Sub AMissingProcedureReachesTheCallerAsOracleException()
        Using db As New ExpandAccess.OraAccess(OraConnectionString())
            db.DBOpen()
            db.BegenTrn()
            ' Both the plain call and the cursor call report the database error as
            ' OracleException; RollbackTrn then ends the failed transaction before the close.
            Assert.Throws(Of OracleException)(Function() db.Execute_S("NO_SUCH_PROCEDURE"))
            Assert.Throws(Of OracleException)(Function() db.ExecuteReader_S("NO_SUCH_PACKAGE.GET_NOTHING", CursorParam()))
            db.RollbackTrn()
            db.DBClose()
        End Using
    End Sub

End Class
