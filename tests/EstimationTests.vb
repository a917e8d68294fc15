''' <summary>
''' These tests check the estimation run from MainForm. Each test writes a sheet of records
''' simulated from a table of hazards, opens it in a MainForm, presses bt_Estimate and answers the
''' dialogs that follow with a Dialogs queue, whose answers must be listed in the order the forms
''' appear. The checks read the form's labels, its parameter grid and module-level values such as
''' DEL, Ndel, Sign, cOPTBETA and cAIC. Some tests set those values (DEL, JMAX, MMAX, FactorName,
''' Sign, blCulmethod) themselves and then show a dialog or invoke a private method of MainForm, so
''' they depend on that shared state rather than on a full estimate.
''' </summary>
Public Class EstimationTests
    ''' <summary>
    ''' Take(3) keeps only the two ranks and the interval, which gives a sheet without factors.
    ''' </summary>
    Private Shared ReadOnly Headings() As String = {"前回健全度", "今回健全度", "点検間隔", "交通量", "経過年"}

    ''' <summary>Hazards of ranks 1 to 3: constant, then per factor; 経過年 has no effect.</summary>
    Private Shared ReadOnly Hazards(,) As Double = {{0.1, 0.2, 0.4}, {0.03, 0.05, 0.08}, {0, 0, 0}}

    ''' <summary>
    ''' The grid's DataSource is read back, so Assert.Same can tell whether a later estimate
    ''' replaced the table.
    ''' </summary>
    Private Shared Function Parameters(ByVal form As MainForm) As DataTable
        Return CType(form.DGParameter.DataSource, DataTable)
    End Function

    ''' <summary>
    ''' Each kept beta lies within three standard errors (beta / t) of the hazard it was drawn from;
    ''' each dropped one is 0 with t 0. Returns the marks, rank by rank.
    ''' </summary>
    Private Shared Function AssertNearHazards(ByVal table As DataTable, ByVal hazards(,) As Double) As String
        Dim marks As String = ""
        For Each r As DataRow In table.Rows
            ' The factor's position in FactorName picks the hazard row, and 健全度 - 1 picks the
            ' column; for example, a rank 2 row whose factor sits at position 1 is checked against
            ' Hazards(1, 1) = 0.05.
            Dim factor As Integer = Array.IndexOf(FactorName, r("劣化因子"))
            Dim beta As Double = r("ベータ"), t As Double = r("t値")
            If r("採用・不採用") = "不採用" Then
                Assert.Equal(0, beta)
                Assert.Equal(0, t)
                marks &= "x"
            Else
                ' beta / t is the standard error: beta 0.2 with t 4 gives 0.05, so the true hazard
                ' must lie between 0.05 and 0.35; Math.Abs keeps the bounds in order when beta or
                ' t is negative.
                Assert.InRange(hazards(factor, r("健全度") - 1), beta - 3 * Math.Abs(beta / t), beta + 3 * Math.Abs(beta / t))
                marks &= "o"
            End If
        Next
        Return marks
    End Function

    ''' <summary>Log-likelihood and AIC are shown floored, so AIC = -2·LL + 2k holds within 2.</summary>
    Private Shared Sub AssertAic(ByVal form As MainForm, ByVal parameterCount As Integer)
        ' Example with k = 6: a shown log-likelihood of -100 means the true value lies in [-100,
        ' -99), so -2·LL + 12 lies in (210, 212] and the floored AIC must be 210 to 212.
        Dim logLikelihood As Integer = CInt(form.lbLike.Text)
        Assert.InRange(CInt(form.lbAIC.Text), -2 * logLikelihood + 2 * parameterCount - 2, -2 * logLikelihood + 2 * parameterCount)
    End Sub

    Private Shared Sub AssertEstimated(ByVal form As MainForm, ByVal seen As List(Of String))
        Assert.Contains("推計が終了しました．", seen.Last())
        ' "1110" follows a finished estimate, against "1100" in the tests where the estimate ends
        ' without a result.
        Assert.Equal("1110", Steps(form))
        Assert.Same(form.Tab出力条件, form.TabControl1.SelectedTab)
    End Sub

    <Fact>
    Public Sub FullSearchKeepsTheFactorsThatMatter()
        Using form = Opened(WriteSheet(Headings, Simulate(1000, 7, Hazards)))
            Dim signs As Action(Of Form) = Sub(f)
                                               Dialogs.Find(f, "制限なし").PerformClick()
                                               Dialogs.Find(f, "計算スタート").PerformClick()
                                           End Sub
            ' The progress dialog's labels change on the thread that shows it, not the search's.
            Dim threads As New HashSet(Of Integer)
            ' Every text change of the progress label records its thread, and the set is compared
            ' with the test's own thread once the dialogs close.
            Dim progress As Action(Of Form) = Sub(f) AddHandler CType(f, 計算進捗状況).lbProcess.TextChanged, Sub() threads.Add(Threading.Thread.CurrentThread.ManagedThreadId)
            ' The answers go, in order, to the method choice, the sign dialog, a confirmation, the
            ' progress dialog and two closing messages; Seen(4) is therefore the first message
            ' after the progress dialog.
            Using dialogs As New Dialogs(Dialogs.Click("全自動"), signs, Dialogs.Answer(DialogResult.OK), progress,
                                         Dialogs.Answer(DialogResult.OK), Dialogs.Answer(DialogResult.OK))
                form.bt_Estimate.PerformClick()
                ' Two factors over three ranks give 2 ^ 6 choices, each tried once.
                Assert.Contains("64回中", dialogs.Seen(4))
                AssertEstimated(form, dialogs.Seen)
            End Using
            Assert.Equal({Threading.Thread.CurrentThread.ManagedThreadId}, threads)
            Assert.Equal({"＋", "制限なし"}, Sign)
            ' Rows run rank by rank and three factors each: the constant and 交通量 are kept and 経過年,
            ' whose hazard is 0, is dropped at every rank.
            Assert.Equal("oox" & "oox" & "oox", AssertNearHazards(Parameters(form), Hazards))
            Assert.True(cOPTTV.Cast(Of Double).All(Function(t) t = 0 OrElse Math.Abs(t) >= 2))
            ' With MMAX 3, the numbers 3, 6 and 9 are factor 3 (経過年) at ranks 1, 2 and 3; the
            ' leading 0 is not one of the Ndel dropped entries.
            Assert.Equal({0, 3, 6, 9}, DEL)
            ' dimN - Ndel is the number of kept parameters, 9 - 3 = 6 here.
            Assert.Equal(-2 * cOPTOBJ + 2 * (dimN - Ndel), cAIC, 9)
            ' Int rounds down, also for negative values, so the label shows the floor of cAIC.
            Assert.Equal(Int(cAIC).ToString, form.lbAIC.Text)
        End Using
    End Sub

    <Fact>
    Public Sub CancelInTheProgressDialogGoesBackToStep1()
        Using form = Opened(WriteSheet(Headings, Simulate(1000, 7, Hazards)))
            Using New Dialogs(Dialogs.Click("全自動"), Dialogs.Click("計算スタート"), Dialogs.Answer(DialogResult.OK), Dialogs.Click("キャンセル"))
                form.bt_Estimate.PerformClick()
            End Using
            Assert.Equal("1100", Steps(form))
            Assert.Equal("推計が可能です．", form.lb_State.Text)

            ' Closing the window instead stops the search as well.
            Dim search As Threading.Thread = Nothing
            Dim closeWindow As Action(Of Form) = Sub(f)
                                                     ' The private field t of the progress dialog is read
                                                     ' before the close, so the test can then wait on
                                                     ' that thread; Join(2000) returning True means it
                                                     ' ended within two seconds.
                                                     search = CType(f.GetType().GetField("t", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Threading.Thread)
                                                     f.Close()
                                                 End Sub
            Using New Dialogs(Dialogs.Click("全自動"), Dialogs.Click("計算スタート"), Dialogs.Answer(DialogResult.OK), closeWindow)
                form.bt_Estimate.PerformClick()
            End Using
            Assert.True(search.Join(2000))
            Assert.Equal("1100", Steps(form))
        End Using
    End Sub

    ''' <summary>Six factors over five ranks: the rough count (2 ^ 7 - 1) ^ 5 is past the Integer range.</summary>
    <Fact>
    Public Sub FullSearchTellsTheCountForManyFactors()
        ' There are seven hazard rows (the constant and six factors) by four ranks; only the
        ' constant is nonzero, with 0.1, 0.2, 0.3 and 0.4.
        Dim hazards(6, 3) As Double
        For i = 0 To 3
            hazards(0, i) = 0.1 * (i + 1)
        Next
        Dim factors = Enumerable.Range(1, 6).Select(Function(m) "因子" & m)
        Using form = Opened(WriteSheet(Headings.Take(3).Concat(factors).ToArray, Simulate(100, 3, hazards)))
            Using dialogs As New Dialogs(Dialogs.Click("全自動"), Dialogs.Click("計算スタート"), Dialogs.Answer(DialogResult.Cancel))
                form.bt_Estimate.PerformClick()
                ' 127 ^ 5 = 33038369407, above Integer.MaxValue 2147483647, and the message must
                ' show it in full.
                Assert.Contains("１回の計算時間の約33038369407倍かかります。", dialogs.Seen(2))
            End Using
            Assert.Equal("1100", Steps(form))
        End Using
    End Sub

    <Fact>
    Public Sub FactorChoiceFitsTheChosenParameters()
        Using form = Opened(WriteSheet(Headings, Simulate(1000, 7, Hazards)))
            Dim drop経過年 As Action(Of Form) = Sub(f)
                                                   For iy = 0 To 2
                                                       ' The control names are MyButton, then the rank
                                                       ' index, then the factor index; index 2 is 経過年
                                                       ' (FactorName 定数項, 交通量, 経過年), so this drops it at
                                                       ' all three ranks.
                                                       CType(f.Controls("MyButton" & iy & "2"), Button).PerformClick()
                                                   Next
                                                   Dialogs.Find(f, "推計スタート").PerformClick()
                                               End Sub
            Using dialogs As New Dialogs(Dialogs.Click("劣化因子の選択"), drop経過年, Dialogs.Answer(DialogResult.OK))
                form.bt_Estimate.PerformClick()
                AssertEstimated(form, dialogs.Seen)
            End Using
            Assert.Equal({0, 3, 6, 9}, DEL)
            ' Six of the nine parameters stay, matching the three dropped in DEL.
            Assert.Equal(6, redimN)
            Assert.False(Reuse(3, 2))
            Assert.True(Reuse(2, 2))
            Assert.Equal("oox" & "oox" & "oox", AssertNearHazards(Parameters(form), Hazards))
            AssertAic(form, 6)
        End Using
    End Sub

    <Fact>
    Public Sub FullSearchOnASheetWithoutFactorsFitsOneHazardPerRank()
        Dim constant(,) As Double = {{0.1, 0.2, 0.4}}
        Using form = Opened(WriteSheet(Headings.Take(3).ToArray, Simulate(600, 3, constant)))
            Using dialogs As New Dialogs(Dialogs.Click("全自動"), Dialogs.Answer(DialogResult.OK))
                form.bt_Estimate.PerformClick()
                AssertEstimated(form, dialogs.Seen)
            End Using
            Assert.Equal("ooo", AssertNearHazards(Parameters(form), constant))
            Assert.True(Parameters(form).Rows.Cast(Of DataRow).All(Function(r) r("t値") >= 2))
            ' Three parameters, the constant at each of the three ranks.
            AssertAic(form, 3)

            ' A second estimate asks first, as the result is not saved; Cancel keeps it.
            Dim before = Parameters(form)
            Using dialogs As New Dialogs(Dialogs.Answer(DialogResult.Cancel))
                form.bt_Estimate.PerformClick()
                Assert.Contains("前回のシミュレーション結果が保存されていません．推計を続けますか？", dialogs.Seen.Single())
            End Using
            Assert.Same(before, Parameters(form))
            Assert.Equal("1110", Steps(form))

            ' Rank 2 always reaches rank 3, so its hazard has no finite estimate and the fit fails;
            ' 推計 stays open after the unsaved result was let go.
            Dim unfit = Enumerable.Range(0, 100).Select(Function(i) If(i < 50, Record(1, 1, 1 + i Mod 5), If(i < 70, Record(1, 3, 2 + 2 * (i Mod 2)), Record(2, 3, 1 + i Mod 3))))
            Input(form, WriteSheet(Headings.Take(3).ToArray, unfit))
            ' The first OK answers the question about the unsaved result, then 全自動 starts the
            ' search and the last OK closes the failure message.
            Using dialogs As New Dialogs(Dialogs.Answer(DialogResult.OK), Dialogs.Click("全自動"), Dialogs.Answer(DialogResult.OK))
                form.bt_Estimate.PerformClick()
                Assert.Contains("推計に失敗しました．", dialogs.Seen.Last())
            End Using
            Assert.Equal("1100", Steps(form))
        End Using
    End Sub

    <Fact>
    Public Sub FactorChoiceNeedsOneFactorPerRank()
        ' インプット sets the ranks and factors that the dialog shows.
        Opened(WriteSheet(Headings, Simulate(20, 1, Hazards))).Dispose()
        ' DEL becomes {0}, so the check after the refused choice shows that nothing was written to
        ' it.
        ReDim DEL(0)
        Using choice As New 因子選択
            choice.Show()
            For ia = 0 To 2
                ' MyButton1 with factors 0 to 2 drops every factor of rank index 1, that is 健全度2,
                ' which the message then names.
                CType(choice.Controls("MyButton1" & ia), Button).PerformClick()
            Next
            Using dialogs As New Dialogs(Dialogs.Answer(DialogResult.OK))
                choice.bt_Select.PerformClick()
                Assert.Contains("健全度2の劣化因子を少なくとも一つ選択してください．", dialogs.Seen.Single())
            End Using
            Assert.True(choice.Visible)
            Assert.Equal(DialogResult.None, choice.DialogResult)
            Assert.Equal({0}, DEL)
        End Using
    End Sub

    ''' <summary>DEL numbers parameters rank by rank, (rank - 1) · MMAX + factor.</summary>
    <Fact>
    Public Sub ParameterTableMarksTheDroppedParameters()
        ' The globals are set directly, so MakeParameterTable, found with NonPublic binding, runs
        ' without an estimate; DEL gives (1 - 1)·3 + 2, (2 - 1)·3 + 1 and (3 - 1)·3 + 3.
        JMAX = 4 : MMAX = 3 : FactorName = {"定数項", "交通量", "経過年"}
        DEL = {0, 2, 4, 9} : Ndel = 3
        Dim beta(3, 3), tv(3, 3) As Double
        Using form As New MainForm
            form.GetType().GetMethod("MakeParameterTable", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {beta, tv})
            Dim marks = Parameters(form).Rows.Cast(Of DataRow).Select(Function(r) If(r("採用・不採用") = "採用", "o", "x"))
            Assert.Equal("oxo" & "xoo" & "oox", String.Concat(marks))
        End Using
    End Sub

    ''' <summary>Reads the sheet and fills the arrays as 推計 does, then runs the search in its dialog with these signs.</summary>
    Private Shared Function Search(ByVal rows As List(Of Double()), ByVal signs() As String, Optional ByRef seen As List(Of String) = Nothing) As 計算進捗状況
        Using form = Opened(WriteSheet(Headings, rows))
            Using New Dialogs(Dialogs.Answer(DialogResult.Cancel))
                form.bt_Estimate.PerformClick()
            End Using
        End Using
        ' The Cancel above stops at the first dialog, after the sheet is read, so only the arrays
        ' are filled; the signs and blCulmethod are then set by hand before the progress dialog
        ' runs the search.
        signs.CopyTo(Sign, 0)
        blCulmethod = True
        Dim progress As New 計算進捗状況
        ' The first answer leaves the progress dialog to run, and the OK closes the message it
        ' shows at the end.
        Using dialogs As New Dialogs(Sub(f) Return, Dialogs.Answer(DialogResult.OK))
            progress.ShowDialog()
            seen = dialogs.Seen
        End Using
        Return progress
    End Function

    <Fact>
    Public Sub SearchRejectsTrialsAgainstTheSignAsked()
        Using progress = Search(Simulate(1000, 7, Hazards), {"－", "制限なし"})
            Assert.Equal(DialogResult.OK, progress.DialogResult)
            ' With sign "－" for 交通量, whose true hazards are positive, its parameter must be
            ' dropped at each rank: numbers 2, 5 and 8, and cOPTBETA(2, rank) = 0.
            Assert.Subset(New HashSet(Of Integer)(DEL), New HashSet(Of Integer) From {2, 5, 8})
            For rank = 1 To 3
                Assert.Equal(0, cOPTBETA(2, rank))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub SearchWithNoSignificantTrialAnswersNo()
        Dim seen As List(Of String) = Nothing
        ' Twelve records are too few for any of the 2 ^ 6 = 64 trials to pass, so the dialog ends
        ' with No.
        Using progress = Search(Simulate(12, 1, Hazards), {"制限なし", "制限なし"}, seen)
            Assert.Equal(DialogResult.No, progress.DialogResult)
            Assert.Contains("64回中0回成功", seen.Last())
        End Using
    End Sub
End Class
