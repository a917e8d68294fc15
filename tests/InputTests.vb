''' <summary>
''' Reads simulated and hand-made inspection sheets through the main window's インプット button, then
''' checks the shared values, labels and grid that the read fills in. Each test writes an .xls with
''' WriteSheet. Input then sets the open-file dialog's name and answers both that dialog and the
''' message after it, so seen holds the dialog texts in order. A refused sheet leaves only インプット
''' enabled, and an accepted one also enables 推計.
''' </summary>
Public Class InputTests
    Private Shared ReadOnly Headings() As String = {"前回健全度", "今回健全度", "点検間隔", "交通量", "経過年"}

    <Fact>
    Public Sub InputReadsTheSheetAndSetsTheModelSize()
        ' Three hazard columns give ranks 1 to 4, and two factor rows sit beside the constant row.
        ' The all-zero last row still counts, so MMAX is 3, and dimN's expected 9 equals this
        ' table's 3×3 entries.
        Dim rows = Simulate(40, 1, {{0.1, 0.2, 0.3}, {0.01, 0.02, 0.03}, {0, 0, 0}})
        Dim file = WriteSheet(Headings, rows)
        Using form As New MainForm
            form.Show()
            Dim seen = Input(form, file)
            Assert.Equal(1, seen.Count)
            Assert.Equal(4, JMAX)
            Assert.Equal(3, MMAX)
            Assert.Equal(40, Totaldata)
            Assert.Equal(rows.Max(Function(r) r(2)), MaxZ)
            ' Index 1 is the constant term, fixed at 1, and the factor bounds follow it in sheet
            ' column order.
            Assert.Equal({1, rows.Max(Function(r) r(3)), rows.Max(Function(r) r(4))}, MaxX.Skip(1))
            Assert.Equal({1, rows.Min(Function(r) r(3)), rows.Min(Function(r) r(4))}, MinX.Skip(1))
            Assert.Equal({"定数項", "交通量", "経過年"}, FactorName)
            Assert.Equal(9, dimN)
            Assert.Equal({"4", "2", "40"}, {form.lb_Nrank.Text, form.lb_NX.Text, form.lb_Ndata.Text})
            Assert.Equal("1100", Steps(form))
            Assert.Equal("推計が可能です．", form.lb_State.Text)
            Assert.Equal(40, CType(form.DGInputData.DataSource, DataTable).Rows.Count)
        End Using
    End Sub

    ''' <summary>Ranks past the first rank that no record reaches are left out of JMAX.</summary>
    <Fact>
    Public Sub InputCutsTheRanksAtTheFirstGap()
        ' Ranks 1 and 2 occur but 3 never does, so 4 and 5 are dropped even though records use
        ' them. With three columns, only the constant term remains.
        Dim file = WriteSheet(Headings.Take(3).ToArray, {Record(1, 2, 1), Record(2, 2, 3), Record(1, 1, 2), Record(4, 5, 2), Record(5, 5, 1)})
        Using form = Opened(file)
            Assert.Equal(2, JMAX)
            Assert.Equal(1, MMAX)
        End Using
    End Sub

    <Fact>
    Public Sub InputRefusesFewerThanThreeColumns()
        AssertRefused(WriteSheet(Headings.Take(2).ToArray, {Record(1, 2)}), "必須データ項目が不足しています")
    End Sub

    <Fact>
    Public Sub InputRefusesRanksWithNoContinuity()
        ' Neither record has rank 1, before or after.
        AssertRefused(WriteSheet(Headings.Take(3).ToArray, {Record(2, 3, 1), Record(2, 2, 3)}), "データに連続性がありません")
    End Sub

    <Fact>
    Public Sub InputRefusesAWorkbookWithoutSheet1()
        AssertRefused(WriteSheet(Headings, {Record(1, 2, 1, 1, 1)}, "Data"), "Sheet1")
    End Sub

    Private Shared Sub AssertRefused(ByVal file As String, ByVal message As String)
        Using form As New MainForm
            form.Show()
            Dim seen = Input(form, file)
            ' The refusal is the second text seen, after the file dialog answered by
            ' Click("Open").
            Assert.Contains(message, seen(1))
            Assert.Equal("1000", Steps(form))
            Assert.Equal("点検データを入力して下さい．", form.lb_State.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CancelInTheFileDialogKeepsTheDataRead()
        Using form = Opened(WriteSheet(Headings.Take(3).ToArray, {Record(1, 2, 1), Record(2, 3, 2)}))
            Using New Dialogs(Dialogs.Click("Cancel"))
                form.bt_datainput.PerformClick()
            End Using
            ' Records 1→2 and 2→3 give three ranks, and they survive the cancelled second read.
            Assert.Equal(3, JMAX)
            Assert.Equal("1100", Steps(form))
        End Using
    End Sub
End Class
