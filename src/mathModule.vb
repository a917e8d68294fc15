' Fits a multi-stage hazard model by maximum likelihood: each stage k has hazard THETA(k) = Σ
' BETA(j, k)·XK(j, k), and each record contributes the probability of moving from stage IK to
' stage JK within time ZK. Likelihood restarts Newton–Raphson up to ten times from perturbed
' starting values, then, once a run converges, inverts the negated reduced Hessian to turn BETA
' into t-values and evaluates the log-likelihood through OBJ. For each record, NEWTON_RAPHSON
' calls read_data, then THETAVALUE to fill the shared THETA, THETASA and MINT, then
' FIRST_DIFFERENTIAL and HESSIAN, which must run in that order on the same record. All routines
' report through the shared ErrorNo, which callers test after each call; parameters listed in DEL
' are held at zero and removed from both matrix systems.
Option Strict Off
Option Explicit On 
Module mathModule
    ''' <summary>
    ''' Shared failure code: 1 no convergence in 100 steps, 2 singular pivot in MATRIX_1, 3 exponent
    ''' above 700 in Dexp, 4 negative hazard, 5 zero product of hazard differences, 11 tiny pivot in
    ''' matrix_inverse. Only Likelihood and Pi reset it, so a stale value makes later checks stop
    ''' early.
    ''' </summary>
    Dim ErrorNo As Integer '0:ノーエラー

    ''' <summary>
    ''' Hazard per stage, filled by THETAVALUE for stages IK..JK only; THETA(JMAX) stays 0, so the
    ''' last stage is never left.
    ''' </summary>
    Dim THETA() As Double
    ''' <summary>
    ''' THETASA(i, j) = THETA(i) − THETA(j) over IK..JK; products of these form the denominators in
    ''' PROB and the weights in FIRST_DIFFERENTIAL.
    ''' </summary>
    Dim THETASA(,) As Double
    ''' <summary>
    ''' Newton step length; Likelihood sets it to 1 on each restart and shrinks it after ErrorNo 3
    ''' or 4.
    ''' </summary>
    Dim alpha As Double
    ''' <summary>
    ''' Stage of the smallest hazard among IK..JK, excluding JMAX; set by THETAVALUE and read by
    ''' FIRST_DIFFERENTIAL.
    ''' </summary>
    Dim MINT As Integer
    ''' <summary>
    ''' Counts elements equal to key; an empty array gives 0.
    ''' </summary>
    Public Function ArrayCount(ByVal array() As Boolean, ByVal key As Boolean) As Integer
        Dim n As Integer
        n = 0
        For i As Integer = 0 To array.Length - 1
            If array(i) = key Then
                n = n + 1
            End If
        Next
        ArrayCount = n
    End Function
    ''' <summary>
    ''' Returns fitted coefficients in OPTBETA, log-likelihood in OPTOBJ and t-values in TV, with
    ''' blValue True only when some restart converged. If all ten restarts fail, OPTOBJ and TV are
    ''' left untouched and OPTBETA holds the last iterate. Message boxes are suppressed when
    ''' blCulmethod is set.
    ''' </summary>
    Public Sub Likelihood(ByRef OPTBETA(,) As Double, ByRef OPTOBJ As Double, ByRef TV(,) As Double, ByRef blValue As Boolean)
        Dim HES(,) As Double, REDEL(,) As Double, OptErrctr As String
        Dim BETAi(,) As Double, optctr As Integer
        '初期値の設定処理
        Dim REPT1 As Integer, i As Integer
        Dim j, CT, REPT, ctr As Integer
        Dim randxx As Double, BETA0 As Double, BETA1 As Double
        Dim rand As New Random()
        ' HES holds the full dimN-square Hessian and REDEL the reduced one after DEL entries are
        ' removed; the loops here index these arrays from 1.
        ReDim HES(dimN, dimN), BETAi(MMAX, JMAX - 1)
        ReDim REDEL(redimN, redimN)
        ReDim THETA(JMAX)
        ReDim THETASA(JMAX, JMAX)
        ErrorNo = 0
        ' Each restart's starting point depends on how the previous one failed, because ErrorNo
        ' still holds that code when the Select below runs.
        For REPT1 = 1 To 10
            blValue = False '2001.05.21
            alpha = 1
            BETA0 = 9 / 1000
            BETA1 = 22 / 1000
            Do
                ' randxx lies in 0.001..1 in steps of 0.001.
                randxx = rand.Next(1001) / 1000
            Loop Until randxx <> 0 '0の場合、繰り返し計算するため
            'オプション計算の設定
            Select Case ErrorNo
                ' Example: after a no-convergence failure with randxx = 0.5, BETA0 = 0.009·0.499 =
                ' 0.004491 and BETA1 = 0.022·0.5 = 0.011.
                Case 1
                    BETA0 = BETA0 * (randxx - 0.001)
                    BETA1 = BETA1 * randxx
                Case 2
                    BETA0 = BETA0 * (1 + randxx)
                    BETA1 = BETA1 * (1.01 + randxx)
                Case 3
                    alpha = alpha * 0.8
                    BETA0 = BETA0 * randxx
                    BETA1 = BETA1 * (randxx - 0.001)
                Case 4
                    alpha = alpha * 0.9
                    BETA0 = BETA0 * (randxx + 0.5)
                    BETA1 = BETA1 * (randxx + 0.3)
                Case 5
                    BETA0 = BETA0 * randxx
                    BETA1 = BETA1 * randxx
            End Select
            '初期値の設定(β(i,k)に一様乱数をかけ合わせる)
            For i = 1 To JMAX - 1
                For j = 1 To MMAX
                    ' Starting value grows with stage i: without any case applied, stage 1 gets
                    ' 0.022 + 0.009 = 0.031 and stage 2 gets 0.053.
                    BETAi(j, i) = i * BETA1 + BETA0
                    If j <> 1 AndAlso Sign(j - 2) = "－" Then BETAi(j, i) = -BETAi(j, i)
                Next
            Next
            ' Cleared only after the Select has read the old code, so the iterations start
            ' error-free.
            ErrorNo = 0
            For CT = 1 To Ndel
                ' Decodes the flat DEL index, counted MMAX rows per stage column; with MMAX = 3,
                ' DEL = 5 gives i = 2, j = 2, matching (2 − 1)·3 + 2 = 5.
                i = (DEL(CT) + MMAX - 1) Mod MMAX + 1
                j = (DEL(CT) - i) / MMAX + 1
                BETAi(i, j) = 0
            Next
            '初期値の代入
            OPTBETA = BETAi.Clone
            '繰り返し計算(ニュートンラフソン法)
            For REPT = 1 To 100 '繰り返し回数:100回
                ' Updates OPTBETA in place; HES receives the Hessian evaluated before that update.
                NEWTON_RAPHSON(OPTBETA, HES)
                '収束の判定
                If ErrorNo <> 0 And ErrorNo <> 4 Then Exit For '収束しない
                optctr = 1
                For CT = 1 To JMAX - 1
                    For j = 1 To MMAX
                        ' Relative-change test with tolerance 1e-6; for DEL entries both values
                        ' are 0, the ratio is NaN and the comparison is False, so those entries
                        ' never block convergence.
                        If Math.Abs(OPTBETA(j, CT) - BETAi(j, CT)) / Math.Abs(OPTBETA(j, CT)) > 0.000001 Then
                            optctr = 0
                            GoTo label
                        End If
                    Next
                Next
' Reached both after a failed test and after a pass, so BETAi always holds the iterate for the
' next comparison.
label:          BETAi = OPTBETA.Clone
                If optctr = 1 Then Exit For
                ' Running 100 steps without passing the test is reported as code 1.
                If REPT = 100 Then ErrorNo = 1
            Next
            Select Case ErrorNo
                Case 0
                    blValue = True '2001.05.21
                    ' Only a clean convergence reaches the t-test; exhausting the ten restarts
                    ' leaves through Exit Sub below.
                    GoTo t検定
                Case 1
                    OptErrctr = "繰り返し計算収束せず"
                Case 2
                    OptErrctr = "特異行列"
                Case 3
                    OptErrctr = "OverFlow"
                Case 4
                    OptErrctr = "ハザード率がマイナス"
                Case 5
                    OptErrctr = "Logに0が代入されました"
            End Select
        Next
        Exit Sub
t検定:
        ' Drops DEL rows and columns from the last Hessian, negates and inverts it, so REDEL's
        ' diagonal gives the variance estimates used for the t-values.
        DEL_MATRIX(HES, REDEL)
        For i = 1 To redimN
            For j = 1 To redimN
                REDEL(i, j) = -REDEL(i, j)
            Next
        Next
        matrix_inverse(REDEL, redimN)
        If ErrorNo <> 0 And Not blCulmethod Then Call MessageBox.Show("t検定中にエラーが発生しました")
        Try
            ' Log-likelihood at the converged coefficients; −10^15 marks a failed evaluation.
            OPTOBJ = OBJ(OPTBETA)
        Catch ex As Exception
            If Not blCulmethod Then
                Call MessageBox.Show("尤度計算中にエラーが発生しました")
                Call MessageBox.Show(ex.Message)
            End If
            OPTOBJ = -10 ^ 15
        End Try
        ' A leftover ErrorNo, including 11 from matrix_inverse, which OBJ does not clear and which
        ' makes it stop at its first check, replaces the result with −10^15.
        Select Case ErrorNo
            Case 0
            Case Else
                If Not blCulmethod Then Call MessageBox.Show("尤度計算中にエラーが発生しました")
                OPTOBJ = -10 ^ 15
        End Select
        ' j walks the reduced index in the same ascending flat order DEL_MATRIX used, so REDEL(j,
        ' j) pairs with OPTBETA(CT, i); deleted entries keep TV = 0.
        j = 0
        For i = 1 To JMAX - 1
            For CT = 1 To MMAX
                TV(CT, i) = 0
                For ctr = 1 To Ndel
                    If ((i - 1) * MMAX + CT = DEL(ctr)) Then GoTo nextl2
                Next
                j = j + 1
                Try
                    ' t-value = coefficient / standard error; a negative variance yields NaN
                    ' through Math.Sqrt rather than an exception.
                    TV(CT, i) = OPTBETA(CT, i) / Math.Sqrt(REDEL(j, j))
                Catch ex As Exception
                    If Not blCulmethod Then
                        Call MessageBox.Show("t検定中にエラーが発生しました")
                        Call MessageBox.Show(ex.Message)
                    End If
                End Try
nextl2:     Next
        Next
    End Sub
    ''' <summary>
    ''' One damped Newton step: sums the gradient S and Hessian HESS of the log-likelihood in the
    ''' flattened BETA over all records, drops DEL entries, solves for ID and subtracts alpha·ID.
    ''' Returns early without changing BETA whenever a helper sets ErrorNo.
    ''' </summary>
    Private Sub NEWTON_RAPHSON(ByRef BETA(,) As Double, ByRef HES(,) As Double)
        Dim HESS(dimN, dimN) As Double, S(dimN) As Double, REDEL(,) As Double
        Dim ID(redimN) As Double, REDL(redimN) As Double
        Dim HESSX(dimN, dimN) As Double, SX(dimN) As Double
        Dim IK, JK, I, J, K, L As Integer, ZK As Double, DL(JMAX - 1) As Double, PSUM(JMAX) As Double
        Dim Ik_t, Jk_t As Integer, ZK_t As Double, samectr As Integer
        Dim RECTR, CTR, CTR2, CT1, CT2, CTRb, CTR1, oh As Integer
        Dim XK(,) As Double, FDIF(JMAX - 1, JMAX - 1) As Double, XKT(,) As Double
        ReDim REDEL(redimN, redimN)
        ReDim XK(MMAX, JMAX - 1), XKT(MMAX, JMAX - 1)
        Array.Clear(S, 0, S.Length) : Array.Clear(HESS, 0, HESS.Length)
        ' XKT starts all zero while read_data always sets XK(1, 1) = 1, so the first record is
        ' never taken for a repeat.
        Ik_t = 0 : Jk_t = 0 : ZK_t = 0 : Array.Clear(XKT, 0, XKT.Length)
        'ループ一回目
        For RECTR = 0 To Totaldata - 1
            '読込
            Call read_data(RECTR, IK, JK, ZK, XK)
            ' A record identical to the previous one (IK, JK, ZK and covariates) has identical
            ' contributions, so SX and HESSX are added again instead of recomputed; only adjacent
            ' duplicates benefit.
            If IK = Ik_t And JK = Jk_t And ZK = ZK_t Then
                samectr = 1
                For CTR = 1 To JMAX - 1
                    For CTR2 = 1 To MMAX
                        If XK(CTR2, CTR) <> XKT(CTR2, CTR) Then
                            samectr = 2
                            GoTo nextl0
                        End If
                    Next
                Next
nextl0:
                If samectr = 1 Then
                    For I = 1 To dimN
                        S(I) = S(I) + SX(I)
                        For J = 1 To dimN
                            HESS(I, J) = HESS(I, J) + HESSX(I, J)
                        Next
                    Next
                    GoTo nextl1
                End If
            End If
            Array.Clear(SX, 0, SX.Length) : Array.Clear(HESSX, 0, HESSX.Length)
            ' Remembers this record for the duplicate check on the next one; SX and HESSX are
            ' refilled below.
            Ik_t = IK : Jk_t = JK : ZK_t = ZK : XKT = XK.Clone
            Call THETAVALUE(IK, JK, XK, BETA)
            If ErrorNo <> 0 Then Exit Sub
            Call FIRST_DIFFERENTIAL(IK, JK, ZK, DL, PSUM)
            If ErrorNo <> 0 Then Exit Sub
            ' Chain rule: THETA(I) is linear in BETA(CT1, I) with slope XK(CT1, I), so flat entry
            ' (I − 1)·MMAX + CT1 gets DL(I)·XK(CT1, I); stage JMAX has no coefficients and is
            ' skipped.
            For I = IK To JK
                If I <> JMAX Then
                    For CT1 = 1 To MMAX
                        K = (I - 1) * MMAX + CT1
                        SX(K) = DL(I) * XK(CT1, I)
                        S(K) = S(K) + SX(K)
                    Next
                End If
            Next
            Call HESSIAN(IK, JK, ZK, FDIF, DL, PSUM)
            If ErrorNo <> 0 Then Exit Sub
            ' Same chain rule twice: entry (K, L) is the second derivative in THETA(I), THETA(J)
            ' times both covariates.
            For I = IK To JK
                If I <> JMAX Then
                    For J = IK To JK
                        If J <> JMAX Then
                            For CT1 = 1 To MMAX
                                For CT2 = 1 To MMAX
                                    K = (I - 1) * MMAX + CT1
                                    L = (J - 1) * MMAX + CT2
                                    HESSX(K, L) = FDIF(I, J) * XK(CT1, I) * XK(CT2, J)
                                    HESS(K, L) = HESS(K, L) + HESSX(K, L)
                                Next
                            Next
                        End If
                    Next
                End If
            Next
nextl1: Next
        '決定パラメータの制約条件のカット 2000.7.23
        I = 0
        ' REDL keeps the non-DEL entries of S in ascending order, matching the rows DEL_MATRIX
        ' keeps.
        For CTRb = 1 To dimN
            For CTR1 = 1 To Ndel
                If CTRb = DEL(CTR1) Then GoTo label1
            Next
            I = I + 1 : REDL(I) = S(CTRb)
label1:
        Next
        Call DEL_MATRIX(HESS, REDEL)
        ' The full Hessian is handed back so Likelihood can form t-values from it after
        ' convergence.
        HES = HESS.Clone
        '連立一次方程式をガウスの消去法を使って解く
        Call MATRIX_1(redimN, REDEL, REDL, ID)
        ' ID is the Newton direction; a singular reduced Hessian sets ErrorNo 2 and BETA stays
        ' unchanged.
        If ErrorNo <> 0 Then Exit Sub
        I = 0
        For J = 1 To JMAX - 1
            For oh = 1 To MMAX
                For CTR1 = 1 To Ndel
                    If (J - 1) * MMAX + oh = DEL(CTR1) Then GoTo label
                Next
                I = I + 1
                ' Update beta − alpha·H⁻¹·g; alpha is 1 on a fresh start and 0.8 or 0.9 after
                ' ErrorNo 3 or 4.
                BETA(oh, J) = BETA(oh, J) - alpha * ID(I)
label:      Next
        Next
    End Sub
    ''' <summary>
    ''' Computes df(J) = ∂ log PROB / ∂ THETA(J) for one record, J in IK..JK except JMAX, and leaves
    ''' in PSUM the signed weights exp(−(THETA(I) − THETA(MINT))·ZK) / Π(THETA(n) − THETA(I)) that
    ''' HESSIAN reuses. Needs THETA, THETASA and MINT from THETAVALUE for the same record.
    ''' </summary>
    Private Sub FIRST_DIFFERENTIAL(ByVal IK As Integer, ByVal JK As Integer, _
                                   ByVal ZK As Double, ByRef df() As Double, ByRef PSUM() As Double)
        Dim SSS(JMAX) As Double, sum As Double, positive As Boolean
        Dim I As Integer, J As Integer
        Dim PROD As Double
        Dim n As Integer, MX As Double
        Dim ctr As Integer, sumweight As Double
        Array.Clear(PSUM, 0, PSUM.Length)
        For n = IK To JK
            ' A zero product means two stages share a hazard and the logarithm below would get 0,
            ' so ErrorNo 5 is raised.
            PROD = PROD1(THETASA, IK, JK, n)
            If PROD > 0 Then
                positive = True
            ElseIf PROD = 0 Then
                ErrorNo = 5 : Exit Sub
            Else
                positive = False
            End If
            ' Dropping the common factor exp(−THETA(MINT)·ZK) does not change df, since df is a
            ' weighted sum divided by the sum of the same weights.
            SSS(n) = -THETASA(n, MINT) * ZK - Math.Log(Math.Abs(PROD)) '変数分離(Zk項を抽出)2000.7.20
        Next
        MX = SSS(IK)
        For I = IK + 1 To JK
            If MX < SSS(I) Then MX = SSS(I)
        Next I
        ' Shifts all exponents so the largest is 650, under the 700 cap in Dexp.
        If MX > 650 Then
            For I = IK To JK
                SSS(I) = SSS(I) - MX + 650
                PSUM(I) = Dexp(SSS(I)) 'α(i,k)
                If ErrorNo <> 0 Then Exit Sub
                If positive = False Then PSUM(I) = -PSUM(I)
            Next
        Else
            For I = IK To JK
                PSUM(I) = Dexp(SSS(I))
                If ErrorNo <> 0 Then Exit Sub
                If positive = False Then PSUM(I) = -PSUM(I)
            Next
        End If
        ' Sets PSUM(I) from THETASA(I, MINT) with the sign of PROD; a value over the cap sets
        ' ErrorNo 3 through Dexp.
        For I = IK To JK
            PROD = PROD1(THETASA, IK, JK, I)
            If PROD > 0 Then
                PSUM(I) = Dexp(-THETASA(I, MINT) * ZK - Math.Log(PROD))
            Else
                PSUM(I) = -Dexp(-THETASA(I, MINT) * ZK - Math.Log(-PROD))
            End If
            If ErrorNo <> 0 Then Exit Sub
        Next
        '1次微分の計算
        Array.Clear(df, 0, df.Length)
        ' Derivative of log Σ w: for I = J the weight's own log-derivative is Σ 1/(THETA(n) −
        ' THETA(J)) − ZK, for I ≠ J it is −1/(THETA(J) − THETA(I)); the 1/THETA(J) term, only when
        ' J < JK, comes from the product THETA(IK..JK−1) and comes back unweighted after dividing
        ' by sumweight.
        For J = IK To JK
            If J = JMAX Then GoTo L1
            sumweight = 0
            For I = IK To JK
                sum = 0
                If I = J Then
                    For ctr = IK To JK
                        If ctr <> J Then sum = sum + 1 / (THETASA(ctr, J))
                    Next
                    sum = sum - ZK
                Else
                    sum = sum - 1 / (THETASA(J, I))
                End If
                If J <> JK Then sum = sum + 1 / THETA(J)
                sum = sum * PSUM(I)
                sumweight = sumweight + PSUM(I)
                df(J) = df(J) + sum
            Next
            df(J) = df(J) / sumweight
L1:     Next
    End Sub
    ''' <summary>
    ''' Fills HES(J, K) = ∂² log PROB / ∂THETA(J)∂THETA(K) for stages IK..JK except JMAX, reusing df
    ''' and the PSUM weights from FIRST_DIFFERENTIAL for the same record; entries outside that block
    ''' stay 0.
    ''' </summary>
    Private Sub HESSIAN(ByVal IK As Integer, ByVal JK As Integer, _
                        ByVal ZK As Double, ByRef HES(,) As Double, ByVal df() As Double, ByVal PSUM() As Double)
        Dim sweight As Double, sum As Double, sum1 As Double
        Dim I As Integer, J As Integer, K As Integer, P As Integer
        Dim CTR As Integer
        Array.Clear(HES, 0, HES.Length)
        ' Off-diagonal part: weighted mean of each weight's mixed second derivative minus
        ' df(J)·df(K), as for the log of a sum, plus df(J)/THETA(K) when K is inside the product
        ' range, then mirrored to HES(K, J).
        For J = IK To JK - 1
            For K = J + 1 To JK
                If K = JMAX Then GoTo L1
                sweight = 0
                For I = IK To JK
                    sum = 0
                    If I = J Then
                        '足す項
                        For CTR = IK To JK
                            If CTR <> J Then sum = sum + 1 / THETASA(CTR, J)
                        Next
                        sum = sum + 1 / THETA(J) + 1 / THETASA(K, J) - ZK
                        sum = -sum / THETASA(K, J)
                    ElseIf I = K Then
                        For CTR = IK To JK
                            If CTR <> K Then sum = sum + 1 / THETASA(CTR, K)
                        Next
                        sum = (sum - ZK) * (1 / THETA(J) - 1 / THETASA(J, K))
                        sum = sum - 1 / (THETASA(J, K) ^ 2)
                    Else
                        sum = 1 / (THETA(J)) - 1 / THETASA(J, I)
                        sum = -sum / THETASA(K, I)
                    End If
                    HES(J, K) = HES(J, K) + sum * PSUM(I)
                    sweight = sweight + PSUM(I)
                Next
                HES(J, K) = -df(J) * df(K) + HES(J, K) / sweight
                If K <> JK Then
                    HES(J, K) = HES(J, K) + df(J) / THETA(K)
                End If
                HES(K, J) = HES(J, K)
L1:         Next
        Next
        ' Diagonal part with the same identity; for I = J each term is the squared first
        ' log-derivative plus Σ 1/(THETA(P) − THETA(J))².
        For J = IK To JK
            If J = JMAX Then GoTo L2
            sweight = 0
            For I = IK To JK
                sum = 0
                sum1 = 0
                For P = IK To JK
                    If P <> J Then sum = sum + 1 / (THETASA(P, J) ^ 2)
                Next
                sum1 = -ZK
                If I = J Then
                    For P = IK To JK
                        If P <> J Then sum1 = sum1 + 1 / THETASA(P, J)
                    Next
                    sum = sum + sum1 ^ 2
                    If J <> JK Then sum = sum + (sum1 - 1 / THETA(J)) / THETA(J)
                Else
                    sum = 2 / (THETASA(J, I) ^ 2)
                    If J <> JK Then
                        sum = sum - 1 / (THETA(J) ^ 2)
                        sum = sum - 1 / (THETA(J) * THETASA(J, I))
                    End If
                End If
                HES(J, J) = HES(J, J) + sum * PSUM(I)
                sweight = sweight + PSUM(I)
            Next
            HES(J, J) = -(df(J) ^ 2) + HES(J, J) / sweight
            If J <> JK Then HES(J, J) = HES(J, J) + df(J) / THETA(J)
L2:     Next
    End Sub
    ''' <summary>
    ''' Caps the exponent at 700 (exp(700) ≈ 1.0e304, below the Double maximum near exp(709.78)) and
    ''' flags ErrorNo 3; smaller inputs, including large negatives that underflow to 0, go straight
    ''' to Math.Exp.
    ''' </summary>
    Private Function Dexp(ByVal x As Double) As Double
        If x > 700 Then
            Dexp = Math.Exp(700)
            ErrorNo = 3
        Else
            Dexp = Math.Exp(x)
        End If
    End Function
    ''' <summary>
    ''' Signed product Π(THETA(I) − THETA(cc)) over I = aa..bb except cc. Example: THETA = 0.5, 0.2,
    ''' 0 for stages 1..3 and cc = 2 gives 0.3·(−0.2) = −0.06; when aa = bb = cc the result is 1.
    ''' </summary>
    Private Function PROD1(ByVal thetadiff(,) As Double, ByVal aa As Integer, ByVal bb As Integer, ByVal cc As Integer) As Double
        Dim proda As Double
        Dim I As Integer
        proda = 1 'thetasaがマイナスをとるとき、符号を考える
        For I = aa To bb
            If I <> cc Then proda = thetadiff(I, cc) * proda
        Next
        PROD1 = proda
    End Function
    ''' <summary>
    ''' Sets THETA(K) = Σ BETA(J, K)·XK(J, K) for stages IK..JK, leaving JMAX and stages outside the
    ''' range at 0, then fills THETASA; a negative hazard sets ErrorNo 4 and returns before THETASA
    ''' is refreshed.
    ''' </summary>
    Private Sub THETAVALUE(ByVal IK As Integer, ByVal JK As Integer, ByVal XK(,) As Double, ByVal BETA(,) As Double)
        Dim K As Integer, J As Integer
        Dim THETAMIN As Double
        Array.Clear(THETA, 0, THETA.Length)
        ' MINT becomes the stage of the smallest hazard, which keeps each separated exponent
        ' -THETASA(n, MINT) * ZK in FIRST_DIFFERENTIAL at or below THETA(MINT) * ZK.
        THETAMIN = 1.0E+20 : MINT = IK
        For K = IK To JK
            If K <> JMAX Then
                For J = 1 To MMAX
                    THETA(K) = THETA(K) + BETA(J, K) * XK(J, K)
                Next
                If THETA(K) < 0 Then ErrorNo = 4 : Exit Sub
                If THETAMIN > THETA(K) Then THETAMIN = THETA(K) : MINT = K
            End If
        Next
        Call value_difference(THETASA, THETA, IK, JK)
    End Sub
    ''' <summary>
    ''' Antisymmetric table THETASA(I, J) = THETA(I) − THETA(J) with a zero diagonal, filled only
    ''' over IK..JK.
    ''' </summary>
    Private Sub value_difference(ByRef THETASA(,) As Double, ByVal THETA() As Double, ByVal IK As Integer, ByVal JK As Integer)
        Dim I As Integer, J As Integer
        Array.Clear(THETASA, 0, THETASA.Length)
        For J = IK To JK
            For I = IK To JK
                THETASA(I, J) = THETA(I) - THETA(J)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Loads record K: IK and JK from rows 0 and 1 of RankData, ZK from TermData, and a covariate
    ''' vector of a constant 1 followed by XiData(0..MMAX−2, K), copied to every stage column
    ''' 1..JMAX−1.
    ''' </summary>
    Private Sub read_data(ByVal K As Integer, ByRef IK As Integer, ByRef JK As Integer, ByRef ZK As Double, _
                          ByRef XK(,) As Double)
        Dim I As Integer, J As Integer, CTR As Integer, oh As Integer
        IK = RankData(0, K) : JK = RankData(1, K) : ZK = TermData(K)
        XK(1, 1) = 1
        For I = 2 To MMAX
            XK(I, 1) = XiData(I - 2, K)
        Next
        For J = 2 To JMAX - 1
            For I = 1 To MMAX
                XK(I, J) = XK(I, 1)
            Next
        Next
        ' Zeroing the covariate of each DEL entry removes its coefficient from THETA, which keeps
        ' deleted parameters out of the fit.
        For CTR = 1 To Ndel
            oh = (DEL(CTR) + MMAX - 1) Mod MMAX + 1
            J = (DEL(CTR) - oh) / MMAX + 1
            XK(oh, J) = 0
        Next
    End Sub
    ''' <summary>
    ''' Single-record probability: resets ErrorNo, computes hazards and PROB, and reports ierror 1
    ''' for a negative hazard (Pi then stays 0), 2 for overflow, and 3 or 4 when the value falls
    ''' below 0 or above 1.
    ''' </summary>
    Public Function Pi(ByVal BETA(,) As Double, ByVal XK(,) As Double, ByVal IK As Integer, ByVal JK As Integer, _
                       ByVal ZK As Double, ByRef ierror As Integer) As Double
        'PI関数の計算
        ierror = 0
        ErrorNo = 0
        Call THETAVALUE(IK, JK, XK, BETA)
        If ErrorNo <> 0 Then
            ierror = 1
        Else
            Pi = PROB(IK, JK, ZK)
            If ErrorNo <> 0 Then
                ierror = 2
            Else
                If Pi < 0 Then ierror = 3
                If Pi > 1 Then ierror = 4
            End If
        End If
    End Function
    Private Function PROB(ByVal I As Integer, ByVal J As Integer, ByVal Z As Double) As Double
        Dim K As Integer
        Dim sum As Double, SUMPROD As Double, PROD As Double, i1 As Integer
        sum = 0 : SUMPROD = 1 : PROD = 0
        For i1 = I To J - 1
            SUMPROD = SUMPROD * THETA(i1)
        Next
        For K = I To J
            ' Subtracting Log|PROD| keeps each term under Dexp's cap check; equal hazards make
            ' PROD 0, the exponent +Infinity, and Dexp then sets ErrorNo 3.
            PROD = PROD1(THETASA, I, J, K)
            If PROD > 0 Then
                sum = sum + Dexp(-THETA(K) * Z - Math.Log(PROD))
            Else
                sum = sum + -Dexp(-THETA(K) * Z - Math.Log(-PROD))
            End If
            If ErrorNo <> 0 Then PROB = sum : Exit Function
        Next
        PROB = SUMPROD * sum '追加
    End Function
    ''' <summary>
    ''' Log-likelihood Σ log PROB over all records; a duplicate of the previous record reuses PPROB,
    ''' and a probability at or below 1e−305 counts as −10^30. On any ErrorNo the loop stops and the
    ''' partial sum is returned, so the caller must test ErrorNo.
    ''' </summary>
    Private Function OBJ(ByVal BETA(,) As Double) As Double
        Dim LLF As Double, ZK As Double
        Dim IK As Integer, JK As Integer
        Dim PI1 As Double, PPROB As Double
        Dim Ik_t, Jk_t As Integer, ZK_t As Double, samectr As Integer
        Dim RECTR, CTR, CTR2 As Integer
        Dim XK(,) As Double, XKT(,) As Double
        ReDim XK(MMAX, JMAX - 1), XKT(MMAX, JMAX - 1)
        LLF = 0 : Ik_t = 0 : Jk_t = 0 : ZK_t = 0 : Array.Clear(XKT, 0, XKT.Length)
        For RECTR = 0 To Totaldata - 1
            Call read_data(RECTR, IK, JK, ZK, XK) '各回数毎のデータ(Ik,Jk,xk,Zk)の入力
            If IK = Ik_t And JK = Jk_t And ZK = ZK_t Then
                samectr = 1
                For CTR = 1 To JMAX - 1
                    For CTR2 = 1 To MMAX
                        If XK(CTR2, CTR) <> XKT(CTR2, CTR) Then
                            samectr = 2
                            GoTo nextl4
                        End If
                    Next
                Next
                If samectr = 1 Then
                    LLF = LLF + PPROB : GoTo nextl5
                End If
            End If
nextl4:     Ik_t = IK : Jk_t = JK : ZK_t = ZK : XKT = XK.Clone
            Call THETAVALUE(IK, JK, XK, BETA)
            If ErrorNo <> 0 Then Exit For
            '対数尤度関数の計算
            PI1 = PROB(IK, JK, ZK)
            If ErrorNo <> 0 Then Exit For
            If PI1 <= 1.0E-305 Then
                PPROB = -10 ^ 30 : LLF = LLF - 10 ^ 30
            Else
                PPROB = Math.Log(PI1) : LLF = LLF + PPROB
            End If
nextl5: Next
        OBJ = LLF
    End Function
    ''' <summary>
    ''' Copies A into B without the rows and columns whose 1-based index is in DEL, packing the rest
    ''' in ascending order; with dimN = 4 and DEL = {2}, B(2, 3) receives A(3, 4).
    ''' </summary>
    Private Sub DEL_MATRIX(ByVal A(,) As Double, ByRef B(,) As Double)
        Dim I As Integer, ctr As Integer, J As Integer, M As Integer, L As Integer
        M = 0
        For I = 1 To dimN
            For ctr = 1 To Ndel
                If I = DEL(ctr) Then GoTo nextn2
            Next
            M = M + 1
            J = 0
            For L = 1 To dimN
                For ctr = 1 To Ndel
                    If L = DEL(ctr) Then GoTo nextn1
                Next
                J = J + 1
                B(M, J) = A(I, L)
nextn1:     Next
nextn2: Next
    End Sub
    ''' <summary>
    ''' Solves A·X = b by LU decomposition with partial pivoting, swapping IPVT entries instead of
    ''' rows; A is overwritten with multipliers below and reciprocal pivots on the diagonal, b is
    ''' only read. A pivot of magnitude 1e−75 or less sets ErrorNo 2 and leaves X unset.
    ''' </summary>
    Private Sub MATRIX_1(ByVal N As Integer, ByRef A(,) As Double, ByRef b() As Double, ByRef X() As Double)
        Dim P As Integer, k As Integer, i As Integer, J As Integer
        Dim IPVT() As Integer, A_MAX As Double, HENK(N) As Double, BUNM1 As Integer
        ReDim IPVT(N)
        For i = 1 To N
            IPVT(i) = i
        Next
        For k = 1 To N
            P = k : A_MAX = Math.Abs(A(IPVT(P), k))
            For J = k + 1 To N
                ' >= makes the last of several equal-magnitude rows the pivot.
                If System.Math.Abs(A(IPVT(J), k)) >= A_MAX Then
                    P = J : A_MAX = Math.Abs(A(IPVT(P), k))
                End If
            Next
            If P <> k Then
                BUNM1 = IPVT(k) : IPVT(k) = IPVT(P) : IPVT(P) = BUNM1
            End If
            If Math.Abs(A(IPVT(k), k)) <= 1.0E-75 Then
                ErrorNo = 2 : Exit Sub
            End If
            ' Storing the reciprocal lets elimination and back substitution multiply instead of
            ' divide.
            A(IPVT(k), k) = 1 / A(IPVT(k), k)
            For i = k + 1 To N
                A(IPVT(i), k) = A(IPVT(i), k) * A(IPVT(k), k)
            Next
            For J = k + 1 To N
                For i = k + 1 To N
                    HENK(i) = A(IPVT(i), J) - A(IPVT(i), k) * A(IPVT(k), J)
                Next
                For i = k + 1 To N
                    A(IPVT(i), J) = HENK(i)
                Next
            Next
        Next
        ' Forward substitution with the unit lower factor on the permuted b, then back
        ' substitution multiplying by each stored reciprocal pivot.
        For i = 1 To N
            X(i) = b(IPVT(i))
        Next
        For k = 1 To N
            For i = k + 1 To N
                X(i) = X(i) - A(IPVT(i), k) * X(k)
            Next
        Next
        X(N) = X(N) * A(IPVT(N), N)
        For k = N To 2 Step -1
            For i = 1 To k - 1
                X(i) = X(i) - A(IPVT(i), k) * X(k)
            Next
            X(k - 1) = X(k - 1) * A(IPVT(k - 1), k - 1)
        Next
    End Sub
    '逆行列
    Private Sub matrix_inverse(ByRef A(,) As Double, ByVal N As Integer) '逆行列の求め方
        ' In-place Gauss–Jordan inversion with full pivoting: physical row swaps are logged in
        ' IPVT and column swaps in JPVT. A remaining largest pivot below 1e−10 sets ErrorNo 11 and
        ' leaves A partly reduced.
        Dim i As Integer, j As Integer, k As Integer, IPVT() As Integer, aweps As Double, eps As Double
        Dim a0 As Double, JPVT() As Integer, BB(N) As Double, m As Integer, mc As Integer
        ReDim IPVT(N), JPVT(N)
        eps = 0.0000000001
        For i = 1 To N
            IPVT(i) = i
            JPVT(i) = i
        Next
        For k = 1 To N
            aweps = Math.Abs(A(k, k)) : m = k : mc = k
            For j = k To N
                For i = k To N
                    If aweps < Math.Abs(A(i, j)) Then _
                            aweps = Math.Abs(A(i, j)) : m = i : mc = j
                Next
            Next
            If aweps < eps Then
                ErrorNo = 11 : Exit Sub
            Else : End If
            If k <> m Then
                For i = 1 To N
                    a0 = A(k, i) : A(k, i) = A(m, i) : A(m, i) = a0
                Next
                j = IPVT(k) : IPVT(k) = IPVT(m) : IPVT(m) = j
            Else : End If
            If k <> mc Then
                For i = 1 To N
                    a0 = A(i, k) : A(i, k) = A(i, mc) : A(i, mc) = a0
                Next
                m = JPVT(k) : JPVT(k) = JPVT(mc) : JPVT(mc) = m
            End If
            ' Setting the pivot cell to 1 before dividing the row leaves 1/pivot there, so the
            ' inverse builds in the same storage.
            a0 = A(k, k) : A(k, k) = 1
            For j = 1 To N
                A(k, j) = A(k, j) / a0
            Next
            For i = 1 To N
                If i <> k Then
                    ' Clearing A(i, k) first leaves −a0/pivot in that column after the row
                    ' operation.
                    a0 = A(i, k) : A(i, k) = 0
                    For j = 1 To N
                        A(i, j) = A(i, j) - a0 * A(k, j)
                    Next
                Else : End If
            Next
        Next
        ' Undoes the pivoting: a row swap of the input permutes columns of its inverse and a
        ' column swap permutes rows, so rows are reordered by JPVT here and columns by IPVT below.
        For j = 1 To N
            For i = 0 To N
                k = JPVT(i) : BB(k) = A(i, j)
            Next
            For i = 1 To N
                A(i, j) = BB(i)
            Next
        Next
        For i = 1 To N
            For j = 1 To N
                k = IPVT(j) : BB(k) = A(i, j)
            Next
            For j = 1 To N
                A(i, j) = BB(j)
            Next
        Next
    End Sub
End Module
