' Scans a folder tree for files and folders, filtering each file by attributes, wildcard patterns,
' size and date, and reporting progress through events. GetFileListSub handles one folder and then
' recurses into its subfolders depth-first. It puts files and folders into Cls_FileInfo and
' Cls_FolderInfo, or into the keyed Cls_SFileInfo and Cls_SFolderInfo, depending on the file-list
' sort style. The AddHandler_* methods must run before a scan, because events are raised only
' while their tracked handler fields are set. GetFileListSubCallBack finishes the asynchronous
' delegate call, sorts if LastSort asks for it, raises the end event, detaches all four handlers
' and clears the running flag. The folder-list properties and GetFolderList overloads fill in
' default arguments and forward the call.
Imports System.IO

Partial Public Class CYRIBEXFile
Implements IDisposable
    '**************************************************************************************************************
    '***共用イベント*************************************************************************
    ' ファイル一覧取得中 - イベント通知オブジェクト
    '*************************************************************************************************************
    '***変数宣言 - ファイル一覧情報**************************************************************************
    'ファイル一覧
    '引数 - StringComparison
    'プロセス 使用中
    '一覧ソートスタイル
    '一覧ソートタイプ
    '停止フラグ
    ''' <summary>
    ''' Keeps the delegate in a field so that RemoveHandler can later be given the same instance. A
    ''' Nothing handler is ignored. Only one delegate per event is tracked.
    ''' </summary>
    Private Sub AddHandler_Event_GetFileListOneAdd(Ev As CYRIBEXFile.FileListEventHandler)
        Try
            ' ハンドラの追加
            If Ev IsNot Nothing Then
                IntCls_Instance_Event_GetFileListOneAdd = Ev
                AddHandler Event_GetFileListOneAdd, IntCls_Instance_Event_GetFileListOneAdd
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Follows the same pattern as the per-file handler. GetFileListSub tests the stored field
    ''' rather than the event, so the per-folder event is raised only for a delegate registered
    ''' through this method.
    ''' </summary>
    Private Sub AddHandler_Event_GetFileListOneFolderEnd(Ev As CYRIBEXFile.FileListEventHandler)
        Try
            ' ハンドラの追加
            If Ev IsNot Nothing Then
                IntCls_Instance_Event_GetFileListOneFolderEnd = Ev
                AddHandler Event_GetFileListOneFolderEnd, IntCls_Instance_Event_GetFileListOneFolderEnd
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Registers the handler raised when a folder and its whole subtree are finished.
    ''' GetFileListSub raises it at every recursion level, so a handler sees it once for each
    ''' completed folder, not once for the top folder alone.
    ''' </summary>
    Private Sub AddHandler_Event_GetFileListOneAllFolderEnd(Ev As CYRIBEXFile.FileListEventHandler)
        Try
            ' ハンドラの追加
            If Ev IsNot Nothing Then
                IntCls_Instance_Event_GetFileListOneAllFolderEnd = Ev
                AddHandler Event_GetFileListOneAllFolderEnd, IntCls_Instance_Event_GetFileListOneAllFolderEnd
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Registers the end-of-scan handler, which GetFileListSubCallBack raises after the
    ''' asynchronous call completes. The callback detaches it again, so it must be registered anew
    ''' before each run.
    ''' </summary>
    Private Sub AddHandler_Event_GetFileListEnd(Ev As CYRIBEXFile.FileListEventHandler)
        Try
            ' ハンドラの追加
            If Ev IsNot Nothing Then
                IntCls_Instance_Event_GetFileListEnd = Ev
                AddHandler Event_GetFileListEnd, IntCls_Instance_Event_GetFileListEnd
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Detaches the tracked delegate and clears the field. Clearing the field is what makes
    ''' GetFileListSub stop building arguments for this event. With nothing registered, this does
    ''' nothing.
    ''' </summary>
    Private Sub RemoveHandler_Event_GetFileListOneAdd()
        Try
            ' ハンドラの解除
            If IntCls_Instance_Event_GetFileListOneAdd IsNot Nothing Then
                RemoveHandler Event_GetFileListOneAdd, IntCls_Instance_Event_GetFileListOneAdd
                IntCls_Instance_Event_GetFileListOneAdd = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub RemoveHandler_Event_GetFileListOneFolderEnd()
        Try
            ' ハンドラの解除
            If IntCls_Instance_Event_GetFileListOneFolderEnd IsNot Nothing Then
                RemoveHandler Event_GetFileListOneFolderEnd, IntCls_Instance_Event_GetFileListOneFolderEnd
                IntCls_Instance_Event_GetFileListOneFolderEnd = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub RemoveHandler_Event_GetFileListOneAllFolderEnd()
        Try
            ' ハンドラの解除
            If IntCls_Instance_Event_GetFileListOneAllFolderEnd IsNot Nothing Then
                RemoveHandler Event_GetFileListOneAllFolderEnd, IntCls_Instance_Event_GetFileListOneAllFolderEnd
                IntCls_Instance_Event_GetFileListOneAllFolderEnd = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' GetFileListSubCallBack calls this last, after raising the end event, so the handler being
    ''' removed has already received that event.
    ''' </summary>
    Private Sub RemoveHandler_Event_GetFileListEnd()
        Try
            ' ハンドラの解除
            If IntCls_Instance_Event_GetFileListEnd IsNot Nothing Then
                RemoveHandler Event_GetFileListEnd, IntCls_Instance_Event_GetFileListEnd
                IntCls_Instance_Event_GetFileListEnd = Nothing
            End If
        Catch ex As Exception

        End Try
    End Sub
    '**************************************************************************************************************
    '***プロパティ*************************************************************************
    '登録済みハンドラ
    '一覧ソートスタイル
    Public Property GetFileList_SortStyle() As CYRIBEX_FileList_Sort_Style
        Get
            ' Read afresh for every file and folder added and in the callback. UnKnown and
            ' LastSort fill Cls_FileInfo and Cls_FolderInfo, and SortOn fills Cls_SFileInfo and
            ' Cls_SFolderInfo. Any other value stores nothing.
            Return IntCls_GetFileList_SortStyle
        End Get
        Set(ByVal Val As CYRIBEX_FileList_Sort_Style)
            IntCls_GetFileList_SortStyle = Val
        End Set
    End Property
    '一覧ソートタイプ
    Public Property GetFileList_SortType() As CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE
        Get
            ' Used only under LastSort. The callback converts it by value to CYRIBEXFileListSort's
            ' own sort-style enum before sorting.
            Return IntCls_GetFileList_SortType
        End Get
        Set(ByVal Val As CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE)
            IntCls_GetFileList_SortType = Val
        End Set
    End Property
    '**************************************************************************************************************
    '***ファイル一覧**************************************************************************
    '　・データ取得完了後の処理　　[終了イベント] か、[EndInvokeの前の処理]か、[EndInvokeの後の処理] で取得する種類により実行
    '　・[EndInvoke] を使用すれば [終了イベント] は必要ないが、必ず [EndInvoke] を呼び出しをする必要があり、呼び出すタイミングは　[終了イベント] か　[Shared プロパティ:SubAsync:WaitHandle],及び [Shared プロパティ: SubAsync : IsCompleted] で行う必要があります。
    '　　(Event_GetFileListOneAdd等は自由に使用可能)

    '検索ファイル情報一覧 - フォルダー毎再帰処理用
    Private Function GetFileListSub(ByVal ClsVal_FileGetInfo As FILE_GET_INFO, ByVal StrVal_Path As String) As Boolean
        ' Lists one folder, then recurses into its subfolders. Returns False when the scan is
        ' stopped or an exception is caught here. A False result after a stop makes the caller
        ' abandon the folders it has not visited yet.
        Dim BlnRet As Boolean
        Try
            ' BlnRet becomes True only at the end of the success path, so every stop, caught
            ' exception or jump to End_Step returns False.
            BlnRet = False
            Dim BlnClsLoc_ExitLp As Boolean
            Dim BlnClsLoc_AccessFoloderLp As Boolean
            Dim DirInfoLp As DirectoryInfo
            Dim BlnChkFolder As Boolean
            ' ExitLp is set only when a per-file handler asks to stop. AccessFoloderLp turns False
            ' only when listing files throws UnauthorizedAccessException, and that also blocks
            ' descending into subfolders.
            BlnClsLoc_ExitLp = False
            BlnClsLoc_AccessFoloderLp = True
            '
            ' 対象フォルダー確認
            '
            DirInfoLp = New DirectoryInfo(GetRunFolderName(StrVal_Path))
            ' A folder whose attributes share a bit with Int_NotCheckFolderAttributes is skipped
            ' unless it is a drive root, that is, unless its Name equals Root.Name. A skipped
            ' folder lists no files and is not descended into, but it is still added to the folder
            ' list and still raises the per-folder and subtree events. Example: with a mask of
            ' Hidden, a hidden subfolder is passed over, while a hidden root is still scanned.
            BlnChkFolder = True
            If (DirInfoLp.Attributes And ClsVal_FileGetInfo.Int_NotCheckFolderAttributes) = 0 Then
            Else
                If DirInfoLp.Root.Name <> DirInfoLp.Name Then
                    BlnChkFolder = False
                End If
            End If
            If BlnChkFolder = False Then
                GoTo Skip_Folder_AddRange
            End If
            '
            ' 対象ファイル取得
            '
            Dim iLp As Integer
            Dim DirInfoAryLp As FileInfo() = Nothing
            ' UnKnown and Wc_Or list every file and leave matching to the loop below. Every other
            ' style hands only the first pattern to GetFiles, so any further patterns in
            ' Str_SearchPattern are not used here.
            iLp = ClsVal_FileGetInfo.Int_SearchPatternStyle
            Select Case iLp
                Case CYRIBEX_FILE_SEARCH_PATTERN_STYLE.UnKnown, CYRIBEX_FILE_SEARCH_PATTERN_STYLE.Wc_Or
                    Try
                        DirInfoAryLp = DirInfoLp.GetFiles()
                    Catch ex As UnauthorizedAccessException
                        ' Exceptions other than UnauthorizedAccessException leave the array
                        ' Nothing with access still True. The folder then yields no files, but its
                        ' subfolders are still tried.
                        BlnClsLoc_AccessFoloderLp = False
                    Catch ex As Exception

                    End Try
                Case Else
                    Try
                        DirInfoAryLp = DirInfoLp.GetFiles(ClsVal_FileGetInfo.Str_SearchPattern(0), SearchOption.TopDirectoryOnly)
                    Catch ex As UnauthorizedAccessException
                        BlnClsLoc_AccessFoloderLp = False
                    Catch ex As Exception

                    End Try
            End Select

            If BlnClsLoc_AccessFoloderLp Then
                If Not DirInfoAryLp Is Nothing Then
                    ' Bulk mode adds the whole array without attribute, pattern, size or date
                    ' filters, without stop checks and without per-file events. It adds only under
                    ' UnKnown or LastSort, so under SortOn no file from this folder reaches any
                    ' list.
                    If ClsVal_FileGetInfo.Bln_AddRange Then
                        '一括コピーモード
                        Select Case IntCls_GetFileList_SortStyle
                            Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                                ' An empty array jumps to Skip_AddRange, which is the same point
                                ' that falling through would reach.
                                If DirInfoAryLp.Length = 0 Then
                                    GoTo Skip_AddRange
                                Else
                                    Cls_FileInfo.AddRange(DirInfoAryLp)
                                End If
                        End Select

                    Else
                        ' Each file has its own Try, so a file that throws is dropped and the loop
                        ' continues; Exit Try below works as "skip to the next file". Filters run
                        ' in order: attributes, NOT attributes, pattern, size, date. An
                        ' Int_Attributes of zero accepts any file; otherwise at least one of its
                        ' bits is needed. An Int_NotAttributes of zero excludes nothing; otherwise
                        ' a file with any of its bits is dropped. Example: Hidden and System keep
                        ' a hidden file but drop one that is both hidden and system.
                        For Each DirInfoSelect In DirInfoAryLp
                            Try
                                '
                                ' 処理中断ならば終了
                                '
                                If BlnClsLoc_ExitLp = True OrElse BlnCls_StopGetFileList = True Then
                                    Exit For
                                End If
                                '－－－－ファイル部 開始－－－－
                                '
                                ' 属性選定
                                '
                                If ClsVal_FileGetInfo.Int_Attributes = 0 OrElse
                                   (DirInfoSelect.Attributes And ClsVal_FileGetInfo.Int_Attributes) <> 0 Then
                                    '
                                    ' NOT属性選定
                                    '
                                    If ClsVal_FileGetInfo.Int_NotAttributes = 0 OrElse
                                       (DirInfoSelect.Attributes And ClsVal_FileGetInfo.Int_NotAttributes) = 0 Then
                                        '
                                        ' 検索パターンに当たるものを選出
                                        '
                                        If ClsVal_FileGetInfo.Int_SearchPatternStyle = CYRIBEX_FILE_SEARCH_PATTERN_STYLE.Wc_Or Then
                                            '検索パターンに当たるものを選出
                                            Dim BlnPatternOkLp As Boolean
                                            ' Under Wc_Or, a name passes when SearchWcString
                                            ' matches any one pattern, with both index variables
                                            ' restarting at zero for each pattern. A name matching
                                            ' none leaves through Exit Try.
                                            BlnPatternOkLp = False
                                            For Each StrPatternLp In ClsVal_FileGetInfo.Str_SearchPattern
                                                Dim iWlp As Integer = 0, iSlp As Integer = 0
                                                If SearchWcString(DirInfoSelect.Name, StrPatternLp, iWlp, iSlp, 0, True) Then
                                                    BlnPatternOkLp = True
                                                    Exit For
                                                End If
                                            Next
                                            If BlnPatternOkLp Then
                                            Else
                                                Exit Try
                                            End If
                                        End If

                                        '－－－大きさ 開始－－－
                                        If ClsVal_FileGetInfo.Bln_GetFileList_SelectFileSize Then
                                            '取得スタイル
                                            Select Case ClsVal_FileGetInfo.Int_GetFileList_SelectFileSize_Style
                                                ' NOT_OVER keeps files at least as large as the
                                                ' size, and NOT_INSIDE keeps files no larger than
                                                ' it, so a file of exactly that size passes both.
                                                ' Example with a size of 1000: a 999-byte file
                                                ' passes only NOT_INSIDE, and a 1001-byte file
                                                ' passes only NOT_OVER. Any other style applies no
                                                ' size limit.
                                                Case CYRIBEX_FILE_INFO_SELECT_STYLE.NOT_OVER
                                                    'NOT Over： 指定サイズ以上の物を取得
                                                    If DirInfoSelect.Length >= ClsVal_FileGetInfo.Int_GetFileList_SelectFileSize_Size Then
                                                    Else
                                                        Exit Try
                                                    End If
                                                Case CYRIBEX_FILE_INFO_SELECT_STYLE.NOT_INSIDE
                                                    'NOT Inside：指定サイズを超える物を除外
                                                    If DirInfoSelect.Length > ClsVal_FileGetInfo.Int_GetFileList_SelectFileSize_Size Then
                                                        Exit Try
                                                    End If
                                            End Select
                                        End If
                                        '－－－大きさ 終了－－－
                                        '－－－日付 開始－－－
                                        If ClsVal_FileGetInfo.Bln_GetFileList_GetDate Then
                                            ' The comparison uses the file's UTC time stamp. A
                                            ' date kind other than the two handled leaves
                                            ' DtVal_CmpDate at DateTime's default, its minimum
                                            ' value.
                                            Dim DtVal_CmpDate As DateTime = Nothing
                                            Select Case ClsVal_FileGetInfo.Int_GetFileList_GetDate_Kind
                                                Case FILE_INFO_GET_DATE_KIND.LastWriteTime
                                                    DtVal_CmpDate = DirInfoSelect.LastWriteTimeUtc

                                                Case FILE_INFO_GET_DATE_KIND.CreationTime
                                                    DtVal_CmpDate = DirInfoSelect.CreationTimeUtc

                                            End Select

                                            Select Case ClsVal_FileGetInfo.Int_GetFileList_GetDate_Style
                                                Case FILE_INFO_GET_DATE_SELECT_STYLE.MonthBefore
                                                    '◆◆◆ より以前に更新（ｎ月前まで）
                                                    Dim StartYMDLp As DateTime
                                                    ' The window runs from the base date
                                                    ' Date_GetFileList_GetDate_StdYMD, moved back by the
                                                    ' month count, up to the base date. Example: a count
                                                    ' of 3 starts the window three months before the
                                                    ' base date. The file is rejected when the day
                                                    ' difference from the window start to its date, or
                                                    ' from its date to the base date, is negative.
                                                    StartYMDLp = DateAdd(DateInterval.Month, ClsVal_FileGetInfo.Int_GetFileList_GetDate_Style_Month * -1, ClsVal_FileGetInfo.Date_GetFileList_GetDate_StdYMD)
                                                    Dim CYRIBEXDiffDateLp As New CYRIBEXDate.CYRIBEXDateDiff
                                                    If CYRIBEXDiffDateLp.DateDiff(DateInterval.Day, StartYMDLp, DtVal_CmpDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 OrElse
                                                   CYRIBEXDiffDateLp.DateDiff(DateInterval.Day, DtVal_CmpDate, ClsVal_FileGetInfo.Date_GetFileList_GetDate_StdYMD, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                                                        Exit Try
                                                    End If
                                                    CYRIBEXDiffDateLp = Nothing

                                                Case FILE_INFO_GET_DATE_SELECT_STYLE.DayBefore
                                                    '◆◆◆ より以前に更新（ｎ日前まで）
                                                    Dim StartYMDLp As DateTime
                                                    ' Works like the month case with days: a count of 7
                                                    ' starts the window seven days before the base date,
                                                    ' and the same two negative-difference tests reject
                                                    ' the file.
                                                    StartYMDLp = DateAdd(DateInterval.Day, ClsVal_FileGetInfo.Int_GetFileList_GetDate_Style_Day * -1, ClsVal_FileGetInfo.Date_GetFileList_GetDate_StdYMD)
                                                    Dim CYRIBEXDiffDateLp As New CYRIBEXDate.CYRIBEXDateDiff
                                                    If CYRIBEXDiffDateLp.DateDiff(DateInterval.Day, StartYMDLp, DtVal_CmpDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 OrElse
                                                   CYRIBEXDiffDateLp.DateDiff(DateInterval.Day, DtVal_CmpDate, ClsVal_FileGetInfo.Date_GetFileList_GetDate_StdYMD, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                                                        Exit Try
                                                    End If
                                                    CYRIBEXDiffDateLp = Nothing

                                                Case FILE_INFO_GET_DATE_SELECT_STYLE.DayBefore_DayEnd
                                                    '◆◆◆ 指定期間（開始日～終了日）に更新
                                                    Dim CYRIBEXDiffDateLp As New CYRIBEXDate.CYRIBEXDateDiff
                                                    ' Uses the explicit StartYMD and EndYMD instead of
                                                    ' the base date. The file is rejected when the
                                                    ' difference from the start to its date is negative,
                                                    ' or when the difference from the end to its date is
                                                    ' positive. A date style not listed here applies no
                                                    ' date filter.
                                                    If 0 > CYRIBEXDiffDateLp.DateDiff(DateInterval.Day, ClsVal_FileGetInfo.Date_GetFileList_GetDate_Style_StartYMD, DtVal_CmpDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) OrElse
                                                   0 < CYRIBEXDiffDateLp.DateDiff(DateInterval.Day, ClsVal_FileGetInfo.Date_GetFileList_GetDate_Style_EndYMD, DtVal_CmpDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) Then
                                                        Exit Try
                                                    End If
                                                    CYRIBEXDiffDateLp = Nothing

                                            End Select
                                        End If
                                        '－－－日付 終了－－－
                                        '
                                        ' ファイル一覧作成
                                        '
                                        Select Case IntCls_GetFileList_SortStyle
                                            ' Only files that passed every filter get here. SortOn
                                            ' stores each file keyed by its own FileInfo, while
                                            ' UnKnown and LastSort append in scan order.
                                            Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                                                Cls_FileInfo.Add(DirInfoSelect)
                                            Case CYRIBEX_FileList_Sort_Style.SortOn
                                                Cls_SFileInfo.Add(DirInfoSelect, DirInfoSelect)
                                            Case Else

                                        End Select
                                        '＊＊＊イベント 取得検索中＊＊＊
                                        If IntCls_Instance_Event_GetFileListOneAdd Is Nothing Then
                                            'イベント処理なし
                                        Else
                                            ' The arguments carry the list currently being filled
                                            ' and this file's full path. Under a sort style other
                                            ' than the two handled, no arguments object is built.
                                            Dim EventArgsLp As CYRIBEXFileFolderListEventArgs
                                            EventArgsLp = Nothing
                                            Select Case IntCls_GetFileList_SortStyle
                                                Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                                                    EventArgsLp = New CYRIBEXFileFolderListEventArgs(Cls_FileInfo, DirInfoSelect.FullName)
                                                Case CYRIBEX_FileList_Sort_Style.SortOn
                                                    EventArgsLp = New CYRIBEXFileFolderListEventArgs(Cls_SFileInfo, DirInfoSelect.FullName)
                                                Case Else

                                            End Select
                                            ' SenderObject and the event's sender are both the
                                            ' Obj_Sender of the request.
                                            EventArgsLp.SenderObject = ClsVal_FileGetInfo.Obj_Sender
                                            RaiseEvent Event_GetFileListOneAdd(ClsVal_FileGetInfo.Obj_Sender, EventArgsLp)
                                            ' A handler that sets SearchStop ends this folder's
                                            ' loop and also sets the shared flag, which makes
                                            ' every enclosing recursion level abandon its
                                            ' remaining subfolders.
                                            If EventArgsLp.SearchStop Then
                                                BlnClsLoc_ExitLp = True
                                                BlnCls_StopGetFileList = True
                                            End If
                                            EventArgsLp = Nothing
                                        End If
                                        '処理中断ならば終了
                                        If BlnClsLoc_ExitLp = True Then
                                            Exit For
                                        End If
                                    End If
                                End If
Next_LoopSub:
                            Catch ex As Exception

                            End Try
                        Next DirInfoSelect
                    End If
Skip_AddRange:
                End If
            End If
Skip_Folder_AddRange:
            ' When a handler stopped the scan in this folder, the folder is left out of the folder
            ' list. A stop seen only through the shared flag still adds it.
            If BlnClsLoc_ExitLp Then
                BlnRet = False
            Else
                '
                ' フォルダー一覧に追加
                '
                Select Case IntCls_GetFileList_SortStyle
                    Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                        Cls_FolderInfo.Add(DirInfoLp)
                    Case CYRIBEX_FileList_Sort_Style.SortOn
                        Cls_SFolderInfo.Add(DirInfoLp, DirInfoLp)
                    Case Else

                End Select
            End If
            '
            ' EventArgs ： １フォルダー終了
            '
            If IntCls_Instance_Event_GetFileListOneFolderEnd Is Nothing Then
            Else
                ' Raised for every visited folder, including skipped and unreadable ones and the
                ' folder where the scan was just stopped. The arguments carry the folder list and
                ' this folder's path.
                Dim EventArgsLp As CYRIBEXFileFolderListEventArgs
                EventArgsLp = Nothing
                Select Case IntCls_GetFileList_SortStyle
                    Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                        EventArgsLp = New CYRIBEXFileFolderListEventArgs(Cls_FolderInfo, DirInfoLp.FullName)
                    Case CYRIBEX_FileList_Sort_Style.SortOn
                        EventArgsLp = New CYRIBEXFileFolderListEventArgs(Cls_SFolderInfo, DirInfoLp.FullName)
                    Case Else

                End Select
                EventArgsLp.SenderObject = ClsVal_FileGetInfo.Obj_Sender
                RaiseEvent Event_GetFileListOneFolderEnd(ClsVal_FileGetInfo.Obj_Sender, EventArgsLp)
                EventArgsLp = Nothing
            End If
            '処理中断ならば終了
            If BlnClsLoc_ExitLp = True OrElse
               BlnCls_StopGetFileList Then
                ' Either stop flag ends this level with False and without the subtree event. Each
                ' ancestor then jumps to End_Step, so none of them raises that event either.
                BlnRet = False
            Else
                'サブディレクトリ一覧より、サブディレクトリが更にサブディレクトリを持つか等検証し、一覧取得へループする
                If BlnClsLoc_AccessFoloderLp Then
                    '
                    ' サブフォルダーも行うならばサブフォルダーの処理
                    ' (アクセス権が無いときは作業除外)
                    '
                    If BlnChkFolder AndAlso
                ClsVal_FileGetInfo.Bln_SubFolder Then
                        Try
                            Dim SubDirAryLp As DirectoryInfo()
                            ' Subfolders are read only after this folder's files, so each
                            ' subfolder's whole tree finishes before its next sibling starts. If
                            ' GetDirectories throws, no subfolders are visited, but the subtree
                            ' event is still raised.
                            SubDirAryLp = DirInfoLp.GetDirectories()
                            For Each SubDirInfoSelect In SubDirAryLp
                                Try
                                    ' A False result alone does not end the loop; siblings
                                    ' continue unless the shared stop flag is also set, in which
                                    ' case the jump to End_Step returns False at once. A subfolder
                                    ' that failed with an exception therefore costs only its own
                                    ' subtree.
                                    If GetFileListSub(ClsVal_FileGetInfo, SubDirInfoSelect.FullName) OrElse Not BlnCls_StopGetFileList Then
                                    Else
                                        GoTo End_Step
                                    End If

                                Catch ex As Exception

                                End Try
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                End If
                '
                ' EventArgs ： 全フォルダー終了
                '
                If IntCls_Instance_Event_GetFileListOneAllFolderEnd Is Nothing Then
                Else
                    ' Raised after this folder's subtree completes, so the starting folder raises
                    ' it last. The arguments name this folder, not the starting one.
                    Dim EventArgsLp As CYRIBEXFileFolderListEventArgs
                    EventArgsLp = Nothing
                    Select Case IntCls_GetFileList_SortStyle
                        Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                            EventArgsLp = New CYRIBEXFileFolderListEventArgs(Cls_FolderInfo, DirInfoLp.FullName)
                        Case CYRIBEX_FileList_Sort_Style.SortOn
                            EventArgsLp = New CYRIBEXFileFolderListEventArgs(Cls_SFolderInfo, DirInfoLp.FullName)
                        Case Else

                    End Select
                    EventArgsLp.SenderObject = ClsVal_FileGetInfo.Obj_Sender
                    RaiseEvent Event_GetFileListOneAllFolderEnd(ClsVal_FileGetInfo.Obj_Sender, EventArgsLp)
                End If
                ' Only a level that reached this point with no stop requested returns True.
                BlnRet = True
            End If
        Catch ex As Exception

        End Try
End_Step:
        ' The jump from the subfolder loop also lands here, with BlnRet still False.
        Return BlnRet
    End Function
    ''' <summary>
    ''' Runs when the asynchronous scan delegate completes, on the thread that ran it, so the end
    ''' event's handlers run on that thread too.
    ''' </summary>
    Private Sub GetFileListSubCallBack(ByVal Ar As System.IAsyncResult)
        Try
            Dim SenderObjLoc As Object = Nothing
            Dim ClsFileGetInfoLoc As FILE_GET_INFO = Nothing
            Dim CYRIBEXFileFolderListEventArgs As CYRIBEXFileFolderListEventArgs
            '
            ' コンテキストよりデリゲートを取得し、デリゲート実行済みである旨処理をする
            '
            ' デリゲートAPI実行中に例外が起きても処理継続
            Try
                Dim AsInfoLp As NSDFILE_GET_INFO_2
                ' AsyncState must be an NSDFILE_GET_INFO_2 holding the request and the delegate.
                ' If the cast fails, EndInvoke is not called and the sender stays Nothing.
                AsInfoLp = CType(Ar.AsyncState, NSDFILE_GET_INFO_2)
                ClsFileGetInfoLoc = AsInfoLp.ClsFileGetInfo
                ' EndInvoke completes the call begun with BeginInvoke and rethrows anything the
                ' scan threw. The surrounding Catch swallows that exception, so the end event is
                ' still raised.
                AsInfoLp.FileList.EndInvoke(Ar)
            Catch ex As Exception

            End Try
            '
            ' ＊＊＊検索ファイル情報一覧をＥｖｅｎｔ送信の方式で取得する場合の終了処理
            '
            CYRIBEXFileFolderListEventArgs = Nothing
            ' UnKnown reports Cls_FileInfo in scan order, and SortOn reports the keyed list as
            ' built. LastSort sorts Cls_FileInfo first unless a stop was requested, in which case
            ' the partial list is reported unsorted. Any other style raises the end event with
            ' Nothing arguments.
            Select Case IntCls_GetFileList_SortStyle
                Case CYRIBEX_FileList_Sort_Style.UnKnown
                    '
                    ' EventArgs ： ファイル
                    '
                    CYRIBEXFileFolderListEventArgs = New CYRIBEXFileFolderListEventArgs(Cls_FileInfo, Nothing)

                Case CYRIBEX_FileList_Sort_Style.LastSort
                    '
                    ' 一覧ソート
                    '
                    If BlnCls_StopGetFileList Then
                    Else
                        ' Using disposes the sorter afterwards. The sort applies the converted
                        ' sort type and IntCls_StringComparison to Cls_FileInfo in place of a new
                        ' list.
                        Using ClsLp As New CYRIBEXFileListSort
                            ClsLp.SortFileList(Cls_FileInfo, CType(IntCls_GetFileList_SortType, CYRIBEXFileListSort.CYRIBEX_FILE_SEARCH_SORT_STYLE), IntCls_StringComparison)
                        End Using
                    End If
                    '
                    ' EventArgs ： ファイル(ソート後）
                    '
                    CYRIBEXFileFolderListEventArgs = New CYRIBEXFileFolderListEventArgs(Cls_FileInfo, Nothing)
                Case CYRIBEX_FileList_Sort_Style.SortOn
                    '
                    ' EventArgs ： ファイル(ソート後）
                    '
                    CYRIBEXFileFolderListEventArgs = New CYRIBEXFileFolderListEventArgs(Cls_SFileInfo, Nothing)

                Case Else


            End Select

            ' The sender stays Nothing when the request could not be recovered from the async
            ' state.
            If ClsFileGetInfoLoc Is Nothing Then
            Else
                SenderObjLoc = ClsFileGetInfoLoc.Obj_Sender
            End If
            '
            ' ＊＊＊検索終了＊＊＊
            '
            RaiseEvent Event_GetFileListEnd(SenderObjLoc, CYRIBEXFileFolderListEventArgs)
            CYRIBEXFileFolderListEventArgs = Nothing
            '
            ' Event ： AddHandler削除
            '
            Call RemoveHandler_Event_GetFileListOneAdd()
            Call RemoveHandler_Event_GetFileListOneFolderEnd()
            Call RemoveHandler_Event_GetFileListOneAllFolderEnd()
            Call RemoveHandler_Event_GetFileListEnd()

        Catch ex As Exception

        Finally
            '
            ' プロセス 使用中解除
            '
            IntCls_GetFileListRun = CYRIBEX_File_Run_Style.NotRunning

        End Try
    End Sub

    '*************************************************************************************************************
    '***変数宣言  フォルダー 情報一覧**************************************************************************
    '
    ' ●フォルダー一覧取得は再帰処理（プロセス）数が求められるのでモードを選択できるようにする
    ' 　[EndInvoke] で取得：
    '   ファイル・フォルダー一覧取得が必要な時、ファイル・フォルダー数が多いとメモリー不足や著しい動作遅延をする可能性があるので
    '   新規のExeでバックで動かす必要がある。Synchronization のシンクロナイゼーション同期も動作を遅くするので要検討（アクセス権がシステムのため一般アプリからは使えない）
    '
    'フォルダー一覧
    ' フォルダー一覧取得　プロセス 使用中
    Public ReadOnly Property IsGetFolderRunning() As CYRIBEX_File_Run_Style
        Get
            ' The stored value is converted to the run-style enum on each read.
            Return CType(IntCls_GetFolderListRun, CYRIBEX_File_Run_Style)
        End Get
    End Property
    '停止フラグ
    Public Property StopGetFolderList() As Boolean
        Get
            ' This is the folder scan's own stop flag; GetFileListSub reads BlnCls_StopGetFileList
            ' instead, so setting this one does not affect a file scan.
            Return BlnCls_StopGetFolderList
        End Get
        Set(ByVal value As Boolean)
            BlnCls_StopGetFolderList = value
        End Set
    End Property
    Public Property GetFolderList_SubFolderClassNoCheck() As Boolean
        Get
            Return BlnCls_GetFolderList_SubFolderClassNoCheck
        End Get
        Set(ByVal Val As Boolean)
            BlnCls_GetFolderList_SubFolderClassNoCheck = Val
        End Set
    End Property
    Public Property GetFolderList_SubFolderClassNo() As Integer
        Get
            Return IntCls_GetFolderList_SubFolderClassNo
        End Get
        Set(ByVal Val As Integer)
            IntCls_GetFolderList_SubFolderClassNo = Val
        End Set
    End Property
    '一覧ソートスタイル
    Public Property GetFolderList_SortStyle() As CYRIBEX_FolderList_Sort_Style
        Get
            Return IntCls_GetFolderList_SortStyle
        End Get
        Set(ByVal Val As CYRIBEX_FolderList_Sort_Style)
            IntCls_GetFolderList_SortStyle = Val
        End Set
    End Property
    '一覧ソートタイプ
    Public Property GetFolderList_SortType() As CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE
        Get
            ' This is the folder-list counterpart of GetFileList_SortType and is kept in a
            ' separate field.
            Return IntCls_GetFolderList_SortType
        End Get
        Set(ByVal Val As CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE)
            IntCls_GetFolderList_SortType = Val
        End Set
    End Property

    Public Function GetFolderList(ByVal StrVal_Path As String,
                                  ByVal BlnVal_SubFolder As Boolean,
                                  ByVal EventVal_GetFolderListOneAdd As FileListEventHandler,
                                  ByVal EventVal_GetFolderListEnd As FileListEventHandler,
                                  Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        Dim BlnRet As Boolean
        Try
            ' Starting at False means an exception thrown by the forwarded call is reported as
            ' False.
            BlnRet = False

            ' Supplies zero for both attribute masks and True for the access-folder flag, leaving
            ' only the path, subfolder choice, handlers and synchronization mode to the caller.
            BlnRet = GetFolderList(StrVal_Path,
                                      BlnVal_SubFolder,
                                      CType(0, System.IO.FileAttributes),
                                      CType(0, System.IO.FileAttributes),
                                      True,
                                      EventVal_GetFolderListOneAdd,
                                      EventVal_GetFolderListEnd, BlnVal_Synchronization)
        Catch ex As Exception

        End Try
End_Step:
        Return BlnRet
    End Function
    Public Function GetFolderList(ByVal StrVal_Path As String,
                                  ByVal BlnVal_SubFolder As Boolean,
                                  ByVal IntVal_Attributes As FileAttributes,
                                  ByVal IntVal_NotAttributes As FileAttributes,
                                  ByVal EventVal_GetFolderListOneAdd As FileListEventHandler,
                                  ByVal EventVal_GetFolderListEnd As FileListEventHandler,
                                  Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        Dim BlnRet As Boolean
        Try
            BlnRet = False

            ' Keeps the caller's attribute masks and supplies True for the access-folder flag.
            BlnRet = GetFolderList(StrVal_Path,
                                   BlnVal_SubFolder,
                                   IntVal_Attributes,
                                   IntVal_NotAttributes,
                                   True,
                                   EventVal_GetFolderListOneAdd,
                                   EventVal_GetFolderListEnd, BlnVal_Synchronization)
        Catch ex As Exception

        End Try
End_Step:
        Return BlnRet
    End Function
    Public Function GetFolderList(ByVal StrVal_Path As String,
                                  ByVal BlnVal_SubFolder As Boolean,
                                  ByVal IntVal_Attributes As FileAttributes,
                                  ByVal IntVal_NotAttributes As FileAttributes,
                                  ByVal BlnVal_AccessFolder As Boolean,
                                  ByVal EventVal_GetFolderListOneAdd As FileListEventHandler,
                                  ByVal EventVal_GetFolderListEnd As FileListEventHandler,
                                  Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        Dim BlnRet As Boolean
        Try
            BlnRet = False

            '******************************** 処理開始**********************************
            ' 送信元オブジェクト
            Dim SenderObjLp As Object
            SenderObjLp = Nothing
            ' Supplies Nothing as the sender object, so events raised for this run carry no sender
            ' unless the receiving overload sets one.
            BlnRet = GetFolderList(StrVal_Path,
                                   BlnVal_SubFolder,
                                   IntVal_Attributes,
                                   IntVal_NotAttributes,
                                   BlnVal_AccessFolder,
                                   EventVal_GetFolderListOneAdd,
                                   EventVal_GetFolderListEnd, SenderObjLp, BlnVal_Synchronization)
        Catch ex As Exception

        End Try
End_Step:
        Return BlnRet
    End Function
End Class
