' Copies a folder tree by starting a file search over the source folder and passing each found
' file and folder to callbacks held elsewhere in this class. It also exposes option flags, a stop
' flag and result counters to the caller. CopyFolder is the entry point: it resets the run state,
' stores both roots with a trailing separator and attaches the caller's five handlers to private
' events. When a control set is given, it also prepares a copy-folder display and starts a
' separate counting search before starting the listing search. If the listing search does not
' start, the same method detaches the handlers, marks the run as not running and, when it failed
' before creating the search object, raises the end event itself.
Imports System.IO
Imports System.Windows.Forms

Partial Public Class CYRIBEXFile
    Partial Public Class CYRIBEXCopyFolder
        Implements IDisposable
#Region "変数定義"
#Region "外部スタイル変数"
        ''' <summary>作成フォルダーの時 作成フォルダーの条件スタイル</summary>
        Private IntCls_CreateFolderStyle As CYRIBEX_CREATE_FOLDER_STYLE = CYRIBEX_CREATE_FOLDER_STYLE.CreateAll
        ''' <summary>
        ''' Both overwrite options start as True and CopyFolder never resets them, so a value set
        ''' once lasts across later runs.
        ''' </summary>
        Private BlnCls_OverWrite As Boolean = True
        Private BlnCls_OverWriteReadOnly As Boolean = True
        ''' <summary>上書き確認でスキップする時 True</summary>
        Private BlnCls_OverWriteFileErrSkip As Boolean = False
        ''' <summary>コピー項目エラーが起きた時全ての処理を中止する場合 True</summary>
        Private BlnCls_CopyErrorSkipNoStop As Boolean = False
        ''' <summary>データー比較する時 True</summary>
        Private BlnCls_CopyCompare As Boolean = False
        ''' <summary>
        ''' Read through IsCopyFolderRunning: CopyFolder sets Running on entry and sets NotRunning
        ''' only in its Finally when the search did not start, so after a started search it still
        ''' reads Running here.
        ''' </summary>
        Private IntCls_CopyFolderRun As CYRIBEX_File_Run_Style = CYRIBEX_File_Run_Style.NotRunning
        ''' <summary>
        ''' Exposed by StopCopyFolder; CopyFolder clears it on entry, so a stop set before the call
        ''' has no effect on the new run.
        ''' </summary>
        Private BlnCls_StopCopyFolder As Boolean = False
#End Region

        ''' <summary>Access Fileクラスオブジェクト</summary>
        Private Cls_File As CYRIBEXFile = New CYRIBEXFile

        ''' <summary>ファイル取得処理を行うクラス</summary>
        Private Cls_FileAndFolder_GetList As CYRIBEXFile = Nothing

        ''' <summary>ファイル数取得処理を行うクラス</summary>
        Private Cls_FileAndFolder_GetListFolderCount As CYRIBEXFile = Nothing

        ''' <summary>
        ''' Set by CopyFolder with a trailing separator, so the stored lengths include it, e.g.
        ''' "C:\Data" is kept as "C:\Data\" with length 8.
        ''' </summary>
        Private StrCls_CopyFolder_Source_RootFolder As String
        Private IntCls_CopyFolder_Source_RootFolderLength As Integer
        Private StrCls_CopyFolder_Destination_RootFolder As String
        Private IntCls_CopyFolder_Destination_RootFolderLength As Integer

        ''' <summary>
        ''' Reset to 0 by CopyFolder just before the listing search starts, after any counting
        ''' search has been set up.
        ''' </summary>
        Public IntCls_CopyFolder_CopyFileCounter As Integer = 0

        ''' <summary>
        ''' Exposed as CopySimultaneouslyCount with a default of 1; CopyFolder neither reads nor
        ''' resets it.
        ''' </summary>
        Public IntCls_CopyFolder_Copy_SimultaneouslyCounter As Integer = 1
        Public BlnCls_CopyFolder_WaiteCopyFile As Boolean = False
        ''' <summary>待ち時間 1000 分の 1</summary>
        Public IntCls_CopyFolder_CheckWaiteTime As Integer = 1
        ''' <summary>
        ''' Result of the last run: CopyFolder sets NoErr on entry, NotSourceFolder when the source
        ''' is not a folder and ErrStop on any exception; GetEndStyleMsg turns it into display text.
        ''' </summary>
        Public IntCls_CopyFolder_EndStyle As CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle = CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr
        ''' <summary>
        ''' All six counters are reset to 0 by CopyFolder only once the source is known to be a
        ''' folder, so after a NotSourceFolder return they still hold the previous run's values.
        ''' </summary>
        Public IntCls_AllFileCount As Integer
        Public IntCls_CopyFileCount As Integer
        Public IntCls_SkipFileCount As Integer
        Public IntCls_CopyErrFileCount As Integer
        Public IntCls_AllFodlerCount As Integer
        Public IntCls_CopyFolderCount As Integer
#End Region
#Region "Event"
        ''' <summary>
        ''' Private events; callers supply their handlers as CopyFolder arguments instead of
        ''' subscribing directly.
        ''' </summary>
        Private Event Event_CopyFolderOneAdd As CopyFolderEventHandler
        Private Event Event_CopyFolder_FileDataWrite As CYRIBEXCopyFile.FileCopyEventHandler
        Private Event Event_CopyFolder_FileCopyEnd As CYRIBEXCopyFile.FileCopyEventHandler
        Private Event Event_CopyFolderOneFolderEnd As CopyFolderEventHandler
        Private Event Event_CopyFolderEnd As CopyFolderEventHandler
#End Region
#Region "CopyFile Event"
        ''' <summary>
        ''' One delegate slot per private event above, each typed like its event and starting as
        ''' Nothing.
        ''' </summary>
        Private IntCls_Instance_Event_CopyFolderOneAdd As CopyFolderEventHandler = Nothing
        Private IntCls_Instance_Event_CopyFolder_FileDataWrite As CYRIBEXCopyFile.FileCopyEventHandler = Nothing
        Private IntCls_Instance_Event_CopyFolder_FileCopyEnd As CYRIBEXCopyFile.FileCopyEventHandler = Nothing
        Private IntCls_Instance_Event_CopyFolderOneFolderEnd As CopyFolderEventHandler = Nothing
        Private IntCls_Instance_Event_CopyFolderEnd As CopyFolderEventHandler = Nothing
#End Region
#Region "Copy folder処理"
        ''' <summary>Release copy processing file.</summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' Errors while releasing are swallowed so none escapes Dispose; each helper is set to
            ' Nothing after disposal, so a second Dispose call skips it.
            Try
                RemoveHandler_Event_CopyFolderOneAdd()
                RemoveHandler_Event_CopyFolder_FileDataWrite()
                RemoveHandler_Event_CopyFolder_FileCopyEnd()
                RemoveHandler_Event_CopyFolderOneFolderEnd()
                RemoveHandler_Event_CopyFolderEnd()

                If Cls_FileAndFolder_GetListFolderCount IsNot Nothing Then
                    Cls_FileAndFolder_GetListFolderCount.Dispose()
                    Cls_FileAndFolder_GetListFolderCount = Nothing
                End If
                If Cls_FileAndFolder_GetList IsNot Nothing Then
                    Cls_FileAndFolder_GetList.Dispose()
                    Cls_FileAndFolder_GetList = Nothing
                End If
                ' After Dispose, a later CopyFolder has no Cls_File for IsFolder, so it lands in
                ' its Catch and ends with ErrStop.
                If Cls_File IsNot Nothing Then
                    Cls_File.Dispose()
                    Cls_File = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' ファイルコピー中フラグ
        ''' </summary>
        Public ReadOnly Property IsCopyFolderRunning() As CYRIBEX_File_Run_Style
            Get
                Return IntCls_CopyFolderRun
            End Get
        End Property

        ''' <summary>
        ''' コピー処理中止フラグ
        ''' </summary>
        Public Property StopCopyFolder() As Boolean
            Get
                Return BlnCls_StopCopyFolder
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_StopCopyFolder = Value
            End Set
        End Property

        ''' <summary>get/set property CopySimultaneouslyCount
        ''' コピーリスト中で、同時にコピーするファイル数　デフォルト1個
        ''' </summary>
        ''' <value>設定値　コピーリスト中で、同時にコピーするファイル数</value>
        ''' <returns>設定値　コピーリスト中で、同時にコピーするファイル数　デフォルト1個</returns>
        Public Property CopySimultaneouslyCount() As Integer
            Get
                Return IntCls_CopyFolder_Copy_SimultaneouslyCounter
            End Get
            Set(value As Integer)
                IntCls_CopyFolder_Copy_SimultaneouslyCounter = value
            End Set
        End Property
        ''' <summary>CopyFolderスタイル 作成フォルダーの時 作成フォルダーの条件スタイル</summary>
        ''' <returns>CopyFolderスタイル　作成フォルダーの時　作成フォルダーの条件スタイル</returns>
        Public Property CreateFolderStyle() As CYRIBEX_CREATE_FOLDER_STYLE
            Get
                Return IntCls_CreateFolderStyle
            End Get
            Set(ByVal Value As CYRIBEX_CREATE_FOLDER_STYLE)
                IntCls_CreateFolderStyle = Value
            End Set
        End Property
        ''' <summary>CopyFolder時上書き確認する時 TRUE</summary>
        ''' <returns>CopyFolder時上書き確認する時 TRUE</returns>
        Public Property OverWrite() As Boolean
            Get
                Return BlnCls_OverWrite
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_OverWrite = Value
            End Set
        End Property
        ''' <summary>CopyFolder上書き確認時に読み込み専用属性があった時上書きする時</summary>
        ''' <returns>CopyFolder上書き確認時に読み込み専用属性があった時上書きする時 True</returns>
        Public Property OverWriteReadOnly() As Boolean
            Get
                Return BlnCls_OverWriteReadOnly
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_OverWriteReadOnly = Value
            End Set
        End Property
        ''' <summary>上書き確認でスキップする時 True</summary>
        Public Property OverWriteFileErrSkip() As Boolean
            Get
                Return BlnCls_OverWriteFileErrSkip
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_OverWriteFileErrSkip = Value
            End Set
        End Property
        ''' <summary>コピー項目エラーが起きた時全ての処理を中止する場合 True</summary>
        Public Property CopyErrorSkipNoStop() As Boolean
            Get
                Return BlnCls_CopyErrorSkipNoStop
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_CopyErrorSkipNoStop = Value
            End Set
        End Property
        ''' <summary>データー比較する時 True</summary>
        Public Property CopyCompare() As Boolean
            Get
                Return BlnCls_CopyCompare
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_CopyCompare = Value
            End Set
        End Property
        ''' <summary>The function that acquires the message that corresponds 
        ''' to the end of the copy.</summary>
        ''' <param name="IntVal_EndStyle">
        ''' <para>End style.</para>
        ''' </param>
        ''' <returns>The message that corresponds to the end of the copy.</returns>
        Public Function GetEndStyleMsg(ByVal IntVal_EndStyle As CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle) As String
            ' Default text reporting an unknown end; any value without a Case below, such as
            ' DestinationOverMaxPath, returns it.
            Dim StrRtn As String = "不明なエラーで終了しました。"
            Try
                Select Case IntVal_EndStyle
                    Case CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr
                        StrRtn = "コピーが終了しました。"
                    Case CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.Running
                        StrRtn = "コピー中です。"
                    Case CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
                        StrRtn = "コピー中にエラーが発生しました。"
                    Case CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.UserStop
                        StrRtn = "コピー中を中止しました。"
                    Case CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NotFreeSpace
                        StrRtn = "コピー先に空き容量がありません。"
                    Case CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NotSourceFile
                        StrRtn = "コピー元ファイルがありません。"
                    Case CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NotSourceFolder
                        StrRtn = "コピー元フォルダーがありません。"
                End Select
            Catch ex As Exception
            End Try
            Return StrRtn
        End Function
#Region "CopyFolder"
        ''' <summary>フォルダーコピー元コピー先を指定してのフォルダーコピー処理で使用するサイズ大フォルダーコピーを行う機能を提供します。</summary>
        ''' <param name="StrVal_SourceFolder">コピー元のフォルダー</param>
        ''' <param name="StrVal_DestinationFolder">コピー先のフォルダー</param>
        ''' <param name="BlnVal_SubFolder">検索にサブフォルダーを含める Trueの時にサブフォルダーを制服する</param>
        ''' <returns>エラーが起きたらFalse,処理が正常に終了した場合True</returns>
        Public Function CopyFolder( _
                ByVal StrVal_SourceFolder As String, ByVal StrVal_DestinationFolder As String, _
                 ByVal BlnVal_SubFolder As Boolean, _
                 ByVal EventVal_CopyFolderOneAdd As CopyFolderEventHandler, _
                 ByVal EventVal_CopyFolder_FileDataWrite As CYRIBEXCopyFile.FileCopyEventHandler, _
                 ByVal EventVal_CopyFolder_FileCopyEnd As CYRIBEXCopyFile.FileCopyEventHandler, _
                 ByVal EventVal_CopyFolderOneFolderEnd As CopyFolderEventHandler, _
                 ByVal EventVal_CopyFolderEnd As CopyFolderEventHandler, _
                 ByVal Val_Control As CYRIBEX_Asynchronization_DispControl) As Boolean
            'ファイル検索戻り値
            Dim BlnRtn As Boolean = False
            ' Records whether this call created the listing search object; the Finally raises the
            ' end event itself only while this is still False.
            Dim BlnListCreated As Boolean = False

            ' Set before the Try, so the Finally can reset it when the run does not start.
            IntCls_CopyFolderRun = CYRIBEX_File_Run_Style.Running
            BlnCls_StopCopyFolder = False
            'コピー結果
            IntCls_CopyFolder_EndStyle = CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NoErr
            Try
                ' A missing source ends here with NotSourceFolder: no handlers are attached and no
                ' counters reset, and the Finally raises the end event.
                If Cls_File.IsFolder(StrVal_SourceFolder) = False Then
                    IntCls_CopyFolder_EndStyle = CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.NotSourceFolder
                Else
                    'コピー元ルートフォルダー保存
                    StrCls_CopyFolder_Source_RootFolder = StrVal_SourceFolder
                    ' The separator is appended only when absent, so a root given with or without
                    ' it yields the same stored string and length.
                    If StrCls_CopyFolder_Source_RootFolder.EndsWith(Path.DirectorySeparatorChar) = False Then
                        StrCls_CopyFolder_Source_RootFolder &= CStr(Path.DirectorySeparatorChar)
                    End If
                    IntCls_CopyFolder_Source_RootFolderLength = StrCls_CopyFolder_Source_RootFolder.Length

                    'コピー先ルートフォルダー保存
                    StrCls_CopyFolder_Destination_RootFolder = StrVal_DestinationFolder
                    If StrCls_CopyFolder_Destination_RootFolder.EndsWith(Path.DirectorySeparatorChar) = False Then
                        StrCls_CopyFolder_Destination_RootFolder &= CStr(Path.DirectorySeparatorChar)
                    End If
                    IntCls_CopyFolder_Destination_RootFolderLength = StrCls_CopyFolder_Destination_RootFolder.Length

                    IntCls_AllFileCount = 0
                    IntCls_CopyFileCount = 0
                    IntCls_CopyErrFileCount = 0
                    IntCls_SkipFileCount = 0
                    IntCls_AllFodlerCount = 0
                    IntCls_CopyFolderCount = 0

                    'イベントハンドラー追加
                    AddHandler_Event_CopyFolderOneAdd(EventVal_CopyFolderOneAdd)
                    '複数選択でコピーした時1個のコピー終了の時のイベントハンドラー追加
                    AddHandler_Event_CopyFolder_FileDataWrite(EventVal_CopyFolder_FileDataWrite)
                    AddHandler_Event_CopyFolder_FileCopyEnd(EventVal_CopyFolder_FileCopyEnd)
                    AddHandler_Event_CopyFolderOneFolderEnd(EventVal_CopyFolderOneFolderEnd)
                    AddHandler_Event_CopyFolderEnd(EventVal_CopyFolderEnd)
                    'フォルター操作用オブジェクト検索処理設定
                    If Val_Control IsNot Nothing Then
                        Dim BlnFSet As Boolean = False
                        Dim NDsp As CYRIBEX_DispControl = Nothing
                        Cls_DispControl = Val_Control
                        For Each NDsp In Val_Control.Control
                            Select Case NDsp.Int_ControlKind
                                Case CYRIBEX_DispControl_ControlKind.CopyFolderChack, _
                                    CYRIBEX_DispControl_ControlKind.SelectCopyFolder
                                    ' BlnFSet limits the initialisation to the first copy-folder
                                    ' entry with a non-null Obj_Control; later matching entries
                                    ' are skipped.
                                    If BlnFSet = False Then
                                        If NDsp.Obj_Control IsNot Nothing Then
                                            Dim ClsCopyFolderInfo As CYRIBEX_CopyFolderInfo = New CYRIBEX_CopyFolderInfo
                                            ' Control.Invoke runs SetControlInit_CopyFolder_Sub
                                            ' synchronously on the thread owning the form that
                                            ' contains this control; a control with no Parent or
                                            ' no form throws here, and the Catch ends the run with
                                            ' ErrStop.
                                            CType(CType(NDsp.Obj_Control, Control).Parent.FindForm, Control).Invoke(New SetControlCopyFolderHandler(AddressOf SetControlInit_CopyFolder_Sub), ClsCopyFolderInfo)
                                            ClsCopyFolderInfo = Nothing
                                            BlnFSet = True
                                        End If
                                    End If

                            End Select
                            NDsp = Nothing
                        Next

                        'ファイル数検索処理でファイル数を取る
                        If BlnFSet Then
                            If Cls_FileAndFolder_GetListFolderCount IsNot Nothing Then
                                Cls_FileAndFolder_GetListFolderCount.Dispose()
                                Cls_FileAndFolder_GetListFolderCount = Nothing
                            End If
                            Cls_FileAndFolder_GetListFolderCount = New CYRIBEXFile
                            'ファイル検索処理設定
                            Cls_FileAndFolder_GetListFolderCount.GetFileFolderCount( _
                                    StrVal_SourceFolder, _
                                    Nothing, BlnVal_SubFolder, _
                                    CType(0, FileAttributes), CType(0, FileAttributes), FileAttributes.System, _
                                    AddressOf CopyFolder_FileFolderCountOneFileCallBack, _
                                    Nothing, AddressOf CopyFolder_FileFolderCountEndCallBack)
                        End If
                    End If
                    IntCls_CopyFolder_CopyFileCounter = 0
                    BlnCls_CopyFolder_WaiteCopyFile = False

                    ' Any listing object from an earlier run is disposed and replaced, so each
                    ' call works on a new one.
                    If Cls_FileAndFolder_GetList IsNot Nothing Then
                        Cls_FileAndFolder_GetList.Dispose()
                        Cls_FileAndFolder_GetList = Nothing
                    End If
                    Cls_FileAndFolder_GetList = New CYRIBEXFile
                    BlnListCreated = True

                    'ファイル検索開始
                    BlnRtn = Cls_FileAndFolder_GetList.GetFileList( _
                       StrVal_SourceFolder, Nothing, BlnVal_SubFolder, _
                        CType(0, FileAttributes), CType(0, FileAttributes), FileAttributes.System, _
                        AddressOf CopyFolder_OneFileCallBack, _
                        Nothing, AddressOf CopyFolder_OneAllFolderCallBack, _
                        AddressOf CopyFolder_EndCallBack, False)

                End If
            Catch ex As Exception
                IntCls_CopyFolder_EndStyle = CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.ErrStop
            Finally
                ' Cleanup covers every case where the search did not start: a missing source, an
                ' exception, or GetFileList returning False.
                If BlnRtn = False Then
                    ' The end event is raised here only when this call created no list object, that
                    ' is, when the method failed before creating one.
                    If BlnListCreated = False Then
                        '終了処理を終了する為のイベントハンドラー追加
                        AddHandler_Event_CopyFolderEnd(EventVal_CopyFolderEnd)
                        'コピー終了イベント発生
                        Dim CopyFolderEventArgs As New CYRIBEXCopyFolderEventArgs(Nothing, Nothing, IntCls_CopyFolder_EndStyle)
                        ' The end event carries Nothing for its first two arguments and the end
                        ' style set above, e.g. NotSourceFolder or ErrStop.
                        RaiseEvent Event_CopyFolderEnd(Me, CopyFolderEventArgs)
                        CopyFolderEventArgs = Nothing
                    End If
                    'イベントハンドラーを解除する為のイベントハンドリングがずれるので解除処理
                    RemoveHandler_Event_CopyFolderOneAdd()
                    ' All five handlers are detached here, including the end handler just raised.
                    RemoveHandler_Event_CopyFolder_FileDataWrite()
                    RemoveHandler_Event_CopyFolder_FileCopyEnd()
                    RemoveHandler_Event_CopyFolderOneFolderEnd()
                    RemoveHandler_Event_CopyFolderEnd()

                    IntCls_CopyFolderRun = CYRIBEX_File_Run_Style.NotRunning
                End If
            End Try
            ' True means the listing search started; False means it did not, and if no list object
            ' was created the end event has already been raised here.
            Return BlnRtn
        End Function
#End Region
#End Region

    End Class
End Class
