' Runs the per-folder and per-file steps of a recursive folder copy, driven by callbacks from a
' file-and-folder lister, a file-and-folder counter and one CYRIBEXCopyFile per file. The lister
' reports each folder, which is mapped under the destination root and announced. It reports each
' file, which is announced to the caller and then copied. At the end it triggers a wait for
' unfinished copies before the completion event is raised. Each file copy calls back with write
' progress and with its result, which updates the copied, skipped and error tallies and may stop
' the whole run. The tallies, the in-flight copy counter, the wait flag, the stop flag and the end
' style are shared by all these callbacks. Every stop request goes through
' StopSet_GetFileCallback, and SetEndStyle keeps only the first end reason recorded.
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports CsOSIDLibrary
Partial Public Class CYRIBEXFile
    Partial Public Class CYRIBEXCopyFolder
#If False Then
        '作成方法指定
        Private IntCls_CreateFolderStyle As CYRIBEX_CREATE_FOLDER_STYLE
        'ファイルコピー上書き
        Private BlnCls_OverWrite As Boolean
        '読み取り専用ファイル対応
        Private BlnCls_OverWriteReadOnly As Boolean
        'コピー先にファイルが存在する場合スキップする
        Private BlnCls_OverWriteFileErrSkip As Boolean
        'コピー元ファイルが存在しない場合スキップする
        Private BlnCls_CopyErrorSkipNoStop As Boolean
        'コピー後に比較する
        Private BlnCls_CopyCompare As Boolean
        '停止
        Private BlnCls_StopCopyFolder As Boolean
        'フォルダーコピー
        Private Cls_File As CYRIBEXFile
        'ファイルフォルダーリスト取得用
        Private Cls_FileAndFolder_GetList As CYRIBEXFile
        'ファイルフォルダーリスト件数取得用
        Private Cls_FileAndFolder_GetListFolderCount As CYRIBEXFile
        '非同期での表示制御用
        Private Cls_DispControl As CYRIBEX_Asynchronization_DispControl
        'コピー元のルートパスをコピー先のルートに置換えた時の開始位置
        Private IntCls_CopyFolder_Source_RootFolderLength As Integer
        'コピー先のルートフォルダー
        Private StrCls_CopyFolder_Destination_RootFolder As String
        ''' <summary>
        ''' コピーファイル数カウンター
        ''' </summary>
        Public IntCls_CopyFolder_CopyFileCounter As Integer
        ''' <summary>
        ''' 同時にコピーするファイル数
        ''' </summary>
        Public IntCls_CopyFolder_Copy_SimultaneouslyCounter As Integer
        ''' <summary>
        ''' ファイル処理が終わるまで待つ
        ''' </summary>
        Public BlnCls_CopyFolder_WaiteCopyFile As Boolean
        ''' <summary>
        ''' データ待ちチェック時間
        ''' </summary>
        Public IntCls_CopyFolder_CheckWaiteTime As Integer
        ''' <summary>
        ''' 終了スタイル
        ''' </summary>
        Public IntCls_CopyFolder_EndStyle As CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle
        ''' <summary>
        ''' 処理ファイル数
        ''' </summary>
        Public IntCls_AllFileCount As Integer
        ''' <summary>
        ''' コピーファイル数
        ''' </summary>
        Public IntCls_CopyFileCount As Integer
        ''' <summary>
        ''' スキップファイル数
        ''' </summary>
        Public IntCls_SkipFileCount As Integer
        ''' <summary>
        ''' コピーエラーファイル数
        ''' </summary>
        Public IntCls_CopyErrFileCount As Integer
        ''' <summary>
        ''' 処理フォルダー数
        ''' </summary>
        Public IntCls_AllFodlerCount As Integer

        '追加イベント 
        Private IntCls_Instance_Event_CopyFolderOneAdd As CopyFolderEventHandler
        'ファイルのデータを書き込んだ時に発生する
        Private IntCls_Instance_Event_CopyFolder_FileDataWrite As CYRIBEXCopyFile.FileCopyEventHandler
        'ファイルコピーが終了した時に発生する
        Private IntCls_Instance_Event_CopyFolder_FileCopyEnd As CYRIBEXCopyFile.FileCopyEventHandler
        '１フォルダーのコピーが終了した時に発生する
        Private IntCls_Instance_Event_CopyFolderOneFolderEnd As CopyFolderEventHandler
        'フォルダーコピーが終了した時に発生する
        Private IntCls_Instance_Event_CopyFolderEnd As CopyFolderEventHandler

        ''' <summary>
        ''' コピー後に比較する
        ''' </summary>
        Public Property CopyCompare As Boolean
#End If

        ''' <summary>
        ''' 表示コントロール初期設定
        ''' </summary>
        ''' <param name="Val_Control"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SetControl_Init(ByVal Val_Control As CYRIBEX_Asynchronization_DispControl) As Boolean
            ' Resets the copy-folder display before a run and returns True when it finishes,
            ' including when there is no display control to reset; any exception is swallowed and
            ' the result stays False. The work is driven by the class's stored Cls_DispControl.
            Dim BlnRes As Boolean = False
            Try
                ' All three checks short-circuit, so a missing display object, a missing control
                ' list or an empty list skips the reset without an exception.
                If Cls_DispControl Is Nothing = False AndAlso Cls_DispControl.Control Is Nothing = False AndAlso Cls_DispControl.Control.Count > 0 Then
                    Dim Cls_One As CYRIBEX_CopyFolderInfo
                    Dim Ary_Control As ArrayList
                    ' A temporary CYRIBEXCopyFile resets its own part of the display through the
                    ' same display control, and the Using block disposes it immediately
                    ' afterwards.
                    Using Cls_Copy As New CYRIBEXCopyFile
                        Cls_Copy.SetControl_Init(Cls_DispControl)
                    End Using
                    ' An info object with default values is what SetControlInit_CopyFolder_Sub
                    ' receives, so the display starts from the defaults of CYRIBEX_CopyFolderInfo.
                    Cls_One = New CYRIBEX_CopyFolderInfo
                    Ary_Control = Cls_DispControl.Control
                    ' Only Label and TextBox entries can carry out the reset; other control kinds
                    ' are passed over.
                    For IntLoop As Integer = 0 To Ary_Control.Count - 1
                        Dim Cls_Disp As CYRIBEX_DispControl = CType(Ary_Control(IntLoop), CYRIBEX_DispControl)
                        Select Case Cls_Disp.Int_ControlKind
                            Case CYRIBEX_DispControl_ControlKind.Label, CYRIBEX_DispControl_ControlKind.TextBox
                                ' Windows Forms controls may only be changed on the thread that
                                ' created them, so the reset is marshalled with Invoke through the
                                ' form that holds the control, and Invoke blocks until the reset
                                ' has run.
                                If Cls_Disp.Obj_Control Is Nothing = False Then
                                    '表示を初期化
                                    CType(CType(Cls_Disp.Obj_Control, Control).Parent.FindForm(), Control).Invoke(New SetControlCopyFolderHandler(AddressOf SetControlInit_CopyFolder_Sub), New Object() {Cls_One})
                                    ' One Invoke is enough, so the loop ends at the first Label or
                                    ' TextBox that has a real control.
                                    Exit For
                                End If
                        End Select
                        Cls_Disp = Nothing
                    Next
                End If
                BlnRes = True
            Catch ex As Exception
            End Try
            Return (BlnRes)
        End Function

#If False Then
        ''' <summary>
        ''' ファイル追加時に発生する
        ''' </summary>
        Public Event Event_CopyFolderOneAdd As CopyFolderEventHandler
        ''' <summary>
        '''  ファイルのデータを書き込んだ時に発生する
        ''' </summary>
        Public Event Event_CopyFolder_FileDataWrite As CYRIBEXCopyFile.FileCopyEventHandler
        ''' <summary>
        '''  ファイルコピーが終了した時に発生する
        ''' </summary>
        Public Event Event_CopyFolder_FileCopyEnd As CYRIBEXCopyFile.FileCopyEventHandler
        ''' <summary>
        ''' １フォルダーのコピーが終了した時に発生する
        ''' </summary>
        Public Event Event_CopyFolderOneFolderEnd As CopyFolderEventHandler
        ''' <summary>
        ''' フォルダーコピーが終了した時に発生する
        ''' </summary>
        Public Event Event_CopyFolderEnd As CopyFolderEventHandler
#End If

#Region "単一イベントハンドラの追加・削除"
        ''' <summary>
        ''' Keeps the delegate in a field so that RemoveHandler_Event_CopyFolderOneAdd can later
        ''' detach the same instance. A Nothing argument is ignored and leaves any earlier stored
        ''' handler as it was.
        ''' </summary>
        Private Sub AddHandler_Event_CopyFolderOneAdd(ByVal Ev As CopyFolderEventHandler)
            Try
                If Ev Is Nothing = False Then
                    'イベントをインスタンス変数に代入
                    IntCls_Instance_Event_CopyFolderOneAdd = Ev
                    'イベントの追加
                    AddHandler Me.Event_CopyFolderOneAdd, IntCls_Instance_Event_CopyFolderOneAdd
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Follows the same pattern for the per-write progress event: store the delegate, then
        ''' attach it, with Nothing ignored.
        ''' </summary>
        Private Sub AddHandler_Event_CopyFolder_FileDataWrite(ByVal Ev As CYRIBEXCopyFile.FileCopyEventHandler)
            Try
                If Ev Is Nothing = False Then
                    'イベントをインスタンス変数に代入
                    IntCls_Instance_Event_CopyFolder_FileDataWrite = Ev
                    'イベントの追加
                    AddHandler Me.Event_CopyFolder_FileDataWrite, IntCls_Instance_Event_CopyFolder_FileDataWrite
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Follows the same pattern for the event raised once per finished file copy.
        ''' </summary>
        Private Sub AddHandler_Event_CopyFolder_FileCopyEnd(ByVal Ev As CYRIBEXCopyFile.FileCopyEventHandler)
            Try
                If Ev Is Nothing = False Then
                    'イベントをインスタンス変数に代入
                    IntCls_Instance_Event_CopyFolder_FileCopyEnd = Ev
                    'イベントの追加
                    AddHandler Me.Event_CopyFolder_FileCopyEnd, IntCls_Instance_Event_CopyFolder_FileCopyEnd
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Follows the same pattern for the event raised once per folder that the lister reports.
        ''' </summary>
        Private Sub AddHandler_Event_CopyFolderOneFolderEnd(ByVal Ev As CopyFolderEventHandler)
            Try
                If Ev Is Nothing = False Then
                    'イベントをインスタンス変数に代入
                    IntCls_Instance_Event_CopyFolderOneFolderEnd = Ev
                    'イベントの追加
                    AddHandler Me.Event_CopyFolderOneFolderEnd, IntCls_Instance_Event_CopyFolderOneFolderEnd
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Follows the same pattern for the single event raised after the whole folder copy has
        ''' finished.
        ''' </summary>
        Private Sub AddHandler_Event_CopyFolderEnd(ByVal Ev As CopyFolderEventHandler)
            Try
                If Ev Is Nothing = False Then
                    'イベントをインスタンス変数に代入
                    IntCls_Instance_Event_CopyFolderEnd = Ev
                    'イベントの追加
                    AddHandler Me.Event_CopyFolderEnd, IntCls_Instance_Event_CopyFolderEnd
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Detaches only a handler that was stored by the matching add method, then clears the
        ''' field so that a second call does nothing.
        ''' </summary>
        Private Sub RemoveHandler_Event_CopyFolderOneAdd()
            Try
                If Me.IntCls_Instance_Event_CopyFolderOneAdd Is Nothing = False Then
                    'イベント削除
                    RemoveHandler Me.Event_CopyFolderOneAdd, IntCls_Instance_Event_CopyFolderOneAdd
                    IntCls_Instance_Event_CopyFolderOneAdd = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Does the same for the progress handler, so a repeated removal is harmless.
        ''' </summary>
        Private Sub RemoveHandler_Event_CopyFolder_FileDataWrite()
            Try
                If Me.IntCls_Instance_Event_CopyFolder_FileDataWrite Is Nothing = False Then
                    'イベント削除
                    RemoveHandler Me.Event_CopyFolder_FileDataWrite, IntCls_Instance_Event_CopyFolder_FileDataWrite
                    IntCls_Instance_Event_CopyFolder_FileDataWrite = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Does the same for the file-end handler.
        ''' </summary>
        Private Sub RemoveHandler_Event_CopyFolder_FileCopyEnd()
            Try
                If Me.IntCls_Instance_Event_CopyFolder_FileCopyEnd Is Nothing = False Then
                    'イベント削除
                    RemoveHandler Me.Event_CopyFolder_FileCopyEnd, IntCls_Instance_Event_CopyFolder_FileCopyEnd
                    IntCls_Instance_Event_CopyFolder_FileCopyEnd = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Does the same for the per-folder handler.
        ''' </summary>
        Private Sub RemoveHandler_Event_CopyFolderOneFolderEnd()
            Try
                If Me.IntCls_Instance_Event_CopyFolderOneFolderEnd Is Nothing = False Then
                    'イベント削除
                    RemoveHandler Me.Event_CopyFolderOneFolderEnd, IntCls_Instance_Event_CopyFolderOneFolderEnd
                    IntCls_Instance_Event_CopyFolderOneFolderEnd = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Does the same for the completion handler.
        ''' </summary>
        Private Sub RemoveHandler_Event_CopyFolderEnd()
            Try
                If Me.IntCls_Instance_Event_CopyFolderEnd Is Nothing = False Then
                    'イベント削除
                    RemoveHandler Me.Event_CopyFolderEnd, IntCls_Instance_Event_CopyFolderEnd
                    IntCls_Instance_Event_CopyFolderEnd = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

#End Region
        ''' <summary>
        ''' フォルダーコピーの１ファイル受信
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CopyFolder_OneFileCallBack(ByVal sender As System.Object, ByVal e As CYRIBEXFileFolderListEventArgs)
            ' Called by the lister once for each source file. It throttles to the concurrency
            ' limit, maps the file to its destination, lets the add event skip it or stop the run,
            ' and otherwise starts an asynchronous copy whose result arrives in
            ' CopyFolder_CopyFileEndCallback.
            Try

                ' Once any path has set the stop flag, further files are not copied and the lister
                ' is told to stop again.
                If BlnCls_StopCopyFolder = False Then
                    '受信した
                    BlnCls_CopyFolder_WaiteCopyFile = True
                    '同時コピー数に達している場合は待つ
                    If IntCls_CopyFolder_Copy_SimultaneouslyCounter > 0 Then
                        ' Throttle: with a limit of 3 and 3 copies in flight the loop sleeps, and
                        ' at 2 it proceeds. A limit of 0 or less disables the wait entirely.
                        While IntCls_CopyFolder_CopyFileCounter <> 0 AndAlso IntCls_CopyFolder_CopyFileCounter >= IntCls_CopyFolder_Copy_SimultaneouslyCounter
                            Thread.Sleep(IntCls_CopyFolder_CheckWaiteTime)
                        End While
                    End If
                    ' Path resolution goes through Cls_File.GetRunFileName(e.AddPath) before
                    ' FileInfo is built, and FullName is then used as the source path.
                    Dim Cls_File_FileInfo As New System.IO.FileInfo(Cls_File.GetRunFileName(e.AddPath))

                    'コピー元とコピー先ファイルを作成する
                    Dim StrVal_RelationalPath As String
                    Dim StrVal_OneDestinationFile As String
                    ' Cutting off the source root's length leaves the path relative to the root.
                    ' For example, a root length of 6 for C:\Src turns C:\Src\a\b.txt into
                    ' \a\b.txt, and a destination root of D:\Dst gives D:\Dst\a\b.txt. The source
                    ' path is assumed to start with that root.
                    StrVal_RelationalPath = Cls_File_FileInfo.FullName.Substring(IntCls_CopyFolder_Source_RootFolderLength)
                    StrVal_OneDestinationFile = StrCls_CopyFolder_Destination_RootFolder & StrVal_RelationalPath
                    Dim Ev As CYRIBEXCopyFolderEventArgs
                    ' The args start as NoErr. The add event's handler may set SkipFile or
                    ' SearchStop on them, and these are read just below.
                    Ev = New CYRIBEXCopyFolderEventArgs(Cls_File_FileInfo.FullName, StrVal_OneDestinationFile, CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr)
                    'ファイル追加イベント発生(コピーするかスキップするか)
                    RaiseEvent Event_CopyFolderOneAdd(Me, Ev)
                    '#22 スキップ追加を
                    If Ev.SkipFile Then
                        ' A skipped file never starts a copy, so no end callback will count it. It
                        ' is counted here and the display is refreshed at once.
                        IntCls_SkipFileCount = IntCls_SkipFileCount + 1
                        SetControl_CopyFolder(New CYRIBEX_CopyFolderInfo With {.Int_FileCount = IntCls_CopyFileCount,
                              .Int_SkipFileCount = IntCls_SkipFileCount,
                              .Int_CopyErrFileCount = IntCls_CopyErrFileCount, .Int_AllFileCount = IntCls_AllFileCount})
                    '停止ならファイル取得とフォルダー件数取得を停止
                    ElseIf Ev.SearchStop = False AndAlso BlnCls_StopCopyFolder = False Then
                        'ファイルを追加
                        Interlocked.Increment(IntCls_CopyFolder_CopyFileCounter)
                        ' The in-flight counter was raised atomically before the copy started, so
                        ' the throttle and the final wait in CopyFolder_EndCallBack see this copy.
                        ' CopyFolder_CopyFileEndCallback lowers it again.
                        Dim Cls_OneCopy As CYRIBEXCopyFile
                        Cls_OneCopy = New CYRIBEXCopyFile
                        ' Source attributes are carried over only in the CreateFileFolder style.
                        ' In other styles the copier keeps its default.
                        If IntCls_CreateFolderStyle = CYRIBEX_CREATE_FOLDER_STYLE.CreateFileFolder Then '作成日、最終変更日、最終実行日などを元ファイルに合わせる
                            Cls_OneCopy.CopySourceFolderAttributes = True
                        End If
                        ' The folder-level options are copied onto each new per-file copier,
                        ' because every file gets a fresh CYRIBEXCopyFile.
                        Cls_OneCopy.CopyDestinationOverWriteNoErr = BlnCls_OverWriteFileErrSkip
                        Cls_OneCopy.CopyCompare = BlnCls_CopyCompare
                        ' The copier calls back into this class for progress and completion.
                        ' Cls_DispControl lets it update the display, and the copier passes itself
                        ' as the callback object. A False return is handled only for the case of
                        ' an existing destination.
                        If Cls_OneCopy.CopyFile(Cls_File_FileInfo.FullName, StrVal_OneDestinationFile, BlnCls_OverWrite, BlnCls_OverWriteReadOnly,
                               AddressOf Me.CopyFolder_CopyFileDataWriteCallback,
                               AddressOf Me.CopyFolder_CopyFileEndCallback, Cls_DispControl, Cls_OneCopy) = False Then
                            'コピー先が作成されていて、上書き不可で読み取り専用対応不可ならスキップにする
                            If Cls_OneCopy.IsDestinationFileExists _
                                AndAlso (BlnCls_OverWrite = False OrElse BlnCls_OverWriteReadOnly = False) Then
                                '停止指示がない場合
                                If e.SearchStop = False Then
                                    ' When the destination already exists and overwriting or
                                    ' read-only handling is off, the display is refreshed unless
                                    ' the lister has already been told to stop. The tallies are
                                    ' not changed here.
                                    SetControl_CopyFolder(New CYRIBEX_CopyFolderInfo With {.Int_FileCount = IntCls_CopyFileCount,
                                       .Int_SkipFileCount = IntCls_SkipFileCount,
                                       .Int_CopyErrFileCount = IntCls_CopyErrFileCount, .Int_AllFileCount = IntCls_AllFileCount})
                                End If
                            End If
                        End If
                    Else
                        '停止設定
                        StopSet_GetFileCallback(e)
                    End If
                    ' Clearing the flag tells CopyFolder_EndCallBack that this file has been
                    ' handed off. From here the in-flight counter alone tracks it.
                    BlnCls_CopyFolder_WaiteCopyFile = False
                    Ev = Nothing
                    Cls_File_FileInfo = Nothing
                Else
                    '停止設定
                    StopSet_GetFileCallback(e)
                End If

            Catch ex As Exception
                ' The final wait must not keep waiting for a file that failed before its copy began.
                BlnCls_CopyFolder_WaiteCopyFile = False
            End Try
        End Sub
        ''' <summary>
        ''' フォルダー受信
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CopyFolder_OneAllFolderCallBack(ByVal sender As System.Object, ByVal e As CYRIBEXFileFolderListEventArgs)
            ' Called by the lister for each folder. It computes the matching destination folder,
            ' creates it only in one creation style, and raises the per-folder event, whose
            ' handler can stop the run.
            Try
                If BlnCls_StopCopyFolder = False Then
                    With e
                        'フォルダーコピーの場合
                        Dim Cls_Dir As New System.IO.DirectoryInfo(.AddPath)
                        Dim StrVal_RelationalPath As String
                        Dim StrVal_OneDestinationFolder As String
                        Dim StrVal_Destination_CreateFolderName As String
                        StrVal_RelationalPath = Cls_Dir.FullName
                        ' A folder path shorter than the stored root length maps to the
                        ' destination root itself, so Substring is never called with a start past
                        ' the end of the string.
                        If StrVal_RelationalPath.Length < IntCls_CopyFolder_Source_RootFolderLength Then
                            StrVal_RelationalPath = ""
                        Else
                            StrVal_RelationalPath = StrVal_RelationalPath.Substring(IntCls_CopyFolder_Source_RootFolderLength)
                        End If

                        StrVal_OneDestinationFolder = StrCls_CopyFolder_Destination_RootFolder & StrVal_RelationalPath
                        StrVal_Destination_CreateFolderName = StrVal_OneDestinationFolder
                        ' Only the CopyFolder_NoCheck_CreateFolder style creates the destination
                        ' folder here and copies the source folder's attributes onto it. In other
                        ' styles the event reports the computed path without creating anything.
                        If IntCls_CreateFolderStyle = CYRIBEX_CREATE_FOLDER_STYLE.CopyFolder_NoCheck_CreateFolder Then
                            '作成日、最終変更日、最終実行日などを元フォルダーに合わせる
                            Dim Cls_DesitinationDirInfo As New System.IO.DirectoryInfo(StrVal_OneDestinationFolder)
                            ' DirectoryInfo.Create does nothing if the folder already exists, so
                            ' folders reported again or existing already do not fail here.
                            Cls_DesitinationDirInfo.Create()
                            Cls_DesitinationDirInfo.Attributes = Cls_Dir.Attributes
                            StrVal_Destination_CreateFolderName = Cls_DesitinationDirInfo.FullName
                        End If

                        'フォルダー１コピー終了イベント発生
                        Dim Ev As CYRIBEXCopyFolderEventArgs = New CYRIBEXCopyFolderEventArgs(Cls_Dir.FullName, StrVal_Destination_CreateFolderName, IntCls_CopyFolder_EndStyle)
                        ' The current end style is passed so that handlers can see whether an
                        ' earlier error or stop has been recorded.
                        RaiseEvent Event_CopyFolderOneFolderEnd(Me, Ev)
                        ' A handler that sets SearchStop stops the lister and the counter, and
                        ' records UserStop if no other reason has been recorded yet.
                        If Ev.SearchStop Then
                            '停止設定
                            StopSet_GetFileCallback(e)
                        End If
                        Ev = Nothing
                    End With
                Else
                    '停止設定
                    StopSet_GetFileCallback(e)
                End If

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' フォルダーコピーの終了処理
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CopyFolder_EndCallBack(ByVal sender As System.Object, ByVal e As CYRIBEXFileFolderListEventArgs)
            ' Called by the lister when enumeration ends. It blocks until every started copy has
            ' reported back, raises the completion event with no paths, and always releases the
            ' lister's collections.
            Try
                ' With no lister there is nothing to wait for or release. The Finally block below
                ' runs on this exit too, but it finds nothing to release.
                If Cls_FileAndFolder_GetList Is Nothing Then Exit Sub
                '並列処理待ち
                While IntCls_CopyFolder_CopyFileCounter > 0 OrElse BlnCls_CopyFolder_WaiteCopyFile
                    Thread.Sleep(IntCls_CopyFolder_CheckWaiteTime)
                End While

                'フォルダーコピー終了イベント発生
                Dim Ev As CYRIBEXCopyFolderEventArgs = New CYRIBEXCopyFolderEventArgs(Nothing, Nothing, IntCls_CopyFolder_EndStyle)
                ' The args carry the final end style: NoErr, or the first stop or error reason
                ' that SetEndStyle kept.
                RaiseEvent Event_CopyFolderEnd(Me, Ev)
                Ev = Nothing

            Catch ex As Exception
            Finally
                ' Runs whether the wait and event succeed or throw, so the lister's collections
                ' are released once per run.
                If Cls_FileAndFolder_GetList Is Nothing = False Then
                    Cls_FileAndFolder_GetList.Dispose_GetFileList_Collections()
                End If
            End Try
        End Sub
        ''' <summary>
        ''' ファイルデータの書き込み中処理
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Sub CopyFolder_CopyFileDataWriteCallback(ByVal sender As System.Object, ByVal e As CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs)
            ' Forwards each chunk-write report of a per-file copy as
            ' Event_CopyFolder_FileDataWrite with a Nothing sender. The original CallbackObj,
            ' which is the per-file copier, is kept so handlers can tell the copies apart.
            Try
                ' After a stop, progress is no longer forwarded and the stop is sent back through
                ' the same args.
                If BlnCls_StopCopyFolder = False Then
                    With e
                        'ファイルデータを書き込んだ時に発生
                        Dim Ev As New CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs(.SourceFileSize, .CopySize, CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr, e.CallbackObj)
                        'イベント発生
                        RaiseEvent Event_CopyFolder_FileDataWrite(Nothing, Ev)
                        '指示があったら停止
                        If Ev.SearchStop Then
                            '停止設定
                            StopSet_GetFileCallback(e)
                        End If
                        Ev = Nothing
                    End With
                Else
                    '停止設定
                    StopSet_GetFileCallback(e)
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' ファイルコピー終了
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Public Sub CopyFolder_CopyFileEndCallback(ByVal sender As System.Object, ByVal e As CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs)
            ' Called once when a per-file copy finishes. It counts the file as skipped, copied or
            ' failed, releases its slot in the in-flight counter, and raises the file-end event. A
            ' stop requested by the handler, or an error while CopyErrorSkipNoStop is off, stops
            ' the whole run.
            Try
                With e
                    ' A skipped file counts as skipped whatever its EndStyle, so it never adds to
                    ' the error tally.
                    If .SkipData Then
                        IntCls_SkipFileCount = IntCls_SkipFileCount + 1
                    Else
                        Select Case .EndStyle
                            Case CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr
                                'エラーでなかった場合
                                IntCls_CopyFileCount = IntCls_CopyFileCount + 1
                            Case Else
                                IntCls_CopyErrFileCount = IntCls_CopyErrFileCount + 1
                        End Select
                    End If

                    ' The decrement is atomic because several copies may finish at once. It
                    ' matches the increment made when the copy was started, and lets the throttle
                    ' and the final wait move on.
                    Interlocked.Decrement(IntCls_CopyFolder_CopyFileCounter)
                    ' After a stop the file-end event is not raised, but the tallies above have
                    ' still been updated.
                    If BlnCls_StopCopyFolder = False Then
                        'ファイルコピーが終了した時に発生
                        Dim Ev As New CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs(.SourceFileSize, .CopySize, .EndStyle, .SkipData, e.CallbackObj)
                        'イベント発生
                        RaiseEvent Event_CopyFolder_FileCopyEnd(Nothing, Ev)
                        '指示があったら停止
                        If Ev.SearchStop Then
                            '停止
                            .SearchStop = True
                            '処理終了理由設定
                            SetEndStyle(CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.UserStop)
                            '停止フラグON
                            BlnCls_StopCopyFolder = True
                        End If
                        ' With CopyErrorSkipNoStop on, failed files are only counted and the run
                        ' continues. With it off, the first failure stops the lister and the
                        ' counter.
                        Ev = Nothing
                        'エラーもしくはユーザー操作停止の場合は停止する
                        If .EndStyle <> CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr AndAlso BlnCls_CopyErrorSkipNoStop = False Then
                            '処理終了理由設定
                            ' Recorded before the stop, which would otherwise record UserStop first.
                            SetEndStyle(.EndStyle)
                            '停止設定
                            StopSet_GetFileCallback(e)
                        End If
                    Else
                        '停止設定
                        StopSet_GetFileCallback(e)
                    End If
                    '停止指示がない場合にのみ表示更新
                    If .SearchStop = False Then
                        ' The display is refreshed only while this copy's args carry no stop
                        ' request, so the last figures shown stay as they were when the stop
                        ' happened.
                        SetControl_CopyFolder(New CYRIBEX_CopyFolderInfo With {.Int_FileCount = IntCls_CopyFileCount,
                       .Int_SkipFileCount = IntCls_SkipFileCount,
                       .Int_CopyErrFileCount = IntCls_CopyErrFileCount, .Int_AllFileCount = IntCls_AllFileCount})
                    End If
                End With
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' フォルダーファイルカウント中処理
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CopyFolder_FileFolderCountOneFileCallBack(ByVal sender As System.Object, ByVal e As CYRIBEXFileFolderCountEventArgs)
            ' Called repeatedly while the background counter walks the source tree. It updates the
            ' total file count shown to the user, but only in steps, to limit the number of
            ' display calls.
            Dim Cls_One As CYRIBEX_CopyFolderInfo
            Try
                If BlnCls_StopCopyFolder = False Then
                    With e
                        ' The display is refreshed only when the count has grown by more than 50
                        ' since the last refresh. From 100, a count of 151 updates the total to
                        ' 151, while a count of 150 leaves it at 100.
                        If IntCls_AllFileCount + 50 < .FileCount Then
                            IntCls_AllFileCount = .FileCount
                            Cls_One = New CYRIBEX_CopyFolderInfo
                            ' Int_SetNo 1 marks this info as coming from the counting pass rather
                            ' than from a copy result. It is set the same way in both counting
                            ' callbacks.
                            Cls_One.Int_SetNo = 1
                            Cls_One.Int_AllFileCount = IntCls_AllFileCount
                            Cls_One.Int_FileCount = IntCls_CopyFileCount
                            Cls_One.Int_SkipFileCount = IntCls_SkipFileCount
                            Cls_One.Int_CopyErrFileCount = IntCls_CopyErrFileCount
                            SetControl_CopyFolder(Cls_One)
                            Cls_One = Nothing
                        End If

                    End With
                Else
                    ' Setting SearchStop tells the counter to stop walking once a stop has been
                    ' requested.
                    With e
                        '停止
                        .SearchStop = True

                    End With
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' フォルダーファイルカウント終了処理
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Private Sub CopyFolder_FileFolderCountEndCallBack(ByVal sender As System.Object, ByVal e As CYRIBEXFileFolderCountEventArgs)
            ' Called when counting finishes. It stores the exact file and folder totals without
            ' the 50-file step, so the last display shows the true total.
            Dim Cls_One As CYRIBEX_CopyFolderInfo
            Try
                If BlnCls_StopCopyFolder = False Then
                    With e
                        IntCls_AllFileCount = .FileCount
                        IntCls_AllFodlerCount = .FolderCount
                        Cls_One = New CYRIBEX_CopyFolderInfo
                        Cls_One.Int_SetNo = 1
                        Cls_One.Int_AllFileCount = IntCls_AllFileCount
                        Cls_One.Int_SkipFileCount = IntCls_SkipFileCount
                        Cls_One.Int_CopyErrFileCount = IntCls_CopyErrFileCount
                        Cls_One.Int_FileCount = IntCls_CopyFileCount
                        SetControl_CopyFolder(Cls_One)
                        Cls_One = Nothing
                    End With
                Else
                    ' A stop requested during the count also ends the counter's final report
                    ' without a display update.
                    With e
                        '停止
                        .SearchStop = True

                    End With
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' 停止設定
        ''' </summary>
        ''' <param name="e">イベント</param>
        ''' <remarks></remarks>
        Private Sub StopSet_GetFileCallback(ByVal e As Object)
            ' Single stop path shared by all callbacks. It flags the current callback's args,
            ' stops the background counter, records UserStop only if no earlier reason exists, and
            ' sets the stop flag that every callback checks first.
            Try
                ' The argument is typed Object and SearchStop is resolved at run time, so the
                ' lister, counter and file-copy arg types can all be passed in, as long as each
                ' has a writable SearchStop.
                e.SearchStop = True
                If Cls_FileAndFolder_GetListFolderCount Is Nothing = False Then
                    Cls_FileAndFolder_GetListFolderCount.StopGetFileFolderCount = True
                End If

                ''停止フラグON
                SetEndStyle(CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.UserStop)
                ' The flag is set last. Callbacks that run after this point skip their work and
                ' call this method again, which only repeats the same settings.
                BlnCls_StopCopyFolder = True
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' 終了理由設定
        ''' </summary>
        ''' <param name="IntVal_EndStyle">終了スタイル</param>
        ''' <remarks></remarks>
        Private Sub SetEndStyle(ByVal IntVal_EndStyle As CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle)
            ' Records why the folder copy ended, keeping only the first reason. A later call is
            ' ignored once the end style is no longer NoErr.
            Try
                ' First reason wins. If a copy error has already been recorded, the UserStop that
                ' StopSet_GetFileCallback records afterwards leaves it unchanged.
                If IntCls_CopyFolder_EndStyle = CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr Then
                    IntCls_CopyFolder_EndStyle = IntVal_EndStyle
                End If
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Class
