<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Zenvavex_Run_Contents
    Inherits System.Windows.Forms.UserControl

    'UserControl は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.Lbl_No = New System.Windows.Forms.Label()
        Me.Cmb_Contents = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'Lbl_No
        '
        Me.Lbl_No.AutoSize = True
        Me.Lbl_No.Location = New System.Drawing.Point(3, 3)
        Me.Lbl_No.Name = "Lbl_No"
        Me.Lbl_No.Size = New System.Drawing.Size(19, 15)
        Me.Lbl_No.TabIndex = 0
        Me.Lbl_No.Text = "①"
        '
        'Cmb_Contents
        '
        Me.Cmb_Contents.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Contents.FormattingEnabled = True
        Me.Cmb_Contents.Location = New System.Drawing.Point(28, 1)
        Me.Cmb_Contents.Name = "Cmb_Contents"
        Me.Cmb_Contents.Size = New System.Drawing.Size(258, 23)
        Me.Cmb_Contents.TabIndex = 1
        '
        'Zenvavex_Run_Contents
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Cmb_Contents)
        Me.Controls.Add(Me.Lbl_No)
        Me.Name = "Zenvavex_Run_Contents"
        Me.Size = New System.Drawing.Size(290, 26)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Lbl_No As Label
    Friend WithEvents Cmb_Contents As ComboBox
End Class
