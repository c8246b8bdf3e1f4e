<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Dialog_RunOption
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.P_RunNo = New System.Windows.Forms.Panel()
        Me.Lbl_Run = New System.Windows.Forms.Label()
        Me.GB_CreateCLAHE = New System.Windows.Forms.GroupBox()
        Me.Lbl_CreateCLAHE_002_1 = New System.Windows.Forms.Label()
        Me.Lbl_CreateCLAHE_001_1 = New System.Windows.Forms.Label()
        Me.NUD_CreateCLAHE_002 = New System.Windows.Forms.NumericUpDown()
        Me.NUD_CreateCLAHE_001 = New System.Windows.Forms.NumericUpDown()
        Me.Lbl_CreateCLAHE_002 = New System.Windows.Forms.Label()
        Me.Lbl_CreateCLAHE_001 = New System.Windows.Forms.Label()
        Me.GB_Ganma = New System.Windows.Forms.GroupBox()
        Me.Lbl_Ganma_001_1 = New System.Windows.Forms.Label()
        Me.NUD_Ganma001 = New System.Windows.Forms.NumericUpDown()
        Me.Lbl_Ganma_001 = New System.Windows.Forms.Label()
        Me.Cmb_CheckContents_MatchShapes = New System.Windows.Forms.ComboBox()
        Me.Lbl_CheckContents_MatchShapes = New System.Windows.Forms.Label()
        Me.Btn_SettingCheck = New System.Windows.Forms.Button()
        Me.NUD_Ganma_Min = New System.Windows.Forms.NumericUpDown()
        Me.NUD_Ganma_Max = New System.Windows.Forms.NumericUpDown()
        Me.Lbl_Ganma_001_2 = New System.Windows.Forms.Label()
        Me.Lbl_Ganma_001_3 = New System.Windows.Forms.Label()
        Me.Lbl_Ganma_002 = New System.Windows.Forms.Label()
        Me.NUD_Ganma_002 = New System.Windows.Forms.NumericUpDown()
        Me.Lbl_Ganma_002_1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GB_CreateCLAHE.SuspendLayout()
        CType(Me.NUD_CreateCLAHE_002, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_CreateCLAHE_001, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB_Ganma.SuspendLayout()
        CType(Me.NUD_Ganma001, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_Ganma_Min, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_Ganma_Max, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_Ganma_002, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(323, 573)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 33)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(4, 3)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(77, 27)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.Location = New System.Drawing.Point(89, 3)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(77, 27)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "キャンセル"
        '
        'P_RunNo
        '
        Me.P_RunNo.Location = New System.Drawing.Point(12, 32)
        Me.P_RunNo.Name = "P_RunNo"
        Me.P_RunNo.Size = New System.Drawing.Size(470, 285)
        Me.P_RunNo.TabIndex = 1
        '
        'Lbl_Run
        '
        Me.Lbl_Run.AutoSize = True
        Me.Lbl_Run.Location = New System.Drawing.Point(9, 11)
        Me.Lbl_Run.Name = "Lbl_Run"
        Me.Lbl_Run.Size = New System.Drawing.Size(55, 15)
        Me.Lbl_Run.TabIndex = 2
        Me.Lbl_Run.Text = "実行内容"
        '
        'GB_CreateCLAHE
        '
        Me.GB_CreateCLAHE.Controls.Add(Me.Lbl_CreateCLAHE_002_1)
        Me.GB_CreateCLAHE.Controls.Add(Me.Lbl_CreateCLAHE_001_1)
        Me.GB_CreateCLAHE.Controls.Add(Me.NUD_CreateCLAHE_002)
        Me.GB_CreateCLAHE.Controls.Add(Me.NUD_CreateCLAHE_001)
        Me.GB_CreateCLAHE.Controls.Add(Me.Lbl_CreateCLAHE_002)
        Me.GB_CreateCLAHE.Controls.Add(Me.Lbl_CreateCLAHE_001)
        Me.GB_CreateCLAHE.Location = New System.Drawing.Point(12, 323)
        Me.GB_CreateCLAHE.Name = "GB_CreateCLAHE"
        Me.GB_CreateCLAHE.Size = New System.Drawing.Size(469, 94)
        Me.GB_CreateCLAHE.TabIndex = 3
        Me.GB_CreateCLAHE.TabStop = False
        Me.GB_CreateCLAHE.Text = "ヒストグラムの平坦化2のオプション"
        '
        'Lbl_CreateCLAHE_002_1
        '
        Me.Lbl_CreateCLAHE_002_1.AutoSize = True
        Me.Lbl_CreateCLAHE_002_1.Location = New System.Drawing.Point(289, 54)
        Me.Lbl_CreateCLAHE_002_1.Name = "Lbl_CreateCLAHE_002_1"
        Me.Lbl_CreateCLAHE_002_1.Size = New System.Drawing.Size(85, 15)
        Me.Lbl_CreateCLAHE_002_1.TabIndex = 5
        Me.Lbl_CreateCLAHE_002_1.Text = "（既定値：8）"
        '
        'Lbl_CreateCLAHE_001_1
        '
        Me.Lbl_CreateCLAHE_001_1.AutoSize = True
        Me.Lbl_CreateCLAHE_001_1.Location = New System.Drawing.Point(289, 24)
        Me.Lbl_CreateCLAHE_001_1.Name = "Lbl_CreateCLAHE_001_1"
        Me.Lbl_CreateCLAHE_001_1.Size = New System.Drawing.Size(85, 15)
        Me.Lbl_CreateCLAHE_001_1.TabIndex = 4
        Me.Lbl_CreateCLAHE_001_1.Text = "（既定値：2）"
        '
        'NUD_CreateCLAHE_002
        '
        Me.NUD_CreateCLAHE_002.Location = New System.Drawing.Point(197, 52)
        Me.NUD_CreateCLAHE_002.Name = "NUD_CreateCLAHE_002"
        Me.NUD_CreateCLAHE_002.Size = New System.Drawing.Size(75, 23)
        Me.NUD_CreateCLAHE_002.TabIndex = 3
        Me.NUD_CreateCLAHE_002.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NUD_CreateCLAHE_001
        '
        Me.NUD_CreateCLAHE_001.Location = New System.Drawing.Point(197, 22)
        Me.NUD_CreateCLAHE_001.Name = "NUD_CreateCLAHE_001"
        Me.NUD_CreateCLAHE_001.Size = New System.Drawing.Size(75, 23)
        Me.NUD_CreateCLAHE_001.TabIndex = 2
        Me.NUD_CreateCLAHE_001.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_CreateCLAHE_002
        '
        Me.Lbl_CreateCLAHE_002.AutoSize = True
        Me.Lbl_CreateCLAHE_002.Location = New System.Drawing.Point(14, 54)
        Me.Lbl_CreateCLAHE_002.Name = "Lbl_CreateCLAHE_002"
        Me.Lbl_CreateCLAHE_002.Size = New System.Drawing.Size(177, 15)
        Me.Lbl_CreateCLAHE_002.TabIndex = 1
        Me.Lbl_CreateCLAHE_002.Text = "ヒストグラム均等化のグリッドサイズ："
        '
        'Lbl_CreateCLAHE_001
        '
        Me.Lbl_CreateCLAHE_001.AutoSize = True
        Me.Lbl_CreateCLAHE_001.Location = New System.Drawing.Point(14, 24)
        Me.Lbl_CreateCLAHE_001.Name = "Lbl_CreateCLAHE_001"
        Me.Lbl_CreateCLAHE_001.Size = New System.Drawing.Size(142, 15)
        Me.Lbl_CreateCLAHE_001.TabIndex = 0
        Me.Lbl_CreateCLAHE_001.Text = "コントラスト制御のしきい値："
        '
        'GB_Ganma
        '
        Me.GB_Ganma.Controls.Add(Me.Lbl_Ganma_002_1)
        Me.GB_Ganma.Controls.Add(Me.NUD_Ganma_002)
        Me.GB_Ganma.Controls.Add(Me.Lbl_Ganma_002)
        Me.GB_Ganma.Controls.Add(Me.Lbl_Ganma_001_3)
        Me.GB_Ganma.Controls.Add(Me.Lbl_Ganma_001_2)
        Me.GB_Ganma.Controls.Add(Me.NUD_Ganma_Max)
        Me.GB_Ganma.Controls.Add(Me.NUD_Ganma_Min)
        Me.GB_Ganma.Controls.Add(Me.Lbl_Ganma_001_1)
        Me.GB_Ganma.Controls.Add(Me.NUD_Ganma001)
        Me.GB_Ganma.Controls.Add(Me.Lbl_Ganma_001)
        Me.GB_Ganma.Location = New System.Drawing.Point(13, 423)
        Me.GB_Ganma.Name = "GB_Ganma"
        Me.GB_Ganma.Size = New System.Drawing.Size(470, 94)
        Me.GB_Ganma.TabIndex = 4
        Me.GB_Ganma.TabStop = False
        Me.GB_Ganma.Text = "ガンマ補正値のオプション"
        '
        'Lbl_Ganma_001_1
        '
        Me.Lbl_Ganma_001_1.AutoSize = True
        Me.Lbl_Ganma_001_1.Enabled = False
        Me.Lbl_Ganma_001_1.Location = New System.Drawing.Point(96, 106)
        Me.Lbl_Ganma_001_1.Name = "Lbl_Ganma_001_1"
        Me.Lbl_Ganma_001_1.Size = New System.Drawing.Size(94, 15)
        Me.Lbl_Ganma_001_1.TabIndex = 5
        Me.Lbl_Ganma_001_1.Text = "（既定値：1.0）"
        Me.Lbl_Ganma_001_1.Visible = False
        '
        'NUD_Ganma001
        '
        Me.NUD_Ganma001.DecimalPlaces = 1
        Me.NUD_Ganma001.Enabled = False
        Me.NUD_Ganma001.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NUD_Ganma001.Location = New System.Drawing.Point(13, 104)
        Me.NUD_Ganma001.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NUD_Ganma001.Name = "NUD_Ganma001"
        Me.NUD_Ganma001.Size = New System.Drawing.Size(75, 23)
        Me.NUD_Ganma001.TabIndex = 4
        Me.NUD_Ganma001.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NUD_Ganma001.Visible = False
        '
        'Lbl_Ganma_001
        '
        Me.Lbl_Ganma_001.AutoSize = True
        Me.Lbl_Ganma_001.Location = New System.Drawing.Point(15, 29)
        Me.Lbl_Ganma_001.Name = "Lbl_Ganma_001"
        Me.Lbl_Ganma_001.Size = New System.Drawing.Size(83, 15)
        Me.Lbl_Ganma_001.TabIndex = 2
        Me.Lbl_Ganma_001.Text = "ガンマ補正値："
        '
        'Cmb_CheckContents_MatchShapes
        '
        Me.Cmb_CheckContents_MatchShapes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_CheckContents_MatchShapes.FormattingEnabled = True
        Me.Cmb_CheckContents_MatchShapes.Location = New System.Drawing.Point(116, 526)
        Me.Cmb_CheckContents_MatchShapes.Name = "Cmb_CheckContents_MatchShapes"
        Me.Cmb_CheckContents_MatchShapes.Size = New System.Drawing.Size(44, 23)
        Me.Cmb_CheckContents_MatchShapes.TabIndex = 6
        '
        'Lbl_CheckContents_MatchShapes
        '
        Me.Lbl_CheckContents_MatchShapes.AutoSize = True
        Me.Lbl_CheckContents_MatchShapes.Location = New System.Drawing.Point(13, 529)
        Me.Lbl_CheckContents_MatchShapes.Name = "Lbl_CheckContents_MatchShapes"
        Me.Lbl_CheckContents_MatchShapes.Size = New System.Drawing.Size(79, 15)
        Me.Lbl_CheckContents_MatchShapes.TabIndex = 5
        Me.Lbl_CheckContents_MatchShapes.Text = "形状比較方法"
        '
        'Btn_SettingCheck
        '
        Me.Btn_SettingCheck.Location = New System.Drawing.Point(15, 569)
        Me.Btn_SettingCheck.Name = "Btn_SettingCheck"
        Me.Btn_SettingCheck.Size = New System.Drawing.Size(153, 27)
        Me.Btn_SettingCheck.TabIndex = 7
        Me.Btn_SettingCheck.Text = "設定内容の確認"
        Me.Btn_SettingCheck.UseVisualStyleBackColor = True
        '
        'NUD_Ganma_Min
        '
        Me.NUD_Ganma_Min.DecimalPlaces = 1
        Me.NUD_Ganma_Min.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NUD_Ganma_Min.Location = New System.Drawing.Point(196, 27)
        Me.NUD_Ganma_Min.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NUD_Ganma_Min.Name = "NUD_Ganma_Min"
        Me.NUD_Ganma_Min.Size = New System.Drawing.Size(75, 23)
        Me.NUD_Ganma_Min.TabIndex = 6
        Me.NUD_Ganma_Min.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NUD_Ganma_Max
        '
        Me.NUD_Ganma_Max.DecimalPlaces = 1
        Me.NUD_Ganma_Max.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.NUD_Ganma_Max.Location = New System.Drawing.Point(302, 27)
        Me.NUD_Ganma_Max.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NUD_Ganma_Max.Name = "NUD_Ganma_Max"
        Me.NUD_Ganma_Max.Size = New System.Drawing.Size(75, 23)
        Me.NUD_Ganma_Max.TabIndex = 7
        Me.NUD_Ganma_Max.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Lbl_Ganma_001_2
        '
        Me.Lbl_Ganma_001_2.AutoSize = True
        Me.Lbl_Ganma_001_2.Location = New System.Drawing.Point(277, 29)
        Me.Lbl_Ganma_001_2.Name = "Lbl_Ganma_001_2"
        Me.Lbl_Ganma_001_2.Size = New System.Drawing.Size(19, 15)
        Me.Lbl_Ganma_001_2.TabIndex = 8
        Me.Lbl_Ganma_001_2.Text = "～"
        '
        'Lbl_Ganma_001_3
        '
        Me.Lbl_Ganma_001_3.AutoSize = True
        Me.Lbl_Ganma_001_3.Location = New System.Drawing.Point(383, 29)
        Me.Lbl_Ganma_001_3.Name = "Lbl_Ganma_001_3"
        Me.Lbl_Ganma_001_3.Size = New System.Drawing.Size(57, 15)
        Me.Lbl_Ganma_001_3.TabIndex = 9
        Me.Lbl_Ganma_001_3.Text = "(0.0～3.0)"
        '
        'Lbl_Ganma_002
        '
        Me.Lbl_Ganma_002.AutoSize = True
        Me.Lbl_Ganma_002.Location = New System.Drawing.Point(55, 65)
        Me.Lbl_Ganma_002.Name = "Lbl_Ganma_002"
        Me.Lbl_Ganma_002.Size = New System.Drawing.Size(43, 15)
        Me.Lbl_Ganma_002.TabIndex = 10
        Me.Lbl_Ganma_002.Text = "回数："
        '
        'NUD_Ganma_002
        '
        Me.NUD_Ganma_002.Location = New System.Drawing.Point(196, 63)
        Me.NUD_Ganma_002.Maximum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.NUD_Ganma_002.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NUD_Ganma_002.Name = "NUD_Ganma_002"
        Me.NUD_Ganma_002.Size = New System.Drawing.Size(75, 23)
        Me.NUD_Ganma_002.TabIndex = 11
        Me.NUD_Ganma_002.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NUD_Ganma_002.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Lbl_Ganma_002_1
        '
        Me.Lbl_Ganma_002_1.AutoSize = True
        Me.Lbl_Ganma_002_1.Enabled = False
        Me.Lbl_Ganma_002_1.Location = New System.Drawing.Point(277, 65)
        Me.Lbl_Ganma_002_1.Name = "Lbl_Ganma_002_1"
        Me.Lbl_Ganma_002_1.Size = New System.Drawing.Size(39, 15)
        Me.Lbl_Ganma_002_1.TabIndex = 12
        Me.Lbl_Ganma_002_1.Text = "(1～9)"
        Me.Lbl_Ganma_002_1.Visible = False
        '
        'Dialog_RunOption
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(507, 620)
        Me.Controls.Add(Me.Btn_SettingCheck)
        Me.Controls.Add(Me.Cmb_CheckContents_MatchShapes)
        Me.Controls.Add(Me.Lbl_CheckContents_MatchShapes)
        Me.Controls.Add(Me.GB_Ganma)
        Me.Controls.Add(Me.GB_CreateCLAHE)
        Me.Controls.Add(Me.Lbl_Run)
        Me.Controls.Add(Me.P_RunNo)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog_RunOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "実行処理オプション"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GB_CreateCLAHE.ResumeLayout(False)
        Me.GB_CreateCLAHE.PerformLayout()
        CType(Me.NUD_CreateCLAHE_002, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_CreateCLAHE_001, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GB_Ganma.ResumeLayout(False)
        Me.GB_Ganma.PerformLayout()
        CType(Me.NUD_Ganma001, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_Ganma_Min, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_Ganma_Max, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_Ganma_002, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents P_RunNo As System.Windows.Forms.Panel
    Friend WithEvents Lbl_Run As System.Windows.Forms.Label
    Friend WithEvents GB_CreateCLAHE As System.Windows.Forms.GroupBox
    Friend WithEvents Lbl_CreateCLAHE_001 As Windows.Forms.Label
    Friend WithEvents Lbl_CreateCLAHE_002_1 As Windows.Forms.Label
    Friend WithEvents Lbl_CreateCLAHE_001_1 As Windows.Forms.Label
    Friend WithEvents NUD_CreateCLAHE_002 As Windows.Forms.NumericUpDown
    Friend WithEvents NUD_CreateCLAHE_001 As Windows.Forms.NumericUpDown
    Friend WithEvents Lbl_CreateCLAHE_002 As Windows.Forms.Label
    Friend WithEvents GB_Ganma As Windows.Forms.GroupBox
    Friend WithEvents Lbl_Ganma_001_1 As Windows.Forms.Label
    Friend WithEvents NUD_Ganma001 As Windows.Forms.NumericUpDown
    Friend WithEvents Lbl_Ganma_001 As Windows.Forms.Label
    Friend WithEvents Cmb_CheckContents_MatchShapes As Windows.Forms.ComboBox
    Friend WithEvents Lbl_CheckContents_MatchShapes As Windows.Forms.Label
    Friend WithEvents Btn_SettingCheck As Windows.Forms.Button
    Friend WithEvents Lbl_Ganma_002_1 As Windows.Forms.Label
    Friend WithEvents NUD_Ganma_002 As Windows.Forms.NumericUpDown
    Friend WithEvents Lbl_Ganma_002 As Windows.Forms.Label
    Friend WithEvents Lbl_Ganma_001_3 As Windows.Forms.Label
    Friend WithEvents Lbl_Ganma_001_2 As Windows.Forms.Label
    Friend WithEvents NUD_Ganma_Max As Windows.Forms.NumericUpDown
    Friend WithEvents NUD_Ganma_Min As Windows.Forms.NumericUpDown
End Class
