' Reads an inspection-history Excel sheet, fits deterioration coefficients per condition rank,
' turns them into transition-probability and yearly rank-distribution tables with a stacked chart,
' and saves the three result tables to an Excel workbook. The data goes through four steps in
' order. Loading fills ds and derives the sizes MMAX, JMAX and Totaldata. Estimating scales the
' rows into shared arrays, runs the chosen method and builds tb推計パラメータ. Viewing reads that table
' back to fill tb推移確率 and tbChart, and saving writes all three. The integer process records the
' stage reached, and プロセスの表示 enables only the step controls that stage allows. Sizes and arrays
' such as MMAX, JMAX, DEL and Ndel are shared variables that are not declared in this class.
Imports System.IO
Imports System.Data.OleDb


Public Class MainForm

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment for its common dialogs, so the entry point
    ''' carries STAThread before it runs the form's message loop until the form closes.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New MainForm)
    End Sub

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' ds holds the sheet from the last load. dv点検履歴 is a view on its first table that later steps
    ''' reuse with different Sort and RowFilter settings, so each step resets what it changed.
    ''' </summary>
    Private ds As DataSet
    ''' <summary>
    ''' tb推計パラメータ has one row per rank and coefficient, in rank-major order. Input_to_OutputTable
    ''' reads it back by that row index, so the order built in MakeParameterTable must not change.
    ''' </summary>
    Private tb推計パラメータ, tb推移確率, tbChart As DataTable
    Private dv点検履歴 As DataView
    ' =========  共有データ========================
    Dim process As Integer
    ''' <summary>
    ''' bl保存 is False from a finished estimation until a save succeeds, and it triggers the
    ''' confirmation before the next estimate. bltb出力 tells whether the output tables have been
    ''' built for the current JMAX.
    ''' </summary>
    Dim bl保存, bltb出力 As Boolean

    Private Sub ReDimMMAX()
        ' ReDim drops earlier contents, so the output conditions of an earlier sheet are no longer
        ' restored. Every factor starts unrestricted and the constant's output value is 1.
        ReDim Sign(MMAX - 2), MaxX(MMAX), MinX(MMAX), FactorName(MMAX - 1), outputX(MMAX)
        outputX(1) = 1
        bl出力条件 = False
        Dim i As Integer
        For i = 0 To MMAX - 2
            Sign(i) = "制限なし"
        Next
    End Sub
    ''' <summary>
    ''' One coefficient per column of a row (constant plus factors) for each rank below the top one.
    ''' For example, JMAX 5 and MMAX 3 give dimN = 4 * 3 = 12.
    ''' </summary>
    Private Sub ReDimJMAX()
        ReDim Reuse(MMAX, JMAX)
        dimN = (JMAX - 1) * MMAX
    End Sub

    ' ====================================
    ' 初期画面設定
    ' ====================================
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The chart and the summary panel stay hidden until data is loaded and output is computed.
        ' Stage 0 leaves only the first step control enabled.
        Chart_Stay.Visible = False
        pl_element.Visible = False
        process = 0
        プロセスの表示(process)

        ' Starting as saved keeps the first estimation from asking about unsaved results.
        bl保存 = True
        TabControl1.SelectedTab = TabInput
    End Sub

    ' ====================================
    ' インプット　点検データの読み込み
    ' ====================================
    Private Sub インプット_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_datainput.Click
        ' 変数の定義
        Dim cn As New OleDbConnection
        Dim da As New OleDbDataAdapter
        Dim cm As New OleDbCommand
        Dim myFilePath As String
        Dim sStay As String = ""
        pl_element.Visible = False
        Dim myPath As String = System.IO.Directory.GetCurrentDirectory()
        '↓ファイル選択ダイアログ表示
        With OpenFileDialog1
            .Filter = "Microsoft Excel ブック (*.xls)|*.xls"
            .InitialDirectory = myPath
            If .ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            End If
            myFilePath = Path.GetFullPath(.FileName)
        End With

        '選択されたファイルの読み込み
        lb_State.Text = "点検データを読み取り中です．"
        ' Stage -1 disables every step control while the file is read.
        process = -1
        プロセスの表示(process)
        Try
            ds = New DataSet
            ' The Jet provider with Excel 8.0 reads .xls books. HDR=Yes makes the first sheet row
            ' the column names, and 推計準備 uses those names in its sort and filter expressions.
            cn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;" &
            "Data Source=" + myFilePath + ";Extended Properties=""Excel 8.0; HDR=Yes"""

            With cm
                .CommandText = "Select * From [Sheet1$]"
                .Connection = cn
            End With
            da.SelectCommand = cm
            ' Fill opens and closes the connection itself, so cn is never opened explicitly.
            da.Fill(ds)
        Catch ex As Exception
            sStay = ex.Message
            ' A read failure skips preparation entirely. The non-empty sStay then selects the
            ' error branch, which returns to stage 0.
            GoTo error1
        End Try

        ' The view has to exist before 推計準備, because that method reads every size and bound
        ' through dv点検履歴.
        dv点検履歴 = New DataView
        dv点検履歴.Table = ds.Tables(0)
        推計準備(sStay)

error1:
        ' Success means neither the load nor 推計準備 set a message. The labels show the rank count,
        ' the number of factor columns (MMAX minus the constant) and the row count.
        If sStay = "" Then
            lb_Nrank.Text = JMAX.ToString
            lb_NX.Text = (MMAX - 1).ToString
            lb_Ndata.Text = Totaldata.ToString
            pl_element.Visible = True
            Me.DGInputData.DataSource = dv点検履歴.Table
            Me.TabControl1.SelectedTab = TabInput
            process = 1
            プロセスの表示(process)
        Else
            MessageBox.Show(sStay)
            process = 0
            プロセスの表示(process)
        End If
    End Sub
    ''' <summary>
    ''' Expects column 0 to hold the rank before, column 1 the rank after, column 2 the term, and
    ''' every later column a factor. Any failure is reported through stay, with the sizes left
    ''' partly set.
    ''' </summary>
    Private Sub 推計準備(ByRef stay As String)
        ' ===================　点検データとその構造の判定　============
        Dim ColumnsCount As Integer = ds.Tables(0).Columns.Count
        Dim Tname(ColumnsCount - 1) As String

        If ColumnsCount < 3 Then
            stay = "必須データ項目が不足しています"
            Exit Sub
        End If

        Dim dvw As DataView = dv点検履歴
        ' ***********************************************
        ' TDateからTotaldata，MMAX，時点，ランクが決定
        ' ***********************************************
        Totaldata = dvw.Count
        ' MMAX counts the constant plus the factor columns. For example, 5 columns give 2 factors
        ' in columns 3 and 4, so MMAX = 3.
        MMAX = ColumnsCount - 2
        Call ReDimMMAX()

        Dim i, iJ, nSum As Integer
        For i = 0 To ColumnsCount - 1
            Tname(i) = dvw.Table.Columns(i).ColumnName
        Next

        ' A descending sort on the after-rank puts its largest value in row 0, which is the
        ' starting upper bound for JMAX.
        dvw.Sort = Tname(1) & " DESC"
        JMAX = dv点検履歴(0).Item(Tname(1))
        iJ = JMAX
        ' Stops at the first rank i that no record passes over or reaches from below, and keeps i
        ' - 1. For example, if no row has before-rank ≤ 3 with after-rank > 3, and none has
        ' before-rank < 3 with after-rank ≥ 3, JMAX becomes 2 even when rank 5 appears in the
        ' data.
        For i = 1 To JMAX
            dvw.RowFilter = Tname(0) & "<=" & i.ToString & "and " _
            & Tname(1) & " >" & i.ToString
            nSum = dvw.Count
            If nSum = 0 Then
                dvw.RowFilter = Tname(0) & "<" & i.ToString & "and " _
                & Tname(1) & " >=" & i.ToString
                nSum = dvw.Count
                If nSum = 0 Then
                    iJ = i - 1
                    Exit For
                End If
            End If
        Next
        JMAX = iJ
        ' JMAX is 0 only when rank 1 already fails the test, which leaves no rank range to
        ' estimate.
        If JMAX = 0 Then
            stay = "データに連続性がありません"
            Exit Sub
        End If
        '################   JMAX MMAX TOtaldataが確定　　#############################################
        Call ReDimJMAX()
        ' The filter must be cleared so that Totaldata - 1 below indexes the last row of the full
        ' data. The descending term sort then gives MaxZ in row 0.
        dvw.RowFilter = ""
        dvw.Sort = Tname(2) & " DESC"
        MaxZ = dv点検履歴(0).Item(Tname(2))

        ' Index 1 is the constant term, whose regressor is always 1, so both of its bounds are 1.
        MaxX(1) = 1
        MinX(1) = 1
        For i = 2 To MMAX
            ' Factor k sits in column k + 1. After a descending sort, row 0 gives its maximum and
            ' the last row its minimum.
            dvw.Sort = Tname(i + 1) & " DESC"
            MaxX(i) = dv点検履歴(0).Item(Tname(i + 1))
            MinX(i) = dv点検履歴(Totaldata - 1).Item(Tname(i + 1))
        Next
        dvw = Nothing
        ' FactorName is zero-based while coefficients are one-based, so coefficient j is labelled
        ' FactorName(j - 1).
        FactorName(0) = "定数項"
        For i = 2 To MMAX
            FactorName(i - 1) = Tname(1 + i)
        Next

    End Sub

    ' ====================================
    ' 推計　最尤法+ΔAIC
    ' ====================================
    Private Sub 推計_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Estimate.Click
        ' Cancel keeps the unsaved results and the current stage. OK continues and marks the form
        ' busy.
        If bl保存 = False Then
            Select Case MessageBox.Show("前回のシミュレーション結果が保存されていません．推計を続けますか？", "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                Case DialogResult.OK
                    process = -1
                    プロセスの表示(process)
                Case DialogResult.Cancel
                    Exit Sub
            End Select
        End If
        ' Row 0 of RankData holds before-ranks and row 1 holds after-ranks. All three arrays are
        ' sized from the values set by the last load.
        ReDim RankData(1, Totaldata - 1)
        ReDim TermData(Totaldata - 1)
        ReDim XiData(MMAX - 2, Totaldata - 1)
        lb_State.Text = "推計が可能です．"
        ' Clearing this flag forces the output tables to be rebuilt at the next view, because JMAX
        ' may have changed.
        bltb出力 = False
        Dim aic, optobj As Double
        Dim OPTBETA(,), OPTTV(,) As Double
        Dim i, k As Integer

        ' Sorting on every column fixes the row order that is copied into the arrays.
        With dv点検履歴
            Dim sSort As String = .Table.Columns(0).ColumnName
            For i = 1 To .Table.Columns.Count - 1
                sSort = sSort & "," & .Table.Columns(i).ColumnName
            Next
            .Sort = sSort
        End With
        For i = 0 To Totaldata - 1
            RankData(0, i) = dv点検履歴(i)(0)
            RankData(1, i) = dv点検履歴(i)(1)
            ' Terms and factors are scaled by their column maximum. For example, a term of 10 with
            ' MaxZ 20 is stored as 0.5.
            TermData(i) = dv点検履歴(i)(2) / MaxZ
            For k = 2 To MMAX
                XiData(k - 2, i) = dv点検履歴(i)(k + 1) / MaxX(k)
            Next k
        Next i
        dv点検履歴.Sort = ""
        ' Both arrays are indexed from 1 for coefficient and rank, so row 0 and column 0 stay
        ' unused.
        ReDim OPTBETA(MMAX, JMAX - 1), OPTTV(MMAX, JMAX - 1)
        Call 計算方法選択実行(OPTBETA, OPTTV, optobj, aic)
        プロセスの表示(process)
        ' Only stage 2 means an estimate was obtained. Cancelled dialogs and failures come back as
        ' stage 1.
        If process <> 2 Then Exit Sub

        ' Puts the coefficients on the unscaled columns. One fitted against x / MaxX(k) equals one
        ' of beta / MaxX(k) against x, and each is also divided by MaxZ because the term was
        ' scaled by MaxZ. For example, beta 2 with MaxX 4 and MaxZ 20 becomes 0.025.
        For i = 1 To JMAX - 1
            OPTBETA(1, i) = OPTBETA(1, i) / MaxZ
            For k = 2 To MMAX
                OPTBETA(k, i) = OPTBETA(k, i) / MaxX(k)
                OPTBETA(k, i) = OPTBETA(k, i) / MaxZ
            Next
        Next

        Call MakeParameterTable(OPTBETA, OPTTV)
        ' Int rounds down, so a log-likelihood of -123.4 is shown as -124.
        lbLike.Text = Int(optobj).ToString
        lbAIC.Text = Int(aic).ToString
        ' タブの設定
        TabControl1.SelectedTab = Tab出力条件

        MessageBox.Show("推計が終了しました．")
        bl保存 = False

    End Sub
    ''' <summary>
    ''' Chooses the method through dialogs and runs it. Yes leads to the sign-condition dialog and
    ''' the full combination search (sel 1). No leads to the factor-selection dialog and a single
    ''' fit (sel 2), and any cancel gives sel 3. Results return through the ByRef arguments, and the
    ''' outcome through process.
    ''' </summary>
    Private Sub 計算方法選択実行(ByRef BETA(,) As Double, ByRef TV(,) As Double,
                            ByRef OPTOBJ As Double, ByRef AIC As Double)
        Dim sel As Integer, iM As Double
        Dim f As Form = New 計算方法選択()
        Dim 計算進捗表示 As 計算進捗状況
        Dim response As DialogResult

        f.ShowDialog()
        Select Case f.DialogResult
            Case DialogResult.Yes

                If MMAX >= 2 Then
                    f = New 符号条件
                    f.ShowDialog()

                    Select Case f.DialogResult
                        Case DialogResult.OK
                            ' The time factor shown grows as (2^MMAX - 1)^JMAX. For example, MMAX
                            ' 3 and JMAX 4 give 7^4 = 2401.
                            iM = (2 ^ MMAX - 1) ^ JMAX
                            response = MessageBox.Show("１回の計算時間の約" & iM.ToString & "倍かかります。よろしいですか？" _
                                                       , "確認", MessageBoxButtons.OKCancel, MessageBoxIcon.Information)
                            If response = DialogResult.OK Then
                                sel = 1
                            Else
                                sel = 3
                            End If
                        Case Else
                            sel = 3
                    End Select
                Else
                    ' With only the constant term there are no factors to constrain, so nothing is
                    ' dropped and a single fit runs with all dimN coefficients.
                    Ndel = 0
                    redimN = dimN - Ndel
                    ReDim DEL(Ndel)
                    sel = 2
                End If

            Case DialogResult.No
                f = New 因子選択
                f.ShowDialog()
                Select Case f.DialogResult

                    Case DialogResult.OK
                        sel = 2
                    Case Else
                        sel = 3
                End Select

            Case Else
                sel = 3

        End Select
        ' データの調整　推計パラメータの計算
        '  ====================================
        '  =====================　推計　====================================
        lb_State.Text = "推計中です．"
        ' sel 1 runs the search inside the progress dialog and copies the c-prefixed results. sel
        ' 2 calls Likelihood directly, and sel 3 estimates nothing.
        Select Case sel
            Case 1
                計算進捗表示 = New 計算進捗状況
                blCulmethod = True
                計算進捗表示.ShowDialog()
                Select Case 計算進捗表示.DialogResult
                    Case DialogResult.OK
                        ' Clone gives the form its own arrays, so a later search that refills
                        ' cOPTBETA and cOPTTV leaves these results unchanged.
                        BETA = cOPTBETA.Clone
                        TV = cOPTTV.Clone
                        OPTOBJ = cOPTOBJ
                        AIC = cAIC
                        process = 2
                    Case DialogResult.No
                        lb_State.Text = "推計に失敗しました．"
                        process = 1
                    Case Else
                        process = 1
                End Select
            Case 2

                blCulmethod = False
                Dim bl As Boolean
                Likelihood(BETA, OPTOBJ, TV, bl)
                If bl Then
                    ' The penalty is twice the parameters kept, dimN minus the Ndel dropped.
                    AIC = -2 * OPTOBJ + 2 * (dimN - Ndel)
                    process = 2
                Else
                    System.Windows.Forms.MessageBox.Show("推計に失敗しました．")
                    lb_State.Text = "推計に失敗しました．"
                    process = 1
                End If

            Case Else
                process = 1
        End Select
    End Sub
    ''' <summary>
    ''' Builds one row per rank i below JMAX and coefficient j, labelling each as adopted or dropped
    ''' from DEL. DEL(1..Ndel) must hold ascending flat indexes (i - 1) * MMAX + j, because it is
    ''' walked with a single pointer.
    ''' </summary>
    Private Sub MakeParameterTable(ByVal BETA(,) As Double, ByVal TV(,) As Double)

        Dim i, j, itV As Integer
        Dim dr As DataRow

        tb推計パラメータ = New DataTable
        With tb推計パラメータ
            With .Columns
                .Add("健全度", GetType(Integer))
                .Add("劣化因子", GetType(String))
                .Add("採用・不採用", GetType(String))
                .Add("ベータ", GetType(Double))
                .Add("t値", GetType(Double))
            End With
            itV = 1
            For i = 1 To JMAX - 1
                For j = 1 To MMAX
                    dr = tb推計パラメータ.NewRow()
                    dr("健全度") = i
                    dr("劣化因子") = FactorName(j - 1)

                    ' itV points at the next dropped index still to be matched. For example, with
                    ' MMAX 3 and DEL(1) = 5, the row for rank 2 and coefficient 2 is marked
                    ' dropped and itV moves past it. Once itV passes Ndel, every remaining row is
                    ' adopted.
                    If Ndel = 0 Or itV = Ndel + 1 Then
                        dr("採用・不採用") = "採用"
                    Else
                        If DEL(itV) = (i - 1) * MMAX + j Then
                            itV = itV + 1
                            dr("採用・不採用") = "不採用"
                        Else
                            dr("採用・不採用") = "採用"
                        End If
                    End If

                    dr("ベータ") = BETA(j, i)
                    dr("t値") = TV(j, i)
                    .Rows.Add(dr)
                Next
            Next

        End With
        Me.DGParameter.DataSource = tb推計パラメータ
    End Sub
    ' ====================================
    ' 表示ボタン押下　推移予測表の出力
    ' ====================================
    Private Sub bt_View_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_View.Click
        ' Asks for the output conditions, computes the transition and distribution tables, and
        ' charts them. Cancel and any failure return to stage 2 without changing the shown
        ' results.
        Dim stay As String = ""
        Dim NTerm As Integer
        Dim ofTerm As New 出力条件

        ' 条件表示
        process = -1
        プロセスの表示(process)

        ' The tables are built once per estimate, and only their rows are refilled on later views.
        If bltb出力 = False Then
            Call MakeOutputTable()
        End If
        ofTerm.ShowDialog()
        Select Case ofTerm.DialogResult
            Case DialogResult.Cancel
                process = 2

                プロセスの表示(process)
                Exit Sub
            Case Else
                ' The horizon is read from the shared NTerm that the dialog leaves behind.
                NTerm = variableModule.NTerm
        End Select


        Try
            ' The factor values in outputX and the interval in outputZ become the regressors and
            ' the term for every table entry.
            Call Input_to_OutputTable(stay, outputX, outputZ, NTerm)

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            stay = "出力条件を設定し直して下さい．"
            process = 2
            プロセスの表示(process)
            Exit Sub
        End Try

        If stay <> "" Then
            MessageBox.Show(stay)
            lb_State.Text = stay
            process = 2
            プロセスの表示(process)
            Exit Sub
        End If

        '  健全度推移のグラフへの設定
        DG推移確率.DataSource = tb推移確率
        ' Chart rows are zero-based, so NTerm years give the last row index NTerm - 1.
        Call 健全度分布グラフ(tbChart, NTerm - 1)
        Chart_Stay.Visible = True
        process = 3
        プロセスの表示(process)
        TabControl1.SelectedTab = Tab推移
        lb_Interval.Text = "推移間隔 ： " & ofTerm.tb_Interval.Text & "年"
    End Sub
    ''' <summary>
    ''' The transition table has one column per destination rank, named by its number. The chart
    ''' table has one integer percent column per rank, next to the year.
    ''' </summary>
    Private Sub MakeOutputTable()
        Dim I As Integer

        tb推移確率 = New DataTable
        With tb推移確率
            With .Columns
                .Add("健全度", GetType(Integer))
                For i = 1 To JMAX
                    .Add(i.ToString, GetType(Double))
                Next
            End With
        End With

        tbChart = New DataTable
        With tbChart
            With .Columns
                .Add("年度", GetType(Integer))
                For i = 1 To JMAX
                    .Add("健全度" & i.ToString, GetType(Integer))
                Next
            End With
        End With
        bltb出力 = True
    End Sub
    ''' <summary>
    ''' Rebuilds the coefficient matrix from the parameter table, with dropped coefficients zeroed.
    ''' It fills one transition row per starting rank for one interval ZK, then one chart row per
    ''' year starting from rank 1. Pi result codes 1 to 4 are turned into a message in stay.
    ''' </summary>
    Private Sub Input_to_OutputTable(ByRef stay As String, ByVal XK() As Double, ByVal ZK As Double, ByVal NTerm As Integer)
        Dim ang_Response(MMAX, JMAX - 1), ang_beta(MMAX, JMAX - 1) As Double
        Dim i, j, k, k1, iTerm As Integer
        Dim iresult As Integer
        Dim I一回, j一回 As Integer
        Dim dRow As DataRow
        Dim NResponse As Double

        For i = 1 To JMAX - 1
            ' Column 1 is the constant, so its regressor is always 1. Factor regressors come from
            ' XK(2..MMAX).
            ang_Response(1, i) = 1
            For j = 2 To MMAX
                ang_Response(j, i) = XK(j)
            Next
        Next

        For i = 0 To JMAX - 2
            For j = 0 To MMAX - 1
                ' Row i * MMAX + j holds rank i + 1 and coefficient j + 1, which matches the order
                ' of MakeParameterTable.
                ang_beta(j + 1, i + 1) = tb推計パラメータ.Rows(i * MMAX + j).Item("ベータ")
            Next
        Next

        For i = 1 To Ndel
            ' Recovers coefficient j and rank k from a flat index. For example, DEL 5 with MMAX 3
            ' gives j = (7 Mod 3) + 1 = 2 and k = (5 - 2) / 3 + 1 = 2.
            j = (DEL(i) + MMAX - 1) Mod MMAX + 1
            k = (DEL(i) - j) / MMAX + 1
            ang_beta(j, k) = 0
        Next

        ' Rows are cleared so that repeated views replace the earlier results instead of appending
        ' to them.
        tb推移確率.Rows.Clear()
        tbChart.Rows.Clear()

        With tb推移確率
            For I一回 = 1 To JMAX
                dRow = .NewRow
                dRow.Item("健全度") = I一回
                ' Destinations below the starting rank are set to 0. Only ranks from I一回 up to
                ' JMAX are computed.
                For j一回 = 1 To I一回 - 1
                    dRow.Item(j一回.ToString) = 0
                Next
                Try
                    For j一回 = I一回 To JMAX
                        NResponse = Pi(ang_beta, ang_Response, I一回, j一回, ZK, iresult)
                        Select Case iresult
                            Case 0
                            Case 1
                                stay = "ハザード率がマイナスです"
                                Exit Sub
                            Case 2
                                stay = "推移確率計算中，オーバーフロー"
                                Exit Sub
                            Case 3
                                stay = "推移確率がマイナスです"
                                Exit Sub
                            Case 4
                                stay = "推移確率が１より大です"
                                Exit Sub
                            Case Else
                                Exit Sub
                        End Select
                        ' Rounds to four decimals. For example, 0.123456 becomes Int(1235.06) /
                        ' 10000 = 0.1235.
                        dRow.Item(j一回.ToString) = Int(NResponse * 10000 + 0.5) / 10000
                    Next
                Catch ex As Exception
                    bltb出力 = False
                    stay = ex.Message
                    Exit Sub
                End Try

                .Rows.Add(dRow)
            Next
        End With


        ' ＝＝＝　===== ===============　Chartのための計算　============================================
        With tbChart
            For iTerm = 1 To NTerm

                dRow = .NewRow
                dRow.Item("年度") = iTerm
                k1 = 0
                For j一回 = 1 To JMAX

                    ' Every chart row starts from rank 1, over a term of ZK times the year. Year 3
                    ' with ZK 2, for instance, uses a term of 6.
                    NResponse = Pi(ang_beta, ang_Response, 1, j一回, ZK * iTerm, iresult)
                    Select Case iresult
                        Case 0
                        Case 1
                            stay = "ハザード率がマイナスです"
                            Exit Sub
                        Case 2
                            stay = "状態確率計算中，オーバーフロー"
                            Exit Sub
                        Case 3
                            stay = "状態確率がマイナスです"
                            Exit Sub
                        Case 4
                            stay = "状態確率が１より大です"
                            Exit Sub
                        Case Else
                            Exit Sub
                    End Select
                    ' Converts to a whole percent. For example, 0.347 becomes Int(35.2) = 35.
                    k = Int(NResponse * 100 + 0.5)
                    dRow.Item("健全度" & j一回.ToString) = k
                Next
                .Rows.Add(dRow)
            Next
        End With
    End Sub
    ''' <summary>
    ''' Turns the percent table into cumulative per-year values and draws them as a stacked area,
    ''' one series per rank, with a fixed 0 to 100 axis and fixed colours.
    ''' </summary>
    Private Sub 健全度分布グラフ(ByVal tb As DataTable, ByVal zTerm As Integer)
        ' =====================================================================================
        ' 推移確率データから構成された健全度のヒストグラムを作成する
        ' =====================================================================================
        Dim i, j, iJ As Integer
        Dim Ratio(zTerm, JMAX - 1), RatioSum(zTerm, JMAX - 1) As Integer
        Dim gTermName() As String
        Dim Title, xTitle, yTitle As String
        Title = "経年的健全度分布"
        xTitle = "（年）"
        yTitle = "割合 %"
        Array.Clear(Ratio, 0, Ratio.Length)
        iJ = 1
        For j = 0 To JMAX - 1
            For i = 0 To zTerm
                ' Offset 1 skips the year column, so column j + 1 holds rank j + 1.
                Ratio(i, j) = tb.Rows(i)(iJ + j)
            Next
        Next
        Array.Clear(RatioSum, 0, RatioSum.Length)
        ' Each rank's value is added to the ranks before it so the areas stack. For example, 60,
        ' 30 and 10 become 60, 90 and 100.
        For i = 0 To zTerm
            RatioSum(i, 0) = Ratio(i, 0)
            For j = 0 To JMAX - 2
                RatioSum(i, j + 1) = Ratio(i, j + 1) + RatioSum(i, j)
            Next
        Next

        ReDim gTermName(JMAX)
        For i = 1 To JMAX
            gTermName(i - 1) = "健全度" & i.ToString
        Next

        With Chart_Stay
            .chartType = MSChart20Lib.VtChChartType.VtChChartType2dArea
            .SeriesType = MSChart20Lib.VtChSeriesType.VtChSeriesType2dBar
            With .Legend.Location
                .Visible = True
                .LocationType = MSChart20Lib.VtChLocationType.VtChLocationTypeRight
            End With
            ' Column and row counts must be set before chartform, because it labels rows by
            ' looping over RowCount.
            .ColumnCount = JMAX
            .RowCount = zTerm + 1

            Call chartform(Chart_Stay, Title, xTitle, yTitle)
            For j = 1 To .ColumnCount
                .DataGrid.ColumnLabel(j, 1) = gTermName(j - 1)
            Next j
            For i = 1 To .RowCount
                .Row = i
                For j = 1 To .ColumnCount
                    .Column = j
                    .Data = RatioSum(i - 1, j - 1)   ' row=1  に対応．．
                Next

            Next
            ' A fixed maximum of 100 with 5 divisions gives gridlines every 20 percent.
            With .Plot.Axis(MSChart20Lib.VtChAxisId.VtChAxisIdY).ValueScale
                .Auto = False
                .Maximum = 100
                .MajorDivision = 5
            End With

            Dim R, G, B As Integer
            Dim c As MSChart20Lib.VtColor

            ' 系列で色指定
            For i = 1 To .ColumnCount
                ' The -1 data point entry of each series is used to set the fill colour for the
                ' whole series. Automatic is turned off so the chosen colour is kept.
                c = .Plot.SeriesCollection(i).DataPoints.Item(-1).Brush.FillColor
                c.Automatic = False

                Call DColor(i, R, G, B)
                c.Set(R, G, B)
            Next
        End With

    End Sub
    ''' <summary>
    ''' Sets the chart title, the sparse year labels and both axis titles. RowCount must already be
    ''' set.
    ''' </summary>
    Private Sub chartform(ByRef chart As AxMSChart20Lib.AxMSChart, ByVal tabletitle As String, ByVal Xtitle As String, ByVal Ytitle As String)
        ' ===============================================================================
        ' チャートのタイトル等の付加
        ' ===============================================================================
        Dim i, k As Integer

        With chart
            'タイトルつける
            With .Title
                .Text = tabletitle
                .TextLayout.HorzAlignment = MSChart20Lib.VtHorizontalAlignment.VtHorizontalAlignmentCenter
                .VtFont.Size = 14
            End With

            ' 年度
            For i = 1 To .RowCount
                ' Only every tenth row gets a label. For example, row 11 gets "10" and row 21 gets
                ' "20", while row 1 keeps its label and all other rows are blanked.
                If i Mod 10 = 1 Then
                    If i <> 1 Then
                        k = i - 1
                        .DataGrid.RowLabel(i, 1) = k.ToString
                    End If
                Else
                    .DataGrid.RowLabel(i, 1) = ""
                End If
            Next

            With .Plot
                With .Axis(MSChart20Lib.VtChAxisId.VtChAxisIdX)
                    With .AxisTitle
                        .Text = Xtitle
                        .VtFont.Size = 9
                    End With
                End With
                With .Axis(MSChart20Lib.VtChAxisId.VtChAxisIdY)
                    With .AxisTitle
                        .Text = Ytitle
                        .VtFont.Size = 9
                        .TextLayout.Orientation = MSChart20Lib.VtOrientation.VtOrientationVertical
                    End With
                End With
            End With
        End With
    End Sub
    ''' <summary>
    ''' Maps series 1 to 8 to fixed RGB colours, from blue for rank 1 up to green-yellow for rank 8.
    ''' </summary>
    Private Sub DColor(ByVal i As Integer, ByRef iR As Integer, ByRef iG As Integer, ByRef iB As Integer)
        ' 色の決定
        If i > 8 Then
            MessageBox.Show("色が考慮されていません")
            iR = 0 : iG = 0 : iB = 0
        End If
        Select Case i
            Case 8
                iR = 128 : iG = 255 : iB = 0
            Case 7
                iR = 0 : iG = 255 : iB = 128
            Case 6
                iR = 0 : iG = 128 : iB = 255
            Case 5
                iR = 255 : iG = 0 : iB = 0
            Case 4
                iR = 255 : iG = 128 : iB = 0
            Case 3
                iR = 255 : iG = 255 : iB = 0
            Case 2
                iR = 0 : iG = 255 : iB = 0
            Case 1
                iR = 0 : iG = 0 : iB = 255
        End Select
    End Sub
    ''' <summary>
    ''' Only a completed save leaves process at 4. A cancel or error keeps stage 3, and bl保存 stays
    ''' False.
    ''' </summary>
    Private Sub 結果の保存_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_reserve.Click
        Dim sStay As String = ""
        process = 3
        Call シミュレーション結果保存(sStay)
        If process <> 4 Then
            process = 3
            プロセスの表示(process)
            Exit Sub
        Else
            プロセスの表示(process)
            MessageBox.Show("保存しました。")
            bl保存 = True
        End If
    End Sub
    ''' <summary>
    ''' Writes the parameter, transition and distribution tables to three named sheets of the chosen
    ''' file. process is set to 4 only after the write returns.
    ''' </summary>
    Private Sub シミュレーション結果保存(ByRef stay As String)
        Dim i As Integer
        Dim stb(2) As DataTable
        Dim ssheetname(2) As String
        For i = 0 To 2
            stb(i) = New DataTable
        Next
        Dim myPath As String = System.IO.Directory.GetCurrentDirectory()

        '↓ファイル選択ダイアログ表示
        With SaveFileDialog1
            .Filter = "Microsoft Excel ブック (*.xls)|*.xls"
            .InitialDirectory = myPath
            If .ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            End If

            stb(0) = tb推計パラメータ
            stb(1) = tb推移確率
            stb(2) = tbChart
            ssheetname(0) = "推計パラメータ"
            ssheetname(1) = "推移確率"
            ssheetname(2) = "健全度分布"
            process = -1
            プロセスの表示(process)
            Try
                ' The sheet names pair with the tables by index, and 3 gives how many pairs to
                ' write.
                xls_from_table_adding_sheet(.FileName, stb, ssheetname, 3)
            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Me.lb_State.Text = ex.Message
                stay = ex.Message
                Exit Sub
            End Try
        End With
        process = 4
    End Sub
    ''' <summary>
    ''' Enables the step controls at indexes 0 to index and disables the rest up to 3, then shows
    ''' the text for that stage. For example, index 1 enables controls 0 and 1 and disables 2 and 3,
    ''' while -1 disables all four.
    ''' </summary>
    Private Sub プロセスの表示(ByVal index As Integer)
        Dim i As Integer
        With Me.Panel1.Controls
            For i = 0 To index
                .Item(i).Enabled = True
            Next
            For i = index + 1 To 3
                .Item(i).Enabled = False
            Next
        End With
        With Me.lb_State
            Select Case index
                Case 0
                    .Text = "点検データを入力して下さい．"
                Case 1
                    .Text = "推計が可能です．"
                Case 2
                    .Text = "推計が終了しました．推移確率，健全度分布の算出が可能です．"
                Case 3
                    Me.lb_State.Text = "推移確率，健全度分布を算出しました．必要に応じて保存してください．"
                    Me.lb_Interval.Visible = True
                Case 4
                    .Text = "保存が完了しました．"
            End Select
        End With

        ' The interval label is shown only once output exists, that is at stage 3 or later.
        If index < 3 Then
            Me.lb_Interval.Visible = False
        End If

    End Sub


End Class
