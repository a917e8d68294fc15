' Collects the output settings in a dialog: an interval, a number of terms, and one value for each
' extra factor, indexes 2 to MMAX. At load it builds a label, a slider and a text box for each
' factor. The slider and text box are kept in step by a linear mapping between the factor's
' MinX..MaxX range and the slider's 0..100 scale. Results go to the shared outputZ, NTerm and
' outputX when OK is pressed, though a slider move writes outputX at once. Kscale must be filled
' before the controls are built, because building them converts each starting slider position
' through Transfer.
Partial Public Class 出力条件

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加してください。

    End Sub

    '-------------------------------------<変数の設定>---------------------------------------------

    '定性プロットのための変数定義
    Private MyTrackBar() As TrackBar
    Private Mylabel() As Label
    Private MyTextBox() As TextBox

    ''' <summary>
    ''' Slider steps per unit of factor i+2, so each factor's full range spans 100 steps; with MinX
    ''' 0 and MaxX 4 this is 25.
    ''' </summary>
    Private Kscale() As Double
    '-----------------------------------------------------------------------------------------------

    Private Sub 出力条件_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer

        ' With MMAX of 1 or less there are no extra factors, so no arrays or controls are made,
        ' and the restore loop below runs zero times.
        If MMAX > 1 Then
            ReDim Kscale(MMAX - 2)
            For i = 0 To MMAX - 2
                Kscale(i) = 100 / (MaxX(i + 2) - MinX(i + 2))
            Next

            Call 画面設計()
        End If

        '出力条件が入力され済みである場合
        If bl出力条件 = True Then
            '1)推移間隔を前回値にする
            Me.tb_Interval.Text = CInt(outputZ).ToString
            Me.tb_term.Text = NTerm.ToString

            Me.lb_interval.Text = CInt(tb_Interval.Text).ToString

            '2)追加インプットファクター（定性的なもの）をアウトプットＸとし、前回値にする
            For i = 0 To MMAX - 2
                ' The slider is set from the stored value, but the text box shows the stored value
                ' itself rather than the rounded slider position.
                MyTrackBar(i).Value = Itransfer(i, outputX(i + 2))
                MyTextBox(i).Text = outputX(i + 2).ToString
            Next

        Else    '出力条件のデフォルトは、TermInterval＝１年
            Me.lb_interval.Text = "1"
        End If

    End Sub

    Private Sub 画面設計()
        Dim i As Integer

        ' Entry i belongs to factor i+2 in MinX, MaxX and outputX, but its label text comes from
        ' FactorName(i+1).
        ReDim MyTrackBar(MMAX - 2)
        ReDim Mylabel(MMAX - 2)
        ReDim MyTextBox(MMAX - 2)

        Dim TotalWidth As Integer
        Dim TotalHeight As Integer
        Dim leftLabel As Integer = 16
        Dim leftMyTextBox As Integer = 352
        Dim leftMyTrackBar As Integer = 112
        Dim topRow As Integer = 216
        Dim lengthSideH As Integer = 56

        For i = 0 To MMAX - 2
            Mylabel(i) = New Label
            With Mylabel(i)
                .Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
                ' Rows are 56 pixels apart starting at y 216; sliders sit 8 pixels higher so they
                ' line up with their label and box.
                .Location = New System.Drawing.Point(leftLabel, topRow + i * lengthSideH)
                .Name = "MyLabel" & i.ToString
                .Size = New System.Drawing.Size(88, 23)
                .Text = FactorName(i + 1)
                .TextAlign = ContentAlignment.MiddleCenter
            End With
            Me.Controls.Add(Mylabel(i))
        Next i

        For i = 0 To MMAX - 2
            MyTextBox(i) = New System.Windows.Forms.TextBox
            With MyTextBox(i)
                ' A typed value is checked only when the box loses focus.
                AddHandler .Leave, AddressOf ToOutside
                .Location = New System.Drawing.Point(leftMyTextBox, topRow + i * lengthSideH)
                .Name = "MyTextBox" & i.ToString
                .Size = New System.Drawing.Size(64, 19)
                .Text = ""
                .TextAlign = HorizontalAlignment.Center
            End With
            Me.Controls.Add(MyTextBox(i))
        Next i

        For i = 0 To MMAX - 2
            MyTrackBar(i) = New TrackBar
            With MyTrackBar(i)
                AddHandler .Scroll, AddressOf TrackBarScroll
                .Location = New System.Drawing.Point(leftMyTrackBar, topRow - 8 _
                                                                + i * lengthSideH)
                .Name = "MyTrackBar" & i.ToString
                .Size = New System.Drawing.Size(224, 45)
                .TickStyle = System.Windows.Forms.TickStyle.BottomRight
                .Maximum = 100
                .Minimum = 0
                .LargeChange = 10
                .SmallChange = 1
                .TickFrequency = 5
                ' Starts at the midpoint, so with MinX 0 and MaxX 4 the box first shows 2.
                .Value = 50

                MyTextBox(i).Text = Transfer(i, .Value).ToString
            End With

            Me.Controls.Add(MyTrackBar(i))

        Next

        TotalWidth = 480                                                        '変更不要（X軸は横長である必要がないため、変更していない）
        ' For MMAX 3 the height is 216 + 2 * 56 + 96 = 424, and both buttons sit 96 pixels above
        ' the bottom, at x 96 and 288.
        TotalHeight = topRow + (MMAX - 1) * lengthSideH + 96
        Me.Size = New System.Drawing.Size(TotalWidth, TotalHeight)
        Me.btOutput.Location = New System.Drawing.Point(CInt(Int(TotalWidth * 1 / 5)), TotalHeight - 96)
        Me.btCancel.Location = New System.Drawing.Point(CInt(Int(TotalWidth * 3 / 5)), TotalHeight - 96)

    End Sub

    Private Sub ToOutside(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MyTextBox As System.Windows.Forms.TextBox
        Dim i As Integer

        MyTextBox = CType(sender, System.Windows.Forms.TextBox)

        With MyTextBox
            For i = 0 To MMAX - 2
                ' The box is found by its generated name, so names set in 画面設計 must keep this
                ' pattern.
                If .Name = "MyTextBox" & i.ToString Then
                    ' An empty box is refilled from the slider without a message.
                    If .Text = "" Then
                        .Text = Transfer(i, MyTrackBar(i).Value).ToString
                        Exit Sub
                    End If

                    If Not IsNumeric(.Text) OrElse CDbl(.Text) > MaxX(i + 2) OrElse CDbl(.Text) < MinX(i + 2) Then
                        MessageBox.Show("範囲内の数字を入力してください")
                        .Text = Transfer(i, MyTrackBar(i).Value).ToString
                    Else
                        ' The typed value is not stored in outputX here; 出力_Click reads it from
                        ' the box.
                        MyTrackBar(i).Value = Itransfer(i, CDbl(MyTextBox.Text))
                    End If
                    Exit Sub
                End If
            Next
        End With
    End Sub

    Private Sub TrackBarScroll(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer

        Dim MyTrackBar As System.Windows.Forms.TrackBar
        MyTrackBar = CType(sender, System.Windows.Forms.TrackBar)

        With MyTrackBar
            For i = 0 To MMAX - 2
                If .Name = "MyTrackBar" & i.ToString Then

                    ' Unlike typed input, a slider move writes outputX before OK is pressed.
                    outputX(i + 2) = Transfer(i, .Value)
                    MyTextBox(i).Text = outputX(i + 2).ToString
                    Exit Sub

                End If
            Next
        End With
    End Sub

    Private Sub tb_Interval_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb_Interval.TextChanged
        ' Non-numeric text is ignored, so the label keeps its last value.
        If IsNumeric(Me.tb_Interval.Text) Then
            Me.lb_interval.Text = CInt(Me.tb_Interval.Text).ToString
        End If
    End Sub

    Private Sub 出力_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOutput.Click
        Dim i As Integer

        ' Both fields are checked before any CInt runs, so CInt never sees non-numeric text.
        If Not IsNumeric(Me.tb_Interval.Text) Or Not IsNumeric(Me.tb_term.Text) Then
            MessageBox.Show("数値を入力してください．")
            Exit Sub
        End If

        ' CInt rounds first, so "0.6" becomes 1 and passes, while "0.5" becomes 0 and is rejected.
        If CInt(Me.tb_Interval.Text) < 1 Or CInt(Me.tb_term.Text) < 1 Then
            MessageBox.Show("正しく入力してください．")
            Exit Sub
        End If

        outputZ = CInt(Me.tb_Interval.Text)
        NTerm = CInt(Me.tb_term.Text)
        For i = 0 To MMAX - 2
            outputX(i + 2) = CDbl(Me.MyTextBox(i).Text)
        Next
        ' Once set, later openings restore outputZ, NTerm and outputX.
        bl出力条件 = True

        ' Setting DialogResult closes the form when it is shown modally.
        DialogResult = System.Windows.Forms.DialogResult.OK     '2004.11.1変更

    End Sub

    Private Function Itransfer(ByVal index As Integer, ByVal x As Double) As Integer
        ' Maps a factor value onto the 0..100 slider scale. For example, with MinX 0 and MaxX 4,
        ' Kscale is 25, so x = 2.2 gives 55 and x = 2.1 gives 52.5, which CInt rounds to 52.
        Itransfer = CInt((x - MinX(index + 2)) * Kscale(index))   'CIntの引数は、四捨五入でしてくれる（JAVAは、ただの切捨て）
    End Function

    Private Function Transfer(ByVal index As Integer, ByVal ix As Integer) As Double
        ' Inverse of Itransfer: with MinX 0 and Kscale 25, slider 52 gives 2.08, so typing 2.1 and
        ' moving the slider back yields 2.08.
        Transfer = ix / Kscale(index) + MinX(index + 2)
    End Function

End Class
