Partial Class ElbeVio
    Inherits System.Windows.Forms.UserControl

#Region " Windows フォーム デザイナで生成されたコード "

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me._B_Dn = New System.Windows.Forms.Button()
        Me._B_Up = New System.Windows.Forms.Button()
        Me._CMS_Date = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._CMS_Num = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me._MI_Ins = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_Max = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_Min = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_Now = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_Preset = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_Reset = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_Rev = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_Sep = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_Today = New System.Windows.Forms.ToolStripMenuItem()
        Me._MI_ToPreset = New System.Windows.Forms.ToolStripMenuItem()
        Me._SC = New System.Windows.Forms.SplitContainer()
        Me._Sep0 = New System.Windows.Forms.ToolStripSeparator()
        Me._TB_UD = New System.Windows.Forms.RichTextBox()
        Me._TimCalc = New System.Timers.Timer()
        Me._TimDelay = New System.Timers.Timer()
        Me._TT = New System.Windows.Forms.ToolTip(Me.components)
        Me._CMS_Num.SuspendLayout()
        Me._SC.Panel1.SuspendLayout()
        Me._SC.Panel2.SuspendLayout()
        Me._SC.SuspendLayout()
        CType(Me._TimCalc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TimDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._CMS_Date.SuspendLayout()
        Me.SuspendLayout()
        '
        '_B_Dn
        '
        Me._B_Dn.BackColor = System.Drawing.Color.Gray
        Me._B_Dn.Dock = System.Windows.Forms.DockStyle.Left
        Me._B_Dn.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_Dn.Location = New System.Drawing.Point(0, 0)
        Me._B_Dn.Margin = New System.Windows.Forms.Padding(0)
        Me._B_Dn.Name = "_B_Dn"
        Me._B_Dn.Size = New System.Drawing.Size(18, 24)
        Me._B_Dn.TabIndex = 0
        Me._B_Dn.TabStop = False
        Me._B_Dn.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me._TT.SetToolTip(Me._B_Dn, "ﾏｲﾅｽ")
        Me._B_Dn.UseVisualStyleBackColor = False
        '
        '_B_Up
        '
        Me._B_Up.BackColor = System.Drawing.Color.Gainsboro
        Me._B_Up.Dock = System.Windows.Forms.DockStyle.Right
        Me._B_Up.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._B_Up.Location = New System.Drawing.Point(-8, 0)
        Me._B_Up.Margin = New System.Windows.Forms.Padding(0)
        Me._B_Up.Name = "_B_Up"
        Me._B_Up.Size = New System.Drawing.Size(18, 24)
        Me._B_Up.TabIndex = 1
        Me._B_Up.TabStop = False
        Me._B_Up.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me._TT.SetToolTip(Me._B_Up, "ﾌﾟﾗｽ")
        Me._B_Up.UseVisualStyleBackColor = False
        '
        '_CMS_Date
        '
        Me._CMS_Date.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MI_Today, Me._MI_Now})
        Me._CMS_Date.Name = "_CMS"
        Me._CMS_Date.Size = New System.Drawing.Size(153, 70)
        '
        '_CMS_Num
        '
        Me._CMS_Num.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MI_Min, Me._MI_Max, Me._MI_Preset, Me._MI_ToPreset, Me._MI_Reset, Me._MI_Rev, Me._Sep0, Me._MI_Ins, Me._MI_Sep})
        Me._CMS_Num.Name = "_CMS"
        Me._CMS_Num.Size = New System.Drawing.Size(143, 208)
        '
        '_MI_Ins
        '
        Me._MI_Ins.Name = "_MI_Ins"
        Me._MI_Ins.Size = New System.Drawing.Size(142, 22)
        Me._MI_Ins.Text = "挿入/上書き"
        '
        '_MI_Max
        '
        Me._MI_Max.Name = "_MI_Max"
        Me._MI_Max.Size = New System.Drawing.Size(142, 22)
        Me._MI_Max.Text = "最大値(PageUp)"
        '
        '_MI_Min
        '
        Me._MI_Min.Name = "_MI_Min"
        Me._MI_Min.Size = New System.Drawing.Size(142, 22)
        Me._MI_Min.Text = "最小値(PageDown)"
        '
        '_MI_Now
        '
        Me._MI_Now.Name = "_MI_Now"
        Me._MI_Now.Size = New System.Drawing.Size(152, 22)
        Me._MI_Now.Text = "現在の時刻(F12)"
        '
        '_MI_Preset
        '
        Me._MI_Preset.Name = "_MI_Preset"
        Me._MI_Preset.Size = New System.Drawing.Size(142, 22)
        Me._MI_Preset.Text = "プリセット値(F9)"
        '
        '_MI_Reset
        '
        Me._MI_Reset.Name = "_MI_Reset"
        Me._MI_Reset.Size = New System.Drawing.Size(142, 22)
        Me._MI_Reset.Text = "リセット(F10)"
        '
        '_MI_Rev
        '
        Me._MI_Rev.Name = "_MI_Rev"
        Me._MI_Rev.Size = New System.Drawing.Size(142, 22)
        Me._MI_Rev.Text = "+-反転(F5)"
        '
        '_MI_Sep
        '
        Me._MI_Sep.Name = "_MI_Sep"
        Me._MI_Sep.Size = New System.Drawing.Size(142, 22)
        Me._MI_Sep.Text = "桁区切り"
        '
        '_MI_Today
        '
        Me._MI_Today.Name = "_MI_Today"
        Me._MI_Today.Size = New System.Drawing.Size(152, 22)
        Me._MI_Today.Text = "今日の日付(F11)"
        '
        '_MI_ToPreset
        '
        Me._MI_ToPreset.Name = "_MI_ToPreset"
        Me._MI_ToPreset.Size = New System.Drawing.Size(142, 22)
        Me._MI_ToPreset.Text = "プリセット登録(F8)"
        '
        '_SC
        '
        Me._SC.BackColor = System.Drawing.Color.Black
        Me._SC.Dock = System.Windows.Forms.DockStyle.Fill
        Me._SC.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me._SC.IsSplitterFixed = True
        Me._SC.Location = New System.Drawing.Point(0, 0)
        Me._SC.Margin = New System.Windows.Forms.Padding(0)
        Me._SC.Name = "_SC"
        '
        '_SC.Panel1
        '
        Me._SC.Panel1.Controls.Add(Me._TB_UD)
        Me._SC.Panel1MinSize = 10
        '
        '_SC.Panel2
        '
        Me._SC.Panel2.BackColor = System.Drawing.Color.Black
        Me._SC.Panel2.Controls.Add(Me._B_Dn)
        Me._SC.Panel2.Controls.Add(Me._B_Up)
        Me._SC.Panel2MinSize = 10
        Me._SC.Size = New System.Drawing.Size(35, 24)
        Me._SC.SplitterDistance = 24
        Me._SC.SplitterWidth = 1
        Me._SC.TabIndex = 2
        Me._SC.TabStop = False
        '
        '_Sep0
        '
        Me._Sep0.Name = "_Sep0"
        Me._Sep0.Size = New System.Drawing.Size(139, 6)
        '
        '_TB_UD
        '
        Me._TB_UD.AutoSize = True
        Me._TB_UD.BackColor = System.Drawing.Color.White
        Me._TB_UD.ContextMenuStrip = Me._CMS_Num
        Me._TB_UD.Dock = System.Windows.Forms.DockStyle.Fill
        Me._TB_UD.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me._TB_UD.ForeColor = System.Drawing.Color.Black
        Me._TB_UD.HideSelection = False
        Me._TB_UD.ImeMode = System.Windows.Forms.ImeMode.Off
        Me._TB_UD.Location = New System.Drawing.Point(0, 0)
        Me._TB_UD.Margin = New System.Windows.Forms.Padding(0)
        Me._TB_UD.Multiline = False
        Me._TB_UD.Name = "_TB_UD"
        Me._TB_UD.ReadOnly = True
        Me._TB_UD.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me._TB_UD.ShortcutsEnabled = False
        Me._TB_UD.Size = New System.Drawing.Size(24, 24)
        Me._TB_UD.TabIndex = 1
        Me._TB_UD.TabStop = False
        Me._TB_UD.Text = "00"
        Me._TB_UD.WordWrap = False
        '
        '_TimCalc
        '
        Me._TimCalc.SynchronizingObject = Me
        '
        '_TimDelay
        '
        Me._TimDelay.Interval = 500.0R
        Me._TimDelay.SynchronizingObject = Me
        '
        'ElbeVio
        '
        Me.AutoSize = False
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me._SC)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Name = "ElbeVio"
        Me.Size = New System.Drawing.Size(35, 24)
        Me._CMS_Num.ResumeLayout(False)
        Me._SC.Panel1.ResumeLayout(False)
        Me._SC.Panel2.ResumeLayout(False)
        Me._SC.ResumeLayout(False)
        CType(Me._TimCalc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TimDelay, System.ComponentModel.ISupportInitialize).EndInit()
        Me._CMS_Date.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _B_Dn As System.Windows.Forms.Button
    Friend WithEvents _B_Up As System.Windows.Forms.Button
    Friend WithEvents _CMS_Num As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _MI_AutInc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MI_Ins As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MI_Max As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MI_Min As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MI_Preset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MI_Reset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MI_Sep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MI_ToPreset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _SC As System.Windows.Forms.SplitContainer
    Friend WithEvents _Sep0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _TB_UD As System.Windows.Forms.RichTextBox
    Friend WithEvents _TimCalc As System.Timers.Timer
    Friend WithEvents _TimDelay As System.Timers.Timer
    Friend WithEvents _TT As System.Windows.Forms.ToolTip
    Friend WithEvents _MI_Rev As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _CMS_Date As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents _MI_Today As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MI_Now As System.Windows.Forms.ToolStripMenuItem

#End Region

End Class
