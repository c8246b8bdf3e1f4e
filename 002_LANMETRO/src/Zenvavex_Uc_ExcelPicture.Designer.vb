<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Zenvavex_Uc_ExcelPicture
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PB_Item = New System.Windows.Forms.PictureBox()
        Me.P_Item = New System.Windows.Forms.Panel()
        Me.Btn_Item_Hidden = New System.Windows.Forms.Button()
        Me.Txt_Item_Excel_Size = New System.Windows.Forms.TextBox()
        Me.Lbl_Item_Excel_Size = New System.Windows.Forms.Label()
        Me.Txt_Item_Excel_Picture = New System.Windows.Forms.TextBox()
        Me.Lbl_Item_Excel_Picture = New System.Windows.Forms.Label()
        Me.Txt_Item_Excel_Sheet = New System.Windows.Forms.TextBox()
        Me.Txt_Item_Excel_File = New System.Windows.Forms.TextBox()
        Me.Txt_Item_Excel_Folder = New System.Windows.Forms.TextBox()
        Me.Btn_Item_Excel_Open = New System.Windows.Forms.Button()
        Me.Lbl_Item_Excel_Sheet = New System.Windows.Forms.Label()
        Me.Lbl_Item_Excel_File = New System.Windows.Forms.Label()
        Me.Lbl_Item_Excel_Folder = New System.Windows.Forms.Label()
        Me.Lbl_Item_Excel = New System.Windows.Forms.Label()
        CType(Me.PB_Item, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.P_Item.SuspendLayout()
        Me.SuspendLayout()
        '
        'PB_Item
        '
        Me.PB_Item.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PB_Item.BackColor = System.Drawing.SystemColors.Control
        Me.PB_Item.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PB_Item.Location = New System.Drawing.Point(3, 3)
        Me.PB_Item.Name = "PB_Item"
        Me.PB_Item.Size = New System.Drawing.Size(304, 125)
        Me.PB_Item.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PB_Item.TabIndex = 1
        Me.PB_Item.TabStop = False
        '
        'P_Item
        '
        Me.P_Item.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.P_Item.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P_Item.Controls.Add(Me.Btn_Item_Hidden)
        Me.P_Item.Controls.Add(Me.Txt_Item_Excel_Size)
        Me.P_Item.Controls.Add(Me.Lbl_Item_Excel_Size)
        Me.P_Item.Controls.Add(Me.Txt_Item_Excel_Picture)
        Me.P_Item.Controls.Add(Me.Lbl_Item_Excel_Picture)
        Me.P_Item.Controls.Add(Me.Txt_Item_Excel_Sheet)
        Me.P_Item.Controls.Add(Me.Txt_Item_Excel_File)
        Me.P_Item.Controls.Add(Me.Txt_Item_Excel_Folder)
        Me.P_Item.Controls.Add(Me.Btn_Item_Excel_Open)
        Me.P_Item.Controls.Add(Me.Lbl_Item_Excel_Sheet)
        Me.P_Item.Controls.Add(Me.Lbl_Item_Excel_File)
        Me.P_Item.Controls.Add(Me.Lbl_Item_Excel_Folder)
        Me.P_Item.Controls.Add(Me.Lbl_Item_Excel)
        Me.P_Item.Location = New System.Drawing.Point(3, 134)
        Me.P_Item.Name = "P_Item"
        Me.P_Item.Size = New System.Drawing.Size(304, 180)
        Me.P_Item.TabIndex = 2
        '
        'Btn_Item_Hidden
        '
        Me.Btn_Item_Hidden.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Item_Hidden.Image = Global.LANMETRO.My.Resources.Resources.Close_16x
        Me.Btn_Item_Hidden.Location = New System.Drawing.Point(190, 142)
        Me.Btn_Item_Hidden.Name = "Btn_Item_Hidden"
        Me.Btn_Item_Hidden.Size = New System.Drawing.Size(109, 30)
        Me.Btn_Item_Hidden.TabIndex = 12
        Me.Btn_Item_Hidden.Text = "画像を除外する"
        Me.Btn_Item_Hidden.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Item_Hidden.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Btn_Item_Hidden.UseVisualStyleBackColor = True
        '
        'Txt_Item_Excel_Size
        '
        Me.Txt_Item_Excel_Size.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Item_Excel_Size.Location = New System.Drawing.Point(95, 115)
        Me.Txt_Item_Excel_Size.Name = "Txt_Item_Excel_Size"
        Me.Txt_Item_Excel_Size.ReadOnly = True
        Me.Txt_Item_Excel_Size.Size = New System.Drawing.Size(204, 23)
        Me.Txt_Item_Excel_Size.TabIndex = 10
        '
        'Lbl_Item_Excel_Size
        '
        Me.Lbl_Item_Excel_Size.AutoSize = True
        Me.Lbl_Item_Excel_Size.Location = New System.Drawing.Point(15, 118)
        Me.Lbl_Item_Excel_Size.Name = "Lbl_Item_Excel_Size"
        Me.Lbl_Item_Excel_Size.Size = New System.Drawing.Size(47, 15)
        Me.Lbl_Item_Excel_Size.TabIndex = 9
        Me.Lbl_Item_Excel_Size.Text = "サイズ："
        '
        'Txt_Item_Excel_Picture
        '
        Me.Txt_Item_Excel_Picture.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Item_Excel_Picture.Location = New System.Drawing.Point(95, 91)
        Me.Txt_Item_Excel_Picture.Name = "Txt_Item_Excel_Picture"
        Me.Txt_Item_Excel_Picture.ReadOnly = True
        Me.Txt_Item_Excel_Picture.Size = New System.Drawing.Size(204, 23)
        Me.Txt_Item_Excel_Picture.TabIndex = 8
        '
        'Lbl_Item_Excel_Picture
        '
        Me.Lbl_Item_Excel_Picture.AutoSize = True
        Me.Lbl_Item_Excel_Picture.Location = New System.Drawing.Point(15, 94)
        Me.Lbl_Item_Excel_Picture.Name = "Lbl_Item_Excel_Picture"
        Me.Lbl_Item_Excel_Picture.Size = New System.Drawing.Size(55, 15)
        Me.Lbl_Item_Excel_Picture.TabIndex = 7
        Me.Lbl_Item_Excel_Picture.Text = "画像名："
        '
        'Txt_Item_Excel_Sheet
        '
        Me.Txt_Item_Excel_Sheet.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Item_Excel_Sheet.Location = New System.Drawing.Point(95, 66)
        Me.Txt_Item_Excel_Sheet.Name = "Txt_Item_Excel_Sheet"
        Me.Txt_Item_Excel_Sheet.ReadOnly = True
        Me.Txt_Item_Excel_Sheet.Size = New System.Drawing.Size(204, 23)
        Me.Txt_Item_Excel_Sheet.TabIndex = 6
        '
        'Txt_Item_Excel_File
        '
        Me.Txt_Item_Excel_File.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Item_Excel_File.Location = New System.Drawing.Point(95, 42)
        Me.Txt_Item_Excel_File.Name = "Txt_Item_Excel_File"
        Me.Txt_Item_Excel_File.ReadOnly = True
        Me.Txt_Item_Excel_File.Size = New System.Drawing.Size(204, 23)
        Me.Txt_Item_Excel_File.TabIndex = 4
        '
        'Txt_Item_Excel_Folder
        '
        Me.Txt_Item_Excel_Folder.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Txt_Item_Excel_Folder.Location = New System.Drawing.Point(95, 18)
        Me.Txt_Item_Excel_Folder.Name = "Txt_Item_Excel_Folder"
        Me.Txt_Item_Excel_Folder.ReadOnly = True
        Me.Txt_Item_Excel_Folder.Size = New System.Drawing.Size(204, 23)
        Me.Txt_Item_Excel_Folder.TabIndex = 2
        '
        'Btn_Item_Excel_Open
        '
        Me.Btn_Item_Excel_Open.AccessibleDescription = ""
        Me.Btn_Item_Excel_Open.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Btn_Item_Excel_Open.Image = Global.LANMETRO.My.Resources.Resources.ExcelWorksheetView_16x
        Me.Btn_Item_Excel_Open.Location = New System.Drawing.Point(95, 142)
        Me.Btn_Item_Excel_Open.Name = "Btn_Item_Excel_Open"
        Me.Btn_Item_Excel_Open.Size = New System.Drawing.Size(89, 30)
        Me.Btn_Item_Excel_Open.TabIndex = 11
        Me.Btn_Item_Excel_Open.Text = "開く"
        Me.Btn_Item_Excel_Open.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Item_Excel_Open.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Btn_Item_Excel_Open.UseVisualStyleBackColor = True
        '
        'Lbl_Item_Excel_Sheet
        '
        Me.Lbl_Item_Excel_Sheet.AutoSize = True
        Me.Lbl_Item_Excel_Sheet.Location = New System.Drawing.Point(15, 69)
        Me.Lbl_Item_Excel_Sheet.Name = "Lbl_Item_Excel_Sheet"
        Me.Lbl_Item_Excel_Sheet.Size = New System.Drawing.Size(57, 15)
        Me.Lbl_Item_Excel_Sheet.TabIndex = 5
        Me.Lbl_Item_Excel_Sheet.Text = "シート名："
        '
        'Lbl_Item_Excel_File
        '
        Me.Lbl_Item_Excel_File.AutoSize = True
        Me.Lbl_Item_Excel_File.Location = New System.Drawing.Point(15, 45)
        Me.Lbl_Item_Excel_File.Name = "Lbl_Item_Excel_File"
        Me.Lbl_Item_Excel_File.Size = New System.Drawing.Size(65, 15)
        Me.Lbl_Item_Excel_File.TabIndex = 3
        Me.Lbl_Item_Excel_File.Text = "ファイル名："
        '
        'Lbl_Item_Excel_Folder
        '
        Me.Lbl_Item_Excel_Folder.AutoSize = True
        Me.Lbl_Item_Excel_Folder.Location = New System.Drawing.Point(15, 21)
        Me.Lbl_Item_Excel_Folder.Name = "Lbl_Item_Excel_Folder"
        Me.Lbl_Item_Excel_Folder.Size = New System.Drawing.Size(74, 15)
        Me.Lbl_Item_Excel_Folder.TabIndex = 1
        Me.Lbl_Item_Excel_Folder.Text = "フォルダー名："
        '
        'Lbl_Item_Excel
        '
        Me.Lbl_Item_Excel.AutoSize = True
        Me.Lbl_Item_Excel.Location = New System.Drawing.Point(3, 0)
        Me.Lbl_Item_Excel.Name = "Lbl_Item_Excel"
        Me.Lbl_Item_Excel.Size = New System.Drawing.Size(34, 15)
        Me.Lbl_Item_Excel.TabIndex = 0
        Me.Lbl_Item_Excel.Text = "Excel"
        '
        'Zenvavex_Uc_ExcelPicture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.P_Item)
        Me.Controls.Add(Me.PB_Item)
        Me.Name = "Zenvavex_Uc_ExcelPicture"
        Me.Size = New System.Drawing.Size(310, 317)
        CType(Me.PB_Item, System.ComponentModel.ISupportInitialize).EndInit()
        Me.P_Item.ResumeLayout(False)
        Me.P_Item.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PB_Item As PictureBox
    Friend WithEvents P_Item As Panel
    Friend WithEvents Txt_Item_Excel_Sheet As TextBox
    Friend WithEvents Txt_Item_Excel_File As TextBox
    Friend WithEvents Txt_Item_Excel_Folder As TextBox
    Friend WithEvents Btn_Item_Excel_Open As Button
    Friend WithEvents Lbl_Item_Excel_Sheet As Label
    Friend WithEvents Lbl_Item_Excel_File As Label
    Friend WithEvents Lbl_Item_Excel_Folder As Label
    Friend WithEvents Lbl_Item_Excel As Label
    Friend WithEvents Txt_Item_Excel_Picture As TextBox
    Friend WithEvents Lbl_Item_Excel_Picture As Label
    Friend WithEvents Txt_Item_Excel_Size As TextBox
    Friend WithEvents Lbl_Item_Excel_Size As Label
    Friend WithEvents Btn_Item_Hidden As Button
End Class
