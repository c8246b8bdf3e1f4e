' Loads five path entries into the main form from the saved client settings: two folders, two
' Excel files and one result folder. It also restores the option check boxes and writes everything
' back when the form closes. Init_Control binds each entry in Cls_TextInfo to its text box and
' buttons and stores the entry's index in their Tag. The shared click handlers read that index
' back and act on the entry's TextBoxStyle. SetRunStatus and FormClosing both branch on
' IsMainDisposition to lock the inputs or to offer a stop while a run is active.
' setControlValueToPgInfo must use the same index-to-setting mapping as Init_Control, because
' FormClosed saves its result with WriteProgramIni.
Option Explicit On
Option Strict On

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "プライベート定数"

#End Region

#Region "画面の初期処理"

    ''' <summary>画面コントロール初期設定</summary>
    Private Sub Init_Control()
        ' The whole setup sits in one Try, so an exception at any step shows its message and
        ' leaves every later step undone.
        Try
            Me.Text = CstPrv_MyPgTitle

            Dim SysInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo
            ' Read from ClsPub_PgInfo, the same object that setControlValueToPgInfo fills and
            ' FormClosed writes back on close.
            SysInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            '画面上の各種パスが入るテキストボックスとボタンの対策
            ReDim Cls_TextInfo(4)
            ' ReDim with upper bound 4 gives five slots, 0 to 4. Each slot gets a new entry object
            ' and text box wrapper so the With blocks below can set members directly.
            For ii As Integer = 0 To Cls_TextInfo.Length - 1
                Cls_TextInfo(ii) = New CYRIBEXOneTextInfo
                Cls_TextInfo(ii).TxtBox = New CYRIBEXTextBox()
            Next

            Dim Str1 As String
            Str1 = "フォルダーをドラッグ＆ドロップで指定できます。"
            'Txt_Folder2_1.PlaceholderText = Str1
            With Cls_TextInfo(0)
                ' Binds the wrapper to the designer's text box first, because the next lines reach
                ' the control through SetTextBox.
                .TxtBox.SetTextBox = Txt_Folder2_1
                .TxtBox.SetTextBox.Text = SysInfo.Str_Folder2_1
                ' Drag-and-drop is enabled, and the Folder kind limits what a drop accepts for
                ' this entry.
                .TxtBox.FileOrFolderDragAndDrop = True
                .TxtBox.GetFileOrFolder = CYRIBEXTextBox.CYRIBEXFileOrFolder.Folder
                .Btn_Title = Btn_Folder2_1
                .Btn_Reference = Btn_ReferenceFolder2_1
                ' The click handlers branch on TextBoxStyle: Select_Folder opens Explorer or a
                ' folder browser, and Select_File opens the file or a file dialog.
                .TextBoxStyle = CYRIBEXTextBoxStyle.Select_Folder
                ' All five entries share ToolStripStatusLabel1, and each shows its own
                ' InputCustomMsg there.
                .TxtBox.SetToolStripStatusLabel = ToolStripStatusLabel1
                .TxtBox.InputCustomMsg = "Excelファイルがあるフォルダー①のフルパス名を入力してください。"
            End With

            'Txt_Folder2_2.PlaceholderText = Str1
            With Cls_TextInfo(1)
                .TxtBox.SetTextBox = Txt_Folder2_2
                .TxtBox.SetTextBox.Text = SysInfo.Str_Folder2_2
                .TxtBox.FileOrFolderDragAndDrop = True
                .TxtBox.GetFileOrFolder = CYRIBEXTextBox.CYRIBEXFileOrFolder.Folder
                .Btn_Title = Btn_Folder2_2
                .Btn_Reference = Btn_ReferenceFolder2_2
                .TextBoxStyle = CYRIBEXTextBoxStyle.Select_Folder
                .TxtBox.SetToolStripStatusLabel = ToolStripStatusLabel1
                .TxtBox.InputCustomMsg = "Excelファイルがあるフォルダー②のフルパス名を入力してください。"
            End With

            ' Restored from the saved setting and stored again by setControlValueToPgInfo when the
            ' form closes.
            Chk_SubFolder2.Checked = SysInfo.Bln_Folder2_SubFolder

            Chk_NotCheckExcelEqualFile.Checked = SysInfo.Bln_NoCheckExcelEqualFile

            Dim Str2 As String
            Str2 = "Excel用ファイル(xls,xlsx,xlsm)をドラッグ＆ドロップで指定できます。"
            'Txt_File1.PlaceholderText = Str2
            With Cls_TextInfo(2)
                ' Slots 2 and 3 are file entries, so their reference button opens an
                ' OpenFileDialog limited to the Excel filter.
                .TxtBox.SetTextBox = Txt_File1
                .TxtBox.SetTextBox.Text = SysInfo.Str_File1
                .TxtBox.FileOrFolderDragAndDrop = True
                .TxtBox.GetFileOrFolder = CYRIBEXTextBox.CYRIBEXFileOrFolder.File
                .Btn_Title = Btn_File1
                .Btn_Reference = Btn_Reference1
                .TextBoxStyle = CYRIBEXTextBoxStyle.Select_File
                .TxtBox.SetToolStripStatusLabel = ToolStripStatusLabel1
                .TxtBox.InputCustomMsg = "Excelファイル①のフルパス名を入力してください。"
            End With

            'Txt_File2.PlaceholderText = Str2
            With Cls_TextInfo(3)
                .TxtBox.SetTextBox = Txt_File2
                .TxtBox.SetTextBox.Text = SysInfo.Str_File2
                .TxtBox.FileOrFolderDragAndDrop = True
                .TxtBox.GetFileOrFolder = CYRIBEXTextBox.CYRIBEXFileOrFolder.File
                .Btn_Title = Btn_File2
                .Btn_Reference = Btn_Reference2
                .TextBoxStyle = CYRIBEXTextBoxStyle.Select_File
                .TxtBox.SetToolStripStatusLabel = ToolStripStatusLabel1
                .TxtBox.InputCustomMsg = "Excelファイル②のフルパス名を入力してください。"
            End With

            Dim Str3 As String
            Str3 = "フォルダーをドラッグ＆ドロップで指定できます。"
            'Txt_Result.PlaceholderText = Str3
            With Cls_TextInfo(4)
                ' Slot 4 is the result folder. Btn_Reference_Click checks for index 4 to give its
                ' dialog a description and a new-folder button.
                .TxtBox.SetTextBox = Txt_Result
                .TxtBox.SetTextBox.Text = SysInfo.Str_ResultFolder
                .TxtBox.FileOrFolderDragAndDrop = True
                .TxtBox.GetFileOrFolder = CYRIBEXTextBox.CYRIBEXFileOrFolder.Folder
                .Btn_Title = Btn_Result
                .Btn_Reference = Btn_ReferenceResult
                .TextBoxStyle = CYRIBEXTextBoxStyle.Select_Folder
                .TxtBox.SetToolStripStatusLabel = ToolStripStatusLabel1
                .TxtBox.InputCustomMsg = "調査結果を出力するフォルダーのフルパス名を入力してください。"
            End With

            Chk_Resutl_TimeFolder.Checked = SysInfo.Bln_ResultYMDCleateFolder

            ' Stamps each slot's index into the Tag of its text box and buttons so the shared
            ' handlers can find the entry. For example, clicking Btn_Reference2 yields Tag 3,
            ' which selects Cls_TextInfo(3), a Select_File entry.
            For ii As Integer = 0 To Cls_TextInfo.Length - 1
                With Cls_TextInfo(ii)
                    If .TxtBox.SetTextBox IsNot Nothing Then
                        .TxtBox.SetTextBox.Tag = ii
                    End If
                    If .Btn_Title IsNot Nothing Then
                        .Btn_Title.Tag = ii
                        ' AddHandler adds a handler on every call, so running Init_Control a
                        ' second time would make each click fire its handler twice.
                        AddHandler .Btn_Title.Click, AddressOf Btn_Title_Click
                    End If
                    If .Btn_Reference IsNot Nothing Then
                        .Btn_Reference.Tag = ii
                        AddHandler .Btn_Reference.Click, AddressOf Btn_Reference_Click
                    End If
                End With
            Next

            ' The saved index picks the open tab, folder mode or file mode. A value outside the
            ' tab range throws, and the Catch then reports it and skips every step below it.
            Tab_Main.SelectedIndex = SysInfo.Int_GetFileStyle

            ' Hidden at startup, together with the two progress bars below.
            Panel_Run.Visible = False

            PBar1.Visible = False
            PBar2.Visible = False

            ' Clears all five status labels so no text is shown before the first run.
            ToolStripStatusLabel1.Text = ""
            ToolStripStatusLabel2.Text = ""
            ToolStripStatusLabel3.Text = ""
            ToolStripStatusLabel4.Text = ""
            ToolStripStatusLabel5.Text = ""

            ' Runs last so the run button, tab control and result group match the current run
            ' state.
            SetRunStatus()

        Catch ex As Exception
            ' Passes Nothing as the owner, unlike the other message boxes in this form, which pass
            ' Me.
            CYRIBEXMsgBox(ex.Message, MessageBoxButtons.OK, CstClsStr_SystemName, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' 調査実行の状態を設定します。
    ''' </summary>
    Private Sub SetRunStatus()
        Try
            ' While a run is active, the button switches to the stop caption with image 1. The
            ' tabs and result group are disabled so the paths cannot change in the middle of a
            ' run.
            If IsMainDisposition() = True Then
                Btn_Run.Text = CstPrv_RunButton_Stop
                Btn_Run.ImageIndex = 1
                Tab_Main.Enabled = False
                GB_Result.Enabled = False
            Else
                Btn_Run.Text = CstPrv_RunButton_Run
                Btn_Run.ImageIndex = 0
                ' Only the idle branch resets the title; the running branch leaves Me.Text
                ' unchanged.
                Me.Text = CstPrv_MyPgTitle
                Tab_Main.Enabled = True
                GB_Result.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' フォームの状態が変わる場合、閉じる場合に発生するイベント
    ''' </summary>
    Private Sub Frm_Main_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' While a run is active, closing becomes a stop request instead. The form stays open
            ' whatever the user answers.
            If IsMainDisposition() = True Then
                If CYRIBEXMsgBox("調査中です。" & vbCrLf &
                             "調査を中止しますか？" _
                             , MessageBoxButtons.YesNo _
                             , CstClsStr_SystemName _
                             , MessageBoxIcon.Question _
                             , MessageBoxDefaultButton.Button1 _
                             , Me _
                             ) = System.Windows.Forms.DialogResult.Yes Then

                    If Cs_osid_info.zenvavex_Background IsNot Nothing Then
                        ' Requests a stop through bStop only when the background object exists; a
                        ' Nothing value skips the request.
                        Cs_osid_info.zenvavex_Background.bStop = True
                    End If

                End If
                ' Cancels the close in both cases, so the user must close again once the run has
                ' ended.
                e.Cancel = True

            Else
                ' When idle, the close goes ahead only if the user confirms; No cancels it.
                If CYRIBEXMsgBox("プログラムを終了します。" & vbCrLf &
                             "よろしいですか？" _
                             , MessageBoxButtons.YesNo _
                             , CstClsStr_SystemName _
                             , MessageBoxIcon.Information _
                             , MessageBoxDefaultButton.Button1 _
                             , Me _
                             ) = System.Windows.Forms.DialogResult.No Then
                    e.Cancel = True
                Else
                    e.Cancel = False
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' フォームを閉じた直後に発生するイベント
    ''' </summary>
    Private Sub Frm_Main_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Copies the control values into the client info first, so the file written below
            ' holds their final state.
            setControlValueToPgInfo()

            Dim SysInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo
            SysInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            Dim objFrmBase As New Zenvavex_Form
            ' Passes the form and the saved window-state object to SetWindowsPosition before the
            ' settings are written.
            objFrmBase.SetWindowsPosition(Me, SysInfo.Cls_MainWindowState)

            ' Runs last so the write includes both steps above. If either step throws, the empty
            ' Catch skips the write and nothing is saved.
            Call WriteProgramIni(ClsPub_PgInfo, Nothing, Nothing, False)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' コントロールの値をクライアント情報として取得
    ''' </summary>
    Private Sub setControlValueToPgInfo()
        Try
            Dim SysInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo
            SysInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
            With SysInfo
                ' The tab index saved here is the value Init_Control later assigns back to
                ' Tab_Main.SelectedIndex.
                .Int_GetFileStyle = Tab_Main.SelectedIndex

                ' These indices must match Init_Control: 0 and 1 are the folders, 2 and 3 are the
                ' files, and 4 is the result folder. A mismatch would save one path under another
                ' setting's name.
                .Str_Folder2_1 = Cls_TextInfo(0).TxtBox.SetTextBox.Text
                .Str_Folder2_2 = Cls_TextInfo(1).TxtBox.SetTextBox.Text
                .Bln_Folder2_SubFolder = Chk_SubFolder2.Checked

                .Bln_NoCheckExcelEqualFile = Chk_NotCheckExcelEqualFile.Checked

                .Str_File1 = Cls_TextInfo(2).TxtBox.SetTextBox.Text
                .Str_File2 = Cls_TextInfo(3).TxtBox.SetTextBox.Text

                .Str_ResultFolder = Cls_TextInfo(4).TxtBox.SetTextBox.Text
                .Bln_ResultYMDCleateFolder = Chk_Resutl_TimeFolder.Checked

            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' フォルダー/ファイル名が入るボタンの処理
    ''' フォルダー/ファイルがあればプロセスにより実行する。
    ''' </summary>
    Private Sub Btn_Title_Click(sender As Object, e As EventArgs)
        Try
            Dim ii As Integer
            Dim Btn As Button
            Btn = CType(sender, Button)
            ' Recovers the slot index that Init_Control stored in the button's Tag.
            ii = CType(Btn.Tag, Integer)
            With Cls_TextInfo(ii)
                Select Case .TextBoxStyle
                    Case CYRIBEXTextBoxStyle.Select_File
                        Dim TmpStr As String
                        TmpStr = .TxtBox.SetTextBox.Text
                        Using ClsNSain As New CYRIBEXFile
                            ' Does nothing when the text does not name an existing file, so an
                            ' empty or wrong path makes the click do nothing.
                            If ClsNSain.IsFile(TmpStr) = True Then
                                Using p As New System.Diagnostics.Process
                                    p.StartInfo.FileName = TmpStr
                                    ' With UseShellExecute set, the path opens in the program
                                    ' associated with its extension, for example an .xlsx file in
                                    ' the registered spreadsheet application.
                                    p.StartInfo.UseShellExecute = True
                                    ' The inner Try reports a launch failure to the user; without
                                    ' it, the outer empty Catch would hide the error.
                                    Try
                                        p.Start()
                                    Catch startEx As Exception
                                        CYRIBEXMsgBox("ファイルを開けませんでした。" & vbCrLf &
                                                      startEx.Message _
                                                      , MessageBoxButtons.OK _
                                                      , CstClsStr_SystemName _
                                                      , MessageBoxIcon.Error _
                                                      , MessageBoxDefaultButton.Button1 _
                                                      , Me _
                                                      )
                                    End Try
                                End Using
                            End If
                        End Using
                        Exit Select

                    Case CYRIBEXTextBoxStyle.Select_Folder
                        Dim TmpStr As String
                        TmpStr = .TxtBox.SetTextBox.Text
                        Using ClsNSain As New CYRIBEXFile
                            If ClsNSain.IsFolder(TmpStr) = True Then
                                Try
                                    ' Starts Explorer with the folder as its argument. The Using
                                    ' only releases the Process object and leaves the Explorer
                                    ' window open.
                                    Using ep As System.Diagnostics.Process = System.Diagnostics.Process.Start("EXPLORER.EXE", TmpStr)
                                    End Using
                                Catch startEx As Exception
                                    CYRIBEXMsgBox("フォルダーを開けませんでした。" & vbCrLf &
                                                  startEx.Message _
                                                  , MessageBoxButtons.OK _
                                                  , CstClsStr_SystemName _
                                                  , MessageBoxIcon.Error _
                                                  , MessageBoxDefaultButton.Button1 _
                                                  , Me _
                                                  )
                                End Try
                            End If
                        End Using
                        Exit Select

                End Select
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' フォルダー/ファイル名設定ボタンの動作
    ''' フォルダー・ファイル名を設定してもらう。
    ''' </summary>
    Private Sub Btn_Reference_Click(sender As Object, e As EventArgs)
        ' The Using sits outside the Try, so the CYRIBEXFile is disposed even when the Catch
        ' swallows an error.
        Using ClsNSain As New CYRIBEXFile
            Try
                Dim ii As Integer
                Dim Btn As Button
                Btn = CType(sender, Button)
                ii = CType(Btn.Tag, Integer)
                Dim MyTextBos As CYRIBEXTextBoxStyle
                MyTextBos = Cls_TextInfo(ii).TextBoxStyle
                Select Case MyTextBos
                    Case CYRIBEXTextBoxStyle.Select_File
                        Dim MyFilter As String
                        ' Three filter entries; the dialog starts on the first one, .xlsx, so the
                        ' other types must be picked from the list.
                        MyFilter = "Excel ファイル (*.xlsx)|*.xlsx|Excel ファイル (*.xls)|*.xls|Excel ファイル (*.xlsm)|*.xlsm"
                        Using CurrentFileDLG As New OpenFileDialog
                            With CurrentFileDLG
                                .Filter = MyFilter
                                ' Preloads the current text. When it names an existing file, it is
                                ' split so the dialog opens in that file's folder with only the
                                ' bare name filled in. Otherwise the raw text stays as FileName.
                                .FileName = Cls_TextInfo(ii).TxtBox.SetTextBox.Text
                                If ClsNSain.IsFile(.FileName) = True Then
                                    .InitialDirectory = ClsNSain.GetFolderPath(.FileName, True)
                                    .FileName = ClsNSain.GetFileName(.FileName)
                                End If

                                ' The text box changes only on OK; Cancel keeps the previous path.
                                If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                                    Cls_TextInfo(ii).TxtBox.SetTextBox.Text = .FileName
                                End If
                            End With
                        End Using

                        Exit Select

                    Case CYRIBEXTextBoxStyle.Select_Folder
                        Using SelectFolderDlg As New FolderBrowserDialog
                            With SelectFolderDlg
                                ' Only slot 4, the result folder, gets a description and the
                                ' new-folder button; the other folder entries keep the dialog
                                ' defaults.
                                If ii = 4 Then
                                    .Description = "調査結果を保存するフォルダーを選択してください。"
                                    .ShowNewFolderButton = True
                                End If
                                ' An existing folder is preselected; otherwise, including for
                                ' empty text, the browser starts at the user's Documents folder.
                                If ClsNSain.IsFolder(Cls_TextInfo(ii).TxtBox.SetTextBox.Text) = True Then
                                    .SelectedPath = Cls_TextInfo(ii).TxtBox.SetTextBox.Text
                                Else
                                    .SelectedPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
                                End If
                                ' On OK the chosen path replaces the text; any other result leaves
                                ' the entry as it was.
                                If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                                    Cls_TextInfo(ii).TxtBox.SetTextBox.Text = .SelectedPath
                                End If
                            End With
                        End Using

                        Exit Select
                End Select

            Catch ex As Exception

            End Try
        End Using
    End Sub

#End Region

End Class
