Partial Class 符号条件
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

    Friend WithEvents bt_Select As System.Windows.Forms.Button
    Friend WithEvents bt_Cancel As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents lb_Comment As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.bt_Cancel = New System.Windows.Forms.Button()
        Me.bt_Select = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lb_Comment = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'bt_Cancel
        '
        Me.bt_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_Cancel.Location = New System.Drawing.Point(320, 144)
        Me.bt_Cancel.Name = "bt_Cancel"
        Me.bt_Cancel.Size = New System.Drawing.Size(80, 23)
        Me.bt_Cancel.TabIndex = 20
        Me.bt_Cancel.Text = "キャンセル"
        '
        'bt_Select
        '
        Me.bt_Select.Location = New System.Drawing.Point(320, 112)
        Me.bt_Select.Name = "bt_Select"
        Me.bt_Select.Size = New System.Drawing.Size(80, 23)
        Me.bt_Select.TabIndex = 19
        Me.bt_Select.Text = "計算スタート"
        '
        'lb_Comment
        '
        Me.lb_Comment.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb_Comment.Location = New System.Drawing.Point(56, 16)
        Me.lb_Comment.Name = "lb_Comment"
        Me.lb_Comment.Size = New System.Drawing.Size(200, 24)
        Me.lb_Comment.TabIndex = 21
        Me.lb_Comment.Text = "劣化への影響傾向を設定してください．"
        Me.lb_Comment.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        '符号条件
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(450, 182)
        Me.Controls.Add(Me.lb_Comment)
        Me.Controls.Add(Me.bt_Cancel)
        Me.Controls.Add(Me.bt_Select)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "符号条件"
        Me.Text = "符号条件"
        Me.ResumeLayout(False)

    End Sub

End Class
