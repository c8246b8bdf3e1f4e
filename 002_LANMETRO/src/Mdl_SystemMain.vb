''' <summary>
''' Holds program-wide state and the routines that load and save the program's XML settings files,
''' find and launch KanriIn.exe, and run a file search. ReadProgramIni and WriteProgramIni handle up
''' to three files in a fixed order: the program file, a shared system-information file in
''' Str_SystemDataFolder, and ClientInfo.CYRIBEX in Str_SystemClientDataFolder. Each file goes
''' through XmlSerializer with the same count-and-sleep retry loop. The later two folders are taken
''' from the object as it stands after the first step, so a freshly read program file decides where
''' they are looked for. SearchFile drives a CYRIBEXFile search and waits while pumping UI messages,
''' and its three callbacks share module flags and leave the final list in Cls_FileList. Exceptions
''' are swallowed throughout, so failures show only as default or unchanged results.
''' </summary>
Module Mdl_SystemMain
    Public ClsPub_PG_AnyClient As New NSDPGName.CYRIBEX_ANY_CLIENT
    'データバージョン（ローカル）
    Public IntPub64_DataVersion_Major = 1
    Public IntPub64_DataVersion_Minor = 1
    Public IntPub64_DataVersion_Build = 0
    Public StrPub_DenpyouReadDataSettingPath As String = Nothing
    ''' <summary>
    ''' File name appended to Str_SystemClientDataFolder by both ReadProgramIni and WriteProgramIni,
    ''' so reading and writing always use the same per-client file.
    ''' </summary>
    Private StrMdl_ClientFileName As String = "ClientInfo.CYRIBEX"
    ''' <summary>
    ''' Executable name that GetKanriPgPathName appends to the folder returned by GetMyPath.
    ''' </summary>
    Private StrMdl_ProgramName_KanriIn As String = "KanriIn.exe"

    Public Function getDataVersion() As String
        ' Joins the three parts with dots; with the initial values 1, 1 and 0 the result is
        ' "1.1.0".
        getDataVersion = IntPub64_DataVersion_Major.ToString & "." &
            IntPub64_DataVersion_Minor.ToString & "." &
            IntPub64_DataVersion_Build.ToString
    End Function
    '内部バックアップコピー処理（古いバックアップ削除処理用）
    Private BlnCls_SearchStartFlag As Boolean = False
    ''' <summary>
    ''' Stop request read by SearchFile and both per-step callbacks; when True, the callbacks set
    ''' e.SearchStop and SearchFile returns False.
    ''' </summary>
    Private BlnCls_StopFlag As Boolean = False
    Private BlnCls_BackUpRestore_Start As Boolean = False
    Private BlnCls_BackUpRestore_StopCheck As Boolean = False
    Private BlnCls_BackUpRestore_Stop As Boolean = False
    ''' <summary>
    ''' Delegates handed to GetFileList. They are held in module fields and reassigned on each
    ''' SearchFile call, so they stay referenced while the search runs.
    ''' </summary>
    Private IntCls_EventVal_GetFileListOneAdd As CYRIBEXFile.FileListEventHandler = Nothing
    Private IntCls_EventVal_GetFileListOneFolderEnd As CYRIBEXFile.FileListEventHandler = Nothing
    Private IntCls_EventVal_GetFileListEnd As CYRIBEXFile.FileListEventHandler = Nothing
    Private Cls_CopyFileList As ArrayList = Nothing
    Private IntCls_Event_CopyFileDataWrite As CYRIBEXFile.CYRIBEXCopyFile.FileCopyEventHandler = Nothing
    Private IntCls_Event_CopyFileEnd As CYRIBEXFile.CYRIBEXCopyFile.FileCopyEventHandler = Nothing
    ''' <summary>
    ''' Display control passed to SetControl_Init when a copy ends; created once and shared by each
    ''' copy-end callback.
    ''' </summary>
    Private Cls_CopyFileDispControl As New CYRIBEXFile.CYRIBEX_Asynchronization_DispControl
    ''' <summary>
    ''' Receives a copy of the final search result from GetFileListEnd_Callback; it keeps the
    ''' previous result until a later search reaches its end callback.
    ''' </summary>
    Private Cls_FileList As ArrayList = Nothing
    '===============================================================================
    'プロシージャ名   ：SearchFile
    '機能             ：フォルダチェック処理
    '返り値           ：ファイルチェック結果　TRUE：異常なし　FALSE：異常あり
    '機能説明         ：なし
    '備考             ：なし
    '===============================================================================
    Private Function SearchFile(ByVal StrVal_Folder As String) As Boolean
        ' Starts as False, so an exception or a failed start returns False; it becomes True only
        ' when the wait loop ends without a stop request.
        Dim BlnRet As Boolean = False
        Try
            Using Cls_CYRIBEXFile As New CYRIBEXFile
                IntCls_EventVal_GetFileListOneAdd = Nothing
                IntCls_EventVal_GetFileListOneAdd =
                    AddressOf GetFileListOneAdd_Callback
                IntCls_EventVal_GetFileListOneFolderEnd = Nothing
                IntCls_EventVal_GetFileListOneFolderEnd =
                    AddressOf GetFileListOneFolderEnd_Callback
                IntCls_EventVal_GetFileListEnd = Nothing
                IntCls_EventVal_GetFileListEnd = AddressOf GetFileListEnd_Callback

                Dim ListFileList As ArrayList = New ArrayList
                ' The search reports its progress through the three callbacks. If it does not
                ' start, the stop request is set and this returns False at once.
                BlnCls_SearchStartFlag = CBool(Cls_CYRIBEXFile.GetFileList(StrVal_Folder, "*.CYRIBEX", True,
                                                IntCls_EventVal_GetFileListOneAdd,
                                                IntCls_EventVal_GetFileListOneFolderEnd,
                                                IntCls_EventVal_GetFileListEnd, False))
                If BlnCls_SearchStartFlag = False Then
                    Cls_CYRIBEXFile.StopGetFileList = True
                    BlnCls_SearchStartFlag = False
                    Exit Try
                End If
                ' Waits for the search without blocking the UI: DoEvents processes pending window
                ' messages on each pass. The loop ends when the search reports it is no longer
                ' running or the start flag is cleared.
                Do
                    Application.DoEvents()
                Loop While (BlnCls_SearchStartFlag = True AndAlso
                            Cls_CYRIBEXFile.IsGetFileRunning)
                ' A stop request makes the method return False; Exit Try from inside the Using
                ' block still disposes the search object.
                If BlnCls_StopFlag = True Then Exit Try
            End Using
            ' The files found are not returned here; they are held in Cls_FileList by the end
            ' callback.
            BlnRet = True
        Catch ex As Exception
        End Try
        Return BlnRet
    End Function
    'フォルダ名、ファイル名のリスト取得の１ファイル単位のコールバック
    Private Sub GetFileListOneAdd_Callback(sender As Object, e As CYRIBEXFile.CYRIBEXFileFolderListEventArgs)
        Try
            ' Checked for every file reported, so a stop request takes effect at the next file
            ' rather than at the end of a folder.
            If BlnCls_StopFlag = True Then
                e.SearchStop = True
            End If
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    '指定フォルダ内のリスト取得終了時のコールバック
    Private Sub GetFileListOneFolderEnd_Callback(sender As Object, e As CYRIBEXFile.CYRIBEXFileFolderListEventArgs)
        Try
            ' The same check at each folder end gives a second point where the search is told to
            ' stop.
            If BlnCls_StopFlag = True Then
                e.SearchStop = True
            End If
            Application.DoEvents()
        Catch ex As Exception
        End Try
    End Sub
    'フォルダ名、ファイル名のリスト取得最終終了時のコールバック
    Private Sub GetFileListEnd_Callback(sender As Object, e As CYRIBEXFile.CYRIBEXFileFolderListEventArgs)
        Try
            ' ArrayList.Clone makes a shallow copy, so Cls_FileList holds its own list of the same
            ' entries, independent of the list in the event arguments.
            Cls_FileList = CType(e.List.Clone, ArrayList)
        Catch Ex As Exception

        End Try
    End Sub
    'ファイルコピーのコールバック
    Private Sub Event_CopyFileDataWrite_CallBack(sender As Object, e As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs)
    End Sub
    'ファイルコピーの終了通知
    Private Sub Event_CopyFileEnd_CallBack(sender As Object, e As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs)
        Try
            ' CallbackObj is cast to the copy object; if it is anything else the cast throws and
            ' the exception is ignored.
            CType(e.CallbackObj, CYRIBEXFile.CYRIBEXCopyFile).SetControl_Init(Cls_CopyFileDispControl)
        Catch Ex As Exception

        End Try
    End Sub
    Private Sub CheckAndSetDefaultClientDataInfo()
    End Sub
    '===============================================================================
    'プロシージャ名   ：ReadProgramIni
    '機能             ：ClientCommonIni.NSDを読み込む処理
    '機能説明         ：なし
    '備考             ：なし
    '===============================================================================
    Public Sub ReadProgramIni(ByVal StrVal_PgInfoFileName As String, ByVal StrVal_SystemInfoFileName As String,
                              ByRef ClsRef_PgInfo As ClsSystemMain.CYRIBEXPgInfo)
        ' Any exception outside the retry loops ends the method silently, leaving ClsRef_PgInfo as
        ' filled so far. Each of the three steps is skipped when its file name or folder is empty.
        Try
            ' A missing or unnamed program file skips this step, leaving the caller's object as
            ' passed in; the later steps then use its existing folder paths.
            If Not String.IsNullOrEmpty(StrVal_PgInfoFileName) AndAlso IO.File.Exists(StrVal_PgInfoFileName) Then
                Dim BlnSetApInfo As Boolean = False
                Dim ClsWork_System As New ClsSystemMain.CYRIBEXPgSystemInfo
                ' Deserializing replaces the whole object, including Cls_SystemInfo. The caller's
                ' existing system information is saved here and put back afterwards, so it takes
                ' precedence over whatever the program file holds.
                If ClsRef_PgInfo.Cls_SystemInfo IsNot Nothing Then
                    ClsWork_System = ClsRef_PgInfo.Cls_SystemInfo
                    BlnSetApInfo = True
                End If

                'リトライ制御変数
                Dim flgRetryFileReadWrite As Boolean = False
                Dim intRetryCount As Integer = 0
                ' Each failed open or deserialize increments the count and retries after a sleep
                ' while the count is below IntPub_FileReadWriteRetryCount. With a count of 5, four
                ' failures are retried and the fifth ends the loop, leaving ClsRef_PgInfo
                ' unchanged.
                Do
                    'リトライ制御初期化
                    flgRetryFileReadWrite = False

                    'ファイル読み込み
                    Dim xs As New Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.CYRIBEXPgInfo))
                    Try
                        Using fs As New System.IO.FileStream(StrVal_PgInfoFileName, IO.FileMode.Open, IO.FileAccess.Read)
                            ' An empty file counts as no data: nothing is read and no retry
                            ' happens.
                            If fs.Length <> 0 Then ClsRef_PgInfo = xs.Deserialize(fs)
                            fs.Close()
                        End Using
                    Catch ex As Exception
                        'ファイルが壊れているか、存在しない
                        'リトライ
                        intRetryCount = intRetryCount + 1
                        If intRetryCount < Mdl_Common.IntPub_FileReadWriteRetryCount Then
                            flgRetryFileReadWrite = True
                            ' Thread.Sleep takes milliseconds, so the retry time is a delay in
                            ' milliseconds.
                            Threading.Thread.Sleep(Mdl_Common.IntPub_FileReadWriteRetryTime)
                        End If
                    End Try
                    xs = Nothing
                Loop While flgRetryFileReadWrite = True
                If BlnSetApInfo = True Then
                    ClsRef_PgInfo.Cls_SystemInfo = ClsWork_System
                End If
            End If
            'システム情報の共有ファイル読み込み
            If Not String.IsNullOrEmpty(ClsRef_PgInfo.Str_SystemDataFolder) AndAlso
                    Not String.IsNullOrEmpty(StrVal_SystemInfoFileName) Then
                ' Builds folder plus separator plus file name, adding the separator only when it
                ' is missing; "D:\Data" and "D:\Data\" both give "D:\Data\Sys.xml" for "Sys.xml".
                Dim Str_FileName As String = ClsRef_PgInfo.Str_SystemDataFolder
                If Str_FileName.EndsWith(IO.Path.DirectorySeparatorChar) = False Then
                    Str_FileName &= System.IO.Path.DirectorySeparatorChar
                End If
                Str_FileName &= StrVal_SystemInfoFileName
                If IO.File.Exists(Str_FileName) = True Then
                    'リトライ制御変数
                    Dim flgRetryFileReadWrite As Boolean = False
                    Dim intRetryCount As Integer = 0
                    ' Same retry rule as for the program file; after repeated failure
                    ' Cls_SystemInfo keeps its previous value.
                    Do
                        'リトライ制御初期化
                        flgRetryFileReadWrite = False

                        'ファイル読み込み
                        Dim xs As New Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.CYRIBEXPgSystemInfo))
                        Try
                            Using fs As New System.IO.FileStream(Str_FileName, IO.FileMode.Open, IO.FileAccess.Read)
                                ' Replaces the whole Cls_SystemInfo object; the client information
                                ' is read afterwards and assigned into this new object.
                                If fs.Length <> 0 Then ClsRef_PgInfo.Cls_SystemInfo = xs.Deserialize(fs)
                                fs.Close()
                            End Using
                        Catch ex As Exception
                            'ファイルが壊れているか、存在しない
                            'リトライ
                            intRetryCount = intRetryCount + 1
                            If intRetryCount < Mdl_Common.IntPub_FileReadWriteRetryCount Then
                                flgRetryFileReadWrite = True
                                Threading.Thread.Sleep(Mdl_Common.IntPub_FileReadWriteRetryTime)
                            End If
                        End Try
                        xs = Nothing
                    Loop While flgRetryFileReadWrite = True
                End If
            End If
            '個別クライアントファイル読み込み
            If Not String.IsNullOrEmpty(ClsRef_PgInfo.Str_SystemClientDataFolder) Then
                Dim Str_FileName As String = ClsRef_PgInfo.Str_SystemClientDataFolder
                If Str_FileName.EndsWith(IO.Path.DirectorySeparatorChar) = False Then
                    Str_FileName &= System.IO.Path.DirectorySeparatorChar
                End If
                Str_FileName &= StrMdl_ClientFileName
                If IO.File.Exists(Str_FileName) = True Then
                    'リトライ制御変数
                    Dim flgRetryFileReadWrite As Boolean = False
                    Dim intRetryCount As Integer = 0
                    Do
                        'リトライ制御初期化
                        flgRetryFileReadWrite = False

                        'ファイル読み込み
                        Dim xs As New Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.CYRIBEXPgSystemCliantInfo))
                        Try
                            Using fs As New System.IO.FileStream(Str_FileName, IO.FileMode.Open, IO.FileAccess.Read)
                                If fs.Length <> 0 Then ClsRef_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = xs.Deserialize(fs)
                                fs.Close()
                            End Using
                        Catch ex As Exception
                            'ファイルが壊れているか、存在しない
                            'リトライ
                            intRetryCount = intRetryCount + 1
                            If intRetryCount < Mdl_Common.IntPub_FileReadWriteRetryCount Then
                                flgRetryFileReadWrite = True
                                Threading.Thread.Sleep(Mdl_Common.IntPub_FileReadWriteRetryTime)
                            End If
                        End Try
                        xs = Nothing
                    Loop While flgRetryFileReadWrite = True
                End If
            End If
            ' The provider is registered here as well, so the lookup below works even if
            ' setCodePagesEncodingProvider was not called first.
            System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
            With ClsRef_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
                ' Turns the stored Int_CsvEncodeing setting into the Encoding kept in
                ' Enc_CsvEncodeing. An unknown value or missing client information throws and is
                ' swallowed, leaving Enc_CsvEncodeing as it was.
                .Enc_CsvEncodeing = System.Text.Encoding.GetEncoding(.Int_CsvEncodeing)
            End With
        Catch ex As Exception
        End Try
    End Sub
    '===============================================================================
    'プロシージャ名   ：WriteProgramIni
    '機能             ：ClientCommonIni.NSDを書込む処理
    '機能説明         ：なし
    '備考             ：なし
    '===============================================================================
    Public Sub WriteProgramIni(ByVal ClsVal_PgInfo As ClsSystemMain.CYRIBEXPgInfo,
                               Optional ByVal StrVal_PgInfoFileName As String = Nothing,
                               Optional ByVal StrVal_SystemInfoFileName As String = Nothing,
                               Optional ByVal BlnVal_ClientOnly As Boolean = False)
        ' Writes up to three files in the same order and locations that ReadProgramIni reads them.
        ' Each write uses FileMode.Create, which overwrites an existing file, and uses the same
        ' count-and-sleep retry as reading.
        Try
            Dim StrWork_FileName As String = StrVal_PgInfoFileName
            If String.IsNullOrEmpty(StrWork_FileName) = True Then
                StrWork_FileName = StrPub_ProgramIniFileName
            End If
            ' Cuts the path at the last separator to get its folder: "C:\App\Pg.xml" gives
            ' "C:\App". A name with no separator gives an empty folder, so no folder is created
            ' and the path is resolved against the current directory.
            Dim StrWork_FolderName As String = StrWork_FileName
            Dim IntWork_Pos As Integer = StrWork_FolderName.LastIndexOf(IO.Path.DirectorySeparatorChar)
            If IntWork_Pos <> -1 Then
                StrWork_FolderName = StrWork_FolderName.Substring(0, IntWork_Pos)
            Else
                StrWork_FolderName = String.Empty
            End If
            ' Creates the folder first so the program-file write does not fail just because the
            ' folder is missing.
            If StrWork_FolderName <> String.Empty AndAlso IO.Directory.Exists(StrWork_FolderName) = False Then
                IO.Directory.CreateDirectory(StrWork_FolderName)
            End If
            Dim xs As Xml.Serialization.XmlSerializer = Nothing

            ' BlnVal_ClientOnly skips only the program file; the system and client files below are
            ' still written when their folders are set.
            If BlnVal_ClientOnly = False Then
                'リトライ制御変数
                Dim flgRetryFileReadWrite As Boolean = False
                Dim intRetryCount As Integer = 0
                Do
                    'リトライ制御初期化
                    flgRetryFileReadWrite = False

                    xs = New Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.CYRIBEXPgInfo))
                    Try
                        Using fs As New System.IO.FileStream(StrWork_FileName,
                                IO.FileMode.Create)
                            xs.Serialize(fs, ClsVal_PgInfo)
                            fs.Close()
                        End Using
                    Catch ex As Exception
                        '対象ファイルが他で使用中など
                        'リトライ
                        intRetryCount = intRetryCount + 1
                        ' A failure after the last retry is dropped silently, and the caller gets
                        ' no sign that the file was not written.
                        If intRetryCount < Mdl_Common.IntPub_FileReadWriteRetryCount Then
                            flgRetryFileReadWrite = True
                            Threading.Thread.Sleep(Mdl_Common.IntPub_FileReadWriteRetryTime)
                        End If
                    End Try
                    xs = Nothing
                Loop While flgRetryFileReadWrite = True
            End If
            '配布データフォルダー
            If Not String.IsNullOrEmpty(ClsVal_PgInfo.Str_SystemDataFolder) AndAlso
                    Not String.IsNullOrEmpty(StrVal_SystemInfoFileName) Then
                ' Written only when a file name is passed. No folder is created here, so a missing
                ' folder makes each attempt throw until the retries run out.
                StrWork_FileName = ClsVal_PgInfo.Str_SystemDataFolder
                If StrWork_FileName.EndsWith(IO.Path.DirectorySeparatorChar) = False Then
                    StrWork_FileName &= System.IO.Path.DirectorySeparatorChar
                End If
                StrWork_FileName &= StrVal_SystemInfoFileName
                'リトライ制御変数
                Dim flgRetryFileReadWrite As Boolean = False
                Dim intRetryCount As Integer = 0
                Do
                    'リトライ制御初期化
                    flgRetryFileReadWrite = False

                    xs = New Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.CYRIBEXPgSystemInfo))
                    Try
                        Using fs As New System.IO.FileStream(StrWork_FileName,
                                IO.FileMode.Create)
                            xs.Serialize(fs, ClsVal_PgInfo.Cls_SystemInfo)
                            fs.Close()
                        End Using
                    Catch ex As Exception
                        '対象ファイルが他で使用中など
                        'リトライ
                        intRetryCount = intRetryCount + 1
                        If intRetryCount < Mdl_Common.IntPub_FileReadWriteRetryCount Then
                            flgRetryFileReadWrite = True
                            Threading.Thread.Sleep(Mdl_Common.IntPub_FileReadWriteRetryTime)
                        End If
                    End Try
                    xs = Nothing
                Loop While flgRetryFileReadWrite = True
            End If
            ' Writes the client information alone to its own file, matching the separate read in
            ' ReadProgramIni. A Nothing Cls_SystemInfo throws inside the retry loop and is retried
            ' like a busy file.
            If Not String.IsNullOrEmpty(ClsVal_PgInfo.Str_SystemClientDataFolder) Then
                StrWork_FileName = ClsVal_PgInfo.Str_SystemClientDataFolder
                If StrWork_FileName.EndsWith(IO.Path.DirectorySeparatorChar) = False Then
                    StrWork_FileName &= System.IO.Path.DirectorySeparatorChar
                End If
                StrWork_FileName &= StrMdl_ClientFileName
                'リトライ制御変数
                Dim flgRetryFileReadWrite As Boolean = False
                Dim intRetryCount As Integer = 0
                Do
                    'リトライ制御初期化
                    flgRetryFileReadWrite = False

                    xs = New Xml.Serialization.XmlSerializer(GetType(ClsSystemMain.CYRIBEXPgSystemCliantInfo))
                    Try
                        Using fs As New System.IO.FileStream(StrWork_FileName,
                            IO.FileMode.Create)
                            xs.Serialize(fs, ClsVal_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo)
                            fs.Close()
                        End Using
                    Catch ex As Exception
                        '対象ファイルが他で使用中など
                        'リトライ
                        intRetryCount = intRetryCount + 1
                        If intRetryCount < Mdl_Common.IntPub_FileReadWriteRetryCount Then
                            flgRetryFileReadWrite = True
                            Threading.Thread.Sleep(Mdl_Common.IntPub_FileReadWriteRetryTime)
                        End If
                    End Try
                    xs = Nothing
                Loop While flgRetryFileReadWrite = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Pg_End_Dispose()

    End Sub
    ''' <summary>
    ''' KanriIn.exeを起動する
    ''' </summary>
    ''' <remarks>コントロールマスター用</remarks>
    Public Sub RunKanriPg()
        ' The message always opens with the notice that the data folder is not set. If
        ' GetKanriPgPathName finds KanriIn.exe, the user is asked whether to start it; otherwise
        ' only an error message is shown.
        Try
            Dim Str_PgFullPath As String = GetKanriPgPathName()
            Dim strErr As String = Nothing
            strErr = "データ用フォルダが設定されていません。" & ControlChars.NewLine
            If Not String.IsNullOrEmpty(Str_PgFullPath) Then
                strErr &= "管理台帳登録で先にデータ用フォルダを登録後に起動してください。" & ControlChars.NewLine
                strErr &= ControlChars.NewLine
                strErr &= "管理台帳登録を起動します。" & ControlChars.NewLine
                strErr &= "よろしいですか？"
                If CYRIBEXMsgBox(strErr, MessageBoxButtons.YesNo, Nothing,
                             MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.Yes Then
                    ' Process.Start can return Nothing when no new process is started, and ?. then
                    ' skips Dispose. Disposing only releases the Process object; the started
                    ' program keeps running.
                    System.Diagnostics.Process.Start(Str_PgFullPath)?.Dispose()
                End If
            Else
                strErr &= "管理台帳登録で先にデータ用フォルダを登録後に起動してください。"
                CYRIBEXMsgBox(strErr, MessageBoxButtons.OK, Nothing,
                            MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' KanriIn.exeのパスを返す
    ''' </summary>
    ''' <returns>プログラムのパス。ない場合はNothing</returns>
    Friend Function GetKanriPgPathName() As String
        ' Stays Nothing when the executable does not exist at the built path.
        Dim StrRet_Path As String = Nothing
        Try
            Using Cls_CYRIBEXFile As New CYRIBEXFile
                StrRet_Path = Cls_CYRIBEXFile.GetMyPath()
                If StrRet_Path.EndsWith(IO.Path.DirectorySeparatorChar) = False Then
                    StrRet_Path &= System.IO.Path.DirectorySeparatorChar
                End If
                StrRet_Path &= StrMdl_ProgramName_KanriIn
                If Cls_CYRIBEXFile.IsFile(StrRet_Path) = False Then
                    StrRet_Path = Nothing
                End If
            End Using
        Catch ex As Exception

        End Try
        Return StrRet_Path
    End Function
    ''' <summary>
    ''' システム情報ファイルがあるかを調べる
    ''' </summary>
    ''' <returns>あり。なし</returns>
    Public Function IsSystemIniFile(ByVal StrVal_Folder As String) As Boolean
        ' False for an empty or Nothing folder, when the file is absent, or on any exception.
        Dim BlnRet As Boolean = False
        Try
            Dim StrFileName As String = StrVal_Folder
            If Not String.IsNullOrEmpty(StrFileName) Then
                If StrFileName.EndsWith(IO.Path.DirectorySeparatorChar) = False Then
                    StrFileName &= System.IO.Path.DirectorySeparatorChar
                End If
                ' StrPub_SystemIniFileName is appended to the folder after a separator is added
                ' when missing.
                StrFileName &= StrPub_SystemIniFileName
                Using Cls_CYRIBEXFile As New CYRIBEXFile
                    BlnRet = Cls_CYRIBEXFile.IsFile(StrFileName)
                End Using
            End If
        Catch ex As Exception

        End Try
        Return BlnRet
    End Function
End Module
