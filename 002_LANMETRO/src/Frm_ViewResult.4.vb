' Manages the scrolling list of image-comparison rows and the menus around it. Each row is a
' Zenvavex_Us_ListItem built by AddOneListItem from one CSV_SOURCE_INFO in List_Csv. Rows are
' added to both P_ListAll.Controls and PicList and coloured from dMatchShapes thresholds. Cmb_List
' holds pages: Cmb_List_SelectedIndexChanged_Sub rebuilds the panel when the page changes, and
' Int_Page_SelectBeforeIndex is reset to -1 to force a rebuild. CloseButton_Click excludes a
' record in one of two ways: STYLE_LEAVE hides the row and shifts the rows below it up, while the
' pack style moves record indices forward from later pages. The Friend setters let a background
' CSV read update controls through Invoke.
Imports System.Drawing.Imaging
Imports CsOSIDLibrary

Partial Public Class Frm_ViewResult
    Inherits Form

    '--------------------------------------------------------------
    'リスト選択を閉じる
    '   パラメータ　System.Object, System.EventArgs)
    '   戻り値　なし
    '--------------------------------------------------------------
    Private Sub CloseButton_Click(ByVal sender As System.Object, e As System.EventArgs)
        ' Index into P_ListAll.Controls of the row to click once layout resumes in Finally; -1
        ' means no row is clicked.
        Dim CntlNo_Select As Integer = -1

        ' The outer Finally runs even when the user answers No, but CntlNo_Select is still -1
        ' then, so only ResumeLayout happens.
        Try


            'セッティングデータ取得
            Dim SvalCliantInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            ' Holds the confirmation result; the comparison below treats it as a DialogResult
            ' value.
            Dim Style_Result As Integer

            '除外操作 確認
            Style_Result = CYRIBEXMsgBox("選択している画像比較を除外します。" & vbCrLf &
                                    "よろしいですか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing)

            ' Only Yes changes anything; any other answer leaves the list, the records and the
            ' page items untouched.
            If Style_Result = DialogResult.Yes Then
                'OK
                Dim Zenvavex_Us_ListItemIn As Zenvavex_Us_ListItem

                ' AddOneListItem stores the same CSV_SOURCE_INFO in the close button's Tag and the
                ' row's Tag, so this is the record to exclude and the key used to find its row.
                Dim csvSInfo_Apel As CSV_SOURCE_INFO = CType(CType(sender, Button).Tag, CSV_SOURCE_INFO)

                '---ロック開始---
                P_ListAll.SuspendLayout()
                ' When True, Btn_Right is clicked after the removal. Only the pack branch clears
                ' it, when the current page has emptied and the last page is selected instead.
                Dim Bln_NotClick As Boolean = True
                ' The inner Try swallows failures in the rearrangement so the Btn_Right step below
                ' still runs.
                Try
                    Dim csvSInfo As CSV_SOURCE_INFO
                    Dim icnt As Integer = P_ListAll.VerticalScroll.Value
                    ' STYLE_LEAVE keeps the row control in the panel but hides it; every other
                    ' style packs the pages by moving indices between Cmb_List items.
                    If SvalCliantInfo.Int_ExclusionStyle = ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE Then
                        'パックしない場合
                        '再配置
                        Dim Int_ItemHeight As Integer = 0
                        ' Everything inside this block runs against the panel's control
                        ' collection, whose order matches the rows' top-to-bottom order as they
                        ' were added.
                        With P_ListAll.Controls
                            Dim pic_cnt As Integer
                            Dim pic_start_idx As Integer    '指定された画像の後ろ
                            Dim pic_end_idx As Integer
                            pic_end_idx = .Count - 1
                            Dim Bln_find As Boolean = False
                            ' The close button sits two parents below the row control, so this
                            ' finds the clicked row's position; if it is not found, the scan
                            ' starts from the first row.
                            pic_start_idx = .IndexOf(sender.parent.parent)
                            If pic_start_idx = -1 Then
                                pic_start_idx = 0
                            End If
                            ' Until the matching record is found, each row is only compared. After
                            ' it, each still-visible row moves up by the removed row's height.
                            ' Example: rows 40 high at Top 1, 41 and 81; removing the middle one
                            ' moves the third row to 41.
                            For pic_cnt = pic_start_idx To pic_end_idx
                                Zenvavex_Us_ListItemIn = CType(.Item(pic_cnt), Zenvavex_Us_ListItem)
                                csvSInfo = CType(Zenvavex_Us_ListItemIn.Tag, CSV_SOURCE_INFO)
                                If Bln_find = False Then
                                    ' Object.Equals compares the Tag records; for a reference type
                                    ' this matches the one instance shared by the row and its
                                    ' close button.
                                    If Object.Equals(csvSInfo, csvSInfo_Apel) = True Then
                                        'オブジェクト一致
                                        Bln_find = True
                                        Dim ItemTop As Integer = Zenvavex_Us_ListItemIn.Top
                                        Int_ItemHeight = Zenvavex_Us_ListItemIn.Height

                                        ' Both the control and its record are hidden, so a later
                                        ' page rebuild in Cmb_List_SelectedIndexChanged_Sub skips
                                        ' the record.
                                        Zenvavex_Us_ListItemIn.Visible = False
                                        csvSInfo.bVisible = False

                                        ' The hidden row is parked at the scroll minimum instead
                                        ' of keeping its old slot.
                                        Zenvavex_Us_ListItemIn.Top = P_ListAll.VerticalScroll.Minimum
                                        ' This flag enables "show all" in TSMI_View_DropDownOpened
                                        ' until TSMI_View_ItemAllVisible_Click clears it.
                                        Bln_TSMI_View_ItemAllVisible_Enabled = True
                                    End If
                                Else
                                    ' Rows hidden by earlier exclusions are not moved, so they
                                    ' stay parked.
                                    If csvSInfo.bVisible = True Then
                                        Zenvavex_Us_ListItemIn.Top -= Int_ItemHeight
                                    End If
                                End If
                            Next
                        End With

                    Else

                        'パックする場合
                        With CType(Cmb_List.SelectedItem, Zenvavex_Cmb_Item)
                            Dim listitem_index As Integer

                            Dim selectIndex As Integer

                            ' The row's position in the panel is also used as its position in the
                            ' selected page's List_ItemIndex. Pack-mode rebuilds add one row per
                            ' List_ItemIndex entry, and excluded entries are removed from that
                            ' list.
                            listitem_index = P_ListAll.Controls.IndexOf(sender.parent.parent)

                            ' If the row cannot be located, nothing is changed in pack mode,
                            ' though Btn_Right is still clicked afterwards.
                            If listitem_index >= 0 Then
                                selectIndex = Cmb_List.SelectedIndex
                                Dim RemoveSelect As Boolean = True

                                Dim rList_Csv As Integer
                                Dim AddListBtn As Boolean

                                ' With no page selected, the page bookkeeping is skipped, but the
                                ' visible count and the row removal below still happen.
                                If selectIndex >= 0 Then

                                    .SelectIndex = listitem_index

                                    '表示選択しているリスト内容は削除表示
                                    rList_Csv = .List_ItemIndex.Item(listitem_index)
                                    ' Marks the record itself as excluded in List_Csv so later
                                    ' rebuilds and "show all" can find it.
                                    List_Csv.Item(rList_Csv).bVisible = False
                                    Bln_TSMI_View_ItemAllVisible_Enabled = True

                                    ' Drops the excluded record index from the current page,
                                    ' leaving that page one entry short until the loop below
                                    ' refills it.
                                    .List_ItemIndex.RemoveAt(listitem_index)

                                    With Cmb_List
                                        '先頭に入れるもの削除（詰める）
                                        If .SelectedIndex = .Items.Count - 1 Then
                                            '最終アイテム
                                            RemoveSelect = False
                                        End If

                                        'リストボックスの中身詰める 
                                        Dim item_s As Frm_ViewResult.Zenvavex_Cmb_Item
                                        Dim item_d As Frm_ViewResult.Zenvavex_Cmb_Item

                                        'まずはindex先頭確認
                                        Dim cmb_idx As Integer
                                        ' Each later page gives its first index to the end of the
                                        ' page before it, so every page except the last stays
                                        ' full. Example with pages [0..9], [10..19], [20,21]:
                                        ' excluding 3 gives [0,1,2,4..9,10], [11..19,20], [21].
                                        For cmb_idx = selectIndex + 1 To .Items.Count - 1
                                            item_s = CType(.Items.Item(cmb_idx - 1), Frm_ViewResult.Zenvavex_Cmb_Item)
                                            item_d = CType(.Items.Item(cmb_idx), Frm_ViewResult.Zenvavex_Cmb_Item)
                                            ' The entry is copied to the previous page before it
                                            ' is taken off this page.
                                            item_s.List_ItemIndex.Add(item_d.List_ItemIndex.Item(0))
                                            If item_d.List_ItemIndex.Count > 0 Then
                                                item_d.List_ItemIndex.RemoveAt(0)
                                            End If
                                            ' A page left with no indices is removed from the
                                            ' combo box.
                                            If item_d.List_ItemIndex.Count = 0 Then
                                                .Items.RemoveAt(cmb_idx)
                                            End If
                                        Next
                                    End With

                                End If

                                'リスト表示件数減らす
                                IntCls_ListCsvVisibleCount -= 1
                                'リスト画面から一つ減らす
                                RemovePicList(listitem_index)

                                '-----------------------
                                'リストサイズ変更によって 追加しないことの確認
                                AddListBtn = True
                                ' When the selected page has become the last page and no rows
                                ' remain on screen, the last page is shown instead of appending a
                                ' replacement row.
                                If Cmb_List.Items.Count - 1 = selectIndex Then
                                    'リスト最後に追加が必要かどうか確認
                                    If PicList.Count = 0 Then
                                        '最終ページを選択
                                        setPageList(False)    '表示中のリストはすべてVisible=False


                                        ' Changing SelectedIndex raises SelectedIndexChanged,
                                        ' which rebuilds the panel for that page.
                                        Cmb_List.SelectedIndex = Cmb_List.Items.Count - 1

                                        ' The last control of the rebuilt panel is clicked in
                                        ' Finally.
                                        CntlNo_Select = P_ListAll.Controls.Count - 1

                                        ' Both the replacement row and the Btn_Right click are
                                        ' skipped because a row has already been chosen for
                                        ' selection.
                                        AddListBtn = False
                                        Bln_NotClick = False
                                    End If
                                End If

                                ' The record pulled forward from the next page now sits at the end
                                ' of the current page's List_ItemIndex and becomes the new bottom
                                ' row.
                                If AddListBtn = True Then
                                    Dim Lob_AddOneListItem_Arg As New AddOneListItem_Arg
                                    ' Receives the List_Csv index of the record pulled into the
                                    ' last slot of the current page.
                                    Dim List_csv_ItemIndex As Integer

                                    'リスト追加
                                    List_csv_ItemIndex = .List_ItemIndex.Item(.List_ItemIndex.Count - 1)

                                    Dim HeightItem As Integer
                                    With P_ListAll.Controls
                                        ' The last control in the panel gives the row height used
                                        ' for the upward shift.
                                        Dim it = CType(.Item(.Count - 1), Zenvavex_Us_ListItem)   '最後に追加されているItem
                                        HeightItem = it.Height
                                        Lob_AddOneListItem_Arg.csv_Source_info = List_Csv.Item(List_csv_ItemIndex)
                                        ' Numbered as if counted across all pages. Example: page 2
                                        ' with IntCls_ViewResult_ListMaxCount 10 and row 3 gives
                                        ' 23.
                                        Lob_AddOneListItem_Arg.Int_SetIndexNo = (selectIndex * IntCls_ViewResult_ListMaxCount) + listitem_index

                                        '------------------
                                        '移動
                                        Dim cnt As Integer
                                        ' Every row from the removed position to the end moves up
                                        ' by one row height, closing the gap left by
                                        ' RemovePicList.
                                        For cnt = listitem_index To .Count - 1
                                            Zenvavex_Us_ListItemIn = CType(.Item(cnt), Zenvavex_Us_ListItem)
                                            Zenvavex_Us_ListItemIn.Top -= HeightItem
                                        Next
                                        ' Top is taken after the rows below move up, so the new
                                        ' row sits directly under the last remaining row with no
                                        ' gap.
                                        Lob_AddOneListItem_Arg.Int_Top = it.Top + it.Height

                                        '----------------
                                        'リスト追加
                                        If RemoveSelect Then
                                            ' When the selected page was the last combo item,
                                            ' RemoveSelect is False and no row is appended.
                                            AddOneListItem(Lob_AddOneListItem_Arg)
                                        End If

                                        ' Selection moves to the row above the removed one, or to
                                        ' the first row when the top row was removed.
                                        CntlNo_Select = listitem_index - 1
                                        If CntlNo_Select = -1 Then
                                            CntlNo_Select = 0
                                        End If
                                    End With

                                End If

                            End If
                        End With
                    End If
                Catch ex As Exception

                End Try

                ' Btn_Right is clicked programmatically unless the pack branch already chose the
                ' last page's row.
                If Bln_NotClick Then
                    Btn_Right.PerformClick()
                End If
            End If

        Catch ex As Exception

        Finally
            ' Layout resumes before the click so the clicked row has its final position. The count
            ' check guards against CntlNo_Select pointing past the rows that remain.
            P_ListAll.ResumeLayout()
            If CntlNo_Select <> -1 Then
                With P_ListAll.Controls
                    If .Count - 1 >= CntlNo_Select Then
                        CType(.Item(CntlNo_Select), Zenvavex_Us_ListItem).PerformClick()
                    End If
                End With
            End If
        End Try
    End Sub
    '--------------------------------------------------------------
    'スクリーンショットボタン
    '   パラメータ　System.Object, System.EventArgs)
    '   戻り値　なし
    '--------------------------------------------------------------
    Private Sub Btn_ScreenShot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ScreenShot.Click
        ' The outer Try silently absorbs dialog errors; the inner Try reports save errors to the
        ' user.
        Try
            Dim BitMapWidth As Integer
            Dim BitMapHeight As Integer
            ' The bitmap has the same size as SC_All.Panel2, so the panel is captured at 1:1 from
            ' its top-left corner.
            BitMapWidth = SC_All.Panel2.Size.Width
            BitMapHeight = SC_All.Panel2.Size.Height
            Dim Str_filter As String = "画像ファイル (*.jpg)|*.jpg"
            Using dl As New SaveFileDialog()
                With dl
                    .Filter = Str_filter
                    ' Example: picture number 42 gives the suggested name Picture_000042, and the
                    ' filter supplies the .jpg extension.
                    .FileName = "Picture_" & Int_Detail_PictureNo.ToString.PadLeft(6, "0"c)
                    If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        Using bmp_philip As New Bitmap(BitMapWidth, BitMapHeight)
                            Try
                                ' The screenshot button is hidden and Lbl_Value2 shown in place of
                                ' Lbl_Value while drawing; the Finally below restores them whether
                                ' or not the save succeeds.
                                Btn_ScreenShot.Visible = False
                                Lbl_Value.Visible = False
                                Lbl_Value2.Visible = True
                                SC_All.Panel2.DrawToBitmap(bmp_philip, New Rectangle(0, 0, BitMapWidth, BitMapHeight))
                                ' The image is always encoded as JPEG, whatever extension the user
                                ' typed.
                                bmp_philip.Save(.FileName, ImageFormat.Jpeg)
                            Catch ex As Exception
                                CYRIBEXMsgBox("画像の保存に失敗しました。" & vbCrLf &
                                              ex.Message, MessageBoxButtons.OK, CstClsStr_SystemName, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                            Finally
                                Btn_ScreenShot.Visible = True
                                Lbl_Value.Visible = True
                                Lbl_Value2.Visible = False
                            End Try
                        End Using
                    End If
                End With
            End Using

        Catch ex As Exception

        End Try
    End Sub
    '--------------------------------------------------------------
    'コンボ選択変更
    '   パラメータ　System.Object, System.EventArgs)
    '   戻り値　なし
    '--------------------------------------------------------------
    Private Sub Cmb_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_List.SelectedIndexChanged
        Cmb_List_SelectedIndexChanged_Sub()
    End Sub
    ''' <summary>
    ''' Shared by the combo event and by TSMI_View_ItemAllVisible_Click, which first resets
    ''' Int_Page_SelectBeforeIndex to -1 so the rebuild always runs.
    ''' </summary>
    Private Sub Cmb_List_SelectedIndexChanged_Sub()

        Dim Tempfile As New CYRIBEXFile
        Dim svalCliantInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

        ' One argument object is shared by every AddOneListItem call below; its ListItem_Start is
        ' read after the loop.
        Dim AddOneListItem_Arg_Inst As New AddOneListItem_Arg

        Try

            'ボタンクリックイベント
            If Cmb_List.SelectedIndex >= 0 Then
                With CType(Cmb_List.SelectedItem, Zenvavex_Cmb_Item)

                    ' Rows are rebuilt only when the page actually changed, so reselecting the
                    ' same page does not add duplicate rows.
                    If Int_Page_SelectBeforeIndex <> Cmb_List.SelectedIndex Then
                        '--前回ページ番号と今回ページ番号が異なる
                        '   必要写真分を一覧に追加 

                        '全表示している画像を削除
                        clearPicList()

                        'リスト出力開始
                        IntCls_PicList_SelectIndex = 0
                        ' The first row goes at Top 1; AddOneListItem advances Int_Top by each
                        ' row's height.
                        AddOneListItem_Arg_Inst.Int_Top = 1

                        If svalCliantInfo.Int_ExclusionStyle = ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE Then
                            'パックしない

                            Dim i As Integer
                            ' In STYLE_LEAVE a page is a fixed range of List_Csv from
                            ' ItemStartIndex to ItemEndIndex, excluded records included; only
                            ' records with bVisible set become rows.
                            For i = .ItemStartIndex To .ItemEndIndex
                                AddOneListItem_Arg_Inst.csv_Source_info = Nothing
                                AddOneListItem_Arg_Inst.csv_Source_info = List_Csv.Item(i)
                                If AddOneListItem_Arg_Inst.csv_Source_info.bVisible = True Then
                                    AddOneListItem(AddOneListItem_Arg_Inst)
                                End If
                            Next
                        Else
                            'パックする

                            Dim i As Integer
                            ' In pack mode rows are numbered 0, 1, 2 and so on within the page,
                            ' counting only the records actually added.
                            Dim AddisNo As Integer = 0
                            With .List_ItemIndex
                                For i = 0 To .Count - 1
                                    AddOneListItem_Arg_Inst.csv_Source_info = Nothing
                                    AddOneListItem_Arg_Inst.csv_Source_info = List_Csv.Item(.Item(i))
                                    If AddOneListItem_Arg_Inst.csv_Source_info.bVisible = True Then
                                        AddOneListItem_Arg_Inst.Int_SetIndexNo = AddisNo
                                        AddisNo += 1
                                        AddOneListItem(AddOneListItem_Arg_Inst)
                                    End If
                                Next
                            End With
                        End If
                    End If
                End With
            End If

            ' -1 means no picture is selected; TSMI_File_DropDownOpened enables printing only for
            ' numbers above 0.
            Int_Detail_PictureNo = -1   '選択写真無し

            ' Remembered so that the next selection change can tell whether the page really
            ' changed.
            Int_Page_SelectBeforeIndex = Cmb_List.SelectedIndex

            'リスト番号
            'リスト全体
            If svalCliantInfo.Int_ExclusionStyle = ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE Then
                'パックしない
                Lbl_DataCount.Text = "0 / " & List_Csv.Count.ToString
            Else
                ' Pack mode counts only records not excluded; STYLE_LEAVE shows the total number
                ' of records.
                Lbl_DataCount.Text = "0 / " & IntCls_ListCsvVisibleCount.ToString
            End If

            'スクリーンショットボタン　設定
            Btn_ScreenShot.Enabled = False

            ' ListItem_Start is set only if at least one row was created in this rebuild; clicking
            ' it selects the first row on the page.
            If AddOneListItem_Arg_Inst.ListItem_Start IsNot Nothing Then
                AddOneListItem_Arg_Inst.ListItem_Start.PerformClick()
            End If

            SetExcelPictureNothing()
            ' With no pages left, the button states are refreshed because there is no row to
            ' click.
            If Cmb_List.Items.Count = 0 Then
                SetButtonEnabled()
            End If

        Catch ex As Exception

        Finally
            If Tempfile IsNot Nothing Then
                Tempfile.Dispose()
                Tempfile = Nothing
            End If
        End Try

    End Sub
    '--------------------------------------------------------------
    'リスト表示１アイテムの追加
    '   パラメータ　追加するアイテムの情報
    '   戻り値　なし
    '--------------------------------------------------------------
    Private Sub AddOneListItem(ByVal arg As AddOneListItem_Arg)
        'ファイル操作
        Dim Tempfile As New CYRIBEXFile

        Dim svalCliantInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

        Try

            ' The row is created before the file check; if either compared file is missing it is
            ' disposed, and no row is added or positioned.
            Dim ListBtn As New Zenvavex_Us_ListItem

            'コントロールサイズ調整
            ListBtn.FileReadWriteRetryCount = 0
            ListBtn.BackColor = SystemColors.Control
            ListBtn.P_Item.BackColor = SystemColors.Control

            ListBtn.Sample = True
            ListBtn(0) = arg.csv_Source_info.File1
            ListBtn(1) = arg.csv_Source_info.File2
            ListBtn.Sample = False
            ListBtn.Value = arg.csv_Source_info.dMatchShapes
            ' Both files must exist for the record to be shown.
            If Tempfile.IsFile(arg.csv_Source_info.File1) Then
                If Tempfile.IsFile(arg.csv_Source_info.File2) Then
                    '比較ファイルがある
                    ListBtn.Tag = arg.csv_Source_info
                    ' The row and its close button share one record reference, which
                    ' CloseButton_Click relies on to match them.
                    ListBtn.CloseButton.Tag = arg.csv_Source_info
                    AddHandler ListBtn.Click, AddressOf ListItem_Click
                    AddHandler ListBtn.CloseButton.Click, AddressOf CloseButton_Click

                    '配置
                    P_ListAll.Controls.Add(ListBtn)

                    ' PicList keeps the created rows in the same order they are added to the
                    ' panel; setItemBackColor and setClick_PicList work from it.
                    PicList.Add(ListBtn)
                    ' ChangeColorNo codes: 0 is the system colour, 2 is the red-threshold colour
                    ' and 3 is the yellow-threshold colour. setItemBackColor also maps 1 to
                    ' Int_Equal_FileCompare_FileColor, but this method never sets 1.
                    ListBtn.ChangeColorNo = 0
                    Dim Bln_backcolor_after As Boolean = False
                    ' The red threshold is checked first, and a red match blocks the yellow check.
                    ' Example with both enabled, red 0 and yellow 0.5: a value of 0 gives code 2,
                    ' 0.3 gives code 3 and 0.8 stays at code 0.
                    If svalCliantInfo.Bln_SelectColorRed_Value0 Then
                        If arg.csv_Source_info.dMatchShapes <= svalCliantInfo.Dbl_SelectColorRed_Value0 Then
                            '差異0    値以下
                            ListBtn.P_Item.BackColor = svalCliantInfo.Int_MatchShapes_0_FileColor
                            ListBtn.ChangeColorNo = 2
                            Bln_backcolor_after = True   '最後に色を上書きしないためのマーク
                        End If
                    Else
                        ' With red disabled, a value under the red threshold is reset to the
                        ' system colour, but the yellow check that follows can still recolour it.
                        If arg.csv_Source_info.dMatchShapes <= svalCliantInfo.Dbl_SelectColorRed_Value0 Then
                            '差異0    値以下
                            ListBtn.P_Item.BackColor = SystemColors.Control
                            ListBtn.ChangeColorNo = 0
                        End If
                    End If

                    If Bln_backcolor_after = False Then
                        If svalCliantInfo.Bln_SelectColorYellow_Value Then
                            If arg.csv_Source_info.dMatchShapes <= svalCliantInfo.Dbl_SelectColorYellow_Value Then
                                '差異0を超えるnm以下
                                ListBtn.P_Item.BackColor = svalCliantInfo.Int_MatchShapes_n_FileColor
                                ListBtn.ChangeColorNo = 3
                            End If
                        Else
                            ' With yellow disabled, a value under the yellow threshold is reset to
                            ' the system colour.
                            If arg.csv_Source_info.dMatchShapes <= svalCliantInfo.Dbl_SelectColorYellow_Value Then
                                '差異0を超えるnm以下
                                ListBtn.P_Item.BackColor = SystemColors.Control
                                ListBtn.ChangeColorNo = 0
                            End If
                        End If
                    End If

                    ListBtn.Left = 0
                    ListBtn.Top = arg.Int_Top
                    ' Int_Top is moved past this row. Example: Top 1 with a row height of 40 gives
                    ' 41 for the next row.
                    arg.Int_Top += ListBtn.Height
                    ListBtn.RefreshCtrl()

                    ' Only the first row created through this argument is kept as the one to click
                    ' after a page rebuild.
                    If arg.ListItem_Start Is Nothing Then
                        arg.ListItem_Start = ListBtn
                    End If
                Else
                    ListBtn.Dispose()
                End If
            Else
                ListBtn.Dispose()
            End If
        Catch ex As Exception
        Finally
            If Tempfile IsNot Nothing Then
                Tempfile.Dispose()
                Tempfile = Nothing
            End If
        End Try

    End Sub
    '--------------------------------------------------------------
    '背景色設定
    '   パラメータ
    '   戻り値　なし
    '--------------------------------------------------------------
    Private Sub setItemBackColor()
        ' Recolours every row after an option change, without rebuilding the list.
        Try
            Dim svalCliantInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
            Dim pic_end_idx As Integer = PicList.Count - 1
            ' If neither colour rule is enabled, every row gets the system colour and
            ' ChangeColorNo is left as it was.
            If svalCliantInfo.Bln_SelectColorRed_Value0 OrElse svalCliantInfo.Bln_SelectColorYellow_Value Then

                Dim list_item As Zenvavex_Us_ListItem
                Dim csv_Source_info As CSV_SOURCE_INFO
                'まず下色設定してから
                For pic_cnt = 0 To pic_end_idx
                    list_item = PicList.Item(pic_cnt)
                    csv_Source_info = CType(list_item.Tag, CSV_SOURCE_INFO)

                    ' The thresholds are evaluated in the same order as in AddOneListItem, so a
                    ' row whose value matches gets the same code in both places.
                    Dim Bln_backcolor_after As Boolean = False
                    If svalCliantInfo.Bln_SelectColorRed_Value0 Then
                        If csv_Source_info.dMatchShapes <= svalCliantInfo.Dbl_SelectColorRed_Value0 Then
                            '差異0    値以下
                            list_item.P_Item.BackColor = svalCliantInfo.Int_MatchShapes_0_FileColor
                            list_item.ChangeColorNo = 2
                            Bln_backcolor_after = True   '最後に色を上書きしないためのマーク
                        End If
                    Else
                        If csv_Source_info.dMatchShapes <= svalCliantInfo.Dbl_SelectColorRed_Value0 Then
                            '差異0    値以下
                            list_item.P_Item.BackColor = SystemColors.Control
                            list_item.ChangeColorNo = 0
                        End If
                    End If

                    If Bln_backcolor_after = False Then
                        If svalCliantInfo.Bln_SelectColorYellow_Value Then
                            If csv_Source_info.dMatchShapes <= svalCliantInfo.Dbl_SelectColorYellow_Value Then
                                '差異0を超えるnm以下
                                list_item.P_Item.BackColor = svalCliantInfo.Int_MatchShapes_n_FileColor
                                list_item.ChangeColorNo = 3
                            End If
                        Else
                            If csv_Source_info.dMatchShapes <= svalCliantInfo.Dbl_SelectColorYellow_Value Then
                                '差異0を超えるnm以下
                                list_item.P_Item.BackColor = SystemColors.Control
                                list_item.ChangeColorNo = 0
                            End If
                        End If
                    End If
                    ' The final colour always comes from ChangeColorNo. A row whose value matched
                    ' no threshold keeps its earlier code, including 1, and is painted with that
                    ' code's colour.
                    Select Case list_item.ChangeColorNo
                        Case 0
                            list_item.P_Item.BackColor = SystemColors.Control
                        Case 1
                            list_item.P_Item.BackColor = svalCliantInfo.Int_Equal_FileCompare_FileColor
                        Case 2
                            list_item.P_Item.BackColor = svalCliantInfo.Int_MatchShapes_0_FileColor
                        Case 3
                            list_item.P_Item.BackColor = svalCliantInfo.Int_MatchShapes_n_FileColor
                    End Select
                Next
            Else
                Dim pic_cnt As Integer
                For pic_cnt = 0 To pic_end_idx
                    ' Only the panel colour is reset here; ChangeColorNo keeps its earlier value.
                    PicList.Item(pic_cnt).P_Item.BackColor = SystemColors.Control
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub
    '--------------------------------------------------------------
    'ファイルメニュー　ドロップダウン開始
    '   パラメータ　System.Object, System.EventArgs) 
    '   戻り値　なし
    '--------------------------------------------------------------
    Private Sub TSMI_File_DropDownOpened(ByVal sender As System.Object, e As System.EventArgs) Handles TSMI_File.DropDownOpened
        Try
            ' Picture numbers start at 1, so both -1 (nothing selected) and 0 disable the print
            ' item.
            TSMI_PrtScr01.Enabled = Int_Detail_PictureNo > 0    '1からスタート

        Catch ex As Exception

        End Try
    End Sub
    '----------------------------
    'CSVファイル選択
    '----------------------------
    Private Sub TSMI_CSV_File_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSMI_CSV_File.Click
        Try

            'セッティングデータ取得
            Dim svalCliantInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            'ユーザー選択　ファイル選択
            Dim Str_filter As String = "CSV ファイル (*.csv)|*.csv"

            ' The dialog starts from the CSV path saved in the settings. The chosen path is stored
            ' in both sCSvFilePath and CsOsidInfo.sResultFilePath before the background read
            ' starts.
            Using dl As New OpenFileDialog()
                With dl
                    .Filter = Str_filter
                    .FileName = svalCliantInfo.Str_Result_CsvFile
                    If .ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                        sCSvFilePath = .FileName
                        CsOsidInfo.sResultFilePath = sCSvFilePath

                        ReadCsvFile_Background()
                    End If
                End With
            End Using

        Catch ex As Exception

        End Try
    End Sub
    '----------------------------
    '印刷
    '----------------------------
    Private Sub TSMI_PrtScr01_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TSMI_PrtScr01.Click
        Try
            ' Printing reuses the screenshot handler, including its file dialog.
            Call Btn_ScreenShot.PerformClick()  'スクリーンショットボタン

        Catch ex As Exception

        End Try
    End Sub
    '----------------------------
    '閉じる　クリック
    '----------------------------
    Private Sub TSMI_File_Close_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TSMI_File_Close.Click
        Me.Close()
    End Sub
    '----------------------------
    '表示メニュー　開始
    '----------------------------
    Private Sub TSMI_View_DropDownOpened(ByVal sender As System.Object, e As EventArgs) Handles TSMI_View.DropDownOpened
        ' The flag is set by each exclusion and cleared by "show all".
        Try
            '「リストの写真をすべて表示」
            TSMI_View_ItemAllVisible.Enabled = Bln_TSMI_View_ItemAllVisible_Enabled
        Catch ex As Exception

        End Try
    End Sub
    '----------------------------
    '表示
    '----------------------------
    Private Sub TSMI_View_Csv_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TSMI_View_Csv.Click

    End Sub
    '----------------------------
    'リストの写真をすべて表示
    '----------------------------
    Private Sub TSMI_View_ItemAllVisible_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TSMI_View_ItemAllVisible.Click
        ' Re-shows every excluded record after the user confirms.
        Try

            '念のため、確認
            Dim Style_Result As Integer

            ' Any answer other than Yes leaves every record excluded.
            Style_Result = CYRIBEXMsgBox("除外した画像を再表示します。" & vbCrLf &
                                     "よろしいですか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing)

            If Style_Result = DialogResult.Yes Then
                '全除外を許可 
                IntCls_ListCsvVisibleCount = 0
                Dim i As Integer
                For i = 0 To List_Csv.Count - 1
                    List_Csv.Item(i).bVisible = True
                    IntCls_ListCsvVisibleCount += 1
                Next
                Bln_TSMI_View_ItemAllVisible_Enabled = False

                ' Pack mode has moved indices between pages, so the pages are rebuilt from
                ' scratch; STYLE_LEAVE pages are fixed ranges and need no rebuild.
                If ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_ExclusionStyle = ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_PACK Then
                    'パックする場合
                    '全ページ作り直し
                    setPageList(True)
                End If

                'ページ情報とリスト情報が相関するためリセット
                Int_Page_SelectBeforeIndex = -1
                ' Called directly because the combo index may not change, which would not raise
                ' SelectedIndexChanged.
                Cmb_List_SelectedIndexChanged_Sub()
            End If
        Catch ex As Exception

        End Try
    End Sub
    '----------------------------
    'オプション
    '----------------------------
    Private Sub TSMI_Option_Click(ByVal sender As System.Object, e As System.EventArgs) Handles TSMI_Option.Click
        Try

            'セッティングデータ取得
            Dim svalCliantInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            Using Dlg As New Dialog_Option
                ' The settings are snapshotted before the dialog, so any change the dialog makes
                ' to svalCliantInfo can be detected afterwards.
                Dim BeforeListDisp_DispData As Integer
                Dim BeforeListDisp_CheckValue As Double
                Dim Bln_SelectColorRed_Value0 As Boolean
                Dim Dbl_SelectColorRed_Value0 As Double
                Dim Bln_SelectColorYellow_Value As Boolean
                Dim Dbl_SelectColorYellow_Value As Double

                Dlg.CallSStyle = Dialog_Option.CallSourceStyle.Style_ViewResult
                '変更前の値を控える
                BeforeListDisp_DispData = svalCliantInfo.Int_ListDisp_DispData
                BeforeListDisp_CheckValue = svalCliantInfo.Dbl_ListDisp_CheckValue

                '色変更記憶
                Bln_SelectColorRed_Value0 = svalCliantInfo.Bln_SelectColorRed_Value0
                Dbl_SelectColorRed_Value0 = svalCliantInfo.Dbl_SelectColorRed_Value0
                Bln_SelectColorYellow_Value = svalCliantInfo.Bln_SelectColorYellow_Value
                Dbl_SelectColorYellow_Value = svalCliantInfo.Dbl_SelectColorYellow_Value
                ' Nothing is re-read or recoloured unless the dialog returns OK.
                If Dlg.ShowDialog = DialogResult.OK Then
                    Dim Bln_Disposed_DispData_Ok As Boolean = False

                    'あらかじめ処理終了してある場合　設定
                    '   “表示対象”　または　“与える調査結果値の基準”　が変わった場合、比較画像または写真の状況が変わる可能性あり
                    '   比較後に "比較条件”の変更も削除測定書の作成に使われるため変更できない
                    If BeforeListDisp_DispData <> svalCliantInfo.Int_ListDisp_DispData OrElse
                       BeforeListDisp_CheckValue <> svalCliantInfo.Dbl_ListDisp_CheckValue Then
                        If CYRIBEXMsgBox("リスト表示の条件が変更されました。" & vbCrLf &
                                     "調査結果を読み直します。" & vbCrLf &
                                     "よろしいですか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.Yes Then
                            ReadCsvFile()
                            If PicList.Count > 0 Then
                                ' After the reload, the row at IntCls_PicList_SelectIndex is
                                ' clicked so a picture is displayed again.
                                PicList.Item(IntCls_PicList_SelectIndex).PerformClick()
                            End If
                            Bln_Disposed_DispData_Ok = True 'OK
                        End If
                    End If

                    ' If the CSV was re-read, the recolour is skipped because the new rows were
                    ' already coloured by AddOneListItem.
                    If Bln_Disposed_DispData_Ok = False Then
                        If Bln_SelectColorRed_Value0 = svalCliantInfo.Bln_SelectColorRed_Value0 AndAlso
                           Bln_SelectColorYellow_Value = svalCliantInfo.Bln_SelectColorYellow_Value AndAlso
                           Dbl_SelectColorRed_Value0 = svalCliantInfo.Dbl_SelectColorRed_Value0 AndAlso
                           Dbl_SelectColorYellow_Value = svalCliantInfo.Dbl_SelectColorYellow_Value Then
                            ' When none of the four colour settings changed, the handler stops
                            ' without touching the rows.
                            Exit Try
                        End If

                        ' Rows are recoloured in place when only the colour settings changed, or
                        ' when the user declined the reload.
                        setItemBackColor()
                    End If
                End If

            End Using


        Catch ex As Exception

        End Try
    End Sub
    '-------------------------------------------------
    '可用　Frm_ViewResult
    '-------------------------------------------------
    Friend Sub setEnabled_Background(BlnVal_Enabled As Boolean)
        ' From a worker thread the call is marshalled to setEnabled_Background_Call, which toggles
        ' only the screenshot button. The menu and panel lines below run only when this is called
        ' on the UI thread.
        If Me.InvokeRequired Then
            Me.Invoke(New setEnabled_ToolStripProgressBar1_Delegate(AddressOf setEnabled_Background_Call), New Object() {BlnVal_Enabled})
            Exit Sub
        End If

        ' Turns the file, print, view and tool menus, the CSV path box and the split container on
        ' or off together.
        TSMI_CSV_File.Enabled = BlnVal_Enabled
        TSMI_PrtScr01.Enabled = BlnVal_Enabled
        TSMI_View.Enabled = BlnVal_Enabled
        TSMI_Tool.Enabled = BlnVal_Enabled
        Txt_Csv_File.Enabled = BlnVal_Enabled
        SC_All.Enabled = BlnVal_Enabled
    End Sub
    Friend Sub setEnabled_Background_Call(BlnVal_Enabled As Boolean)
        '出力中でも保存OK
        setEnabled_BtnScreenShot(BlnVal_Enabled)
    End Sub
    '-------------------------------------------------
    'Frm_ViewResult.ToolStripStatusLabel
    '-------------------------------------------------
    Friend Sub setText_ToolStripStatusLabel1(StrVal_Text As String)
        ' Each setter follows the same pattern: off the UI thread it Invokes its _Call wrapper,
        ' which calls the setter again on the UI thread where InvokeRequired is False. Invoke
        ' waits until the update has run.
        If Me.InvokeRequired Then
            Me.Invoke(New setText_ToolStripStatusLabel1_Delegate(AddressOf setText_ToolStripStatusLabel1_Call), New Object() {StrVal_Text})
            Exit Sub
        End If
        ToolStripStatusLabel1.Text = StrVal_Text
    End Sub
    Friend Sub setText_ToolStripStatusLabel1_Call(StrVal_Text As String)
        setText_ToolStripStatusLabel1(StrVal_Text)
    End Sub
    '-------------------------------------------------
    'Frm_ViewResult.ToolStripProgressBar
    '-------------------------------------------------
    Friend Sub setEnabled_ToolStripProgressBar1(BlnVal_Enabled As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New setEnabled_ToolStripProgressBar1_Delegate(AddressOf setEnabled_ToolStripProgressBar1_Call), New Object() {BlnVal_Enabled})
            Exit Sub
        End If
        ' The progress bar is enabled and shown together, or disabled and hidden together.
        ToolStripProgressBar1.Enabled = BlnVal_Enabled
        ToolStripProgressBar1.Visible = BlnVal_Enabled
    End Sub
    Friend Sub setEnabled_ToolStripProgressBar1_Call(BlnVal_Enabled As Boolean)
        setEnabled_ToolStripProgressBar1(BlnVal_Enabled)
    End Sub
    '-------------------------------------------------
    'リスト０番目(ボタンクリックイベント発行)
    '-------------------------------------------------
    Friend Sub setClick_PicList()
        ' Marshalled to the UI thread through a parameterless MethodInvoker.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf setClick_PicList_Call))
            Exit Sub
        End If

        ' Selects the first row after a load; with no rows, the picture display is cleared and the
        ' button states are refreshed instead.
        If PicList.Count > 0 Then
            IntCls_PicList_SelectIndex = 0
            PicList.Item(IntCls_PicList_SelectIndex).PerformClick()

        Else
            'エラー　操作無し　　（空の写真が表示された状態）
            SetExcelPictureNothing()

            SetButtonEnabled()
        End If
    End Sub
    Friend Sub setClick_PicList_Call()
        setClick_PicList()
    End Sub
    '-------------------------------------------------
    ' Frm_ViewResult.Btn_ScreenshotボタンEnableフラグ
    '-------------------------------------------------
    Friend Sub setEnabled_BtnScreenShot(BlnVal_Enabled As Boolean)
        If Me.InvokeRequired Then
            Me.Invoke(New setEnabled_BtnScreenShot_Delegate(AddressOf setEnabled_BtnScreenShot_Call), New Object() {BlnVal_Enabled})
            Exit Sub
        End If
        Btn_ScreenShot.Enabled = BlnVal_Enabled
    End Sub
    Friend Sub setEnabled_BtnScreenShot_Call(BlnVal_Enabled As Boolean)
        setEnabled_BtnScreenShot(BlnVal_Enabled)
    End Sub
    '-------------------------------------------------
    'Txt_Csv_File.Textセット
    '-------------------------------------------------
    Friend Sub setText_TxtCsvFile(StrVal_Text As String)
        ' Lets a background read show the CSV path in Txt_Csv_File without touching the control
        ' from the worker thread.
        If Me.InvokeRequired Then
            Me.Invoke(New setText_TxtCsvFile_Delegate(AddressOf setText_TxtCsvFile_Call), New Object() {StrVal_Text})
            Exit Sub
        End If
        Txt_Csv_File.Text = StrVal_Text
    End Sub
    Friend Sub setText_TxtCsvFile_Call(StrVal_Text As String)
        setText_TxtCsvFile(StrVal_Text)
    End Sub
End Class
