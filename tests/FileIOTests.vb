''' <summary>
''' FileIO over ClosedXML and ExcelDataReader, on workbooks the tests make.
''' </summary>
Public Class FileIOTests

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so each Fact makes its own NewWorkFolder call for
    ''' the books it creates.
    ''' </summary>
    Private ReadOnly cls As New CommonTool.FileIO
    Private ReadOnly strDir As String = NewWorkFolder()

    ''' <summary>A workbook of the given sheets, each cell given as sheet, address, value.</summary>
    Private Function MakeBook(strName As String, strSheets As String(), ParamArray cells()() As String) As String
        ' Sheets are added in array order, so index 1 is strSheets(0); each cell's first item must
        ' name one of those sheets.
        Using book As New XLWorkbook()
            For Each strSheet As String In strSheets
                book.Worksheets.Add(strSheet)
            Next
            For Each cell As String() In cells
                book.Worksheet(cell(0)).Cell(cell(1)).Value = cell(2)
            Next
            book.SaveAs(Path.Combine(strDir, strName))
        End Using
        Return Path.Combine(strDir, strName)
    End Function

    ''' <summary>
    ''' Every column is a String named No1 to No(intColumns); a row array longer than intColumns
    ''' makes Rows.Add throw.
    ''' </summary>
    Private Shared Function Table(intColumns As Integer, ParamArray rows()() As String) As DataTable
        Dim dt As New DataTable
        For i As Integer = 1 To intColumns
            dt.Columns.Add("No" & i, GetType(String))
        Next
        For Each row As String() In rows
            dt.Rows.Add(row)
        Next
        Return dt
    End Function

    <Fact>
    Public Sub WritersKeepENotationAndWordsAsTextAndNumbersAsNumbers()
        Dim strBook As String = MakeBook("w.xlsx", {"first", "data"}, {"data", "C9", "old"})
        ' With 2 and 1, the first row {"1E5","abc"} lands in A2:B2 and the second row {"123",""}
        ' in A3:B3.
        Assert.True(cls.SetExcelFromDatatable_EXIST_DATA(Table(2, {"1E5", "abc"}, {"123", ""}), strBook, "data", 2, 1, NewWorker()))

        Using book As New XLWorkbook(strBook)
            Dim sheet As IXLWorksheet = book.Worksheet("data")
            ' 1E5 would read as 100000 if stored as a number, so it must stay text; plain digits
            ' such as 123 become a number.
            Assert.Equal(XLDataType.Text, sheet.Cell("A2").DataType)
            Assert.Equal("1E5", sheet.Cell("A2").GetString())
            Assert.Equal(XLDataType.Text, sheet.Cell("B2").DataType)
            Assert.Equal(XLDataType.Number, sheet.Cell("A3").DataType)
            Assert.Equal(123.0, sheet.Cell("A3").GetDouble())
            ' An empty string leaves the cell empty, and the writer leaves C9, outside the written
            ' range, and the first sheet untouched.
            Assert.True(sheet.Cell("B3").IsEmpty())
            Assert.Equal("old", sheet.Cell("C9").GetString())
            Assert.True(book.Worksheet("first").IsEmpty())
        End Using
    End Sub

    <Fact>
    Public Sub PullDownListWritesEachValueAtItsColumnAndRowPlusTwo()
        Dim strBook As String = MakeBook("p.xlsx", {"list"}, {"list", "A1", "title"}, {"list", "C50", "old"})
        ' Each row is label, column, row and value, and the value goes at row plus two: {L,2,3,v}
        ' writes v at row 5, column 2, and {L,1,1,w} writes w at row 3, column 1.
        cls.SetExcelFromDatatable_Pull_Down_List(Table(4, {"L", "2", "3", "v"}, {"L", "1", "1", "w"}, {"L", "3", "1", ""}), strBook, "list", NewWorker())

        Using book As New XLWorkbook(strBook)
            Dim sheet As IXLWorksheet = book.Worksheet("list")
            Assert.Equal("v", sheet.Cell(5, 2).GetString())
            Assert.Equal("w", sheet.Cell(3, 1).GetString())
            Assert.Equal("title", sheet.Cell("A1").GetString())
            ' C50's old value is gone while A1's title survives, so the writer clears the list
            ' area below the top rows before writing.
            Assert.True(sheet.Cell("C50").IsEmpty())
        End Using
    End Sub

    <Fact>
    Public Sub TheGeneralReaderStopsAtTheFirstEmptyKeyUnlessToldNot()
        Dim strBook As String = MakeBook("r.xlsx", {"one", "two"}, {"two", "A1", "k1"}, {"two", "B1", "x"}, {"two", "B2", "y"}, {"two", "A3", "k3"})

        ' The table takes the sheet's name. Row 2's key cell A2 is empty, so reading stops there
        ' and only k1|x comes back, even though row 3 has a key.
        Dim dt As DataTable = cls.GetExcelToDatatable_general(strBook, "two", 0, 1, 10, 1, 2, NewWorker())
        Assert.Equal("two", dt.TableName)
        Assert.Equal({"k1|x"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)))

        ' The trailing False keeps rows with an empty key, giving |y for row 2 and k3| for row 3.
        ' Rows 4 to 10 are empty and are not returned.
        dt = cls.GetExcelToDatatable_general(strBook, "two", 0, 1, 10, 1, 2, NewWorker(), False)
        Assert.Equal({"k1|x", "|y", "k3|"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "|" & r(1)))
    End Sub

    <Fact>
    Public Sub New2ReadsKeyAndRequiredColumnsAndOnlyGreenCellsOfTheRest()
        Dim strBook As String = MakeBook("n.xlsx", {"MOLDIS登録"},
            {"MOLDIS登録", "A1", "k1"}, {"MOLDIS登録", "B1", "plain"}, {"MOLDIS登録", "C1", "green"}, {"MOLDIS登録", "D1", "req"},
            {"MOLDIS登録", "A2", "k2"}, {"MOLDIS登録", "A4", "k4"})
        Using book As New XLWorkbook(strBook)
            ' Only C1:C2 get the green fill of 100, 255, 100, so in column C they are the cells
            ' the colour check accepts.
            book.Worksheet(1).Range("C1:C2").Style.Fill.BackgroundColor = XLColor.FromArgb(100, 255, 100)
            book.Save()
        End Using

        ' With True and 3, the plain B1 is dropped because it is not green, the green C1 is read,
        ' and D1 is read as required. The green but empty C2 comes back as _NULL_, while B2 and D2
        ' are empty strings. Row 3's empty key ends the read, so k4 is never reached.
        Dim dt As DataTable = cls.GetExcelToDatatable_New2(strBook, 0, 0, 1, 10, 1, 4, NewWorker(), True, 3)
        Assert.Equal({"k1||green|req", "k2||_NULL_|"}, dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))

        ' With False there is no colour check: every column is read as it stands, and the empty C2
        ' gives an empty string, not _NULL_.
        dt = cls.GetExcelToDatatable_New2(strBook, 0, 0, 1, 10, 1, 4, NewWorker(), False)
        Assert.Equal({"k1|plain|green|req", "k2|||"}, dt.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Sub

    <Fact>
    Public Sub SheetOperationsDeleteCellsCutSheetsAndCopySheets()
        Dim strBook As String = MakeBook("s.xlsx", {"keep", "cut"}, {"keep", "A1", "a1"}, {"keep", "A2", "a2"}, {"keep", "A3", "a3"})
        Dim strDest As String = MakeBook("d.xlsx", {"other"})

        ' Deleting the single cell at row 1, column 1 of keep moves the cells below up, so A1 then
        ' holds a2 and A2 holds a3.
        Assert.True(cls.SetExcelDataBurnish(strBook, "keep", 1, 1, 1, 1, NewWorker()))
        Assert.True(cls.CutoffExcelSheet(strBook, "cut", NewWorker()))
        ' A sheet name that is not in the book gives False instead of throwing.
        Assert.False(cls.CutoffExcelSheet(strBook, "missing", NewWorker()))
        ' The copy goes after the destination's existing sheet and is made after the delete, so
        ' its A2 holds a3.
        Assert.True(cls.CopyExcelSheet(strBook, strDest, "keep", NewWorker()))

        Using book As New XLWorkbook(strBook)
            Assert.Equal({"keep"}, book.Worksheets.Select(Function(s) s.Name))
            Assert.Equal("a2", book.Worksheet("keep").Cell("A1").GetString())
        End Using
        Using book As New XLWorkbook(strDest)
            Assert.Equal({"other", "keep"}, book.Worksheets.Select(Function(s) s.Name))
            Assert.Equal("a3", book.Worksheet("keep").Cell("A2").GetString())
        End Using
    End Sub

    <Fact>
    Public Sub ReadExcelDataGivesEverySheet()
        Dim strBook As String = MakeBook("e.xlsx", {"first", "second"}, {"first", "A1", "f"}, {"second", "B2", "s"})

        Dim ds As DataSet = cls.ReadExcelData(strBook)

        Assert.Equal({"first", "second"}, ds.Tables.Cast(Of DataTable).Select(Function(t) t.TableName))
        Assert.Equal("f", ds.Tables("first").Rows(0)(0))
        ' Indexes start at A1 even where A1 is empty, so B2 of the second sheet is Rows(1)(1).
        Assert.Equal("s", ds.Tables("second").Rows(1)(1))
        ' A path that does not exist gives Nothing, not an exception or an empty DataSet.
        Assert.Null(cls.ReadExcelData(Path.Combine(strDir, "missing.xlsx")))
    End Sub

    <Fact>
    Public Sub FileListAndColumnLettersAndTypeCodes()
        Directory.CreateDirectory(Path.Combine(strDir, "sub"))
        File.WriteAllText(Path.Combine(strDir, "a.txt"), "")
        ' Only files are listed, each with its full path; the sub folder is left out.
        Assert.Equal({Path.Combine(strDir, "a.txt")}, cls.GetFileList(strDir))

        ' Bijective base 26: 26 is Z and 27 is AA; 702 = 26*26+26 is ZZ and 703 is AAA; 1378 =
        ' 676+676+26 is AZZ, and 1379 is BAA.
        Assert.Equal({"A", "Z", "AA", "AZ", "ZZ", "AAA", "AZZ", "BAA"},
                     {1, 26, 27, 52, 702, 703, 1378, 1379}.Select(Function(i) CommonTool.FileIO.ConvertToLetter(i)))
        ' Text that looks like a date gets a date format, digits get a thousands-separated number
        ' format, and anything else gets the text format @.
        Assert.Equal({"yyyy/mm/dd", "#,###", "@"}, {"2020/01/02", "1234", "abc"}.Select(Function(s) cls.GetTypeCode(s)))
    End Sub

End Class
