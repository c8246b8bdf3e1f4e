Partial Class Frm_ViewResult
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        MenuStrip1 = New MenuStrip()
        TSMI_File = New ToolStripMenuItem()
        TSMI_CSV_File = New ToolStripMenuItem()
        ToolStripSeparator2 = New ToolStripSeparator()
        TSMI_PrtScr01 = New ToolStripMenuItem()
        ToolStripSeparator1 = New ToolStripSeparator()
        TSMI_File_Close = New ToolStripMenuItem()
        TSMI_View = New ToolStripMenuItem()
        TSMI_View_Csv = New ToolStripMenuItem()
        TSMI_View_ItemAllVisible = New ToolStripMenuItem()
        GrayToolStripMenuItem = New ToolStripMenuItem()
        RGBToolStripMenuItem = New ToolStripMenuItem()
        ITURRecBT601ToolStripMenuItem = New ToolStripMenuItem()
        HistgramLevelToolStripMenuItem = New ToolStripMenuItem()
        HistgramLevelToolStripMenuItem_1 = New ToolStripMenuItem()
        HistgramLevelToolStripMenuItem_1_0 = New ToolStripMenuItem()
        HistgramLevelToolStripMenuItem_1_1 = New ToolStripMenuItem()
        HistgramLevelToolStripMenuItem_1_2 = New ToolStripMenuItem()
        HistgramLevelToolStripMenuItem_2 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_0_1 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_0 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_1 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_2 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_3 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_4 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_5 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_6 = New ToolStripMenuItem()
        ShrinkToolStripMenuItem_7 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_8_8 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_9_9 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_10_10 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_11_11 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_12_12 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_13_13 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_14_14 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_15_15 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_16_16 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_32_32 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_48_48 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_64_64 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_80_80 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_96_96 = New ToolStripMenuItem()
        ResizeGridToolStripMenuItem_112_112 = New ToolStripMenuItem()
        ZoomToolStripMenuItem = New ToolStripMenuItem()
        TSMI_Tool = New ToolStripMenuItem()
        TSMI_Option = New ToolStripMenuItem()
        StatusStrip1 = New StatusStrip()
        ToolStripStatusLabel1 = New ToolStripStatusLabel()
        ToolStripProgressBar1 = New ToolStripProgressBar()
        SC_All = New SplitContainer()
        P_ListAll = New Panel()
        Lbl_ListTitle = New Label()
        P_Page = New Panel()
        Lbl_DataCount = New Label()
        Lbl_PageNo = New Label()
        Cmb_List = New ComboBox()
        Txt_Key = New TextBox()
        TableLayoutPanel1 = New TableLayoutPanel()
        Btn_Left = New Button()
        Btn_Right = New Button()
        P_Value = New Panel()
        Lbl_Value = New Label()
        Btn_ScreenShot = New Button()
        Lbl_Value2 = New Label()
        Lbl_Msg = New Label()
        SC_OneItem = New SplitContainer()
        P_OneItem_1 = New Panel()
        P_OneItem_2 = New Panel()
        Lbl_Csv_File = New Label()
        Txt_Csv_File = New TextBox()
        BackgroundWorker1 = New ComponentModel.BackgroundWorker()
        Timer_PicRefresh = New Timer(components)
        ToolTip1 = New ToolTip(components)
        Timer_Start = New Timer(components)
        MenuStrip1.SuspendLayout()
        StatusStrip1.SuspendLayout()
        CType(SC_All, ComponentModel.ISupportInitialize).BeginInit()
        SC_All.Panel1.SuspendLayout()
        SC_All.Panel2.SuspendLayout()
        SC_All.SuspendLayout()
        P_Page.SuspendLayout()
        TableLayoutPanel1.SuspendLayout()
        P_Value.SuspendLayout()
        CType(SC_OneItem, ComponentModel.ISupportInitialize).BeginInit()
        SC_OneItem.Panel1.SuspendLayout()
        SC_OneItem.Panel2.SuspendLayout()
        SC_OneItem.SuspendLayout()
        SuspendLayout()
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.Items.AddRange(New ToolStripItem() {TSMI_File, TSMI_View, TSMI_Tool})
        MenuStrip1.Location = New Point(0, 0)
        MenuStrip1.Name = "MenuStrip1"
        MenuStrip1.Size = New Size(1008, 24)
        MenuStrip1.TabIndex = 0
        MenuStrip1.TabStop = True
        MenuStrip1.Text = "MenuStrip1"
        ' 
        ' TSMI_File
        ' 
        TSMI_File.DropDownItems.AddRange(New ToolStripItem() {TSMI_CSV_File, ToolStripSeparator2, TSMI_PrtScr01, ToolStripSeparator1, TSMI_File_Close})
        TSMI_File.Name = "TSMI_File"
        TSMI_File.Size = New Size(67, 20)
        TSMI_File.Text = "ファイル(&F)"
        ' 
        ' TSMI_CSV_File
        ' 
        TSMI_CSV_File.Name = "TSMI_CSV_File"
        TSMI_CSV_File.Size = New Size(205, 22)
        TSMI_CSV_File.Text = "調査結果ファイルの読込(&R)"
        ' 
        ' ToolStripSeparator2
        ' 
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        ToolStripSeparator2.Size = New Size(202, 6)
        ' 
        ' TSMI_PrtScr01
        ' 
        TSMI_PrtScr01.Enabled = False
        TSMI_PrtScr01.Name = "TSMI_PrtScr01"
        TSMI_PrtScr01.Size = New Size(205, 22)
        TSMI_PrtScr01.Text = "詳細画面の保存"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(202, 6)
        ' 
        ' TSMI_File_Close
        ' 
        TSMI_File_Close.Name = "TSMI_File_Close"
        TSMI_File_Close.Size = New Size(205, 22)
        TSMI_File_Close.Text = "閉じる(&X)"
        ' 
        ' TSMI_View
        ' 
        TSMI_View.DropDownItems.AddRange(New ToolStripItem() {TSMI_View_Csv, TSMI_View_ItemAllVisible, GrayToolStripMenuItem, HistgramLevelToolStripMenuItem, ShrinkToolStripMenuItem, ResizeGridToolStripMenuItem, ZoomToolStripMenuItem})
        TSMI_View.Name = "TSMI_View"
        TSMI_View.Size = New Size(58, 20)
        TSMI_View.Text = "表示(&V)"
        ' 
        ' TSMI_View_Csv
        ' 
        TSMI_View_Csv.Name = "TSMI_View_Csv"
        TSMI_View_Csv.Size = New Size(184, 22)
        TSMI_View_Csv.Text = "CSV情報の表示(&C)"
        TSMI_View_Csv.Visible = False
        ' 
        ' TSMI_View_ItemAllVisible
        ' 
        TSMI_View_ItemAllVisible.Name = "TSMI_View_ItemAllVisible"
        TSMI_View_ItemAllVisible.Size = New Size(184, 22)
        TSMI_View_ItemAllVisible.Text = "除外画像の再表示(&D)"
        ' 
        ' GrayToolStripMenuItem
        ' 
        GrayToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {RGBToolStripMenuItem, ITURRecBT601ToolStripMenuItem})
        GrayToolStripMenuItem.Name = "GrayToolStripMenuItem"
        GrayToolStripMenuItem.Size = New Size(184, 22)
        GrayToolStripMenuItem.Text = "グレースケール"
        GrayToolStripMenuItem.Visible = False
        ' 
        ' RGBToolStripMenuItem
        ' 
        RGBToolStripMenuItem.Checked = True
        RGBToolStripMenuItem.CheckOnClick = True
        RGBToolStripMenuItem.CheckState = CheckState.Indeterminate
        RGBToolStripMenuItem.Name = "RGBToolStripMenuItem"
        RGBToolStripMenuItem.Size = New Size(180, 22)
        RGBToolStripMenuItem.Text = "RGB平均"
        ' 
        ' ITURRecBT601ToolStripMenuItem
        ' 
        ITURRecBT601ToolStripMenuItem.Checked = True
        ITURRecBT601ToolStripMenuItem.CheckOnClick = True
        ITURRecBT601ToolStripMenuItem.CheckState = CheckState.Indeterminate
        ITURRecBT601ToolStripMenuItem.Name = "ITURRecBT601ToolStripMenuItem"
        ITURRecBT601ToolStripMenuItem.Size = New Size(180, 22)
        ITURRecBT601ToolStripMenuItem.Text = "ITU-R Rec BT.601"
        ' 
        ' HistgramLevelToolStripMenuItem
        ' 
        HistgramLevelToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {HistgramLevelToolStripMenuItem_1, HistgramLevelToolStripMenuItem_2})
        HistgramLevelToolStripMenuItem.Name = "HistgramLevelToolStripMenuItem"
        HistgramLevelToolStripMenuItem.Size = New Size(184, 22)
        HistgramLevelToolStripMenuItem.Text = "ヒストグラム"
        HistgramLevelToolStripMenuItem.Visible = False
        ' 
        ' HistgramLevelToolStripMenuItem_1
        ' 
        HistgramLevelToolStripMenuItem_1.DropDownItems.AddRange(New ToolStripItem() {HistgramLevelToolStripMenuItem_1_0, HistgramLevelToolStripMenuItem_1_1, HistgramLevelToolStripMenuItem_1_2})
        HistgramLevelToolStripMenuItem_1.Name = "HistgramLevelToolStripMenuItem_1"
        HistgramLevelToolStripMenuItem_1.Size = New Size(180, 22)
        HistgramLevelToolStripMenuItem_1.Text = "ヒストグラムの平坦化"
        ' 
        ' HistgramLevelToolStripMenuItem_1_0
        ' 
        HistgramLevelToolStripMenuItem_1_0.Name = "HistgramLevelToolStripMenuItem_1_0"
        HistgramLevelToolStripMenuItem_1_0.Size = New Size(180, 22)
        HistgramLevelToolStripMenuItem_1_0.Text = "無し"
        ' 
        ' HistgramLevelToolStripMenuItem_1_1
        ' 
        HistgramLevelToolStripMenuItem_1_1.Name = "HistgramLevelToolStripMenuItem_1_1"
        HistgramLevelToolStripMenuItem_1_1.Size = New Size(180, 22)
        HistgramLevelToolStripMenuItem_1_1.Text = "グレースケールの前"
        ' 
        ' HistgramLevelToolStripMenuItem_1_2
        ' 
        HistgramLevelToolStripMenuItem_1_2.Name = "HistgramLevelToolStripMenuItem_1_2"
        HistgramLevelToolStripMenuItem_1_2.Size = New Size(180, 22)
        HistgramLevelToolStripMenuItem_1_2.Text = "グレースケールの後"
        ' 
        ' HistgramLevelToolStripMenuItem_2
        ' 
        HistgramLevelToolStripMenuItem_2.Name = "HistgramLevelToolStripMenuItem_2"
        HistgramLevelToolStripMenuItem_2.Size = New Size(180, 22)
        HistgramLevelToolStripMenuItem_2.Text = "ヒストグラムの閾値"
        ' 
        ' ShrinkToolStripMenuItem
        ' 
        ShrinkToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {ShrinkToolStripMenuItem_0_1, ShrinkToolStripMenuItem_0, ShrinkToolStripMenuItem_1, ShrinkToolStripMenuItem_2, ShrinkToolStripMenuItem_3, ShrinkToolStripMenuItem_4, ShrinkToolStripMenuItem_5, ShrinkToolStripMenuItem_6, ShrinkToolStripMenuItem_7})
        ShrinkToolStripMenuItem.Name = "ShrinkToolStripMenuItem"
        ShrinkToolStripMenuItem.Size = New Size(184, 22)
        ShrinkToolStripMenuItem.Text = "縮小アルゴリズム"
        ShrinkToolStripMenuItem.Visible = False
        ' 
        ' ShrinkToolStripMenuItem_0_1
        ' 
        ShrinkToolStripMenuItem_0_1.Name = "ShrinkToolStripMenuItem_0_1"
        ShrinkToolStripMenuItem_0_1.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_0_1.Text = "Invalid"
        ' 
        ' ShrinkToolStripMenuItem_0
        ' 
        ShrinkToolStripMenuItem_0.Name = "ShrinkToolStripMenuItem_0"
        ShrinkToolStripMenuItem_0.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_0.Text = "Default"
        ' 
        ' ShrinkToolStripMenuItem_1
        ' 
        ShrinkToolStripMenuItem_1.Name = "ShrinkToolStripMenuItem_1"
        ShrinkToolStripMenuItem_1.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_1.Text = "Low"
        ' 
        ' ShrinkToolStripMenuItem_2
        ' 
        ShrinkToolStripMenuItem_2.Name = "ShrinkToolStripMenuItem_2"
        ShrinkToolStripMenuItem_2.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_2.Text = "Higth"
        ' 
        ' ShrinkToolStripMenuItem_3
        ' 
        ShrinkToolStripMenuItem_3.Name = "ShrinkToolStripMenuItem_3"
        ShrinkToolStripMenuItem_3.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_3.Text = "Bilinear"
        ' 
        ' ShrinkToolStripMenuItem_4
        ' 
        ShrinkToolStripMenuItem_4.Name = "ShrinkToolStripMenuItem_4"
        ShrinkToolStripMenuItem_4.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_4.Text = "Bicubic"
        ' 
        ' ShrinkToolStripMenuItem_5
        ' 
        ShrinkToolStripMenuItem_5.Name = "ShrinkToolStripMenuItem_5"
        ShrinkToolStripMenuItem_5.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_5.Text = "NearestNeighbor"
        ' 
        ' ShrinkToolStripMenuItem_6
        ' 
        ShrinkToolStripMenuItem_6.Name = "ShrinkToolStripMenuItem_6"
        ShrinkToolStripMenuItem_6.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_6.Text = "HighQualityBilinear"
        ' 
        ' ShrinkToolStripMenuItem_7
        ' 
        ShrinkToolStripMenuItem_7.Name = "ShrinkToolStripMenuItem_7"
        ShrinkToolStripMenuItem_7.Size = New Size(180, 22)
        ShrinkToolStripMenuItem_7.Text = "HighQualityBicubic"
        ' 
        ' ResizeGridToolStripMenuItem
        ' 
        ResizeGridToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {ResizeGridToolStripMenuItem_8_8, ResizeGridToolStripMenuItem_9_9, ResizeGridToolStripMenuItem_10_10, ResizeGridToolStripMenuItem_11_11, ResizeGridToolStripMenuItem_12_12, ResizeGridToolStripMenuItem_13_13, ResizeGridToolStripMenuItem_14_14, ResizeGridToolStripMenuItem_15_15, ResizeGridToolStripMenuItem_16_16, ResizeGridToolStripMenuItem_32_32, ResizeGridToolStripMenuItem_48_48, ResizeGridToolStripMenuItem_64_64, ResizeGridToolStripMenuItem_80_80, ResizeGridToolStripMenuItem_96_96, ResizeGridToolStripMenuItem_112_112})
        ResizeGridToolStripMenuItem.Name = "ResizeGridToolStripMenuItem"
        ResizeGridToolStripMenuItem.Size = New Size(184, 22)
        ResizeGridToolStripMenuItem.Text = "縮小サイズ"
        ResizeGridToolStripMenuItem.Visible = False
        ' 
        ' ResizeGridToolStripMenuItem_8_8
        ' 
        ResizeGridToolStripMenuItem_8_8.Name = "ResizeGridToolStripMenuItem_8_8"
        ResizeGridToolStripMenuItem_8_8.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_8_8.Text = "8ｘ8"
        ' 
        ' ResizeGridToolStripMenuItem_9_9
        ' 
        ResizeGridToolStripMenuItem_9_9.Name = "ResizeGridToolStripMenuItem_9_9"
        ResizeGridToolStripMenuItem_9_9.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_9_9.Text = "9ｘ9"
        ' 
        ' ResizeGridToolStripMenuItem_10_10
        ' 
        ResizeGridToolStripMenuItem_10_10.Name = "ResizeGridToolStripMenuItem_10_10"
        ResizeGridToolStripMenuItem_10_10.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_10_10.Text = "10ｘ10"
        ' 
        ' ResizeGridToolStripMenuItem_11_11
        ' 
        ResizeGridToolStripMenuItem_11_11.Name = "ResizeGridToolStripMenuItem_11_11"
        ResizeGridToolStripMenuItem_11_11.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_11_11.Text = "11ｘ11"
        ' 
        ' ResizeGridToolStripMenuItem_12_12
        ' 
        ResizeGridToolStripMenuItem_12_12.Name = "ResizeGridToolStripMenuItem_12_12"
        ResizeGridToolStripMenuItem_12_12.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_12_12.Text = "12ｘ12"
        ' 
        ' ResizeGridToolStripMenuItem_13_13
        ' 
        ResizeGridToolStripMenuItem_13_13.Name = "ResizeGridToolStripMenuItem_13_13"
        ResizeGridToolStripMenuItem_13_13.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_13_13.Text = "13ｘ13"
        ' 
        ' ResizeGridToolStripMenuItem_14_14
        ' 
        ResizeGridToolStripMenuItem_14_14.Name = "ResizeGridToolStripMenuItem_14_14"
        ResizeGridToolStripMenuItem_14_14.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_14_14.Text = "14ｘ14"
        ' 
        ' ResizeGridToolStripMenuItem_15_15
        ' 
        ResizeGridToolStripMenuItem_15_15.Name = "ResizeGridToolStripMenuItem_15_15"
        ResizeGridToolStripMenuItem_15_15.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_15_15.Text = "15ｘ15"
        ' 
        ' ResizeGridToolStripMenuItem_16_16
        ' 
        ResizeGridToolStripMenuItem_16_16.Name = "ResizeGridToolStripMenuItem_16_16"
        ResizeGridToolStripMenuItem_16_16.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_16_16.Text = "16ｘ16"
        ' 
        ' ResizeGridToolStripMenuItem_32_32
        ' 
        ResizeGridToolStripMenuItem_32_32.Name = "ResizeGridToolStripMenuItem_32_32"
        ResizeGridToolStripMenuItem_32_32.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_32_32.Text = "32 x 32"
        ' 
        ' ResizeGridToolStripMenuItem_48_48
        ' 
        ResizeGridToolStripMenuItem_48_48.Name = "ResizeGridToolStripMenuItem_48_48"
        ResizeGridToolStripMenuItem_48_48.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_48_48.Text = "48 x 48"
        ' 
        ' ResizeGridToolStripMenuItem_64_64
        ' 
        ResizeGridToolStripMenuItem_64_64.Name = "ResizeGridToolStripMenuItem_64_64"
        ResizeGridToolStripMenuItem_64_64.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_64_64.Text = "64 x 64"
        ' 
        ' ResizeGridToolStripMenuItem_80_80
        ' 
        ResizeGridToolStripMenuItem_80_80.Name = "ResizeGridToolStripMenuItem_80_80"
        ResizeGridToolStripMenuItem_80_80.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_80_80.Text = "80 x 80"
        ' 
        ' ResizeGridToolStripMenuItem_96_96
        ' 
        ResizeGridToolStripMenuItem_96_96.Name = "ResizeGridToolStripMenuItem_96_96"
        ResizeGridToolStripMenuItem_96_96.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_96_96.Text = "96 x 96"
        ' 
        ' ResizeGridToolStripMenuItem_112_112
        ' 
        ResizeGridToolStripMenuItem_112_112.Name = "ResizeGridToolStripMenuItem_112_112"
        ResizeGridToolStripMenuItem_112_112.Size = New Size(180, 22)
        ResizeGridToolStripMenuItem_112_112.Text = "112 x 112"
        ' 
        ' ZoomToolStripMenuItem
        ' 
        ZoomToolStripMenuItem.CheckOnClick = True
        ZoomToolStripMenuItem.Name = "ZoomToolStripMenuItem"
        ZoomToolStripMenuItem.Size = New Size(184, 22)
        ZoomToolStripMenuItem.Text = "縮小表示"
        ZoomToolStripMenuItem.Visible = False
        ' 
        ' TSMI_Tool
        ' 
        TSMI_Tool.DropDownItems.AddRange(New ToolStripItem() {TSMI_Option})
        TSMI_Tool.Name = "TSMI_Tool"
        TSMI_Tool.Size = New Size(60, 20)
        TSMI_Tool.Text = "ツール(&T)"
        ' 
        ' TSMI_Option
        ' 
        TSMI_Option.Name = "TSMI_Option"
        TSMI_Option.Size = New Size(135, 22)
        TSMI_Option.Text = "オプション(&O)"
        ' 
        ' StatusStrip1
        ' 
        StatusStrip1.Items.AddRange(New ToolStripItem() {ToolStripStatusLabel1, ToolStripProgressBar1})
        StatusStrip1.Location = New Point(0, 707)
        StatusStrip1.Name = "StatusStrip1"
        StatusStrip1.Size = New Size(1008, 22)
        StatusStrip1.TabIndex = 1
        StatusStrip1.Text = "StatusStrip1"
        ' 
        ' ToolStripStatusLabel1
        ' 
        ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        ToolStripStatusLabel1.Size = New Size(119, 17)
        ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        ' 
        ' ToolStripProgressBar1
        ' 
        ToolStripProgressBar1.Enabled = False
        ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        ToolStripProgressBar1.Size = New Size(100, 16)
        ToolStripProgressBar1.Style = ProgressBarStyle.Marquee
        ToolStripProgressBar1.Visible = False
        ' 
        ' SC_All
        ' 
        SC_All.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SC_All.BorderStyle = BorderStyle.FixedSingle
        SC_All.FixedPanel = FixedPanel.Panel1
        SC_All.IsSplitterFixed = True
        SC_All.Location = New Point(0, 50)
        SC_All.Name = "SC_All"
        ' 
        ' SC_All.Panel1
        ' 
        SC_All.Panel1.Controls.Add(P_ListAll)
        SC_All.Panel1.Controls.Add(Lbl_ListTitle)
        SC_All.Panel1.Controls.Add(P_Page)
        SC_All.Panel1.Controls.Add(Txt_Key)
        SC_All.Panel1.Cursor = Cursors.Default
        ' 
        ' SC_All.Panel2
        ' 
        SC_All.Panel2.Controls.Add(TableLayoutPanel1)
        SC_All.Panel2.Controls.Add(SC_OneItem)
        SC_All.Size = New Size(1008, 654)
        SC_All.SplitterDistance = 172
        SC_All.TabIndex = 2
        SC_All.TabStop = False
        ' 
        ' P_ListAll
        ' 
        P_ListAll.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        P_ListAll.AutoScroll = True
        P_ListAll.Location = New Point(0, 21)
        P_ListAll.Name = "P_ListAll"
        P_ListAll.Size = New Size(167, 570)
        P_ListAll.TabIndex = 0
        ' 
        ' Lbl_ListTitle
        ' 
        Lbl_ListTitle.AutoSize = True
        Lbl_ListTitle.Location = New Point(3, 3)
        Lbl_ListTitle.Name = "Lbl_ListTitle"
        Lbl_ListTitle.Size = New Size(83, 15)
        Lbl_ListTitle.TabIndex = 7
        Lbl_ListTitle.Text = "似ている画像順"
        ' 
        ' P_Page
        ' 
        P_Page.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        P_Page.Controls.Add(Lbl_DataCount)
        P_Page.Controls.Add(Lbl_PageNo)
        P_Page.Controls.Add(Cmb_List)
        P_Page.Location = New Point(0, 596)
        P_Page.Name = "P_Page"
        P_Page.Size = New Size(167, 54)
        P_Page.TabIndex = 6
        ' 
        ' Lbl_DataCount
        ' 
        Lbl_DataCount.Location = New Point(3, 1)
        Lbl_DataCount.Margin = New Padding(3)
        Lbl_DataCount.Name = "Lbl_DataCount"
        Lbl_DataCount.Size = New Size(158, 20)
        Lbl_DataCount.TabIndex = 7
        Lbl_DataCount.Text = "1/10"
        Lbl_DataCount.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Lbl_PageNo
        ' 
        Lbl_PageNo.AutoSize = True
        Lbl_PageNo.Location = New Point(3, 30)
        Lbl_PageNo.Name = "Lbl_PageNo"
        Lbl_PageNo.Size = New Size(47, 15)
        Lbl_PageNo.TabIndex = 6
        Lbl_PageNo.Text = "頁No："
        ' 
        ' Cmb_List
        ' 
        Cmb_List.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Cmb_List.DropDownStyle = ComboBoxStyle.DropDownList
        Cmb_List.FormattingEnabled = True
        Cmb_List.Location = New Point(59, 27)
        Cmb_List.Name = "Cmb_List"
        Cmb_List.Size = New Size(105, 23)
        Cmb_List.TabIndex = 5
        ' 
        ' Txt_Key
        ' 
        Txt_Key.Location = New Point(78, 175)
        Txt_Key.Name = "Txt_Key"
        Txt_Key.Size = New Size(10, 23)
        Txt_Key.TabIndex = 5
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        TableLayoutPanel1.ColumnCount = 3
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33333F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33334F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 33.33334F))
        TableLayoutPanel1.Controls.Add(Btn_Left, 0, 0)
        TableLayoutPanel1.Controls.Add(Btn_Right, 2, 0)
        TableLayoutPanel1.Controls.Add(P_Value, 1, 0)
        TableLayoutPanel1.Location = New Point(3, 596)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 1
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 100F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Absolute, 54F))
        TableLayoutPanel1.Size = New Size(824, 54)
        TableLayoutPanel1.TabIndex = 2
        ' 
        ' Btn_Left
        ' 
        Btn_Left.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Btn_Left.Cursor = Cursors.Default
        Btn_Left.Image = My.Resources.Resources.Previous_16x
        Btn_Left.Location = New Point(3, 6)
        Btn_Left.Name = "Btn_Left"
        Btn_Left.Size = New Size(268, 45)
        Btn_Left.TabIndex = 8
        Btn_Left.Text = "前"
        Btn_Left.TextAlign = ContentAlignment.MiddleRight
        Btn_Left.TextImageRelation = TextImageRelation.ImageBeforeText
        Btn_Left.UseVisualStyleBackColor = True
        ' 
        ' Btn_Right
        ' 
        Btn_Right.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Btn_Right.Cursor = Cursors.Default
        Btn_Right.Image = My.Resources.Resources.Next_16x
        Btn_Right.ImageAlign = ContentAlignment.MiddleLeft
        Btn_Right.Location = New Point(551, 3)
        Btn_Right.Name = "Btn_Right"
        Btn_Right.Size = New Size(270, 48)
        Btn_Right.TabIndex = 11
        Btn_Right.Text = "次"
        Btn_Right.TextAlign = ContentAlignment.MiddleRight
        Btn_Right.TextImageRelation = TextImageRelation.TextBeforeImage
        Btn_Right.UseVisualStyleBackColor = True
        ' 
        ' P_Value
        ' 
        P_Value.Controls.Add(Lbl_Value)
        P_Value.Controls.Add(Btn_ScreenShot)
        P_Value.Controls.Add(Lbl_Value2)
        P_Value.Controls.Add(Lbl_Msg)
        P_Value.Cursor = Cursors.Default
        P_Value.Dock = DockStyle.Fill
        P_Value.Location = New Point(277, 3)
        P_Value.Name = "P_Value"
        P_Value.Size = New Size(268, 48)
        P_Value.TabIndex = 12
        ' 
        ' Lbl_Value
        ' 
        Lbl_Value.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Lbl_Value.Cursor = Cursors.Default
        Lbl_Value.Location = New Point(0, 25)
        Lbl_Value.Name = "Lbl_Value"
        Lbl_Value.Size = New Size(226, 21)
        Lbl_Value.TabIndex = 14
        Lbl_Value.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Btn_ScreenShot
        ' 
        Btn_ScreenShot.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        Btn_ScreenShot.Cursor = Cursors.Default
        Btn_ScreenShot.Image = My.Resources.Resources.Screenshot_16x
        Btn_ScreenShot.Location = New Point(232, 24)
        Btn_ScreenShot.Name = "Btn_ScreenShot"
        Btn_ScreenShot.Size = New Size(33, 23)
        Btn_ScreenShot.TabIndex = 16
        Btn_ScreenShot.UseVisualStyleBackColor = True
        ' 
        ' Lbl_Value2
        ' 
        Lbl_Value2.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Lbl_Value2.Location = New Point(3, 24)
        Lbl_Value2.Name = "Lbl_Value2"
        Lbl_Value2.Size = New Size(262, 21)
        Lbl_Value2.TabIndex = 17
        Lbl_Value2.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' Lbl_Msg
        ' 
        Lbl_Msg.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        Lbl_Msg.Cursor = Cursors.Default
        Lbl_Msg.Font = New Font("Yu Gothic UI", 8F, FontStyle.Regular, GraphicsUnit.Point)
        Lbl_Msg.Location = New Point(0, 3)
        Lbl_Msg.Name = "Lbl_Msg"
        Lbl_Msg.Size = New Size(266, 15)
        Lbl_Msg.TabIndex = 15
        Lbl_Msg.Text = "画像比較値:(0:同一画像、数字が大きいほど別画像と認識)"
        Lbl_Msg.TextAlign = ContentAlignment.TopCenter
        ' 
        ' SC_OneItem
        ' 
        SC_OneItem.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        SC_OneItem.Cursor = Cursors.Default
        SC_OneItem.IsSplitterFixed = True
        SC_OneItem.Location = New Point(0, 0)
        SC_OneItem.Name = "SC_OneItem"
        ' 
        ' SC_OneItem.Panel1
        ' 
        SC_OneItem.Panel1.Controls.Add(P_OneItem_1)
        ' 
        ' SC_OneItem.Panel2
        ' 
        SC_OneItem.Panel2.Controls.Add(P_OneItem_2)
        SC_OneItem.Size = New Size(830, 590)
        SC_OneItem.SplitterDistance = 414
        SC_OneItem.TabIndex = 1
        SC_OneItem.TabStop = False
        ' 
        ' P_OneItem_1
        ' 
        P_OneItem_1.Dock = DockStyle.Fill
        P_OneItem_1.Location = New Point(0, 0)
        P_OneItem_1.Name = "P_OneItem_1"
        P_OneItem_1.Size = New Size(414, 590)
        P_OneItem_1.TabIndex = 7
        ' 
        ' P_OneItem_2
        ' 
        P_OneItem_2.Dock = DockStyle.Fill
        P_OneItem_2.Location = New Point(0, 0)
        P_OneItem_2.Name = "P_OneItem_2"
        P_OneItem_2.Size = New Size(412, 590)
        P_OneItem_2.TabIndex = 8
        ' 
        ' Lbl_Csv_File
        ' 
        Lbl_Csv_File.AutoSize = True
        Lbl_Csv_File.Location = New Point(1, 29)
        Lbl_Csv_File.Name = "Lbl_Csv_File"
        Lbl_Csv_File.Size = New Size(53, 15)
        Lbl_Csv_File.TabIndex = 3
        Lbl_Csv_File.Text = "ファイル："
        ' 
        ' Txt_Csv_File
        ' 
        Txt_Csv_File.AllowDrop = True
        Txt_Csv_File.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Txt_Csv_File.Location = New Point(60, 26)
        Txt_Csv_File.Name = "Txt_Csv_File"
        Txt_Csv_File.ReadOnly = True
        Txt_Csv_File.Size = New Size(944, 23)
        Txt_Csv_File.TabIndex = 4
        ' 
        ' Frm_ViewResult
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1008, 729)
        Controls.Add(Txt_Csv_File)
        Controls.Add(Lbl_Csv_File)
        Controls.Add(SC_All)
        Controls.Add(StatusStrip1)
        Controls.Add(MenuStrip1)
        MainMenuStrip = MenuStrip1
        Name = "Frm_ViewResult"
        ShowIcon = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "調査結果"
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        StatusStrip1.ResumeLayout(False)
        StatusStrip1.PerformLayout()
        SC_All.Panel1.ResumeLayout(False)
        SC_All.Panel1.PerformLayout()
        SC_All.Panel2.ResumeLayout(False)
        CType(SC_All, ComponentModel.ISupportInitialize).EndInit()
        SC_All.ResumeLayout(False)
        P_Page.ResumeLayout(False)
        P_Page.PerformLayout()
        TableLayoutPanel1.ResumeLayout(False)
        P_Value.ResumeLayout(False)
        SC_OneItem.Panel1.ResumeLayout(False)
        SC_OneItem.Panel2.ResumeLayout(False)
        CType(SC_OneItem, ComponentModel.ISupportInitialize).EndInit()
        SC_OneItem.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub

End Class
