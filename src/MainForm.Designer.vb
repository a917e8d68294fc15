Partial Public Class MainForm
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

    '必須
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents bt_datainput As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents bt_Estimate As System.Windows.Forms.Button
    Friend WithEvents bt_reserve As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lb_NX As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lb_Nrank As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lb_Ndata As System.Windows.Forms.Label
    Friend WithEvents DGInputData As System.Windows.Forms.DataGrid
    Friend WithEvents TabInput As System.Windows.Forms.TabPage
    Friend WithEvents Tab推移 As System.Windows.Forms.TabPage
    Friend WithEvents Tab出力条件 As System.Windows.Forms.TabPage
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents lb_State As System.Windows.Forms.Label
    Friend WithEvents Tab状態 As System.Windows.Forms.TabPage
    Friend WithEvents Chart_Stay As AxMSChart20Lib.AxMSChart
    Friend WithEvents bt_View As System.Windows.Forms.Button
    Friend WithEvents pl_element As System.Windows.Forms.Panel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lbLike As System.Windows.Forms.Label
    Friend WithEvents lbAIC As System.Windows.Forms.Label
    Friend WithEvents DGParameter As System.Windows.Forms.DataGrid
    Friend WithEvents DG推移確率 As System.Windows.Forms.DataGrid
    Friend WithEvents lb_Interval As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MainForm))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.bt_reserve = New System.Windows.Forms.Button
        Me.DGInputData = New System.Windows.Forms.DataGrid
        Me.bt_datainput = New System.Windows.Forms.Button
        Me.bt_Estimate = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.bt_View = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.pl_element = New System.Windows.Forms.Panel
        Me.lb_Ndata = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lb_NX = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lb_Nrank = New System.Windows.Forms.Label
        Me.lb_State = New System.Windows.Forms.Label
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Tab出力条件 = New System.Windows.Forms.TabPage
        Me.Label7 = New System.Windows.Forms.Label
        Me.lbAIC = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lbLike = New System.Windows.Forms.Label
        Me.DGParameter = New System.Windows.Forms.DataGrid
        Me.Tab状態 = New System.Windows.Forms.TabPage
        Me.Chart_Stay = New AxMSChart20Lib.AxMSChart
        Me.Tab推移 = New System.Windows.Forms.TabPage
        Me.lb_Interval = New System.Windows.Forms.Label
        Me.DG推移確率 = New System.Windows.Forms.DataGrid
        Me.TabInput = New System.Windows.Forms.TabPage
        Me.Splitter1 = New System.Windows.Forms.Splitter
        CType(Me.DGInputData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pl_element.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Tab出力条件.SuspendLayout()
        CType(Me.DGParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab状態.SuspendLayout()
        CType(Me.Chart_Stay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Tab推移.SuspendLayout()
        CType(Me.DG推移確率, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabInput.SuspendLayout()
        Me.SuspendLayout()
        '
        'bt_reserve
        '
        Me.bt_reserve.Font = New System.Drawing.Font("ＭＳ 明朝", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.bt_reserve.Location = New System.Drawing.Point(32, 288)
        Me.bt_reserve.Name = "bt_reserve"
        Me.bt_reserve.Size = New System.Drawing.Size(96, 32)
        Me.bt_reserve.TabIndex = 0
        Me.bt_reserve.Text = "保存"
        '
        'DGInputData
        '
        Me.DGInputData.DataMember = ""
        Me.DGInputData.Dock = System.Windows.Forms.DockStyle.Top
        Me.DGInputData.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGInputData.Location = New System.Drawing.Point(0, 0)
        Me.DGInputData.Name = "DGInputData"
        Me.DGInputData.ReadOnly = True
        Me.DGInputData.RowHeadersVisible = False
        Me.DGInputData.Size = New System.Drawing.Size(536, 224)
        Me.DGInputData.TabIndex = 1
        '
        'bt_datainput
        '
        Me.bt_datainput.Font = New System.Drawing.Font("ＭＳ 明朝", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.bt_datainput.Location = New System.Drawing.Point(32, 24)
        Me.bt_datainput.Name = "bt_datainput"
        Me.bt_datainput.Size = New System.Drawing.Size(96, 32)
        Me.bt_datainput.TabIndex = 2
        Me.bt_datainput.Text = "インプット"
        Me.ToolTip1.SetToolTip(Me.bt_datainput, "点検データを入力します")
        '
        'bt_Estimate
        '
        Me.bt_Estimate.Font = New System.Drawing.Font("ＭＳ 明朝", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.bt_Estimate.Location = New System.Drawing.Point(32, 112)
        Me.bt_Estimate.Name = "bt_Estimate"
        Me.bt_Estimate.Size = New System.Drawing.Size(96, 32)
        Me.bt_Estimate.TabIndex = 3
        Me.bt_Estimate.Text = "推計"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.bt_datainput)
        Me.Panel1.Controls.Add(Me.bt_Estimate)
        Me.Panel1.Controls.Add(Me.bt_View)
        Me.Panel1.Controls.Add(Me.bt_reserve)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(168, 454)
        Me.Panel1.TabIndex = 4
        '
        'bt_View
        '
        Me.bt_View.Font = New System.Drawing.Font("ＭＳ 明朝", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.bt_View.Location = New System.Drawing.Point(32, 200)
        Me.bt_View.Name = "bt_View"
        Me.bt_View.Size = New System.Drawing.Size(96, 32)
        Me.bt_View.TabIndex = 9
        Me.bt_View.Text = "表示"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(72, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 32)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "↓"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(72, 248)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 32)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "↓"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(72, 72)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 32)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "↓"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pl_element)
        Me.Panel2.Controls.Add(Me.lb_State)
        Me.Panel2.Controls.Add(Me.Splitter2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(168, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(544, 136)
        Me.Panel2.TabIndex = 6
        '
        'pl_element
        '
        Me.pl_element.Controls.Add(Me.lb_Ndata)
        Me.pl_element.Controls.Add(Me.Label6)
        Me.pl_element.Controls.Add(Me.Label5)
        Me.pl_element.Controls.Add(Me.lb_NX)
        Me.pl_element.Controls.Add(Me.Label4)
        Me.pl_element.Controls.Add(Me.lb_Nrank)
        Me.pl_element.Dock = System.Windows.Forms.DockStyle.Top
        Me.pl_element.Location = New System.Drawing.Point(0, 0)
        Me.pl_element.Name = "pl_element"
        Me.pl_element.Size = New System.Drawing.Size(544, 72)
        Me.pl_element.TabIndex = 8
        '
        'lb_Ndata
        '
        Me.lb_Ndata.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lb_Ndata.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb_Ndata.Location = New System.Drawing.Point(312, 40)
        Me.lb_Ndata.Name = "lb_Ndata"
        Me.lb_Ndata.Size = New System.Drawing.Size(88, 23)
        Me.lb_Ndata.TabIndex = 5
        Me.lb_Ndata.Text = "10000"
        Me.lb_Ndata.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(184, 8)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "劣化因子数"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(304, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "点検データ数"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_NX
        '
        Me.lb_NX.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lb_NX.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb_NX.Location = New System.Drawing.Point(208, 40)
        Me.lb_NX.Name = "lb_NX"
        Me.lb_NX.Size = New System.Drawing.Size(64, 23)
        Me.lb_NX.TabIndex = 4
        Me.lb_NX.Text = "3"
        Me.lb_NX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(64, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "劣化ランク数"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_Nrank
        '
        Me.lb_Nrank.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lb_Nrank.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb_Nrank.Location = New System.Drawing.Point(80, 40)
        Me.lb_Nrank.Name = "lb_Nrank"
        Me.lb_Nrank.Size = New System.Drawing.Size(64, 23)
        Me.lb_Nrank.TabIndex = 3
        Me.lb_Nrank.Text = "7"
        Me.lb_Nrank.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lb_State
        '
        Me.lb_State.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb_State.Location = New System.Drawing.Point(24, 80)
        Me.lb_State.Name = "lb_State"
        Me.lb_State.Size = New System.Drawing.Size(440, 40)
        Me.lb_State.TabIndex = 7
        Me.lb_State.Text = "lb_State"
        Me.lb_State.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter2.Location = New System.Drawing.Point(0, 128)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(544, 8)
        Me.Splitter2.TabIndex = 6
        Me.Splitter2.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Tab出力条件)
        Me.TabControl1.Controls.Add(Me.Tab状態)
        Me.TabControl1.Controls.Add(Me.Tab推移)
        Me.TabControl1.Controls.Add(Me.TabInput)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(168, 136)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(544, 318)
        Me.TabControl1.TabIndex = 7
        '
        'Tab出力条件
        '
        Me.Tab出力条件.Controls.Add(Me.Label7)
        Me.Tab出力条件.Controls.Add(Me.lbAIC)
        Me.Tab出力条件.Controls.Add(Me.Label9)
        Me.Tab出力条件.Controls.Add(Me.lbLike)
        Me.Tab出力条件.Controls.Add(Me.DGParameter)
        Me.Tab出力条件.Location = New System.Drawing.Point(4, 21)
        Me.Tab出力条件.Name = "Tab出力条件"
        Me.Tab出力条件.Size = New System.Drawing.Size(536, 293)
        Me.Tab出力条件.TabIndex = 2
        Me.Tab出力条件.Text = "出力設定"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(232, 208)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 23)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "情報量規準AIC"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbAIC
        '
        Me.lbAIC.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbAIC.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbAIC.Location = New System.Drawing.Point(312, 240)
        Me.lbAIC.Name = "lbAIC"
        Me.lbAIC.Size = New System.Drawing.Size(64, 23)
        Me.lbAIC.TabIndex = 8
        Me.lbAIC.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(80, 208)
        Me.Label9.Name = "Label9"
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "対数尤度"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbLike
        '
        Me.lbLike.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbLike.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbLike.Location = New System.Drawing.Point(144, 240)
        Me.lbLike.Name = "lbLike"
        Me.lbLike.Size = New System.Drawing.Size(64, 23)
        Me.lbLike.TabIndex = 7
        Me.lbLike.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DGParameter
        '
        Me.DGParameter.DataMember = ""
        Me.DGParameter.Dock = System.Windows.Forms.DockStyle.Top
        Me.DGParameter.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.DGParameter.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGParameter.Location = New System.Drawing.Point(0, 0)
        Me.DGParameter.Name = "DGParameter"
        Me.DGParameter.ReadOnly = True
        Me.DGParameter.RowHeadersVisible = False
        Me.DGParameter.Size = New System.Drawing.Size(536, 184)
        Me.DGParameter.TabIndex = 0
        '
        'Tab状態
        '
        Me.Tab状態.Controls.Add(Me.Chart_Stay)
        Me.Tab状態.Location = New System.Drawing.Point(4, 21)
        Me.Tab状態.Name = "Tab状態"
        Me.Tab状態.Size = New System.Drawing.Size(536, 293)
        Me.Tab状態.TabIndex = 3
        Me.Tab状態.Text = "状態推移予測"
        '
        'Chart_Stay
        '
        Me.Chart_Stay.ContainingControl = Me
        Me.Chart_Stay.DataSource = Nothing
        Me.Chart_Stay.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart_Stay.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Chart_Stay.Location = New System.Drawing.Point(0, 0)
        Me.Chart_Stay.Name = "Chart_Stay"
        Me.Chart_Stay.OcxState = CType(resources.GetObject("Chart_Stay.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Chart_Stay.Size = New System.Drawing.Size(536, 293)
        Me.Chart_Stay.TabIndex = 6
        '
        'Tab推移
        '
        Me.Tab推移.Controls.Add(Me.lb_Interval)
        Me.Tab推移.Controls.Add(Me.DG推移確率)
        Me.Tab推移.Location = New System.Drawing.Point(4, 21)
        Me.Tab推移.Name = "Tab推移"
        Me.Tab推移.Size = New System.Drawing.Size(536, 293)
        Me.Tab推移.TabIndex = 1
        Me.Tab推移.Text = "推移確率"
        '
        'lb_Interval
        '
        Me.lb_Interval.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lb_Interval.Location = New System.Drawing.Point(152, 232)
        Me.lb_Interval.Name = "lb_Interval"
        Me.lb_Interval.Size = New System.Drawing.Size(160, 23)
        Me.lb_Interval.TabIndex = 1
        Me.lb_Interval.Text = "推移間隔"
        Me.lb_Interval.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DG推移確率
        '
        Me.DG推移確率.DataMember = ""
        Me.DG推移確率.Dock = System.Windows.Forms.DockStyle.Top
        Me.DG推移確率.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DG推移確率.Location = New System.Drawing.Point(0, 0)
        Me.DG推移確率.Name = "DG推移確率"
        Me.DG推移確率.ReadOnly = True
        Me.DG推移確率.RowHeadersVisible = False
        Me.DG推移確率.Size = New System.Drawing.Size(536, 208)
        Me.DG推移確率.TabIndex = 0
        '
        'TabInput
        '
        Me.TabInput.Controls.Add(Me.DGInputData)
        Me.TabInput.Location = New System.Drawing.Point(4, 21)
        Me.TabInput.Name = "TabInput"
        Me.TabInput.Size = New System.Drawing.Size(536, 293)
        Me.TabInput.TabIndex = 0
        Me.TabInput.Text = "インプットデータ"
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(168, 136)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 318)
        Me.Splitter1.TabIndex = 8
        Me.Splitter1.TabStop = False
        '
        'MainForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(712, 454)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MainForm"
        Me.Text = "劣化予測（最尤推定法）"
        CType(Me.DGInputData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pl_element.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Tab出力条件.ResumeLayout(False)
        CType(Me.DGParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab状態.ResumeLayout(False)
        CType(Me.Chart_Stay, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Tab推移.ResumeLayout(False)
        CType(Me.DG推移確率, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabInput.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
