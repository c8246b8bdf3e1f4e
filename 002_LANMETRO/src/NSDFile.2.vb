Imports System.IO
Imports System.Collections
Imports System.Runtime.InteropServices
Partial Public Class CYRIBEXFile

#Region "定数,変数,構造体 "

    '************************************************************************
    '** ファイル一覧取得メソッド関連事項
    '************************************************************************

    '＜オプションパラメータ 一覧取得する/しない,名称、値、設定区分(8)>
#If False Then
    ''' <summary>
    ''' Read only when a run starts: GetFileList copies this flag into the new FILE_GET_INFO
    ''' together with the style and size values below, so changing them during an asynchronous run
    ''' does not affect that run.
    ''' </summary>
    Public BlnCls_GetFileList_SelectFileSize As Boolean                 '詳細取得(ファイルサイズ) [False:全てのファイルサイズ True:指定による]
    ''' <summary>
    ''' Copied unchanged into FILE_GET_INFO.Int_GetFileList_SelectFileSize_Style for each run; the
    ''' value is not range-checked here.
    ''' </summary>
    Public IntCls_GetFileList_SelectFileSize_Style As Integer           '抽出区分(ファイルサイズ) [1:指定ファイルサイズ以下　2:指定ファイルサイズ未満	3:指定ファイルサイズより大きいもの　　4:指定ファイルサイズ以上] 
    ''' <summary>
    ''' Passed as given into Int_GetFileList_SelectFileSize_Size; the unit conversion is left to the
    ''' code that reads FILE_GET_INFO.
    ''' </summary>
    Public IntCls_GetFileList_SelectFileSize_Size As Integer            '詳細取得(ファイルサイズ)指定ファイルサイズ(単位　１Ｋ)

    ''' <summary>
    ''' Copied into FILE_GET_INFO.Bln_GetFileList_GetDate at run start, alongside the reference date
    ''' that GetFileList computes.
    ''' </summary>
    Public BlnCls_GetFileList_GetDate As Boolean                        '詳細取得(ファイル日付)[False:全てのファイル日付 True:指定による]
    Public IntCls_GetFileList_GetDate_Kind As Integer                   '詳細取得(ファイル日付)[1:更新日付/2:作成日付]
    ''' <summary>
    ''' Copied as given; which of the month, day or FROM/TO fields matter depends on this style
    ''' value.
    ''' </summary>
    Public IntCls_GetFileList_GetDate_Style As Integer                  '検索(ファイル日付)[1:年指定 2:年月指定 3:年月日指定 11:FROM~TO]
    Public IntCls_GetFileList_GetDate_Style_Month As Integer            '指定【月】
    Public IntCls_GetFileList_GetDate_Style_Day As Integer              '指定【日】
    ''' <summary>
    ''' Date is a value type, so the run keeps its own copy of this bound and of EndYMD.
    ''' </summary>
    Public DateCls_GetFileList_GetDate_Style_StartYMD As Date           'FROM:年月日  
    Public DateCls_GetFileList_GetDate_Style_EndYMD As Date             'TO  :年月日  

    Public ObjCls_Sender As Object
    '=================================================================================
    '　機能： 関数追加変数
    '---------------------------------------------------------------------------------
    '　GetFileListの実行区分
    Private IntCls_GetFileListRun As CYRIBEX_File_Run_Style           '実行状態区分   0:一覧取得中でない  1:一覧取得中
    '　ソート関連パラメータ
    Private IntCls_GetFileList_SortStyle As CYRIBEX_FileList_Sort_Style         'ソートの有無と有る場合の区分
    ''' <summary>
    ''' Consulted only when a new sorted file list is built under SortOn; a SortedList that already
    ''' exists is cleared and keeps its earlier comparer.
    ''' </summary>
    Private IntCls_GetFileList_SortType As CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE
    ''' <summary>
    ''' GetFileList resets this to False at the start of every run, so a stop must be requested
    ''' after the run has begun.
    ''' </summary>
    Private BlnCls_StopGetFileList As Boolean                       '一覧取得中止指示  true:停止 False:未指示状態

    '=================================================================================
    '　機能： カスタムイベント
    '=================================================================================
    Public Event Event_GetFileListOneAdd As FileListEventHandler
    ''' <summary>
    ''' Checked for Nothing when deciding Bln_AddRange. A registered per-file handler disables bulk
    ''' adding.
    ''' </summary>
    Private IntCls_Instance_Event_GetFileListOneAdd As FileListEventHandler           'ファイルが１件取得された時に発生

    ''' <summary>
    ''' Folder storage used when the sort style is UnKnown or LastSort; with SortOn, Cls_SFolderInfo
    ''' is used instead.
    ''' </summary>
    Public Cls_FolderInfo As ArrayList
    ''' <summary>
    ''' When created, it uses CYRIBEX_FOLDER_SEARCH_DATA_INFO as its comparer, whatever the file
    ''' sort type is.
    ''' </summary>
    Public Cls_SFolderInfo As SortedList
#End If

#End Region
#Region "WindowsAPI"

#End Region
#Region "ファイル一覧取得メソッド "
    ''' <summary>
    ''' ファイル一覧を取得する
    ''' </summary>
    Public Function GetFileList(ByVal StrVal_Path As String, ByVal BlnVal_SubFolder As Boolean, ByVal EventVal_GetFileListOneAdd As FileListEventHandler, ByVal EventVal_GetFileListOneFolderEnd As FileListEventHandler, ByVal EventVal_GetFileListEnd As FileListEventHandler, Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        ' Starts as False, so any exception from the delegated call, swallowed by the empty Catch,
        ' returns False.
        GetFileList = False
        Try
            ' Defaults: no search pattern, no attribute filters, System as the folder attributes
            ' not to check, and no all-folders-end handler.
            GetFileList = GetFileList(StrVal_Path, Nothing, BlnVal_SubFolder, CType(0, FileAttributes), CType(0, FileAttributes), FileAttributes.System, EventVal_GetFileListOneAdd, EventVal_GetFileListOneFolderEnd, Nothing, EventVal_GetFileListEnd, BlnVal_Synchronization)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' ファイル一覧を取得する(検索パターン指定)
    ''' </summary>
    Public Function GetFileList(ByVal StrVal_Path As String, ByVal StrVal_SearchPattern As String, ByVal BlnVal_SubFolder As Boolean, ByVal EventVal_GetFileListOneAdd As FileListEventHandler, ByVal EventVal_GetFileListOneFolderEnd As FileListEventHandler, ByVal EventVal_GetFileListEnd As FileListEventHandler, Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        GetFileList = False
        Try
            ' Same defaults as the overload above, but with the caller's pattern string, which the
            ' full overload splits and validates.
            GetFileList = GetFileList(StrVal_Path, StrVal_SearchPattern, BlnVal_SubFolder, CType(0, FileAttributes), CType(0, FileAttributes), FileAttributes.System, EventVal_GetFileListOneAdd, EventVal_GetFileListOneFolderEnd, Nothing, EventVal_GetFileListEnd, BlnVal_Synchronization)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' ファイル一覧を取得する(検索パターン,属性指定)
    ''' </summary>
    Public Function GetFileList(ByVal StrVal_Path As String, ByVal StrVal_SearchPattern As String, ByVal BlnVal_SubFolder As Boolean, ByVal IntVal_Attributes As FileAttributes, ByVal IntVal_NotAttributes As FileAttributes, ByVal EventVal_GetFileListOneAdd As FileListEventHandler, ByVal EventVal_GetFileListOneFolderEnd As FileListEventHandler, ByVal EventVal_GetFileListEnd As FileListEventHandler, Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        GetFileList = False
        Try
            ' The attribute filters are forwarded unchanged; when both are non-zero, bulk adding
            ' is ruled out in the full overload.
            GetFileList = GetFileList(StrVal_Path, StrVal_SearchPattern, BlnVal_SubFolder, IntVal_Attributes, IntVal_NotAttributes, FileAttributes.System, EventVal_GetFileListOneAdd, EventVal_GetFileListOneFolderEnd, Nothing, EventVal_GetFileListEnd, BlnVal_Synchronization)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' ファイル一覧を取得する(検索パターン,属性,チェックしないフォルダ属性指定)
    ''' </summary>
    Public Function GetFileList(ByVal StrVal_Path As String, ByVal StrVal_SearchPattern As String, ByVal BlnVal_SubFolder As Boolean, ByVal IntVal_Attributes As FileAttributes, ByVal IntVal_NotAttributes As FileAttributes, ByVal IntVal_NotCheckFolderAttributes As FileAttributes, ByVal EventVal_GetFileListOneAdd As FileListEventHandler, ByVal EventVal_GetFileListOneFolderEnd As FileListEventHandler, ByVal EventVal_GetFileListEnd As FileListEventHandler, Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        GetFileList = False
        Try
            ' Passes Nothing for the all-folders-end handler, which the full overload hands on
            ' unchanged to AddHandler_Event_GetFileListOneAllFolderEnd.
            GetFileList = GetFileList(StrVal_Path, StrVal_SearchPattern, BlnVal_SubFolder, IntVal_Attributes, IntVal_NotAttributes, IntVal_NotCheckFolderAttributes, EventVal_GetFileListOneAdd, EventVal_GetFileListOneFolderEnd, Nothing, EventVal_GetFileListEnd, BlnVal_Synchronization)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' ファイル一覧を取得する(全フォルダ終了イベント指定)
    ''' </summary>
    Public Function GetFileList(ByVal StrVal_Path As String, ByVal StrVal_SearchPattern As String, ByVal BlnVal_SubFolder As Boolean, ByVal IntVal_Attributes As FileAttributes, ByVal IntVal_NotAttributes As FileAttributes, ByVal IntVal_NotCheckFolderAttributes As FileAttributes, ByVal EventVal_GetFileListOneAdd As FileListEventHandler, ByVal EventVal_GetFileListOneFolderEnd As FileListEventHandler, ByVal EventVal_GetFileListOneAllFolderEnd As FileListEventHandler, ByVal EventVal_GetFileListEnd As FileListEventHandler, Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        GetFileList = False
        Try
            ' Passes Nothing as the sender object.
            GetFileList = GetFileList(StrVal_Path, StrVal_SearchPattern, BlnVal_SubFolder, IntVal_Attributes, IntVal_NotAttributes, IntVal_NotCheckFolderAttributes, EventVal_GetFileListOneAdd, EventVal_GetFileListOneFolderEnd, EventVal_GetFileListOneAllFolderEnd, EventVal_GetFileListEnd, Nothing, BlnVal_Synchronization)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' ファイル一覧を取得する(送信オブジェクト指定)
    ''' </summary>
    Public Function GetFileList(ByVal StrVal_Path As String, ByVal StrVal_SearchPattern As String, ByVal BlnVal_SubFolder As Boolean, ByVal IntVal_Attributes As FileAttributes, ByVal IntVal_NotAttributes As FileAttributes, ByVal IntVal_NotCheckFolderAttributes As FileAttributes, ByVal EventVal_GetFileListOneAdd As FileListEventHandler, ByVal EventVal_GetFileListOneFolderEnd As FileListEventHandler, ByVal EventVal_GetFileListOneAllFolderEnd As FileListEventHandler, ByVal EventVal_GetFileListEnd As FileListEventHandler, ByRef ObjRef_Object As Object, Optional ByVal BlnVal_Synchronization As Boolean = False) As Boolean
        ' The result stays False until the synchronous call returns True or the asynchronous
        ' launch succeeds; Finally uses this value to decide whether to clean up.
        GetFileList = False
        ' Set before Try so Finally can restore NotRunning on failure. The stop flag is cleared so
        ' an earlier stop request cannot cancel this run.
        IntCls_GetFileListRun = CYRIBEX_File_Run_Style.Running
        BlnCls_StopGetFileList = False
        ' Records whether the asynchronous launch was attempted, so Finally can pass 0 rather than
        ' -1 to GetFileList_Dispose.
        Dim BlnLoc_BeginInvoke As Boolean = False
        Try
            ' Only the existence check uses the resolved folder name; GetFileListSub still
            ' receives the original StrVal_Path.
            Dim StrLoc_FolderName As String = GetRunFolderName(StrVal_Path)
            ' A folder that does not exist leaves the result False, and Finally disposes with -1.
            If IsFolder(StrLoc_FolderName) Then
                ' A new settings object for each run holds everything GetFileListSub needs, so one
                ' run does not share option state with a later call.
                Dim ClsLoc_FileGetInfo As New FILE_GET_INFO
                Dim StrLoc_SearchPattern As String = StrVal_SearchPattern
                If Not String.IsNullOrEmpty(StrLoc_SearchPattern) Then
                    ' Empty pieces are skipped. With separator ";", the pattern "*.txt;;*.csv"
                    ' yields two patterns.
                    Dim StrArLoc_Split As String() = StrLoc_SearchPattern.Split({StrCls_SearchPatterndelimiter}, StringSplitOptions.None)
                    ' Stays Nothing until the first non-empty piece arrives; each piece after that
                    ' grows the array by one element.
                    Dim StrArLoc_Pattern As String() = Nothing
                    Dim IntLoc_Count As Integer = 0
                    For Each StrLoc_OnePattern As String In StrArLoc_Split
                        If Not String.IsNullOrEmpty(StrLoc_OnePattern) Then
                            ' ReDim Preserve keeps the earlier elements. For "*.txt;;*.csv" the
                            ' array goes from index 0 to indexes 0..1, and the empty middle piece
                            ' never reaches it.
                            ReDim Preserve StrArLoc_Pattern(IntLoc_Count)
                            StrArLoc_Pattern(IntLoc_Count) = StrLoc_OnePattern
                            IntLoc_Count += 1
                        End If
                    Next
                    ' If every piece is empty, for example a pattern made only of separators, no
                    ' pattern is stored and no pattern validation runs.
                    If IntLoc_Count <> 0 Then
                        ClsLoc_FileGetInfo.Str_SearchPattern = StrArLoc_Pattern
                        ' Style 1 means one pattern and 2 means several. When no piece is
                        ' non-empty, the style stays at its default.
                        If IntLoc_Count <> 1 Then
                            ClsLoc_FileGetInfo.Int_SearchPatternStyle = 2
                        Else
                            ClsLoc_FileGetInfo.Int_SearchPatternStyle = 1
                        End If
                        ' Validation runs after the patterns are stored, but before any storage is
                        ' prepared or handlers are registered. A rejected pattern therefore leaves
                        ' no handlers attached.
                        For Each StrLoc_CheckPattern As String In ClsLoc_FileGetInfo.Str_SearchPattern
                            ' Any pattern that contains "..\" or "../", ends with "..", or fails
                            ' the name checks exits Try with False. Finally then disposes with -1.
                            If StrLoc_CheckPattern.IndexOf(".." & Path.DirectorySeparatorChar) <> -1 OrElse StrLoc_CheckPattern.IndexOf(".." & Path.AltDirectorySeparatorChar) <> -1 OrElse StrLoc_CheckPattern.EndsWith("..") OrElse Not IsUseOkFileName(StrLoc_CheckPattern, True) OrElse Not IsUseOkPathName(StrLoc_CheckPattern, False) Then
                                ' Leaves the Try block with the result still False, so Finally
                                ' calls GetFileList_Dispose(-1) and resets the run state.
                                Exit Try
                            End If
                        Next
                    End If
                End If

                'ファイル一覧の格納先を準備
                Select Case IntCls_GetFileList_SortStyle
                    ' Existing lists are cleared and reused, so a caller holding a reference sees
                    ' its contents emptied.
                    Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                        ' The same sort style also decides the folder storage and whether bulk
                        ' adding is allowed, so these three choices stay consistent within one
                        ' run.
                        If Cls_FileInfo IsNot Nothing Then
                            Cls_FileInfo.Clear()
                        Else
                            Cls_FileInfo = New ArrayList
                        End If
                    Case CYRIBEX_FileList_Sort_Style.SortOn
                        ' A reused SortedList keeps the comparer it was built with. A new sort
                        ' type takes effect only after Dispose_GetFileList_Collections sets it to
                        ' Nothing.
                        If Cls_SFileInfo IsNot Nothing Then
                            Cls_SFileInfo.Clear()
                        Else
                            ' FullPathName and FileSize use their own comparer types; every other
                            ' sort type goes through the general comparer configured below.
                            Select Case IntCls_GetFileList_SortType
                                Case CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
                                    Dim ClsLoc_FullPathNameComparer As New CYRIBEX_FILE_SEARCH_DATA_INFO_FullPathName
                                    Cls_SFileInfo = New SortedList(ClsLoc_FullPathNameComparer)
                                Case CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE.FileSize
                                    Dim ClsLoc_FileSizeComparer As New CYRIBEX_FILE_SEARCH_DATA_INFO_FileSize
                                    Cls_SFileInfo = New SortedList(ClsLoc_FileSizeComparer)
                                Case Else
                                    Dim ClsLoc_Comparer As New CYRIBEX_FILE_SEARCH_DATA_INFO
                                    ' Holds one direction per sort key: a single ASC entry for
                                    ' FileName, and two ASC entries (name, then size) for
                                    ' FileName_FileSize.
                                    Dim EnumArLoc_SortType As CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_TYPE() = Nothing
                                    Select Case IntCls_GetFileList_SortType
                                        Case CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName
                                            ReDim EnumArLoc_SortType(0)
                                            EnumArLoc_SortType(0) = CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_TYPE.ASC
                                        Case CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName_FileSize
                                            ReDim EnumArLoc_SortType(1)
                                            EnumArLoc_SortType(0) = CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_TYPE.ASC
                                            EnumArLoc_SortType(1) = CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_TYPE.ASC
                                    End Select
                                    ' For sort types other than FileName and FileName_FileSize,
                                    ' Nothing is passed here.
                                    ClsLoc_Comparer.SetSortType(EnumArLoc_SortType)
                                    ' SortStyle is set from GetFileList_SortType, which is a
                                    ' different member from the field IntCls_GetFileList_SortType
                                    ' tested in the Select above.
                                    ClsLoc_Comparer.SortStyle = GetFileList_SortType
                                    ' The comparer is fixed when the SortedList is constructed,
                                    ' which is why only a newly created list picks up a changed
                                    ' sort type.
                                    Cls_SFileInfo = New SortedList(ClsLoc_Comparer)
                            End Select
                        End If
                End Select

                'フォルダ一覧の格納先を準備
                Select Case IntCls_GetFileList_SortStyle
                    ' The folder storage follows the same rule as the file storage: the list is
                    ' cleared when present, otherwise created.
                    Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                        If Cls_FolderInfo IsNot Nothing Then
                            Cls_FolderInfo.Clear()
                        Else
                            Cls_FolderInfo = New ArrayList
                        End If
                    Case CYRIBEX_FileList_Sort_Style.SortOn
                        If Cls_SFolderInfo IsNot Nothing Then
                            Cls_SFolderInfo.Clear()
                        Else
                            Dim ClsLoc_FolderComparer As New CYRIBEX_FOLDER_SEARCH_DATA_INFO
                            ' The folder comparer does not depend on IntCls_GetFileList_SortType,
                            ' so folders are ordered the same way for every file sort type.
                            Cls_SFolderInfo = New SortedList(ClsLoc_FolderComparer)
                        End If
                End Select

                ' Copied after the pattern checks pass, so a rejected call never fills in these
                ' values.
                ClsLoc_FileGetInfo.Bln_SubFolder = BlnVal_SubFolder
                ClsLoc_FileGetInfo.Int_Attributes = IntVal_Attributes
                ClsLoc_FileGetInfo.Int_NotAttributes = IntVal_NotAttributes
                ClsLoc_FileGetInfo.Int_NotCheckFolderAttributes = IntVal_NotCheckFolderAttributes
                ' Class-level filter settings are copied at this point; Boolean, Integer and Date
                ' are value types, so later assignments to the class fields do not reach this run.
                ClsLoc_FileGetInfo.Bln_GetFileList_SelectFileSize = BlnCls_GetFileList_SelectFileSize
                ClsLoc_FileGetInfo.Int_GetFileList_SelectFileSize_Style = IntCls_GetFileList_SelectFileSize_Style
                ClsLoc_FileGetInfo.Int_GetFileList_SelectFileSize_Size = IntCls_GetFileList_SelectFileSize_Size
                With ClsLoc_FileGetInfo
                    ' Reference date taken once per run as the UTC calendar date without time, so
                    ' every file is compared against the same day.
                    .Date_GetFileList_GetDate_StdYMD = Convert.ToDateTime(DateTime.UtcNow.ToString("yyyy/MM/dd"))
                    .Bln_GetFileList_GetDate = BlnCls_GetFileList_GetDate
                    .Int_GetFileList_GetDate_Kind = IntCls_GetFileList_GetDate_Kind
                    .Int_GetFileList_GetDate_Style = IntCls_GetFileList_GetDate_Style
                    .Int_GetFileList_GetDate_Style_Month = IntCls_GetFileList_GetDate_Style_Month
                    .Int_GetFileList_GetDate_Style_Day = IntCls_GetFileList_GetDate_Style_Day
                    .Date_GetFileList_GetDate_Style_StartYMD = DateCls_GetFileList_GetDate_Style_StartYMD
                    .Date_GetFileList_GetDate_Style_EndYMD = DateCls_GetFileList_GetDate_Style_EndYMD
                    ' The sender is read from the ByRef parameter here; the run only ever sees the
                    ' object that was referenced at this moment.
                    .Obj_Sender = ObjRef_Object
                End With

                ' Handlers are registered before the run starts. The synchronous branch removes
                ' them right after it finishes.
                AddHandler_Event_GetFileListOneAdd(EventVal_GetFileListOneAdd)
                ' Each handler argument is handed to its own Add method, including Nothing for
                ' handlers that the shorter overloads do not supply.
                AddHandler_Event_GetFileListOneFolderEnd(EventVal_GetFileListOneFolderEnd)
                AddHandler_Event_GetFileListOneAllFolderEnd(EventVal_GetFileListOneAllFolderEnd)
                AddHandler_Event_GetFileListEnd(EventVal_GetFileListEnd)

                With ClsLoc_FileGetInfo
                    ' Reset explicitly so the value never depends on the FILE_GET_INFO default.
                    .Bln_AddRange = False
                    ' Bulk adding only when there are no attribute filters, at most one pattern,
                    ' no per-file handler and no SortOn storage.
                    If .Int_Attributes = 0 AndAlso .Int_NotAttributes = 0 AndAlso .Int_SearchPatternStyle <> 2 AndAlso IntCls_Instance_Event_GetFileListOneAdd Is Nothing Then
                        ' With SortOn, no Case matches, so Bln_AddRange stays False and entries go
                        ' into the sorted lists one at a time.
                        Select Case IntCls_GetFileList_SortStyle
                            Case CYRIBEX_FileList_Sort_Style.UnKnown, CYRIBEX_FileList_Sort_Style.LastSort
                                .Bln_AddRange = True
                        End Select
                    End If
                End With

                ' Runs on the caller's thread. The return value is GetFileListSub's result.
                If BlnVal_Synchronization Then
                    ' If GetFileListSub returns False, Finally disposes with -1 and sets
                    ' NotRunning. If it throws, the Remove calls below are skipped and the
                    ' Catch/Finally path runs instead.
                    GetFileList = GetFileListSub(ClsLoc_FileGetInfo, StrVal_Path)
                    ' The handlers are removed in the same order they were registered, and only
                    ' after GetFileListSub has returned on this thread.
                    RemoveHandler_Event_GetFileListOneAdd()
                    RemoveHandler_Event_GetFileListOneFolderEnd()
                    RemoveHandler_Event_GetFileListOneAllFolderEnd()
                    RemoveHandler_Event_GetFileListEnd()
                Else
                    ' The delegate is bound to GetFileListSub, so the background work is exactly
                    ' the same call that the synchronous branch makes directly.
                    Dim DelLoc_GetFileListAll As New GetFileListAll(AddressOf GetFileListSub)
                    ' Bundles the delegate and the settings object. It becomes the AsyncState of
                    ' the IAsyncResult that GetFileListSubCallBack receives, and that gives the
                    ' callback the delegate it needs for EndInvoke.
                    Dim ClsLoc_GetInfo2 As New NSDFILE_GET_INFO_2
                    ClsLoc_GetInfo2.FileList = DelLoc_GetFileListAll
                    ClsLoc_GetInfo2.ClsFileGetInfo = ClsLoc_FileGetInfo
                    ' Set before BeginInvoke so that if the call throws, Finally disposes with 0
                    ' instead of -1.
                    BlnLoc_BeginInvoke = True
                    ' Delegate.BeginInvoke queues GetFileListSub on a thread-pool thread and calls
                    ' GetFileListSubCallBack when it completes. Registered handlers may therefore
                    ' be raised off the caller's thread.
                    DelLoc_GetFileListAll.BeginInvoke(ClsLoc_FileGetInfo, StrVal_Path, New AsyncCallback(AddressOf GetFileListSubCallBack), ClsLoc_GetInfo2)
                    ' True here only means the background run was started; results arrive through
                    ' the callback.
                    GetFileList = True
                End If
            End If
        Catch ex As Exception

        Finally
            ' Cleanup runs only on failure. On success the state stays Running.
            If Not GetFileList Then
                ' 0 is used once a background launch was attempted, and -1 when the run failed
                ' before that point (missing folder, bad pattern, or a failed synchronous run).
                If BlnLoc_BeginInvoke Then
                    GetFileList_Dispose(0)
                Else
                    GetFileList_Dispose(-1)
                End If
                ' Resetting to NotRunning is the last cleanup step on failure, so the state
                ' changes only after GetFileList_Dispose has run.
                IntCls_GetFileListRun = CYRIBEX_File_Run_Style.NotRunning
            End If
        End Try
    End Function
#End Region
End Class
