' Loads a comparison-result CSV into the results screen, splits it into pages, shows a selected
' result pair, and opens the related Excel workbook. ReadCsvFile first saves the previous list's
' hidden/visible flags through saveViewInfo, then reads and filters the rows into List_Csv and
' sorts them by dMatchShapes. It then reapplies the flags stored in the XML beside the CSV and
' finally calls setPageList to fill Cmb_List. Clicking a list item runs ListItem_Click, which
' loads both images of that row into zenvavexUcExcelPicture and updates the counters.
' BlnCls_DataRead_Stop is checked between stages so that a load can be abandoned part way.
Option Explicit On
Imports System.Text
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports CsOSIDLibrary

''' <summary>
''' 調査結果表示画面パーシャルクラス
''' </summary>
''' <remarks></remarks>
Partial Public Class Frm_ViewResult
    Inherits System.Windows.Forms.Form

#Region "リスト表示"
#Region "CSVファイル読込"
    ''' <summary>
    ''' CSVファイル読込
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadCsvFile()
        ' Runs before List_Csv is cleared, so the flags of the list that is still shown are
        ' written to that list's own XML path (Str_NowViewFilePath).
        saveViewInfo()

        ' A stop request here leaves the previous list, page size and selection untouched, because
        ' nothing has been reset yet.
        If BlnCls_DataRead_Stop Then
            Exit Sub
        End If

        Dim CsOKClientAppInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        '1ページの表示件数セット
        IntCls_ViewResult_ListMaxCount = CsOKClientAppInfo.Int_ViewResult_ListMaxCount

        '選択ライン番号初期化
        IntCls_PicList_SelectIndex = 0

        ' Re-enabled further down only when some loaded row turns out to be hidden.
        Bln_TSMI_View_ItemAllVisible_Enabled = False

        Dim zenvavexFile As New CYRIBEXFile()

        IntCls_ListCsvVisibleCount = 0   '表示件数

        ' -1 means no detail picture is selected; ListItem_Click sets it again on the next click.
        Int_Detail_PictureNo = -1

        '画像再表示ボタン非表示
        setEnabled_BtnScreenShot(False)

        Try
            '文字コード設定
            Try
                ' Registering the code-pages provider makes encodings such as Shift_JIS available
                ' to GetEncoding. If the configured code page is unknown, the catch swallows the
                ' error and Enc_CsvEncodeing keeps whatever value it already had. The Finally step
                ' copies that value to Cs_osid_info either way.
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                CsOKClientAppInfo.Enc_CsvEncodeing = System.Text.Encoding.GetEncoding(CsOKClientAppInfo.Int_CsvEncodeing)
            Catch ex As Exception

            Finally
                Cs_osid_info.encoding_csv = CsOKClientAppInfo.Enc_CsvEncodeing
            End Try

            ' An empty path falls back to the result file path of the current run.
            If sCSvFilePath = "" Then
                sCSvFilePath = Cs_osid_info.sResultFilePath
            End If
            setText_TxtCsvFile(sCSvFilePath)

            Dim zenvavexFile2 As New CYRIBEXFile()
            sCSvFileFolderPath = zenvavexFile2.GetFolderPath(sCSvFilePath, True)
            zenvavexFile2.Dispose()
            zenvavexFile2 = Nothing

            ' The list is reused rather than replaced, so any code holding the same List_Csv
            ' reference sees it emptied here.
            If List_Csv Is Nothing Then
                List_Csv = New List(Of CSV_SOURCE_INFO)()
            Else
                List_Csv.Clear()
            End If
            ' While this is empty, saveViewInfo writes nothing, so a load that is stopped from
            ' here on cannot overwrite any XML. The path is set again only after the flags have
            ' been rebuilt.
            Str_NowViewFilePath = ""

            If BlnCls_DataRead_Stop Then
                Exit Sub
            End If

            '2行目以降を読み込み
            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(sCSvFilePath, CsOKClientAppInfo.Enc_CsvEncodeing)
                ' TextFieldParser handles quoted fields, so a comma inside quotes stays part of
                ' its field.
                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.SetDelimiters(",")

                Try
                    ' The first record is read and discarded as the header. An empty file makes
                    ' ReadFields return Nothing, EndOfData is already true, and the list stays
                    ' empty.
                    Dim currentRow As String() = MyReader.ReadFields() 'ヘッダー行として処理

                    ' Starts at 2 because the header is row 1, so iRowNo keeps the row number of
                    ' the source file.
                    Dim iRowCount As Integer = 2
                    Dim csv_source_info_add As CSV_SOURCE_INFO = Nothing
                    Dim bAdd As Boolean

                    'フィールドの終端までループ
                    While MyReader.EndOfData = False
                        ' Exit Sub inside the Using still disposes the parser, and the outer
                        ' Finally still disposes zenvavexFile.
                        If BlnCls_DataRead_Stop Then
                            Exit Sub
                        End If

                        'フィールドを読み込む
                        currentRow = MyReader.ReadFields()
                        csv_source_info_add = New CSV_SOURCE_INFO()

                        ' If a conversion throws, the catch below is empty, so the row is still
                        ' added with the fields set so far and the rest left at their defaults.
                        Try
                            ' Columns are 1-based. A row with only six fields gives "" for columns
                            ' 7 and 8, and those empty strings go to CBool2 and ConvertDouble.
                            csv_source_info_add.iRowNo = iRowCount
                            csv_source_info_add.File1 = getRowData(1, currentRow)
                            csv_source_info_add.ExcelFile1 = getRowData(2, currentRow)
                            csv_source_info_add.Sheet1 = getRowData(3, currentRow)
                            csv_source_info_add.File2 = getRowData(4, currentRow)
                            csv_source_info_add.ExcelFile2 = getRowData(5, currentRow)
                            csv_source_info_add.Sheet2 = getRowData(6, currentRow)
                            csv_source_info_add.bFileCompare = CBool2(getRowData(7, currentRow), False)
                            csv_source_info_add.dMatchShapes = ConvertDouble(getRowData(8, currentRow))

                        Catch ex As Exception

                        End Try

                        bAdd = True
                        ' With display mode 1, rows whose similarity is above the check value are
                        ' skipped. For example, with a check value of 0.5, a row of 0.7 is dropped
                        ' and a row of 0.5 is kept. iRowCount still advances, so the row numbers
                        ' of kept rows match the file.
                        If CsOKClientAppInfo.Int_ListDisp_DispData = 1 Then
                            If CsOKClientAppInfo.Dbl_ListDisp_CheckValue < csv_source_info_add.dMatchShapes Then
                                bAdd = False
                            End If
                        End If

                        If bAdd Then
                            List_Csv.Add(csv_source_info_add)
                        End If
                        iRowCount += 1
                    End While

                Catch ex As Exception
                    ' A parse error ends reading, but the rows loaded so far stay in List_Csv, and
                    ' loading continues with them after the Using block.
                    CYRIBEXMsgBox("データ読込エラー" & vbCrLf _
                              & "読込データ件数：" & List_Csv.Count & vbCrLf & ex.Message, MessageBoxButtons.OK, CstClsStr_SystemName, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)

                    ' After an error the page size falls back to 50 rows instead of the configured
                    ' value.
                    IntCls_ViewResult_ListMaxCount = 50
                End Try
            End Using

            If BlnCls_DataRead_Stop Then
                Exit Sub
            End If

            '表示情報読込み
            Dim strParentFolder As String = zenvavexFile.GetFolderPath(sCSvFilePath, True)
            ' The file name is appended directly to the folder string returned with True, so the
            ' view-state XML sits in the same folder as the CSV.
            strParentFolder = strParentFolder & "調査結果表示.xml"

            'CSVから読込したデータを類似度でソート
            List_Csv.Sort(AddressOf CompareByMatchShapes)

            If BlnCls_DataRead_Stop Then
                Exit Sub
            End If

            ' Fills _zenvavexResultViewInfo, including Str_ViewInfo, from the XML. Str_ViewInfo
            ' holds one character per sorted row: "0" for visible, "1" for hidden.
            _zenvavexResultViewInfo.ReadViewInfo(strParentFolder, _zenvavexResultViewInfo)

            If List_Csv.Count > 0 Then
                ' Pads with "0" and then cuts to the row count, so missing flags count as visible
                ' and extra flags are dropped. Example: a stored "01" with 3 rows becomes "01000"
                ' and then "010", so rows 1 and 3 are shown and row 2 is hidden.
                _zenvavexResultViewInfo.Str_ViewInfo = _zenvavexResultViewInfo.Str_ViewInfo & "".PadLeft(List_Csv.Count, "0"c)
                _zenvavexResultViewInfo.Str_ViewInfo = _zenvavexResultViewInfo.Str_ViewInfo.Substring(0, List_Csv.Count)
                For i As Integer = 0 To List_Csv.Count - 1
                    Dim csv_info As CSV_SOURCE_INFO = List_Csv(i)
                    ' iViewDataNo is the 1-based position after sorting, not the CSV row number
                    ' (that is iRowNo).
                    csv_info.iViewDataNo = i + 1

                    csv_info.bVisible = (ConvertInteger(_zenvavexResultViewInfo.Str_ViewInfo.Substring(i, 1)) = 0)
                    If csv_info.bVisible = False Then
                        Bln_TSMI_View_ItemAllVisible_Enabled = True
                    Else
                        IntCls_ListCsvVisibleCount += 1

                    End If
                Next
                ' Called only when rows exist, because changeFilePath reads List_Csv(0).
                changeFilePath(sCSvFilePath)
            End If
            ' Set even when no rows were loaded, so the next saveViewInfo targets this CSV's XML.
            ' saveViewInfo itself still writes nothing while the list is empty.
            Str_NowViewFilePath = strParentFolder

            If BlnCls_DataRead_Stop Then
                Exit Sub
            End If

            ' Builds the page combo. With its default argument it also selects a page, which shows
            ' that page.
            setPageList()

        Catch ex As Exception

        Finally
            If zenvavexFile IsNot Nothing Then
                zenvavexFile.Dispose()
                zenvavexFile = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' 特殊実行情報セット
    ''' </summary>
    ''' <param name="csv_source_info_para"></param>
    ''' <param name="Str_SpecialRun"></param>
    ''' <remarks></remarks>
    Private Sub setSpecialRunInfo(ByRef csv_source_info_para As CSV_SOURCE_INFO, ByVal Str_SpecialRun As String)
        ' Parses entries of the form "name:value:count" separated by ";". The gamma fields are
        ' reset first, so an empty string or an entry without a match leaves them at 0.
        Try
            With csv_source_info_para
                .dGanmaCorrectionValue = 0
                .iGanmaCount = 0

                If String.IsNullOrEmpty(Str_SpecialRun) = False Then
                    Dim strTemp As String() = Str_SpecialRun.Split(";")
                    Dim strItem As String()
                    ' Empty pieces, such as those from a trailing ";", are skipped. When several
                    ' matching entries appear, the last one wins.
                    For i As Integer = 0 To strTemp.Length - 1

                        If String.IsNullOrEmpty(strTemp(i)) = False Then
                            strItem = strTemp(i).Split(":")

                            'ガンマ補正の回数を取得
                            If strItem(0) = ZENVAVEX_SPECIAL_RUN_TYPE.Gamma_Correction_No1.ToString Then
                                If strItem.Length >= 3 Then
                                    .dGanmaCorrectionValue = ConvertDouble(strItem(1))
                                    .iGanmaCount = ConvertInteger(strItem(2))
                                End If
                            End If
                        End If
                    Next
                End If
            End With

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' パスを変更できる場合ファイルパスを変更
    ''' </summary>
    ''' <param name="CSVFilePath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function changeFilePath(ByVal CSVFilePath As String) As Boolean
        ' Relocates the image paths when the CSV has been moved away from the result folder it was
        ' made in. Only the first row's File1 is tested, and the prefix found from it is then
        ' applied to every row.
        Dim zenvavexFile As New CYRIBEXFile()

        Try
            Dim csvInfo As CSV_SOURCE_INFO = List_Csv(0)
            If zenvavexFile.IsFile(csvInfo.File1) = False Then
                ' The new root is the folder that holds the CSV.
                Dim strBasePath As String = zenvavexFile.GetFolderPath(CSVFilePath, False)
                Dim strFile As String = zenvavexFile.GetFileName(csvInfo.File1)
                Dim strFileNameFoldr As String = zenvavexFile.GetFolderPath(csvInfo.File1, False)
                ' Splits the image's stored folder into its parts, so that trailing parts can be
                ' joined onto the new root.
                Dim strFoldr As String() = strFileNameFoldr.Split(IO.Path.DirectorySeparatorChar)

                Dim strPath1 As String = strBasePath & IO.Path.DirectorySeparatorChar & strFile
                If zenvavexFile.IsFile(csvInfo.File1) = False Then
                    Dim bln As Boolean = False
                    Dim j As Integer = strFoldr.Length - 1
                    Dim k As Integer = 0
                    ' Tries root\file first, then adds one more trailing folder part on each pass,
                    ' and stops at the first candidate that exists. Example: with the CSV in
                    ' D:\new and File1 = C:\old\run\img\a.png, the tries are D:\new\a.png, then
                    ' D:\new\img\a.png, then D:\new\run\img\a.png, and so on. The tries end once
                    ' every part has been used.
                    While True
                        If zenvavexFile.IsFile(strPath1) = True Then
                            bln = True
                            Exit While
                        End If

                        If j < 0 Then
                            Exit While
                        End If
                        strPath1 = strBasePath
                        ' k counts the parts appended to the candidate that is about to be tested.
                        ' When a candidate is found, k tells how many trailing parts of the old
                        ' folder also exist under the new root.
                        k = 0
                        For i As Integer = j To strFoldr.Length - 1
                            strPath1 = strPath1 & IO.Path.DirectorySeparatorChar & strFoldr(i)
                            k = k + 1
                        Next
                        strPath1 = strPath1 & IO.Path.DirectorySeparatorChar & strFile

                        j = j - 1
                    End While

                    If bln = True Then
                        Dim strTemp As String = strFileNameFoldr
                        ' Removes those k trailing parts from the stored folder, which leaves the
                        ' old root prefix that the new root replaces.
                        For i As Integer = 0 To k - 1
                            strTemp = zenvavexFile.CutLastPath(strTemp)
                        Next

                        If CYRIBEXMsgBox("選択したCSVファイルのデータは、調査結果のフォルダーが、" & vbCrLf _
                                     & "「" & strTemp & "」です。" & vbCrLf & vbCrLf _
                                     & "調査結果のフォルダーを「" & strBasePath & "」に切り替えて表示しますか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.Yes Then
                            ' Each row's path keeps everything after the old root and gets the new
                            ' root in front of it. Only File1 and File2 are rewritten. The Excel
                            ' paths keep their stored values, and nothing changes if the user
                            ' answers No.
                            Dim base2org As Integer = strTemp.Length

                            For i As Integer = 0 To List_Csv.Count - 1
                                Dim csvinfo2 As CSV_SOURCE_INFO = List_Csv(i)
                                csvinfo2.File1 = strBasePath & csvinfo2.File1.Substring(base2org)
                                csvinfo2.File2 = strBasePath & csvinfo2.File2.Substring(base2org)
                            Next

                        End If
                    End If
                End If
            End If

        Catch ex As Exception

        Finally
            If zenvavexFile IsNot Nothing Then
                zenvavexFile.Dispose()
                zenvavexFile = Nothing
            End If

        End Try
    End Function

    ''' <summary>
    ''' Lets setPageList be called again through Invoke with a single boxed argument.
    ''' </summary>
    Friend Sub setPageList_Call(ByVal BlnPara_SelectItem As Boolean)
        setPageList(BlnPara_SelectItem)
    End Sub
    ''' <summary>
    ''' ページリストセット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setPageList(Optional ByVal BlnPara_SelectItem As Boolean = True)

        ' When called from a worker thread, the call is re-run on the UI thread through
        ' setPageList_Call, and this call then returns.
        If Me.InvokeRequired Then
            Me.Invoke(New setPageList_Delegate(AddressOf setPageList_Call), New Object() {BlnPara_SelectItem})
            Exit Sub
        End If

        Try
            ' Clearing the items also clears the selection before the pages are rebuilt.
            Cmb_List.Items.Clear()

            Dim CsOKClientAppInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            Dim intBefortSelectiIndex As Integer = -1
            ' Index of the last row. It is -1 for an empty list, which skips all page building and
            ' leaves the combo empty.
            Dim intTameVal As Integer = List_Csv.Count - 1

            If intTameVal >= 0 Then

                ' In STYLE_LEAVE mode, hidden rows keep their places, and pages are fixed index
                ' ranges over the whole list.
                If CsOKClientAppInfo.Int_ExclusionStyle = ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE Then
                    Dim intPageMaxNo As Integer = 0

                    If intTameVal = 0 Then
                        intPageMaxNo = 1
                    Else
                        ' Example: 120 rows with 50 per page gives intTameVal = 119 and ceil(119 /
                        ' 50) = 3 pages.
                        intPageMaxNo = CInt(Math.Ceiling(intTameVal / IntCls_ViewResult_ListMaxCount))
                    End If

                    ' Page names are right-aligned to one more than the digit count of the last
                    ' page number, so "1" through "3" are padded to width 2.
                    Dim intStrLength As Integer = intPageMaxNo.ToString.Length + 1


                    Dim intAllDataCount As Integer = intTameVal
                    Dim tmp As Zenvavex_Cmb_Item
                    For i As Integer = 0 To intPageMaxNo - 1
                        tmp = New Zenvavex_Cmb_Item()
                        tmp.Name = (i + 1).ToString.PadLeft(intStrLength)
                        tmp.PageNo = i
                        tmp.ItemStartIndex = (i * IntCls_ViewResult_ListMaxCount)
                        ' Continuing the 120-row example: page 0 covers 0–49 and 69 rows remain,
                        ' page 1 covers 50–99 and 19 remain, and page 2 covers 100 to 100 + 19 =
                        ' 119. For a single page, the end is intTameVal itself, which is the last
                        ' index.
                        If intAllDataCount > IntCls_ViewResult_ListMaxCount Then
                            tmp.ItemEndIndex = tmp.ItemStartIndex + IntCls_ViewResult_ListMaxCount - 1
                        Else
                            If i = 0 Then
                                tmp.ItemEndIndex = intAllDataCount
                            Else
                                tmp.ItemEndIndex = tmp.ItemStartIndex + intAllDataCount
                            End If

                        End If

                        intAllDataCount = intAllDataCount - IntCls_ViewResult_ListMaxCount


                        Cmb_List.Items.Add(tmp)
                    Next

                    'リストアイテム番号セット
                    For i As Integer = 0 To List_Csv.Count - 1
                        If List_Csv(i).bVisible = True Then
                            For j As Integer = 0 To Cmb_List.Items.Count - 1
                                Dim tempItem As Zenvavex_Cmb_Item = Cmb_List.Items(j)
                                If tempItem.ItemStartIndex <= i AndAlso i <= tempItem.ItemEndIndex Then
                                    intBefortSelectiIndex = j
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
                Else

                    ' In the other exclusion style, pages are lists of row indexes. In this branch
                    ' only rows with bVisible set are collected, so hidden rows take no slot.
                    Dim itemindex As Integer = 0

                    zenvavexPicListDispInfo.IntCls_PicList_AfterVisibleIndex = -1
                    zenvavexPicListDispInfo.IntCls_PicList_SelectIndex = -1
                    zenvavexPicListDispInfo.IntCls_PicList_BeforeVisibleIndex = -1
                    zenvavexPicListDispInfo.IntCls_PicList_AfterVisibleIndex = -1

                    Dim tmp As Zenvavex_Cmb_Item = Nothing
                    For i As Integer = 0 To intTameVal

                        If List_Csv(i).bVisible OrElse CsOKClientAppInfo.Int_ExclusionStyle = ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE Then
                            If tmp Is Nothing Then
                                tmp = New Zenvavex_Cmb_Item()
                            End If

                            tmp.List_ItemIndex.Add(i)
                            ' A page is closed each time it reaches the page size. Example: 7
                            ' visible rows with 3 per page gives pages of 3, 3 and 1 rows, named
                            ' with width 6.
                            If tmp.List_ItemIndex.Count >= IntCls_ViewResult_ListMaxCount Then
                                tmp.Name = (itemindex + 1).ToString.PadLeft(6)

                                tmp.PageNo = itemindex
                                itemindex = itemindex + 1
                                tmp.SelectIndex = -1

                                ' A new item built from tmp is added, and tmp is then dropped, so
                                ' the next visible row starts a fresh page.
                                Cmb_List.Items.Add(New Zenvavex_Cmb_Item(tmp))
                                tmp = Nothing
                            End If
                        End If
                    Next

                    ' Adds the last, partly filled page.
                    If tmp IsNot Nothing Then
                        tmp.Name = (itemindex + 1).ToString.PadLeft(6)
                        tmp.PageNo = itemindex
                        itemindex = itemindex + 1
                        tmp.SelectIndex = -1

                        Cmb_List.Items.Add(New Zenvavex_Cmb_Item(tmp))
                        tmp = Nothing
                    End If

                    ' When every row is hidden, no page exists, so the result list is emptied here
                    ' instead of through a page change.
                    If Cmb_List.Items.Count = 0 Then
                        clearPicList()
                    End If
                End If

                If BlnPara_SelectItem = True Then
                    If intBefortSelectiIndex = -1 Then
                        intBefortSelectiIndex = 0
                    End If

                    ' Selecting the same index again raises no change event. Moving away from 0
                    ' first makes sure that choosing page 0 below still reloads the list.
                    If Cmb_List.SelectedIndex = 0 Then
                        Cmb_List.SelectedIndex = -1
                    End If

                    Int_Page_SelectBeforeIndex = -1

                    ' The selection is applied only when that page exists, so an empty combo stays
                    ' unselected.
                    If Cmb_List.Items.Count - 1 >= intBefortSelectiIndex Then
                        Cmb_List.SelectedIndex = intBefortSelectiIndex
                    End If


                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' リストの行データ１データの値を取得
    ''' </summary>
    ''' <param name="index">「１」始まり</param>
    ''' <param name="row">対象行</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function getRowData(ByVal index As Integer, ByVal row As String()) As String
        ' index is 1-based. A row that is too short gives "". A Nothing row throws inside the Try
        ' and also gives "".
        Dim ret As String = ""

        Try
            If row.Length >= index Then
                ret = row(index - 1)
            End If
        Catch ex As Exception

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Sorts by ascending dMatchShapes, and equal values compare as 0. List.Sort is not stable, so
    ''' rows with equal values have no fixed order among themselves.
    ''' </summary>
    Private Function CompareByMatchShapes(ByVal a As CSV_SOURCE_INFO, ByVal b As CSV_SOURCE_INFO) As Integer
        Dim ret As Integer = 0

        If a.dMatchShapes <> b.dMatchShapes Then
            If a.dMatchShapes < b.dMatchShapes Then
                ret = -1
            Else
                ret = 1
            End If
        End If

        Return ret
    End Function
#End Region

#Region "類似画像リスト"
    ''' <summary>
    ''' リスト　＞　結果リストのクリア
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub clearPicList()
        ' Always removes the first entry, which is removed from PicList and from
        ' P_ListAll.Controls together, until PicList is empty. A forced collection then frees the
        ' images of the removed controls.
        Try
            If PicList IsNot Nothing Then
                While True
                    If PicList.Count = 0 Then
                        Exit While
                    End If
                    RemovePicList(0)
                End While

                GC.Collect()

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' リスト　＞　結果リストからアイテム消去
    ''' </summary>
    ''' <param name="IntVal_Index">消去する番号</param>
    ''' <remarks></remarks>
    Private Sub RemovePicList(ByVal IntVal_Index As Object)

        ' The first pass removes the entry from PicList, and the second removes the control at the
        ' same index in P_ListAll.Controls. An index out of range for either collection skips only
        ' that pass through Exit Try.
        Try
            For i As Integer = 0 To 1
                Try
                    Dim Tmp As Zenvavex_Us_ListItem = Nothing
                    Select Case i
                        Case 0
                            If PicList.Count <= IntVal_Index Then
                                Exit Try
                            End If

                            Tmp = PicList(IntVal_Index)
                        Case 1
                            If P_ListAll.Controls.Count <= IntVal_Index Then
                                Exit Try
                            End If

                            Tmp = P_ListAll.Controls(IntVal_Index)
                    End Select

                    If Tmp IsNot Nothing Then
                        ' Handlers are removed in both passes. Removing a handler that is not
                        ' attached does nothing.
                        RemoveHandler Tmp.Click, AddressOf ListItem_Click
                        RemoveHandler Tmp.CloseButton.Click, AddressOf CloseButton_Click

                        Select Case i
                            Case 0
                                PicList.RemoveAt(IntVal_Index)
                            Case 1
                                P_ListAll.Controls.RemoveAt(IntVal_Index)
                        End Select

                        ' Dispose also takes the control off P_ListAll, so it runs once, after both removals.
                        If i = 1 Then Tmp.Dispose()
                        Tmp = Nothing
                    End If

                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' リスト　＞　結果リスト　＞　アイテムクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ListItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Shows the clicked result pair: it highlights the item, updates the position label and
        ' the buttons, and loads both images with their Excel details into the two picture panels.
        Dim zenvavexFile As New CYRIBEXFile()

        Dim ucListItem As Zenvavex_Us_ListItem = sender
        cls_csv_source_info = Nothing
        cls_csv_source_info = ucListItem.Tag

        Dim objCsOSIDmain As New OSIDmain()

        Dim CsOKClientAppInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        'リストクリック時に制御（再表示ボタンの制御）
        Btn_ScreenShot.Enabled = True

        Try
            ' Only one item stays highlighted: the earlier one goes back to the control colour,
            ' and the clicked one turns blue and becomes the new earlier item.
            If zenvavex_Us_ListItem_Before IsNot Nothing Then
                zenvavex_Us_ListItem_Before.BackColor = Color.FromKnownColor(KnownColor.Control)
            End If
            zenvavex_Us_ListItem_Before = Nothing
            ucListItem.BackColor = Color.Blue
            zenvavex_Us_ListItem_Before = ucListItem

            ' An item whose picture is not loaded is refreshed now. It is also remembered so that
            ' Timer_PicRefresh is started once this handler ends.
            If ucListItem.IsPictureNull = True Then
                zenvavex_Us_ListItem_Refresh = Nothing
                zenvavex_Us_ListItem_Refresh = ucListItem
                ucListItem.RefreshCtrl()
            End If

            IntCls_PicList_SelectIndex = PicList.IndexOf(ucListItem)

            Dim i As Integer
            Dim info As CSV_SOURCE_INFO = ucListItem.Tag
            ' In STYLE_LEAVE mode the label shows the row's sorted position out of all rows. In
            ' the other style it shows the position among visible rows: the 3rd item on page index
            ' 2 with 50 per page shows 3 + 100 = 103.
            If CsOKClientAppInfo.Int_ExclusionStyle = ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE Then
                Lbl_DataCount.Text = info.iViewDataNo.ToString() & " / " & List_Csv.Count.ToString
                Int_Detail_PictureNo = info.iViewDataNo
            Else
                Dim iNo As Integer = P_ListAll.Controls.IndexOf(ucListItem) + 1
                If Cmb_List.SelectedIndex >= 0 Then
                    iNo = iNo + Cmb_List.SelectedIndex * IntCls_ViewResult_ListMaxCount
                End If
                Lbl_DataCount.Text = iNo.ToString() & " / " & IntCls_ListCsvVisibleCount.ToString
                Int_Detail_PictureNo = iNo
            End If

            SetButtonEnabled()


            ucListItem.Focus()

            ' Images are requested at no more than half of the primary screen's width and height.
            Dim dblClientWidth As Double = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width / 2
            Dim dblClientHeight As Double = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height / 2
            Dim strExcelFilePath As String = ""
            Dim strPictureFilePath As String = ""
            Dim strSheetName As String = ""
            Dim snglDpi As Single = 0
            Dim intW As Integer = 0
            Dim intH As Integer = 0

            If zenvavexUcExcelPicture IsNot Nothing Then
                For i = 0 To zenvavexUcExcelPicture.Length - 1

                    With zenvavexUcExcelPicture(i)

                        If .PB_Item.Image IsNot Nothing Then
                            .PB_Item.Image.Dispose()
                            .PB_Item.Image = Nothing
                        End If

                        ' Panel 0 shows the first image of the pair and panel 1 the second.
                        Select Case i
                            Case 0
                                strPictureFilePath = cls_csv_source_info.File1
                                strExcelFilePath = cls_csv_source_info.ExcelFile1
                                strSheetName = cls_csv_source_info.Sheet1
                            Case 1
                                strPictureFilePath = cls_csv_source_info.File2
                                strExcelFilePath = cls_csv_source_info.ExcelFile2
                                strSheetName = cls_csv_source_info.Sheet2
                        End Select

                        '画像情報セット
                        .DataInfo.Str_PictureFilePath = strPictureFilePath

                        Dim bmp As Bitmap = Nothing
                        Dim bln As Boolean = False
                        Dim intLoopCount As Integer = 0
                        While True
                            bln = False
                            Try
                                ' A null result or an exception counts as a failed read. The read
                                ' is tried up to IntPub_FileReadWriteRetryCount times in all, with
                                ' a wait of IntPub_FileReadWriteRetryTime between tries. With a
                                ' count of 3, the third failure stops, and the panel is left
                                ' without an image.
                                bmp = objCsOSIDmain.GetImage(strPictureFilePath, dblClientWidth, dblClientHeight, snglDpi, intW, intH)
                                If bmp IsNot Nothing Then
                                    bmp.MakeTransparent(Color.Transparent)
                                    ' The picture box gets a clone, and the Finally step disposes
                                    ' the loaded bitmap, so only the clone stays in use.
                                    .PB_Item.Image = bmp.Clone
                                End If
                            Catch ex As Exception

                            Finally
                                If bmp IsNot Nothing Then
                                    bmp.Dispose()
                                    bmp = Nothing
                                Else
                                    '読込エラー有の為リトライ
                                    intLoopCount = intLoopCount + 1
                                    If intLoopCount < IntPub_FileReadWriteRetryCount Then
                                        bln = True
                                        System.Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                                    End If
                                End If
                            End Try

                            If bln = False Then
                                Exit While
                            End If
                        End While

                        .Txt_Item_Excel_Folder.Text = zenvavexFile.GetFolderPath(strExcelFilePath)
                        .Txt_Item_Excel_File.Text = zenvavexFile.GetFileName(strExcelFilePath)
                        .Txt_Item_Excel_Sheet.Text = strSheetName
                        .Txt_Item_Excel_Picture.Text = strPictureFilePath
                        ' The size shown comes from intW and intH, which were passed to GetImage
                        ' and start at 0 on each click.
                        .Txt_Item_Excel_Size.Text = "W" & intW.ToString & " x H" & intH.ToString

                        Lbl_Value.Text = cls_csv_source_info.dMatchShapes.ToString("##0.##")
                        Lbl_Value2.Text = cls_csv_source_info.dMatchShapes.ToString("##0.##")

                        ' The open button is enabled only when the Excel file exists at its stored
                        ' path.
                        .Btn_Item_Excel_Open.Enabled = zenvavexFile.IsFile(strExcelFilePath)

                        .Btn_Item_Hidden.Enabled = True
                        .Btn_Item_Hidden.Tag = Nothing
                        ' The hide button carries its own picture panel in Tag, so its click
                        ' handler can tell which side it belongs to.
                        .Btn_Item_Hidden.Tag = zenvavexUcExcelPicture(i)

                    End With
                Next
            End If

            ' In STYLE_PACK mode, the clicked item's index is stored on the current page, so that
            ' item can be selected again when the page is shown later.
            If CsOKClientAppInfo.Int_ExclusionStyle = ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_PACK Then
                Dim index As Integer = P_ListAll.Controls.IndexOf(ucListItem)
                If index >= 0 AndAlso Cmb_List.SelectedIndex >= 0 Then
                    CType(Cmb_List.SelectedItem, Zenvavex_Cmb_Item).SelectIndex = index
                End If
            End If

            P_ListAll.Select()

            Txt_Key.Select()

        Catch ex As Exception

        Finally
            If zenvavexFile IsNot Nothing Then
                zenvavexFile.Dispose()
                zenvavexFile = Nothing
            End If
        End Try

        If objCsOSIDmain IsNot Nothing Then
            objCsOSIDmain.Dispose()
            objCsOSIDmain = Nothing
        End If

        ' The timer is started only after the helper objects have been disposed. The item was
        ' already refreshed once above.
        If zenvavex_Us_ListItem_Refresh IsNot Nothing Then

            Timer_PicRefresh.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Excelワークブックを開く
    ''' </summary>
    ''' <param name="StrVal_FileName">開くファイル名</param>
    ''' <param name="StrVal_SheetName">開くシート名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ExcelWorkBookOpen(ByVal StrVal_FileName As String, ByVal StrVal_SheetName As String) As Boolean
        ' Attempts to open the workbook up to three times. The first failure closes Excel and
        ' tries again, the second also forces a garbage collection, and the third shows an error
        ' and gives up. The function returns True only when the workbook was opened.
        Dim SngVal_ExcelVersion As Single

        ExcelWorkBookOpen = False

        Try
            Dim BlnVal_Loop As Boolean
            Dim IntVal_LoopCounter As Integer = 0
            Dim ObjVal_WorkBook As Workbook = Nothing
            Do
                BlnVal_Loop = False

                'エクセル起動
                LoadExcel(SngVal_ExcelVersion, True, Mdl_Excel.MenuBarDispStyle.VisibleOff)

                If OpenWorkBook(StrVal_FileName, ObjVal_WorkBook, True, True) = False Then
                    BlnVal_Loop = True
                    Select Case IntVal_LoopCounter
                        Case 0
                            ExcelEnd(False, False)  'エクセル終了
                        Case 1
                            ExcelEnd(False, False)  'エクセル終了
                            GC.Collect()
                        Case Else
                            CYRIBEXMsgBox("Excelワークブック [" & StrVal_FileName & "] を読み込むことができませんでした。" & vbCrLf _
                                      & "ワークブックが正常か確認してください。", MessageBoxButtons.OK, CstClsStr_SystemName, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                            BlnVal_Loop = False
                    End Select
                Else
                    If ObjCls_WorkBook_List Is Nothing Then
                        ObjCls_WorkBook_List = New List(Of Workbook)
                    End If

                    ' Opened workbooks are collected in ObjCls_WorkBook_List, which grows with
                    ' each workbook opened here.
                    ObjCls_WorkBook_List.Add(ObjVal_WorkBook)

                    ShowWorkbook(ObjVal_WorkBook, True)

                    ' Activates the sheet named in the CSV row for the workbook just shown.
                    SelectSheetList(ObjVal_WorkBook, StrVal_SheetName, False, True)

                    ExcelWorkBookOpen = True
                End If

                IntVal_LoopCounter = IntVal_LoopCounter + 1

            Loop Until BlnVal_Loop = False

            'COM解放
            If ObjVal_WorkBook IsNot Nothing Then
                ' Releases the COM wrapper of the local workbook reference. This runs after both
                ' success and final failure.
                If System.Runtime.InteropServices.Marshal.IsComObject(ObjVal_WorkBook) Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(ObjVal_WorkBook)
                End If
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' 表示情報をファイルに書き込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub saveViewInfo()
        ' Writes one flag per loaded row to the XML at Str_NowViewFilePath. Nothing is written
        ' when a stop is requested, when the path is empty, or when no rows are loaded.
        Try
            If BlnCls_DataRead_Stop = False Then
                If String.IsNullOrEmpty(Str_NowViewFilePath) = False AndAlso List_Csv IsNot Nothing AndAlso 0 < List_Csv.Count Then
                    _zenvavexResultViewInfo.Int_DataCount = List_Csv.Count

                    _zenvavexResultViewInfo.Str_ViewInfo = ""

                    Dim builder As New System.Text.StringBuilder()
                    ' The flags follow the sorted order that ReadCsvFile reads them back in.
                    ' Example: four rows with only the second hidden give "0100".
                    For i As Integer = 0 To _zenvavexResultViewInfo.Int_DataCount - 1
                        Dim info As CSV_SOURCE_INFO = List_Csv(i)
                        Dim str As String
                        If info.bVisible = True Then
                            str = "0"
                        Else
                            str = "1"
                        End If
                        builder.Append(str)
                    Next
                    _zenvavexResultViewInfo.Str_ViewInfo = builder.ToString()

                    ' The data version is stamped only when the stored major version is 0, so a
                    ' version that was already read from the file is kept.
                    If _zenvavexResultViewInfo.Int_DataVersion_Major = 0 Then
                        _zenvavexResultViewInfo.Int_DataVersion_Major = CInt(Mdl_SystemMain.IntPub64_DataVersion_Major)
                        _zenvavexResultViewInfo.Int_DataVersion_Minor = CInt(Mdl_SystemMain.IntPub64_DataVersion_Minor)
                        _zenvavexResultViewInfo.Int_DataVersion_Build = CInt(Mdl_SystemMain.IntPub64_DataVersion_Build)
                    End If

                    _zenvavexResultViewInfo.WriteViewInfo(Str_NowViewFilePath, _zenvavexResultViewInfo)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

#End Region

#End Region

End Class
