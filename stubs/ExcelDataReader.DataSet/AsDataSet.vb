' Stand-in for ExcelDataReader.DataSet, which is not served here: AsDataSet reads every sheet of an
' IExcelDataReader into a DataSet, one DataTable per sheet named after the sheet, one row per row read.

Public Module ExcelDataReaderExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function AsDataSet(reader As IExcelDataReader) As DataSet
        Dim ds As New DataSet
        reader.Reset()
        Do
            Dim table As New DataTable(reader.Name)
            For i As Integer = 0 To reader.FieldCount - 1
                table.Columns.Add("Column" & i, GetType(Object))
            Next
            While reader.Read()
                Dim row As DataRow = table.NewRow()
                For i As Integer = 0 To reader.FieldCount - 1
                    row(i) = If(reader.GetValue(i), DBNull.Value)
                Next
                table.Rows.Add(row)
            End While
            ds.Tables.Add(table)
        Loop While reader.NextResult()
        Return ds
    End Function
End Module
