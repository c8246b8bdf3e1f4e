' Copies one source file to one or more destinations, optionally reading each written chunk back
' to compare it, and drives progress controls and end events through the nested copy class.
' CopyFiles first checks the source. It then sizes a read buffer from the source length and checks
' every destination for path length, overwrite rules and free space before it opens any stream.
' Sources of 64 KiB or less are copied in this thread in a read-write-compare loop that ends in
' EndReadWriteCallback; larger sources start a BeginRead chain handled by EndReadsCallback. When
' setup fails, the Finally block raises the end event itself and closes every stream, and a lock
' shared by all instances serializes changes to the process-wide current directory.
Partial Public Class CYRIBEXFile
    Implements IDisposable

    '*********************************************************************************************************************************************************************************************
    '「CYRIBEXCopyFile」クラスの宣言
    '　説明　：ファイルコピークラス
    '*********************************************************************************************************************************************************************************************
    Partial Public Class CYRIBEXCopyFile
        Implements IDisposable

        '#######################################################################################################################
        '変数　 
        '　説明　：変数を宣言
        '#######################################################################################################################

        'ファイルコピーカレント状態

        '停止フラグ
        'ファイルコピーにアトリビュート情報もコピーするかどうかのフラグ(True:する/False:しない)
        '準備時にコピー先ファイルが存在していたことを示すフラグ
        '上書きOKで準備し、上書きエラーがなく無事成功した場合、True。

        '各種サブルーチンに必要なグローバル変数
        '・ソースパス
        '・複数の場合のデスティネーションパス
        '・単一の場合のデスティネーションパス
        'ファイルのコピーの正確性をチェックするか否かのフラグ(True:チェックする/False:チェックしない)

        ''ファイルコピーに関するクラス変数
        Private Shared ReadOnly Obj_CurrentDirectoryLock As New Object

        '#######################################################################################################################
        'メソッド
        '　説明　：クラスのメソッドを定義　
        '#######################################################################################################################

#Region "ファイル操作:ファイルコピー実行"
        '-----------------------------------------------------------------------------------------------------------------------
        '　説明　：ファイルコピーメイン関数
        '　変数　：StrVal_SourceFile　：[IN]コピー元ファイル
        '　　　　　StrVal_DestinationFiles　：[IN]コピー先ファイルのパス
        '　　　　　BlnVal_OverWrite　：[IN]コピー先に同一ファイルが存在した場合に上書きするか否か( True:上書きする / False:しない)
        '　　　　　BlnVal_OverWriteReadOnly:[IN]コピー先ファイルが読み込み専用であった場合に上書きするか否か(True:上書きする / False:しない)
        '　　　　　EventVal_CopyFileDataWrite　：[IN]ファイルコピー書き込み中イベントハンドラ
        '　　　　　EventVal_CopyFileEnd　：[IN]ファイルコピー終了イベントハンドラ
        '　　　　　Val_Control　：[IN]表示制御
        '　　　　　Val_Object　：[IN]イベント実行時発行オブジェクト
        '　戻り値：成功True /　失敗False
        '　機能　：ソースファイルStrVal_SourceFileをコピー先StrVal_DestinationFilesにコピー実行する関数
        '　　　　　コピー先同一ファイルがあった場合、BlnVal_OverWrite＝True：上書き実行、BlnVal_OverWrite＝False：上書きしない。
        '　　　　　上書きした際、読み取り専用属性のファイルは上書き前にNormalに変換してから上書きする。
        '　　　　　上書きしない場合、コピー先にデータがある場合、コピー失敗となる（戻り値False）
        '　　　　　コピー成功時、戻り値：True、コピー失敗時：False
        '　補足　：・本メソッドをスレッドで実行する場合、それまでにインスタンスを作成済みでなくてはならない
        '-----------------------------------------------------------------------------------------------------------------------
        Public Function CopyFiles(StrVal_SourceFile As String, StrVal_DestinationFiles() As String,
                                  BlnVal_OverWrite As Boolean, BlnVal_OverWriteReadOnly As Boolean,
                                  EventVal_CopyFileDataWrite As FileCopyEventHandler,
                                  EventVal_CopyFileEnd As FileCopyEventHandler,
                                  Val_Control As CYRIBEX_Asynchronization_DispControl, Val_Object As Object) As Boolean
            ' Stays False unless every destination passes its checks and the copy has been run or
            ' started; both the Finally block and the return value read it.
            Dim ReturnValue_CopyOK As Boolean = False
            ' Shared index for the destination loops here and for the stream cleanup in the
            ' Finally block.
            Dim Int_ErrCheckCounter As Integer
            ' Marks a copy as in progress; only the cleanup path in the Finally block sets it back
            ' to 0, so a copy that runs or starts normally leaves it at 1 when this method
            ' returns.
            IntCls_CopyFileRun = 1
            ' Clears any stop request left on this instance by a previous copy before a new one
            ' begins.
            BlnCls_StopCopyFile = False

            ' Collects the streams, buffer, sizes and controls for this copy; it is passed to the
            ' UI setup calls, the callbacks and the end event arguments.
            Dim Struct_CopyInfo As New CYRIBEX_CopyFileInfo
            Dim Str_SourceFile As String = Nothing
            Dim Str_DestinationFile() As String = Nothing
            ' Starts as NoErr; each early exit below sets its own style, and the Finally block
            ' turns a remaining NoErr on a failed setup into ErrStop unless the overwrite-no-error
            ' case applies.
            Dim Enm_EndStyle As CYRIBEXFileCopy_EndStyle = CYRIBEXFileCopy_EndStyle.NoErr
            ' True selects asynchronous FileStreams and the BeginRead path; it stays False when
            ' the method exits before the size check, which the Finally block relies on.
            Dim Bln_DirectIO As Boolean = False

            ' The handler lists are created on first use and then kept, so wrappers added by later
            ' calls on the same instance accumulate in the same lists.
            If Me.Instance_Event_CopyFileDataWrite Is Nothing Then
                Me.Instance_Event_CopyFileDataWrite = New ArrayList()
            End If
            If Me.Instance_Event_CopyFileEnd Is Nothing Then
                Me.Instance_Event_CopyFileEnd = New ArrayList()
            End If

            ' Any exception during setup is caught below, so callers get False rather than an
            ' exception.
            Try
                '＜ソースファイル存在チェック＞
                If Cls_File.IsFile(StrVal_SourceFile) = False Then
                    ' A missing source exits before Str_DestinationFile is allocated; with
                    ' Bln_DirectIO still False, the Finally block then skips both the end event
                    ' and stream cleanup.
                    Enm_EndStyle = CYRIBEXFileCopy_EndStyle.NotSourceFile
                    ' GoTo NextPoint jumps to the end of the Try block, so ReturnValue_CopyOK
                    ' stays False and the Finally block decides what to report.
                    GoTo NextPoint
                End If
                'ソースファイル名を労力検索ファイル名にする
                Str_SourceFile = Cls_File.GetRunFileName(StrVal_SourceFile)

                'コピー先パスが存在する場合は処理を行う
                If StrVal_DestinationFiles IsNot Nothing Then
                    'コピー元のファイルサイズを取得
                    Dim Lng_SourceFileSize As Long = (Cls_File.GetFileSize(Str_SourceFile))

                    '転送速度向上のため、いくつか方法を試す
                    Dim Int_MaxReadSize As Integer = 65536
                    ' Assumed for anything larger than 64 KiB; the small-file branch below
                    ' switches it off.
                    Bln_DirectIO = True
                    ' Picks the largest step the file exceeds: 3,000,000 bytes gets 2,097,152 and
                    ' 200,000 gets 131,072, while a size from 65,537 to 131,072 matches no case
                    ' and keeps 65,536 with asynchronous I/O.
                    Select Case Lng_SourceFileSize
                        Case Is > 2097152
                            Int_MaxReadSize = 2097152
                        Case Is > 1048576
                            Int_MaxReadSize = 1048576
                        Case Is > 524288
                            Int_MaxReadSize = 524288
                        Case Is > 262144               '4*64*1024
                            Int_MaxReadSize = 262144
                        Case Is > 131072               '2*64*1024
                            Int_MaxReadSize = 131072
                        ' At 64 KiB and below the copy runs synchronously with a buffer just above
                        ' the size: 5,000 bytes gets 8,192, an empty file gets 4,096, and 32,768
                        ' to 65,536 matches no inner case and keeps 65,536.
                        Case Is <= 65536                'ファイルが64kbより小さい場合は?KBで転送を繰り返す？
                            Bln_DirectIO = False
                            Select Case Lng_SourceFileSize
                                Case Is < 4096
                                    Int_MaxReadSize = 4096
                                Case Is < 8192
                                    Int_MaxReadSize = 8192
                                Case Is < 16384
                                    Int_MaxReadSize = 16384
                                Case Is < 32768
                                    Int_MaxReadSize = 32768
                            End Select
                    End Select
                    ''コピー先が存在している場合の初期設定
                    BlnCls_CopyDestinationFileExists = False
                    ' The normalized list keeps the caller's length and positions; a null or empty
                    ' entry leaves its slot Nothing, and the stream-opening loop skips such slots
                    ' by the same test.
                    ReDim Str_DestinationFile(StrVal_DestinationFiles.Length - 1)
                    ' Every destination is checked before any stream is opened, so one failing
                    ' destination stops the whole copy, though earlier destinations may already
                    ' have had attributes reset or folders created.
                    For Int_ErrCheckCounter = 0 To Str_DestinationFile.Length - 1
                        'コピー先パスが設定されている場合
                        If String.IsNullOrEmpty(StrVal_DestinationFiles(Int_ErrCheckCounter)) = False Then
                            'コピー先アイテム名を労力検索アイテム名にする
                            Str_DestinationFile(Int_ErrCheckCounter) = Cls_File.GetRunFileName(StrVal_DestinationFiles(Int_ErrCheckCounter))
                            'コピー先がフォルダ名の場合、ファイル名を整える(2014.01.15作成：管理者)
                            If Cls_File.IsFolder(StrVal_DestinationFiles(Int_ErrCheckCounter)) Then
                                ' Only the source's file name is used, appended to the destination
                                ' folder.
                                Dim NewFileInfo As New IO.FileInfo(Str_SourceFile)
                                Using CYRIBEX_LIBClass_File As New CYRIBEXFile
                                    ' A temporary CYRIBEXFile is created and disposed just to call
                                    ' GetRunFolderName on the folder path.
                                    Str_DestinationFile(Int_ErrCheckCounter) = CYRIBEX_LIBClass_File.GetRunFolderName(StrVal_DestinationFiles(Int_ErrCheckCounter))
                                End Using
                                'フォルダパスの最後が\で終わっていない場合
                                If Str_DestinationFile(Int_ErrCheckCounter).EndsWith(IO.Path.DirectorySeparatorChar) = False Then
                                    'フォルダの末尾に\をつける
                                    Str_DestinationFile(Int_ErrCheckCounter) += IO.Path.DirectorySeparatorChar
                                End If
                                ' For example a folder result ending in Out becomes Out plus a
                                ' separator plus the source name, giving Out\b.txt for a source
                                ' b.txt.
                                Str_DestinationFile(Int_ErrCheckCounter) += NewFileInfo.Name
                            End If
                            ' Paths over 260 characters stop the copy with DestinationOverMaxPath
                            ' before any stream is opened.
                            If Str_DestinationFile(Int_ErrCheckCounter).Length > 260 Then
                                'コピー先アイテム名が最大長を超えていればコピーできない
                                Enm_EndStyle = CYRIBEXFileCopy_EndStyle.DestinationOverMaxPath
                                GoTo NextPoint
                            End If
                            ' Without overwrite, an existing destination file stops the copy with
                            ' the end style still NoErr; the flag set below lets the Finally block
                            ' report that case as NoErr when the overwrite-no-error option is on.
                            If BlnVal_OverWrite = False Then
                                '上書きしない設定の時、コピー先アイテムが既に存在すればコピー作業は終了
                                If Cls_File.IsFile(Str_DestinationFile(Int_ErrCheckCounter)) Then
                                    BlnCls_CopyDestinationFileExists = True
                                    GoTo NextPoint
                                End If
                            Else
                                'コピー先アイテムの書き込み禁止属性を外す
                                Dim NewFileInfo As New IO.FileInfo(Str_DestinationFile(Int_ErrCheckCounter))
                                '上書きする設定の時、コピー先アイテムが既に存在すればNormal属性に変換
                                If NewFileInfo.Exists Then
                                    ' Set for every existing destination under overwrite, whether
                                    ' it is later skipped or not, so the Finally block can tell an
                                    ' existing-file stop from other failures.
                                    BlnCls_CopyDestinationFileExists = True
                                    '読み込み専用アイテムを上書きしない場合、上書き失敗として終了
                                    If BlnVal_OverWriteReadOnly = False Then
                                        ' A writable existing file continues to the space check; a
                                        ' read-only one stops the whole copy with NoErr still set.
                                        If NewFileInfo.IsReadOnly = False Then
                                            'ファイルが存在して読み取り専用でなければ処理を繰り返す
                                            GoTo NextContinue
                                        End If
                                        GoTo NextPoint
                                        '読み込み専用アイテムを上書きする場合、上書き前にNormalに変換
                                    Else
                                        ' Only read-only files have their attributes reset; other
                                        ' existing files keep theirs.
                                        If NewFileInfo.IsReadOnly Then
                                            ' Setting Normal replaces every attribute of the
                                            ' destination file, not only the read-only flag,
                                            ' before it is reopened and truncated.
                                            NewFileInfo.Attributes = IO.FileAttributes.Normal
                                        End If
                                    End If
                                End If
' Both writable existing files and files that do not yet exist reach this label and fall through
' to the free-space check.
NextContinue:
                                NewFileInfo = Nothing
                            End If
                            '空き容量検索
                            '空き容量がない場合
                            Dim Lng_FreeSpace As Long = Cls_File.GetDriveFreeSpace(Str_DestinationFile(Int_ErrCheckCounter))
                            ' Zero free space always enters this block, even for an empty source,
                            ' so the credit for an existing destination below is the only way past
                            ' it.
                            If Lng_FreeSpace < CLng(Lng_SourceFileSize) OrElse Lng_FreeSpace = 0 Then

                                ' True means the source does not fit; it is cleared only when the
                                ' space released by replacing the existing destination makes room.
                                Dim BlnLoc_SourceNotOverCopy As Boolean = True
                                'コピー先に上書きする場合は容量計算では元々の容量が空き容量として計算される為、上書きする場合は上書き分を追加する
                                If Cls_File.IsFile(Str_DestinationFile(Int_ErrCheckCounter)) Then
                                    Dim Lng_DestinationFileSize As Long = Cls_File.GetFileSize(Str_DestinationFile(Int_ErrCheckCounter))
                                    ' A size of -1 is treated as unknown and adds no credit.
                                    If Lng_DestinationFileSize <> -1 Then
                                        ' Adds the destination's current size because overwriting
                                        ' releases it: 100 free, a 150-byte source and an 80-byte
                                        ' destination gives 180, which passes, while a 50-byte
                                        ' destination gives 150, which fails because the test is
                                        ' strictly greater.
                                        Lng_FreeSpace += Lng_DestinationFileSize
                                        ''上書き容量を追加してもこれでもフリースペースを超える場合
                                        If Lng_FreeSpace > CLng(Lng_SourceFileSize) Then
                                            BlnLoc_SourceNotOverCopy = False
                                        End If
                                    End If
                                End If
                                If BlnLoc_SourceNotOverCopy Then
                                    ' NotFreeSpace stops the copy for all destinations, not only
                                    ' this one.
                                    Enm_EndStyle = CYRIBEXFileCopy_EndStyle.NotFreeSpace
                                    GoTo NextPoint
                                End If
                            End If

                            '上書きコピーでフォルダが存在する時、属性をコピー先のフォルダと同じにする場合の処理
                            Dim NewFileInfo2 As New IO.FileInfo(Str_DestinationFile(Int_ErrCheckCounter))
                            'フォルダが存在しなければ作成
                            Cls_File.CreateFolder(NewFileInfo2.DirectoryName)
                            'コピーデストの属性をコピー元の属性に上書き
                            If BlnCls_CopySourceFolderAttributes Then
                                ' Copies the source folder's attributes onto the destination
                                ' folder; any failure is ignored and the copy continues.
                                Try
                                    Dim SourceInfo As New IO.FileInfo(Str_SourceFile)
                                    Dim MotoDirInfo As New IO.DirectoryInfo(SourceInfo.DirectoryName & IO.Path.DirectorySeparatorChar)
                                    Dim DestDirInfo As New IO.DirectoryInfo(NewFileInfo2.DirectoryName & IO.Path.DirectorySeparatorChar)
                                    DestDirInfo.Attributes = MotoDirInfo.Attributes
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    Next
                    ' These instance fields keep the normalized paths after the method returns and
                    ' feed the event wrappers built below.
                    StrCls_SourcePath = Str_SourceFile
                    StrCls_DestinationPaths = Str_DestinationFile

                    '各非同期処理スタート時のファイルストリーム初期化処理
#Region "サブフォルダ内コピー対応：ファイルストリーム初期化（ソース）追記"
                    ' Assigned to the copy info only after opening succeeds, which is what the
                    ' cleanup in the Finally block tests.
                    Dim FS_Source As IO.FileStream = Nothing

                    '非同期I/O処理変更
                    Dim FS_Destinations() As IO.FileStream
                    Dim CurrentDirectory1 As String
                    ' The current directory is process-wide, so in this method it is read and
                    ' changed only under the lock shared by all instances.
                    SyncLock Obj_CurrentDirectoryLock
                        CurrentDirectory1 = System.IO.Directory.GetCurrentDirectory
                    End SyncLock

                    'ソースはコピー元アイテムをオープン
                    If Str_SourceFile.IndexOf(ChrW(&H3000) & IO.Path.DirectorySeparatorChar) <> -1 Then
                        ' The lock is held across the directory change, the open and the restore,
                        ' so no other copy in this class sees the switched directory.
                        SyncLock Obj_CurrentDirectoryLock
                            Try
                                Dim SourceInfo As New IO.FileInfo(Str_SourceFile)
                                Using Class_File As New CYRIBEXFile
                                    ' GetFolderPathName with True gives the folder to switch into;
                                    ' the Finally restores the saved directory even when opening
                                    ' fails.
                                    System.IO.Directory.SetCurrentDirectory(Class_File.GetFolderPathName(Str_SourceFile, True))
                                End Using
                                ' An 8-byte buffer keeps FileStream's own buffering small, and the
                                ' last argument opens the stream for asynchronous I/O when
                                ' Bln_DirectIO is True, which the BeginRead below expects.
                                FS_Source = New IO.FileStream(SourceInfo.Name, IO.FileMode.Open, IO.FileAccess.Read,
                                                              IO.FileShare.Read, 8, Bln_DirectIO)
                            Catch ex As Exception
                                ' Rethrown so the outer Catch resets the progress controls; the
                                ' directory is restored first by the Finally.
                                Throw
                            Finally
                                System.IO.Directory.SetCurrentDirectory(CurrentDirectory1)
                            End Try
                        End SyncLock
                    Else
                        FS_Source = New IO.FileStream(Str_SourceFile, IO.FileMode.Open, IO.FileAccess.Read,
                                                      IO.FileShare.Read, 8, Bln_DirectIO)
                    End If
                    ' Stored before the destinations are opened, so the cleanup can close the
                    ' source if a destination open throws.
                    Struct_CopyInfo.FS_Source = FS_Source
#End Region

                    FS_Destinations = Nothing
                    ' One slot per destination entry, including skipped empty ones, which stay
                    ' Nothing.
                    ReDim FS_Destinations(Str_DestinationFile.Length - 1)
                    Dim FS_ComparisonDestinations() As IO.FileStream = Nothing

                    ReDim FS_ComparisonDestinations(Str_DestinationFile.Length - 1)
                    ' The copy info holds these same array objects, so streams stored into the
                    ' slots below are visible through it and reachable by the cleanup.
                    Struct_CopyInfo.FS_Destinations = FS_Destinations : Struct_CopyInfo.FS_DestinationReads = FS_ComparisonDestinations
                    ' For each non-empty slot this opens a write stream, then a read-back stream
                    ' when compare is on, then truncates the write stream to 0.
                    For Int_ErrCheckCounter = 0 To Str_DestinationFile.Length - 1
                        'コピー先パスが設定されている場合
                        If String.IsNullOrEmpty(Str_DestinationFile(Int_ErrCheckCounter)) = False Then
                            ' Only the first destination is opened for asynchronous I/O on the
                            ' large-file path; the others, and every destination on the small-file
                            ' path, are synchronous.
                            Dim BlnLoc_SameFileCopy As Boolean = True
                            If Bln_DirectIO Then
                                If Int_ErrCheckCounter <> 0 Then
                                    BlnLoc_SameFileCopy = False
                                End If
                            Else
                                BlnLoc_SameFileCopy = False
                            End If

                            ' Same current-directory handling as for the source, but a failure
                            ' here is swallowed and leaves the slot Nothing; the SetLength call
                            ' below then throws and the outer Catch takes over.
                            If Str_DestinationFile(Int_ErrCheckCounter).IndexOf(ChrW(&H3000) & IO.Path.DirectorySeparatorChar) <> -1 Then
                                SyncLock Obj_CurrentDirectoryLock
                                    Try
                                        Dim SourceInfo As New IO.FileInfo(Str_DestinationFile(Int_ErrCheckCounter))
                                        Using Class_File As New CYRIBEXFile
                                            System.IO.Directory.SetCurrentDirectory(Class_File.GetFolderPathName(Str_DestinationFile(Int_ErrCheckCounter), True))
                                        End Using
                                        FS_Destinations(Int_ErrCheckCounter) = New IO.FileStream(SourceInfo.Name, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite,
                                                    IO.FileShare.ReadWrite, 8, BlnLoc_SameFileCopy)
                                    Catch ex As Exception

                                    Finally
                                        System.IO.Directory.SetCurrentDirectory(CurrentDirectory1)
                                    End Try
                                End SyncLock
                            Else
                                ' OpenOrCreate does not shorten an existing file, so the stream is
                                ' truncated to 0 after the compare stream is opened;
                                ' FileShare.ReadWrite lets that second handle open the same file.
                                FS_Destinations(Int_ErrCheckCounter) = New IO.FileStream(Str_DestinationFile(Int_ErrCheckCounter), IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite,
                                            IO.FileShare.ReadWrite, 8, BlnLoc_SameFileCopy)
                            End If

                            'コピーの正確性をチェックする設定の時だけ
                            If BlnCls_CopyCompare Then
                                ' The comparison stream is a second, synchronous handle on the
                                ' same destination file, starting at position 0, so it reads each
                                ' chunk back in the order it was written.
                                If Str_DestinationFile(Int_ErrCheckCounter).IndexOf(ChrW(&H3000) & IO.Path.DirectorySeparatorChar) <> -1 Then
                                    SyncLock Obj_CurrentDirectoryLock
                                        Try
                                            Dim SourceInfo As New IO.FileInfo(Str_DestinationFile(Int_ErrCheckCounter))
                                            Using Class_File As New CYRIBEXFile
                                                System.IO.Directory.SetCurrentDirectory(Class_File.GetFolderPathName(Str_DestinationFile(Int_ErrCheckCounter), True))
                                            End Using
                                            'ファイルのコピーの正確性をチェックする場合はコピー先ストリームを作成
                                            FS_ComparisonDestinations(Int_ErrCheckCounter) = New IO.FileStream(SourceInfo.Name, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite,
                                                        IO.FileShare.ReadWrite, 8, False)
                                        Catch ex As Exception
                                            ' Unlike the destination open, a failure opening the
                                            ' comparison stream is rethrown to the outer Catch.
                                            Throw
                                        Finally
                                            System.IO.Directory.SetCurrentDirectory(CurrentDirectory1)
                                        End Try
                                    End SyncLock
                                Else
                                    'ファイルのコピーの正確性をチェックする場合はコピー先ストリームを作成
                                    FS_ComparisonDestinations(Int_ErrCheckCounter) = New IO.FileStream(Str_DestinationFile(Int_ErrCheckCounter), IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite,
                                                IO.FileShare.ReadWrite, 8, False)
                                End If
                            End If
                            'コピー先ファイルサイズを0にする
                            FS_Destinations(Int_ErrCheckCounter).SetLength(0)
                        End If
                    Next

#Region "多重起動コピーにアイテム情報を追加"

                    ' The stream and path fields are assigned again here together with the
                    ' remaining copy parameters.
                    With Struct_CopyInfo
                        'ファイルコピー情報
                        .SourceFile = Str_SourceFile
                        .DestinationFiles = Str_DestinationFile
                        'ソースファイルストリーム
                        .FS_Source = FS_Source
                        'デストファイルストリーム
                        .FS_Destinations = FS_Destinations
                        ' One error style per destination slot, each starting as STYLE_COPYSTART.
                        .CopyErrorStyle = New CYRIBEX_FILECOPY_ERROR_STYLE(.FS_Destinations.Length - 1) {}
                        For Int_ErrCheckCounter = 0 To .CopyErrorStyle.Length - 1
                            .CopyErrorStyle(Int_ErrCheckCounter) = CYRIBEX_FILECOPY_ERROR_STYLE.STYLE_COPYSTART
                        Next
                        .FS_DestinationReads = FS_ComparisonDestinations
                        'ファイルのコピーの正確性をチェックするか否かのフラグ(True:チェックする/False:チェックしない)
                        .CopyCompare = BlnCls_CopyCompare
                        'ファイル転送実行パラメータ
                        .DataBuff = New Byte(Int_MaxReadSize - 1) {}
                        ' DataBuff is sized to MaxReadSize; the synchronous loop reads
                        ' DataBuff.Length and BeginRead passes MaxReadSize, and the two are equal.
                        .MaxReadSize = Int_MaxReadSize
                        'ファイルサイズ
                        .SourceFileSize = Lng_SourceFileSize
                        ' Only the first progress or label control is used to reach its form;
                        ' Invoke runs the setup on that form's UI thread and waits for it, passing
                        ' the fully built copy info.
                        If Val_Control IsNot Nothing Then
                            .Control = Val_Control
                            For Each Item As CYRIBEX_DispControl In .Control.Control
                                Select Case Item.Int_ControlKind
                                    Case CYRIBEX_DispControl_ControlKind.CYRIBEXForm_FileCopy_Progress, CYRIBEX_DispControl_ControlKind.CYRIBEXForm_FileCopy_Label
                                        ' The asynchronous path initialises the controls with
                                        ' SetControlInit_CopyFile, the synchronous path with
                                        ' SetControlMax_CopyFile.
                                        If Bln_DirectIO Then
                                            DirectCast(Item.Obj_Control, Control).Parent.FindForm.Invoke(
                                                New SetControlCopyFileHandler(AddressOf SetControlInit_CopyFile), Struct_CopyInfo)
                                        Else
                                            DirectCast(Item.Obj_Control, Control).Parent.FindForm.Invoke(
                                                New SetControlCopyFileHandler(AddressOf SetControlMax_CopyFile), Struct_CopyInfo)
                                        End If
                                        Exit For
                                End Select
                            Next
                        End If
                        ' The caller's object travels in the copy info to the callbacks and the
                        ' end event.
                        .Obj_Source = Val_Object
                    End With
#End Region

#Region "イベント定義　ファイルコピー終了イベント　追記"
                    ' The end handler is wrapped with the source path and the instance's single
                    ' destination path field, then appended to the instance list; it is not
                    ' attached to the event here.
                    If EventVal_CopyFileEnd IsNot Nothing Then
                        Me.IntCls_Instance_Event_CopyFileEnd = EventVal_CopyFileEnd
                        Dim Cls_Events As New CYRIBEXCopyFileEvents_Private
                        Cls_Events.IntCls_Instance_Event_Handler = Me.IntCls_Instance_Event_CopyFileEnd
                        Cls_Events.Str_SourceName = StrCls_SourcePath
                        Cls_Events.Str_Destinaton = StrCls_DestinationPath
                        Me.Instance_Event_CopyFileEnd.Add(Cls_Events)
                    End If
#End Region

                    'ファイルコピー処理
                    '--------------------------------------------------------
#Region "多重起動処理を何もしない場合に同期処理とする変更"
                    ' Small files are copied in this thread: read a chunk, write it to every
                    ' destination slot, optionally read it back and compare, then subtract the
                    ' chunk from the remaining size until it reaches 0.
                    If Bln_DirectIO = False Then
                        'ファイルに書き込みが終わるまでループ(全部コピーしたらループを抜ける)
                        Do While 0 < Struct_CopyInfo.SourceFileSize
                            '指定バッファサイズで読み込む
                            Dim ReadSize1 As Integer = Struct_CopyInfo.FS_Source.Read(Struct_CopyInfo.DataBuff, 0, Struct_CopyInfo.DataBuff.Length)
                            '読み込んだデータがある場合
                            If ReadSize1 <> 0 Then
                                '書き込む
                                For Counter As Integer = 0 To FS_Destinations.Length - 1
                                    ' The loop covers every slot of FS_Destinations by index, in
                                    ' the same order as Str_DestinationFile.
                                    Struct_CopyInfo.FS_Destinations(Counter).Write(Struct_CopyInfo.DataBuff, 0, ReadSize1)
                                    'ファイルのコピーの正確性をチェックする場合
                                    If BlnCls_CopyCompare Then
                                        ' Flush(True) pushes the chunk through to the file so the
                                        ' separate comparison handle can read it back.
                                        Struct_CopyInfo.FS_Destinations(Counter).Flush(True)
                                    End If
                                Next

                                'ファイルのコピーの正確性をチェックする場合
                                If BlnCls_CopyCompare Then
                                    ' True here means no mismatch has been found; it becomes False
                                    ' on a differing byte or on repeated empty reads.
                                    Dim BlnLoc_CopyError As Boolean = True
                                    ' Each read-back is limited to the size of the chunk just
                                    ' written.
                                    Dim ComparisonBuff As Byte() = New Byte(ReadSize1 - 1) {}
                                    Dim Int_ReadCounter As Integer
                                    ' Destinations are checked one by one, and checking stops at
                                    ' the first failing one.
                                    For Int_CopyBuffCounter As Integer = 0 To Struct_CopyInfo.FS_DestinationReads.Length - 1
                                        Int_ReadCounter = 0
                                        Dim Int_RemainingSize As Integer = ReadSize1
                                        Dim Int_BuffIndex As Integer = 0
                                        ' Reads until the whole chunk has been read back,
                                        ' comparing each piece against DataBuff at the running
                                        ' offset Int_BuffIndex.
                                        Do While 0 < Int_RemainingSize

                                            Dim Lng_ComparisonReadSize As Integer = Struct_CopyInfo.FS_DestinationReads(Int_CopyBuffCounter).Read(ComparisonBuff, 0, ComparisonBuff.Length)
                                            '比較
                                            For Int_ComparisonBuffCounter As Integer = 0 To Lng_ComparisonReadSize - 1
                                                If Struct_CopyInfo.DataBuff(Int_BuffIndex + Int_ComparisonBuffCounter) <> ComparisonBuff(Int_ComparisonBuffCounter) Then
                                                    BlnLoc_CopyError = False
                                                    ' Exit Do leaves only the read-back loop; the flag
                                                    ' checks after it end the destination loop and then
                                                    ' the copy loop.
                                                    Exit Do
                                                End If
                                            Next
                                            ' Empty reads are retried with a 10 ms pause; the
                                            ' counter must exceed 5, so the seventh consecutive
                                            ' empty read fails the compare after six pauses, about
                                            ' 60 ms.
                                            If Lng_ComparisonReadSize = 0 Then
                                                If Int_ReadCounter > 5 Then
                                                    BlnLoc_CopyError = False
                                                    Exit Do
                                                Else
                                                    Int_ReadCounter += 1
                                                    'リードが0ならば、5回までリトライ
                                                    Threading.Thread.Sleep(10)
                                                End If
                                            Else
                                                ' Any data resets the retry count, so only
                                                ' consecutive empty reads count toward the limit.
                                                Int_ReadCounter = 0
                                            End If

                                            '読み込んだ分を減算
                                            Int_RemainingSize -= Lng_ComparisonReadSize
                                            Int_BuffIndex += Lng_ComparisonReadSize
                                        Loop
                                        'リードエラーの場合ループを抜ける
                                        If BlnLoc_CopyError = False Then
                                            ' ErrStop is recorded as soon as one destination fails
                                            ' its compare.
                                            Enm_EndStyle = CYRIBEXFileCopy_EndStyle.ErrStop
                                            Exit For
                                        End If
                                    Next
                                    'リードエラーの場合ループを抜ける
                                    If BlnLoc_CopyError = False Then
                                        Enm_EndStyle = CYRIBEXFileCopy_EndStyle.ErrStop
                                        ' Leaves the copy loop without subtracting the chunk, so
                                        ' SourceFileSize still includes the bytes that were not
                                        ' confirmed.
                                        Exit Do
                                    End If
                                End If

                                'ファイルサイズを減らす
                                Struct_CopyInfo.SourceFileSize -= ReadSize1
                            End If
                        Loop

                        ' Reached both after a full copy and after a compare failure;
                        ' EndReadWriteCallback receives the end style that tells them apart, while
                        ' this method still returns True.
                        Call EndReadWriteCallback(Struct_CopyInfo, Enm_EndStyle)
                    Else
                        '非同期処理システムに合わせるように変更
                        If EventVal_CopyFileDataWrite IsNot Nothing Then
                            ' The write handler is registered only on the asynchronous path,
                            ' wrapped like the end handler and appended to its own list.
                            Me.IntCls_Instance_Event_CopyFileDataWrite = EventVal_CopyFileDataWrite
                            Dim Cls_Events As New CYRIBEXCopyFileEvents_Private
                            Cls_Events.IntCls_Instance_Event_Handler = Me.IntCls_Instance_Event_CopyFileDataWrite
                            Cls_Events.Str_SourceName = StrCls_SourcePath
                            Cls_Events.Str_Destinaton = StrCls_DestinationPath
                            'ファイルコピー書き込み中イベント
                            Me.Instance_Event_CopyFileDataWrite.Add(Cls_Events)
                        End If

                        With Struct_CopyInfo
                            ' Starts the first asynchronous read of up to MaxReadSize bytes;
                            ' EndReadsCallback receives the copy info as state and continues the
                            ' copy, and this method returns without waiting.
                            FS_Source.BeginRead(.DataBuff, 0, .MaxReadSize, AddressOf EndReadsCallback, Struct_CopyInfo)
                        End With

                    End If
#End Region

                    ' True means every check passed and the copy was run or started, not that the
                    ' data was verified.
                    ReturnValue_CopyOK = True
                    '多重起動にアイテム情報追加処理おわり
                End If

' Every GoTo NextPoint arrives here with ReturnValue_CopyOK still False.
NextPoint:
            Catch ex As Exception
                ' On any exception during setup, the first progress or label control is reset
                ' through SetControlInit_CopyFile with a one-byte buffer, and the exception is not
                ' passed on.
                With Struct_CopyInfo
                    If Val_Control IsNot Nothing Then
                        .Control = Val_Control
                        For Each Item As CYRIBEX_DispControl In .Control.Control
                            Select Case Item.Int_ControlKind
                                Case CYRIBEX_DispControl_ControlKind.CYRIBEXForm_FileCopy_Progress, CYRIBEX_DispControl_ControlKind.CYRIBEXForm_FileCopy_Label
                                    Struct_CopyInfo.DataBuff = New Byte(0) {}
                                    DirectCast(Item.Obj_Control, Control).Parent.FindForm.Invoke(
                                        New SetControlCopyFileHandler(AddressOf SetControlInit_CopyFile), Struct_CopyInfo)
                                    Exit For
                            End Select
                        Next
                    End If
                End With
            Finally
                ' Streams are closed and the end event raised here only when the copy did not
                ' start or did not finish. A started asynchronous copy keeps its streams open for
                ' the callbacks, and a completed synchronous copy ends through
                ' EndReadWriteCallback.
                Dim BlnLoc_SourceOverCopyChange As Boolean = False
                ' Cleanup runs only when setup did not succeed; on the small-file path it also
                ' needs Str_DestinationFile allocated, so a missing source or a Nothing
                ' destination list skips it.
                If Bln_DirectIO = False Then
                    BlnLoc_SourceOverCopyChange = (ReturnValue_CopyOK = False AndAlso Str_DestinationFile IsNot Nothing)
                ElseIf ReturnValue_CopyOK = False Then
                    ' On the large-file path any failed setup is cleaned up, because the
                    ' destination array is allocated by then.
                    BlnLoc_SourceOverCopyChange = True
                End If
                If BlnLoc_SourceOverCopyChange Then

                    'コピー元の容量を取得
                    Dim Lng_SourceFileSize As Long = Cls_File.GetFileSize(Str_SourceFile)

                    'コピー先の容量を取得
                    Dim Lng_DestinationFileSize As Long = Cls_File.GetFileSize(Str_DestinationFile(0))

                    Dim SourceOver_Change_Copy_Compare_Start As Boolean = False
                    ' A failed setup still holding NoErr, whether from an existing-destination
                    ' stop or an exception, becomes ErrStop unless the overwrite-no-error option
                    ' is on and a destination existed.
                    If ReturnValue_CopyOK = False AndAlso Enm_EndStyle = CYRIBEXFileCopy_EndStyle.NoErr Then
                        If BlnCls_CopyDestinationOverWriteNoErr Then
                            If BlnCls_CopyDestinationFileExists Then
                                ' Keeps NoErr and marks the event as an existing-destination case
                                ' when either overwrite flag is False.
                                If BlnVal_OverWrite = False OrElse BlnVal_OverWriteReadOnly = False Then
                                    'コピー先ファイルが存在してファイルコピー条件が存在しなかった時
                                    SourceOver_Change_Copy_Compare_Start = True
                                    GoTo Source_Over_Change_Copy
                                End If
                            End If
                            ' Reached when the option is on but no destination existed, or both
                            ' overwrite flags were True.
                            Enm_EndStyle = CYRIBEXFileCopy_EndStyle.ErrStop
                        Else
                            Enm_EndStyle = CYRIBEXFileCopy_EndStyle.ErrStop
                        End If
                    End If
' The existing-destination case and all other cleanup cases continue here to raise the end event
' and close the streams.
Source_Over_Change_Copy:

#Region "多重起動処理終了イベント追記"
                    ' The end event is raised here only for setups that failed; the handler is
                    ' attached just for this one raise and detached in the Finally.
                    If EventVal_CopyFileEnd IsNot Nothing Then
                        Me.IntCls_Instance_Event_CopyFileEnd = EventVal_CopyFileEnd
                        '普段使いしないイベントはハンドラを一旦アサインしイベント実行する
                        AddHandler Event_CopyFileEnd, Me.IntCls_Instance_Event_CopyFileEnd
                        Try
                            Dim E As CYRIBEXFileCopyEventArgs = Nothing
                            ' The constructor with the extra True argument marks the
                            ' existing-destination case.
                            If SourceOver_Change_Copy_Compare_Start Then
                                'イベントの準備
                                E = New CYRIBEXFileCopyEventArgs(Lng_SourceFileSize, Lng_DestinationFileSize, Enm_EndStyle, True, Val_Object)
                            Else
                                'イベントの準備
                                E = New CYRIBEXFileCopyEventArgs(Lng_SourceFileSize, Lng_DestinationFileSize, Enm_EndStyle, Val_Object)
                            End If
                            ' The event receives the copy info before its streams are closed
                            ' below.
                            E.CopyInfo = Struct_CopyInfo
                            'イベントの発行
                            RaiseEvent Event_CopyFileEnd(Me, E)
                            E = Nothing
                        Catch Ex As Exception
                        Finally
                            'ハンドラをアサインしたままにしておくと一度イベントを実行する度にメモリーリークを起こしメモリ負荷が発生する為イベント実行後ハンドラをRemoveする
                            RemoveHandler Event_CopyFileEnd, Me.IntCls_Instance_Event_CopyFileEnd

                        End Try
                    End If
#End Region

                    With Struct_CopyInfo
                        ' Each stream group is closed in its own Try, so a failure closing one
                        ' group does not stop the other groups from being closed.
                        Try
                            If .FS_Source IsNot Nothing Then
                                .FS_Source.Close()
                                .FS_Source.Dispose()
                                ' Fields and slots are set to Nothing so later checks on the copy
                                ' info treat them as closed.
                                .FS_Source = Nothing
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If .FS_Destinations IsNot Nothing Then
                                For Int_ErrCheckCounter = 0 To .FS_Destinations.Length - 1
                                    If .FS_Destinations(Int_ErrCheckCounter) IsNot Nothing Then
                                        .FS_Destinations(Int_ErrCheckCounter).Close()
                                        .FS_Destinations(Int_ErrCheckCounter).Dispose()
                                        .FS_Destinations(Int_ErrCheckCounter) = Nothing
                                    End If
                                Next
                                .FS_Destinations = Nothing
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If .FS_DestinationReads IsNot Nothing Then
                                For Int_ErrCheckCounter = 0 To .FS_DestinationReads.Length - 1
                                    If .FS_DestinationReads(Int_ErrCheckCounter) IsNot Nothing Then
                                        .FS_DestinationReads(Int_ErrCheckCounter).Close()
                                        .FS_DestinationReads(Int_ErrCheckCounter).Dispose()
                                        .FS_DestinationReads(Int_ErrCheckCounter) = Nothing
                                    End If
                                Next
                                .FS_DestinationReads = Nothing
                            End If
                        Catch ex As Exception
                        End Try
                    End With
                    ' Reset only on this cleanup path.
                    IntCls_CopyFileRun = 0
                End If
            End Try
            Return ReturnValue_CopyOK
        End Function

        '-----------------------------------------------------------------------------------------------------------------------
        '　説明　：ファイルコピー時のコントロール初期設定(パーセント元なし)を設定するメソッド
        '　変数　：Val_Control　：[IN]表示制御
        '　戻り値：成功True /　失敗False
        Public Function SetControl_Init(Val_Control As CYRIBEX_Asynchronization_DispControl) As Boolean
            Dim ReturnValue As Boolean = False
            Try
                ' Builds a placeholder copy info with a one-byte buffer, MaxReadSize 1 and
                ' SourceFileSize 1 and hands it to SetControlInit_CopyFile, so controls can be
                ' reset without a real copy.
                Dim Struct_CopyInfo As New CYRIBEX_CopyFileInfo
                With Struct_CopyInfo
                    '各非同期処理スタート時のファイルコピー情報のパラメータを初期設定
                    'ファイル転送実行パラメータ
                    .DataBuff = New Byte(0) {}
                    .MaxReadSize = 1
                    'ファイルサイズ
                    .SourceFileSize = 1
                    If Val_Control IsNot Nothing Then
                        .Control = Val_Control
                        For Each Item As CYRIBEX_DispControl In .Control.Control
                            Select Case Item.Int_ControlKind
                                Case CYRIBEX_DispControl_ControlKind.CYRIBEXForm_FileCopy_Progress, CYRIBEX_DispControl_ControlKind.CYRIBEXForm_FileCopy_Label
                                    ' As in CopyFiles, only the form of the first progress or
                                    ' label control is invoked.
                                    DirectCast(Item.Obj_Control, Control).Parent.FindForm.Invoke(
                                        New SetControlCopyFileHandler(AddressOf SetControlInit_CopyFile), Struct_CopyInfo)
                                    Exit For
                            End Select
                        Next
                    End If
                End With
                ' Returns True even when Val_Control is Nothing or holds no matching control; only
                ' an exception gives False.
                ReturnValue = True
            Catch ex As Exception
            End Try
            Return ReturnValue
        End Function
#End Region

#Region "イベント定義"
        '************************************************************************************************************
        '***　Event ファイルコピー書き込み中 　イベント定義
        '描画毎に発行されるイベント
        '************************************************************************************************************
        'イベント定義
#Region "クラス　情報共有"
        'ファイルコピーイベント時に関数が指定されていた場合用
        'ファイルコピーイベント時に関数が指定されていた場合用
#End Region
        ''' <summary>
        ''' Detaches the stored data-write handler from the event and clears the field; it does
        ''' nothing when no handler is stored, and any error is ignored.
        ''' </summary>
        Private Sub RemoveHandler_Event_CopyFileDataWrite()
            Try
                If Me.IntCls_Instance_Event_CopyFileDataWrite IsNot Nothing Then
                    RemoveHandler Event_CopyFileDataWrite, Me.IntCls_Instance_Event_CopyFileDataWrite
                    Me.IntCls_Instance_Event_CopyFileDataWrite = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        '************************************************************************************************************
        '***　Event ファイルコピー終了 　イベント定義
        '************************************************************************************************************
        'イベント定義
#Region "クラス　情報共有"
        'ファイルコピーイベント時に関数が指定されていた場合用
        'ファイルコピーイベント時に関数が指定されていた場合用
#End Region
        ''' <summary>
        ''' Same as the data-write version, for the stored end handler; it does nothing when the
        ''' field is Nothing, and errors are ignored.
        ''' </summary>
        Private Sub RemoveHandler_Event_CopyFileEnd()
            Try
                If Me.IntCls_Instance_Event_CopyFileEnd IsNot Nothing Then
                    RemoveHandler Event_CopyFileEnd, Me.IntCls_Instance_Event_CopyFileEnd
                    Me.IntCls_Instance_Event_CopyFileEnd = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub


#End Region

    End Class

End Class
