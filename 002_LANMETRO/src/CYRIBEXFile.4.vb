' Bundles file-system helpers around shared class state. There is a recursive file and folder
' counter that reports progress through events and can be stopped, and an asynchronous completion
' callback that raises the final totals, detaches handlers and resets the run flag. There are also
' helpers to delete files, recycle folders, read drive free space, preallocate files, create
' folders, read and write INI entries, and compare two files chunk by chunk. Incoming paths pass
' through GetRunFolderName or GetRunFileName before use. The counter writes its running totals
' into IntCls_GetFileFolderCount_FileCount and IntCls_GetFileFolderCount_FolderCount and reads the
' stop flag BlnCls_StopGetFileFolderCount, while GetDriveFreeSpace fills Cls_DriveInfo as a side
' effect.
Imports System.IO
Imports LANMETRO.CYRIBEXFile.FILE_GET_INFO
Imports LANMETRO.CYRIBEXFile.CYRIBEXFileBaseClass
Imports LANMETRO.CYRIBEXFile.CYRIBEX_File_Run_Style
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class CYRIBEXFile
    Implements IDisposable
    '----------------------------------------------------------------------------
    '   クラス変数定義
    '----------------------------------------------------------------------------
#Region "【クラス変数定義】"
#End Region
    '----------------------------------------------------------------------------
    '   リージョン定義
    '----------------------------------------------------------------------------
#Region "【ファイル、フォルダ数カウント】"
#Region "→［構造定数、構造体定義］"
#End Region
#Region "→［関連、変数、プロパティー定義］"
#Region "〇［外部からコントロールする関連]"
#End Region
#Region "〇[内部で管理する変数リスト]"
#End Region
#End Region
#Region "→［関数定義］"
#Region "〇［主要関数］"
    '--------------------------------------------------------------------------------
    '   機能：ファイル、フォルダー数を取得の内部ルーチン(再起処理)
    ' 戻り： 結果(True=成功、False=失敗)
    '   引数： ClsVal_FileGetInfo     = ファイル取得条件クラス
    '         StrVal_Path           = ディレクトリ
    '--------------------------------------------------------------------------------
    Private Function GetFileFolderCountSub(ByVal ClsVal_FileGetInfo As FILE_GET_INFO, ByVal StrVal_Path As String) As Boolean
        ' Works depth-first: this folder's files are counted, then the folder itself, then each
        ' subfolder. Returns False only on a stop request; an unexpected error returns True so
        ' sibling folders are still counted.
        Dim BlnWk_Result As Boolean = False
        ' BlnWk_Result starts False and is set True at the end of this block and in the catch, so
        ' False is returned only through the early Exit Function paths after a stop request or a
        ' child's False.
        Try
            ' Local stop flag set when a handler asks to stop through SearchStop; it is checked
            ' together with the class-wide flag, so either one ends the walk.
            Dim BlnWk_StopGetFileFolderCount As Boolean = False
            ' Stays True unless the file listing is refused with UnauthorizedAccessException; when
            ' False, both the file loop and the subfolder descent are skipped for this folder.
            Dim BlnWk_EndControl As Boolean = True
            ' The path is normalized through GetRunFolderName before DirectoryInfo is built, so
            ' names ending in the special trailing character are opened the same way as elsewhere
            ' in the class.
            Dim ObjWk_this As New DirectoryInfo(GetRunFolderName(StrVal_Path))
            ' When this becomes False, files are not counted and subfolders are not visited, but
            ' the folder itself is still counted and its end event still fires.
            Dim BlnWk_CheckFolder As Boolean = True

            'ディレクトリ属性で除外なフォルダーである
            If (ObjWk_this.Attributes And ClsVal_FileGetInfo.Int_NotCheckFolderAttributes) <> 0 Then
                'ドライブルートディレクトリならチェックする
                If ObjWk_this.Root.Name <> ObjWk_this.Name Then
                    ' An excluded attribute is ignored on a drive root, because there Root.Name
                    ' equals Name (for example both are "C:\"); so a root is always scanned even
                    ' if it carries Hidden or System.
                    BlnWk_CheckFolder = False
                End If
            End If

            If BlnWk_CheckFolder = True Then
                'ファイル数をカウントアップ
                Dim ArrWk_fiFiles As FileInfo() = Nothing
                ' The SimpleHitiAster and WildCard styles list every file and, for WildCard,
                ' filter each name below; any other style lets GetFiles filter, using only the
                ' first entry Str_SearchPattern(0).
                Select Case ClsVal_FileGetInfo.Int_SearchPatternStyle
                    Case CYRIBEX_FILE_GET_INFO_SEARCH_PATTERN_STYLE.SimpleHitiAster, CYRIBEX_FILE_GET_INFO_SEARCH_PATTERN_STYLE.WildCard
                        Try
                            ' Access denial clears BlnWk_EndControl; any other error leaves
                            ' ArrWk_fiFiles Nothing, so no files are counted but subfolders are
                            ' still visited.
                            ArrWk_fiFiles = ObjWk_this.GetFiles()
                        Catch ObjTrdWk_Err As UnauthorizedAccessException
                            BlnWk_EndControl = False
                        Catch ObjWk_Err As Exception
                            'ログを取る
                        End Try
                    Case Else
                        Try
                            ' TopDirectoryOnly is required because recursion is done by hand
                            ' below; AllDirectories would count nested files twice.
                            ArrWk_fiFiles = ObjWk_this.GetFiles(ClsVal_FileGetInfo.Str_SearchPattern(0), SearchOption.TopDirectoryOnly)
                        Catch ObjTrdWk_Err As UnauthorizedAccessException
                            BlnWk_EndControl = False
                        Catch ObjWk_Err As Exception
                            'ログを取る
                        End Try
                End Select
                ' Files are counted only when the listing was not refused.
                If BlnWk_EndControl = True Then
                    If Not ArrWk_fiFiles Is Nothing Then
                        For Each ObjWk_P As FileInfo In ArrWk_fiFiles
                            Try
                                'ファイル数カウント停止要求が来たかチェックする
                                If BlnWk_StopGetFileFolderCount = True OrElse BlnCls_StopGetFileFolderCount = True Then Exit For
                                'ファイル属性によるチェック
                                If ClsVal_FileGetInfo.Int_Attributes <> 0 Then
                                    ' A nonzero Int_Attributes admits a file carrying at least one
                                    ' of its bits; for example, with ReadOnly Or Hidden, a file
                                    ' that is only Hidden still passes.
                                    If (ObjWk_P.Attributes And ClsVal_FileGetInfo.Int_Attributes) = 0 Then
                                        Continue For
                                    End If
                                End If
                                If ClsVal_FileGetInfo.Int_NotAttributes <> 0 Then
                                    ' A nonzero Int_NotAttributes rejects a file carrying any of
                                    ' its bits; when both masks are set, a file must pass both
                                    ' tests.
                                    If (ObjWk_P.Attributes And ClsVal_FileGetInfo.Int_NotAttributes) <> 0 Then
                                        Continue For
                                    End If
                                End If
                                '検索条件による判定をする
                                If ClsVal_FileGetInfo.Int_SearchPatternStyle = CYRIBEX_FILE_GET_INFO_SEARCH_PATTERN_STYLE.WildCard Then
                                    ' For WildCard, a file is accepted when any one pattern
                                    ' matches; the first match ends the scan.
                                    Dim BlnWk1 As Boolean = False
                                    For Each StrWk1 As String In ClsVal_FileGetInfo.Str_SearchPattern
                                        ' Position, level and step values are reset to zero before
                                        ' each pattern, so one pattern's matching state never
                                        ' carries into the next.
                                        Dim IntWk_StartPos As Integer = 0
                                        Dim IntWk_Low As Integer = 0
                                        Dim IntWk_StartStep As Integer = 0
                                        Dim BlnWk_NotCheckFurigana As Boolean = True
                                        If SearchWcString(ObjWk_P.Name, StrWk1, IntWk_StartPos, IntWk_Low, IntWk_StartStep, BlnWk_NotCheckFurigana) = True Then
                                            BlnWk1 = True
                                            Exit For
                                        End If
                                    Next
                                    'ファイル名条件を満たしていない
                                    If BlnWk1 = False Then
                                        ' Files whose names match no pattern are skipped without
                                        ' touching the counters.
                                        Continue For
                                    End If
                                End If
                                'ファイル数を増やす
                                IntCls_GetFileFolderCount_FileCount += 1
                                'ファイル数が増えたイベント発生
                                Dim EventValWk1 As New CYRIBEXFileFolderCountEventArgs(IntCls_GetFileFolderCount_FileCount, IntCls_GetFileFolderCount_FolderCount)
                                ' The sender is Nothing and the arguments carry the running
                                ' totals; a handler can set SearchStop to end this folder's loop
                                ' and, through the check after the folder event, the whole walk.
                                RaiseEvent Event_GetFileFolderCountOneAdd(Nothing, EventValWk1)
                                'ファイル数カウントを停止
                                If EventValWk1.SearchStop = True Then
                                    ' The local flag is what makes this call return False later,
                                    ' which unwinds every parent level.
                                    BlnWk_StopGetFileFolderCount = True
                                End If
                                EventValWk1 = Nothing
                                If BlnWk_StopGetFileFolderCount = True Then Exit For
                            Catch ObjWk_Err As Exception
                                'ログを取る
                            End Try
                        Next
                    End If
                End If
            End If

            'フォルダー数をカウントアップ！
            IntCls_GetFileFolderCount_FolderCount += 1
            'フォルダー数が増えたイベント発生
            Dim EventValWk As New CYRIBEXFileFolderCountEventArgs(IntCls_GetFileFolderCount_FileCount, IntCls_GetFileFolderCount_FolderCount)
            ' Raised once per visited folder, including excluded or unreadable ones, after that
            ' folder's files have been counted.
            RaiseEvent Event_GetFileFolderCountOneFolderEnd(Nothing, EventValWk)
            EventValWk = Nothing

            ' Checked after the folder event, so the folder in which the stop happened is still
            ' counted and reported. The function then returns the still-False result, so each
            ' parent's loop also exits.
            If BlnWk_StopGetFileFolderCount = True OrElse BlnCls_StopGetFileFolderCount = True Then
                Exit Function
            End If

            If BlnWk_EndControl = True Then
                If BlnWk_CheckFolder = True Then
                    'サブフォルダーの処理
                    If ClsVal_FileGetInfo.Bln_SubFolder = True Then
                        Try
                            ' If GetDirectories throws, the surrounding catch ends the descent for
                            ' this folder only, and the result is still True.
                            For Each ObjWk_P As DirectoryInfo In ObjWk_this.GetDirectories
                                Try
                                    ' Depth-first recursion sharing the class counters; a False
                                    ' from any child stops the remaining siblings at every level
                                    ' up to the caller.
                                    If Not GetFileFolderCountSub(ClsVal_FileGetInfo, ObjWk_P.FullName) Then Exit Function
                                Catch ObjTrdWk_Err As Exception
                                    'ログを取る
                                End Try
                            Next
                        Catch ObjTrdWk_Err As Exception
                            'ログを取る
                        End Try
                    End If
                End If
            End If
            'ローカルの再起処理終了
            BlnWk_Result = True
        Catch ObjWk_Err As Exception
            'ログを撮る
            BlnWk_Result = True
        End Try
        ' True means the walk was not stopped; it does not mean every folder could be read.
        Return BlnWk_Result
    End Function
    '--------------------------------------------------------------------------------
    '   機能：ファイル、フォルダー数を取得完了の内部ルーチン(再起処理)
    '   引数：ar = 結果
    '--------------------------------------------------------------------------------
    Private Sub GetFileFolderCountSubCallBack(ByVal Ar As IAsyncResult)
        ' Completion callback for an asynchronous count; it runs on the thread that finished the
        ' delegate.
        Try
            'デリゲートを解放し、その間に完了したメソッドで返された値を取得する
            Try
                ' AsyncState must be the GetFileListAll delegate that began the run. EndInvoke
                ' completes that call, and its exceptions are swallowed so that the end event is
                ' still raised.
                DirectCast(Ar.AsyncState, GetFileListAll).EndInvoke(Ar)
            Catch ObjWk_Err As Exception
                'ログを撮る
            End Try

            ' Carries the final totals accumulated by the recursive walk.
            Dim EventValWk As New CYRIBEXFileFolderCountEventArgs(IntCls_GetFileFolderCount_FileCount, IntCls_GetFileFolderCount_FolderCount)
            RaiseEvent Event_GetFileFolderCountEnd(Nothing, EventValWk)
            EventValWk = Nothing
            ' Handlers are detached only after the end event has been delivered, so subscribers
            ' still receive the final totals.
            Me.RemoveHandler_Event_GetFileFolderCountOneAdd()
            Me.RemoveHandler_Event_GetFileFolderCountOneFolderEnd()
            Me.RemoveHandler_Event_GetFileFolderCountEnd()
        Catch ObjWk_Err As Exception
            'ログを取る
        Finally
            ' In Finally, so the run flag returns to NotRunning even if raising the event or
            ' detaching handlers throws.
            IntCls_GetFileFolderCountRun = CYRIBEX_File_Run_Style.NotRunning
        End Try
    End Sub
#End Region
#Region "〇[副関数]"
#End Region
#End Region
#End Region

    ''' <summary>
    ''' ファイルを削除する
    ''' </summary>
    ''' <param name="StrVal_FileName">[I **] = ファイル名</param>
    ''' <returns>True=成功、False=失敗</returns>
    ''' <remarks>[01]2016/10/31</remarks>
    Public Function DeleteFile(ByVal StrVal_FileName As String) As Boolean
        Dim blnWk_Result As Boolean = False
        Try
            ' The name is normalized by GetRunFileName first, so the same trailing-character rule
            ' applies as in the other helpers.
            Dim objWk_this As New FileInfo(GetRunFileName(StrVal_FileName))
            If objWk_this.Exists = True Then
                '読み取り専用属性があれば解除
                If (objWk_this.Attributes And FileAttributes.ReadOnly) <> 0 Then
                    ' Xor clears only the ReadOnly bit, because it is known to be set here;
                    ' FileInfo.Delete raises an access error on read-only files.
                    objWk_this.Attributes = objWk_this.Attributes Xor FileAttributes.ReadOnly
                End If
                objWk_this.Delete()
            End If
            ' Also True when the file did not exist, so deleting an absent file counts as success.
            blnWk_Result = True
        Catch objWk_Err As Exception
            'ログを取る
        End Try
        Return blnWk_Result
    End Function
    ''' <summary>
    ''' フォルダーを削除する
    ''' </summary>
    ''' <param name="StrVal_FolderPath">[I **] = フォルダーパス名</param>
    ''' <returns>True=成功、False=失敗</returns>
    ''' <remarks>[00]2014/07/04</remarks>
    Public Function RemoveFolder(ByVal StrVal_FolderPath As String) As Boolean
        Dim blnWk_Result As Boolean = False
        Try
            ' Returns False without any action when the path is not a folder.
            If IsFolder(StrVal_FolderPath) = True Then
                Dim StrWk_Path As String = GetRunFolderName(StrVal_FolderPath)
                ' The folder goes to the Recycle Bin and only error dialogs are shown. With
                ' UICancelOption.DoNothing, a user cancel raises no exception, so True is still
                ' returned.
                My.Computer.FileSystem.DeleteDirectory(StrWk_Path, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.DoNothing)
                blnWk_Result = True
            End If
        Catch objWk_Err As Exception
            'ログを取る
        End Try
        Return blnWk_Result
    End Function
    ''' <summary>
    ''' 指定されたパスにあるディレクトリのドライブに残された空き容量を取得する
    ''' </summary>
    ''' <param name="StrVal_Path">[I **] = ドライブに対するパス</param>
    ''' <returns>空き容量(-1=取得失敗)</returns>
    ''' <remarks>[02]2019/07/05</remarks>
    Public Function GetDriveFreeSpace(ByVal StrVal_Path As String) As Long
        ' Convenience overload that drops the total size; -1 still means the value could not be
        ' obtained.
        Dim lngWk_Result As Int64 = -1
        Try
            Dim lngWk_DriveTotalSize As Int64 = 0
            lngWk_Result = GetDriveFreeSpace(StrVal_Path, lngWk_DriveTotalSize)
        Catch objWk_Err As Exception
            'ログを取る
        End Try
        Return lngWk_Result
    End Function
    ''' <summary>
    ''' 指定されたパスにあるディレクトリのドライブに残された空き容量を取得する
    ''' </summary>
    ''' <param name="StrVal_Path">[I **] = ドライブに対するパス</param>
    ''' <param name="LngRef_TotalSize">[RO*] = トータル容量</param>
    ''' <returns>空き容量(-1=取得失敗)</returns>
    ''' <remarks>[02]2019/07/05</remarks>
    Public Function GetDriveFreeSpace(ByVal StrVal_Path As String, ByRef LngRef_TotalSize As Int64) As Long
        ' -1 is the failure value; LngRef_TotalSize is written only when a size is actually read.
        Dim lngWk_Result As Int64 = -1
        Try
            If String.IsNullOrEmpty(StrVal_Path) = False Then
                ' Cls_DriveInfo is created on first use and then receives the format, name and
                ' type of whichever drive is resolved below.
                If Cls_DriveInfo Is Nothing Then
                    Cls_DriveInfo = New CYRIBEXDriveInfo
                End If
                Dim strWk_DrivePath As String = Nothing

                ' Path resolution order: an existing file uses its parent directory, an existing
                ' folder uses itself, and text without a colon is tried as a bare drive letter;
                ' anything else is used as given.
                If IsFile(StrVal_Path) = True Then
                    Dim objWk_this As New FileInfo(GetRunFileName(StrVal_Path))
                    strWk_DrivePath = objWk_this.DirectoryName
                ElseIf IsFolder(StrVal_Path) = True Then
                    strWk_DrivePath = GetRunFolderName(StrVal_Path)
                ElseIf StrVal_Path.IndexOf(Path.VolumeSeparatorChar) = -1 Then
                    'スペシャルオプション
                    Dim blnWk_Flag As Boolean = False
                    For Each objWk_P As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives
                        ' Bare letters are matched case-insensitively against drive roots; for
                        ' example, " d " becomes "D:\" and matches that drive's Name.
                        If objWk_P.Name.ToUpper = StrVal_Path.Trim.ToUpper & Path.VolumeSeparatorChar & Path.DirectorySeparatorChar Then
                            strWk_DrivePath = objWk_P.Name
                            blnWk_Flag = True
                            Exit For
                        End If
                    Next
                    If blnWk_Flag = False Then
                        ' When no drive letter matches, the text is kept as is, so a UNC path
                        ' reaches the network branch below.
                        strWk_DrivePath = StrVal_Path
                    End If
                Else
                    strWk_DrivePath = StrVal_Path
                End If
                Dim IntWk_Pos As Integer = strWk_DrivePath.IndexOf(Path.VolumeSeparatorChar)
                If IntWk_Pos <> -1 Then
                    ' Only the letter before the colon is kept; for example, "C:\Data\a.txt"
                    ' becomes "C", which DriveInfo accepts.
                    strWk_DrivePath = strWk_DrivePath.Substring(0, IntWk_Pos)
                    Dim objWk_DrInfo As New DriveInfo(strWk_DrivePath)
                    ' When the drive is not ready, the result stays -1 and the total size is left
                    ' unchanged.
                    If objWk_DrInfo.IsReady = True Then
                        lngWk_Result = objWk_DrInfo.AvailableFreeSpace
                        LngRef_TotalSize = objWk_DrInfo.TotalSize
                    End If
                    Cls_DriveInfo.DriveFormat = objWk_DrInfo.DriveFormat
                    Cls_DriveInfo.DriveName = objWk_DrInfo.Name
                    Cls_DriveInfo.DriveType = CType(objWk_DrInfo.DriveType, CYRIBEX_DRIVE_TYPE)
                Else
                    'ドライブ文字がないなら、ネットワークパスかどうかを確認する
                    If strWk_DrivePath.StartsWith(Path.DirectorySeparatorChar & Path.DirectorySeparatorChar) = True AndAlso strWk_DrivePath.Length >= 3 Then
                        '先頭２文字がパスの区切り文字なら、存在確認する
                        IntWk_Pos = strWk_DrivePath.IndexOf(Path.DirectorySeparatorChar, 2)
                        If IntWk_Pos <> -1 Then
                            IntWk_Pos = strWk_DrivePath.IndexOf(Path.DirectorySeparatorChar, IntWk_Pos + 1)
                            If IntWk_Pos <> -1 Then
                                strWk_DrivePath = strWk_DrivePath.Substring(0, IntWk_Pos)
                            End If
                        End If
                    End If
                    'パスの区切り文字で終わっていない場合は付け加える
                    If strWk_DrivePath.EndsWith(Path.DirectorySeparatorChar) = False Then
                        ' The trailing separator is added because the COM lookups below expect a
                        ' folder or share root such as "\\srv\pub\".
                        strWk_DrivePath = strWk_DrivePath & Path.DirectorySeparatorChar
                    End If
                    'リモートかな？
                    Dim objWk_RemoteFolder As Object = Nothing
                    Dim objWk_RemoteDrive As Object = Nothing
                    Dim objWk_this As Object = Nothing
                    Try
                        ' Late-bound Scripting.FileSystemObject is used for paths without a drive
                        ' letter. The folder's Drive is tried first, and GetDrive on the same path
                        ' is the fallback when GetFolder throws.
                        objWk_this = CreateObject("Scripting.FileSystemObject")
                        Try
                            objWk_RemoteFolder = objWk_this.GetFolder(strWk_DrivePath)
                            objWk_RemoteDrive = objWk_RemoteFolder.Drive
                        Catch ObjWk_Err As Exception
                            objWk_RemoteDrive = objWk_this.GetDrive(strWk_DrivePath)
                        End Try
                        'ドライブ情報を取得する

                        lngWk_Result = objWk_RemoteDrive.FreeSpace
                        ' FreeSpace, TotalSize, FileSystem, ShareName and DriveType from the COM
                        ' drive fill the same outputs as the DriveInfo branch, with ShareName used
                        ' as the drive name.
                        LngRef_TotalSize = objWk_RemoteDrive.TotalSize
                        Cls_DriveInfo.DriveFormat = objWk_RemoteDrive.FileSystem
                        Cls_DriveInfo.DriveName = objWk_RemoteDrive.ShareName
                        Cls_DriveInfo.DriveType = CType(objWk_RemoteDrive.DriveType, CYRIBEX_DRIVE_TYPE)
                    Catch ObjWk_Err As Exception
                        'ログを取る
                    Finally
                        ' COM objects are released in reverse order of creation, whichever step
                        ' failed, followed by a forced collection to drop the runtime wrappers.
                        If objWk_RemoteDrive Is Nothing = False Then
                            Marshal.ReleaseComObject(objWk_RemoteDrive)
                            objWk_RemoteDrive = Nothing
                        End If
                        If objWk_RemoteFolder Is Nothing = False Then
                            Marshal.ReleaseComObject(objWk_RemoteFolder)
                            objWk_RemoteFolder = Nothing
                        End If
                        If objWk_this Is Nothing = False Then
                            Marshal.ReleaseComObject(objWk_this)
                            objWk_this = Nothing
                        End If
                        GC.Collect()
                    End Try
                End If
            End If
        Catch objWk_Err As Exception
            'ログを取る
        End Try
        Return lngWk_Result
    End Function
    ''' <summary>
    ''' ファイルを割り当てる
    ''' </summary>
    ''' <param name="StrVal_FileName">[I **] = ファイル名</param>
    ''' <param name="LngVal_FileSize">[I **] = ファイル長</param>
    ''' <returns>True=成功、False=失敗</returns>
    ''' <remarks></remarks>
    Public Function AllocateFile(ByVal StrVal_FileName As String, ByVal LngVal_FileSize As Long) As Boolean
        Dim blnWk_Result As Boolean = False
        ' -1 stays as the length when no stream was opened, so the Finally check treats that case
        ' as a mismatch.
        Dim lngWk_FileSize As Long = -1
        Dim blnWk_SizeControl As Boolean = False
        Try
            Dim StrWk_FileName As String = GetRunFileName(StrVal_FileName)
            Dim objWk_this As New FileInfo(StrWk_FileName)
            Dim lngWk_DriveFreeSpace As Long

            'ファイル、フォルダは存在しない
            If objWk_this.Exists = False AndAlso IsFolder(StrVal_FileName) = False Then
                ' Allocation happens only when nothing, neither a file nor a folder, already
                ' exists at that name; otherwise the result is False and nothing is touched.
                lngWk_DriveFreeSpace = GetDriveFreeSpace(objWk_this.DirectoryName)
                ' Proceeds when the free space is unknown (-1) or sufficient; for example, with 10
                ' MB free, a 20 MB request returns False before any file is created.
                If lngWk_DriveFreeSpace = -1 OrElse lngWk_DriveFreeSpace >= LngVal_FileSize Then

                    ' From this point on, Finally owns cleanup: any failure or size mismatch
                    ' deletes what was created.
                    blnWk_SizeControl = True
                    ' Creates the missing parent folders, because the FileStream below cannot
                    ' create them.
                    objWk_this.Directory.Create()
                    ' FileShare.None keeps other openers out while the length is being set.
                    Using objWk_FStrm As New FileStream(objWk_this.FullName, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
                        ' SetLength extends the new empty file to the requested size; reading the
                        ' length back confirms what the file system actually applied.
                        objWk_FStrm.SetLength(LngVal_FileSize)
                        lngWk_FileSize = objWk_FStrm.Length
                        objWk_FStrm.Close()
                    End Using
                    blnWk_Result = True
                End If
            End If
        Catch objWk_Err As Exception
            'ログを撮る
        Finally
            If blnWk_SizeControl = True Then
                ' When the length differs or an exception occurred, the partial file is removed
                ' through DeleteFile and the result is forced to False.
                If lngWk_FileSize <> LngVal_FileSize OrElse blnWk_Result = False Then
                    DeleteFile(StrVal_FileName)
                    blnWk_Result = False
                End If
            End If
        End Try
        Return blnWk_Result
    End Function
    ''' <summary>
    ''' フォルダーを作成する
    ''' </summary>
    ''' <param name="StrVal_FolderPath">[I **] = フォルダーパス名</param>
    ''' <returns>True=成功、False=失敗</returns>
    ''' <remarks>[03]2016/11/29</remarks>
    Public Function CreateFolder(ByVal StrVal_FolderPath As String) As Boolean
        Dim blnWk_Result As Boolean = False
        ' Retry counter: it grows by 5 per failure and the loop ends once it exceeds 5. Three
        ' failed attempts (0, then 5, then 10) give up after two 10 ms sleeps.
        Dim intWk_MillSec As Integer = 0
        Try
            Dim StrWk_Path As String = GetRunFolderName(StrVal_FolderPath)
            Dim blnWk_Control As Boolean = False
            'セキュリティーソフトウォッチを避けるためのスリープ処理
            If String.IsNullOrEmpty(StrWk_Path) = False Then
                Do
                    Try
                        ' CreateDirectory also creates missing parents and does not fail when the
                        ' folder already exists, so an existing folder gives True.
                        System.IO.Directory.CreateDirectory(StrWk_Path)
                        blnWk_Control = True
                    Catch objWk_Err As Exception
                        If intWk_MillSec > 5 Then
                            Exit Do
                        End If
                        intWk_MillSec += 5
                        Thread.Sleep(10)
                    End Try
                Loop Until blnWk_Control = True
            End If

            ' An empty or null path after normalization skips the loop and returns False.
            blnWk_Result = blnWk_Control
        Catch objWk_Err As Exception
            'ログを撮る
        End Try
        Return blnWk_Result
    End Function
    ''' <summary>
    ''' ファイルパスからフォルダーを作成する
    ''' </summary>
    ''' <param name="StrVal_FilePath">[I **] = ファイル名</param>
    ''' <returns>True=成功、False=失敗</returns>
    ''' <remarks>[01]2016/11/30</remarks>
    Public Function CreateFolderToFilePath(ByVal StrVal_FilePath As String) As Boolean
        Dim blnWk_Result As Boolean = False
        Try
            Dim StrWk_Path As String = StrVal_FilePath
            ' The text before the last separator is taken as the folder: "C:\a\b\f.txt" gives
            ' "C:\a\b". A name without a separator is passed whole and becomes a folder name.
            Dim IntWk_Pos As Integer = StrWk_Path.LastIndexOf(Path.DirectorySeparatorChar)
            If IntWk_Pos <> -1 Then
                StrWk_Path = StrWk_Path.Substring(0, IntWk_Pos)
            End If
            ' Normalization and retries are left to CreateFolder.
            blnWk_Result = CreateFolder(StrWk_Path)
        Catch objWk_Err As Exception
            'ログを撮る
        End Try
        Return blnWk_Result
    End Function
    ''' <summary>
    ''' iniファイルからパラメータを取得する（複数行対応）
    ''' </summary>
    ''' <param name="StrRef_FileName">[I **] = ファイル名</param>
    ''' <param name="StrRef_AppName">[I **] = アプリケーション名</param>
    ''' <param name="StrRef_KeyName">[I **] = キー名</param>
    ''' <param name="StrRef_RetName">[RO*] = 見つかった場合はその値</param>
    ''' <returns>True=見つかった、False=見つからない</returns>
    ''' <remarks>
    ''' [00]2017/01/18 
    ''' </remarks>
    Public Function GetProfileStr(ByRef StrRef_FileName As String, ByRef StrRef_AppName As String, ByRef StrRef_KeyName As String, ByRef StrRef_RetName As String) As Boolean
        GetProfileStr = False
        Dim DWDefaultLength As UInt32
        Dim strWk_Buf As String = Nothing
        Try
            Dim StrC As String
            Dim StrD As String
            Dim StrE As String
            StrD = StrRef_AppName
            StrC = StrRef_KeyName
            StrE = StrRef_FileName
            '書き込み最大値を定める（32767文字は超えない）
            DWDefaultLength = Convert.ToUInt32(32767)
            '領域を設ける(64?????)
            strWk_Buf = Space(32767)
            ' Chr(0) serves as the default value because a real entry cannot contain it; seeing it
            ' back in the buffer signals a missing key or file.
            Dim strWk_DefaultValue As String = Chr(0)
            GetPrivateProfileString(StrD, StrC, strWk_DefaultValue, strWk_Buf, DWDefaultLength, StrE)
            ' Trailing padding is removed before comparing with the sentinel, so the space-filled
            ' remainder of the buffer does not hide a match.
            If RTrim(strWk_Buf) = strWk_DefaultValue Then
                'Strで設定された値がない、もしくはIniファイルが存在しない
                strWk_Buf = ""
            Else
                GetProfileStr = True
            End If
        Catch objWk_Err As Exception
            'ログを撮る
        End Try
        ' The output is always assigned: an empty string when nothing was found, otherwise the
        ' value with trailing spaces removed, including spaces that belong to the value itself.
        StrRef_RetName = RTrim(strWk_Buf)
    End Function
    ''' <summary>
    ''' iniファイルへパラメータをセットする（複数行対応）
    ''' </summary>
    ''' <param name="StrRef_FileName">[RO*] = ファイル名</param>
    ''' <param name="StrRef_AppName">[RO*] = アプリケーション名</param>
    ''' <param name="StrRef_KeyName">[RW*] = キー名</param>
    ''' <param name="StrRef_EntryName">[I **] = 設定値</param>
    ''' <returns>True=成功、False=失敗</returns>
    ''' <remarks>
    ''' [00]2017/01/18 
    ''' </remarks>
    Public Function SetPrivateProfile(ByRef StrRef_FileName As String, ByRef StrRef_AppName As String, ByRef StrRef_KeyName As String, ByRef StrRef_EntryName As String) As Boolean
        Dim INiSize As UInt32
        Dim Dw1 As UInt32
        Dim Dw2 As UInt32
        Dim strWk_Buf As String
        Dim blnWk_Result As Boolean = False
        Try
            '書き込み最大値を定める（32767文字は超えない）
            INiSize = Convert.ToUInt32(32767)
            '領域を設ける(64?????)
            strWk_Buf = Space(32767)

            ' A blank or whitespace-only key writes nothing and returns False.
            If "" <> Trim(StrRef_KeyName) Then
                ' A zero return means the section is empty or absent; it is then created empty
                ' first, and if that write fails the method stops and returns False.
                Dw1 = GetPrivateProfileSection(StrRef_AppName, strWk_Buf, INiSize, StrRef_FileName)
                If Convert.ToInt32(Dw1) = 0 Then
                    Dw2 = WritePrivateProfileSection(StrRef_AppName, "", StrRef_FileName)
                    If Convert.ToInt32(Dw2) = 0 Then
                        Exit Try
                    End If
                End If
                ' WritePrivateProfileString returns nonzero on success, which alone decides the
                ' result.
                Dw1 = WritePrivateProfileString(StrRef_AppName, StrRef_KeyName, StrRef_EntryName, StrRef_FileName)
                If Convert.ToInt32(Dw1) <> 0 Then blnWk_Result = True
            End If
        Catch objWk_Err As Exception
            'ログを撮る
        End Try
        Return blnWk_Result
    End Function
    '********************************************************************************
    '   リージョン定義
    '********************************************************************************
#Region "【ファイル比較】"
    '--------------------------------------------------------------------------------
    '   機能：2つのファイルメモリ直接比較
    '   引数：StrVal_FileName1 = ファイルPATH
    '         StrVal_FileName2 = ファイルPATH
    '   戻値：True=２つは完全に一致する
    '--------------------------------------------------------------------------------
#Region "[イベント定義]"
#End Region
    Public Function IsEqualFile(ByVal StrVal_FileName1 As String, ByVal StrVal_FileName2 As String) As Boolean
        ' Compares the files without a progress handler attached.
        Return IsEqualFile(StrVal_FileName1, StrVal_FileName2, Nothing)
    End Function
    Public Function IsEqualFile(ByVal StrVal_FileName1 As String, ByVal StrVal_FileName2 As String, ByVal EventVal_EqualFile As FileComparerEventHandler) As Boolean
        Dim blnWk_Result As Boolean = False
        Dim blnWk_EventControl As Boolean = False
        Try
            ' Both paths must be existing files; otherwise the result is False.
            If IsFile(StrVal_FileName1) = True AndAlso IsFile(StrVal_FileName2) = True Then
                Dim lngWk_Size1 As Long = GetFileSize(StrVal_FileName1)
                Dim lngWk_Size2 As Long = GetFileSize(StrVal_FileName2)
                'ファイルサイズが同じならさらにチェック
                If lngWk_Size1 = lngWk_Size2 Then
                    'ファイルサイズがゼロなら比較するまでもなく同じ
                    If lngWk_Size1 = 0 Then
                        ' Two empty files are equal without being opened.
                        blnWk_Result = True
                    Else
                        Dim intWk_ReadUnit As Integer = 65536 'デフォルトは64KB読み込み
                        '読み込み容量サイズを決定する
                        Select Case lngWk_Size1
                            Case Is > 2097152 '2MB
                                intWk_ReadUnit = 2097152
                            Case Is > 1048576 '1MB
                                intWk_ReadUnit = 1048576
                            Case Is > 524288 '512KB
                                intWk_ReadUnit = 524288
                            Case Is > 262144 '256KB
                                intWk_ReadUnit = 262144
                            Case Is > 131072 '128KB
                                intWk_ReadUnit = 131072
                            Case Is <= 65536 '64KB以下はファイルサイズに合わせる
                                intWk_ReadUnit = lngWk_Size1
                        End Select
                        Dim objWk_FStream1 As FileStream = Nothing
                        Dim objWk_FStream2 As FileStream = Nothing
                        Try
                            Try
                                If EventVal_EqualFile Is Nothing Then
                                Else
                                    ' The caller's handler is attached only for this call;
                                    ' blnWk_EventControl makes the outer Finally detach it again.
                                    AddHandler Event_FileComparerOneCheck, EventVal_EqualFile
                                    blnWk_EventControl = True
                                End If
                                '２つのファイルを読み込み専用で開く
                                objWk_FStream1 = New FileStream(StrVal_FileName1, FileMode.Open, FileAccess.Read, FileShare.Read)
                                objWk_FStream2 = New FileStream(StrVal_FileName2, FileMode.Open, FileAccess.Read, FileShare.Read)
                                Dim bytArrWk_ReadData1 As Byte() = Nothing
                                Dim bytArrWk_ReadData2 As Byte() = Nothing
                                Dim IntWk_ReadSize As Integer
                                Dim LngWk_ReadByte1 As Long
                                Dim LngWk_ReadByte2 As Long
                                Dim EventValWk1 As CYRIBEXFileComparerEventArgs
                                Do
                                    'すべてのファイルを読み込んだなら抜ける
                                    If lngWk_Size1 = 0 Then
                                        ' Remaining size reaching zero means every chunk matched;
                                        ' this is the only place the result becomes True in the
                                        ' loop.
                                        blnWk_Result = True
                                        Exit Do
                                    End If
                                    'マイナス値になった場合は読み込まない
                                    If lngWk_Size1 < 0 Then
                                        Exit Do
                                    End If
                                    '読み込むサイズを計算
                                    IntWk_ReadSize = intWk_ReadUnit
                                    ' The last chunk shrinks to the bytes left; for example, a 100
                                    ' KB file with 64 KB chunks reads 65,536 bytes and then 36,864
                                    ' bytes.
                                    If lngWk_Size1 < IntWk_ReadSize Then
                                        IntWk_ReadSize = lngWk_Size1
                                    End If
                                    'サイズ確保
                                    ReDim bytArrWk_ReadData1(IntWk_ReadSize - 1)
                                    'ファイル１からデータを読み込む
                                    LngWk_ReadByte1 = objWk_FStream1.Read(bytArrWk_ReadData1, 0, bytArrWk_ReadData1.Length)
                                    'サイズ再確保
                                    ReDim bytArrWk_ReadData2(IntWk_ReadSize - 1)
                                    'ファイル２からデータを読み込む
                                    LngWk_ReadByte2 = objWk_FStream2.Read(bytArrWk_ReadData2, 0, bytArrWk_ReadData2.Length)
                                    '読み込んだサイズが異なるなら
                                    If LngWk_ReadByte1 <> LngWk_ReadByte2 Then
                                        ' Different read counts end the loop with the result still
                                        ' False.
                                        Exit Do
                                    End If
                                    'なぜかは勉強不足で不明MS公式にもない
                                    '異なる符号付のサイズでもっていればマッチングでエラー
                                    Dim IntWk_ReadByte As Integer = CInt(LngWk_ReadByte1)
                                    'データを比較する
                                    Dim lngWk_Result As Integer
                                    ' memcmp returns zero when both buffers hold the same bytes
                                    ' over the full chunk length.
                                    lngWk_Result = memcmp(bytArrWk_ReadData1, bytArrWk_ReadData2, New UIntPtr(CType(bytArrWk_ReadData1.Length, UInteger)))
                                    'データが異なる
                                    If lngWk_Result <> 0 Then
                                        Exit Do
                                    End If
                                    '読み込んだバイト数の分だけ少なくする
                                    lngWk_Size1 = lngWk_Size1 - LngWk_ReadByte1
                                    'イベント定義(もしくは、処理をキャンセル)
                                    EventValWk1 = New CYRIBEXFileComparerEventArgs(StrVal_FileName1, StrVal_FileName2, Me)
                                    ' Raised once per matching chunk with this instance as sender;
                                    ' setting CheckStop ends the loop with a False result.
                                    RaiseEvent Event_FileComparerOneCheck(Me, EventValWk1)
                                    '呼び出し側でキャンセルされたら、ファイルは完全一致しない(読み込み終了時を除く)
                                Loop Until EventValWk1.CheckStop = True AndAlso lngWk_Size1 <> 0
                                'ファイルを閉じる
                                objWk_FStream1.Close()
                                objWk_FStream2.Close()
                            Catch objWk_Err As Exception
                                'ログを取る
                            End Try
                        Finally
                            ' In Finally, so both streams are disposed even when opening the
                            ' second file or reading throws.
                            If objWk_FStream1 Is Nothing Then
                            Else
                                objWk_FStream1.Dispose()
                                objWk_FStream1 = Nothing
                            End If
                            If objWk_FStream2 Is Nothing Then
                            Else
                                objWk_FStream2.Dispose()
                                objWk_FStream2 = Nothing
                            End If
                        End Try
                    End If
                End If
            End If
        Catch objWk_Err As Exception
            'ログを撮る
        Finally
            ' Detaches the handler attached by this call only, whether the comparison succeeded or
            ' failed.
            If blnWk_EventControl = True Then
                RemoveHandler Event_FileComparerOneCheck, EventVal_EqualFile
            End If
        End Try
        Return blnWk_Result
    End Function
#End Region

#Region "〇[副関数]"
    Private Function GetRunFolderName(ByVal StrVal_FolderName As String) As String
        GetRunFolderName = StrVal_FolderName
        Try
            '末尾が0x3000(スペース２つ分)ならファイル名を変換する
            If GetRunFolderName.EndsWith("　") = True Then
                GetRunFolderName = GetRunFolderName & Path.DirectorySeparatorChar
            End If
        Catch ObjWk_Err As Exception
            'ログを撮る
        End Try
    End Function
    Private Function GetRunFileName(ByVal StrVal_FileName As String) As String
        GetRunFileName = StrVal_FileName
        Try
            'ファイル以外か、ファイル名は空値
            If String.IsNullOrEmpty(StrVal_FileName) = False Then
                '末尾が0x3000(スペース２つ分)ならファイル名を変換する
                If GetRunFileName.EndsWith("　") = True Then GetRunFileName = GetRunFileName & "."
            End If
        Catch ObjWk_Err As Exception
            'ログを撮る
        End Try
    End Function
#End Region
End Class
