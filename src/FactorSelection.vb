''' <summary>
''' Shows a grid of toggle buttons, with one row per 健全度 level from 1 to JMAX-1 and one column per
''' factor headed by FactorName, and writes the chosen state back to the shared Reuse table, the DEL
''' list and the counts. Load builds the controls through 画面設計, then, when bl因子選択 is set, marks as
''' 不採用 each button whose Reuse entry is False. Each button's text is its state, and Ncount follows
''' how many buttons read 不採用 through Load and every click. Confirming stops on any row with no 採用
''' button left; otherwise it rewrites Reuse, DEL, Ndel and redimN and returns OK, while cancelling
''' leaves all of them untouched.
''' </summary>
Public Class 因子選択

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    'MyButton(JMAX-1,MMAX-1)でMyButtonの値
    '(iyear=0〜JMAX-1, iaxis=0〜MMAX-1)
    Private MyButton(,) As System.Windows.Forms.Button
    Private Mylabel() As System.Windows.Forms.Label
    Private Mycolumn() As System.Windows.Forms.Label
    ''' <summary>
    ''' Number of buttons now reading 不採用; bt_Select_Click copies it into Ndel and sizes DEL by it,
    ''' so it must stay in step with the button texts.
    ''' </summary>
    Private Ncount As Integer


    Private Sub 因子選択_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim iy, ia As Integer

        Call 画面設計()
        ' 画面設計 creates every button as 採用, so the count starts at zero and grows only for the
        ' entries restored below.
        Ncount = 0
        If bl因子選択 Then
            For iy = 1 To JMAX - 1 'raw=iyear-1
                For ia = 1 To MMAX 'col=iaxis
                    ' Reuse is indexed 1-based as (factor, level), while MyButton is 0-based as
                    ' (row, column), hence the swapped order and the minus ones.
                    If Not Reuse(ia, iy) Then
                        MyButton(iy - 1, ia - 1).Text = "不採用"
                        MyButton(iy - 1, ia - 1).ForeColor = System.Drawing.Color.Red
                        Ncount = Ncount + 1
                    End If
                Next ia
            Next iy
        End If
    End Sub

    Private Sub 画面設計()
        Dim high As Integer 'formの高さ
        Dim width As Integer 'formの幅
        Dim alabel_xdis As Integer 'labelのxdistance
        Dim alabel_ydis As Integer
        Dim abutton_xdis As Integer
        Dim abutton_ydis As Integer
        Dim ReuseLabel_x As Integer
        Dim abutton_x As Integer
        Dim ReuseLabel_y As Integer
        Dim ia, iy As Integer

        ReDim MyButton(JMAX - 1, MMAX - 1)
        ReDim Mylabel(JMAX - 1)
        ReDim Mycolumn(MMAX - 1)

        alabel_xdis = 112
        alabel_ydis = 24
        ReuseLabel_x = 24
        abutton_x = 120
        ReuseLabel_y = 56
        abutton_xdis = 112
        abutton_ydis = 48

        For ia = 0 To MMAX - 1
            Mycolumn(ia) = New System.Windows.Forms.Label
            With Mycolumn(ia)
                .Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                .Location = New System.Drawing.Point(alabel_xdis + ia * abutton_xdis, alabel_ydis)
                .Name = "Column" & ia.ToString
                .Size = New System.Drawing.Size(96, 24)
                .Text = FactorName(ia)
                .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            End With
            Me.Controls.Add(Mycolumn(ia))
        Next ia
        For iy = 0 To JMAX - 2
            Mylabel(iy) = New System.Windows.Forms.Label
            With Mylabel(iy)
                .Location = New System.Drawing.Point(ReuseLabel_x, ReuseLabel_y + iy * abutton_ydis)
                .Name = "MyLabel" & iy.ToString
                .Size = New System.Drawing.Size(80, 40)
                .Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                .Text = "健全度" & (iy + 1).ToString
                .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            End With
            Me.Controls.Add(Mylabel(iy))
        Next iy

        For iy = 0 To JMAX - 2
            For ia = 0 To MMAX - 1
                MyButton(iy, ia) = New System.Windows.Forms.Button
                With MyButton(iy, ia)
                    ' All buttons share one click handler, which tells them apart only through
                    ' sender.
                    AddHandler .Click, AddressOf ボタンクリック
                    .Location = New System.Drawing.Point(abutton_x + ia * abutton_xdis, ReuseLabel_y + iy * abutton_ydis)
                    .Name = "MyButton" & iy.ToString & ia.ToString
                    .Size = New System.Drawing.Size(80, 40)
                    .Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                    .Text = "採用"
                    '現在JMAXとMMAXにより必要なだけボタンを生成している。
                End With
                Me.Controls.Add(MyButton(iy, ia))
            Next ia
        Next iy

        ' The width covers the last button column plus one button width and a right margin, so
        ' MMAX=4 gives 120+3*112+80+24=560; likewise JMAX=5 gives a height of 56+3*48+120=320.
        width = abutton_x + (MMAX - 1) * abutton_xdis + 80 + ReuseLabel_x
        high = ReuseLabel_y + (JMAX - 2) * abutton_ydis + 120
        Me.Size = New System.Drawing.Size(width, high)
        ' The two fixed buttons sit at one fifth and three fifths of the width and 70 pixels above
        ' the bottom edge, so they move with the grid size.
        bt_Select.Location = New System.Drawing.Point(Int(width * 1 / 5), high - 70)
        bt_Cancel.Location = New System.Drawing.Point(Int(width * 3 / 5), high - 70)

    End Sub

    Private Sub ボタンクリック(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim aButton As Button = CType(sender, System.Windows.Forms.Button)

        If aButton.Text = "採用" Then
            aButton.Text = "不採用"
            aButton.ForeColor = System.Drawing.Color.Red
            Ncount = Ncount + 1
        Else
            aButton.Text = "採用"
            aButton.ForeColor = System.Drawing.SystemColors.ControlText
            Ncount = Ncount - 1
        End If

    End Sub

    Private Sub bt_Select_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Select.Click
        Dim rejectCount As Integer
        Dim ia, iy As Integer

        For iy = 1 To JMAX - 1
            rejectCount = 0
            For ia = 1 To MMAX
                If MyButton(iy - 1, ia - 1).Text = "不採用" Then rejectCount = rejectCount + 1
            Next ia
            ' A row where all MMAX buttons read 不採用 ends the confirmation before any shared state
            ' is written.
            If rejectCount = MMAX Then
                System.Windows.Forms.MessageBox.Show("健全度" & iy.ToString & "の劣化因子を少なくとも一つ選択してください．")
                Exit Sub
            End If
        Next iy
        Ndel = Ncount
        redimN = dimN - Ndel
        ' DEL is filled from index 1 up to Ndel, so index 0 stays unused.
        ReDim DEL(Ndel)
        Ndel = 0
        For iy = 1 To JMAX - 1
            For ia = 1 To MMAX
                If MyButton(iy - 1, ia - 1).Text = "不採用" Then
                    Reuse(ia, iy) = False
                    Ndel = Ndel + 1
                    ' Stores a 1-based flat position numbered row by row; with MMAX=3, level 2 and
                    ' factor 1 give (2-1)*3+1=4.
                    DEL(Ndel) = (iy - 1) * MMAX + ia
                Else
                    Reuse(ia, iy) = True
                End If
            Next ia
        Next iy

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without setting DialogResult to OK and without writing Reuse, DEL or the counts.
    ''' </summary>
    Private Sub bt_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bt_Cancel.Click
        Me.Close()
    End Sub

End Class
