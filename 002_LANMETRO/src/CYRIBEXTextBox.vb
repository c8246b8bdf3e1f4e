Option Explicit On
Option Strict On

''' <summary>
''' 画面上のテキストボックスに、ファイル/フォルダーのドラッグ＆ドロップと
''' ステータスバーへの入力説明の表示を付け加えるクラス
''' </summary>
Public Class CYRIBEXTextBox

#Region "列挙体"

    ''' <summary>
    ''' ドラッグ＆ドロップで受け付ける種別
    ''' </summary>
    Public Enum CYRIBEXFileOrFolder
        ''' <summary>
        ''' File is 0, so it is the default kind for a new instance.
        ''' </summary>
        File = 0        'ファイル
        Folder          'フォルダー
    End Enum

    ''' <summary>
    ''' 入力テキストの文字サイズ(GetTextFontSize で SIZE_NORMAL から 1 段ごとに 1 ポイント大きくなる)
    ''' Saved in the settings file by member name, so the names must not change.
    ''' </summary>
    Public Enum CYRIBEX_TEXT_INPUT_TEXT_SIZE
        SIZE_NORMAL = 0 '普通
        SIZE_01
        SIZE_02
        SIZE_03
        SIZE_04
        SIZE_05
    End Enum

#End Region

#Region "プライベート変数"

    ''' <summary>
    ''' With WithEvents, assigning another box moves every Handles handler below to the new box and
    ''' detaches them from the old one.
    ''' </summary>
    Private WithEvents _TextBox As TextBox = Nothing
    Private _FileOrFolderDragAndDrop As Boolean = False
    Private _GetFileOrFolder As CYRIBEXFileOrFolder = CYRIBEXFileOrFolder.File
    Private _ToolStripStatusLabel As ToolStripStatusLabel = Nothing
    Private _InputCustomMsg As String = ""

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' 対象のテキストボックス
    ''' </summary>
    Public Property SetTextBox As TextBox
        Get
            Return _TextBox
        End Get
        Set(value As TextBox)
            _TextBox = value
            ' AllowDrop is turned on only when drag-and-drop is already enabled; with it disabled,
            ' a new box keeps whatever AllowDrop it had.
            If _TextBox IsNot Nothing AndAlso _FileOrFolderDragAndDrop = True Then
                _TextBox.AllowDrop = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' True の場合、ファイル/フォルダーのドラッグ＆ドロップを受け付ける
    ''' </summary>
    Public Property FileOrFolderDragAndDrop As Boolean
        Get
            Return _FileOrFolderDragAndDrop
        End Get
        Set(value As Boolean)
            _FileOrFolderDragAndDrop = value
            If _TextBox IsNot Nothing Then
                ' Both True and False are copied to the box, so turning the option off also stops
                ' it from accepting drops.
                _TextBox.AllowDrop = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' ドラッグ＆ドロップで受け付ける種別(ファイルかフォルダーのどちらか一方)
    ''' </summary>
    Public Property GetFileOrFolder As CYRIBEXFileOrFolder
        Get
            Return _GetFileOrFolder
        End Get
        Set(value As CYRIBEXFileOrFolder)
            ' Read at each drag and drop, so a change applies from the next drag.
            _GetFileOrFolder = value
        End Set
    End Property

    ''' <summary>
    ''' 入力説明を表示するステータスラベル
    ''' </summary>
    Public Property SetToolStripStatusLabel As ToolStripStatusLabel
        Get
            Return _ToolStripStatusLabel
        End Get
        Set(value As ToolStripStatusLabel)
            _ToolStripStatusLabel = value
        End Set
    End Property

    ''' <summary>
    ''' テキストボックスにフォーカスまたはマウスがある間、ステータスラベルに表示する入力説明
    ''' </summary>
    Public Property InputCustomMsg As String
        Get
            Return _InputCustomMsg
        End Get
        Set(value As String)
            ' Nothing is stored as "", so the show and clear methods can compare with "" alone.
            If value Is Nothing Then
                value = ""
            End If
            _InputCustomMsg = value
        End Set
    End Property

#End Region

#Region "入力説明の表示"

    ''' <summary>
    ''' Both getting the focus and the mouse entering show the message, so either one is enough to
    ''' display it.
    ''' </summary>
    Private Sub _TextBox_Enter(sender As Object, e As EventArgs) Handles _TextBox.Enter, _TextBox.MouseEnter
        ShowInputCustomMsg()
    End Sub

    Private Sub _TextBox_Leave(sender As Object, e As EventArgs) Handles _TextBox.Leave
        ' Losing the focus clears the message even if the mouse is still over the box.
        ClearInputCustomMsg()
    End Sub

    Private Sub _TextBox_MouseLeave(sender As Object, e As EventArgs) Handles _TextBox.MouseLeave
        ' While the box has the focus its message stays.
        If _TextBox IsNot Nothing AndAlso _TextBox.Focused = True Then
            Exit Sub
        End If
        ClearInputCustomMsg()
    End Sub

    ''' <summary>
    ''' ステータスラベルに入力説明を表示する
    ''' </summary>
    Private Sub ShowInputCustomMsg()
        Try
            ' With no label or an empty message, the label text is left as it is.
            If _ToolStripStatusLabel Is Nothing OrElse _InputCustomMsg = "" Then
                Exit Sub
            End If
            _ToolStripStatusLabel.Text = _InputCustomMsg
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ステータスラベルの入力説明を消す
    ''' </summary>
    Private Sub ClearInputCustomMsg()
        Try
            ' Only this box's own message is cleared, so other status text (a running check's
            ' progress) is left as it is.
            If _ToolStripStatusLabel Is Nothing OrElse _InputCustomMsg = "" Then
                Exit Sub
            End If
            If _ToolStripStatusLabel.Text = _InputCustomMsg Then
                _ToolStripStatusLabel.Text = ""
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "ドラッグ＆ドロップ"

    ''' <summary>
    ''' The same check runs on enter and on every move over the box, so the cursor shows Copy only
    ''' while the drop would be accepted.
    ''' </summary>
    Private Sub _TextBox_DragEnter(sender As Object, e As DragEventArgs) Handles _TextBox.DragEnter, _TextBox.DragOver
        Try
            If GetDropPath(e) Is Nothing Then
                e.Effect = DragDropEffects.None
            Else
                e.Effect = DragDropEffects.Copy
            End If
        Catch ex As Exception
            ' Any exception refuses the drop rather than showing Copy.
            e.Effect = DragDropEffects.None
        End Try
    End Sub

    Private Sub _TextBox_DragDrop(sender As Object, e As DragEventArgs) Handles _TextBox.DragDrop
        Try
            Dim StrPath As String = GetDropPath(e)
            If StrPath IsNot Nothing Then
                ' The path replaces the whole text; a refused drop leaves the text unchanged.
                _TextBox.Text = StrPath
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ドロップされたパスを取得する
    ''' </summary>
    ''' <returns>一つだけドロップされ、GetFileOrFolder の種別に合うパス。それ以外は Nothing</returns>
    Private Function GetDropPath(e As DragEventArgs) As String
        ' With the option off, every drop is refused even if AllowDrop was set elsewhere.
        If _FileOrFolderDragAndDrop = False OrElse _TextBox Is Nothing OrElse e.Data Is Nothing Then
            Return Nothing
        End If
        If e.Data.GetDataPresent(DataFormats.FileDrop) = False Then
            Return Nothing
        End If

        ' TryCast gives Nothing when the data is not a string array, which the check below
        ' refuses.
        Dim StrPaths() As String = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        ' The box holds one path, so a drop of several items is refused.
        If StrPaths Is Nothing OrElse StrPaths.Length <> 1 Then
            Return Nothing
        End If

        Select Case _GetFileOrFolder
            Case CYRIBEXFileOrFolder.File
                ' Exists is checked at drop time; dropping a folder while File is chosen returns
                ' Nothing, since File.Exists is False for a directory.
                If System.IO.File.Exists(StrPaths(0)) = True Then
                    Return StrPaths(0)
                End If
            Case CYRIBEXFileOrFolder.Folder
                If System.IO.Directory.Exists(StrPaths(0)) = True Then
                    Return StrPaths(0)
                End If
        End Select

        ' A path of the wrong kind, or one that no longer exists, ends here as Nothing.
        Return Nothing
    End Function

#End Region

End Class
