<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SFrm_RegKeyInput
    Inherits System.Windows.Forms.Form

    'フォームでオーバーライドされた Dispose メソッドは、コンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frm0 = New System.Windows.Forms.GroupBox()
        Me.Lbl_SampleCancel = New System.Windows.Forms.Label()
        Me.Cmb_Select = New System.Windows.Forms.ComboBox()
        Me.Lbl_Select = New System.Windows.Forms.Label()
        Me.Chk_LicenseFile = New System.Windows.Forms.CheckBox()
        Me.Btn_File = New System.Windows.Forms.Button()
        Me.Txt_LicenseFile = New System.Windows.Forms.TextBox()
        Me.Lbl_Link1 = New System.Windows.Forms.LinkLabel()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me._Command1_0 = New System.Windows.Forms.Button()
        Me._Command1_1 = New System.Windows.Forms.Button()
        Me._Lbl_URL_2 = New System.Windows.Forms.Label()
        Me._Lbl_URL_0 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frm1 = New System.Windows.Forms.GroupBox()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me._Command3_1 = New System.Windows.Forms.Button()
        Me._Command3_0 = New System.Windows.Forms.Button()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.Txt2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Lbl_MyComputer = New System.Windows.Forms.Label()
        Me.Lbl_CP = New System.Windows.Forms.Label()
        Me._Label3_2 = New System.Windows.Forms.Label()
        Me._Label3_1 = New System.Windows.Forms.Label()
        Me._Label3_0 = New System.Windows.Forms.Label()
        Me.Frm0.SuspendLayout()
        Me.Frm1.SuspendLayout()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frm0
        '
        Me.Frm0.BackColor = System.Drawing.SystemColors.Control
        Me.Frm0.Controls.Add(Me.Lbl_SampleCancel)
        Me.Frm0.Controls.Add(Me.Cmb_Select)
        Me.Frm0.Controls.Add(Me.Lbl_Select)
        Me.Frm0.Controls.Add(Me.Chk_LicenseFile)
        Me.Frm0.Controls.Add(Me.Btn_File)
        Me.Frm0.Controls.Add(Me.Txt_LicenseFile)
        Me.Frm0.Controls.Add(Me.Lbl_Link1)
        Me.Frm0.Controls.Add(Me.Text1)
        Me.Frm0.Controls.Add(Me._Command1_0)
        Me.Frm0.Controls.Add(Me._Command1_1)
        Me.Frm0.Controls.Add(Me._Lbl_URL_2)
        Me.Frm0.Controls.Add(Me._Lbl_URL_0)
        Me.Frm0.Controls.Add(Me.Label2)
        Me.Frm0.Controls.Add(Me.Label1)
        Me.Frm0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frm0.Location = New System.Drawing.Point(8, 7)
        Me.Frm0.Name = "Frm0"
        Me.Frm0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frm0.Size = New System.Drawing.Size(539, 167)
        Me.Frm0.TabIndex = 16
        Me.Frm0.TabStop = False
        '
        'Lbl_SampleCancel
        '
        Me.Lbl_SampleCancel.AutoSize = True
        Me.Lbl_SampleCancel.Location = New System.Drawing.Point(20, 135)
        Me.Lbl_SampleCancel.Name = "Lbl_SampleCancel"
        Me.Lbl_SampleCancel.Size = New System.Drawing.Size(340, 15)
        Me.Lbl_SampleCancel.TabIndex = 26
        Me.Lbl_SampleCancel.Text = "試用するときは下で種類を選んで＜試用する＞ボタンを押してください。"
        Me.Lbl_SampleCancel.Visible = False
        '
        'Cmb_Select
        '
        Me.Cmb_Select.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Select.FormattingEnabled = True
        Me.Cmb_Select.Location = New System.Drawing.Point(120, 157)
        Me.Cmb_Select.Name = "Cmb_Select"
        Me.Cmb_Select.Size = New System.Drawing.Size(399, 23)
        Me.Cmb_Select.TabIndex = 28
        '
        'Lbl_Select
        '
        Me.Lbl_Select.AutoSize = True
        Me.Lbl_Select.Location = New System.Drawing.Point(20, 160)
        Me.Lbl_Select.Name = "Lbl_Select"
        Me.Lbl_Select.Size = New System.Drawing.Size(86, 15)
        Me.Lbl_Select.TabIndex = 27
        Me.Lbl_Select.Text = "試用する種類："
        '
        'Chk_LicenseFile
        '
        Me.Chk_LicenseFile.AutoSize = True
        Me.Chk_LicenseFile.Location = New System.Drawing.Point(22, 138)
        Me.Chk_LicenseFile.Name = "Chk_LicenseFile"
        Me.Chk_LicenseFile.Size = New System.Drawing.Size(119, 19)
        Me.Chk_LicenseFile.TabIndex = 25
        Me.Chk_LicenseFile.Text = "ライセンスファイル(&F)"
        Me.Chk_LicenseFile.UseVisualStyleBackColor = True
        '
        'Btn_File
        '
        Me.Btn_File.Enabled = False
        Me.Btn_File.Location = New System.Drawing.Point(451, 135)
        Me.Btn_File.Name = "Btn_File"
        Me.Btn_File.Size = New System.Drawing.Size(42, 23)
        Me.Btn_File.TabIndex = 24
        Me.Btn_File.Text = "参照"
        Me.Btn_File.UseVisualStyleBackColor = True
        '
        'Txt_LicenseFile
        '
        Me.Txt_LicenseFile.AcceptsReturn = True
        Me.Txt_LicenseFile.BackColor = System.Drawing.SystemColors.Window
        Me.Txt_LicenseFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Txt_LicenseFile.Enabled = False
        Me.Txt_LicenseFile.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Txt_LicenseFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Txt_LicenseFile.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Txt_LicenseFile.Location = New System.Drawing.Point(146, 135)
        Me.Txt_LicenseFile.MaxLength = 0
        Me.Txt_LicenseFile.Name = "Txt_LicenseFile"
        Me.Txt_LicenseFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txt_LicenseFile.Size = New System.Drawing.Size(299, 22)
        Me.Txt_LicenseFile.TabIndex = 23
        '
        'Lbl_Link1
        '
        Me.Lbl_Link1.AutoSize = True
        Me.Lbl_Link1.Location = New System.Drawing.Point(56, 88)
        Me.Lbl_Link1.Name = "Lbl_Link1"
        Me.Lbl_Link1.Size = New System.Drawing.Size(63, 15)
        Me.Lbl_Link1.TabIndex = 21
        Me.Lbl_Link1.TabStop = True
        Me.Lbl_Link1.Text = "LinkLabel1"
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.Text1.Location = New System.Drawing.Point(120, 107)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(399, 22)
        Me.Text1.TabIndex = 0
        '
        '_Command1_0
        '
        Me._Command1_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Command1_0.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_0.Location = New System.Drawing.Point(311, 84)
        Me._Command1_0.Name = "_Command1_0"
        Me._Command1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_0.Size = New System.Drawing.Size(101, 23)
        Me._Command1_0.TabIndex = 3
        Me._Command1_0.Text = "次へ(&N) >>"
        Me._Command1_0.UseVisualStyleBackColor = False
        '
        '_Command1_1
        '
        Me._Command1_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Command1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command1_1.Location = New System.Drawing.Point(203, 84)
        Me._Command1_1.Name = "_Command1_1"
        Me._Command1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command1_1.Size = New System.Drawing.Size(101, 23)
        Me._Command1_1.TabIndex = 2
        Me._Command1_1.Text = "キャンセル(&R)"
        Me._Command1_1.UseVisualStyleBackColor = False
        '
        '_Lbl_URL_2
        '
        Me._Lbl_URL_2.AutoSize = True
        Me._Lbl_URL_2.BackColor = System.Drawing.SystemColors.Control
        Me._Lbl_URL_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Lbl_URL_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Lbl_URL_2.Location = New System.Drawing.Point(288, 88)
        Me._Lbl_URL_2.Name = "_Lbl_URL_2"
        Me._Lbl_URL_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Lbl_URL_2.Size = New System.Drawing.Size(41, 15)
        Me._Lbl_URL_2.TabIndex = 20
        Me._Lbl_URL_2.Text = "Label5"
        '
        '_Lbl_URL_0
        '
        Me._Lbl_URL_0.AutoSize = True
        Me._Lbl_URL_0.BackColor = System.Drawing.SystemColors.Control
        Me._Lbl_URL_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Lbl_URL_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Lbl_URL_0.Location = New System.Drawing.Point(12, 129)
        Me._Lbl_URL_0.Name = "_Lbl_URL_0"
        Me._Lbl_URL_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Lbl_URL_0.Size = New System.Drawing.Size(41, 15)
        Me._Lbl_URL_0.TabIndex = 18
        Me._Lbl_URL_0.Text = "Label5"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(20, 111)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(89, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "レジストリキー(&R)"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(20, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(473, 66)
        Me.Label1.TabIndex = 17
        '
        'Frm1
        '
        Me.Frm1.BackColor = System.Drawing.SystemColors.Control
        Me.Frm1.Controls.Add(Me.Text2)
        Me.Frm1.Controls.Add(Me._Command3_1)
        Me.Frm1.Controls.Add(Me._Command3_0)
        Me.Frm1.Controls.Add(Me.Pic1)
        Me.Frm1.Controls.Add(Me.Txt2)
        Me.Frm1.Controls.Add(Me.Label4)
        Me.Frm1.Controls.Add(Me.Lbl_MyComputer)
        Me.Frm1.Controls.Add(Me.Lbl_CP)
        Me.Frm1.Controls.Add(Me._Label3_2)
        Me.Frm1.Controls.Add(Me._Label3_1)
        Me.Frm1.Controls.Add(Me._Label3_0)
        Me.Frm1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frm1.Location = New System.Drawing.Point(8, 4)
        Me.Frm1.Name = "Frm1"
        Me.Frm1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frm1.Size = New System.Drawing.Size(539, 374)
        Me.Frm1.TabIndex = 11
        Me.Frm1.TabStop = False
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.SystemColors.Window
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text2.Location = New System.Drawing.Point(104, 310)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(424, 22)
        Me.Text2.TabIndex = 8
        '
        '_Command3_1
        '
        Me._Command3_1.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command3_1.Location = New System.Drawing.Point(319, 345)
        Me._Command3_1.Name = "_Command3_1"
        Me._Command3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command3_1.Size = New System.Drawing.Size(101, 23)
        Me._Command3_1.TabIndex = 9
        Me._Command3_1.Text = "キャンセル(&R)"
        Me._Command3_1.UseVisualStyleBackColor = False
        '
        '_Command3_0
        '
        Me._Command3_0.BackColor = System.Drawing.SystemColors.Control
        Me._Command3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Command3_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Command3_0.Location = New System.Drawing.Point(427, 345)
        Me._Command3_0.Name = "_Command3_0"
        Me._Command3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Command3_0.Size = New System.Drawing.Size(101, 23)
        Me._Command3_0.TabIndex = 10
        Me._Command3_0.Text = "登録(&W)"
        Me._Command3_0.UseVisualStyleBackColor = False
        '
        'Pic1
        '
        Me.Pic1.BackColor = System.Drawing.Color.White
        Me.Pic1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pic1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Pic1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Pic1.Location = New System.Drawing.Point(12, 144)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Pic1.Size = New System.Drawing.Size(516, 160)
        Me.Pic1.TabIndex = 6
        Me.Pic1.TabStop = False
        '
        'Txt2
        '
        Me.Txt2.AcceptsReturn = True
        Me.Txt2.BackColor = System.Drawing.SystemColors.Window
        Me.Txt2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Txt2.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Me.Txt2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Txt2.Location = New System.Drawing.Point(12, 111)
        Me.Txt2.MaxLength = 0
        Me.Txt2.Name = "Txt2"
        Me.Txt2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Txt2.Size = New System.Drawing.Size(516, 22)
        Me.Txt2.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(16, 314)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(70, 15)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "登録コード(&C)"
        '
        'Lbl_MyComputer
        '
        Me.Lbl_MyComputer.BackColor = System.Drawing.SystemColors.Control
        Me.Lbl_MyComputer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbl_MyComputer.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl_MyComputer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Lbl_MyComputer.Location = New System.Drawing.Point(12, 74)
        Me.Lbl_MyComputer.Name = "Lbl_MyComputer"
        Me.Lbl_MyComputer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl_MyComputer.Size = New System.Drawing.Size(516, 16)
        Me.Lbl_MyComputer.TabIndex = 15
        Me.Lbl_MyComputer.Text = "Label4"
        '
        'Lbl_CP
        '
        Me.Lbl_CP.AutoSize = True
        Me.Lbl_CP.BackColor = System.Drawing.SystemColors.Control
        Me.Lbl_CP.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lbl_CP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Lbl_CP.Location = New System.Drawing.Point(12, 59)
        Me.Lbl_CP.Name = "Lbl_CP"
        Me.Lbl_CP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lbl_CP.Size = New System.Drawing.Size(82, 15)
        Me.Lbl_CP.TabIndex = 14
        Me.Lbl_CP.Text = "登録コンピュータ"
        '
        '_Label3_2
        '
        Me._Label3_2.AutoSize = True
        Me._Label3_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label3_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label3_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label3_2.Location = New System.Drawing.Point(12, 37)
        Me._Label3_2.Name = "_Label3_2"
        Me._Label3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label3_2.Size = New System.Drawing.Size(244, 15)
        Me._Label3_2.TabIndex = 13
        Me._Label3_2.Text = "1ライセンスにつき1台のコンピュータで使用できます。"
        '
        '_Label3_1
        '
        Me._Label3_1.AutoSize = True
        Me._Label3_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label3_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label3_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label3_1.Location = New System.Drawing.Point(12, 96)
        Me._Label3_1.Name = "_Label3_1"
        Me._Label3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label3_1.Size = New System.Drawing.Size(162, 15)
        Me._Label3_1.TabIndex = 4
        Me._Label3_1.Text = "お客様の氏名もしくは会社名(&N)"
        '
        '_Label3_0
        '
        Me._Label3_0.AutoSize = True
        Me._Label3_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label3_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label3_0.Location = New System.Drawing.Point(12, 15)
        Me._Label3_0.Name = "_Label3_0"
        Me._Label3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label3_0.Size = New System.Drawing.Size(159, 15)
        Me._Label3_0.TabIndex = 12
        Me._Label3_0.Text = "ユーザー情報を入力してください。"
        '
        'SFrm_RegKeyInput
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(549, 378)
        Me.Controls.Add(Me.Frm0)
        Me.Controls.Add(Me.Frm1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SFrm_RegKeyInput"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "レジストリキー登録"
        Me.Frm0.ResumeLayout(False)
        Me.Frm0.PerformLayout()
        Me.Frm1.ResumeLayout(False)
        Me.Frm1.PerformLayout()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents _Command1_0 As System.Windows.Forms.Button
    Public WithEvents _Command1_1 As System.Windows.Forms.Button
    Public WithEvents _Lbl_URL_2 As System.Windows.Forms.Label
    Public WithEvents _Lbl_URL_0 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frm0 As System.Windows.Forms.GroupBox
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents _Command3_1 As System.Windows.Forms.Button
    Public WithEvents _Command3_0 As System.Windows.Forms.Button
    Public WithEvents Pic1 As System.Windows.Forms.PictureBox
    Public WithEvents Txt2 As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Lbl_MyComputer As System.Windows.Forms.Label
    Public WithEvents Lbl_CP As System.Windows.Forms.Label
    Public WithEvents _Label3_2 As System.Windows.Forms.Label
    Public WithEvents _Label3_1 As System.Windows.Forms.Label
    Public WithEvents _Label3_0 As System.Windows.Forms.Label
    Public WithEvents Frm1 As System.Windows.Forms.GroupBox
    Public WithEvents Txt_LicenseFile As System.Windows.Forms.TextBox
    Friend WithEvents Btn_File As System.Windows.Forms.Button
    Friend WithEvents Chk_LicenseFile As System.Windows.Forms.CheckBox
    Friend WithEvents Lbl_SampleCancel As System.Windows.Forms.Label
    Friend WithEvents Lbl_Select As System.Windows.Forms.Label
    Friend WithEvents Cmb_Select As System.Windows.Forms.ComboBox
    Friend WithEvents Lbl_Link1 As System.Windows.Forms.LinkLabel
End Class
