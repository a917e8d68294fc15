' Stand-in for Excel automation (CreateObject("Excel.Application")), which needs Excel and COM
' on Windows. CreateObject finds this class by its ProgId. It keeps the cells that DataModule
' writes and SaveAs writes them to a real .xls with NPOI: numbers as numbers, text as text.
Imports System.IO
Imports System.Runtime.InteropServices
Imports NPOI.HSSF.UserModel

Namespace Excel
    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Workbooks As New Workbooks
        ''' <summary>Kept only: this stand-in asks nothing, as Excel does when this is False.</summary>
        Public DisplayAlerts As Boolean = True

        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        ''' <summary>A new workbook of three sheets, as Excel makes one.</summary>
        Public Function Add() As Workbook
            Dim book As New Workbook
            For i As Integer = 1 To 3
                book.Worksheets.Add()
            Next
            Return book
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Worksheets As New Sheets

        Public Sub SaveAs(ByVal filename As String)
            Dim book As New HSSFWorkbook
            For Each ws As Worksheet In Worksheets.List
                Dim sheet = book.CreateSheet(ws.Name)
                For Each cell As KeyValuePair(Of Point, Object) In ws.Values
                    Dim row = If(sheet.GetRow(cell.Key.Y - 1), sheet.CreateRow(cell.Key.Y - 1))
                    Dim v As Object = cell.Value
                    If v Is Nothing OrElse v Is DBNull.Value Then Continue For
                    If TypeOf v Is Boolean Then
                        row.CreateCell(cell.Key.X - 1).SetCellValue(CBool(v))
                    ElseIf IsNumeric(v) AndAlso Not TypeOf v Is String Then
                        row.CreateCell(cell.Key.X - 1).SetCellValue(CDbl(v))
                    Else
                        row.CreateCell(cell.Key.X - 1).SetCellValue(v.ToString)
                    End If
                Next
            Next
            Using stream As New FileStream(filename, FileMode.Create, FileAccess.Write)
                book.Write(stream)
            End Using
        End Sub
    End Class

    Public Class Sheets
        Friend ReadOnly List As New List(Of Worksheet)

        ''' <summary>Sheet index, counted from 1.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Worksheet
            Get
                Return List(index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function Add() As Worksheet
            Dim n As Integer = List.Count + 1
            Do While List.Exists(Function(s) s.Name = "Sheet" & n)
                n += 1
            Loop
            Dim ws As New Worksheet With {.Name = "Sheet" & n, .Owner = Me}
            List.Add(ws)
            Return ws
        End Function
    End Class

    Public Class Worksheet
        Public Name As String
        Friend Owner As Sheets
        ''' <summary>Cell values by (column, row), both counted from 1.</summary>
        Friend ReadOnly Values As New SortedDictionary(Of Point, Object)(Comparer(Of Point).Create(Function(a, b) If(a.Y <> b.Y, a.Y.CompareTo(b.Y), a.X.CompareTo(b.X))))

        Public Sub Delete()
            Owner.List.Remove(Me)
        End Sub

        ''' <summary>Cells(n) counts along row 1 first, 256 columns a row as in an .xls sheet.</summary>
        Public Function Cells(ByVal index As Integer) As Range
            Return New Range(Me, 1, 1, 65536, 256).Item(index)
        End Function

        ''' <summary>A one-cell range from an address such as A2.</summary>
        Public Function Range(ByVal address As String) As Range
            Dim letters As String = address.TrimEnd("0123456789".ToCharArray).ToUpperInvariant
            Dim column As Integer = 0
            For Each ch As Char In letters
                column = column * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return New Range(Me, CInt(address.Substring(letters.Length)), column, 1, 1)
        End Function
    End Class

    Public Class Range
        Private ReadOnly sheet As Worksheet
        Private ReadOnly top, left, rows, columns As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal top As Integer, ByVal left As Integer, ByVal rows As Integer, ByVal columns As Integer)
            Me.sheet = sheet : Me.top = top : Me.left = left : Me.rows = rows : Me.columns = columns
        End Sub

        ''' <summary>The index-th cell of the range, counted from 1 along its rows.</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Range
            Get
                Return New Range(sheet, top + (index - 1) \ columns, left + (index - 1) Mod columns, 1, 1)
            End Get
        End Property

        ''' <summary>As in Excel, a range has at least one row and one column.</summary>
        Public Function Resize(ByVal rowCount As Integer, ByVal columnCount As Integer) As Range
            If rowCount < 1 OrElse columnCount < 1 Then Throw New ArgumentException("A range needs at least one row and one column.")
            Return New Range(sheet, top, left, rowCount, columnCount)
        End Function

        ''' <summary>The top-left value; a two-dimensional array sets one cell per element, anything else every cell.</summary>
        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                sheet.Values.TryGetValue(New Point(left, top), v)
                Return v
            End Get
            Set(ByVal v As Object)
                Dim block As Array = TryCast(v, Array)
                For i As Integer = 0 To rows - 1
                    For j As Integer = 0 To columns - 1
                        If block IsNot Nothing AndAlso block.Rank = 2 Then
                            If i > block.GetUpperBound(0) - block.GetLowerBound(0) OrElse j > block.GetUpperBound(1) - block.GetLowerBound(1) Then Continue For
                            sheet.Values(New Point(left + j, top + i)) = block.GetValue(block.GetLowerBound(0) + i, block.GetLowerBound(1) + j)
                        Else
                            sheet.Values(New Point(left + j, top + i)) = v
                        End If
                    Next
                Next
            End Set
        End Property
    End Class
End Namespace
