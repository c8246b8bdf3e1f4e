<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SplashScreen1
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
        Me.Pic_Image = New System.Windows.Forms.PictureBox()
        Me.Lbl_Status = New System.Windows.Forms.Label()
        CType(Me.Pic_Image, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pic_Image
        '
        Me.Pic_Image.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pic_Image.Image = Global.LANMETRO.My.Resources.Resources.Blue
        Me.Pic_Image.Location = New System.Drawing.Point(0, 0)
        Me.Pic_Image.Name = "Pic_Image"
        Me.Pic_Image.Size = New System.Drawing.Size(480, 246)
        Me.Pic_Image.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pic_Image.TabIndex = 0
        Me.Pic_Image.TabStop = False
        '
        'Lbl_Status
        '
        Me.Lbl_Status.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Lbl_Status.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Lbl_Status.Location = New System.Drawing.Point(0, 246)
        Me.Lbl_Status.Name = "Lbl_Status"
        Me.Lbl_Status.Size = New System.Drawing.Size(480, 24)
        Me.Lbl_Status.TabIndex = 1
        Me.Lbl_Status.Text = ""
        Me.Lbl_Status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplashScreen1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(480, 270)
        Me.ControlBox = False
        Me.Controls.Add(Me.Pic_Image)
        Me.Controls.Add(Me.Lbl_Status)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SplashScreen1"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.Pic_Image, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pic_Image As System.Windows.Forms.PictureBox
    Friend WithEvents Lbl_Status As System.Windows.Forms.Label
End Class
