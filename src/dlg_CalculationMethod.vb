''' <summary>
''' Button1 (全自動) closes with Yes and Button2 (劣化因子の選択) closes with No.
''' </summary>
Public Class 計算方法選択

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

End Class
