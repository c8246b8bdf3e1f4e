<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Zenvavex_Us_ListItem
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.P_All = New System.Windows.Forms.Panel()
        Me.Btn_Close = New System.Windows.Forms.Button()
        Me.Lbl_GanmaCount = New System.Windows.Forms.Label()
        Me.Lbl_GanmaValue = New System.Windows.Forms.Label()
        Me.Lbl_Value = New System.Windows.Forms.Label()
        Me.P_Item = New System.Windows.Forms.Panel()
        Me.Pic2 = New System.Windows.Forms.PictureBox()
        Me.Pic1 = New System.Windows.Forms.PictureBox()
        Me.P_All.SuspendLayout()
        Me.P_Item.SuspendLayout()
        CType(Me.Pic2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BackgroundWorker1
        '
        '
        'P_All
        '
        Me.P_All.BackColor = System.Drawing.SystemColors.ControlLight
        Me.P_All.Controls.Add(Me.Btn_Close)
        Me.P_All.Controls.Add(Me.Lbl_GanmaCount)
        Me.P_All.Controls.Add(Me.Lbl_GanmaValue)
        Me.P_All.Controls.Add(Me.Lbl_Value)
        Me.P_All.Controls.Add(Me.P_Item)
        Me.P_All.Location = New System.Drawing.Point(3, 3)
        Me.P_All.Name = "P_All"
        Me.P_All.Size = New System.Drawing.Size(137, 120)
        Me.P_All.TabIndex = 4
        '
        'Btn_Close
        '
        Me.Btn_Close.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Btn_Close.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Btn_Close.Image = My.Resources.Resources.Close_16x
        Me.Btn_Close.Location = New System.Drawing.Point(4, 91)
        Me.Btn_Close.Name = "Btn_Close"
        Me.Btn_Close.Size = New System.Drawing.Size(130, 24)
        Me.Btn_Close.TabIndex = 5
        Me.Btn_Close.Text = "除外"
        Me.Btn_Close.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Btn_Close.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Btn_Close.UseVisualStyleBackColor = True
        '
        'Lbl_GanmaCount
        '
        Me.Lbl_GanmaCount.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Lbl_GanmaCount.Location = New System.Drawing.Point(3, 108)
        Me.Lbl_GanmaCount.Name = "Lbl_GanmaCount"
        Me.Lbl_GanmaCount.Size = New System.Drawing.Size(131, 16)
        Me.Lbl_GanmaCount.TabIndex = 6
        '
        'Lbl_GanmaValue
        '
        Me.Lbl_GanmaValue.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Lbl_GanmaValue.Location = New System.Drawing.Point(3, 91)
        Me.Lbl_GanmaValue.Name = "Lbl_GanmaValue"
        Me.Lbl_GanmaValue.Size = New System.Drawing.Size(131, 16)
        Me.Lbl_GanmaValue.TabIndex = 5
        '
        'Lbl_Value
        '
        Me.Lbl_Value.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Lbl_Value.Location = New System.Drawing.Point(4, 74)
        Me.Lbl_Value.Name = "Lbl_Value"
        Me.Lbl_Value.Size = New System.Drawing.Size(131, 16)
        Me.Lbl_Value.TabIndex = 4
        '
        'P_Item
        '
        Me.P_Item.BackColor = System.Drawing.Color.Red
        Me.P_Item.Controls.Add(Me.Pic2)
        Me.P_Item.Controls.Add(Me.Pic1)
        Me.P_Item.Location = New System.Drawing.Point(0, 0)
        Me.P_Item.Margin = New System.Windows.Forms.Padding(0)
        Me.P_Item.Name = "P_Item"
        Me.P_Item.Size = New System.Drawing.Size(137, 70)
        Me.P_Item.TabIndex = 3
        '
        'Pic2
        '
        Me.Pic2.BackColor = System.Drawing.SystemColors.Control
        Me.Pic2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic2.Location = New System.Drawing.Point(70, 3)
        Me.Pic2.Name = "Pic2"
        Me.Pic2.Size = New System.Drawing.Size(64, 64)
        Me.Pic2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic2.TabIndex = 3
        Me.Pic2.TabStop = False
        '
        'Pic1
        '
        Me.Pic1.BackColor = System.Drawing.SystemColors.Control
        Me.Pic1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Pic1.Location = New System.Drawing.Point(3, 3)
        Me.Pic1.Name = "Pic1"
        Me.Pic1.Size = New System.Drawing.Size(64, 64)
        Me.Pic1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic1.TabIndex = 2
        Me.Pic1.TabStop = False
        '
        'Zenvavex_Us_ListItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Controls.Add(Me.P_All)
        Me.Name = "Zenvavex_Us_ListItem"
        Me.Size = New System.Drawing.Size(148, 132)
        Me.P_All.ResumeLayout(False)
        Me.P_Item.ResumeLayout(False)
        CType(Me.Pic2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackgroundWorker1 As ComponentModel.BackgroundWorker
    Friend WithEvents P_All As Panel
    Friend WithEvents Lbl_Value As Label
    Friend WithEvents P_Item As Panel
    Friend WithEvents Pic2 As PictureBox
    Friend WithEvents Pic1 As PictureBox
    Friend WithEvents Lbl_GanmaCount As Label
    Friend WithEvents Lbl_GanmaValue As Label
    Friend WithEvents Btn_Close As Button
End Class
