
''' <summary>
''' 更新用ファイル作成 through the form's own Mst_Update_DoWork, on rows the tests inserted.
''' </summary>
Public Class OutMstDataToolTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts in a fresh folder holding
    ''' setting.xml and with the tables refilled by ResetRows.
    ''' </summary>
    Public Sub New()
        NewWorkFolder(True)
        ResetRows()
    End Sub

    ''' <summary>Runs the work of Button1 on a new window with the given check boxes ticked.</summary>
    Private Shared Function RunUpdate(ParamArray intBoxes() As Integer) As DoWorkEventArgs
        Using form As New OutMstDataTool
            ' Showing the form raises its Load event before the work is invoked.
            form.Show()
            ' Box numbers are 1-based, so RunUpdate(3) ticks CheckBox3, and a number outside 1 to
            ' 5 throws.
            Dim checks As CheckBox() = {form.CheckBox1, form.CheckBox2, form.CheckBox3, form.CheckBox4, form.CheckBox5}
            For Each i As Integer In intBoxes
                checks(i - 1).Checked = True
            Next
            Dim e As New DoWorkEventArgs(Nothing)
            ' The handler is a non-public instance method, so it is found and called by reflection
            ' with a worker that reports progress, as the progress dialog supplies one.
            GetType(OutMstDataTool).GetMethod("Mst_Update_DoWork", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {NewWorker(), e})
            ' The form is disposed on leaving the Using block, but e has already been filled in by
            ' the work and is still read afterwards.
            Return e
        End Using
    End Function

    Private Shared Function ReadEntry(zip As ZipFile, strName As String) As MemoryStream
        Dim ms As New MemoryStream
        zip.GetInputStream(zip.GetEntry(strName)).CopyTo(ms)
        ' Rewinding is needed because CopyTo leaves the position at the end, and readers would
        ' otherwise see an empty stream.
        ms.Position = 0
        Return ms
    End Function

    <Fact>
    Public Sub AllBoxesMakeThePasswordZipOfTheWorkbookAndDateTxt()
        Dim e As DoWorkEventArgs = RunUpdate(1, 2, 3, 4, 5)

        Assert.Equal(DialogResult.OK, e.Result)
        ' Each ticked box should leave one MASTER_DATE row, so ticking all five gives DATA_TYPE 1
        ' to 5.
        Assert.Equal({"1", "2", "3", "4", "5"}, Sql("SELECT DATA_TYPE FROM MASTER_DATE ORDER BY 1").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        Using dist As New ZipFile("C:\SELECTION\Output\MSTDATA_UPDATE.zip")
            ' Ordinal order puts "MSTDATA.zip" first because uppercase M sorts before lowercase d.
            Assert.Equal({"MSTDATA.zip", "date.txt"}, dist.Cast(Of ZipEntry).Select(Function(z) z.Name).OrderBy(Function(n) n, StringComparer.Ordinal))
            Dim lines As String() = New StreamReader(ReadEntry(dist, "date.txt")).ReadToEnd().Split({Environment.NewLine}, StringSplitOptions.None)
            ' Seven pieces are five timestamps, the date, then the number used for the password; a
            ' trailing line break would add an empty eighth piece.
            Assert.Equal(7, lines.Length)
            Assert.All(lines.Take(5), Sub(l) Assert.Matches("^\d{4}/\d\d/\d\d \d\d:\d\d:\d\d$", l))
            Assert.Equal(Now.ToString("yyyyMMdd"), lines(5))
            Using inner As New ZipFile(ReadEntry(dist, "MSTDATA.zip"))
                Assert.True(inner.GetEntry("MSTDATA.xlsx").IsCrypted)
                ' The password is rebuilt from the number on line seven and the date on line six
                ' of date.txt.
                inner.Password = SELECTION_COM.LockZIPFilePass(Integer.Parse(lines(6)), lines(5))
                Using book As New XLWorkbook(ReadEntry(inner, "MSTDATA.xlsx"))
                    Dim pull As IXLWorksheet = book.Worksheet("プルダウン用")
                    ' Row is the third DROPDOWN_LIST value plus 2 and column is the second value,
                    ' so ('形', 4, 1, '丸') lands in row 3, column 4.
                    Assert.Equal({"赤", "青", "丸"}, {pull.Cell(3, 2).GetString(), pull.Cell(4, 2).GetString(), pull.Cell(3, 4).GetString()})
                    Assert.Equal({"色", "B", "3", "4", "定義", "D6"}, book.Worksheet("プルダウン定義").Range("A1:F1").Cells().Select(Function(c) c.GetString()))
                    ' Cells come row by row, A2, B2, A3, B3, one row for each EXIST_DATA row.
                    Assert.Equal({"E1", "既設1", "E2", "既設2"}, book.Worksheet("a_既設データ").Range("A2:B3").Cells().Select(Function(c) c.GetString()))
                    Assert.Equal({"C1", "組合せ1"}, book.Worksheet("b_組合せデータ").Range("A2:B2").Cells().Select(Function(c) c.GetString()))
                    Dim master As IXLWorksheet = book.Worksheet("c_マスタデータ")
                    ' The sheet holds the E_MASTER_DATA row, not the M1 and M2 rows of
                    ' MASTER_DATA, checked in its first and fifteenth columns.
                    Assert.Equal({"OLD", "OLD15"}, {master.Cell("A2").GetString(), master.Cell("O2").GetString()})
                End Using
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ASecondRunWithOneBoxLeavesTheOtherSheetsAsTheyWere()
        RunUpdate(1, 2, 3, 4, 5)
        ' Both tables are changed, so only the sheet for the single ticked box should show the
        ' change.
        Sql("UPDATE EXIST_DATA SET ITEM2 = '変更'")
        Sql("UPDATE COMBINATION_DATA SET ITEM2 = '変更'")

        Assert.Equal(DialogResult.OK, RunUpdate(3).Result)

        Using book As New XLWorkbook("C:\SELECTION\Work\MSTDATA.xlsx")
            Assert.Equal("変更", book.Worksheet("b_組合せデータ").Cell("B2").GetString())
            Assert.Equal("既設1", book.Worksheet("a_既設データ").Cell("B2").GetString())
            ' Sheets for unticked boxes keep the values from the first run.
            Assert.Equal("赤", book.Worksheet("プルダウン用").Cell(3, 2).GetString())
        End Using
    End Sub

    <Fact>
    Public Sub TheProgressDialogIsOkOnlyWhenTheWorkSetsOk()
        ' One work sets OK, one cancels with No and one throws.
        Dim works As New List(Of DoWorkEventHandler) From {
            Sub(s, e) e.Result = DialogResult.OK,
            Sub(s, e)
                e.Cancel = True
                e.Result = DialogResult.No
            End Sub,
            Sub(s, e)
                Throw New InvalidOperationException()
            End Sub}
        Dim results As New List(Of DialogResult)
        For Each work As DoWorkEventHandler In works
            Using dialog As New ProgressDialog("作成中", work)
                results.Add(dialog.ShowDialog())
            End Using
        Next
        ' Only a work that sets OK yields OK; both a cancel and an exception yield Cancel, and the
        ' No result is not passed on.
        Assert.Equal(New DialogResult() {DialogResult.OK, DialogResult.Cancel, DialogResult.Cancel}, results.ToArray())
    End Sub

    <Fact>
    Public Sub TheZipPasswordComesFromTheDateAndTheRandomNumberAlone()
        Dim passwords As List(Of String) = Enumerable.Range(0, 10).Select(Function(i) SELECTION_COM.LockZIPFilePass(i, "20261216")).ToList()
        ' Ten numbers with the same date give ten different passwords.
        Assert.Equal(10, passwords.Distinct().Count())
        Assert.Equal(passwords(3), SELECTION_COM.LockZIPFilePass(3, "20261216"))
        ' The same inputs give the same password, while the next day's date changes it.
        Assert.NotEqual(passwords(3), SELECTION_COM.LockZIPFilePass(3, "20261217"))
    End Sub

End Class
