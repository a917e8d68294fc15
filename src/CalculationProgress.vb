' Runs an exhaustive search over which terms to keep, on a worker thread started when the dialog
' loads, and shows its progress in the dialog. Each on/off pattern of the flgDel flags becomes a
' DEL list, is passed to Likelihood, screened on t-values and signs, and scored by AIC. The lowest
' score's results go to the module's cOPT variables and DEL. The thread t is shared by Load, the
' cancel button and FormClosed, and every control update goes through Invoke.
Imports System.Threading
Public Class 計算進捗状況

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    ''' <summary>
    ''' The search thread; set in Load and stopped by both the cancel button and FormClosed.
    ''' </summary>
    Dim t As Thread

    Private Sub 計算進捗状況_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label2.Visible = False
        Label3.Visible = False
        lbState.Text = "すべての可能性について試算中です..."

        t = New Thread(AddressOf RunSearch)
        t.Start()

    End Sub

    Private Sub RunSearch()
        Dim Nelement As Integer
        ' One flag per column 1..JMAX-1 and row 2..MMAX, so JMAX 3 and MMAX 4 give 6 flags.
        Nelement = (JMAX - 1) * (MMAX - 1)
        最適探索(Nelement)
    End Sub

    Private Sub キャンセル_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        StopThread(t)
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub

    Protected Sub StopThread(ByVal t As Thread)
        t.Abort()
    End Sub

    ' However the window closes, the search stops with it; a finished search is left as it is.
    Private Sub 計算進捗状況_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        StopThread(t)
    End Sub

    Public Sub 最適探索(ByVal Nelement As Integer)
        '変数の定義
        '変数の定義---------------------------
        Dim xStz As Double
        Dim Convergence As Boolean
        Dim I, J, K As Integer         'カウンター用
        Dim T_I, T_J, T_K As Integer   'カウンター用
        Dim Nmax As Integer            '最大試行回数
        Dim DEL_temp() As Integer       '一時的に用いる
        Dim AICnew As Double            '尤度比カイの２乗

        Dim Ndel_temp As Integer       '削除された一時的な数

        Dim TV(,) As Double
        Dim Beta(,) As Double



        '全探索
        ReDim TV(MMAX, JMAX - 1)
        ReDim Beta(MMAX, JMAX - 1)
        Dim flgDel(Nelement - 1) As Boolean

        ReDim cOPTBETA(MMAX, JMAX - 1)
        ReDim cOPTTV(MMAX, JMAX - 1)

        ' Counts every on/off pattern of the flags, so 6 flags give 64; CInt overflows once
        ' Nelement reaches 31.
        Nmax = CInt(2 ^ Nelement)

        Array.Clear(flgDel, 0, flgDel.Length)

        ' The dialog's controls belong to the thread that showed it, so this thread changes them
        ' through Invoke.
        Me.Invoke(Sub()
                      With ProgressBar1
                          .Minimum = 0
                          .Maximum = Nmax ' Count
                          .Value = 0
                      End With
                  End Sub)

        Process(0, Nmax, 0)

        ' Starts far above any likely score, so the first candidate that passes the checks is
        ' kept.
        cAIC = 1.0E+20
        Convergence = False
        K = 0
        For T_K = 1 To Nmax
            Dim IsError As Boolean


            ' Advances flgDel like a binary counter with True as 1: flags flip from index 0 until
            ' one turns True. Starting all False, two flags go FF, TF, FT, TT, so each pattern
            ' comes up once.
            If T_K <> 1 Then
                For T_I = 0 To Nelement - 1
                    flgDel(T_I) = Not flgDel(T_I)

                    If flgDel(T_I) = True Then
                        Exit For
                    End If

                Next
            End If

            Ndel = ArrayCount(flgDel, False)
            redimN = dimN - Ndel

            ReDim DEL(Ndel)
            Ndel = 0

            ' Each False flag adds a DEL entry from index 1. Flag f maps to (f div (MMAX-1))*MMAX
            ' + (f mod (MMAX-1)) + 2, so MMAX 4 and f 4 give 1*4 + 1 + 2 = 7.
            For T_I = 0 To Nelement - 1
                If flgDel(T_I) = False Then
                    J = T_I Mod (MMAX - 1)
                    I = CInt((T_I - J) / (MMAX - 1))
                    J = J + 2
                    Ndel = Ndel + 1
                    DEL(Ndel) = I * MMAX + J
                End If
            Next

            Call Likelihood(Beta, xStz, TV, IsError)
            If IsError = True Then
                'ここに符号チェック
                '符号条件に一致するかのチェック
                For T_J = 1 To JMAX - 1
                    ' Row 1 of every column needs an absolute TV of at least 2. Each term whose
                    ' flag is True needs the same, plus a Beta whose sign agrees with Sign for its
                    ' row when that is ＋ or －. Any miss jumps to NextStep without counting a
                    ' success.
                    T_I = 1
                    If Math.Abs(TV(T_I, T_J)) < 2 Then
                        GoTo NextStep
                    End If

                    For T_I = 2 To MMAX
                        ' Reverses the DEL mapping: column T_J and row T_I give back their flag
                        ' index.
                        J = (T_J - 1) * (MMAX - 1) + (T_I - 2)
                        If flgDel(J) = True Then

                            If Math.Abs(TV(T_I, T_J)) < 2 Then
                                GoTo NextStep
                            End If

                            Select Case Sign(T_I - 2)
                                Case "＋"
                                    If Beta(T_I, T_J) < 0 Then
                                        GoTo NextStep
                                    End If
                                Case "－"
                                    If Beta(T_I, T_J) > 0 Then
                                        GoTo NextStep
                                    End If
                                Case Else
                            End Select
                        End If
                    Next
                Next
                '符号条件に一致するかのチェック　終了

                Convergence = True


                K = K + 1
                ' For example, xStz -50, dimN 10 and Ndel 4 give 112.
                AICnew = (-2 * xStz + 2 * (dimN - Ndel))

                ' Using >= lets a later candidate with an equal score replace the earlier one.
                If cAIC >= AICnew Then

                    cAIC = AICnew
                    cOPTOBJ = xStz
                    ' Clone stores separate copies, so the saved best stays fixed while the
                    ' working arrays are reused.
                    cOPTBETA = Beta.Clone()
                    cOPTTV = TV.Clone()
                    Ndel_temp = Ndel

                    ReDim DEL_temp(Ndel_temp)
                    DEL_temp = DEL.Clone()

                End If


            End If

NextStep:
            ' Process moves itself onto the UI thread when it is called from this search thread.
            Process(T_K, Nmax, K)

            Me.Invoke(New MethodInvoker(AddressOf Me.lbProcess.Update))
            Me.Invoke(New MethodInvoker(AddressOf Me.lbConverge.Update))

        Next

        Process(Nmax, Nmax, K)

        System.Windows.Forms.Application.DoEvents()
        Me.Invoke(Sub() MessageBox.Show(Nmax.ToString() & "回中" & K.ToString() & "回成功"))

        If Convergence = True Then
            ' Restores the best candidate's DEL and Ndel, since the loop leaves the last pattern's
            ' values in these module variables.
            Ndel = Ndel_temp
            ReDim DEL(Ndel)
            DEL = DEL_temp.Clone()


            ' Setting DialogResult on a modal form closes it. OK means at least one candidate
            ' passed the checks, and No means none did.
            Me.Invoke(Sub() Me.DialogResult = DialogResult.OK)
        Else
            Me.Invoke(Sub() Me.DialogResult = DialogResult.No)
        End If


    End Sub

    Private Sub Process(ByVal iprocess As Integer, ByVal imax As Integer, ByVal isuccess As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Of Integer, Integer, Integer)(AddressOf Process), iprocess, imax, isuccess)
            Exit Sub
        End If
        ' For example, 16 of 64 shows 25; the search always passes an imax of at least 1.
        Me.Text = CInt((iprocess * 100) / (imax)).ToString() + "％完了しました"
        Me.ProgressBar1.Value = iprocess
        Me.lbProcess.Text = iprocess.ToString() + " / " + imax.ToString() + "が終了しました"
        Me.lbConverge.Text = isuccess.ToString() + " / " + iprocess.ToString()

    End Sub


End Class
