Module DataModule

    ''' <summary>
    ''' Writes one table to the first sheet of a new workbook, headings in row 1 and data from A2.
    ''' </summary>
    Sub xls_from_table(ByVal filename As String, ByVal tb As DataTable)
        Dim xlsApp, xlsBook As Object
        Dim xlsSheet As Object
        Dim str(,) As Object            '配列確保
        Dim nCol As Integer
        Dim nRow As Integer
        Dim i As Integer
        Dim j As Integer

        ' オブジェクトを作成
        xlsApp = CreateObject("Excel.Application")
        xlsBook = xlsApp.Workbooks.Add()

        '行列数の取得
        nRow = tb.Rows.Count  '行数の取得
        nCol = tb.Columns.Count   '列数の取得

        '値の設定
        ReDim str(nRow - 1, nCol - 1)

        For i = 0 To nRow - 1
            For j = 0 To nCol - 1
                str(i, j) = tb.Rows(i).Item(j)
            Next j
        Next i

        ' 1ページ目の設定
        xlsSheet = xlsBook.Worksheets(1)

        '項目見出し 
        For j = 0 To nCol - 1
            ' Cells with one index counts along row 1 first, so this is heading column j + 1.
            xlsSheet.cells(j + 1)(1).Value = tb.Columns(j).ColumnName
        Next j

        ' One block assignment of the whole array rather than one call per cell.
        xlsSheet.Range("A2").Resize(nRow, nCol).Value = str

        xlsBook.SaveAs(filename)

        xlsSheet = Nothing
        xlsBook = Nothing

        ' Cleared references and a collection let the Excel process exit after Quit.
        xlsApp.Quit()
        xlsApp = Nothing
        GC.Collect()
    End Sub

    Sub xls_from_table_adding_sheet(ByVal filename As String, ByVal tb() As DataTable, ByVal Name() As String, ByVal HowMany As Integer)
        Dim xlsApp, xlsBook As Object
        Dim xlsSheet As Object
        Dim str(,) As Object            '配列確保
        Dim nCol As Integer
        Dim nRow As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        ' オブジェクトを作成
        xlsApp = CreateObject("Excel.Application")
        xlsBook = xlsApp.Workbooks.Add()

        ' Assumes three sheets in a new workbook. Deleting from the top index keeps lower ones
        ' valid; HowMany = 1 deletes sheets 3 and 2, HowMany = 5 adds two.
        If HowMany < 3 Then
            For i = 3 To (HowMany + 1) Step -1
                xlsBook.Worksheets(i).Delete()      'Item(i)はSheet(i)のこと
            Next i
        ElseIf HowMany > 3 Then
            For i = 4 To HowMany
                xlsBook.Worksheets.Add()
            Next i
        End If

        For k = 0 To HowMany - 1

            nRow = tb(k).Rows.Count  '行数の取得
            nCol = tb(k).Columns.Count   '列数の取得


            ReDim str(nRow - 1, nCol - 1)

            For i = 0 To nRow - 1
                For j = 0 To nCol - 1
                    str(i, j) = tb(k).Rows(i).Item(j)
                Next j
            Next i


            xlsSheet = xlsBook.Worksheets(k + 1)
            With xlsSheet
                .name = Name(k)
            End With

            For i = 0 To nCol - 1
                xlsSheet.cells(i + 1)(1).Value = tb(k).Columns(i).ColumnName
            Next i

            xlsSheet.Range("A2").Resize(nRow, nCol).Value = str
        Next

        xlsBook.SaveAs(filename)

        xlsSheet = Nothing
        xlsBook = Nothing

        xlsApp.Quit()
        xlsApp = Nothing
        GC.Collect()
    End Sub
End Module
