<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog_SelectAddress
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
        OK_Button = New Button()
        Cancel_Button = New Button()
        LB_Address = New ListBox()
        SuspendLayout()
        ' 
        ' OK_Button
        ' 
        OK_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        OK_Button.DialogResult = DialogResult.Cancel
        OK_Button.Enabled = False
        OK_Button.Location = New Point(356, 258)
        OK_Button.Name = "OK_Button"
        OK_Button.Size = New Size(67, 21)
        OK_Button.TabIndex = 1
        OK_Button.Text = "OK"
        ' 
        ' Cancel_Button
        ' 
        Cancel_Button.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Cancel_Button.DialogResult = DialogResult.Cancel
        Cancel_Button.Location = New Point(429, 258)
        Cancel_Button.Name = "Cancel_Button"
        Cancel_Button.Size = New Size(67, 21)
        Cancel_Button.TabIndex = 2
        Cancel_Button.Text = "キャンセル"
        ' 
        ' LB_Address
        ' 
        LB_Address.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        LB_Address.FormattingEnabled = True
        LB_Address.ItemHeight = 12
        LB_Address.Location = New Point(8, 7)
        LB_Address.Name = "LB_Address"
        LB_Address.Size = New Size(488, 244)
        LB_Address.TabIndex = 0
        ' 
        ' Dialog_SelectAddress
        ' 
        AutoScaleDimensions = New SizeF(6F, 12F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(505, 291)
        Controls.Add(LB_Address)
        Controls.Add(Cancel_Button)
        Controls.Add(OK_Button)
        FormBorderStyle = FormBorderStyle.FixedDialog
        KeyPreview = True
        MaximizeBox = False
        MinimizeBox = False
        Name = "Dialog_SelectAddress"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Text = "住所の選択"
        ResumeLayout(False)
    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LB_Address As ListBox
End Class
