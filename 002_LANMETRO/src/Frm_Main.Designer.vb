Partial Class Frm_Main
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Main))
        Me.Btn_Run = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Tab_Main = New System.Windows.Forms.TabControl()
        Me.TabPage_File = New System.Windows.Forms.TabPage()
        Me.Btn_Reference2 = New System.Windows.Forms.Button()
        Me.Txt_File2 = New System.Windows.Forms.TextBox()
        Me.Btn_File2 = New System.Windows.Forms.Button()
        Me.Btn_Reference1 = New System.Windows.Forms.Button()
        Me.Txt_File1 = New System.Windows.Forms.TextBox()
        Me.Btn_File1 = New System.Windows.Forms.Button()
        Me.TabPage_Folder2 = New System.Windows.Forms.TabPage()
        Me.Chk_NotCheckExcelEqualFile = New System.Windows.Forms.CheckBox()
        Me.Chk_SubFolder2 = New System.Windows.Forms.CheckBox()
        Me.Btn_ReferenceFolder2_2 = New System.Windows.Forms.Button()
        Me.Txt_Folder2_2 = New System.Windows.Forms.TextBox()
        Me.Btn_Folder2_2 = New System.Windows.Forms.Button()
        Me.Btn_ReferenceFolder2_1 = New System.Windows.Forms.Button()
        Me.Txt_Folder2_1 = New System.Windows.Forms.TextBox()
        Me.Btn_Folder2_1 = New System.Windows.Forms.Button()
        Me.GB_Result = New System.Windows.Forms.GroupBox()
        Me.Chk_Resutl_TimeFolder = New System.Windows.Forms.CheckBox()
        Me.Btn_ReferenceResult = New System.Windows.Forms.Button()
        Me.Txt_Result = New System.Windows.Forms.TextBox()
        Me.Btn_Result = New System.Windows.Forms.Button()
        Me.Panel_Run = New System.Windows.Forms.Panel()
        Me.PBar_Marquee = New LANMETRO.Zenvavex_ProgressBarMarquee()
        Me.Lbl_PBar2 = New System.Windows.Forms.Label()
        Me.Lbl_Pbar1 = New System.Windows.Forms.Label()
        Me.PBar2 = New System.Windows.Forms.ProgressBar()
        Me.PBar1 = New System.Windows.Forms.ProgressBar()
        Me.Lbl_PBar_Marquee = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Investigation = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Investigation_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Investigation_TwoFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_File = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_File_File1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_File_File1_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_File_File1_Reference = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_File_File2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_File_File2_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_File_File2_Reference = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_TwoFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_TwoFolder_Folder1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_TwoFolder_Folder1_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_TwoFolder_Folder1_Reference = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_TwoFolder_Folder2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_TwoFolder_Folder2_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_TwoFolder_Folder2_Reference = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Research_TwoFolder_SubFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_Result = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Result_Folder = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Result_Folder_Open = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Result_Folder_Reference = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMI_Result_Folder_CreateYMD = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_Run = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_Result_ShowForm = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CustomizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_ZenvaVex = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSMI_Version = New System.Windows.Forms.ToolStripMenuItem()
        Me.Btn_RunOption = New System.Windows.Forms.Button()
        Me.NotCheckExcelEqualFile_ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Tab_Main.SuspendLayout()
        Me.TabPage_File.SuspendLayout()
        Me.TabPage_Folder2.SuspendLayout()
        Me.GB_Result.SuspendLayout()
        Me.Panel_Run.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Run
        '
        Me.Btn_Run.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Run.ImageKey = "StatusRun_16x.png"
        Me.Btn_Run.ImageList = Me.ImageList1
        Me.Btn_Run.Location = New System.Drawing.Point(859, 280)
        Me.Btn_Run.Name = "Btn_Run"
        Me.Btn_Run.Size = New System.Drawing.Size(133, 106)
        Me.Btn_Run.TabIndex = 19
        Me.Btn_Run.Text = "調査実行"
        Me.Btn_Run.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Run.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Btn_Run.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "StatusRun_16x.png")
        Me.ImageList1.Images.SetKeyName(1, "StatusStop_16x.png")
        Me.ImageList1.Images.SetKeyName(2, "Hierarchy_16x.png")
        Me.ImageList1.Images.SetKeyName(3, "Time_16x.png")
        '
        'Tab_Main
        '
        Me.Tab_Main.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tab_Main.Controls.Add(Me.TabPage_File)
        Me.Tab_Main.Controls.Add(Me.TabPage_Folder2)
        Me.Tab_Main.Location = New System.Drawing.Point(12, 37)
        Me.Tab_Main.Name = "Tab_Main"
        Me.Tab_Main.SelectedIndex = 0
        Me.Tab_Main.Size = New System.Drawing.Size(984, 167)
        Me.Tab_Main.TabIndex = 0
        '
        'TabPage_File
        '
        Me.TabPage_File.Controls.Add(Me.Btn_Reference2)
        Me.TabPage_File.Controls.Add(Me.Txt_File2)
        Me.TabPage_File.Controls.Add(Me.Btn_File2)
        Me.TabPage_File.Controls.Add(Me.Btn_Reference1)
        Me.TabPage_File.Controls.Add(Me.Txt_File1)
        Me.TabPage_File.Controls.Add(Me.Btn_File1)
        Me.TabPage_File.Location = New System.Drawing.Point(4, 24)
        Me.TabPage_File.Name = "TabPage_File"
        Me.TabPage_File.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage_File.Size = New System.Drawing.Size(976, 139)
        Me.TabPage_File.TabIndex = 1
        Me.TabPage_File.Text = "ファイル調査"
        Me.TabPage_File.UseVisualStyleBackColor = True
        '
        'Btn_Reference2
        '
        Me.Btn_Reference2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Reference2.Location = New System.Drawing.Point(893, 53)
        Me.Btn_Reference2.Name = "Btn_Reference2"
        Me.Btn_Reference2.Size = New System.Drawing.Size(69, 25)
        Me.Btn_Reference2.TabIndex = 6
        Me.Btn_Reference2.Text = "参照"
        Me.Btn_Reference2.UseVisualStyleBackColor = True
        '
        'Txt_File2
        '
        Me.Txt_File2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_File2.Location = New System.Drawing.Point(105, 53)
        Me.Txt_File2.Name = "Txt_File2"
        Me.Txt_File2.Size = New System.Drawing.Size(780, 23)
        Me.Txt_File2.TabIndex = 5
        '
        'Btn_File2
        '
        Me.Btn_File2.Location = New System.Drawing.Point(14, 51)
        Me.Btn_File2.Name = "Btn_File2"
        Me.Btn_File2.Size = New System.Drawing.Size(85, 25)
        Me.Btn_File2.TabIndex = 4
        Me.Btn_File2.Text = "ファイル②"
        Me.Btn_File2.UseVisualStyleBackColor = True
        '
        'Btn_Reference1
        '
        Me.Btn_Reference1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Reference1.Location = New System.Drawing.Point(893, 12)
        Me.Btn_Reference1.Name = "Btn_Reference1"
        Me.Btn_Reference1.Size = New System.Drawing.Size(69, 25)
        Me.Btn_Reference1.TabIndex = 3
        Me.Btn_Reference1.Text = "参照"
        Me.Btn_Reference1.UseVisualStyleBackColor = True
        '
        'Txt_File1
        '
        Me.Txt_File1.AllowDrop = True
        Me.Txt_File1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_File1.Location = New System.Drawing.Point(105, 14)
        Me.Txt_File1.Name = "Txt_File1"
        Me.Txt_File1.Size = New System.Drawing.Size(780, 23)
        Me.Txt_File1.TabIndex = 2
        '
        'Btn_File1
        '
        Me.Btn_File1.Location = New System.Drawing.Point(14, 14)
        Me.Btn_File1.Name = "Btn_File1"
        Me.Btn_File1.Size = New System.Drawing.Size(85, 25)
        Me.Btn_File1.TabIndex = 1
        Me.Btn_File1.Text = "ファイル①"
        Me.Btn_File1.UseVisualStyleBackColor = True
        '
        'TabPage_Folder2
        '
        Me.TabPage_Folder2.Controls.Add(Me.Chk_NotCheckExcelEqualFile)
        Me.TabPage_Folder2.Controls.Add(Me.Chk_SubFolder2)
        Me.TabPage_Folder2.Controls.Add(Me.Btn_ReferenceFolder2_2)
        Me.TabPage_Folder2.Controls.Add(Me.Txt_Folder2_2)
        Me.TabPage_Folder2.Controls.Add(Me.Btn_Folder2_2)
        Me.TabPage_Folder2.Controls.Add(Me.Btn_ReferenceFolder2_1)
        Me.TabPage_Folder2.Controls.Add(Me.Txt_Folder2_1)
        Me.TabPage_Folder2.Controls.Add(Me.Btn_Folder2_1)
        Me.TabPage_Folder2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage_Folder2.Name = "TabPage_Folder2"
        Me.TabPage_Folder2.Size = New System.Drawing.Size(976, 139)
        Me.TabPage_Folder2.TabIndex = 2
        Me.TabPage_Folder2.Text = "フォルダー調査"
        Me.TabPage_Folder2.UseVisualStyleBackColor = True
        '
        'Chk_NotCheckExcelEqualFile
        '
        Me.Chk_NotCheckExcelEqualFile.Location = New System.Drawing.Point(14, 108)
        Me.Chk_NotCheckExcelEqualFile.Name = "Chk_NotCheckExcelEqualFile"
        Me.Chk_NotCheckExcelEqualFile.Size = New System.Drawing.Size(261, 26)
        Me.Chk_NotCheckExcelEqualFile.TabIndex = 14
        Me.Chk_NotCheckExcelEqualFile.Text = "フルパス(絶対パス)が同じファイルは調査しない。"
        Me.Chk_NotCheckExcelEqualFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Chk_NotCheckExcelEqualFile.UseVisualStyleBackColor = True
        '
        'Chk_SubFolder2
        '
        Me.Chk_SubFolder2.ImageIndex = 2
        Me.Chk_SubFolder2.ImageList = Me.ImageList1
        Me.Chk_SubFolder2.Location = New System.Drawing.Point(14, 76)
        Me.Chk_SubFolder2.Name = "Chk_SubFolder2"
        Me.Chk_SubFolder2.Size = New System.Drawing.Size(177, 26)
        Me.Chk_SubFolder2.TabIndex = 13
        Me.Chk_SubFolder2.Text = "サブ フォルダーも調査する。"
        Me.Chk_SubFolder2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Chk_SubFolder2.UseVisualStyleBackColor = True
        '
        'Btn_ReferenceFolder2_2
        '
        Me.Btn_ReferenceFolder2_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ReferenceFolder2_2.Location = New System.Drawing.Point(893, 45)
        Me.Btn_ReferenceFolder2_2.Name = "Btn_ReferenceFolder2_2"
        Me.Btn_ReferenceFolder2_2.Size = New System.Drawing.Size(69, 25)
        Me.Btn_ReferenceFolder2_2.TabIndex = 12
        Me.Btn_ReferenceFolder2_2.Text = "参照"
        Me.Btn_ReferenceFolder2_2.UseVisualStyleBackColor = True
        '
        'Txt_Folder2_2
        '
        Me.Txt_Folder2_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Folder2_2.Location = New System.Drawing.Point(105, 47)
        Me.Txt_Folder2_2.Name = "Txt_Folder2_2"
        Me.Txt_Folder2_2.Size = New System.Drawing.Size(780, 23)
        Me.Txt_Folder2_2.TabIndex = 11
        '
        'Btn_Folder2_2
        '
        Me.Btn_Folder2_2.Location = New System.Drawing.Point(14, 45)
        Me.Btn_Folder2_2.Name = "Btn_Folder2_2"
        Me.Btn_Folder2_2.Size = New System.Drawing.Size(85, 25)
        Me.Btn_Folder2_2.TabIndex = 10
        Me.Btn_Folder2_2.Text = "フォルダー②"
        Me.Btn_Folder2_2.UseVisualStyleBackColor = True
        '
        'Btn_ReferenceFolder2_1
        '
        Me.Btn_ReferenceFolder2_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ReferenceFolder2_1.Location = New System.Drawing.Point(893, 10)
        Me.Btn_ReferenceFolder2_1.Name = "Btn_ReferenceFolder2_1"
        Me.Btn_ReferenceFolder2_1.Size = New System.Drawing.Size(69, 25)
        Me.Btn_ReferenceFolder2_1.TabIndex = 9
        Me.Btn_ReferenceFolder2_1.Text = "参照"
        Me.Btn_ReferenceFolder2_1.UseVisualStyleBackColor = True
        '
        'Txt_Folder2_1
        '
        Me.Txt_Folder2_1.AllowDrop = True
        Me.Txt_Folder2_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Folder2_1.Location = New System.Drawing.Point(105, 14)
        Me.Txt_Folder2_1.Name = "Txt_Folder2_1"
        Me.Txt_Folder2_1.Size = New System.Drawing.Size(780, 23)
        Me.Txt_Folder2_1.TabIndex = 8
        '
        'Btn_Folder2_1
        '
        Me.Btn_Folder2_1.Location = New System.Drawing.Point(14, 14)
        Me.Btn_Folder2_1.Name = "Btn_Folder2_1"
        Me.Btn_Folder2_1.Size = New System.Drawing.Size(85, 25)
        Me.Btn_Folder2_1.TabIndex = 7
        Me.Btn_Folder2_1.Text = "フォルダー①"
        Me.Btn_Folder2_1.UseVisualStyleBackColor = True
        '
        'GB_Result
        '
        Me.GB_Result.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GB_Result.Controls.Add(Me.Chk_Resutl_TimeFolder)
        Me.GB_Result.Controls.Add(Me.Btn_ReferenceResult)
        Me.GB_Result.Controls.Add(Me.Txt_Result)
        Me.GB_Result.Controls.Add(Me.Btn_Result)
        Me.GB_Result.Location = New System.Drawing.Point(12, 210)
        Me.GB_Result.Name = "GB_Result"
        Me.GB_Result.Size = New System.Drawing.Size(980, 58)
        Me.GB_Result.TabIndex = 14
        Me.GB_Result.TabStop = False
        Me.GB_Result.Text = "調査結果"
        '
        'Chk_Resutl_TimeFolder
        '
        Me.Chk_Resutl_TimeFolder.Enabled = False
        Me.Chk_Resutl_TimeFolder.ImageIndex = 3
        Me.Chk_Resutl_TimeFolder.ImageList = Me.ImageList1
        Me.Chk_Resutl_TimeFolder.Location = New System.Drawing.Point(109, 57)
        Me.Chk_Resutl_TimeFolder.Name = "Chk_Resutl_TimeFolder"
        Me.Chk_Resutl_TimeFolder.Size = New System.Drawing.Size(215, 30)
        Me.Chk_Resutl_TimeFolder.TabIndex = 18
        Me.Chk_Resutl_TimeFolder.Text = "日付時間フォルダーを作成する。"
        Me.Chk_Resutl_TimeFolder.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Chk_Resutl_TimeFolder.UseVisualStyleBackColor = True
        Me.Chk_Resutl_TimeFolder.Visible = False
        '
        'Btn_ReferenceResult
        '
        Me.Btn_ReferenceResult.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_ReferenceResult.Location = New System.Drawing.Point(897, 18)
        Me.Btn_ReferenceResult.Name = "Btn_ReferenceResult"
        Me.Btn_ReferenceResult.Size = New System.Drawing.Size(69, 25)
        Me.Btn_ReferenceResult.TabIndex = 17
        Me.Btn_ReferenceResult.Text = "参照"
        Me.Btn_ReferenceResult.UseVisualStyleBackColor = True
        '
        'Txt_Result
        '
        Me.Txt_Result.AllowDrop = True
        Me.Txt_Result.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Result.Location = New System.Drawing.Point(109, 20)
        Me.Txt_Result.Name = "Txt_Result"
        Me.Txt_Result.Size = New System.Drawing.Size(780, 23)
        Me.Txt_Result.TabIndex = 16
        '
        'Btn_Result
        '
        Me.Btn_Result.Location = New System.Drawing.Point(18, 20)
        Me.Btn_Result.Name = "Btn_Result"
        Me.Btn_Result.Size = New System.Drawing.Size(85, 25)
        Me.Btn_Result.TabIndex = 15
        Me.Btn_Result.Text = "フォルダー"
        Me.Btn_Result.UseVisualStyleBackColor = True
        '
        'Panel_Run
        '
        Me.Panel_Run.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Run.Controls.Add(Me.PBar_Marquee)
        Me.Panel_Run.Controls.Add(Me.Lbl_PBar2)
        Me.Panel_Run.Controls.Add(Me.Lbl_Pbar1)
        Me.Panel_Run.Controls.Add(Me.PBar2)
        Me.Panel_Run.Controls.Add(Me.PBar1)
        Me.Panel_Run.Controls.Add(Me.Lbl_PBar_Marquee)
        Me.Panel_Run.Enabled = False
        Me.Panel_Run.Location = New System.Drawing.Point(12, 280)
        Me.Panel_Run.Name = "Panel_Run"
        Me.Panel_Run.Size = New System.Drawing.Size(841, 106)
        Me.Panel_Run.TabIndex = 0
        Me.Panel_Run.Visible = False
        '
        'PBar_Marquee
        '
        Me.PBar_Marquee.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar_Marquee.Location = New System.Drawing.Point(16, 78)
        Me.PBar_Marquee.Name = "PBar_Marquee"
        Me.PBar_Marquee.Size = New System.Drawing.Size(810, 12)
        Me.PBar_Marquee.TabIndex = 6
        '
        'Lbl_PBar2
        '
        Me.Lbl_PBar2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_PBar2.Location = New System.Drawing.Point(714, 54)
        Me.Lbl_PBar2.Name = "Lbl_PBar2"
        Me.Lbl_PBar2.Size = New System.Drawing.Size(112, 15)
        Me.Lbl_PBar2.TabIndex = 4
        Me.Lbl_PBar2.Text = "Label2"
        Me.Lbl_PBar2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Lbl_Pbar1
        '
        Me.Lbl_Pbar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_Pbar1.Location = New System.Drawing.Point(714, 9)
        Me.Lbl_Pbar1.Name = "Lbl_Pbar1"
        Me.Lbl_Pbar1.Size = New System.Drawing.Size(112, 15)
        Me.Lbl_Pbar1.TabIndex = 3
        Me.Lbl_Pbar1.Text = "Label1"
        Me.Lbl_Pbar1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PBar2
        '
        Me.PBar2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar2.Location = New System.Drawing.Point(16, 78)
        Me.PBar2.Name = "PBar2"
        Me.PBar2.Size = New System.Drawing.Size(810, 12)
        Me.PBar2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBar2.TabIndex = 2
        Me.PBar2.Value = 10
        '
        'PBar1
        '
        Me.PBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar1.Location = New System.Drawing.Point(16, 33)
        Me.PBar1.Name = "PBar1"
        Me.PBar1.Size = New System.Drawing.Size(810, 12)
        Me.PBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.PBar1.TabIndex = 0
        Me.PBar1.Value = 10
        '
        'Lbl_PBar_Marquee
        '
        Me.Lbl_PBar_Marquee.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Lbl_PBar_Marquee.Location = New System.Drawing.Point(714, 54)
        Me.Lbl_PBar_Marquee.Name = "Lbl_PBar_Marquee"
        Me.Lbl_PBar_Marquee.Size = New System.Drawing.Size(112, 15)
        Me.Lbl_PBar_Marquee.TabIndex = 5
        Me.Lbl_PBar_Marquee.Text = "9999999999"
        Me.Lbl_PBar_Marquee.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 399)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1008, 22)
        Me.StatusStrip1.TabIndex = 11
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.AutoToolTip = True
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel1.Text = "ToolStripStatusLabel1"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.ForeColor = System.Drawing.Color.Red
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel2.Text = "ToolStripStatusLabel2"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel3.Text = "ToolStripStatusLabel3"
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.ForeColor = System.Drawing.Color.Red
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel4.Text = "ToolStripStatusLabel4"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(119, 17)
        Me.ToolStripStatusLabel5.Text = "ToolStripStatusLabel5"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 24)
        Me.MenuStrip1.TabIndex = 12
        Me.MenuStrip1.TabStop = True
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Investigation, Me.TSMI_Research_File, Me.TSMI_Research_TwoFolder, Me.ToolStripSeparator3, Me.TSMI_Result, Me.ToolStripSeparator4, Me.TSMI_Run, Me.ToolStripSeparator6, Me.TSMI_Result_ShowForm, Me.toolStripSeparator2, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(67, 20)
        Me.FileToolStripMenuItem.Text = "ファイル(&F)"
        '
        'TSMI_Investigation
        '
        Me.TSMI_Investigation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Investigation_File, Me.TSMI_Investigation_TwoFolder})
        Me.TSMI_Investigation.Name = "TSMI_Investigation"
        Me.TSMI_Investigation.Size = New System.Drawing.Size(192, 22)
        Me.TSMI_Investigation.Text = "調査内容"
        '
        'TSMI_Investigation_File
        '
        Me.TSMI_Investigation_File.Checked = True
        Me.TSMI_Investigation_File.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.TSMI_Investigation_File.Name = "TSMI_Investigation_File"
        Me.TSMI_Investigation_File.Size = New System.Drawing.Size(141, 22)
        Me.TSMI_Investigation_File.Text = "ファイル調査"
        '
        'TSMI_Investigation_TwoFolder
        '
        Me.TSMI_Investigation_TwoFolder.Name = "TSMI_Investigation_TwoFolder"
        Me.TSMI_Investigation_TwoFolder.Size = New System.Drawing.Size(141, 22)
        Me.TSMI_Investigation_TwoFolder.Text = "フォルダー調査"
        '
        'TSMI_Research_File
        '
        Me.TSMI_Research_File.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Research_File_File1, Me.TSMI_Research_File_File2})
        Me.TSMI_Research_File.Name = "TSMI_Research_File"
        Me.TSMI_Research_File.Size = New System.Drawing.Size(192, 22)
        Me.TSMI_Research_File.Text = "ファイル調査"
        '
        'TSMI_Research_File_File1
        '
        Me.TSMI_Research_File_File1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Research_File_File1_Open, Me.TSMI_Research_File_File1_Reference})
        Me.TSMI_Research_File_File1.Name = "TSMI_Research_File_File1"
        Me.TSMI_Research_File_File1.Size = New System.Drawing.Size(120, 22)
        Me.TSMI_Research_File_File1.Text = "ファイル①"
        '
        'TSMI_Research_File_File1_Open
        '
        Me.TSMI_Research_File_File1_Open.Name = "TSMI_Research_File_File1_Open"
        Me.TSMI_Research_File_File1_Open.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Research_File_File1_Open.Text = "開く"
        '
        'TSMI_Research_File_File1_Reference
        '
        Me.TSMI_Research_File_File1_Reference.Name = "TSMI_Research_File_File1_Reference"
        Me.TSMI_Research_File_File1_Reference.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Research_File_File1_Reference.Text = "参照"
        '
        'TSMI_Research_File_File2
        '
        Me.TSMI_Research_File_File2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Research_File_File2_Open, Me.TSMI_Research_File_File2_Reference})
        Me.TSMI_Research_File_File2.Name = "TSMI_Research_File_File2"
        Me.TSMI_Research_File_File2.Size = New System.Drawing.Size(120, 22)
        Me.TSMI_Research_File_File2.Text = "ファイル②"
        '
        'TSMI_Research_File_File2_Open
        '
        Me.TSMI_Research_File_File2_Open.Name = "TSMI_Research_File_File2_Open"
        Me.TSMI_Research_File_File2_Open.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Research_File_File2_Open.Text = "開く"
        '
        'TSMI_Research_File_File2_Reference
        '
        Me.TSMI_Research_File_File2_Reference.Name = "TSMI_Research_File_File2_Reference"
        Me.TSMI_Research_File_File2_Reference.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Research_File_File2_Reference.Text = "参照"
        '
        'TSMI_Research_TwoFolder
        '
        Me.TSMI_Research_TwoFolder.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Research_TwoFolder_Folder1, Me.TSMI_Research_TwoFolder_Folder2, Me.TSMI_Research_TwoFolder_SubFolder, Me.NotCheckExcelEqualFile_ToolStripMenuItem})
        Me.TSMI_Research_TwoFolder.Name = "TSMI_Research_TwoFolder"
        Me.TSMI_Research_TwoFolder.Size = New System.Drawing.Size(192, 22)
        Me.TSMI_Research_TwoFolder.Text = "フォルダー調査"
        '
        'TSMI_Research_TwoFolder_Folder1
        '
        Me.TSMI_Research_TwoFolder_Folder1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Research_TwoFolder_Folder1_Open, Me.TSMI_Research_TwoFolder_Folder1_Reference})
        Me.TSMI_Research_TwoFolder_Folder1.Name = "TSMI_Research_TwoFolder_Folder1"
        Me.TSMI_Research_TwoFolder_Folder1.Size = New System.Drawing.Size(297, 22)
        Me.TSMI_Research_TwoFolder_Folder1.Text = "フォルダー①"
        '
        'TSMI_Research_TwoFolder_Folder1_Open
        '
        Me.TSMI_Research_TwoFolder_Folder1_Open.Name = "TSMI_Research_TwoFolder_Folder1_Open"
        Me.TSMI_Research_TwoFolder_Folder1_Open.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Research_TwoFolder_Folder1_Open.Text = "開く"
        '
        'TSMI_Research_TwoFolder_Folder1_Reference
        '
        Me.TSMI_Research_TwoFolder_Folder1_Reference.Name = "TSMI_Research_TwoFolder_Folder1_Reference"
        Me.TSMI_Research_TwoFolder_Folder1_Reference.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Research_TwoFolder_Folder1_Reference.Text = "参照"
        '
        'TSMI_Research_TwoFolder_Folder2
        '
        Me.TSMI_Research_TwoFolder_Folder2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Research_TwoFolder_Folder2_Open, Me.TSMI_Research_TwoFolder_Folder2_Reference})
        Me.TSMI_Research_TwoFolder_Folder2.Name = "TSMI_Research_TwoFolder_Folder2"
        Me.TSMI_Research_TwoFolder_Folder2.Size = New System.Drawing.Size(297, 22)
        Me.TSMI_Research_TwoFolder_Folder2.Text = "フォルダー②"
        '
        'TSMI_Research_TwoFolder_Folder2_Open
        '
        Me.TSMI_Research_TwoFolder_Folder2_Open.Name = "TSMI_Research_TwoFolder_Folder2_Open"
        Me.TSMI_Research_TwoFolder_Folder2_Open.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Research_TwoFolder_Folder2_Open.Text = "開く"
        '
        'TSMI_Research_TwoFolder_Folder2_Reference
        '
        Me.TSMI_Research_TwoFolder_Folder2_Reference.Name = "TSMI_Research_TwoFolder_Folder2_Reference"
        Me.TSMI_Research_TwoFolder_Folder2_Reference.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Research_TwoFolder_Folder2_Reference.Text = "参照"
        '
        'TSMI_Research_TwoFolder_SubFolder
        '
        Me.TSMI_Research_TwoFolder_SubFolder.CheckOnClick = True
        Me.TSMI_Research_TwoFolder_SubFolder.Name = "TSMI_Research_TwoFolder_SubFolder"
        Me.TSMI_Research_TwoFolder_SubFolder.Size = New System.Drawing.Size(297, 22)
        Me.TSMI_Research_TwoFolder_SubFolder.Text = "サブ フォルダーも調査する。"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(189, 6)
        '
        'TSMI_Result
        '
        Me.TSMI_Result.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Result_Folder, Me.TSMI_Result_Folder_CreateYMD})
        Me.TSMI_Result.Name = "TSMI_Result"
        Me.TSMI_Result.Size = New System.Drawing.Size(192, 22)
        Me.TSMI_Result.Text = "調査結果"
        '
        'TSMI_Result_Folder
        '
        Me.TSMI_Result_Folder.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSMI_Result_Folder_Open, Me.TSMI_Result_Folder_Reference})
        Me.TSMI_Result_Folder.Name = "TSMI_Result_Folder"
        Me.TSMI_Result_Folder.Size = New System.Drawing.Size(225, 22)
        Me.TSMI_Result_Folder.Text = "フォルダー"
        '
        'TSMI_Result_Folder_Open
        '
        Me.TSMI_Result_Folder_Open.Name = "TSMI_Result_Folder_Open"
        Me.TSMI_Result_Folder_Open.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Result_Folder_Open.Text = "開く"
        '
        'TSMI_Result_Folder_Reference
        '
        Me.TSMI_Result_Folder_Reference.Name = "TSMI_Result_Folder_Reference"
        Me.TSMI_Result_Folder_Reference.Size = New System.Drawing.Size(98, 22)
        Me.TSMI_Result_Folder_Reference.Text = "参照"
        '
        'TSMI_Result_Folder_CreateYMD
        '
        Me.TSMI_Result_Folder_CreateYMD.Enabled = False
        Me.TSMI_Result_Folder_CreateYMD.Name = "TSMI_Result_Folder_CreateYMD"
        Me.TSMI_Result_Folder_CreateYMD.Size = New System.Drawing.Size(225, 22)
        Me.TSMI_Result_Folder_CreateYMD.Text = "日付時間フォルダーを作成する。"
        Me.TSMI_Result_Folder_CreateYMD.Visible = False
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(189, 6)
        '
        'TSMI_Run
        '
        Me.TSMI_Run.Image = My.Resources.Resources.StatusRun_16x
        Me.TSMI_Run.Name = "TSMI_Run"
        Me.TSMI_Run.Size = New System.Drawing.Size(192, 22)
        Me.TSMI_Run.Text = "調査実行(&R)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(189, 6)
        '
        'TSMI_Result_ShowForm
        '
        Me.TSMI_Result_ShowForm.Name = "TSMI_Result_ShowForm"
        Me.TSMI_Result_ShowForm.Size = New System.Drawing.Size(192, 22)
        Me.TSMI_Result_ShowForm.Text = "調査結果を開く"
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        Me.toolStripSeparator2.Size = New System.Drawing.Size(189, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = My.Resources.Resources.Close_16x
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(192, 22)
        Me.ExitToolStripMenuItem.Text = "アプリケーションの終了(&X)"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CustomizeToolStripMenuItem, Me.OptionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(60, 20)
        Me.ToolsToolStripMenuItem.Text = "ツール(&T)"
        '
        'CustomizeToolStripMenuItem
        '
        Me.CustomizeToolStripMenuItem.Name = "CustomizeToolStripMenuItem"
        Me.CustomizeToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.CustomizeToolStripMenuItem.Text = "&Customize"
        Me.CustomizeToolStripMenuItem.Visible = False
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.OptionsToolStripMenuItem.Text = "オプション(&O)"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolStripSeparator5, Me.TSMI_Help, Me.ToolStripSeparator1, Me.TSMI_ZenvaVex, Me.ToolStripSeparator7, Me.TSMI_Version})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.HelpToolStripMenuItem.Text = "ヘルプ(&H)"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(238, 6)
        '
        'TSMI_Help
        '
        Me.TSMI_Help.Image = My.Resources.Resources.HelpApplication_16x
        Me.TSMI_Help.Name = "TSMI_Help"
        Me.TSMI_Help.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F1), System.Windows.Forms.Keys)
        Me.TSMI_Help.Size = New System.Drawing.Size(241, 22)
        Me.TSMI_Help.Text = "ヘルプ"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(238, 6)
        '
        'TSMI_ZenvaVex
        '
        Me.TSMI_ZenvaVex.Image = My.Resources.Resources.OpenWeb_16x
        Me.TSMI_ZenvaVex.Name = "TSMI_ZenvaVex"
        Me.TSMI_ZenvaVex.Size = New System.Drawing.Size(241, 22)
        Me.TSMI_ZenvaVex.Text = "サンプル工房のホームページ(&N)"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(238, 6)
        '
        'TSMI_Version
        '
        Me.TSMI_Version.Name = "TSMI_Version"
        Me.TSMI_Version.Size = New System.Drawing.Size(241, 22)
        Me.TSMI_Version.Text = "バージョン情報(&A)..."
        '
        'Btn_RunOption
        '
        Me.Btn_RunOption.Enabled = False
        Me.Btn_RunOption.Location = New System.Drawing.Point(998, 247)
        Me.Btn_RunOption.Name = "Btn_RunOption"
        Me.Btn_RunOption.Size = New System.Drawing.Size(133, 23)
        Me.Btn_RunOption.TabIndex = 20
        Me.Btn_RunOption.Text = "実行内容オプション"
        Me.Btn_RunOption.UseVisualStyleBackColor = True
        Me.Btn_RunOption.Visible = False
        '
        'NotCheckExcelEqualFile_ToolStripMenuItem
        '
        Me.NotCheckExcelEqualFile_ToolStripMenuItem.CheckOnClick = True
        Me.NotCheckExcelEqualFile_ToolStripMenuItem.Name = "NotCheckExcelEqualFile_ToolStripMenuItem"
        Me.NotCheckExcelEqualFile_ToolStripMenuItem.Size = New System.Drawing.Size(297, 22)
        Me.NotCheckExcelEqualFile_ToolStripMenuItem.Text = "フルパス(絶対パス)が同じファイルは調査しない。"
        '
        'Frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 421)
        Me.Controls.Add(Me.Btn_RunOption)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.Panel_Run)
        Me.Controls.Add(Me.GB_Result)
        Me.Controls.Add(Me.Tab_Main)
        Me.Controls.Add(Me.Btn_Run)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Frm_Main"
        Me.Text = CstPrv_MyPgTitle
        Me.Tab_Main.ResumeLayout(False)
        Me.TabPage_File.ResumeLayout(False)
        Me.TabPage_File.PerformLayout()
        Me.TabPage_Folder2.ResumeLayout(False)
        Me.TabPage_Folder2.PerformLayout()
        Me.GB_Result.ResumeLayout(False)
        Me.GB_Result.PerformLayout()
        Me.Panel_Run.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
