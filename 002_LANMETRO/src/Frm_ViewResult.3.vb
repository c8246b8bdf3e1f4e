' Drives the result-viewer form: its closing and teardown, a background CSV read, keyboard and
' button navigation through list items spread over pages, and two picture panels (left and right)
' that can open their source workbook or exclude matching rows. Init_Control builds the two panel
' controls and wires their buttons, and Release_Control undoes that during FormClosed.
' ReadCsvFile_Background raises BlnCls_DataRead and starts BackgroundWorker1; FormClosing refuses
' to close while that flag is set, and RunWorkerCompleted clears it and clicks the first item.
' Navigation shares IntCls_PicList_SelectIndex (item on the page), Int_Page_SelectBeforeIndex
' (page compared against Cmb_List) and the PicList collection.
Option Explicit On

Imports Microsoft.Office.Interop

Imports Excel = Microsoft.Office.Interop.Excel



Partial Public Class Frm_ViewResult
    Inherits System.Windows.Forms.Form

    '/***************************************************************************
    '// フォーム(Frm_ViewResult_FormClosing)
    '// 機能        ：Closingイベント
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Frm_ViewResult_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' Any exception here is swallowed, so the form only stays open when e.Cancel was set
        ' before the failure.
        Try

            'シートの読込中で終了しようとしている
            If BlnCls_DataRead Then
                ' While a read is running, closing asks whether to stop it; answering No leaves
                ' the read running.
                If Mdl_Msg.CYRIBEXMsgBox("調査結果ファイルを読込中です。" & vbCrLf & "" & "読込を中止しますか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.Yes Then
                    Try
                        ' The stop flag is raised even when CancelAsync is skipped because the
                        ' worker is idle or already cancelling. The inner Try absorbs the
                        ' InvalidOperationException CancelAsync raises if the worker does not
                        ' support cancellation.
                        BlnCls_DataRead_Stop = True
                        ' The guard avoids requesting cancellation a second time.
                        If BackgroundWorker1.IsBusy AndAlso Not BackgroundWorker1.CancellationPending Then
                            BackgroundWorker1.CancelAsync()
                        End If
                    Catch ex As Exception
                    End Try
                End If

                ' The close is cancelled whether the answer was Yes or No. The user must close
                ' again once RunWorkerCompleted has reset BlnCls_DataRead to False.
                e.Cancel = True
                Exit Sub
            End If

        Catch ex As Exception
        End Try

    End Sub

    '/***************************************************************************
    '// フォーム(Frm_ViewResult_FormClosed)
    '// 機能        ：Closedイベント
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Frm_ViewResult_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Try

            ' Teardown order is: stop the worker, save the view state, close the comparison
            ' workbooks, end Excel, release the panel controls, drop the CSV rows, then record the
            ' window position.
            If BackgroundWorker1.IsBusy AndAlso Not BackgroundWorker1.CancellationPending Then
                BackgroundWorker1.CancelAsync()
            End If

            '表示状態保存
            saveViewInfo()

            '比較フォルダのワークブックを閉じる
            Try
                ' Each workbook is closed and its slot set to Nothing before the list itself is
                ' cleared and released.
                If (ObjCls_WorkBook_List IsNot Nothing) Then

                    For intCnt As Integer = 0 To ObjCls_WorkBook_List.Count - 1

                        Mdl_Excel.Close(ObjCls_WorkBook_List(intCnt), Nothing)
                        ObjCls_WorkBook_List(intCnt) = Nothing

                    Next

                    ObjCls_WorkBook_List.Clear()
                    ObjCls_WorkBook_List = Nothing

                End If
            Catch ex As Exception
            End Try

            ' This call has its own Try, so a failure while ending Excel does not skip the control
            ' release and the cleanup that follow.
            Try
                Mdl_Excel.ExcelEnd(True, True)
            Catch ex As Exception
            End Try

            ' Controls are released only after the workbooks and Excel have been closed.
            Release_Control()

            'グリッドのクリア
            If (List_Csv IsNot Nothing) Then
                ' The CSV row list is emptied and dropped, so later code that reads List_Csv sees
                ' Nothing.
                List_Csv.Clear()
                List_Csv = Nothing
            End If

            With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

                ' The Zenvavex_Form instance is created only to call SetWindowsPosition for this
                ' form.
                Dim Frm_Dummy_clsZenvavex_Form = New Zenvavex_Form
                ' The form and the saved window state from the client settings are handed to
                ' SetWindowsPosition.
                Frm_Dummy_clsZenvavex_Form.SetWindowsPosition(Me, .Cls_ViewResultWindowState)

            End With

        Catch ex As Exception
        End Try

    End Sub

    '/***************************************************************************
    '// フォームイベント
    '// 機能        ：コントロール初期化
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Init_Control()

        ' Exceptions are swallowed, so a failure part-way leaves the remaining panel controls
        ' uncreated.
        Try

            ToolStripStatusLabel1.Text = ""

            With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

                Lbl_DataCount.Text = ""

                Cmb_List.Font = New Font("ＭＳ ゴシック", 9)

                ' The splitter sits 153 pixels plus the width of a vertical scroll bar from its
                ' edge. For example, with a 17-pixel scroll bar the distance is 170.
                SC_All.SplitterDistance = 153 + Windows.Forms.SystemInformation.VerticalScrollBarWidth

                ' ReDim with upper bound 1 gives exactly two slots. Slot 0 goes into P_OneItem_1
                ' (left) and slot 1 into P_OneItem_2 (right); Btn_Item_Hidden_Click depends on
                ' this parent mapping.
                ReDim zenvavexUcExcelPicture(1)
                For i As Integer = 0 To zenvavexUcExcelPicture.Length - 1

                    zenvavexUcExcelPicture(i) = New Zenvavex_Uc_ExcelPicture

                    Select Case i
                        Case 0
                            P_OneItem_1.Controls.Add(zenvavexUcExcelPicture(i))
                        Case 1
                            P_OneItem_2.Controls.Add(zenvavexUcExcelPicture(i))
                    End Select
                    zenvavexUcExcelPicture(i).Dock = DockStyle.Fill
                    ' The owning panel control is stored in the button's Tag, so the shared click
                    ' handler can recover which panel was clicked through sender.Tag.
                    zenvavexUcExcelPicture(i).Btn_Item_Excel_Open.Tag = zenvavexUcExcelPicture(i)
                    ' The handlers are attached by hand rather than with Handles, so
                    ' Release_Control must detach them with RemoveHandler.
                    AddHandler zenvavexUcExcelPicture(i).Btn_Item_Excel_Open.Click, AddressOf Btn_Item_Excel_Open_Click

                    zenvavexUcExcelPicture(i).Btn_Item_Hidden.Tag = zenvavexUcExcelPicture(i)
                    AddHandler zenvavexUcExcelPicture(i).Btn_Item_Hidden.Click, AddressOf Btn_Item_Hidden_Click

                Next
                ToolTip1.SetToolTip(Btn_ScreenShot, "詳細画面の保存")

            End With

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// フォームイベント
    '// 機能        ：コントロールリリース
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Release_Control()

        Try

            ' Each slot is null-checked, so teardown also copes with an Init_Control that stopped
            ' part-way.
            If (zenvavexUcExcelPicture IsNot Nothing) Then
                For intSysCnt As Integer = 0 To zenvavexUcExcelPicture.Length - 1
                    If (zenvavexUcExcelPicture(intSysCnt) IsNot Nothing) Then
                        zenvavexUcExcelPicture(intSysCnt).Tag = Nothing
                        ' These RemoveHandler calls mirror the AddHandler calls in Init_Control.
                        RemoveHandler zenvavexUcExcelPicture(intSysCnt).Btn_Item_Excel_Open.Click, AddressOf Btn_Item_Excel_Open_Click
                        RemoveHandler zenvavexUcExcelPicture(intSysCnt).Btn_Item_Hidden.Click, AddressOf Btn_Item_Hidden_Click
                        ' The index-to-panel mapping must match Init_Control so each control is
                        ' removed from the panel that holds it.
                        Select Case intSysCnt
                            Case 0
                                P_OneItem_1.Controls.Remove(zenvavexUcExcelPicture(intSysCnt))
                            Case 1
                                P_OneItem_2.Controls.Remove(zenvavexUcExcelPicture(intSysCnt))
                        End Select
                        zenvavexUcExcelPicture(intSysCnt).Dispose()
                        zenvavexUcExcelPicture(intSysCnt) = Nothing
                    End If
                Next
                zenvavexUcExcelPicture = Nothing
            End If

            ' The field is disposed and cleared only when the control is not already disposed; an
            ' already-disposed instance keeps its reference.
            If (zenvavex_Us_ListItem_Before IsNot Nothing) Then
                If Not zenvavex_Us_ListItem_Before.IsDisposed Then
                    zenvavex_Us_ListItem_Before.Dispose()
                    zenvavex_Us_ListItem_Before = Nothing
                End If
            End If

            ' PicList is emptied through clearPicList before the reference is dropped.
            clearPicList()
            PicList = Nothing

        Catch ex As Exception
        End Try

    End Sub

    '/***************************************************************************
    '// 機能        ：ReadCsvFileのバックグラウンドの開始
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub ReadCsvFile_Background()

        Try

            ' BlnCls_DataRead is raised before the worker starts, so a close attempt during the
            ' read is caught by FormClosing. The stop flag is reset so an earlier cancellation
            ' does not end the new read.
            BlnCls_DataRead = True
            BlnCls_DataRead_Stop = False

            setText_ToolStripStatusLabel1("CSVファイル読込中.")
            setEnabled_ToolStripProgressBar1(True)
            ' Background-sensitive controls are disabled here and re-enabled only in
            ' RunWorkerCompleted.
            setEnabled_Background(False)

            ' RunWorkerAsync raises InvalidOperationException when the worker is already busy; the
            ' Catch below absorbs it.
            BackgroundWorker1.RunWorkerAsync()

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// 機能        ：ReadCsvFileのバックグラウンド
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Try

            ' ReadCsvFile runs on a worker thread. Its exceptions are caught here, so they never
            ' reach e.Error in the completion handler.
            ReadCsvFile()

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// 機能        ：ReadCsvFileのバックグラウンド完了
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        ' This handler runs after both a finished read and a cancelled one, because e.Cancelled is
        ' not checked.
        Try

            setText_ToolStripStatusLabel1("")
            setEnabled_ToolStripProgressBar1(False)

            setClick_PicList()
            setEnabled_Background(True)
            ' BlnCls_DataRead is cleared only after the UI is restored, so closing becomes
            ' possible from this point.
            BlnCls_DataRead = False

            ' The first item is clicked automatically when the read produced any items.
            If PicList.Count > 0 Then
                PicList(0).PerformClick()
            End If

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// コントロール(Txt_Key)イベント
    '// 機能        ：キーダウンイベント
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Txt_Key_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt_Key.KeyDown

        ' KeyData includes modifier keys, so combinations such as Shift+Up match none of these
        ' cases.
        Select Case e.KeyData

            ' Up and Down reuse the previous and next buttons, so they also cross page boundaries.
            Case Keys.Up
                Btn_Left.PerformClick()
            Case Keys.Down
                Btn_Right.PerformClick()
            Case Keys.Home
                If PicList.Count > 0 Then
                    IntCls_PicList_SelectIndex = 0
                    PicList(IntCls_PicList_SelectIndex).PerformClick()
                End If
            Case Keys.End
                If PicList.Count > 0 Then
                    IntCls_PicList_SelectIndex = PicList.Count - 1
                    PicList(IntCls_PicList_SelectIndex).PerformClick()
                End If

            ' PageUp moves back by the list panel's SmallChange, treated as an item count, and
            ' clamps at 0. For example, index 5 with SmallChange 10 gives -5, which is clamped to
            ' 0.
            Case Keys.PageUp
                If PicList.Count > 0 Then
                    IntCls_PicList_SelectIndex -= P_ListAll.VerticalScroll.SmallChange
                    If IntCls_PicList_SelectIndex < 0 Then
                        IntCls_PicList_SelectIndex = 0
                    End If
                    PicList(IntCls_PicList_SelectIndex).PerformClick()
                End If
            Case Keys.PageDown
                If PicList.Count > 0 Then
                    ' PageDown clamps at the last item. For example, index 3 with SmallChange 10
                    ' and 8 items gives 13, which is clamped to 7.
                    IntCls_PicList_SelectIndex += P_ListAll.VerticalScroll.SmallChange
                    If IntCls_PicList_SelectIndex > PicList.Count - 1 Then
                        IntCls_PicList_SelectIndex = PicList.Count - 1
                    End If
                    PicList(IntCls_PicList_SelectIndex).PerformClick()
                End If

            ' Delete clicks the selected item's close button, but only when the index is in range.
            Case Keys.Delete
                If (IntCls_PicList_SelectIndex <> -1) AndAlso IntCls_PicList_SelectIndex < PicList.Count Then
                    PicList(IntCls_PicList_SelectIndex).Btn_Close.PerformClick()
                End If

            ' Left and Right fall into empty cases and do nothing.
            Case Keys.Left
            Case Keys.Right


        End Select

    End Sub

    '/***************************************************************************
    '// コントロール(Txt_Csv_File)イベント
    '// 機能        ：ドロップイベント
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Txt_Csv_File_DragDrop(sender As Object, e As DragEventArgs) Handles Txt_Csv_File.DragDrop

        ' The file helper is declared outside the Try so the Finally block can dispose it.
        Dim objCYRIBEXFile As CYRIBEXFile = Nothing

        Try

            objCYRIBEXFile = New CYRIBEXFile

            Dim DragFiles() As String
            ' With autoConvert False, a file drop yields the dropped paths as a string array.
            DragFiles = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

            ' Only the first path whose extension is .CSV, in any letter case, is used. Other
            ' files are ignored, and a drop with no CSV does nothing.
            For Each instr As String In DragFiles
                If objCYRIBEXFile.GetExtension(instr).ToUpper = ".CSV" Then
                    ' The path is stored in the field before the background read starts.
                    sCSvFilePath = instr
                    ReadCsvFile_Background()
                    Exit For
                End If
            Next

        Catch ex As Exception

        Finally
            If objCYRIBEXFile IsNot Nothing Then
                objCYRIBEXFile.Dispose()
                objCYRIBEXFile = Nothing
            End If

        End Try

    End Sub

    '/***************************************************************************
    '// コントロール(Txt_Csv_File)イベント
    '// 機能        ：ドラッグイベント
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Txt_Csv_File_DragEnter(sender As Object, e As DragEventArgs) Handles Txt_Csv_File.DragEnter

        Try

            ' Any file drop is accepted at this stage; the CSV filter is applied only in DragDrop.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// コントロールイベント
    '// 機能        ：項目枚戻り
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Btn_Left_Click(sender As Object, e As EventArgs) Handles Btn_Left.Click
        ' The click is routed to a parameterless routine that can call itself when it has to move
        ' across pages.
        Btn_Left_Click_Sub()
    End Sub

    '/***************************************************************************
    '// コントロールイベント
    '// 機能        ：項目枚戻り
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Btn_Left_Click_Sub()

        ' When on the first item of a page that has earlier pages, the routine selects the
        ' previous page and searches backward from its last item for a visible one. When none is
        ' visible, it sets the index to 0 and recurses to step back again.
        Dim Bln_Seted As Boolean
        Dim intCnt As Integer

        Try

            Bln_Seted = False
            ' Index 0 with page 0 matches neither branch, so nothing happens.
            If (IntCls_PicList_SelectIndex = 0) Then
                If Int_Page_SelectBeforeIndex > 0 Then
                    Cmb_List.SelectedIndex = Int_Page_SelectBeforeIndex - 1
                    ' The backward search starts from the last entry of PicList as it stands after
                    ' the page change.
                    IntCls_PicList_SelectIndex = PicList.Count - 1
                    For intCnt = IntCls_PicList_SelectIndex To 0 Step -1
                        With PicList(intCnt)
                            If .Visible Then
                                IntCls_PicList_SelectIndex = intCnt
                                Bln_Seted = True
                                .PerformClick()
                                Exit For
                            End If
                        End With
                    Next
                    'clickするページがない
                    If Bln_Seted = False Then
                        IntCls_PicList_SelectIndex = 0
                        Btn_Left_Click_Sub()
                    End If

                End If

            Else
                If IntCls_PicList_SelectIndex > 0 Then
                    ' Within a page, the search begins one item before the current one and walks
                    ' back to the nearest visible item.
                    IntCls_PicList_SelectIndex = IntCls_PicList_SelectIndex - 1
                    For intCnt = IntCls_PicList_SelectIndex To 0 Step -1
                        With PicList(intCnt)
                            If .Visible Then
                                IntCls_PicList_SelectIndex = intCnt
                                Bln_Seted = True
                                .PerformClick()
                                Exit For
                            End If
                        End With
                    Next
                    'このページにclickする項目がない
                    If Bln_Seted = False Then
                        If Int_Page_SelectBeforeIndex > 0 Then
                            IntCls_PicList_SelectIndex = 0
                            Btn_Left_Click_Sub()
                        Else
                            ' With no earlier page, the index is restored. For example, on page 0
                            ' at index 3 with items 0 to 2 hidden, the index drops to 2 and the
                            ' loop finds nothing, so the +1 returns it to 3.
                            IntCls_PicList_SelectIndex = IntCls_PicList_SelectIndex + 1
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// コントロールイベント
    '// 機能        ：項目枚送り
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Btn_Right_Click(sender As Object, e As EventArgs) Handles Btn_Right.Click
        ' True asks the routine to step past the current item before searching.
        Btn_Right_Click_Sub(True)
    End Sub

    '/***************************************************************************
    '// コントロールイベント
    '// 機能        ：項目枚送り
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Btn_Right_Click_Sub(ByVal Bln_SelectIncrement As Boolean)

        Dim Bln_Seted As Boolean
        Dim intCnt As Integer
        ' The starting index is kept so it can be restored when no later visible item exists on
        ' any page.
        Dim Int_SelectBefore As Integer = IntCls_PicList_SelectIndex

        Try

            Bln_Seted = False
            ' On a recursive call after a page change, Bln_SelectIncrement is False, so the search
            ' starts at the current index instead of the one after it.
            If (IntCls_PicList_SelectIndex < PicList.Count - 1) Then
                If Bln_SelectIncrement Then
                    IntCls_PicList_SelectIndex = IntCls_PicList_SelectIndex + 1
                End If
                For intCnt = IntCls_PicList_SelectIndex To PicList.Count - 1
                    With PicList(intCnt)
                        If .Visible Then
                            IntCls_PicList_SelectIndex = intCnt
                            .PerformClick()
                            Bln_Seted = True
                            Exit For
                        End If
                    End With
                Next
            End If

            If Bln_Seted = False Then
                ' When nothing visible remains, the routine moves the combo to the next page and
                ' retries, but only while the tracked page is not the last one. Otherwise the
                ' original index is restored. For example, at index 2 of 5 with items 3 and 4
                ' hidden on the last page, the index returns to 2.
                If Int_Page_SelectBeforeIndex < Cmb_List.Items.Count - 1 Then
                    Cmb_List.SelectedIndex = Cmb_List.SelectedIndex + 1
                    Btn_Right_Click_Sub(False)
                Else
                    'このページにclickする項目がない
                    IntCls_PicList_SelectIndex = Int_SelectBefore
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// 機能        ：前後ページボタンのEnabledを設定
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub SetButtonEnabled()

        Dim Bln_Left As Boolean
        Dim Bln_Right As Boolean

        ' Both buttons start disabled, so an empty PicList leaves both off.
        Bln_Left = False
        Bln_Right = False
        If PicList.Count <> 0 Then

            ' With two or more items, Left is off only at the first item of the first page, and
            ' Right is off only at the last item of the last page. For example, index 0 on page 2
            ' still enables Left.
            If (PicList.Count >= 2) Then
                If IntCls_PicList_SelectIndex = 0 Then
                    Bln_Left = False
                    If Int_Page_SelectBeforeIndex > 0 Then
                        Bln_Left = True
                    End If
                Else
                    Bln_Left = True
                End If

                Bln_Right = True
                If IntCls_PicList_SelectIndex = PicList.Count - 1 Then
                    Bln_Right = False
                    If Int_Page_SelectBeforeIndex < Cmb_List.Items.Count - 1 Then
                        Bln_Right = True
                    End If
                End If
            Else
                ' With a single item, the buttons depend only on whether earlier or later pages
                ' exist.
                If Int_Page_SelectBeforeIndex > 0 Then
                    Bln_Left = True
                End If
                If Int_Page_SelectBeforeIndex < Cmb_List.Items.Count - 1 Then
                    Bln_Right = True
                End If
            End If
        End If

        Btn_Left.Enabled = Bln_Left
        Btn_Right.Enabled = Bln_Right

    End Sub

    '/***************************************************************************
    '// コントロールイベント
    '// 機能        ：ボタンのクリック
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Btn_Item_Excel_Open_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim str_FilePath As String
        Dim str_Sheet As String

        Dim Uc_ExcelPicture As Zenvavex_Uc_ExcelPicture

        Try

            str_FilePath = ""
            str_Sheet = ""

            ' Tag holds the owning panel control, set in Init_Control. The late-bound sender.tag
            ' access needs Option Strict to be off.
            Uc_ExcelPicture = CType(sender.tag, Zenvavex_Uc_ExcelPicture)
            ' The workbook path is built as folder, separator, then file name. For example, folder
            ' D:\data and file book.xlsx give D:\data\book.xlsx.
            str_FilePath = Uc_ExcelPicture.Txt_Item_Excel_Folder.Text & System.IO.Path.DirectorySeparatorChar & Uc_ExcelPicture.Txt_Item_Excel_File.Text
            str_Sheet = Uc_ExcelPicture.Txt_Item_Excel_Sheet.Text

            Uc_ExcelPicture = Nothing

            ' The workbook is opened with the sheet name shown in the panel.
            ExcelWorkBookOpen(str_FilePath, str_Sheet)

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// コントロールイベント
    '// 機能        ：ボタンのクリック
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub Btn_Item_Hidden_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim idx As Integer

        Try
            With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

                Dim str As String = ""
                Dim Uc_ExcelPicture As Zenvavex_Uc_ExcelPicture

                ' The panel's parent decides which CSV column is compared: the left panel uses
                ' File1 and the right panel uses File2. A control in neither panel keeps idx 0 and
                ' an empty side label.
                Uc_ExcelPicture = CType(sender.tag, Zenvavex_Uc_ExcelPicture)
                If P_OneItem_1.Equals(Uc_ExcelPicture.Parent) Then
                    idx = 0
                    str = "左"
                ElseIf P_OneItem_2.Equals(Uc_ExcelPicture.Parent) Then
                    idx = 1
                    str = "右"
                End If

                If Mdl_Msg.CYRIBEXMsgBox(str & "の画像の比較結果をすべて除外します。" & vbCrLf & "よろしいですか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.Yes Then
                    Dim intSysCnt As Integer
                    Dim intSelectIndex As Integer

                    ' The picture path shown in the clicked panel is the value every row is
                    ' matched against.
                    Dim sPicturePath As String = CType(Uc_ExcelPicture.DataInfo.Str_PictureFilePath, String)

                    ' bln_chk and intSelect1st track the last visible row before the first row
                    ' this pass excludes. For example, with visible rows 0, 1 and 2 where only row
                    ' 2 matches, intSelect1st ends at 1. If the first visible row matches, it
                    ' stays -1.
                    Dim bln_chk As Boolean = True
                    Dim sret As Boolean
                    Dim intSelect1st As Integer = -1

                    For intSysCnt = 0 To List_Csv.Count - 1
                        With List_Csv(intSysCnt)
                            ' Only rows that are currently visible are examined, so rows hidden
                            ' earlier are never shown again.
                            If .bVisible Then

                                sret = .bVisible
                                Select Case idx
                                    Case 0
                                        ' String.Compare is culture-sensitive and case-sensitive;
                                        ' a nonzero result means the row names a different picture
                                        ' and stays visible.
                                        sret = String.Compare(.File1, sPicturePath) <> 0
                                    Case 1
                                        sret = String.Compare(.File2, sPicturePath) <> 0
                                End Select

                                If bln_chk Then
                                    If .bVisible = sret Then
                                        intSelect1st = intSysCnt
                                    Else
                                        bln_chk = False
                                    End If
                                End If

                                .bVisible = sret
                                ' Each newly hidden row lowers the visible count by one and
                                ' enables the show-all menu flag.
                                If Not sret Then
                                    'クリアされたので件数の減
                                    Bln_TSMI_View_ItemAllVisible_Enabled = True
                                    IntCls_ListCsvVisibleCount -= 1
                                End If
                            End If
                        End With
                    Next

                    ' Exclusion style 0 only resets the page marker and reruns the page-change
                    ' routine. Any other style rebuilds the page list and tries to reselect the
                    ' page holding intSelect1st.
                    If .Int_ExclusionStyle = 0 Then
                        ' Setting -1 first guarantees the marker differs from every valid combo
                        ' index.
                        Int_Page_SelectBeforeIndex = -1
                        Cmb_List_SelectedIndexChanged_Sub()
                    Else

                        ' setPageList receives True when no visible row came before the first
                        ' excluded one.
                        setPageList(intSelect1st = -1)

                        If intSelect1st <> -1 Then
                            'ページ選択[自動]
                            With Cmb_List
                                Dim Bln_Find As Boolean = False
                                ' The first page whose List_ItemIndex contains intSelect1st is
                                ' selected, and Bln_Find then ends the outer loop.
                                For intSysCnt = 0 To .Items.Count - 1
                                    If Bln_Find Then Exit For
                                    Dim ItemIndex = CType(.Items(intSysCnt), Zenvavex_Cmb_Item)
                                    With ItemIndex
                                        For intSelectIndex = 0 To .List_ItemIndex.Count - 1
                                            If .List_ItemIndex(intSelectIndex) = intSelect1st Then
                                                Int_Page_SelectBeforeIndex = -1
                                                Cmb_List.SelectedIndex = intSysCnt
                                                Bln_Find = True
                                                Exit For
                                            End If
                                        Next
                                    End With
                                Next
                            End With
                        Else
                            ' When there is no earlier row to return to, the page routine is rerun
                            ' and the first list item in P_ListAll is clicked, if one exists.
                            Cmb_List_SelectedIndexChanged_Sub()
                            With P_ListAll.Controls
                                If .Count > 0 Then
                                    CType(.Item(0), Zenvavex_Us_ListItem).PerformClick()
                                End If
                            End With
                        End If

                    End If
                End If

            End With

        Catch ex As Exception
        End Try
    End Sub

    '/***************************************************************************
    '// 機能        ：画像表示のクリア
    '//           　：
    '//           　：
    '//           　：
    '/***************************************************************************
    Private Sub SetExcelPictureNothing()
        ' The panels are cleared only when PicList is empty; otherwise nothing happens.
        If PicList.Count = 0 Then
            If zenvavexUcExcelPicture IsNot Nothing Then

                For i As Integer = 0 To zenvavexUcExcelPicture.Length - 1

                    With zenvavexUcExcelPicture(i)
                        If .PB_Item.Image IsNot Nothing Then
                            ' The image is disposed before its reference is dropped, so its
                            ' resources are released at once rather than left to finalization.
                            .PB_Item.Image.Dispose()
                            .PB_Item.Image = Nothing
                        End If

                        ' An empty path means a later exclusion match would compare rows against
                        ' an empty string.
                        .DataInfo.Str_PictureFilePath = ""

                        .Txt_Item_Excel_Folder.Text = ""
                        .Txt_Item_Excel_File.Text = ""
                        .Txt_Item_Excel_Sheet.Text = ""
                        .Txt_Item_Excel_Picture.Text = ""
                        .Txt_Item_Excel_Size.Text = ""

                        ' These labels belong to the form rather than to the panel in the With
                        ' block, so they are cleared once per panel.
                        Lbl_Value.Text = ""
                        Lbl_Value2.Text = ""

                        ' Both buttons are disabled, so an emptied panel cannot open a workbook or
                        ' exclude rows.
                        .Btn_Item_Excel_Open.Enabled = False
                        .Btn_Item_Hidden.Enabled = False

                    End With
                Next

            End If
        End If
    End Sub


End Class
