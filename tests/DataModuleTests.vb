Imports System.IO
Imports NPOI.HSSF.UserModel

Public Class DataModuleTests
    ''' <summary>
    ''' Rows count from 1, so rows = 3 gives (1, "因子1", 0.25), (2, "因子2", 0.5), (3, "因子3", 0.75);
    ''' the middle heading is the name passed, which lets each sheet be told apart from the others.
    ''' </summary>
    Private Shared Function Sample(ByVal name As String, ByVal rows As Integer) As DataTable
        Dim table As New DataTable
        table.Columns.Add("健全度", GetType(Integer))
        table.Columns.Add(name, GetType(String))
        table.Columns.Add("値", GetType(Double))
        For i = 1 To rows
            table.Rows.Add(i, name & i, i / 4)
        Next
        Return table
    End Function

    ''' <summary>
    ''' Each call writes to a new GUID-named .xls in the temp folder and reads it back with NPOI, so
    ''' checks see what was actually saved.
    ''' </summary>
    Private Shared Function Saved(ByVal write As Action(Of String)) As HSSFWorkbook
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xls")
        write(file)
        Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
            Return New HSSFWorkbook(stream)
        End Using
    End Function

    ''' <summary>Row 1 holds the headings and each table row follows from row 2, numbers as numbers.</summary>
    Private Shared Sub AssertSheet(ByVal book As HSSFWorkbook, ByVal index As Integer, ByVal table As DataTable)
        Dim sheet = book.GetSheetAt(index)
        Assert.Equal({"健全度", table.Columns(1).ColumnName, "値"}, sheet.GetRow(0).Cells.Select(Function(c) c.StringCellValue))
        ' LastRowNum counts from 0 and the headings sit in row 0, so it equals the number of data
        ' rows; a table with no rows gives 0.
        Assert.Equal(table.Rows.Count, sheet.LastRowNum)
        For i = 0 To table.Rows.Count - 1
            Dim row = sheet.GetRow(i + 1)
            Assert.Equal(CDbl(table.Rows(i)(0)), row.GetCell(0).NumericCellValue)
            Assert.Equal(CStr(table.Rows(i)(1)), row.GetCell(1).StringCellValue)
            Assert.Equal(CDbl(table.Rows(i)(2)), row.GetCell(2).NumericCellValue)
        Next
    End Sub

    <Fact>
    Public Sub OneTableGoesToTheFirstSheet()
        Dim table = Sample("因子", 3)
        Dim book = Saved(Sub(file) xls_from_table(file, table))
        ' A single table still leaves three sheets in the book, with the table on the first.
        Assert.Equal(3, book.NumberOfSheets)
        AssertSheet(book, 0, table)
    End Sub

    <Fact>
    Public Sub AddingSheetsNamesOneSheetPerTableAndDropsOrAddsTheRest()
        Dim one = Saved(Sub(file) xls_from_table_adding_sheet(file, {Sample("A", 2)}, {"推計パラメータ"}, 1))
        Assert.Equal(1, one.NumberOfSheets)
        Assert.Equal("推計パラメータ", one.GetSheetName(0))
        AssertSheet(one, 0, Sample("A", 2))

        Dim names = {"一", "二", "三", "四", "五"}
        ' Select with an index gives table i one row more than i, so sheet 一 gets one row and
        ' sheet 五 five.
        Dim five = Saved(Sub(file) xls_from_table_adding_sheet(file, names.Select(Function(n, i) Sample(n, i + 1)).ToArray, names, 5))
        Assert.Equal(names, Enumerable.Range(0, 5).Select(Function(i) five.GetSheetName(i)))
        For i = 0 To 4
            AssertSheet(five, i, Sample(names(i), i + 1))
        Next
    End Sub

    <Fact>
    Public Sub TablesWithoutRowsKeepTheirHeadings()
        ' With no rows, only the heading row is written and LastRowNum stays 0.
        AssertSheet(Saved(Sub(file) xls_from_table(file, Sample("因子", 0))), 0, Sample("因子", 0))
        Dim tables = {Sample("A", 0), Sample("B", 2)}
        Dim book = Saved(Sub(file) xls_from_table_adding_sheet(file, tables, {"一", "二"}, 2))
        For i = 0 To 1
            AssertSheet(book, i, tables(i))
        Next
    End Sub
End Class
