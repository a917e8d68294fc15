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
        ' No prompt, such as the one before replacing a file, can stop the hidden instance.
        xlsApp.DisplayAlerts = False
        Try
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
            ' A range of no rows is an error, so a table without rows keeps only its headings.
            If nRow > 0 Then xlsSheet.Range("A2").Resize(nRow, nCol).Value = str

            xlsBook.SaveAs(filename)
        Finally
            xlsSheet = Nothing
            xlsBook = Nothing

            ' Cleared references and a collection let the Excel process exit after Quit, which
            ' runs even when writing failed.
            xlsApp.Quit()
            xlsApp = Nothing
            GC.Collect()
        End Try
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
        ' No prompt, such as the one before replacing a file, can stop the hidden instance.
        xlsApp.DisplayAlerts = False
        Try
            xlsBook = xlsApp.Workbooks.Add()

            ' A new workbook has as many sheets as Excel is set to make, three by default. Deleting
            ' from the top index keeps lower ones valid; from three, HowMany = 1 deletes sheets 3
            ' and 2, HowMany = 5 adds two.
            If HowMany < xlsBook.Worksheets.Count Then
                For i = xlsBook.Worksheets.Count To (HowMany + 1) Step -1
                    xlsBook.Worksheets(i).Delete()      'Item(i)はSheet(i)のこと
                Next i
            ElseIf HowMany > xlsBook.Worksheets.Count Then
                For i = xlsBook.Worksheets.Count + 1 To HowMany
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

                If nRow > 0 Then xlsSheet.Range("A2").Resize(nRow, nCol).Value = str
            Next

            xlsBook.SaveAs(filename)
        Finally
            xlsSheet = Nothing
            xlsBook = Nothing

            xlsApp.Quit()
            xlsApp = Nothing
            GC.Collect()
        End Try
    End Sub
End Module
