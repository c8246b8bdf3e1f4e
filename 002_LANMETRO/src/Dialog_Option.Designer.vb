<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Dialog_Option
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TP_GetPicture = New System.Windows.Forms.TabPage()
        Me.P_GetPicture_02 = New System.Windows.Forms.Panel()
        Me.Lbl_GetPicture_Height = New System.Windows.Forms.Label()
        Me.Lbl_GetPicture_Width = New System.Windows.Forms.Label()
        Me.NUD_GetPicture_Height = New System.Windows.Forms.NumericUpDown()
        Me.NUD_GetPicture_Width = New System.Windows.Forms.NumericUpDown()
        Me.Chk_GetPicture_Height = New System.Windows.Forms.CheckBox()
        Me.Chk_GetPicture_Width = New System.Windows.Forms.CheckBox()
        Me.RB_GetPicture_02 = New System.Windows.Forms.RadioButton()
        Me.RB_GetPicture_01 = New System.Windows.Forms.RadioButton()
        Me.TP_MainDisp = New System.Windows.Forms.TabPage()
        Me.Lbl_MainDisp_001_1 = New System.Windows.Forms.Label()
        Me.NUD_MainDisp_001 = New System.Windows.Forms.NumericUpDown()
        Me.Lbl_MainDisp_001 = New System.Windows.Forms.Label()
        Me.TP_ListDisp = New System.Windows.Forms.TabPage()
        Me.Lbl_ListDisp_02_03 = New System.Windows.Forms.Label()
        Me.Lbl_ListDisp_03_01 = New System.Windows.Forms.Label()
        Me.NUD_ListDisp_03 = New System.Windows.Forms.NumericUpDown()
        Me.Chk_ListDisp_03 = New System.Windows.Forms.CheckBox()
        Me.Lbl_ListDisp_02_02 = New System.Windows.Forms.Label()
        Me.Lbl_ListDisp_02_01 = New System.Windows.Forms.Label()
        Me.NUD_ListDisp_02 = New System.Windows.Forms.NumericUpDown()
        Me.Chk_ListDisp_02 = New System.Windows.Forms.CheckBox()
        Me.GB_ListDisp_01 = New System.Windows.Forms.GroupBox()
        Me.Lbl_ListDisp_01_02 = New System.Windows.Forms.Label()
        Me.NUD_ListDisp_01_02 = New System.Windows.Forms.NumericUpDown()
        Me.RB_ListDisp_01_02 = New System.Windows.Forms.RadioButton()
        Me.RB_ListDisp_01_01 = New System.Windows.Forms.RadioButton()
        Me.TP_Special = New System.Windows.Forms.TabPage()
        Me.Cmb_Special_007 = New System.Windows.Forms.ComboBox()
        Me.Lbl_Special_007 = New System.Windows.Forms.Label()
        Me.Cmb_Special_005 = New System.Windows.Forms.ComboBox()
        Me.Cmb_Special_006 = New System.Windows.Forms.ComboBox()
        Me.Lbl_Special_005 = New System.Windows.Forms.Label()
        Me.Cmb_Special_004 = New System.Windows.Forms.ComboBox()
        Me.Lbl_Special_004 = New System.Windows.Forms.Label()
        Me.Cmb_Special_003 = New System.Windows.Forms.ComboBox()
        Me.Lbl_Special_003 = New System.Windows.Forms.Label()
        Me.Cmb_Special_002 = New System.Windows.Forms.ComboBox()
        Me.Lbl_Special_002 = New System.Windows.Forms.Label()
        Me.Cmb_Special_001 = New System.Windows.Forms.ComboBox()
        Me.Lbl_Special_001 = New System.Windows.Forms.Label()
        Me.Lbl_Special_006 = New System.Windows.Forms.Label()
        Me.TP_Encode = New System.Windows.Forms.TabPage()
        Me.Cmb_Encode = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TP_GetPicture.SuspendLayout()
        Me.P_GetPicture_02.SuspendLayout()
        CType(Me.NUD_GetPicture_Height, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_GetPicture_Width, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_MainDisp.SuspendLayout()
        CType(Me.NUD_MainDisp_001, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_ListDisp.SuspendLayout()
        CType(Me.NUD_ListDisp_03, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUD_ListDisp_02, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB_ListDisp_01.SuspendLayout()
        CType(Me.NUD_ListDisp_01_02, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TP_Special.SuspendLayout()
        Me.TP_Encode.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(384, 196)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(170, 33)
        Me.TableLayoutPanel1.TabIndex = 17
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(4, 3)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(77, 27)
        Me.OK_Button.TabIndex = 18
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.Location = New System.Drawing.Point(89, 3)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(77, 27)
        Me.Cancel_Button.TabIndex = 19
        Me.Cancel_Button.Text = "キャンセル"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TP_GetPicture)
        Me.TabControl1.Controls.Add(Me.TP_MainDisp)
        Me.TabControl1.Controls.Add(Me.TP_ListDisp)
        Me.TabControl1.Controls.Add(Me.TP_Special)
        Me.TabControl1.Controls.Add(Me.TP_Encode)
        Me.TabControl1.Location = New System.Drawing.Point(8, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(546, 178)
        Me.TabControl1.TabIndex = 0
        '
        'TP_GetPicture
        '
        Me.TP_GetPicture.Controls.Add(Me.P_GetPicture_02)
        Me.TP_GetPicture.Controls.Add(Me.RB_GetPicture_02)
        Me.TP_GetPicture.Controls.Add(Me.RB_GetPicture_01)
        Me.TP_GetPicture.Location = New System.Drawing.Point(4, 24)
        Me.TP_GetPicture.Name = "TP_GetPicture"
        Me.TP_GetPicture.Padding = New System.Windows.Forms.Padding(3)
        Me.TP_GetPicture.Size = New System.Drawing.Size(538, 150)
        Me.TP_GetPicture.TabIndex = 0
        Me.TP_GetPicture.Text = "画像抽出条件"
        Me.TP_GetPicture.UseVisualStyleBackColor = True
        '
        'P_GetPicture_02
        '
        Me.P_GetPicture_02.Controls.Add(Me.Lbl_GetPicture_Height)
        Me.P_GetPicture_02.Controls.Add(Me.Lbl_GetPicture_Width)
        Me.P_GetPicture_02.Controls.Add(Me.NUD_GetPicture_Height)
        Me.P_GetPicture_02.Controls.Add(Me.NUD_GetPicture_Width)
        Me.P_GetPicture_02.Controls.Add(Me.Chk_GetPicture_Height)
        Me.P_GetPicture_02.Controls.Add(Me.Chk_GetPicture_Width)
        Me.P_GetPicture_02.Location = New System.Drawing.Point(40, 64)
        Me.P_GetPicture_02.Name = "P_GetPicture_02"
        Me.P_GetPicture_02.Size = New System.Drawing.Size(360, 58)
        Me.P_GetPicture_02.TabIndex = 3
        '
        'Lbl_GetPicture_Height
        '
        Me.Lbl_GetPicture_Height.AutoSize = True
        Me.Lbl_GetPicture_Height.Location = New System.Drawing.Point(245, 33)
        Me.Lbl_GetPicture_Height.Name = "Lbl_GetPicture_Height"
        Me.Lbl_GetPicture_Height.Size = New System.Drawing.Size(45, 15)
        Me.Lbl_GetPicture_Height.TabIndex = 9
        Me.Lbl_GetPicture_Height.Text = "ピクセル"
        '
        'Lbl_GetPicture_Width
        '
        Me.Lbl_GetPicture_Width.AutoSize = True
        Me.Lbl_GetPicture_Width.Location = New System.Drawing.Point(245, 2)
        Me.Lbl_GetPicture_Width.Name = "Lbl_GetPicture_Width"
        Me.Lbl_GetPicture_Width.Size = New System.Drawing.Size(45, 15)
        Me.Lbl_GetPicture_Width.TabIndex = 6
        Me.Lbl_GetPicture_Width.Text = "ピクセル"
        '
        'NUD_GetPicture_Height
        '
        Me.NUD_GetPicture_Height.Location = New System.Drawing.Point(187, 31)
        Me.NUD_GetPicture_Height.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NUD_GetPicture_Height.Name = "NUD_GetPicture_Height"
        Me.NUD_GetPicture_Height.Size = New System.Drawing.Size(52, 23)
        Me.NUD_GetPicture_Height.TabIndex = 8
        Me.NUD_GetPicture_Height.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'NUD_GetPicture_Width
        '
        Me.NUD_GetPicture_Width.Location = New System.Drawing.Point(187, 0)
        Me.NUD_GetPicture_Width.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.NUD_GetPicture_Width.Name = "NUD_GetPicture_Width"
        Me.NUD_GetPicture_Width.Size = New System.Drawing.Size(52, 23)
        Me.NUD_GetPicture_Width.TabIndex = 5
        Me.NUD_GetPicture_Width.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Chk_GetPicture_Height
        '
        Me.Chk_GetPicture_Height.AutoSize = True
        Me.Chk_GetPicture_Height.Location = New System.Drawing.Point(0, 32)
        Me.Chk_GetPicture_Height.Name = "Chk_GetPicture_Height"
        Me.Chk_GetPicture_Height.Size = New System.Drawing.Size(162, 19)
        Me.Chk_GetPicture_Height.TabIndex = 7
        Me.Chk_GetPicture_Height.Text = "指定の高さ以下は対象外："
        Me.Chk_GetPicture_Height.UseVisualStyleBackColor = True
        '
        'Chk_GetPicture_Width
        '
        Me.Chk_GetPicture_Width.AutoSize = True
        Me.Chk_GetPicture_Width.Location = New System.Drawing.Point(0, 1)
        Me.Chk_GetPicture_Width.Name = "Chk_GetPicture_Width"
        Me.Chk_GetPicture_Width.Size = New System.Drawing.Size(154, 19)
        Me.Chk_GetPicture_Width.TabIndex = 4
        Me.Chk_GetPicture_Width.Text = "指定の幅以下は対象外："
        Me.Chk_GetPicture_Width.UseVisualStyleBackColor = True
        '
        'RB_GetPicture_02
        '
        Me.RB_GetPicture_02.AutoSize = True
        Me.RB_GetPicture_02.Location = New System.Drawing.Point(17, 34)
        Me.RB_GetPicture_02.Name = "RB_GetPicture_02"
        Me.RB_GetPicture_02.Size = New System.Drawing.Size(151, 19)
        Me.RB_GetPicture_02.TabIndex = 2
        Me.RB_GetPicture_02.Text = "画像サイズを指定して抽出"
        Me.RB_GetPicture_02.UseVisualStyleBackColor = True
        '
        'RB_GetPicture_01
        '
        Me.RB_GetPicture_01.AutoSize = True
        Me.RB_GetPicture_01.Checked = True
        Me.RB_GetPicture_01.Location = New System.Drawing.Point(17, 9)
        Me.RB_GetPicture_01.Name = "RB_GetPicture_01"
        Me.RB_GetPicture_01.Size = New System.Drawing.Size(94, 19)
        Me.RB_GetPicture_01.TabIndex = 1
        Me.RB_GetPicture_01.TabStop = True
        Me.RB_GetPicture_01.Text = "全画像を抽出"
        Me.RB_GetPicture_01.UseVisualStyleBackColor = True
        '
        'TP_MainDisp
        '
        Me.TP_MainDisp.Controls.Add(Me.Lbl_MainDisp_001_1)
        Me.TP_MainDisp.Controls.Add(Me.NUD_MainDisp_001)
        Me.TP_MainDisp.Controls.Add(Me.Lbl_MainDisp_001)
        Me.TP_MainDisp.Location = New System.Drawing.Point(4, 24)
        Me.TP_MainDisp.Name = "TP_MainDisp"
        Me.TP_MainDisp.Size = New System.Drawing.Size(538, 150)
        Me.TP_MainDisp.TabIndex = 6
        Me.TP_MainDisp.Text = "調査の進捗状況設定"
        Me.TP_MainDisp.UseVisualStyleBackColor = True
        '
        'Lbl_MainDisp_001_1
        '
        Me.Lbl_MainDisp_001_1.AutoSize = True
        Me.Lbl_MainDisp_001_1.Location = New System.Drawing.Point(233, 9)
        Me.Lbl_MainDisp_001_1.Name = "Lbl_MainDisp_001_1"
        Me.Lbl_MainDisp_001_1.Size = New System.Drawing.Size(135, 15)
        Me.Lbl_MainDisp_001_1.TabIndex = 16
        Me.Lbl_MainDisp_001_1.Text = "以下をカウント対象とする。"
        '
        'NUD_MainDisp_001
        '
        Me.NUD_MainDisp_001.DecimalPlaces = 2
        Me.NUD_MainDisp_001.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NUD_MainDisp_001.Location = New System.Drawing.Point(166, 7)
        Me.NUD_MainDisp_001.Name = "NUD_MainDisp_001"
        Me.NUD_MainDisp_001.Size = New System.Drawing.Size(61, 23)
        Me.NUD_MainDisp_001.TabIndex = 15
        Me.NUD_MainDisp_001.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lbl_MainDisp_001
        '
        Me.Lbl_MainDisp_001.AutoSize = True
        Me.Lbl_MainDisp_001.Location = New System.Drawing.Point(12, 9)
        Me.Lbl_MainDisp_001.Name = "Lbl_MainDisp_001"
        Me.Lbl_MainDisp_001.Size = New System.Drawing.Size(133, 15)
        Me.Lbl_MainDisp_001.TabIndex = 0
        Me.Lbl_MainDisp_001.Text = "カウントする画像比較値："
        '
        'TP_ListDisp
        '
        Me.TP_ListDisp.Controls.Add(Me.Lbl_ListDisp_02_03)
        Me.TP_ListDisp.Controls.Add(Me.Lbl_ListDisp_03_01)
        Me.TP_ListDisp.Controls.Add(Me.NUD_ListDisp_03)
        Me.TP_ListDisp.Controls.Add(Me.Chk_ListDisp_03)
        Me.TP_ListDisp.Controls.Add(Me.Lbl_ListDisp_02_02)
        Me.TP_ListDisp.Controls.Add(Me.Lbl_ListDisp_02_01)
        Me.TP_ListDisp.Controls.Add(Me.NUD_ListDisp_02)
        Me.TP_ListDisp.Controls.Add(Me.Chk_ListDisp_02)
        Me.TP_ListDisp.Controls.Add(Me.GB_ListDisp_01)
        Me.TP_ListDisp.Location = New System.Drawing.Point(4, 24)
        Me.TP_ListDisp.Name = "TP_ListDisp"
        Me.TP_ListDisp.Size = New System.Drawing.Size(538, 150)
        Me.TP_ListDisp.TabIndex = 4
        Me.TP_ListDisp.Text = "リスト表示設定"
        Me.TP_ListDisp.UseVisualStyleBackColor = True
        '
        'Lbl_ListDisp_02_03
        '
        Me.Lbl_ListDisp_02_03.AutoSize = True
        Me.Lbl_ListDisp_02_03.Location = New System.Drawing.Point(173, 123)
        Me.Lbl_ListDisp_02_03.Name = "Lbl_ListDisp_02_03"
        Me.Lbl_ListDisp_02_03.Size = New System.Drawing.Size(103, 15)
        Me.Lbl_ListDisp_02_03.TabIndex = 22
        Me.Lbl_ListDisp_02_03.Text = "以下に黄枠を付ける"
        '
        'Lbl_ListDisp_03_01
        '
        Me.Lbl_ListDisp_03_01.AutoSize = True
        Me.Lbl_ListDisp_03_01.Location = New System.Drawing.Point(33, 123)
        Me.Lbl_ListDisp_03_01.Name = "Lbl_ListDisp_03_01"
        Me.Lbl_ListDisp_03_01.Size = New System.Drawing.Size(67, 15)
        Me.Lbl_ListDisp_03_01.TabIndex = 21
        Me.Lbl_ListDisp_03_01.Text = "画像比較値"
        '
        'NUD_ListDisp_03
        '
        Me.NUD_ListDisp_03.DecimalPlaces = 2
        Me.NUD_ListDisp_03.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NUD_ListDisp_03.Location = New System.Drawing.Point(106, 120)
        Me.NUD_ListDisp_03.Name = "NUD_ListDisp_03"
        Me.NUD_ListDisp_03.Size = New System.Drawing.Size(61, 23)
        Me.NUD_ListDisp_03.TabIndex = 20
        Me.NUD_ListDisp_03.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Chk_ListDisp_03
        '
        Me.Chk_ListDisp_03.AutoSize = True
        Me.Chk_ListDisp_03.Location = New System.Drawing.Point(12, 124)
        Me.Chk_ListDisp_03.Name = "Chk_ListDisp_03"
        Me.Chk_ListDisp_03.Size = New System.Drawing.Size(15, 14)
        Me.Chk_ListDisp_03.TabIndex = 19
        Me.Chk_ListDisp_03.UseVisualStyleBackColor = True
        '
        'Lbl_ListDisp_02_02
        '
        Me.Lbl_ListDisp_02_02.AutoSize = True
        Me.Lbl_ListDisp_02_02.Location = New System.Drawing.Point(173, 97)
        Me.Lbl_ListDisp_02_02.Name = "Lbl_ListDisp_02_02"
        Me.Lbl_ListDisp_02_02.Size = New System.Drawing.Size(103, 15)
        Me.Lbl_ListDisp_02_02.TabIndex = 18
        Me.Lbl_ListDisp_02_02.Text = "以下に赤枠を付ける"
        '
        'Lbl_ListDisp_02_01
        '
        Me.Lbl_ListDisp_02_01.AutoSize = True
        Me.Lbl_ListDisp_02_01.Location = New System.Drawing.Point(33, 97)
        Me.Lbl_ListDisp_02_01.Name = "Lbl_ListDisp_02_01"
        Me.Lbl_ListDisp_02_01.Size = New System.Drawing.Size(67, 15)
        Me.Lbl_ListDisp_02_01.TabIndex = 17
        Me.Lbl_ListDisp_02_01.Text = "画像比較値"
        '
        'NUD_ListDisp_02
        '
        Me.NUD_ListDisp_02.DecimalPlaces = 2
        Me.NUD_ListDisp_02.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NUD_ListDisp_02.Location = New System.Drawing.Point(106, 94)
        Me.NUD_ListDisp_02.Name = "NUD_ListDisp_02"
        Me.NUD_ListDisp_02.Size = New System.Drawing.Size(61, 23)
        Me.NUD_ListDisp_02.TabIndex = 16
        Me.NUD_ListDisp_02.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Chk_ListDisp_02
        '
        Me.Chk_ListDisp_02.AutoSize = True
        Me.Chk_ListDisp_02.Location = New System.Drawing.Point(12, 97)
        Me.Chk_ListDisp_02.Name = "Chk_ListDisp_02"
        Me.Chk_ListDisp_02.Size = New System.Drawing.Size(15, 14)
        Me.Chk_ListDisp_02.TabIndex = 15
        Me.Chk_ListDisp_02.UseVisualStyleBackColor = True
        '
        'GB_ListDisp_01
        '
        Me.GB_ListDisp_01.Controls.Add(Me.Lbl_ListDisp_01_02)
        Me.GB_ListDisp_01.Controls.Add(Me.NUD_ListDisp_01_02)
        Me.GB_ListDisp_01.Controls.Add(Me.RB_ListDisp_01_02)
        Me.GB_ListDisp_01.Controls.Add(Me.RB_ListDisp_01_01)
        Me.GB_ListDisp_01.Location = New System.Drawing.Point(12, 14)
        Me.GB_ListDisp_01.Name = "GB_ListDisp_01"
        Me.GB_ListDisp_01.Size = New System.Drawing.Size(511, 77)
        Me.GB_ListDisp_01.TabIndex = 10
        Me.GB_ListDisp_01.TabStop = False
        Me.GB_ListDisp_01.Text = "リスト表示対象"
        '
        'Lbl_ListDisp_01_02
        '
        Me.Lbl_ListDisp_01_02.AutoSize = True
        Me.Lbl_ListDisp_01_02.Location = New System.Drawing.Point(201, 51)
        Me.Lbl_ListDisp_01_02.Name = "Lbl_ListDisp_01_02"
        Me.Lbl_ListDisp_01_02.Size = New System.Drawing.Size(296, 15)
        Me.Lbl_ListDisp_01_02.TabIndex = 14
        Me.Lbl_ListDisp_01_02.Text = "以下を表示対象とする。(0が最小値で同一画像となります。)"
        '
        'NUD_ListDisp_01_02
        '
        Me.NUD_ListDisp_01_02.DecimalPlaces = 2
        Me.NUD_ListDisp_01_02.Increment = New Decimal(New Integer() {1, 0, 0, 131072})
        Me.NUD_ListDisp_01_02.Location = New System.Drawing.Point(134, 47)
        Me.NUD_ListDisp_01_02.Name = "NUD_ListDisp_01_02"
        Me.NUD_ListDisp_01_02.Size = New System.Drawing.Size(61, 23)
        Me.NUD_ListDisp_01_02.TabIndex = 13
        Me.NUD_ListDisp_01_02.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'RB_ListDisp_01_02
        '
        Me.RB_ListDisp_01_02.AutoSize = True
        Me.RB_ListDisp_01_02.Location = New System.Drawing.Point(15, 47)
        Me.RB_ListDisp_01_02.Name = "RB_ListDisp_01_02"
        Me.RB_ListDisp_01_02.Size = New System.Drawing.Size(97, 19)
        Me.RB_ListDisp_01_02.TabIndex = 12
        Me.RB_ListDisp_01_02.TabStop = True
        Me.RB_ListDisp_01_02.Text = "画像比較値："
        Me.RB_ListDisp_01_02.UseVisualStyleBackColor = True
        '
        'RB_ListDisp_01_01
        '
        Me.RB_ListDisp_01_01.AutoSize = True
        Me.RB_ListDisp_01_01.Location = New System.Drawing.Point(15, 22)
        Me.RB_ListDisp_01_01.Name = "RB_ListDisp_01_01"
        Me.RB_ListDisp_01_01.Size = New System.Drawing.Size(54, 19)
        Me.RB_ListDisp_01_01.TabIndex = 11
        Me.RB_ListDisp_01_01.TabStop = True
        Me.RB_ListDisp_01_01.Text = "すべて"
        Me.RB_ListDisp_01_01.UseVisualStyleBackColor = True
        '
        'TP_Special
        '
        Me.TP_Special.Controls.Add(Me.Cmb_Special_007)
        Me.TP_Special.Controls.Add(Me.Lbl_Special_007)
        Me.TP_Special.Controls.Add(Me.Cmb_Special_005)
        Me.TP_Special.Controls.Add(Me.Cmb_Special_006)
        Me.TP_Special.Controls.Add(Me.Lbl_Special_005)
        Me.TP_Special.Controls.Add(Me.Cmb_Special_004)
        Me.TP_Special.Controls.Add(Me.Lbl_Special_004)
        Me.TP_Special.Controls.Add(Me.Cmb_Special_003)
        Me.TP_Special.Controls.Add(Me.Lbl_Special_003)
        Me.TP_Special.Controls.Add(Me.Cmb_Special_002)
        Me.TP_Special.Controls.Add(Me.Lbl_Special_002)
        Me.TP_Special.Controls.Add(Me.Cmb_Special_001)
        Me.TP_Special.Controls.Add(Me.Lbl_Special_001)
        Me.TP_Special.Controls.Add(Me.Lbl_Special_006)
        Me.TP_Special.Location = New System.Drawing.Point(4, 24)
        Me.TP_Special.Name = "TP_Special"
        Me.TP_Special.Size = New System.Drawing.Size(538, 150)
        Me.TP_Special.TabIndex = 5
        Me.TP_Special.Text = "解析設定"
        Me.TP_Special.UseVisualStyleBackColor = True
        '
        'Cmb_Special_007
        '
        Me.Cmb_Special_007.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Special_007.FormattingEnabled = True
        Me.Cmb_Special_007.Location = New System.Drawing.Point(16, 79)
        Me.Cmb_Special_007.Name = "Cmb_Special_007"
        Me.Cmb_Special_007.Size = New System.Drawing.Size(115, 23)
        Me.Cmb_Special_007.TabIndex = 13
        '
        'Lbl_Special_007
        '
        Me.Lbl_Special_007.AutoSize = True
        Me.Lbl_Special_007.Location = New System.Drawing.Point(16, 61)
        Me.Lbl_Special_007.Name = "Lbl_Special_007"
        Me.Lbl_Special_007.Size = New System.Drawing.Size(31, 15)
        Me.Lbl_Special_007.TabIndex = 12
        Me.Lbl_Special_007.Text = "解析"
        '
        'Cmb_Special_005
        '
        Me.Cmb_Special_005.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Special_005.Enabled = False
        Me.Cmb_Special_005.FormattingEnabled = True
        Me.Cmb_Special_005.Location = New System.Drawing.Point(235, 114)
        Me.Cmb_Special_005.Name = "Cmb_Special_005"
        Me.Cmb_Special_005.Size = New System.Drawing.Size(134, 23)
        Me.Cmb_Special_005.TabIndex = 11
        Me.Cmb_Special_005.Visible = False
        '
        'Cmb_Special_006
        '
        Me.Cmb_Special_006.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Special_006.Enabled = False
        Me.Cmb_Special_006.FormattingEnabled = True
        Me.Cmb_Special_006.Location = New System.Drawing.Point(420, 114)
        Me.Cmb_Special_006.Name = "Cmb_Special_006"
        Me.Cmb_Special_006.Size = New System.Drawing.Size(134, 23)
        Me.Cmb_Special_006.TabIndex = 9
        Me.Cmb_Special_006.Visible = False
        '
        'Lbl_Special_005
        '
        Me.Lbl_Special_005.AutoSize = True
        Me.Lbl_Special_005.Enabled = False
        Me.Lbl_Special_005.Location = New System.Drawing.Point(235, 96)
        Me.Lbl_Special_005.Name = "Lbl_Special_005"
        Me.Lbl_Special_005.Size = New System.Drawing.Size(104, 15)
        Me.Lbl_Special_005.TabIndex = 8
        Me.Lbl_Special_005.Text = "ヒストグラムの平坦化"
        Me.Lbl_Special_005.Visible = False
        '
        'Cmb_Special_004
        '
        Me.Cmb_Special_004.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Special_004.FormattingEnabled = True
        Me.Cmb_Special_004.Location = New System.Drawing.Point(16, 26)
        Me.Cmb_Special_004.Name = "Cmb_Special_004"
        Me.Cmb_Special_004.Size = New System.Drawing.Size(115, 23)
        Me.Cmb_Special_004.TabIndex = 7
        '
        'Lbl_Special_004
        '
        Me.Lbl_Special_004.AutoSize = True
        Me.Lbl_Special_004.Location = New System.Drawing.Point(16, 8)
        Me.Lbl_Special_004.Name = "Lbl_Special_004"
        Me.Lbl_Special_004.Size = New System.Drawing.Size(310, 15)
        Me.Lbl_Special_004.TabIndex = 6
        Me.Lbl_Special_004.Text = "最大解析解像度(数字を大きくすると解析に時間がかかります。)"
        '
        'Cmb_Special_003
        '
        Me.Cmb_Special_003.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Special_003.Enabled = False
        Me.Cmb_Special_003.FormattingEnabled = True
        Me.Cmb_Special_003.Location = New System.Drawing.Point(235, 70)
        Me.Cmb_Special_003.Name = "Cmb_Special_003"
        Me.Cmb_Special_003.Size = New System.Drawing.Size(134, 23)
        Me.Cmb_Special_003.TabIndex = 5
        Me.Cmb_Special_003.Visible = False
        '
        'Lbl_Special_003
        '
        Me.Lbl_Special_003.AutoSize = True
        Me.Lbl_Special_003.Enabled = False
        Me.Lbl_Special_003.Location = New System.Drawing.Point(235, 52)
        Me.Lbl_Special_003.Name = "Lbl_Special_003"
        Me.Lbl_Special_003.Size = New System.Drawing.Size(85, 15)
        Me.Lbl_Special_003.TabIndex = 4
        Me.Lbl_Special_003.Text = "縮小アルゴリズム"
        Me.Lbl_Special_003.Visible = False
        '
        'Cmb_Special_002
        '
        Me.Cmb_Special_002.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Special_002.Enabled = False
        Me.Cmb_Special_002.FormattingEnabled = True
        Me.Cmb_Special_002.Location = New System.Drawing.Point(420, 70)
        Me.Cmb_Special_002.Name = "Cmb_Special_002"
        Me.Cmb_Special_002.Size = New System.Drawing.Size(134, 23)
        Me.Cmb_Special_002.TabIndex = 3
        Me.Cmb_Special_002.Visible = False
        '
        'Lbl_Special_002
        '
        Me.Lbl_Special_002.AutoSize = True
        Me.Lbl_Special_002.Enabled = False
        Me.Lbl_Special_002.Location = New System.Drawing.Point(420, 52)
        Me.Lbl_Special_002.Name = "Lbl_Special_002"
        Me.Lbl_Special_002.Size = New System.Drawing.Size(69, 15)
        Me.Lbl_Special_002.TabIndex = 2
        Me.Lbl_Special_002.Text = "グレースケール"
        Me.Lbl_Special_002.Visible = False
        '
        'Cmb_Special_001
        '
        Me.Cmb_Special_001.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Special_001.Enabled = False
        Me.Cmb_Special_001.FormattingEnabled = True
        Me.Cmb_Special_001.Location = New System.Drawing.Point(354, 26)
        Me.Cmb_Special_001.Name = "Cmb_Special_001"
        Me.Cmb_Special_001.Size = New System.Drawing.Size(99, 23)
        Me.Cmb_Special_001.TabIndex = 1
        Me.Cmb_Special_001.Visible = False
        '
        'Lbl_Special_001
        '
        Me.Lbl_Special_001.AutoSize = True
        Me.Lbl_Special_001.Enabled = False
        Me.Lbl_Special_001.Location = New System.Drawing.Point(260, 8)
        Me.Lbl_Special_001.Name = "Lbl_Special_001"
        Me.Lbl_Special_001.Size = New System.Drawing.Size(471, 15)
        Me.Lbl_Special_001.TabIndex = 0
        Me.Lbl_Special_001.Text = "特別調査処理(レベルが大きくなると調査に時間がかかりますが調査精度が上がるとは限りません" &
    "。)"
        Me.Lbl_Special_001.Visible = False
        '
        'Lbl_Special_006
        '
        Me.Lbl_Special_006.AutoSize = True
        Me.Lbl_Special_006.Enabled = False
        Me.Lbl_Special_006.Location = New System.Drawing.Point(420, 96)
        Me.Lbl_Special_006.Name = "Lbl_Special_006"
        Me.Lbl_Special_006.Size = New System.Drawing.Size(92, 15)
        Me.Lbl_Special_006.TabIndex = 10
        Me.Lbl_Special_006.Text = "ヒストグラムの閾値"
        Me.Lbl_Special_006.Visible = False
        '
        'TP_Encode
        '
        Me.TP_Encode.Controls.Add(Me.Cmb_Encode)
        Me.TP_Encode.Location = New System.Drawing.Point(4, 24)
        Me.TP_Encode.Name = "TP_Encode"
        Me.TP_Encode.Size = New System.Drawing.Size(538, 150)
        Me.TP_Encode.TabIndex = 2
        Me.TP_Encode.Text = "CSVファイルのエンコーディング"
        Me.TP_Encode.UseVisualStyleBackColor = True
        '
        'Cmb_Encode
        '
        Me.Cmb_Encode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Encode.FormattingEnabled = True
        Me.Cmb_Encode.Location = New System.Drawing.Point(11, 15)
        Me.Cmb_Encode.Name = "Cmb_Encode"
        Me.Cmb_Encode.Size = New System.Drawing.Size(485, 23)
        Me.Cmb_Encode.TabIndex = 16
        '
        'Dialog_Option
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(568, 243)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Dialog_Option"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "オプション"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TP_GetPicture.ResumeLayout(False)
        Me.TP_GetPicture.PerformLayout()
        Me.P_GetPicture_02.ResumeLayout(False)
        Me.P_GetPicture_02.PerformLayout()
        CType(Me.NUD_GetPicture_Height, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_GetPicture_Width, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_MainDisp.ResumeLayout(False)
        Me.TP_MainDisp.PerformLayout()
        CType(Me.NUD_MainDisp_001, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_ListDisp.ResumeLayout(False)
        Me.TP_ListDisp.PerformLayout()
        CType(Me.NUD_ListDisp_03, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUD_ListDisp_02, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GB_ListDisp_01.ResumeLayout(False)
        Me.GB_ListDisp_01.PerformLayout()
        CType(Me.NUD_ListDisp_01_02, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP_Special.ResumeLayout(False)
        Me.TP_Special.PerformLayout()
        Me.TP_Encode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TP_GetPicture As TabPage
    Friend WithEvents TP_Encode As TabPage
    Friend WithEvents Cmb_Encode As ComboBox
    Friend WithEvents P_GetPicture_02 As Panel
    Friend WithEvents NUD_GetPicture_Height As NumericUpDown
    Friend WithEvents NUD_GetPicture_Width As NumericUpDown
    Friend WithEvents Chk_GetPicture_Height As CheckBox
    Friend WithEvents Chk_GetPicture_Width As CheckBox
    Friend WithEvents RB_GetPicture_02 As RadioButton
    Friend WithEvents RB_GetPicture_01 As RadioButton
    Friend WithEvents TP_ListDisp As TabPage
    Friend WithEvents Chk_ListDisp_02 As CheckBox
    Friend WithEvents GB_ListDisp_01 As GroupBox
    Friend WithEvents Lbl_ListDisp_01_02 As Label
    Friend WithEvents NUD_ListDisp_01_02 As NumericUpDown
    Friend WithEvents RB_ListDisp_01_02 As RadioButton
    Friend WithEvents RB_ListDisp_01_01 As RadioButton
    Friend WithEvents Lbl_GetPicture_Width As Label
    Friend WithEvents Lbl_GetPicture_Height As Label
    Friend WithEvents TP_Special As TabPage
    Friend WithEvents Cmb_Special_001 As ComboBox
    Friend WithEvents Lbl_Special_001 As Label
    Friend WithEvents TP_MainDisp As TabPage
    Friend WithEvents Lbl_MainDisp_001_1 As Label
    Friend WithEvents NUD_MainDisp_001 As NumericUpDown
    Friend WithEvents Lbl_MainDisp_001 As Label
    Friend WithEvents Cmb_Special_002 As ComboBox
    Friend WithEvents Lbl_Special_002 As Label
    Friend WithEvents Lbl_Special_003 As Label
    Friend WithEvents Cmb_Special_003 As ComboBox
    Friend WithEvents Cmb_Special_004 As ComboBox
    Friend WithEvents Lbl_Special_004 As Label
    Friend WithEvents Cmb_Special_006 As ComboBox
    Friend WithEvents Lbl_Special_005 As Label
    Friend WithEvents Lbl_Special_006 As Label
    Friend WithEvents Cmb_Special_005 As ComboBox
    Friend WithEvents Lbl_ListDisp_02_03 As Label
    Friend WithEvents Lbl_ListDisp_03_01 As Label
    Friend WithEvents NUD_ListDisp_03 As NumericUpDown
    Friend WithEvents Chk_ListDisp_03 As CheckBox
    Friend WithEvents Lbl_ListDisp_02_02 As Label
    Friend WithEvents Lbl_ListDisp_02_01 As Label
    Friend WithEvents NUD_ListDisp_02 As NumericUpDown
    Friend WithEvents Cmb_Special_007 As ComboBox
    Friend WithEvents Lbl_Special_007 As Label
End Class
