Imports System.IO
Imports DBAccessExpand
Imports Oracle.ManagedDataAccess.Client

''' <summary>
''' Windows Forms screen that reads master data sets from Oracle into one workbook, records each
''' export with UPD_MASTER_DATE, packs the output into archives and opens the output folder after a
''' successful run.
''' </summary>
Public Class OutMstDataTool
    ''' <summary>
    ''' 共通処理クラス
    ''' </summary>
    ''' <remarks></remarks>
    Dim clsComTool As New CommonTool.ComTool

    ''' <summary>
    ''' Name given to InitLog when the form loads. The fetch helpers write their Oracle errors to
    ''' the list opened under this name.
    ''' </summary>
    Private Const ERROR_LIST_NAME As String = "MstErrorList"

    ''' <summary>
    ''' マスタ複製ユーティリティツールエラーリスト
    ''' </summary>
    ''' <remarks>DBエラー情報を出力するエラーリスト</remarks>
    Private Shared gclsMstErrorList As CommonTool.LogTool = New CommonTool.LogTool

    ''' <summary>
    ''' マスタ複製ユーティリティツール画面初期表示処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OutMstDataTool_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'マスタ複製ユーティリティツールエラーリストを初期化する
        gclsMstErrorList = New CommonTool.LogTool
        ' Runs on every form load and replaces the shared instance created by the field
        ' initialiser, so the fetch helpers log to a list that has been initialised with
        ' ERROR_LIST_NAME.
        gclsMstErrorList.InitLog(ERROR_LIST_NAME)

    End Sub

    ''' <summary>
    ''' マスタ更新用ファイル作成処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The starting True is always overwritten by the dialog check below.
        Dim blnResult As Boolean = True

        ' Mst_Update_DoWork is handed to the dialog as its work routine. Only an OK result from
        ' ShowDialog counts as success.
        Dim ProgressForm1 As New ProgressDialog("マスタ更新用ファイル作成", AddressOf Mst_Update_DoWork)
        If (ProgressForm1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
            blnResult = True
        Else
            blnResult = False
        End If

        ' Forms shown with ShowDialog are not disposed when they close, so the dialog is released
        ' here by hand.
        ProgressForm1.Dispose()

        ''<---改訂3 2020/08/21

        ''実行終了時に一度ディレクトリを開かせる
        If blnResult Then
            ' Explorer opens on the output folder only after a successful run. A failed run leaves
            ' it closed.
            System.Diagnostics.Process.Start("EXPLORER.EXE", "C:\SELECTION\Output")
        End If

        '----------------------------
    End Sub

    ''' <summary>
    ''' Runs on the BackgroundWorker passed as sender. It builds an archive password from a random
    ''' digit and today's date, then opens one Oracle transaction. For each checked box it writes a
    ''' sheet into MSTDATA.xlsx and calls UPD_MASTER_DATE. It then compresses the files, writes
    ''' date.txt, compresses again and commits. Any exception rolls back every UPD_MASTER_DATE call
    ''' made in the run.
    ''' </summary>
    Private Sub Mst_Update_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        ' The cast requires that the handler is invoked with its worker as sender. The same worker
        ' is passed on to each Excel writer.
        Dim bwWorker As System.ComponentModel.BackgroundWorker = DirectCast(sender, System.ComponentModel.BackgroundWorker)
        Dim cls As New CommonTool.FileIO
        Dim blnResult As Boolean = False                                   '処理結果

        Dim strSelectionPass As String = String.Empty
        Dim iRandNum As Integer
        Dim RandNum As New Random

        Dim strDate As String = String.Empty
        Dim strDateLog As String = String.Empty

        ' Random.Next(10) returns 0 through 9, so this is always one digit. It feeds the archive
        ' password and is also written as the last line of date.txt.
        iRandNum = RandNum.Next(10)
        ' Eight digits, year then month then day, with no separators. The same string goes into
        ' the password and into date.txt, so both always agree.
        strDate = Now.ToString("yyyyMMdd")
        strDateLog = Now.ToString("yyyy/MM/dd HH:mm:ss")
        ' The password for CompressFile_P comes from the digit and the date, and both of those
        ' inputs are later written into date.txt.
        strSelectionPass = SELECTION_COM.LockZIPFilePass(iRandNum, strDate)

        Dim clsReadSetting As New CommonTool.ReadSettingFile
        Dim clsConstr As New OracleConnectionStringBuilder

        ' The timeout is in seconds. With PersistSecurityInfo set to False, the password is not
        ' kept in the connection string after the connection opens.
        clsConstr.ConnectionTimeout = 120
        clsConstr.PersistSecurityInfo = False
        clsConstr.DataSource = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "Source", "")
        clsConstr.UserID = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "UserID", "")
        clsConstr.Password = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "Password", "")

        ' Using disposes the access object even if DBClose in the Finally block throws.
        Using clsOraDBAcc As New ExpandAccess.OraAccess(clsConstr.ConnectionString)

            Try
                clsOraDBAcc.DBOpen()
                ' One transaction covers every UPD_MASTER_DATE call below. They are committed
                ' together at the end or all rolled back.
                clsOraDBAcc.BegenTrn()

                ''<---改訂3 2020/08/21
                SELECTION_COM.pfOpeFile()

                ' The five checkbox branches are independent and run in order. The first four
                ' write sheets into the same workbook path, so later sheets share that file with
                ' earlier ones.
                If CheckBox1.Checked Then
                    Dim dtDropList As DataTable
                    dtDropList = pfbGetPullDown_List_Data(clsOraDBAcc)
                    cls.SetExcelFromDatatable_Pull_Down_List(dtDropList, "C:\SELECTION\Work\MSTDATA.xlsx", "プルダウン用", bwWorker)

                    Dim dtDropDefinion As DataTable
                    dtDropDefinion = pfbGetPullDown_DEFINITION(clsOraDBAcc)
                    cls.SetExcelFromDatatable_DROPDOWN_DEFINITION(dtDropDefinion, "C:\SELECTION\Work\MSTDATA.xlsx", "プルダウン定義", 1, 1, bwWorker)

                    Dim clsPara As New List(Of OracleParameter)

                    ' Type code 2 marks the drop-down export. The branches below use 3 for
                    ' existing data, 4 for combination data, 5 for master data and 1 for the fifth
                    ' checkbox.
                    clsPara.Add(New OracleParameter("I_TYPE", OracleDbType.NVarchar2, 2, "2", ParameterDirection.Input))
                    clsOraDBAcc.Execute_S("UPD_MASTER_DATE", clsPara)

                End If

                ' Existing data goes to sheet a_既設データ with type code 3.
                If CheckBox2.Checked Then
                    Dim dtBaseData As DataTable
                    dtBaseData = pfbGetEXIST_Data(clsOraDBAcc)
                    cls.SetExcelFromDatatable_EXIST_DATA(dtBaseData, "C:\SELECTION\Work\MSTDATA.xlsx", "a_既設データ", 2, 1, bwWorker)

                    Dim clsPara As New List(Of OracleParameter)
                    clsPara.Add(New OracleParameter("I_TYPE", OracleDbType.NVarchar2, 2, "3", ParameterDirection.Input))
                    clsOraDBAcc.Execute_S("UPD_MASTER_DATE", clsPara)

                End If

                ' Combination data goes to sheet b_組合せデータ with type code 4.
                If CheckBox3.Checked Then
                    Dim dtBaseData As DataTable
                    dtBaseData = pfbGetCOMBINATION_Data(clsOraDBAcc)
                    cls.SetExcelFromDatatable_COMBINATION_DATA(dtBaseData, "C:\SELECTION\Work\MSTDATA.xlsx", "b_組合せデータ", 2, 1, bwWorker)
                    Dim clsPara As New List(Of OracleParameter)
                    clsPara.Add(New OracleParameter("I_TYPE", OracleDbType.NVarchar2, 2, "4", ParameterDirection.Input))
                    clsOraDBAcc.Execute_S("UPD_MASTER_DATE", clsPara)

                End If

                ' Master data goes to sheet c_マスタデータ with type code 5. Button2 ticks this box
                ' after it refreshes that data.
                If CheckBox4.Checked Then
                    Dim dtMasterData As DataTable
                    dtMasterData = pfbGetMst_Data(clsOraDBAcc)
                    cls.SetExcelFromDatatable_MASTER_DATA(dtMasterData, "C:\SELECTION\Work\MSTDATA.xlsx", "c_マスタデータ", 2, 1, bwWorker)
                    Dim clsPara As New List(Of OracleParameter)
                    clsPara.Add(New OracleParameter("I_TYPE", OracleDbType.NVarchar2, 2, "5", ParameterDirection.Input))
                    clsOraDBAcc.Execute_S("UPD_MASTER_DATE", clsPara)

                End If

                ' The fifth checkbox exports nothing. It only records type code 1 through
                ' UPD_MASTER_DATE.
                If CheckBox5.Checked Then
                    Dim clsPara As New List(Of OracleParameter)
                    clsPara.Add(New OracleParameter("I_TYPE", OracleDbType.NVarchar2, 2, "1", ParameterDirection.Input))
                    clsOraDBAcc.Execute_S("UPD_MASTER_DATE", clsPara)

                End If

                ' This runs only after every checked sheet has been written, so the
                ' password-protected compression sees the finished workbook.
                SELECTION_COM.pfReductionFile()

                SELECTION_COM.CompressFile_P(strSelectionPass)

                ''----改訂3<---2020/08/21

                Dim dtLastRun As DataTable
                ' This runs on the same connection and transaction as the UPD_MASTER_DATE calls
                ' above, so Oracle returns data that includes those uncommitted updates.
                dtLastRun = pfbGetLast_Run(clsOraDBAcc)

                ' The old file is deleted first because the writer below opens it in append mode.
                ' Without the delete, lines from earlier runs would pile up.
                SELECTION_COM.pfDelFile("C:\SELECTION\Work\date.txt")

                Using sr As StreamWriter = New StreamWriter("C:\SELECTION\Work\date.txt", True)

                    ' date.txt holds the first column of each last-run row, then the date string,
                    ' then the random digit with no newline after it. For example, rows A and B
                    ' with digit 7 give the lines A, B, the date, 7.
                    For Each oLastRunrow As DataRow In dtLastRun.Rows
                        Dim oLastRunValue = oLastRunrow(0)
                        sr.WriteLine(Convert.ToString(oLastRunValue))
                    Next
                    sr.WriteLine(strDate)
                    sr.Write(iRandNum.ToString)

                End Using

                ' The second compression comes after date.txt is written and before the commit, so
                ' a compression failure also rolls back the update stamps.
                SELECTION_COM.CompressFile()

                ''改訂4<--2020/08/27
                clsOraDBAcc.CommintTrn()
                blnResult = True
            Catch ex As Exception
                ' Rollback undoes the UPD_MASTER_DATE calls of this run. Files already written to
                ' disk are not reverted.
                clsOraDBAcc.RollbackTrn()
                MsgBox("配布データ作成処理で" + ex.ToString + "のエラーが発生", MsgBoxStyle.OkOnly)
                blnResult = False
            Finally
                clsOraDBAcc.DBClose()
            End Try
        End Using

        ' The outcome goes back through DoWorkEventArgs. Failure sets Cancel and the result No,
        ' which ends up as a non-OK result in Button1_Click.
        If blnResult Then
            e.Result = Windows.Forms.DialogResult.OK
        Else
            e.Cancel = True
            e.Result = Windows.Forms.DialogResult.No
        End If

    End Sub

    ''' <summary>
    ''' マスタデータ最新情報更新処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' Same ini keys and connection settings as the export routine, opened as a separate
        ' connection.
        Dim clsReadSetting As New CommonTool.ReadSettingFile
        Dim clsConstr As New OracleConnectionStringBuilder

        clsConstr.ConnectionTimeout = 120
        clsConstr.PersistSecurityInfo = False
        clsConstr.DataSource = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "Source", "")
        clsConstr.UserID = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "UserID", "")
        clsConstr.Password = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "Password", "")

        Using clsOraDBAcc As New ExpandAccess.OraAccess(clsConstr.ConnectionString)

            Try
                clsOraDBAcc.DBOpen()
                clsOraDBAcc.BegenTrn()

                ' UPDATE_MASTER_DATA_01 is called with no parameters inside its own transaction.
                clsOraDBAcc.Execute_S("UPDATE_MASTER_DATA_01")

                clsOraDBAcc.CommintTrn()

                ' The master data box is ticked only after a successful commit, so the next export
                ' includes the refreshed data. On failure the box is left as it was.
                CheckBox4.Checked = True
                MsgBox("E_MASTER_DATA更新処理が完了しました", MsgBoxStyle.OkOnly)

            Catch ex As Exception
                clsOraDBAcc.RollbackTrn()
                MsgBox("E_MASTER_DATA更新処理で" + ex.ToString + "のエラーが発生", MsgBoxStyle.OkOnly)
            Finally

                clsOraDBAcc.DBClose()
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Each fetch helper below follows the same pattern. It calls one package procedure with a
    ''' single ref-cursor output and builds String columns from the reader's field count. It copies
    ''' every row by position. Only an OracleException is logged and rethrown; other exceptions pass
    ''' up without a log entry.
    ''' </summary>
    Private Function pfbGetPullDown_List_Data(ByVal clsOraDBAcc As DBAccessExpand.ExpandAccess.OraAccess) As DataTable

        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Dim clsPara As New List(Of OracleParameter) ' パラメータクリア
        Dim i As Integer

        Try
            strSQL = "SELECT_DROPDOWN_LIST_CURSOR.GET_DROPDOWN_LIST"

            ' The empty list declared above is replaced by the one-parameter list from
            ' pflSetParam_Check.
            clsPara = pflSetParam_Check()

            Dim dr As OracleDataReader = clsOraDBAcc.ExecuteReader_S(strSQL, clsPara)
            Dim iFieldCount As Integer = dr.FieldCount

            ' Column names come from position, not from the cursor's own column names. A cursor
            ' with three fields gives No1, No2 and No3, all typed String.
            For i = 1 To iFieldCount
                Dim strColumnName As String = "No" + i.ToString
                Dim t As Type = Type.GetType("System.String")
                dt.Columns.Add(strColumnName, t)
            Next

            ' If the cursor is empty, the table keeps its columns and has no rows.
            If dr.HasRows Then
                While dr.Read()

                    Dim r As DataRow = dt.NewRow()
                    ' pflGetParam_Check fills the new row from the reader's current record and
                    ' returns it, so it can be added in the same step.
                    dt.Rows.Add(pflGetParam_Check(dr, r))
                End While
            End If
            dr.Close()

        Catch oraExcept As OracleException
            gclsMstErrorList.psLogWright_Free("ドロップダウンリストの取得に失敗しました。" + oraExcept.ToString)
            ' The exception is rethrown to Mst_Update_DoWork, whose Catch rolls back the
            ' transaction and shows the message.
            Throw oraExcept
        End Try

        pfbGetPullDown_List_Data = dt

    End Function

    ''' <summary>
    ''' Same pattern, reading the drop-down definition cursor that is written to sheet プルダウン定義.
    ''' </summary>
    Private Function pfbGetPullDown_DEFINITION(ByVal clsOraDBAcc As DBAccessExpand.ExpandAccess.OraAccess) As DataTable
        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Dim clsPara As New List(Of OracleParameter) ' パラメータクリア
        Dim i As Integer

        Try
            strSQL = "SELECT_DROPDOWN_DEFINITION_CURSOR.GET_DROPDOWN_DEFINITION"
            clsPara = pflSetParam_Check()

            Dim dr As OracleDataReader = clsOraDBAcc.ExecuteReader_S(strSQL, clsPara)
            Dim iFieldCount As Integer = dr.FieldCount

            For i = 1 To iFieldCount
                Dim strColumnName As String = "No" + i.ToString
                Dim t As Type = Type.GetType("System.String")
                dt.Columns.Add(strColumnName, t)
            Next

            If dr.HasRows Then
                While dr.Read()

                    Dim r As DataRow = dt.NewRow()
                    dt.Rows.Add(pflGetParam_Check(dr, r))
                End While
            End If
            dr.Close()

        Catch oraExcept As OracleException
            gclsMstErrorList.psLogWright_Free("ドロップダウンリスト定義の取得に失敗しました。" + oraExcept.ToString)
            Throw oraExcept
        End Try

        pfbGetPullDown_DEFINITION = dt
    End Function
    ''' <summary>
    ''' Same pattern for existing data. Its table becomes sheet a_既設データ.
    ''' </summary>
    Private Function pfbGetEXIST_Data(ByVal clsOraDBAcc As DBAccessExpand.ExpandAccess.OraAccess) As DataTable

        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Dim clsPara As New List(Of OracleParameter) ' パラメータクリア
        Dim i As Integer


        Try
            strSQL = "SELECT_EXIST_DATA_CURSOR.GET_EXIST_DATA"
            clsPara = pflSetParam_Check()

            Dim dr As OracleDataReader = clsOraDBAcc.ExecuteReader_S(strSQL, clsPara)
            Dim iFieldCount As Integer = dr.FieldCount

            For i = 1 To iFieldCount
                Dim strColumnName As String = "No" + i.ToString
                Dim t As Type = Type.GetType("System.String")
                dt.Columns.Add(strColumnName, t)
            Next

            If dr.HasRows Then
                While dr.Read()

                    Dim r As DataRow = dt.NewRow()
                    dt.Rows.Add(pflGetParam_Check(dr, r))
                End While
            End If
            dr.Close()

        Catch oraExcept As OracleException
            gclsMstErrorList.psLogWright_Free("既設データの取得に失敗しました。" + oraExcept.ToString)
            Throw oraExcept
        End Try

        pfbGetEXIST_Data = dt

    End Function
    ''' <summary>
    ''' Same pattern for combination data. Its table becomes sheet b_組合せデータ.
    ''' </summary>
    Private Function pfbGetCOMBINATION_Data(ByVal clsOraDBAcc As DBAccessExpand.ExpandAccess.OraAccess) As DataTable

        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Dim clsPara As New List(Of OracleParameter) ' パラメータクリア
        Dim i As Integer

        Try
            strSQL = "SELECT_COMBINATION_DATA_CURSOR.GET_COMBINATION_DATA"
            clsPara = pflSetParam_Check()

            Dim dr As OracleDataReader = clsOraDBAcc.ExecuteReader_S(strSQL, clsPara)
            Dim iFieldCount As Integer = dr.FieldCount

            For i = 1 To iFieldCount
                Dim strColumnName As String = "No" + i.ToString
                Dim t As Type = Type.GetType("System.String")
                dt.Columns.Add(strColumnName, t)
            Next

            If dr.HasRows Then
                While dr.Read()

                    Dim r As DataRow = dt.NewRow()
                    dt.Rows.Add(pflGetParam_Check(dr, r))
                End While
            End If
            dr.Close()

        Catch oraExcept As OracleException
            gclsMstErrorList.psLogWright_Free("組合せデータの取得に失敗しました。" + oraExcept.ToString)
            Throw oraExcept
        End Try

        pfbGetCOMBINATION_Data = dt

    End Function
    ''' <summary>
    ''' Same pattern, reading the cursor from SELECT_FILTER_DATA_CURSOR.GET_FILTER_DATA.
    ''' </summary>
    Private Function pfbGetFILTER_Data(ByVal clsOraDBAcc As DBAccessExpand.ExpandAccess.OraAccess) As DataTable

        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Dim clsPara As New List(Of OracleParameter) ' パラメータクリア
        Dim i As Integer

        Try
            strSQL = "SELECT_FILTER_DATA_CURSOR.GET_FILTER_DATA"
            clsPara = pflSetParam_Check()

            Dim dr As OracleDataReader = clsOraDBAcc.ExecuteReader_S(strSQL, clsPara)
            Dim iFieldCount As Integer = dr.FieldCount

            For i = 1 To iFieldCount
                Dim strColumnName As String = "No" + i.ToString
                Dim t As Type = Type.GetType("System.String")
                dt.Columns.Add(strColumnName, t)
            Next

            If dr.HasRows Then
                While dr.Read()

                    Dim r As DataRow = dt.NewRow()
                    dt.Rows.Add(pflGetParam_Check(dr, r))
                End While
            End If
            dr.Close()

        Catch oraExcept As OracleException
            gclsMstErrorList.psLogWright_Free("組合せデータの取得に失敗しました。" + oraExcept.ToString)
            Throw oraExcept
        End Try

        pfbGetFILTER_Data = dt

    End Function
    ''' <summary>
    ''' Same pattern for master data. Its table becomes sheet c_マスタデータ.
    ''' </summary>
    Private Function pfbGetMst_Data(ByVal clsOraDBAcc As DBAccessExpand.ExpandAccess.OraAccess) As DataTable

        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Dim clsPara As New List(Of OracleParameter) ' パラメータクリア
        Dim i As Integer

        Try
            strSQL = "SELECT_MASTER_DATA_CURSOR.GET_MASTER_DATA"
            clsPara = pflSetParam_Check()

            Dim dr As OracleDataReader = clsOraDBAcc.ExecuteReader_S(strSQL, clsPara)
            Dim iFieldCount As Integer = dr.FieldCount

            For i = 1 To iFieldCount
                Dim strColumnName As String = "No" + i.ToString
                Dim t As Type = Type.GetType("System.String")
                dt.Columns.Add(strColumnName, t)
            Next

            If dr.HasRows Then
                While dr.Read()

                    Dim r As DataRow = dt.NewRow()
                    dt.Rows.Add(pflGetParam_Check(dr, r))
                End While
            End If
            dr.Close()

        Catch oraExcept As OracleException
            gclsMstErrorList.psLogWright_Free("組合せデータの取得に失敗しました。" + oraExcept.ToString)
            Throw oraExcept
        End Try

        pfbGetMst_Data = dt

    End Function

    ''<--- 改訂3<---2020/08/21

    Private Function pfbGetLast_Run(ByVal clsOraDBAcc As DBAccessExpand.ExpandAccess.OraAccess) As DataTable

        Dim dt As New DataTable
        Dim strSQL As String = String.Empty
        Dim clsPara As New List(Of OracleParameter) ' パラメータクリア
        Dim i As Integer

        Try
            ' Same pattern. Only column No1 of each returned row is later written to date.txt.
            strSQL = "SELECT_LAST_RUN_CURSOR.GET_LAST_RUN"
            clsPara = pflSetParam_Check()

            Dim dr As OracleDataReader = clsOraDBAcc.ExecuteReader_S(strSQL, clsPara)
            Dim iFieldCount As Integer = dr.FieldCount

            For i = 1 To iFieldCount
                Dim strColumnName As String = "No" + i.ToString
                Dim t As Type = Type.GetType("System.String")
                dt.Columns.Add(strColumnName, t)
            Next

            If dr.HasRows Then
                While dr.Read()

                    Dim r As DataRow = dt.NewRow()
                    dt.Rows.Add(pflGetParam_Check(dr, r))
                End While
            End If
            dr.Close()

        Catch oraExcept As OracleException
            gclsMstErrorList.psLogWright_Free("組合せデータの取得に失敗しました。" + oraExcept.ToString)
            Throw oraExcept
        End Try

        pfbGetLast_Run = dt

    End Function

    '----- 改訂3<---2020/08/21

    ''' <summary>
    ''' パラメータ設定処理
    ''' </summary>
    ''' <returns>パラメータ</returns>
    ''' <remarks></remarks>
    Private Function pflSetParam_Check() As List(Of OracleParameter)
        Dim clsPara As New List(Of OracleParameter)

        ' A new list is built on every call, so no parameter object is shared between commands.
        ' Each called procedure returns its rows through this one output ref cursor.
        clsPara.Add(New OracleParameter("O_CURSOR_MST_DATA", OracleDbType.RefCursor, ParameterDirection.Output))

        pflSetParam_Check = clsPara

    End Function

    ''' <summary>
    ''' データ行設定処理
    ''' </summary>
    ''' <param name="dReader">データリーダー</param>
    ''' <param name="dtSelectData">設定先データ行</param>
    ''' <returns>設定後データ行</returns>
    ''' <remarks></remarks>
    Private Function pflGetParam_Check(ByVal dReader As OracleDataReader, ByVal dtSelectData As DataRow) As DataRow

        Dim iLoop As Integer

        ' Values are copied by ordinal, which needs at least FieldCount columns in the row. That
        ' holds because each caller adds one column per reader field.
        For iLoop = 0 To dReader.FieldCount - 1
            dtSelectData.Item(iLoop) = dReader(iLoop)
        Next

        pflGetParam_Check = dtSelectData

    End Function
End Class
