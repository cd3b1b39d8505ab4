' Compile stand-in for Microsoft.Office.Interop.Excel, the COM interop assembly of Excel, which is
' not served here. Excel is a host program reached over COM, and this machine has no COM, so this
' holds only the types and members that FileIO's Excel lines use, as bare declarations. Making an
' Application throws: Excel is not on this machine.

Public Class Application
    Public Sub New()
        Throw New NotSupportedException("Excel is not on this machine.")
    End Sub
    Public Property Visible As Boolean
    Public Property DisplayAlerts As Boolean
    Public Property EnableEvents As Boolean
    Public ReadOnly Property Workbooks As Workbooks
    Public Sub Calculate()
    End Sub
    Public Sub Quit()
    End Sub
End Class

Public Interface Workbooks
    Function Open(Filename As String) As Workbook
    Sub Close()
End Interface

Public Interface Workbook
    ReadOnly Property Sheets As Sheets
    Sub RefreshAll()
    Sub Save()
    Sub Close(Optional SaveChanges As Object = Nothing)
End Interface

Public Interface Sheets
    Inherits IEnumerable
    Default ReadOnly Property Item(Index As Object) As Object
End Interface

Public Interface Worksheet
    ReadOnly Property Name As String
    ReadOnly Property Cells As Range
    ReadOnly Property Rows As Range
    ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
    Sub Unprotect(Optional Password As Object = Nothing)
    Sub Protect(Optional AllowFiltering As Object = Nothing)
End Interface

Public Interface Range
    Default Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
    Property Value As Object
    ReadOnly Property Text As Object
    ReadOnly Property Count As Integer
    ReadOnly Property Row As Integer
    ReadOnly Property [End](Direction As XlDirection) As Range
End Interface

Public Enum XlDirection
    xlUp
End Enum
