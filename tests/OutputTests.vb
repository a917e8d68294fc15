Imports System.IO
Imports NPOI.HSSF.UserModel

''' <summary>
''' Estimates on a simulated sheet and checks what 表示 and 保存 produce: the transition table and
''' chart, the conditions dialog's input checks, and the saved workbook.
''' </summary>
Public Class OutputTests
    Private Shared ReadOnly Headings() As String = {"前回健全度", "今回健全度", "点検間隔", "交通量"}
    ''' <summary>
    ''' Two rows (the constant and one factor) by three hazard columns give four ranks and a 4×4
    ''' transition table.
    ''' </summary>
    Private Shared ReadOnly Hazards(,) As Double = {{0.1, 0.2, 0.4}, {0.03, 0.05, 0.08}}

    ''' <summary>
    ''' The main window after インプット and 推計 by 劣化因子の選択 with every factor kept; the
    ''' factor runs from 1 to 11, so 0 is out of its range.
    ''' </summary>
    Private Shared Function Estimated(Optional ByVal form As MainForm = Nothing) As MainForm
        ' Estimating again first asks whether to drop the unsaved result.
        Dim answers As New List(Of Action(Of Form)) From {Dialogs.Click("劣化因子の選択"), Dialogs.Click("推計スタート"), Dialogs.Answer(DialogResult.OK)}
        ' The OK goes first in the list because the drop-result prompt comes before the
        ' factor-selection dialog.
        If form Is Nothing Then form = New MainForm Else answers.Insert(0, Dialogs.Answer(DialogResult.OK))
        form.Show()
        Dim rows = Simulate(600, 5, Hazards)
        rows.ForEach(Sub(r) r(3) += 1)
        Input(form, WriteSheet(Headings, rows))
        Using New Dialogs(answers.ToArray())
            ' The answers run in order: open 劣化因子の選択, press 推計スタート, then OK on the message that
            ' follows.
            form.bt_Estimate.PerformClick()
        End Using
        Return form
    End Function

    ''' <summary>Fills 出力条件 and presses 出力.</summary>
    Private Shared Sub Fill(ByVal f As Form, ByVal interval As String, ByVal periods As String, ByVal factor As String)
        Dim conditions = CType(f, 出力条件)
        conditions.tb_Interval.Text = interval
        conditions.tb_term.Text = periods
        conditions.Controls("MyTextBox0").Text = factor
        conditions.btOutput.PerformClick()
    End Sub

    ''' <summary>Presses 表示 and fills 出力条件 with these values.</summary>
    Private Shared Sub View(ByVal form As MainForm, ByVal interval As String, ByVal periods As String, ByVal factor As String)
        Using New Dialogs(Sub(f) Fill(f, interval, periods, factor))
            form.bt_View.PerformClick()
        End Using
    End Sub

    Private Shared Function Table(ByVal grid As DataGrid) As DataTable
        Return CType(grid.DataSource, DataTable)
    End Function

    <Fact>
    Public Sub ViewForecastsTransitionsAndTheRankDistribution()
        Using form = Estimated()
            ' Interval 2 years, 30 periods, factor value 5, which lies inside the 1 to 11 range.
            View(form, "2", "30", "5")
            Assert.Equal("1111", Steps(form))
            Assert.Equal("推移間隔 ： 2年", form.lb_Interval.Text)
            Assert.Same(form.Tab推移, form.TabControl1.SelectedTab)

            ' One interval: rows of probabilities that sum to 1, none back to a better rank.
            Dim p(3, 3) As Double
            Dim transitions = Table(form.DG推移確率)
            Assert.Equal(4, transitions.Rows.Count)
            For i = 0 To 3
                Dim sum As Double = 0
                For j = 0 To 3
                    p(i, j) = transitions.Rows(i)(j + 1)
                    If j < i Then Assert.Equal(0, p(i, j))
                    sum += p(i, j)
                Next
                Assert.Equal(1, sum, 3)
            Next

            ' The chart's years start from rank 1 in percent: year 1 is row 1 of the table, year 2
            ' row 1 of its square, as two intervals run one after the other.
            Dim chart = CType(form.GetType().GetField("tbChart", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form), DataTable)
            Assert.Equal(30, chart.Rows.Count)
            For Each r As DataRow In chart.Rows
                ' Each cell is rounded by CInt, and four cells off by at most 0.5 each can miss
                ' 100 by up to 2.
                Assert.InRange(Enumerable.Range(1, 4).Sum(Function(j) CInt(r(j))), 98, 102)
            Next
            For j = 0 To 3
                ' The ±0.5 band covers rounding to whole percent; for example, p(0,1) = 0.123 must
                ' show between 11.8 and 12.8.
                Assert.InRange(CDbl(chart.Rows(0)(j + 1)), 100 * p(0, j) - 0.5, 100 * p(0, j) + 0.5)
                Dim twice As Double = 0
                For k = 0 To 3
                    ' twice is the two-interval probability from rank 1 to rank j+1, the sum over
                    ' k of p(0,k)·p(k,j). For j = 0 this is just p(0,0)², since p(k,0) is 0 for k
                    ' > 0.
                    twice += p(0, k) * p(k, j)
                Next
                Assert.InRange(CDbl(chart.Rows(1)(j + 1)), 100 * twice - 1, 100 * twice + 1)
            Next
            form.TabControl1.SelectedTab = form.Tab状態
            Assert.True(form.Chart_Stay.Visible)
            ' The rank-distribution grid has one row per period and one column per rank.
            Assert.Equal({30, 4}, {form.Chart_Stay.RowCount, form.Chart_Stay.ColumnCount})
        End Using
    End Sub

    <Fact>
    Public Sub ViewConditionsRefuseWrongValuesAndRestoreTheLastOnes()
        Using form = Estimated()
            View(form, "3", "10", "4")
            Dim restored As String = ""
            ' Runs inside the conditions dialog. It records the values the dialog opens with,
            ' presses 出力 three times with one wrong value each, then types two bad factor values
            ' and moves focus away.
            Dim wrongValues As Action(Of Form) =
                Sub(f)
                    Dim conditions = CType(f, 出力条件)
                    Dim factor = conditions.Controls("MyTextBox0")
                    restored = conditions.tb_Interval.Text & "," & conditions.tb_term.Text & "," & factor.Text
                    ' An empty interval, a period count of 0, then "-" as interval; each raises
                    ' one message box, answered by an OK below.
                    Fill(f, "", "10", "4")
                    Fill(f, "3", "0", "4")
                    Fill(f, "-", "10", "4")
                    For Each typed In {"abc", "99"}
                        factor.Focus()
                        factor.Text = typed
                        ' Focus leaves the factor box here, and the text read afterwards is what
                        ' the box kept.
                        conditions.tb_term.Focus()
                        restored &= "," & factor.Text
                    Next
                    conditions.btCancel.PerformClick()
                End Sub
            ' Five OKs answer the five messages, and the first entry of Seen comes from the
            ' conditions dialog, so the messages start at index 1.
            Using dialogs As New Dialogs(wrongValues, Dialogs.Answer(DialogResult.OK), Dialogs.Answer(DialogResult.OK), Dialogs.Answer(DialogResult.OK),
                                         Dialogs.Answer(DialogResult.OK), Dialogs.Answer(DialogResult.OK))
                form.bt_View.PerformClick()
                Assert.Contains("数値を入力してください．", dialogs.Seen(1))
                Assert.Contains("正しく入力してください．", dialogs.Seen(2))
                Assert.Contains("数値を入力してください．", dialogs.Seen(3))
                Assert.Contains("範囲内の数字を入力してください", dialogs.Seen(4))
                Assert.Contains("範囲内の数字を入力してください", dialogs.Seen(5))
            End Using
            Dim parts = restored.Split(","c)
            ' The dialog reopens with the values stored by the earlier 出力.
            Assert.Equal({"3", "10", "4"}, parts.Take(3))
            ' After each refused entry, the factor box holds a value between MinX(2) and MaxX(2),
            ' not the typed text.
            Assert.All(parts.Skip(3), Sub(p) Assert.InRange(CDbl(p), MinX(2), MaxX(2)))
            ' After cancelling, 表示 stays enabled and 保存 is disabled.
            Assert.Equal("1110", Steps(form))
        End Using
    End Sub

    ''' <summary>Conditions are kept only once 出力 stores them, and only for the sheet they were given for.</summary>
    <Fact>
    Public Sub ViewConditionsStartAfreshAfterCancelAndForANewSheet()
        Using form = Estimated()
            Using New Dialogs(Dialogs.Click("キャンセル"))
                form.bt_View.PerformClick()
            End Using
            View(form, "1", "10", "5")
            Assert.Equal("1111", Steps(form))
            ' Estimating again on the same form reads a freshly written sheet and answers the
            ' prompt to drop the unsaved result.
            Estimated(form)
            Dim interval As String = ""
            Using New Dialogs(Sub(f)
                                  ' Captures the interval the dialog opens with, before 出力 is
                                  ' pressed again.
                                  interval = CType(f, 出力条件).tb_Interval.Text
                                  Fill(f, "2", "10", "5")
                              End Sub)
                form.bt_View.PerformClick()
            End Using
            Assert.Equal("1", interval)
            Assert.Equal("1111", Steps(form))
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheThreeTablesToAWorkbook()
        ' A unique temporary name means the file cannot exist before saving.
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xls")
        Using form = Estimated()
            View(form, "1", "20", "5")
            Using New Dialogs(Dialogs.Click("Cancel"))
                form.bt_reserve.PerformClick()
            End Using
            ' Cancelling the save dialog writes nothing and leaves every step enabled.
            Assert.False(IO.File.Exists(file))
            Assert.Equal("1111", Steps(form))

            ' Presetting the name makes Click("Save") save to the known path.
            form.SaveFileDialog1.FileName = file
            Using dialogs As New Dialogs(Dialogs.Click("Save"), Dialogs.Answer(DialogResult.OK))
                form.bt_reserve.PerformClick()
                Assert.Contains("保存しました。", dialogs.Seen.Last())
            End Using
            Assert.Equal("保存が完了しました．", form.lb_State.Text)

            Dim book As HSSFWorkbook
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                book = New HSSFWorkbook(stream)
            End Using
            ' The first two sheets mirror these grids, and the third, 健全度分布, is checked only for
            ' its row count.
            Dim tables = {Table(form.DGParameter), Table(form.DG推移確率)}
            Assert.Equal({"推計パラメータ", "推移確率", "健全度分布"}, Enumerable.Range(0, book.NumberOfSheets).Select(Function(i) book.GetSheetName(i)))
            For k = 0 To 1
                Dim sheet = book.GetSheetAt(k)
                Assert.Equal(tables(k).Columns(1).ColumnName, sheet.GetRow(0).GetCell(1).StringCellValue)
                ' Row 0 holds the column names, so the zero-based LastRowNum equals the table's
                ' row count.
                Assert.Equal(tables(k).Rows.Count, sheet.LastRowNum)
                ' For the same reason, table row 2 lands on sheet row 3, with columns unchanged.
                Assert.Equal(CDbl(tables(k).Rows(2)(3)), sheet.GetRow(3).GetCell(3).NumericCellValue)
            Next
            Assert.Equal("採用", book.GetSheetAt(0).GetRow(1).GetCell(2).StringCellValue)
            ' Twenty periods were asked for, plus the heading row, which gives LastRowNum 20.
            Assert.Equal(20, book.GetSheetAt(2).LastRowNum)
        End Using
    End Sub
End Class
