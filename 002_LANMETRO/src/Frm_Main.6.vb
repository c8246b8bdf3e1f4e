' Opens a local help page, a product web page and an About dialog from menu clicks, each inside a
' Try that swallows any error so a failure leaves the form running. The nested classes group a
' text box with its title and reference buttons and style, or pair a source path with a picture
' folder, and the enum numbers the text box kinds.
Imports LANMETRO.Frm_Main
Imports LANMETRO.Mdl_Main


Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    Private Sub TSMI_Help_Click(sender As Object, e As EventArgs) Handles TSMI_Help.Click

        Try

            ' The help file is looked for in a HELP folder under the application path; if it is
            ' absent, the click does nothing.
            Dim sFileName As String = CheckAndSetLastMark(GetAppPath(), "\") & "HELP\HELP.HTM"

            ' ファイルチェック
            Using CYRIBEX As CYRIBEXFile = New CYRIBEXFile
                ' ファイルの存在をチェック
                If CYRIBEX.IsFile(sFileName) Then

                    ' プロセスの開始
                    Using P As New System.Diagnostics.Process
                        P.StartInfo.FileName = sFileName
                        ' Shell execution lets the system open the HTML file or web address with
                        ' its associated program rather than running it as an executable.
                        P.StartInfo.UseShellExecute = True
                        P.Start()
                    End Using

                End If
            End Using

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TSMI_ZenvaVex_Click(sender As Object, e As EventArgs) Handles TSMI_ZenvaVex.Click

        Try

            ' プロセスの開始
            Using P As New System.Diagnostics.Process
                P.StartInfo.FileName = "https://www.devsite.example/products/"
                P.StartInfo.UseShellExecute = True
                P.Start()
            End Using

        Catch ex As Exception
        End Try

    End Sub

    Private Sub TSMI_Version_Click(sender As Object, e As EventArgs) Handles TSMI_Version.Click
        Try

            ' Using disposes the dialog once ShowDialog returns.
            Using frmAbout As New SFrm_About()

                ' アイコン画像設定
                frmAbout.myIcon = Me.Icon

                frmAbout.ShowDialog()
            End Using

        Catch ex As Exception

        End Try
    End Sub

    Public Class CYRIBEXOneTextInfo
        Public TxtBox As CYRIBEXTextBox = Nothing
        Public Btn_Title As Button = Nothing
        Public Btn_Reference As Button = Nothing
        Public TextBoxStyle As Mdl_Main.CYRIBEXTextBoxStyle
    End Class

    Friend Class DataFolderInfo
        Friend Str_SourcePath As String
        Friend Str_PictureFolder As String
    End Class

#If False Then
    Public Class OSID_Info
        Public sFolderPath As String = ""
        Public bCheckSubFolder As Boolean = False
        Public sResultFilePath As String = ""
        Public bCreateCLAHE As Boolean = True
        Public bBitwiseNot As Boolean = True
        Public bStop As Boolean = False
    End Class
#End If

    Public Enum CYRIBEX_TextBoxInfo_Kind
        Folder2_1 = 0
        Folder2_2
        File01
        File02
        Result
        ''' <summary>
        ''' MaxIndex shares Result's value 4, so counting from 0 to MaxIndex covers all five kinds.
        ''' </summary>
        MaxIndex = Result
    End Enum

End Class
