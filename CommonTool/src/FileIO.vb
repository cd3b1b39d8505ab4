Imports System.IO
Imports System.Text
Imports Excel = Microsoft.Office.Interop.Excel
Imports ExcelDataReader
Imports System.Data
Imports ClosedXML.Excel
Imports System.ComponentModel
Imports ExcelDataReader.ExcelReaderFactory
Imports System.Runtime.InteropServices

Public Class FileIO

    Const SALES_BODY_SHEET As String = "営業関連単品(本体)"
    Const SALES_SET_SHEET As String = "営業関連セット"
    Const SALES_LIGHT_SHEET As String = "営業関連単品(ﾗｲﾄﾕﾆｯﾄ)"
    Const EXAM_SHEET As String = "試験成績書"
    Const BIM_COM_SHEET As String = "共通項目"
    Const BIM_DETAIL_SHEET As String = "組合せ項目"
    Const SALES_INF_SHEET As String = "MOLDIS登録"
    Const NEW_SALES_BODY_SHEET As String = "MOLDIS登録"
    Const NEW_SALES_INFO_SHEET As String = "登録情報"


    ''' <summary>
    ''' ディレクトリ内のファイル一覧を取得
    ''' </summary>
    ''' <param name="strPath"></param>
    ''' <returns>リスト</returns>
    Public Function GetFileList(strPath As String) As List(Of String)
        '戻り値用 Collection オブジェクトの生成
        Dim objResList As New List(Of String)

        For Each strFileName As String In Directory.GetFiles(strPath, "*", SearchOption.TopDirectoryOnly)
            '戻り値用コレクションにファイルを追加
            objResList.Add(strFileName)
        Next

        Return objResList
    End Function

    ''' <summary>
    ''' エクセル単品データフルセット
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <returns></returns>
    Function SetExcelFromDatatable(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Long, lngStartCol As Long,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strTargetPath As String = strFileName
        Dim strInSheetName As String = strSheetname
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing
        Dim intRowIdx As Integer = 0

        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'シートオブジェクト生成
            If getSheetIndex(strInSheetName, objExcelBook.Sheets) > 0 Then
                objExcelSheet = objExcelBook.Sheets(getSheetIndex(strInSheetName, objExcelBook.Sheets))
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If

            '保護解除
            objExcelSheet.Unprotect()

            'データのセット
            intRowIdx = 0
            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then

                        objExcelSheet.Unprotect()
                        objExcelSheet.Cells(intRowIdx + lngStartRow, intColIdx + lngStartCol) = drSetData(intColIdx).ToString

                    End If
                Next
                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next

            objExcelSheet.Cells(1, 7) = "出力日:" & Now.ToString("yyyy/MM/dd")

            'ブック更新
            objExcelBook.RefreshAll()
            objExcelApp.Calculate()
            '保護
            objExcelSheet.Protect(AllowFiltering:=True)

            '保存
            objExcelBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally
            'エクセルオブジェクト解放
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try
        Return blnRet

    End Function

    ''' <summary>
    ''' MOLDIS登録用データフルセット
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <returns></returns>
    Public Function SetExcelFromDatatable_Improvement(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Integer, lngStartCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'データのセット
            intRowIdx = 0
            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then
                        objSheet.Unprotect()
                        Dim lngsetRow As Integer = intRowIdx + lngStartRow
                        Dim lngsetCol As Integer = intColIdx + lngStartCol
                        If drSetData(intColIdx).ToString.Contains("E") Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        ElseIf Not IsNumeric(drSetData(intColIdx).ToString) Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        End If
                        objSheet.Cell(lngsetRow, lngsetCol).Value = drSetData(intColIdx).ToString

                        If drSetData(intColIdx).ToString.Contains("E") Then
                            If objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Number Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If
                        If Not IsNumeric(drSetData(intColIdx).ToString) Then
                            If Not objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If

                    End If
                Next

                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next


            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try
        Return blnRet

    End Function

    ''' <summary>
    ''' select box格納
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function SetExcelFromDatatable_Pull_Down_List(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'データのセット
            intRowIdx = 0

            objSheet.Range("A3:RX100").Clear(XLClearOptions.All)

            For Each drSetData As DataRow In dsSetData.Rows
                Dim lngsetRow As Integer
                Dim lngsetCol As Integer
                If Not IsNumeric(drSetData.Item(1)) Then
                    lngsetCol = 0
                Else
                    lngsetCol = Convert.ToInt32(drSetData.Item(1))
                End If
                If Not IsNumeric(drSetData.Item(2)) Then
                    lngsetRow = 0
                Else
                    lngsetRow = Convert.ToInt32(drSetData.Item(2))
                End If
                If Not drSetData(3).ToString.Equals(String.Empty) Then
                    objSheet.Unprotect()
                    lngsetRow = lngsetRow + 2
                    lngsetCol = lngsetCol
                    If drSetData(3).ToString.Contains("E") Then
                        objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                    ElseIf Not IsNumeric(drSetData(3).ToString) Then
                        objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                    End If

                    objSheet.Cell(lngsetRow, lngsetCol).Value = drSetData(3).ToString

                    If drSetData(3).ToString.Contains("E") Then
                        If objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Number Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                            objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(3).ToString
                        End If
                    End If
                    If Not IsNumeric(drSetData(3).ToString) Then
                        If Not objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                            objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(3).ToString
                        End If
                    End If
                End If

                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next


            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try
        Return blnRet

    End Function

    ''' <summary>
    ''' select box定義
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function SetExcelFromDatatable_DROPDOWN_DEFINITION(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Integer, lngStartCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'データのセット
            intRowIdx = 0

            objSheet.Range("A1:F2000").Clear(XLClearOptions.All)

            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then
                        objSheet.Unprotect()
                        Dim lngsetRow As Integer = intRowIdx + lngStartRow
                        Dim lngsetCol As Integer = intColIdx + lngStartCol
                        If drSetData(intColIdx).ToString.Contains("E") Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        ElseIf Not IsNumeric(drSetData(intColIdx).ToString) Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        End If
                        objSheet.Cell(lngsetRow, lngsetCol).Value = drSetData(intColIdx).ToString

                        If drSetData(intColIdx).ToString.Contains("E") Then
                            If objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Number Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If
                        If Not IsNumeric(drSetData(intColIdx).ToString) Then
                            If Not objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If

                    End If
                Next

                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next


            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try
        Return blnRet

    End Function
    ''' <summary>
    ''' select box定義
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function SetExcelFromDatatable_EXIST_DATA(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Integer, lngStartCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'データのセット
            intRowIdx = 0

            objSheet.Range("A2:B2000").Clear(XLClearOptions.All)

            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then
                        objSheet.Unprotect()
                        Dim lngsetRow As Integer = intRowIdx + lngStartRow
                        Dim lngsetCol As Integer = intColIdx + lngStartCol
                        If drSetData(intColIdx).ToString.Contains("E") Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        ElseIf Not IsNumeric(drSetData(intColIdx).ToString) Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        End If
                        objSheet.Cell(lngsetRow, lngsetCol).Value = drSetData(intColIdx).ToString

                        If drSetData(intColIdx).ToString.Contains("E") Then
                            If objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Number Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If
                        If Not IsNumeric(drSetData(intColIdx).ToString) Then
                            If Not objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If

                    End If
                Next

                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next


            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try
        Return blnRet

    End Function
    ''' <summary>
    ''' 組合せデータ
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function SetExcelFromDatatable_COMBINATION_DATA(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Integer, lngStartCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'データのセット
            intRowIdx = 0

            objSheet.Range("A2:B800000").Clear(XLClearOptions.All)

            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then
                        objSheet.Unprotect()
                        Dim lngsetRow As Integer = intRowIdx + lngStartRow
                        Dim lngsetCol As Integer = intColIdx + lngStartCol
                        If drSetData(intColIdx).ToString.Contains("E") Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        ElseIf Not IsNumeric(drSetData(intColIdx).ToString) Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        End If
                        objSheet.Cell(lngsetRow, lngsetCol).Value = drSetData(intColIdx).ToString

                        If drSetData(intColIdx).ToString.Contains("E") Then
                            If objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Number Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If
                        If Not IsNumeric(drSetData(intColIdx).ToString) Then
                            If Not objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If

                    End If
                Next

                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next


            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try
        Return blnRet

    End Function
    ''' <summary>
    ''' select box定義
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function SetExcelFromDatatable_MASTER_DATA(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Integer, lngStartCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'データのセット
            intRowIdx = 0

            objSheet.Range("A2:O800000").Clear(XLClearOptions.All)

            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then
                        objSheet.Unprotect()
                        Dim lngsetRow As Integer = intRowIdx + lngStartRow
                        Dim lngsetCol As Integer = intColIdx + lngStartCol
                        If drSetData(intColIdx).ToString.Contains("E") Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        ElseIf Not IsNumeric(drSetData(intColIdx).ToString) Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        End If
                        objSheet.Cell(lngsetRow, lngsetCol).Value = drSetData(intColIdx).ToString

                        If drSetData(intColIdx).ToString.Contains("E") Then
                            If objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Number Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If
                        If Not IsNumeric(drSetData(intColIdx).ToString) Then
                            If Not objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If

                    End If
                Next

                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next


            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try
        Return blnRet

    End Function
    '***and Improve old version
    ''' <summary>
    ''' MOLDIS登録用データフルセット
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <returns></returns>
    Public Function SetExcelFromDatatable_ImprovementOld(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Integer, lngStartCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'データのセット
            intRowIdx = 0
            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then
                        objSheet.Unprotect()
                        Dim lngsetRow As Integer = intRowIdx + lngStartRow
                        Dim lngsetCol As Integer = intColIdx + lngStartCol
                        If drSetData(intColIdx).ToString.Contains("E") Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        ElseIf Not IsNumeric(drSetData(intColIdx).ToString) Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        End If
                        objSheet.Cell(lngsetRow, lngsetCol).Value = drSetData(intColIdx).ToString

                        If drSetData(intColIdx).ToString.Contains("E") Then
                            If objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Number Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If

                    End If
                Next

                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next


            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try
        Return blnRet

    End Function
    ''' <summary>
    ''' //貼付してはいけない項目これらの値データ貼付　
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="lngEndRow"></param>
    ''' <param name="lngEndCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function SetExcelDataBurnish(strFileName As String, strSheetname As String,
                              lngStartRow As Integer, lngStartCol As Integer, lngEndRow As Integer, lngEndCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            '下線部（そのまま) 貼付　ーの設定
            objSheet.Range(objSheet.Cell(lngStartRow, lngStartCol), objSheet.Cell(lngEndRow, lngEndCol)).Delete(XLShiftDeletedCells.ShiftCellsUp)


            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally


            GC.Collect()
        End Try
        Return blnRet

    End Function

#Region "MOLDIS登録用データフルセット  2019/11v2　 保護ついた"
    Public Function SetExcelFromDatatable_Improvement_WithProtect(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Integer, lngStartCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim intRowIdx As Integer = 0
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try

            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'データのセット
            intRowIdx = 0
            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then
                        objSheet.Unprotect()
                        Dim lngsetRow As Integer = intRowIdx + lngStartRow
                        Dim lngsetCol As Integer = intColIdx + lngStartCol
                        If drSetData(intColIdx).ToString.Contains("E") Then
                            objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                        End If
                        objSheet.Cell(lngsetRow, lngsetCol).Value = drSetData(intColIdx).ToString

                        If drSetData(intColIdx).ToString.Contains("E") Then
                            If objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Number Then
                                objSheet.Cell(lngsetRow, lngsetCol).DataType = XLDataType.Text
                                objSheet.Cell(lngsetRow, lngsetCol).Value = "'" & drSetData(intColIdx).ToString
                            End If
                        End If

                    End If
                Next


                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next

            '保護
            objSheet.Protect()
            '保存
            objBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally


            GC.Collect()
        End Try
        Return blnRet

    End Function
#End Region

    ''' <summary>
    ''' シートのカットオフ
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function CutoffExcelSheet(strFileName As String, strSheetname As String,
                                  ByRef bw As BackgroundWorker) As Boolean

        CutoffExcelSheet = False

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim objSheet As IXLWorksheet = Nothing

        Try
            Dim objBook As New XLWorkbook(strFileName)
            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objBook.Worksheets) > 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objBook.Worksheets) = 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objBook.Worksheets))
            Else
                Exit Function
            End If

            objSheet.Unprotect()
            objSheet.Delete()

            objBook.Save()
            blnRet = True
        Catch ex As Exception
            Throw ex
        Finally
            GC.Collect()
        End Try
        Return blnRet

    End Function

    ''' <summary>
    ''' シートのコピーfunction 2020/05/08
    ''' </summary>
    ''' <param name="strFileNameFrom"></param>
    ''' <param name="strFileNameTo"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function CopyExcelSheet(strFileNameFrom As String,
                                    strFileNameTo As String,
                                    strSheetname As String,
                                  ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strInSheetName As String = strSheetname

        Dim objSheet As IXLWorksheet = Nothing


        Try
            'templateからSheetを選択
            Dim objTemplateBook As New XLWorkbook(strFileNameFrom)
            Dim objDestinationBook As New XLWorkbook(strFileNameTo)

            'シートオブジェクト生成
            If getSheetIndex2(strInSheetName, objTemplateBook.Worksheets) > 0 Then
                objSheet = objTemplateBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objTemplateBook.Worksheets))
            ElseIf getSheetIndex2(strInSheetName, objTemplateBook.Worksheets) = 0 Then
                objSheet = objTemplateBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strInSheetName, objTemplateBook.Worksheets))
            Else
                objSheet = objTemplateBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objTemplateBook.Worksheets))
            End If

            '保護解除
            objSheet.Unprotect()

            'Add the template sheet to the new workbook
            objSheet.CopyTo(objDestinationBook, objSheet.Name)

            'New workbookを保存する
            objDestinationBook.Save()
            blnRet = True
        Catch ex As Exception
            Throw ex
        Finally
            GC.Collect()
        End Try
        Return blnRet

    End Function


#Region "00000000000000000OLD VERSION-Backup: Do not edit from here"
    ''' <summary>
    ''' エクセル単品データフルセット
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <returns></returns>
    Function SetExcelFromDatatable(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Long, lngStartCol As Long) As Boolean

        Dim blnRet As Boolean = False
        Dim strTargetPath As String = strFileName
        Dim strInSheetName As String = strSheetname
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing
        Dim intRowIdx As Integer = 0

        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'シートオブジェクト生成
            If getSheetIndex(strInSheetName, objExcelBook.Sheets) > 0 Then
                objExcelSheet = objExcelBook.Sheets(getSheetIndex(strInSheetName, objExcelBook.Sheets))
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If

            '保護解除
            objExcelSheet.Unprotect()

            'データのセット
            intRowIdx = 0
            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then

                        objExcelSheet.Unprotect()
                        objExcelSheet.Cells(intRowIdx + lngStartRow, intColIdx + lngStartCol) = drSetData(intColIdx).ToString

                    End If
                Next
                intRowIdx = intRowIdx + 1
            Next

            objExcelSheet.Cells(1, 7) = "出力日:" & Now.ToString("yyyy/MM/dd")

            'ブック更新
            objExcelBook.RefreshAll()
            objExcelApp.Calculate()
            '保護
            objExcelSheet.Protect(AllowFiltering:=True)
            '保存
            objExcelBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally
            'エクセルオブジェクト解放
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try
        Return blnRet

    End Function

    ''' <summary>
    ''' BIM製品名一致行へのデータセット
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Function SetExcelFromBIMSEQ(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Long, lngStartCol As Long,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strTargetPath As String = strFileName
        Dim strInSheetName As String = strSheetname
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing

        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'シートオブジェクト生成
            If getSheetIndex(strInSheetName, objExcelBook.Sheets) > 0 Then
                objExcelSheet = objExcelBook.Sheets(getSheetIndex(strInSheetName, objExcelBook.Sheets))
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If

            '保護解除
            objExcelSheet.Unprotect()

            'データのセット
            For Each drSetData As DataRow In dsSetData.Rows
                For intRowIdx As Integer = 0 To dsSetData.Rows.Count - 1
                    If objExcelSheet.Cells(intRowIdx + lngStartRow, 70).value = drSetData(74).ToString Then
                        objExcelSheet.Unprotect()
                        objExcelSheet.Cells(intRowIdx + lngStartRow, 2) = drSetData(101).ToString
                    End If
                Next
            Next

            'ブック更新
            objExcelBook.RefreshAll()
            objExcelApp.Calculate()
            '保護
            objExcelSheet.Protect(AllowFiltering:=True)
            '保存
            objExcelBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally
            'エクセルオブジェクト解放
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try
        Return blnRet

    End Function

    ''' <summary>
    ''' BIM製品名一致行へのデータセット（製品名で絞込み）
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Function SetExcelFromBIMSEQ2(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Long, lngStartCol As Long,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strTargetPath As String = strFileName
        Dim strInSheetName As String = strSheetname
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing

        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'シートオブジェクト生成
            If getSheetIndex(strInSheetName, objExcelBook.Sheets) > 0 Then
                objExcelSheet = objExcelBook.Sheets(getSheetIndex(strInSheetName, objExcelBook.Sheets))
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If

            '保護解除
            objExcelSheet.Unprotect()

            'データのセット
            For intRowIdx As Integer = 0 To dsSetData.Rows.Count - 1
                Dim strProductName As String = CStr(objExcelSheet.Cells(intRowIdx + lngStartRow, 70).value)
                For Each drSetData As DataRow In dsSetData.Select(" BIM_PRODUCT_NAME ='" & Replace(strProductName, "'", "''") & "'")
                    If objExcelSheet.Cells(intRowIdx + lngStartRow, 70).value = drSetData(74).ToString Then
                        objExcelSheet.Unprotect()
                        objExcelSheet.Cells(intRowIdx + lngStartRow, 2) = drSetData(101).ToString
                    End If
                Next
            Next

            'ブック更新
            objExcelBook.RefreshAll()
            objExcelApp.Calculate()
            '保護
            objExcelSheet.Protect(AllowFiltering:=True)
            '保存
            objExcelBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally
            'エクセルオブジェクト解放
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try
        Return blnRet

    End Function
#End Region

    ''' <summary>
    ''' Pickの後の貼付データ　2019/10/22
    ''' </summary>
    ''' <param name="dsSetData"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <returns></returns>
    Function SetExcelFromDatatablePostscript(dsSetData As DataTable,
                              strFileName As String, strSheetname As String,
                              lngStartRow As Long, lngStartCol As Long,
                              intKeyCol As Integer,
                              ByRef bw As BackgroundWorker) As Boolean

        Dim blnRet As Boolean = False
        Dim strTargetPath As String = strFileName
        Dim strInSheetName As String = strSheetname
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing
        Dim intRowIdx As Integer = 0

        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'シートオブジェクト生成
            If getSheetIndex(strInSheetName, objExcelBook.Sheets) > 0 Then
                objExcelSheet = objExcelBook.Sheets(getSheetIndex(strInSheetName, objExcelBook.Sheets))
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If

            '保護解除
            objExcelSheet.Unprotect()

            Dim lngLastRow As Long = objExcelSheet.Range(ConvertToLetter(intKeyCol + lngStartCol) & objExcelSheet.Rows.Count).End(Excel.XlDirection.xlUp).Row

            lngStartRow = objExcelSheet.Range(ConvertToLetter(intKeyCol + lngStartCol) & objExcelSheet.Rows.Count).End(Excel.XlDirection.xlUp).Row + 1
            'データのセット
            intRowIdx = 0

            For Each drSetData As DataRow In dsSetData.Rows
                For intColIdx As Integer = 0 To dsSetData.Columns.Count - 1
                    If Not drSetData(intColIdx).ToString.Equals(String.Empty) Then

                        objExcelSheet.Unprotect()
                        objExcelSheet.Cells(intRowIdx + lngStartRow, intColIdx + lngStartCol) = drSetData(intColIdx).ToString

                    End If
                Next

                intRowIdx = intRowIdx + 1
                bw.ReportProgress(dsSetData.Columns.Count, strFileName & "書き込み：" & intRowIdx & "／" & dsSetData.Rows.Count & "行出力完了")
            Next

            objExcelSheet.Cells(1, 7) = "出力日:" & Now.ToString("yyyy/MM/dd")

            '保護
            objExcelSheet.Protect()
            '保存
            objExcelBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally
            'エクセルオブジェクト解放
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try
        Return blnRet

    End Function

    ''' <summary>
    ''' エクセル単一セットデータフルセット
    ''' </summary>
    ''' <param name="strInText"></param>
    ''' <param name="strFileName"></param>
    ''' <param name="strSheetname"></param>
    ''' <param name="lngRowCnt"></param>
    ''' <param name="lngColCnt"></param>
    ''' <returns></returns>
    Function SetExcelCel(strInText As String,
                         strFileName As String, strSheetname As String,
                        lngRowCnt As Long, lngColCnt As Long) As Boolean

        Dim blnRet As Boolean = False
        Dim strTargetPath As String = strFileName
        Dim strInSheetName As String = strSheetname
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing

        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'シートオブジェクト生成
            If getSheetIndex(strInSheetName, objExcelBook.Sheets) > 0 Then
                objExcelSheet = objExcelBook.Sheets(getSheetIndex(strInSheetName, objExcelBook.Sheets))
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If

            '保護解除
            objExcelSheet.Unprotect()

            '設定
            If Not strInText.Equals(String.Empty) Then
                objExcelSheet.Cells(lngRowCnt, lngColCnt) = strInText
            End If

            '保護
            objExcelSheet.Protect()
            '保存
            objExcelBook.Save()
            blnRet = True
        Catch ex As Exception

            Throw ex
        Finally
            'エクセルオブジェクト解放
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try
        Return blnRet

    End Function
    ''' <summary>
    ''' エクセルデータデータテーブルセット
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="intKeyCol"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngEndRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="lngEndCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function GetExcelToDatatable(strFileName As String, intReadTime As Integer,
                                        intKeyCol As Integer,
                                        lngStartRow As Long, lngEndRow As Long,
                                        lngStartCol As Long, lngEndCol As Long,
                                        ByRef bw As BackgroundWorker) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objRange As Excel.Range = Nothing


        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'データ開始行取得
            If intReadTime = 0 Then
                'データ開始行取得
                If getSheetIndex(SALES_BODY_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(SALES_BODY_SHEET, objExcelBook.Sheets))
                ElseIf getSheetIndex(SALES_SET_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(SALES_SET_SHEET, objExcelBook.Sheets))
                ElseIf getSheetIndex(SALES_LIGHT_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(SALES_LIGHT_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            ElseIf intReadTime = 1 Then
                If getSheetIndex(EXAM_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(EXAM_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            ElseIf intReadTime = 2 Then
                If getSheetIndex(BIM_COM_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(BIM_COM_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            ElseIf intReadTime = 3 Then
                If getSheetIndex(BIM_DETAIL_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(BIM_DETAIL_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If


            strOutSheetName = objExcelSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim lngRowCnt As Long
            Dim lngColCnt As Long
            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            lngRowCnt = objExcelSheet.Range(ConvertToLetter(CType(intKeyCol + lngStartCol, Integer)) & objExcelSheet.Rows.Count).End(Excel.XlDirection.xlUp).Row
            If lngRowCnt > lngEndRow Then
                lngRowCnt = lngEndRow
            End If
            'データ取得
            For row As Long = lngStartRow To lngRowCnt
                drW = wkDt.NewRow()
                For col As Long = lngStartCol To lngEndCol
                    If Not IsNothing(objRange) Then
                        Marshal.ReleaseComObject(objRange)
                    End If
                    objRange = objExcelSheet.Cells(row, col)
                    strBuff = objRange.Text.ToString()
                    drW(col.ToString()) = strBuff
                    If col = intKeyCol + lngStartCol Then
                        If strBuff.Equals(String.Empty) Then
                            Exit For
                        End If
                    End If
                Next
                bw.ReportProgress(CType(lngEndCol, Integer), strFileName & "取得：" & row & "取得完了")
                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally
            '********************************************************************
            ' レンジ開放
            '********************************************************************
            If Not IsNothing(objRange) Then
                Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try

        Return retDt
    End Function


    ''' <summary>
    ''' エクセルデータデータテーブルセット
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="intKeyCol"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngEndRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="lngEndCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function GetExcelToDatatable_New(strFileName As String, intReadTime As Integer,
                                        intKeyCol As Integer,
                                        lngStartRow As Long, lngEndRow As Long,
                                        lngStartCol As Long, lngEndCol As Long,
                                        ByRef bw As BackgroundWorker, ByRef blnUpdateflg As Boolean) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objRange As Excel.Range = Nothing


        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'データ開始行取得
            If intReadTime = 0 Then
                'データ開始行取得
                If getSheetIndex(NEW_SALES_BODY_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(NEW_SALES_BODY_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If


            strOutSheetName = objExcelSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim lngRowCnt As Long
            Dim lngColCnt As Long
            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            lngRowCnt = objExcelSheet.Range(ConvertToLetter(CType(intKeyCol + lngStartCol, Integer)) & objExcelSheet.Rows.Count).End(Excel.XlDirection.xlUp).Row
            If lngRowCnt > lngEndRow Then
                lngRowCnt = lngEndRow
            End If
            Dim eof As Boolean = False
            'データ取得
            For row As Long = lngStartRow To lngRowCnt
                drW = wkDt.NewRow()
                For col As Long = lngStartCol To lngEndCol
                    If Not IsNothing(objRange) Then
                        Marshal.ReleaseComObject(objRange)
                    End If
                    objRange = objExcelSheet.Cells(row, col)
                    strBuff = objRange.Text.ToString()
                    drW(col.ToString()) = strBuff
                    If col = intKeyCol + lngStartCol Then
                        If strBuff.Equals(String.Empty) Then
                            eof = True
                            Exit For
                        End If
                    End If

                Next
                If eof Then
                    Exit For
                End If
                bw.ReportProgress(CType(lngEndCol, Integer), strFileName & "取得：" & row & "取得完了")
                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally
            '********************************************************************
            ' レンジ開放
            '********************************************************************
            If Not IsNothing(objRange) Then
                Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try

        Return retDt
    End Function
    ''' <summary>
    ''' エクセルデータデータテーブルセット
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="intKeyCol"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngEndRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="lngEndCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function GetExcelToDatatable_Improvement(strFileName As String, intReadTime As Integer,
                                        intKeyCol As Integer,
                                        lngStartRow As Long, lngEndRow As Long,
                                        lngStartCol As Long, lngEndCol As Long,
                                        ByRef bw As BackgroundWorker, ByRef blnUpdateflg As Boolean) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty

        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try
            Dim lngRowCnt As Long
            'workbookを開く
            Dim objBook As New XLWorkbook(strFileName, XLEventTracking.Disabled)

            'データ開始行取得
            If intReadTime = 0 Then
                'データ開始行取得
                If getSheetIndex2(NEW_SALES_BODY_SHEET, objBook.Worksheets) >= 0 Then
                    objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(NEW_SALES_BODY_SHEET, objBook.Worksheets))
                Else
                    objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
                End If
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If


            strOutSheetName = objSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            If Not IsNothing(objSheet.LastRowUsed) Then
                lngRowCnt = objSheet.LastRowUsed.RowNumber
            End If
            If lngRowCnt > lngEndRow Then
                lngRowCnt = lngEndRow
            End If
            Dim eof As Boolean = False
            'データ取得
            For row As Integer = CType(lngStartRow, Integer) To CType(lngRowCnt, Integer)
                drW = wkDt.NewRow()
                For col As Integer = CType(lngStartCol, Integer) To CType(lngEndCol, Integer)
                    strBuff = CType(objSheet.Cell(row, col).Value, String)
                    drW(col.ToString()) = strBuff
                    If col = intKeyCol + lngStartCol Then
                        If strBuff.Equals(String.Empty) Then
                            eof = True
                            Exit For
                        End If
                    End If
                Next
                If eof Then
                    Exit For
                End If
                bw.ReportProgress(CType(lngEndCol, Integer), strFileName & "取得：" & row & "取得完了")
                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try

        Return retDt
    End Function
    Public Function GetExcelToDatatable_Improvement2(strFileName As String, intReadTime As Integer,
                                        intKeyCol As Integer,
                                        lngStartRow As Long, lngEndRow As Long,
                                        lngStartCol As Long, lngEndCol As Long,
                                        ByRef bw As BackgroundWorker, ByRef blnUpdateflg As Boolean) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty

        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Try
            Dim lngRowCnt As Long
            'workbookを開く
            Dim objBook As New XLWorkbook(strFileName)

            'データ開始行取得
            If intReadTime = 0 Then
                'データ開始行取得
                If getSheetIndex2(NEW_SALES_BODY_SHEET, objBook.Worksheets) >= 0 Then
                    objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(NEW_SALES_BODY_SHEET, objBook.Worksheets))
                Else
                    objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
                End If
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If


            strOutSheetName = objSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            If Not IsNothing(objSheet.LastRowUsed) Then
                lngRowCnt = objSheet.LastRowUsed.RowNumber
            End If
            If lngRowCnt > lngEndRow Then
                lngRowCnt = lngEndRow
            End If
            Dim eof As Boolean = False
            'データ取得
            For row As Integer = CType(lngStartRow, Integer) To CType(lngRowCnt, Integer)
                drW = wkDt.NewRow()
                For col As Integer = CType(lngStartCol, Integer) To CType(lngEndCol, Integer)
                    strBuff = CType(objSheet.Cell(row, col).Value, String)
                    drW(col.ToString()) = strBuff
                    If col = intKeyCol + lngStartCol Then
                        If strBuff.Equals(String.Empty) Then
                            eof = True
                            Exit For
                        End If
                    End If
                Next
                If eof Then
                    Exit For
                End If
                bw.ReportProgress(CType(lngEndCol, Integer), strFileName & "取得：" & row & "取得完了")
                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try

        Return retDt
    End Function


    ''' <summary>
    ''' エクセルデータデータテーブルセット
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="intKeyCol"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngEndRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="lngEndCol"></param>
    ''' <param name="bw"></param>
    ''' <returns></returns>
    Public Function GetExcelToDatatable_New2(strFileName As String, intReadTime As Integer,
                                        intKeyCol As Integer,
                                        lngStartRow As Long, lngEndRow As Long,
                                        lngStartCol As Long, lngEndCol As Long,
                                        ByRef bw As BackgroundWorker, ByRef blnUpdateflg As Boolean,
                                      Optional intRequiredCol1 As Integer = 0,
                                      Optional intRequiredCol2 As Integer = 0,
                                      Optional intRequiredCol3 As Integer = 0,
                                      Optional intRequiredCol4 As Integer = 0,
                                      Optional intRequiredCol5 As Integer = 0,
                                      Optional intRequiredCol6 As Integer = 0,
                                      Optional intRequiredCol7 As Integer = 0,
                                      Optional intRequiredCol8 As Integer = 0,
                                      Optional intRequiredCol9 As Integer = 0,
                                      Optional intRequiredCol10 As Integer = 0) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty

        Dim objSheet As IXLWorksheet = Nothing
        Dim objRange As IXLCell = Nothing

        Try
            Dim lngRowCnt As Long
            'workbookを開く
            Dim objBook As New XLWorkbook(strTargetPath)

            'データ開始行取得
            If intReadTime = 0 Then
                'データ開始行取得
                If getSheetIndex2(NEW_SALES_BODY_SHEET, objBook.Worksheets) >= 0 Then
                    objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(NEW_SALES_BODY_SHEET, objBook.Worksheets))
                Else
                    objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
                End If
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If


            strOutSheetName = objSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            If Not IsNothing(objSheet.LastRowUsed) Then
                lngRowCnt = objSheet.LastRowUsed.RowNumber
            End If
            If lngRowCnt > lngEndRow Then
                lngRowCnt = lngEndRow
            End If
            Dim eof As Boolean = False
            'データ取得
            For row As Integer = CType(lngStartRow, Integer) To CType(lngRowCnt, Integer)
                drW = wkDt.NewRow()
                For col As Integer = CType(lngStartCol, Integer) To CType(lngEndCol, Integer)
                    objRange = objSheet.Cell(row, col)
                    If blnUpdateflg = True Then
                        If col = intKeyCol + lngStartCol OrElse
                            col = intRequiredCol1 + lngStartCol OrElse
                            col = intRequiredCol2 + lngStartCol OrElse
                            col = intRequiredCol3 + lngStartCol OrElse
                            col = intRequiredCol4 + lngStartCol OrElse
                            col = intRequiredCol5 + lngStartCol OrElse
                            col = intRequiredCol6 + lngStartCol OrElse
                            col = intRequiredCol7 + lngStartCol OrElse
                            col = intRequiredCol8 + lngStartCol OrElse
                            col = intRequiredCol9 + lngStartCol OrElse
                        col = intRequiredCol10 + lngStartCol Then
                            strBuff = CType(objRange.Value, String)
                            drW(col.ToString()) = strBuff
                            If col = intKeyCol + lngStartCol Then
                                If strBuff.Equals(String.Empty) Then
                                    eof = True
                                    Exit For
                                End If
                            End If
                        ElseIf objRange.Style.Fill.BackgroundColor = XLColor.FromArgb(100, 255, 100) Then
                            strBuff = CType(objRange.Value, String)
                            If strBuff.Length = 0 Then
                                strBuff = "_NULL_"
                            End If
                            drW(col.ToString()) = strBuff
                            If col = intKeyCol + lngStartCol Then
                                If strBuff.Equals(String.Empty) Then
                                    eof = True
                                    Exit For
                                End If
                            End If
                        End If
                    Else
                        strBuff = CType(objRange.Value, String)
                        drW(col.ToString()) = strBuff
                        If col = intKeyCol + lngStartCol Then
                            If strBuff.Equals(String.Empty) Then
                                eof = True
                                Exit For
                            End If
                        End If
                    End If
                Next
                If eof Then
                    Exit For
                End If
                bw.ReportProgress(CType(lngEndCol, Integer), strFileName & "取得：" & row & "取得完了")
                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try

        Return retDt
    End Function
    ''' <summary>
    ''' エクセルデータデータテーブルセット
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngEndRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="lngEndCol"></param>
    ''' <returns></returns>
    Public Function GetExcelToDatatable_Person(strFileName As String, lngStartRow As Long, lngEndRow As Long, lngStartCol As Long, lngEndCol As Long) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty

        Dim objSheet As IXLWorksheet = Nothing

        Try
            Dim lngRowCnt As Long
            'workbookを開く
            Dim objBook As New XLWorkbook(strFileName)

            'シートオブジェクト生成
            If getSheetIndex2(NEW_SALES_INFO_SHEET, objBook.Worksheets) >= 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(NEW_SALES_INFO_SHEET, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If

            strOutSheetName = objSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            If Not IsNothing(objSheet.LastRowUsed) Then
                lngRowCnt = objSheet.LastRowUsed.RowNumber
            End If
            If lngRowCnt > lngEndRow Then
                lngRowCnt = lngEndRow
            End If
            'データ取得
            For row As Integer = CType(lngStartRow, Integer) To CType(lngRowCnt, Integer)
                drW = wkDt.NewRow()
                For col As Integer = CType(lngStartCol, Integer) To CType(lngEndCol, Integer)
                    strBuff = CType(objSheet.Cell(row, col).Value, String)
                    drW(col.ToString()) = strBuff

                Next

                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try

        Return retDt
    End Function
    ''' <summary>
    ''' エクセルデータデータテーブルセット
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <returns></returns>
    Public Function GetExcelToDatatable_general(strFileName As String, strSheetName As String, intKeyCol As Integer,
                                    lngStartRow As Long, lngEndRow As Long,
                                    lngStartCol As Long, lngEndCol As Long,
                                    ByRef bw As BackgroundWorker, Optional ByVal blnKeyLook As Boolean = True) As DataTable

        Dim retDt As New DataTable
        Dim objSheet As IXLWorksheet = Nothing

        'Encoding をSJISに指定
        Dim encSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("shift-jis")
        'Encoding をunicodeに指定
        Dim encuni As System.Text.Encoding = System.Text.Encoding.Unicode

        Dim lngRowCnt As Long
        Dim intCtr As Integer = 0

        Try

            'workbookを開く
            Dim objBook As New XLWorkbook(strFileName)

            'シートオブジェクト生成
            If getSheetIndex2(strSheetName, objBook.Worksheets) >= 0 Then
                objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(strSheetName, objBook.Worksheets))
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If
            strSheetName = objSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strSheetName)
            Dim drW As DataRow

            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            If Not IsNothing(objSheet.LastRowUsed) Then
                lngRowCnt = objSheet.LastRowUsed.RowNumber
            End If
            If lngRowCnt > lngEndRow Then
                lngRowCnt = lngEndRow
            End If
            Dim blnEof As Boolean = False
            'データ取得
            For row As Integer = CType(lngStartRow, Integer) To CType(lngRowCnt, Integer)
                drW = wkDt.NewRow()
                For col As Integer = CType(lngStartCol, Integer) To CType(lngEndCol, Integer)
                    strBuff = CType(objSheet.Cell(row, col).Value, String)
                    drW(col.ToString()) = strBuff
                    If col = intKeyCol + lngStartCol Then
                        If strBuff.Equals(String.Empty) Then
                            If blnKeyLook Then
                                blnEof = True
                                Exit For
                            End If
                        End If
                    End If
                Next
                If blnEof Then
                    Exit For
                End If
                bw.ReportProgress(CType(lngEndCol, Integer), strFileName & "取得：" & row & "取得完了")
                wkDt.Rows.Add(drW)
                intCtr = intCtr + 1
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try

        Return retDt
    End Function
    Public Function ReadExcelData(strFileName As String) As DataSet

        ReadExcelData = New DataSet()

        Try
            Using fileStream As Object = File.Open(strFileName, FileMode.Open, FileAccess.Read)
                Using excelReader As IExcelDataReader = ExcelReaderFactory.CreateReader(fileStream)
                    ReadExcelData = excelReader.AsDataSet()
                End Using
            End Using
        Catch ex As Exception
            ReadExcelData = Nothing
        End Try

    End Function
    ''' <summary>
    ''' エクセルデータデータテーブルセット
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngEndRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="lngEndCol"></param>
    ''' <returns></returns>
    Public Function GetExcelToDatatableNoKey(strFileName As String, intReadTime As Integer,
                                        lngStartRow As Long, lngEndRow As Long,
                                        lngStartCol As Long, lngEndCol As Long) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objRange As Excel.Range = Nothing

        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'データ開始行取得
            If intReadTime = 0 Then
                'データ開始行取得
                If getSheetIndex(SALES_BODY_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(SALES_BODY_SHEET, objExcelBook.Sheets))
                ElseIf getSheetIndex(SALES_SET_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(SALES_SET_SHEET, objExcelBook.Sheets))
                ElseIf getSheetIndex(SALES_LIGHT_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(SALES_LIGHT_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            ElseIf intReadTime = 1 Then
                If getSheetIndex(EXAM_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(EXAM_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            ElseIf intReadTime = 2 Then
                If getSheetIndex(BIM_COM_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(BIM_COM_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            ElseIf intReadTime = 3 Then
                If getSheetIndex(BIM_DETAIL_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(BIM_DETAIL_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            ElseIf intReadTime = 4 Then
                If getSheetIndex(SALES_INF_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(SALES_INF_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If


            strOutSheetName = objExcelSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            'データ取得
            For row As Long = lngStartRow To lngEndRow
                drW = wkDt.NewRow()
                For col As Long = lngStartCol To lngEndCol
                    If Not IsNothing(objRange) Then
                        Marshal.ReleaseComObject(objRange)
                    End If
                    objRange = objExcelSheet.Cells(row, col)
                    strBuff = objRange.Text.ToString()
                    drW(col.ToString()) = strBuff
                Next
                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally
            '********************************************************************
            ' レンジ開放
            '********************************************************************
            If Not IsNothing(objRange) Then
                Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try

        Return retDt
    End Function
    ''' <summary>
    ''' MOLDIS登録用　ファイル　中情報チェック　情報エクセルデータデータテーブルセット
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="lngStartRow"></param>
    ''' <param name="lngEndRow"></param>
    ''' <param name="lngStartCol"></param>
    ''' <param name="lngEndCol"></param>
    ''' <returns></returns>
    Public Function GetNewExcelToDatatableCheckInf(strFileName As String, intReadTime As Integer,
                                        lngStartRow As Long, lngEndRow As Long,
                                        lngStartCol As Long, lngEndCol As Long) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty
        Dim objExcelApp As Excel.Application = Nothing
        Dim objExcelBooks As Excel.Workbooks = Nothing
        Dim objExcelBook As Excel.Workbook = Nothing
        Dim objExcelSheet As Excel.Worksheet = Nothing
        Dim objRange As Excel.Range = Nothing

        Try
            '新規エクセルオブジェクト生成
            objExcelApp = New Excel.Application()
            objExcelApp.Visible = False
            objExcelApp.DisplayAlerts = False
            objExcelApp.EnableEvents = False
            objExcelBooks = objExcelApp.Workbooks
            objExcelBook = objExcelBooks.Open(strTargetPath)
            'データ開始行取得
            If intReadTime = 0 Then
                'データ開始行取得
                If getSheetIndex(NEW_SALES_BODY_SHEET, objExcelBook.Sheets) > 0 Then
                    objExcelSheet = objExcelBook.Sheets(getSheetIndex(NEW_SALES_BODY_SHEET, objExcelBook.Sheets))
                Else
                    objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
                End If
            Else
                objExcelSheet = objExcelBook.Sheets(getFirstSheetIndex(objExcelBook.Sheets))
            End If


            strOutSheetName = objExcelSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            'データ取得
            For row As Long = lngStartRow To lngEndRow
                drW = wkDt.NewRow()
                For col As Long = lngStartCol To lngEndCol
                    If Not IsNothing(objRange) Then
                        Marshal.ReleaseComObject(objRange)
                    End If
                    objRange = objExcelSheet.Cells(row, col)
                    strBuff = objRange.Text.ToString()
                    drW(col.ToString()) = strBuff
                Next
                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally
            '********************************************************************
            ' レンジ開放
            '********************************************************************
            If Not IsNothing(objRange) Then
                Marshal.ReleaseComObject(objRange)
                objRange = Nothing
            End If
            '********************************************************************
            ' シート開放
            '********************************************************************
            If Not IsNothing(objExcelSheet) Then
                Marshal.ReleaseComObject(objExcelSheet)
                objExcelSheet = Nothing
            End If
            '********************************************************************
            ' ブック開放
            '********************************************************************
            If Not IsNothing(objExcelBook) Then
                objExcelBook.Close(False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBook)
                objExcelBook = Nothing
            End If
            '********************************************************************
            ' ブックコレクション開放
            '********************************************************************
            If Not IsNothing(objExcelBooks) Then
                objExcelBooks.Close()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelBooks)
                objExcelBooks = Nothing
            End If
            '********************************************************************
            ' エクセルアプリケーション解放
            '********************************************************************
            If Not IsNothing(objExcelApp) Then
                objExcelApp.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(objExcelApp)
                objExcelApp = Nothing
            End If
            GC.Collect()
        End Try

        Return retDt
    End Function
    Public Function GetNewExcelToDatatableCheckInf2(strFileName As String, intReadTime As Integer,
                                        lngStartRow As Long, lngEndRow As Long,
                                        lngStartCol As Long, lngEndCol As Long) As DataTable

        Dim retDt As New DataTable
        Dim strTargetPath As String = strFileName
        Dim strOutSheetName As String = String.Empty

        Dim objSheet As IXLWorksheet = Nothing

        Try
            Dim lngRowCnt As Long
            'workbookを開く
            Dim objBook As New XLWorkbook(strFileName)
            'データ開始行取得
            If intReadTime = 0 Then
                'データ開始行取得
                If getSheetIndex2(NEW_SALES_BODY_SHEET, objBook.Worksheets) >= 0 Then
                    objSheet = objBook.Worksheets.ElementAtOrDefault(getSheetIndex2(NEW_SALES_BODY_SHEET, objBook.Worksheets))
                Else
                    objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
                End If
            Else
                objSheet = objBook.Worksheets.ElementAtOrDefault(getFirstSheetIndex2(objBook.Worksheets))
            End If


            strOutSheetName = objSheet.Name
            '表示データテーブル作成
            Dim wkDt As New DataTable(strOutSheetName)
            Dim drW As DataRow

            Dim strBuff As String
            'カラム追加
            For col As Long = lngStartCol To lngEndCol
                wkDt.Columns.Add(col.ToString())
            Next

            If Not IsNothing(objSheet.LastRowUsed) Then
                lngRowCnt = objSheet.LastRowUsed.RowNumber
            End If
            If lngRowCnt > lngEndRow Then
                lngRowCnt = lngEndRow
            End If
            'データ取得
            For row As Integer = CType(lngStartRow, Integer) To CType(lngRowCnt, Integer)
                drW = wkDt.NewRow()
                For col As Integer = CType(lngStartCol, Integer) To CType(lngEndCol, Integer)
                    strBuff = CType(objSheet.Cell(row, col).Value, String)
                    drW(col.ToString()) = strBuff

                Next

                wkDt.Rows.Add(drW)
            Next

            retDt = wkDt
        Catch ex As Exception

            Throw ex
        Finally

            GC.Collect()
        End Try

        Return retDt
    End Function

#Region "シートインデックス取得"
    Private Function getSheetIndex(sheetName As String, shs As Excel.Sheets) As Integer

        Dim idx As Integer = 0
        For Each itm As Excel.Worksheet In shs
            If sheetName = itm.Name Then
                Return idx + 1
            End If

            idx = idx + 1
        Next

        Return 0

    End Function
    Private Function getSheetIndex2(sheetName As String, shs As IXLWorksheets) As Integer

        Dim idx As Integer = 0
        For Each itm As IXLWorksheet In shs
            If sheetName = itm.Name Then
                Return idx
            End If

            idx = idx + 1
        Next

        Return -1

    End Function

#End Region

#Region "ブックの一番先頭シートのインデックス取得"
    Private Function getFirstSheetIndex(shs As Excel.Sheets) As Integer

        Dim idx As Integer = 0
        For Each itm As Excel.Worksheet In shs
            If Not IsNothing(itm.Name) Then
                Return idx + 1
            End If
            idx = idx + 1
        Next

        Return 0

    End Function
    Private Function getFirstSheetIndex2(shs As IXLWorksheets) As Integer

        Dim idx As Integer = 0
        For Each itm As IXLWorksheet In shs
            If Not IsNothing(itm.Name) Then
                Return idx
            End If
            idx = idx + 1
        Next

        Return 0

    End Function
#End Region

#Region "パーツ定義"

    ''' <summary>
    ''' データタイプ決定
    ''' </summary>
    ''' <param name="strInValue"></param>
    ''' <returns></returns>
    Public Function GetTypeCode(strInValue As String) As String
        Dim retTypeCode As String = String.Empty
        If IsDate(strInValue) Then
            retTypeCode = "yyyy/mm/dd"
        ElseIf IsNumeric(strInValue) Then
            retTypeCode = "#,###"
        Else
            retTypeCode = "@"
        End If

        Return retTypeCode
    End Function

#End Region
    Shared Function ConvertToLetter(ColIndex As Integer) As String
        Dim retLetter As String = String.Empty
        Try
            Dim iAlpha As Integer
            Dim iRemainder As Integer

            If ColIndex > 702 Then
                iAlpha = CType(Int((ColIndex - 26 - 1) / 676), Integer)
            End If
            iRemainder = CType(Int((ColIndex - (iAlpha * 26 * 26) - 1) / 26), Integer)

            Dim strColLetterItem3 As Integer = ColIndex - (iAlpha * 26 * 26) - (iRemainder * 26)
            If iAlpha > 0 Then
                retLetter = Chr(iAlpha + 64)
            End If
            If iRemainder > 0 Then
                retLetter = retLetter + Chr(iRemainder + 64)
            End If
            If strColLetterItem3 > 0 Then
                retLetter = retLetter + Chr(strColLetterItem3 + 64)
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return retLetter
    End Function
End Class
