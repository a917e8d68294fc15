''' <summary>
''' Lets the user give each factor, for indices 0 to MMAX - 2, a sign condition of no limit, plus or
''' minus. On load the form lays out one label and one button per factor. When bl符号条件 is set, it
''' then copies Sign onto the buttons, so the layout must come first. Each click cycles a button's
''' text, and that text is the state; Select writes the texts into Sign and returns OK, while Cancel
''' closes without touching Sign.
''' </summary>
Public Class 符号条件

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加します。

    End Sub

    Private MyButton() As Button
    Private Mycolumn() As Label

    Private Sub 符号条件_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        '画面設計
        Call 画面設計()

        ' This must follow 画面設計, because MyButton is only allocated and filled there.
        If bl符号条件 Then
            For i = 0 To MMAX - 2
                MyButton(i).Text = Sign(i)
            Next
        End If
    End Sub
    Private Sub 画面設計()
        Const X0 = 64
        Const Y0 = 64
        Const bw = 72
        Dim t, w, h As Integer
        Dim i As Integer

        ReDim MyButton(MMAX - 2)
        ReDim Mycolumn(MMAX - 2)

        t = 112     'x間隔
        w = bw
        h = 104
        '項目ラベル張り付け
        For i = 0 To MMAX - 2
            Mycolumn(i) = New Label

            With Mycolumn(i)
                .Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                ' The label (width 96 at 64 + 112i) and the button (width 80 at 72 + 112i) share a
                ' centre at 112 + 112i, so each button sits under its label.
                .Location = New System.Drawing.Point(X0 + i * t, Y0)
                .Name = "Column" + i.ToString
                .Size = New System.Drawing.Size(96, 24)
                ' Label text comes from FactorName starting at index 1, one ahead of the button
                ' index.
                .Text = FactorName(i + 1)
                .TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            End With
            Me.Controls.Add(Mycolumn(i))
        Next

        For i = 0 To MMAX - 2

            MyButton(i) = New Button

            With MyButton(i)
                AddHandler .Click, AddressOf ボタンクリック
                .Location = New System.Drawing.Point(bw + i * t, h)
                .Name = "MyButton" + i.ToString
                .Size = New System.Drawing.Size(80, 40)
                .Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                .Text = "制限なし"
            End With

            Me.Controls.Add(MyButton(i))
        Next

        ' With MMAX = 4 this gives 72 + 2 × 112 + 80 + 72 = 448: the last button's right edge at
        ' 376 plus a 72 margin.
        w = bw + (MMAX - 2) * t + 80 + bw      '全体幅
        h = h + 152         '全体高さ

        Me.Size = New System.Drawing.Size(w, h)       'フォームサイズ
        '選択ボタン
        bt_Select.Location = New Point(Int(w / 2) - 64 - 16, h - 70)
        bt_Cancel.Location = New Point(Int(w / 2) + 16, h - 70)
        'lb_コメント
        lb_Comment.Location = New Point((w - 200) / 2, 16)
    End Sub

    Private Sub ボタンクリック(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim cntrl As Button
        Dim Targets As String

        cntrl = CType(sender, Button)
        Targets = cntrl.Text

        ' Any text other than these three, such as one restored from Sign, leaves the button
        ' unchanged.
        If Targets = "制限なし" Then
            cntrl.Text = "＋"
            cntrl.ForeColor = Color.Blue
        ElseIf Targets = "＋" Then
            cntrl.Text = "－"
            cntrl.ForeColor = Color.Red
        ElseIf Targets = "－" Then
            cntrl.Text = "制限なし"
            cntrl.ForeColor = SystemColors.ControlText
        End If

    End Sub

    Private Sub bt_Select_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Select.Click
        Dim i As Integer

        For i = 0 To MMAX - 2
            ' Sign receives exactly the displayed texts, which Load puts back on the buttons when
            ' bl符号条件 is set.
            Sign(i) = MyButton(i).Text
        Next

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub bt_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_Cancel.Click
        Me.Close()
    End Sub
End Class
