' Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0 with Excel 8.0), a Windows
' component that Mono's System.Data.OleDb can't reach. It takes the place of the framework's
' OleDb classes in this program and reads the .xls sheet with NPOI, as Jet gives it: with HDR=Yes
' row 1 names the columns, a column of numbers comes as Double, other cells as String and empty
' cells as DBNull.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace Global.System.Data.OleDb
    Public Class OleDbConnection
        Public Property ConnectionString As String = ""

        ''' <summary>The value of one key of the connection string, e.g. Data Source.</summary>
        Friend Function Part(ByVal key As String) As String
            For Each item As String In ConnectionString.Split(";"c)
                Dim kv() As String = item.Split(New Char() {"="c}, 2)
                If kv.Length = 2 AndAlso kv(0).Trim(" "c, """"c).Equals(key, StringComparison.OrdinalIgnoreCase) Then Return kv(1).Trim(" "c, """"c)
            Next
            Return ""
        End Function
    End Class

    Public Class OleDbCommand
        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
    End Class

    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        ''' <summary>Reads the sheet named as [Name$] in the command text into a new table of ds.</summary>
        Public Function Fill(ByVal ds As DataSet) As Integer
            Dim file As String = SelectCommand.Connection.Part("Data Source")
            Dim text As String = SelectCommand.CommandText
            Dim start As Integer = text.IndexOf("["c) + 1
            Dim sheetName As String = text.Substring(start, text.IndexOf("$]", start) - start)
            Dim header As Boolean = Not SelectCommand.Connection.ConnectionString.Replace(" ", "").ToUpperInvariant().Contains("HDR=NO")
            If Not IO.File.Exists(file) Then Throw New FileNotFoundException("ファイル '" & file & "' が見つかりません。", file)

            Dim book As HSSFWorkbook
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                book = New HSSFWorkbook(stream)
            End Using
            Dim sheet As ISheet = book.GetSheet(sheetName)
            If sheet Is Nothing Then Throw New InvalidOperationException("シート '" & sheetName & "' が '" & file & "' にありません。")

            ' Cell values row by row; the widest row sets the column count.
            Dim rows As New List(Of Object())
            Dim width As Integer = 0
            For r As Integer = sheet.FirstRowNum To sheet.LastRowNum
                Dim row As IRow = sheet.GetRow(r)
                Dim cells(If(row Is Nothing, 0, Math.Max(CInt(row.LastCellNum), 0)) - 1) As Object
                For c As Integer = 0 To cells.Length - 1
                    cells(c) = CellValue(row.GetCell(c))
                Next
                If (r = sheet.FirstRowNum AndAlso header) OrElse Array.Exists(cells, Function(v) v IsNot DBNull.Value) Then
                    rows.Add(cells)
                    width = Math.Max(width, cells.Length)
                End If
            Next

            Dim table As DataTable = ds.Tables.Add("Table")
            Dim first As Integer = If(header, 1, 0)
            For c As Integer = 0 To width - 1
                Dim name As String = "F" & (c + 1).ToString
                If header AndAlso rows.Count > 0 AndAlso c < rows(0).Length AndAlso rows(0)(c) IsNot DBNull.Value Then name = rows(0)(c).ToString
                Dim numeric As Boolean = True
                For r As Integer = first To rows.Count - 1
                    If c < rows(r).Length AndAlso rows(r)(c) IsNot DBNull.Value AndAlso Not TypeOf rows(r)(c) Is Double Then numeric = False
                Next
                table.Columns.Add(name, If(numeric, GetType(Double), GetType(String)))
            Next
            For r As Integer = first To rows.Count - 1
                Dim dr As DataRow = table.NewRow()
                For c As Integer = 0 To rows(r).Length - 1
                    dr(c) = If(rows(r)(c) Is DBNull.Value OrElse table.Columns(c).DataType Is GetType(Double), rows(r)(c), rows(r)(c).ToString)
                Next
                table.Rows.Add(dr)
            Next
            Return table.Rows.Count
        End Function

        Private Shared Function CellValue(ByVal cell As ICell) As Object
            If cell Is Nothing Then Return DBNull.Value
            Dim kind As CellType = If(cell.CellType = CellType.Formula, cell.CachedFormulaResultType, cell.CellType)
            Select Case kind
                Case CellType.Numeric
                    Return cell.NumericCellValue
                Case CellType.String
                    If cell.StringCellValue = "" Then Return DBNull.Value
                    Return cell.StringCellValue
                Case CellType.Boolean
                    Return cell.BooleanCellValue.ToString
                Case Else
                    Return DBNull.Value
            End Select
        End Function
    End Class
End Namespace
