<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.cboText = New System.Windows.Forms.ComboBox
        Me.btnExecute = New System.Windows.Forms.Button
        Me.cboTextStyle = New System.Windows.Forms.ComboBox
        Me.CMS1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiDeleteText = New System.Windows.Forms.ToolStripMenuItem
        Me.cmiSortText = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmiEditHistory = New System.Windows.Forms.ToolStripMenuItem
        Me.cmiDeleteHistory = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.cmiRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.nudAngle = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.CMS1.SuspendLayout()
        CType(Me.nudAngle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboText
        '
        Me.cboText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboText.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cboText.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cboText.FormattingEnabled = True
        Me.cboText.Location = New System.Drawing.Point(6, 5)
        Me.cboText.MaxDropDownItems = 30
        Me.cboText.Name = "cboText"
        Me.cboText.Size = New System.Drawing.Size(210, 20)
        Me.cboText.TabIndex = 0
        '
        'btnExecute
        '
        Me.btnExecute.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExecute.Location = New System.Drawing.Point(222, 4)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Size = New System.Drawing.Size(70, 22)
        Me.btnExecute.TabIndex = 2
        Me.btnExecute.Text = "OK"
        Me.btnExecute.UseVisualStyleBackColor = True
        '
        'cboTextStyle
        '
        Me.cboTextStyle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTextStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTextStyle.FormattingEnabled = True
        Me.cboTextStyle.Location = New System.Drawing.Point(51, 28)
        Me.cboTextStyle.MaxDropDownItems = 30
        Me.cboTextStyle.Name = "cboTextStyle"
        Me.cboTextStyle.Size = New System.Drawing.Size(165, 20)
        Me.cboTextStyle.TabIndex = 1
        '
        'CMS1
        '
        Me.CMS1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiDeleteText, Me.cmiSortText, Me.ToolStripMenuItem1, Me.cmiEditHistory, Me.ToolStripMenuItem2, Me.cmiRefresh})
        Me.CMS1.Name = "CMS1"
        Me.CMS1.Size = New System.Drawing.Size(233, 104)
        '
        'cmiDeleteText
        '
        Me.cmiDeleteText.Name = "cmiDeleteText"
        Me.cmiDeleteText.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Delete), System.Windows.Forms.Keys)
        Me.cmiDeleteText.Size = New System.Drawing.Size(232, 22)
        Me.cmiDeleteText.Text = "表示中のテキストを削除"
        '
        'cmiSortText
        '
        Me.cmiSortText.Name = "cmiSortText"
        Me.cmiSortText.Size = New System.Drawing.Size(232, 22)
        Me.cmiSortText.Text = "テキストを並べ替える"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(229, 6)
        '
        'cmiEditHistory
        '
        Me.cmiEditHistory.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiDeleteHistory})
        Me.cmiEditHistory.Name = "cmiEditHistory"
        Me.cmiEditHistory.Size = New System.Drawing.Size(232, 22)
        Me.cmiEditHistory.Text = "入力履歴の管理"
        '
        'cmiDeleteHistory
        '
        Me.cmiDeleteHistory.Name = "cmiDeleteHistory"
        Me.cmiDeleteHistory.Size = New System.Drawing.Size(180, 22)
        Me.cmiDeleteHistory.Text = "入力履歴をすべて消去"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(229, 6)
        '
        'cmiRefresh
        '
        Me.cmiRefresh.Name = "cmiRefresh"
        Me.cmiRefresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.cmiRefresh.Size = New System.Drawing.Size(232, 22)
        Me.cmiRefresh.Text = "リフレッシュ"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "スタイル:"
        '
        'nudAngle
        '
        Me.nudAngle.DecimalPlaces = 4
        Me.nudAngle.Increment = New Decimal(New Integer() {45, 0, 0, 0})
        Me.nudAngle.Location = New System.Drawing.Point(51, 51)
        Me.nudAngle.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.nudAngle.Name = "nudAngle"
        Me.nudAngle.Size = New System.Drawing.Size(83, 19)
        Me.nudAngle.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(18, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 12)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "角度:"
        '
        'Main
        '
        Me.AcceptButton = Me.btnExecute
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(295, 75)
        Me.ContextMenuStrip = Me.CMS1
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nudAngle)
        Me.Controls.Add(Me.cboTextStyle)
        Me.Controls.Add(Me.btnExecute)
        Me.Controls.Add(Me.cboText)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", Global.PD_Text.My.MySettings.Default, "MainLocation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = Global.PD_Text.My.MySettings.Default.MainLocation
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(2000, 109)
        Me.MinimizeBox = False
        Me.Name = "Main"
        Me.Text = "テキストエディタ"
        Me.TopMost = True
        Me.CMS1.ResumeLayout(False)
        CType(Me.nudAngle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboText As System.Windows.Forms.ComboBox
    Friend WithEvents btnExecute As System.Windows.Forms.Button
    Friend WithEvents cboTextStyle As System.Windows.Forms.ComboBox
    Friend WithEvents CMS1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiDeleteText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSortText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudAngle As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmiEditHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiDeleteHistory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
End Class
