' The tests change the current directory (the settings, messages and the program's C:\SELECTION
' paths are read from it), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A working folder of each test's own, and the stand-in database that setting.xml names.
''' </summary>
Friend Module TestSupport

    ''' <summary>
    ''' Makes a new empty folder the current directory, holding the program's setting.xml when asked.
    ''' </summary>
    Function NewWorkFolder(Optional withSetting As Boolean = False) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "outmst-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        If withSetting Then
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "setting.xml"), Path.Combine(dir, "setting.xml"))
        End If
        Directory.SetCurrentDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' The connection string as the form builds it from setting.xml in the current directory.
    ''' </summary>
    Function OraConnectionString() As String
        Dim clsReadSetting As New CommonTool.ReadSettingFile
        Dim clsConstr As New OracleConnectionStringBuilder
        clsConstr.DataSource = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "Source", "")
        clsConstr.UserID = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "UserID", "")
        clsConstr.Password = clsReadSetting.GetIniData("OutMstDataTool", "DBAccessOra", "Password", "")
        Return clsConstr.ConnectionString
    End Function

    ''' <summary>
    ''' Runs SQL text on the stand-in server and returns its rows.
    ''' </summary>
    Function Sql(text As String) As DataTable
        Dim con As New OracleConnection(OraConnectionString())
        con.Open()
        Try
            Dim ds As New DataSet
            Using cmd As New OracleCommand(text, con), da As New OracleDataAdapter(cmd)
                da.Fill(ds)
            End Using
            Return ds.Tables(0)
        Finally
            con.Close()
        End Try
    End Function

    ''' <summary>
    ''' Empties every table, then fills them with one known set of rows.
    ''' </summary>
    Sub ResetRows()
        Sql("TRUNCATE MASTER_DATE, DROPDOWN_LIST, DROPDOWN_DEFINITION, EXIST_DATA, COMBINATION_DATA, MASTER_DATA, E_MASTER_DATA")
        Sql("INSERT INTO DROPDOWN_LIST VALUES ('色', 2, 1, '赤'), ('色', 2, 2, '青'), ('形', 4, 1, '丸')")
        Sql("INSERT INTO DROPDOWN_DEFINITION VALUES ('色', 'B', '3', '4', '定義', 'D6')")
        Sql("INSERT INTO EXIST_DATA VALUES ('E1', '既設1'), ('E2', '既設2')")
        Sql("INSERT INTO COMBINATION_DATA VALUES ('C1', '組合せ1')")
        Sql("INSERT INTO MASTER_DATA SELECT 'M' || i, 'v2', 'v3', 'v4', 'v5', 'v6', 'v7', 'v8', 'v9', 'v10', 'v11', 'v12', 'v13', 'v14', 'v' || (i + 14) FROM generate_series(1, 2) i")
        Sql("INSERT INTO E_MASTER_DATA VALUES ('OLD', '', '', '', '', '', '', '', '', '', '', '', '', '', 'OLD15')")
    End Sub

    ''' <summary>
    ''' A worker as the progress dialog hands it to the work.
    ''' </summary>
    Function NewWorker() As BackgroundWorker
        Return New BackgroundWorker With {.WorkerReportsProgress = True}
    End Function

End Module
