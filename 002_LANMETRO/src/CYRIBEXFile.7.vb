' Copies one file from a source path to a destination path, either at once with File.Copy or by
' starting a chain of asynchronous stream reads that other code carries on through
' EndReadCallback. CopyFile first checks the source, resolves the target, checks path length,
' overwrite rules and free disk space, and then picks the mode from the file size and from whether
' either path holds a full-width space before a separator. A single CYRIBEX_CopyFileInfo object
' carries the paths, the open streams, the buffer and the progress control into the read callback.
' The Finally block reports the outcome through the Event_CopyFileEnd event, except after an
' asynchronous copy has started successfully. The instance flags IntCls_CopyFileRun and
' BlnCls_SynchronizationCopyFileEnd let callers see whether a copy is still running.
Partial Public Class CYRIBEXFile
    Implements IDisposable


    Partial Public Class CYRIBEXCopyFile
        Implements IDisposable

        ''' <summary>ファイルコピー時に発生します コピー元・コピー先 データ書く時に発生します</summary>
        Dim IntCls_Instance_Event_CopyFileDataWrite As FileCopyEventHandler : Dim Instance_Event_CopyFileDataWrite As ArrayList

        ''' <summary>ファイルコピー時に発生します 処理終了時のEVENT送信となります</summary>
        Dim IntCls_Instance_Event_CopyFileEnd As FileCopyEventHandler : Dim Instance_Event_CopyFileEnd As ArrayList

        ''' <summary>1ファイルのコピーをする</summary>
        ''' <param name="StrVal_SourceFile">コピー元ファイルパス</param>
        ''' <param name="StrVal_DestinationFile">コピー先ファイルパス</param>
        ''' <param name="BlnVal_OverWrite">コピー先にファイルがあった場合上書きするか？</param>
        ''' <param name="BlnVal_OverWriteReadOnly">上書きファイルがREADONLYの場合に上書きするか？</param>
        ''' <param name="EventVal_CopyFileDataWrite">ファイルコピー時に発生します</param>
        ''' <param name="EventVal_CopyFileEnd">ファイルコピー時に発生します</param>
        ''' <returns>エラーがない場合True(スレッドの処理中にエラーが発生している可能性があるため正確な値ではない可能性があります)</returns>
        Public Function CopyFile(ByVal StrVal_SourceFile As String, ByVal StrVal_DestinationFile As String, ByVal BlnVal_OverWrite As Boolean, ByVal BlnVal_OverWriteReadOnly As Boolean, ByVal EventVal_CopyFileDataWrite As FileCopyEventHandler, ByVal EventVal_CopyFileEnd As FileCopyEventHandler, ByVal Val_Control As CYRIBEX_Asynchronization_DispControl, ByVal Val_Object As Object) As Boolean


            ' Set to True only once the asynchronous branch is chosen, so the Finally block can
            ' tell a started stream copy from a synchronous copy or an early failure.
            Dim RtnStart_Flg As Boolean
            ' Marks a copy as running; it goes back to 0 in the Finally block unless an
            ' asynchronous copy was started successfully, in which case it stays 1 when this
            ' method returns.
            IntCls_CopyFileRun = 1
            BlnCls_StopCopyFile = False

            ' '* 制御クラスを作成
            Dim ClearControlParameter As New CYRIBEX_CopyFileInfo
            Dim StrLoc_Source As String : Dim StrLoc_Target As String
            ' The end style stays NoErr unless one of the checks below picks a specific error, and
            ' the Finally block turns an unexplained failure into ErrStop.
            Dim Int_CopyEndStype As CYRIBEXFileCopy_EndStyle : Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.NoErr
            ' For a Boolean function, Nothing means False, so every GoTo LAB_End or exception
            ' before the True assignment below makes the method return False.
            CopyFile = Nothing
            ' The handler lists are created lazily and then kept, so entries from earlier calls
            ' stay in them.
            If Instance_Event_CopyFileDataWrite Is Nothing Then Instance_Event_CopyFileDataWrite = New ArrayList
            If Instance_Event_CopyFileEnd Is Nothing Then Instance_Event_CopyFileEnd = New ArrayList

            Try

                '* *エラー　1=コピー元  が ファイルではない
                '   =コピー元が存在しない
                If Not Cls_File.IsFile(StrVal_SourceFile) Then
                    ' The source path is never resolved here, so StrLoc_Source stays Nothing, and
                    ' the synchronous reporting in Finally then uses a size of 0.
                    Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.NotSourceFile
                Else
                    StrLoc_Source = Cls_File.GetRunFileName(StrVal_SourceFile)
                    StrLoc_Target = Cls_File.GetRunFileName(StrVal_DestinationFile)
                    'コピー先がフォルダの場合自動的にコピー元のファイル名をセットする
                    If Cls_File.IsFolder(StrVal_DestinationFile) Then
                        Dim Locl_InfoSourceFile As System.IO.FileInfo : Locl_InfoSourceFile = New System.IO.FileInfo(StrLoc_Source)
                        Using loc_fs As New CYRIBEXFile
                            StrLoc_Target = loc_fs.GetRunFolderName(StrVal_DestinationFile)
                        End Using
                        ' Adds a separator only when one is missing, so "D:\out" and "D:\out\"
                        ' both become "D:\out\a.txt" for a source named a.txt.
                        If Not StrLoc_Target.EndsWith(IO.Path.DirectorySeparatorChar) Then StrLoc_Target += IO.Path.DirectorySeparatorChar
                        StrLoc_Target += Locl_InfoSourceFile.Name
                    End If

                    '* *エラー　4=20230719 コピー先が最大パス長を越えている場合
                    If StrLoc_Target.Length > 260 Then
                        Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.DestinationOverMaxPath
                    Else
                        ' Reset on every call because the Finally block uses this flag to decide
                        ' whether a refused overwrite should be reported as a normal end.
                        BlnCls_CopyDestinationFileExists = False
                        If Not BlnVal_OverWrite Then
                            '上書きNOの場合ファイルがすでに存在する場合はエラー
                            If Cls_File.IsFile(StrLoc_Target) Then
                                BlnCls_CopyDestinationFileExists = True
                                ' The end style is left at NoErr here on purpose, so the Finally
                                ' block can report an existing destination under the
                                ' overwrite-no-error rule.
                                GoTo LAB_End
                            End If
                        Else

                            'ファイルがあった場合
                            Dim InfoLoc_DistinationFile As New System.IO.FileInfo(StrLoc_Target)
                            If InfoLoc_DistinationFile.Exists Then
                                ' The flag is raised even when overwriting is allowed; the Finally
                                ' block only acts on it if the copy ends up failing.
                                BlnCls_CopyDestinationFileExists = True
                                If Not BlnVal_OverWriteReadOnly Then
                                    'ReadOnlyの場合に上書きNGの場合
                                    If InfoLoc_DistinationFile.IsReadOnly Then GoTo LAB_End
                                Else
                                    'Readonlyの場合
                                    If InfoLoc_DistinationFile.IsReadOnly Then InfoLoc_DistinationFile.Attributes = IO.FileAttributes.Normal    'READONLY解除
                                End If
                            End If
                            ' The read-only attribute is cleared before the copy starts, so
                            ' File.Copy and the stream open below can write to the existing file.
                            InfoLoc_DistinationFile = Nothing

                        End If


                        ' The source size drives the buffer size, the free-space check, the choice
                        ' of mode and the progress maximum.
                        Dim LngLoc_FileSize As Long : LngLoc_FileSize = Cls_File.GetFileSize(StrLoc_Source)
                        ' Files up to 128 KB keep the 64 KB buffer; each larger band takes a
                        ' bigger buffer, up to 2 MB.
                        Dim IntLoc_ReadSize As Integer : IntLoc_ReadSize = 1024 * 64

                        ' For example, a 700 KB file (716,800 bytes) is above 512 KB but not above
                        ' 1 MB, so it gets a 512 KB buffer, while a 3 MB file gets the 2 MB
                        ' maximum.
                        If LngLoc_FileSize > 1024 * 1024 * 2 Then
                            IntLoc_ReadSize = 1024 * 1024 * 2
                        ElseIf LngLoc_FileSize > 1024 * 1024 Then
                            IntLoc_ReadSize = 1024 * 1024
                        ElseIf LngLoc_FileSize > 1024 * 512 Then
                            IntLoc_ReadSize = 1024 * 512
                        ElseIf LngLoc_FileSize > 1024 * 256 Then
                            IntLoc_ReadSize = 1024 * 256
                        ElseIf LngLoc_FileSize > 1024 * 128 Then
                            IntLoc_ReadSize = 1024 * 128
                        End If


                        'コピー先のDriveの容量を取得
                        Dim LngLoc_DestinationDriveFreeSpaceSpace As Long : LngLoc_DestinationDriveFreeSpaceSpace = Cls_File.GetDriveFreeSpace(StrLoc_Target)
                        '* *エラー 2=コピー先に容量がない場合
                        If LngLoc_DestinationDriveFreeSpaceSpace < LngLoc_FileSize OrElse LngLoc_DestinationDriveFreeSpaceSpace = 0 Then
                            ' An existing target will be replaced, so its size counts as space
                            ' that comes back; for example, 100 bytes free plus an 80-byte target
                            ' gives 180, which is enough for a 150-byte source.
                            Dim NotCpFlg As Boolean : NotCpFlg = True
                            If Cls_File.IsFile(StrLoc_Target) Then
                                Dim LngThisFileSize As Long : LngThisFileSize = Cls_File.GetFileSize(StrLoc_Target)
                                If -1 <> LngThisFileSize Then
                                    LngLoc_DestinationDriveFreeSpaceSpace += LngThisFileSize
                                    ' The comparison is strict, so space exactly equal to the
                                    ' source size still counts as not enough.
                                    If LngLoc_DestinationDriveFreeSpaceSpace > LngLoc_FileSize Then NotCpFlg = False
                                End If
                            End If
                            If NotCpFlg Then
                                Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.NotFreeSpace
                                GoTo LAB_End
                            End If
                        End If

                        ' The destination folder is created before any stream opens, because
                        ' FileStream and File.Copy do not create missing directories.
                        Dim InfoLoc_DestinationFile As New System.IO.FileInfo(StrLoc_Target)
                        'コピー先のディレクトリを作成
                        Cls_File.CreateFolder(InfoLoc_DestinationFile.DirectoryName)

                        'コピー元のフォルダー属性をコピー先フォルダに設定する
                        If BlnCls_CopySourceFolderAttributes Then
                            ' Errors while copying folder attributes are ignored, so a failure
                            ' here never stops the file copy.
                            Try
                                Dim InfoLoc_SourceFile As New System.IO.FileInfo(StrLoc_Source)
                                Dim InfoLoc_SourceDirectory As New System.IO.DirectoryInfo(InfoLoc_SourceFile.DirectoryName & IO.Path.DirectorySeparatorChar)
                                Dim InfoLoc_DestinationDirectory As New System.IO.DirectoryInfo(InfoLoc_DestinationFile.DirectoryName & IO.Path.DirectorySeparatorChar)
                                InfoLoc_DestinationDirectory.Attributes = InfoLoc_SourceDirectory.Attributes
                            Catch ex As Exception
                            End Try
                        End If

                        ' These instance fields feed the source and destination names into the
                        ' event wrappers built in the asynchronous branch.
                        StrCls_SourcePath = StrLoc_Source
                        StrCls_DestinationPath = StrLoc_Target

                        '1=同期か非同期か判定

                        '全角文字チェック
                        Dim SynchronizationFlg As Boolean
                        ' False selects the synchronous File.Copy branch below; True selects the
                        ' asynchronous stream branch, despite the variable's name.
                        SynchronizationFlg = False


                        ' Small files go synchronous unless a path holds a full-width space before
                        ' a separator; such paths, and every file above
                        ' LngCls_AsynchronizationSize, take the stream branch.
                        If LngLoc_FileSize <= LngCls_AsynchronizationSize Then

                            '同期にする場合
                            If StrLoc_Source.IndexOf("　" & IO.Path.DirectorySeparatorChar) <> -1 OrElse StrLoc_Target.IndexOf("　" & IO.Path.DirectorySeparatorChar) <> -1 Then
                                SynchronizationFlg = True
                            End If
                        Else
                            '非同期にする
                            SynchronizationFlg = True
                        End If




                        If Not SynchronizationFlg Then
                            '同期処理の場合

                            IntLoc_ReadSize = 1

                            With ClearControlParameter
                                .SourceFile = StrLoc_Source
                                .DestinationFile = StrLoc_Target
                                ReDim .DataBuff(IntLoc_ReadSize - 1)
                                .MaxReadSize = IntLoc_ReadSize : .SourceFileSize = 1

                                '制御クラスを使ってReadSizeをセット
                                If Val_Control IsNot Nothing Then
                                    .Control = Val_Control
                                    ' Only the first progress-bar-type control is used; the setup
                                    ' runs on that control's form thread through Invoke.
                                    For Each loc_Control As CYRIBEX_DispControl In .Control.Control
                                        Select Case loc_Control.Int_ControlKind
                                            Case CYRIBEX_DispControl_ControlKind.ProgressBar, CYRIBEX_DispControl_ControlKind.SplitProgressBar

                                                CType(CType(loc_Control.Obj_Control, Control).Parent.FindForm, Form).Invoke(New SetControlCopyFileHandler(AddressOf SetControlMax_CopyFile), {ClearControlParameter})

                                                Exit For
                                        End Select
                                    Next
                                End If

                            End With


                            ' Overwrite is always passed here because the overwrite and read-only
                            ' rules were already enforced above.
                            System.IO.File.Copy(StrLoc_Source, StrLoc_Target, True)
                            If BlnCls_CopyCompare Then
                                Using loc_fs As New CYRIBEXFile
                                    ' A failed comparison leaves CopyFile False, so the Finally
                                    ' block reports ErrStop or, under the overwrite-no-error rule,
                                    ' the alternative end.
                                    If Not loc_fs.IsEqualFile(StrLoc_Source, StrLoc_Target) Then GoTo LAB_End
                                End Using
                            End If

                        Else
                            '非同期処理の場合
                            RtnStart_Flg = True


                            Dim Loc_fsSource As System.IO.FileStream : Loc_fsSource = Nothing
                            '全角チェック
                            Dim StrLoc_GetCurrentDirectory As String
                            ' The current directory is process-wide, so it is read under the same
                            ' lock that guards the changes below.
                            SyncLock Obj_CurrentDirectoryLock
                                StrLoc_GetCurrentDirectory = System.IO.Directory.GetCurrentDirectory()
                            End SyncLock
                            ' When the path holds a full-width space before a separator, the
                            ' stream is opened by its bare file name after changing the process
                            ' current directory. The Finally block always restores the directory.
                            ' If opening fails, the exception is passed on to the outer handler.
                            If StrLoc_Source.IndexOf("　" & IO.Path.DirectorySeparatorChar) <> -1 Then
                                SyncLock Obj_CurrentDirectoryLock
                                    Try
                                        Dim Loc_fsi As New System.IO.FileInfo(StrLoc_Source)
                                        Using loc_fs As New CYRIBEXFile
                                            System.IO.Directory.SetCurrentDirectory(loc_fs.GetFolderPathName(StrLoc_Source, True))
                                        End Using
                                        Loc_fsSource = New System.IO.FileStream(Loc_fsi.Name, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, 8, True)
                                    Catch ex As Exception
                                        Throw
                                    Finally
                                        ' Restoring inside Finally while still holding the lock
                                        ' means no other copy sees the changed directory.
                                        System.IO.Directory.SetCurrentDirectory(StrLoc_GetCurrentDirectory)
                                    End Try
                                End SyncLock
                            Else
                                ' The streams use a buffer size of 8 with asynchronous I/O, so the
                                ' data buffer set below controls the real chunk size.
                                Loc_fsSource = New System.IO.FileStream(StrLoc_Source, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read, 8, True)
                            End If
                            ClearControlParameter.FS_Source = Loc_fsSource
                            Dim Loc_fsTarget As System.IO.FileStream : Loc_fsTarget = Nothing
                            '全角チェック
                            If StrLoc_Target.IndexOf("　" & IO.Path.DirectorySeparatorChar) <> -1 Then
                                SyncLock Obj_CurrentDirectoryLock
                                    Try
                                        Dim Loc_fsi As New System.IO.FileInfo(StrLoc_Target)
                                        Using loc_fs As New CYRIBEXFile
                                            System.IO.Directory.SetCurrentDirectory(loc_fs.GetFolderPathName(StrLoc_Target, True))
                                        End Using
                                        ' OpenOrCreate with shared read and write access lets the
                                        ' compare stream below open the same file at the same
                                        ' time.
                                        Loc_fsTarget = New System.IO.FileStream(Loc_fsi.Name, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite, 8, True)
                                    Catch ex As Exception
                                    Finally
                                        System.IO.Directory.SetCurrentDirectory(StrLoc_GetCurrentDirectory)
                                    End Try
                                End SyncLock
                            Else
                                Loc_fsTarget = New System.IO.FileStream(StrLoc_Target, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite, 8, True)
                            End If
                            ClearControlParameter.FS_Destination = Loc_fsTarget
                            Dim Loc_fsDestinationRead As System.IO.FileStream : Loc_fsDestinationRead = Nothing
                            ' A second handle on the destination is opened only when comparison is
                            ' enabled; it stays Nothing otherwise.
                            If BlnCls_CopyCompare Then
                                '全角チェック
                                If StrLoc_Target.IndexOf("　" & IO.Path.DirectorySeparatorChar) <> -1 Then
                                    SyncLock Obj_CurrentDirectoryLock
                                        Try
                                            Dim Loc_fsi As New System.IO.FileInfo(StrLoc_Target)
                                            Using loc_fs As New CYRIBEXFile
                                                System.IO.Directory.SetCurrentDirectory(loc_fs.GetFolderPathName(StrLoc_Target, True))
                                            End Using
                                            Loc_fsDestinationRead = New System.IO.FileStream(Loc_fsi.Name, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite, 8, True)
                                        Catch ex As Exception
                                            Throw
                                        Finally
                                            System.IO.Directory.SetCurrentDirectory(StrLoc_GetCurrentDirectory)
                                        End Try
                                    End SyncLock
                                Else
                                    Loc_fsDestinationRead = New System.IO.FileStream(StrLoc_Target, System.IO.FileMode.OpenOrCreate, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite, 8, True)
                                End If
                            End If

                            ClearControlParameter.FS_DestinationRead = Loc_fsDestinationRead
                            ' OpenOrCreate keeps any old content, so the target is cut to zero
                            ' length before writing; otherwise a longer old file would leave stale
                            ' bytes at its end.
                            Loc_fsTarget.SetLength(0)


                            '制御クラスを作成
                            With ClearControlParameter
                                .SourceFile = StrLoc_Source
                                .DestinationFile = StrLoc_Target
                                .FS_Source = Loc_fsSource
                                .FS_Destination = Loc_fsTarget
                                .FS_DestinationRead = Loc_fsDestinationRead

                                .CopyCompare = BlnCls_CopyCompare

                                ' The buffer holds exactly MaxReadSize bytes, which is also the
                                ' count asked for in each read.
                                ReDim .DataBuff(IntLoc_ReadSize - 1)
                                .MaxReadSize = IntLoc_ReadSize : .SourceFileSize = LngLoc_FileSize

                                '制御クラスを使ってReadSizeをセット
                                If Val_Control IsNot Nothing Then
                                    .Control = Val_Control
                                    For Each loc_Control As CYRIBEX_DispControl In .Control.Control
                                        Select Case loc_Control.Int_ControlKind
                                            Case CYRIBEX_DispControl_ControlKind.ProgressBar, CYRIBEX_DispControl_ControlKind.SplitProgressBar

                                                ' SetControlInit_CopyFile is used here instead of
                                                ' the max setter used in the synchronous branch.
                                                CType(CType(loc_Control.Obj_Control, Control).Parent.FindForm, Form).Invoke(New SetControlCopyFileHandler(AddressOf SetControlInit_CopyFile), {ClearControlParameter})

                                                Exit For
                                        End Select
                                    Next
                                End If

                                ' The caller's object travels with the state so that handlers can
                                ' tell copies apart.
                                .Obj_Source = Val_Object


                                'コピー中にデータを渡してあげるイベントをセットする
                                If EventVal_CopyFileDataWrite IsNot Nothing Then
                                    ' Each wrapper records the handler with the paths of this
                                    ' copy, so handlers kept in the list can be matched to the
                                    ' file they belong to.
                                    IntCls_Instance_Event_CopyFileDataWrite = EventVal_CopyFileDataWrite
                                    Dim add_SendDataEvent As New CYRIBEXCopyFileEvents_Private : add_SendDataEvent.IntCls_Instance_Event_Handler = IntCls_Instance_Event_CopyFileDataWrite
                                    add_SendDataEvent.Str_SourceName = StrCls_SourcePath : add_SendDataEvent.Str_Destinaton = StrCls_DestinationPath
                                    Instance_Event_CopyFileDataWrite.Add(add_SendDataEvent)
                                End If

                                'ファイルコピー時に発生するイベント
                                If EventVal_CopyFileEnd IsNot Nothing Then
                                    IntCls_Instance_Event_CopyFileEnd = EventVal_CopyFileEnd
                                    Dim add_CopyFileEndEvents As New CYRIBEXCopyFileEvents_Private : add_CopyFileEndEvents.IntCls_Instance_Event_Handler = IntCls_Instance_Event_CopyFileEnd
                                    add_CopyFileEndEvents.Str_SourceName = StrCls_SourcePath : add_CopyFileEndEvents.Str_Destinaton = StrCls_DestinationPath
                                    Instance_Event_CopyFileEnd.Add(add_CopyFileEndEvents)
                                End If

                                With .FS_Source
                                    ' Starts the first read and returns at once; the state object
                                    ' is passed to EndReadCallback, and the streams stay open for
                                    ' it.
                                    .BeginRead(ClearControlParameter.DataBuff, 0, ClearControlParameter.MaxReadSize, AddressOf EndReadCallback, ClearControlParameter)
                                End With

                            End With


                        End If
                        ' In the asynchronous case True only means the copy was started; errors
                        ' later in the callbacks are not seen by this return value.
                        CopyFile = True
                    End If
                End If

' Early failures jump here, skipping the True assignment, so they reach Finally with CopyFile
' still False.
LAB_End:


            Catch ex As Exception
                With ClearControlParameter
                    If Val_Control IsNot Nothing Then
                        .Control = Val_Control
                        For Each loc_Control As CYRIBEX_DispControl In .Control.Control
                            Select Case loc_Control.Int_ControlKind
                                Case CYRIBEX_DispControl_ControlKind.ProgressBar, CYRIBEX_DispControl_ControlKind.SplitProgressBar
                                    ' A one-byte buffer is set before the progress control is
                                    ' re-initialised, so the control is reset after an error.
                                    ClearControlParameter.DataBuff = New Byte() {0}
                                    CType(CType(loc_Control.Obj_Control, Control).Parent.FindForm, Form).Invoke(New SetControlCopyFileHandler(AddressOf SetControlInit_CopyFile), {ClearControlParameter})
                                    Exit For
                            End Select
                        Next
                    End If
                End With

            Finally

                'コピーエラー終了の場合
                If RtnStart_Flg Then
                    ' A started asynchronous copy that fails before this method returns must clean
                    ' up here, because no read callback will close its streams.
                    If Not CopyFile Then

                        Dim SourceFileSize As Long : Dim TargetFileSize As Long
                        ' Both sizes are read after the failure, so the event shows how much of
                        ' the target exists at that point.
                        SourceFileSize = Cls_File.GetFileSize(StrLoc_Source)
                        TargetFileSize = Cls_File.GetFileSize(StrLoc_Target)

                        Dim BlnLoc_OverWriteErr_Alternative_Flg As Boolean : BlnLoc_OverWriteErr_Alternative_Flg = False
                        If Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.NoErr Then
                            If BlnCls_CopyDestinationOverWriteNoErr Then
                                If BlnCls_CopyDestinationFileExists Then
                                    ' A refused overwrite, whether of any existing file or of a
                                    ' read-only one, is reported as an alternative end with NoErr
                                    ' instead of ErrStop when BlnCls_CopyDestinationOverWriteNoErr
                                    ' is set.
                                    If Not BlnVal_OverWrite OrElse Not BlnVal_OverWriteReadOnly Then
                                        BlnLoc_OverWriteErr_Alternative_Flg = True : GoTo Label_RunEnd
                                    End If
                                End If
                                ' Any other failure with no specific end style becomes ErrStop.
                                Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.ErrStop
                            Else
                                Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.ErrStop
                            End If
                        End If
Label_RunEnd:

                        If EventVal_CopyFileEnd IsNot Nothing Then
                            IntCls_Instance_Event_CopyFileEnd = EventVal_CopyFileEnd
                            ' The handler is attached only for this one raise and detached in
                            ' Finally, so it never receives events from other copies through this
                            ' instance.
                            AddHandler Event_CopyFileEnd, IntCls_Instance_Event_CopyFileEnd
                            Try

                                Dim CopyFileVal As CYRIBEXFileCopyEventArgs : CopyFileVal = Nothing
                                If BlnLoc_OverWriteErr_Alternative_Flg Then
                                    ' The extra True argument marks the alternative end for a
                                    ' refused overwrite.
                                    CopyFileVal = New CYRIBEXFileCopyEventArgs(SourceFileSize, TargetFileSize, Int_CopyEndStype, True, Val_Object)
                                Else
                                    CopyFileVal = New CYRIBEXFileCopyEventArgs(SourceFileSize, TargetFileSize, Int_CopyEndStype, Val_Object)
                                End If
                                RaiseEvent Event_CopyFileEnd(Me, CopyFileVal) : CopyFileVal = Nothing

                            Catch ex As Exception
                            Finally
                                RemoveHandler Event_CopyFileEnd, IntCls_Instance_Event_CopyFileEnd
                            End Try
                        End If

                        ' Each stream is closed in its own Try, so one failing Close does not
                        ' leave the others open.
                        With ClearControlParameter
                            Try
                                If .FS_Source IsNot Nothing Then
                                    .FS_Source.Close() : .FS_Source.Dispose() : .FS_Source = Nothing
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                If .FS_Destination IsNot Nothing Then
                                    .FS_Destination.Close() : .FS_Destination.Dispose() : .FS_Destination = Nothing
                                End If
                            Catch ex As Exception
                            End Try
                            Try
                                If .FS_DestinationRead IsNot Nothing Then
                                    With .FS_DestinationRead
                                        .Close() : .Dispose()
                                    End With
                                    .FS_DestinationRead = Nothing
                                End If
                            Catch ex As Exception
                            End Try
                        End With
                        ' Only reset on failure; after a successful start the flag stays 1.
                        IntCls_CopyFileRun = 0
                    End If
                Else

                    '同期の場合

                    Dim SourceFileSize As Long : SourceFileSize = 0
                    ' The paths are Nothing when the source check failed, and the sizes then stay
                    ' 0.
                    If StrLoc_Source IsNot Nothing Then SourceFileSize = Cls_File.GetFileSize(StrLoc_Source)
                    Dim LngLoc_TargetFileSize As Long : LngLoc_TargetFileSize = 0
                    If StrLoc_Target IsNot Nothing Then LngLoc_TargetFileSize = Cls_File.GetFileSize(StrLoc_Target)

                    Dim BlnLoc_OverWriteErr_Alternative_Flg As Boolean : BlnLoc_OverWriteErr_Alternative_Flg = False
                    ' The end style is only rewritten when the copy failed without a specific
                    ' reason; a successful synchronous copy is still reported, with NoErr.
                    If Not CopyFile AndAlso Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.NoErr Then
                        If BlnCls_CopyDestinationOverWriteNoErr Then
                            If BlnCls_CopyDestinationFileExists Then
                                If Not BlnVal_OverWrite OrElse Not BlnVal_OverWriteReadOnly Then
                                    BlnLoc_OverWriteErr_Alternative_Flg = True : GoTo Label_SynchronizationRunEnd
                                End If
                            End If
                            Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.ErrStop
                        Else
                            Int_CopyEndStype = CYRIBEXFileCopy_EndStyle.ErrStop
                        End If
                    End If
Label_SynchronizationRunEnd:
                    ' Unlike the asynchronous branch, the end event here is raised for both
                    ' success and failure, since the copy is fully done or abandoned when this
                    ' method returns.
                    If EventVal_CopyFileEnd IsNot Nothing Then
                        IntCls_Instance_Event_CopyFileEnd = EventVal_CopyFileEnd
                        AddHandler Event_CopyFileEnd, IntCls_Instance_Event_CopyFileEnd
                        Try

                            Dim CopyFileVal As CYRIBEXFileCopyEventArgs : CopyFileVal = Nothing
                            If BlnLoc_OverWriteErr_Alternative_Flg Then
                                CopyFileVal = New CYRIBEXFileCopyEventArgs(SourceFileSize, LngLoc_TargetFileSize, Int_CopyEndStype, True, Val_Object)
                            Else
                                CopyFileVal = New CYRIBEXFileCopyEventArgs(SourceFileSize, LngLoc_TargetFileSize, Int_CopyEndStype, Val_Object)
                            End If
                            RaiseEvent Event_CopyFileEnd(Me, CopyFileVal) : CopyFileVal = Nothing

                        Catch ex As Exception
                        Finally
                            ' Exceptions thrown by the handler are swallowed above, and the
                            ' handler is always detached here.
                            RemoveHandler Event_CopyFileEnd, IntCls_Instance_Event_CopyFileEnd
                        End Try
                    End If

                    IntCls_CopyFileRun = 0
                    ' Also set when a failure happened before any asynchronous start, because all
                    ' such paths arrive in this branch.
                    BlnCls_SynchronizationCopyFileEnd = True

                End If
            End Try
        End Function

    End Class


End Class
