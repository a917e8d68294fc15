Partial Class 因子選択
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    Friend WithEvents bt_Select As System.Windows.Forms.Button
    Friend WithEvents bt_Cancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.bt_Select = New System.Windows.Forms.Button
        Me.bt_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'bt_Select
        '
        Me.bt_Select.Location = New System.Drawing.Point(128, 352)
        Me.bt_Select.Name = "bt_Select"
        Me.bt_Select.TabIndex = 18
        Me.bt_Select.Text = "推計スタート"
        '
        'bt_Cancel
        '
        Me.bt_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Cancel.Location = New System.Drawing.Point(280, 360)
        Me.bt_Cancel.Name = "bt_Cancel"
        Me.bt_Cancel.TabIndex = 19
        Me.bt_Cancel.Text = "キャンセル"
        '
        '因子選択
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(480, 422)
        Me.Controls.Add(Me.bt_Cancel)
        Me.Controls.Add(Me.bt_Select)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "因子選択"
        Me.Text = "劣化因子の選択"
        Me.ResumeLayout(False)

    End Sub

End Class
