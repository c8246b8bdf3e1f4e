' Holds the state for comparing two folder trees, with every per-side array sized to two slots:
' index 0 for the source root and index 1 for the destination root. Each side has its own
' CYRIBEXFile lister, and the listing callbacks get that side's index as their sender. While
' listing runs, the callbacks count found files into per-side counters and labels, moving label
' updates onto the form's thread with Invoke, and set SearchStop once CompStop is raised. When a
' side finishes, its list is cloned into Cls_FileList and that side's start flag is cleared. A
' separate sorter runs asynchronously, and its completion callback sets BlnCls_FileListSortEnd.
' Dispose stops any running listers before it releases the rest of the state.
Imports System.IO
Imports System.Text
Imports LANMETRO.Cls_Main

Partial Public Class Cls_Main

    ''' <summary>
    ''' File比較処理クラス
    ''' </summary>
    Partial Public Class Main_Comp
        Implements IDisposable


        '***************************************************
        ' ファイルリスト取得クラス(比較元、比較先の２つ)
        '***************************************************
        Private Cls_File() As CYRIBEXFile
        '***************************************************
        ' 比較ルートフォルダー名
        '***************************************************
        Private StrCls_CompRootFolder() As String = Nothing
        ''' <summary>
        ''' Per-side flag; GetFileListEnd_Callback sets a side back to False when that side's list
        ''' has been stored, so a False value after a start means the list is available.
        ''' </summary>
        Private BlnCls_CompStartFlag() As Boolean = Nothing

        '***************************************************
        ' 比較元,比較先のファイルリストバッファー
        '***************************************************
        Private Cls_FileList() As ArrayList
        '***************************************************
        ' ファイルリストをソートするクラス
        '***************************************************
        Private Cls_FileListSort As Main_Comp_FileListSort_FileInfo = Nothing
        ''' <summary>
        ''' Set to True in the Finally of FileSortEndSubCallBack, so it turns True whether the
        ''' asynchronous sort ended normally, was stopped or threw.
        ''' </summary>
        Private BlnCls_FileListSortEnd As Boolean = False


        '***************************************************
        ' [Cls_File]のイベントアドレバッファー
        '***************************************************
        Private IntCls_EventVal_GetFileListOneAdd() As CYRIBEXFile.FileListEventHandler = Nothing
        ''' <summary>
        ''' Per-side handler slots in the same two-slot layout as IntCls_EventVal_GetFileListOneAdd;
        ''' the constructor starts them as Nothing and Dispose clears each slot and then the array.
        ''' </summary>
        Private IntCls_EventVal_GetFileListOneFolderEnd() As CYRIBEXFile.FileListEventHandler = Nothing
        Private IntCls_EventVal_GetFileListEnd() As CYRIBEXFile.FileListEventHandler = Nothing


        '***************************************************
        ' コピーするテキストファイルの拡張子
        '***************************************************
        Private StrCls_TextExtension As String = Nothing
        '***************************************************
        ' Copy先フォルダー
        '***************************************************
        Private StrCls_EqualCopyFolder0 As String = Nothing
        Private StrCls_EqualCopyFolder1 As String = Nothing
        Private StrCls_EqualCopyFolder2 As String = Nothing

        '***************************************************
        ' 同じファイルをコピーするクラス
        '***************************************************
        Private Cls_FileCopy As CYRIBEXFile.CYRIBEXCopyFile = Nothing
        ''' <summary>
        ''' Cleared by EventVal_CopyFileEndCallback when the copy object raises its end event, so a
        ''' True value means a copy is still in progress.
        ''' </summary>
        Private BlnCls_FileCopyFlag As Boolean = False
        '***************************************************
        ' コピーが終了した時に発生するイベント
        '***************************************************
        Private IntCls_Event_CopyFileEnd As CYRIBEXFile.CYRIBEXCopyFile.FileCopyEventHandler = Nothing


        '***************************************************
        ' カウンターラベルクラス
        '***************************************************
        Private Cls_LabelCounterName() As Label = Nothing

        '***************************************************
        ' Compプロパティーを使用しているフォーム
        '***************************************************

        '***************************************************
        ' ログファイルに出力する
        '***************************************************
        Private BlnCls_LogFile As Boolean = False
        ''' <summary>
        ''' Target of Write_LogFile; it stays Nothing until it is assigned, and Dispose_LogStream
        ''' closes it and sets it back to Nothing.
        ''' </summary>
        Private Cls_LogStream As StreamWriter = Nothing
        Private StrCls_LogStreamNewLine As String = Nothing
        Private Cls_LogStreamEncoding As Encoding = Nothing

        '***************************************************
        ' 処理を中止する
        '***************************************************
        Private BlnCls_StopFlag As Boolean = False
        '***************************************************
        ' エラーが発生した時に処理を停止する
        '***************************************************
        Private BlnCls_ErrStopFlag As Boolean = False

        '***************************************************
        ' 比較処理開始時刻
        '***************************************************
        Private DateCls_StartTime As Date = Nothing
        Private DateCls_EndTime As Date = Nothing

        '***************************************************
        ' 罫線データー
        '***************************************************
        Private StrCls_LogLinePause As String = "---------------------------------------------------------------------------------"


        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            ' Exceptions here are swallowed, so a failure leaves whichever arrays were already
            ' sized and the rest as Nothing.
            Try

                ' ReDim with upper bound 1 gives two elements, so the indexed properties accept
                ' only 0 or 1, and any other index throws IndexOutOfRangeException.
                ReDim Cls_File(1)
                ReDim StrCls_CompRootFolder(1)
                ReDim IntCls_EventVal_GetFileListOneAdd(1)
                ReDim IntCls_EventVal_GetFileListOneFolderEnd(1)
                ReDim IntCls_EventVal_GetFileListEnd(1)
                ReDim BlnCls_CompStartFlag(1)
                ' Counter labels and counters are sized here too, because
                ' GetFileListOneAdd_Callback indexes them directly by the side number.
                ReDim Cls_LabelCounter(1)
                ReDim Cls_LabelCounterName(1)
                ReDim IntCls_LabelCounter(1)

                ' Each side gets its own lister instance, so the source and destination trees can
                ' be listed independently.
                For I As Integer = 0 To 1
                    Cls_File(I) = New CYRIBEXFile
                    IntCls_EventVal_GetFileListOneAdd(I) = Nothing
                    IntCls_EventVal_GetFileListOneFolderEnd(I) = Nothing
                    IntCls_EventVal_GetFileListEnd(I) = Nothing
                    BlnCls_CompStartFlag(I) = False
                Next I

            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' デストラクタ
        ''' </summary>
        Public Overridable Sub Dispose() _
            Implements IDisposable.Dispose
            ' Any exception stops the remaining releases without being reported, so an early throw
            ' leaves later fields set.
            Try

                For I As Integer = 0 To 1
                    If Cls_File(I) IsNot Nothing Then
                        ' Keeps setting the stop request until the lister no longer reports
                        ' Running; this blocks the calling thread, and disposing only afterwards
                        ' means a lister is never disposed while it is still listing.
                        Do While Cls_File(I).IsGetFileRunning = CYRIBEXFile.CYRIBEX_File_Run_Style.Running
                            Cls_File(I).StopGetFileList = True
                        Loop
                        Cls_File(I).Dispose()
                        Cls_File(I) = Nothing
                    End If
                Next I

                '//==========================================================
                '// ファイルリストバッファークリア処理
                '//==========================================================
                If Cls_FileList IsNot Nothing Then

                    ' Each stored per-side list is emptied before the reference is dropped.
                    For I As Integer = 0 To Cls_FileList.Length - 1

                        If Cls_FileList(I) IsNot Nothing Then
                            Cls_FileList(I).Clear()
                            Cls_FileList(I) = Nothing
                        End If

                    Next I

                    Cls_FileList = Nothing
                End If

                If IntCls_EventVal_GetFileListOneAdd IsNot Nothing Then

                    For I As Integer = 0 To IntCls_EventVal_GetFileListOneAdd.Length - 1
                        If IntCls_EventVal_GetFileListOneAdd(I) IsNot Nothing Then
                            IntCls_EventVal_GetFileListOneAdd(I) = Nothing
                        End If
                    Next I

                    IntCls_EventVal_GetFileListOneAdd = Nothing
                End If

                If IntCls_EventVal_GetFileListOneFolderEnd IsNot Nothing Then

                    For I As Integer = 0 To IntCls_EventVal_GetFileListOneFolderEnd.Length - 1
                        If IntCls_EventVal_GetFileListOneFolderEnd(I) IsNot Nothing Then
                            IntCls_EventVal_GetFileListOneFolderEnd(I) = Nothing
                        End If
                    Next I

                    IntCls_EventVal_GetFileListOneFolderEnd = Nothing
                End If


                If IntCls_EventVal_GetFileListEnd IsNot Nothing Then

                    For I As Integer = 0 To IntCls_EventVal_GetFileListEnd.Length - 1
                        If IntCls_EventVal_GetFileListEnd(I) IsNot Nothing Then
                            IntCls_EventVal_GetFileListEnd(I) = Nothing
                        End If
                    Next I

                    IntCls_EventVal_GetFileListEnd = Nothing
                End If

                ' The copy object and the sorter are disposed; labels and the form only have their
                ' references dropped, so the owning form keeps and disposes those controls.
                If Cls_FileCopy IsNot Nothing Then
                    Cls_FileCopy.Dispose()
                    Cls_FileCopy = Nothing
                End If

                If IntCls_Event_CopyFileEnd IsNot Nothing Then
                    IntCls_Event_CopyFileEnd = Nothing
                End If

                If Cls_LabelCounter IsNot Nothing Then
                    For I As Integer = 0 To Cls_LabelCounter.Length - 1
                        Cls_LabelCounter(I) = Nothing
                    Next I
                    Cls_LabelCounter = Nothing
                End If


                If Cls_LabelCounterName IsNot Nothing Then
                    For I As Integer = 0 To Cls_LabelCounterName.Length - 1
                        Cls_LabelCounterName(I) = Nothing
                    Next I
                    Cls_LabelCounterName = Nothing
                End If

                If Cls_FileListSort IsNot Nothing Then
                    Cls_FileListSort.Dispose()
                    Cls_FileListSort = Nothing
                End If

                If IntCls_LabelCounter IsNot Nothing Then
                    IntCls_LabelCounter = Nothing
                End If

                ' Only the reference is cleared; the form itself is not closed or disposed.
                If Cls_SenderForm IsNot Nothing Then
                    Cls_SenderForm = Nothing
                End If

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' 比較元,比較先のル=トフォルダーを設定するプロパティー
        ''' </summary>
        ''' <param name="IntVal_Index">0:比較元ルートフォルダー,1:比較先ルートフォルダー</param>
        Default Public Property [CompRootFolder](ByVal IntVal_Index As Integer) As String
            Get
                ' This is the default property, so the instance can be indexed directly, as in
                ' comp(0) for the source root and comp(1) for the destination root;
                ' GetClassFolderName reads these values to cut the root off a file's folder.
                Return StrCls_CompRootFolder(IntVal_Index)
            End Get
            Set(ByVal value As String)
                StrCls_CompRootFolder(IntVal_Index) = value
            End Set
        End Property

        ''' <summary>
        ''' 比較結果リストを取得する
        ''' </summary>
        Public ReadOnly Property [CompResultList]() As ArrayList
            Get
                ' Returns the destination side's stored list, which stays Nothing until
                ' GetFileListEnd_Callback has stored the list for index 1.
                Return Cls_FileList(1)
            End Get
        End Property

        ''' <summary>
        ''' 比較元、比較先のファイルリストを取得しているFolder名を設定するカウンターラベル
        ''' </summary>
        ''' <param name="IntVal_Index">０:比較元、１:比較先</param>
        Public Property [CounterLabel](ByVal IntVal_Index As Integer) As Label
            Get
                ' The listing callbacks show the running file count for each side in these labels,
                ' indexed 0 or 1.
                Return Cls_LabelCounter(IntVal_Index)
            End Get
            Set(ByVal value As Label)
                Cls_LabelCounter(IntVal_Index) = value
            End Set
        End Property
        ''' <summary>
        ''' 比較元、比較先のファイルリストを取得しているFolder名を設定するカウンターラベル
        ''' </summary>
        ''' <param name="IntVal_Index">０:比較元、１:比較先</param>
        Public Property [CounterLabelName](ByVal IntVal_Index As Integer) As Label
            Get
                Return Cls_LabelCounterName(IntVal_Index)
            End Get
            Set(ByVal value As Label)
                Cls_LabelCounterName(IntVal_Index) = value
            End Set
        End Property

        ''' <summary>
        ''' このクラスを使用したフォームを取得または設定するプロパティ
        ''' </summary>
        Public Property [SenderForm]() As Form
            Get
                ' Read by GetFileListOneAdd_Callback for WindowState and InvokeRequired; if it is
                ' Nothing the counter still increments, but the label update and DoEvents are
                ' skipped because the thrown exception is caught.
                Return Cls_SenderForm
            End Get
            Set(ByVal value As Form)
                Cls_SenderForm = value
            End Set
        End Property


        ''' <summary>
        ''' 比較処理を停止、または再開する
        ''' </summary>
        Public Property [CompStop]() As Boolean
            Get
                Return BlnCls_StopFlag
            End Get
            Set(ByVal value As Boolean)
                ' Setting True also asks the sorter to stop; setting False only clears the flag
                ' the listing callbacks read and does not resume a sort that was stopped.
                BlnCls_StopFlag = value
                If BlnCls_StopFlag = True Then
                    Try
                        If Cls_FileListSort IsNot Nothing Then
                            Cls_FileListSort.SortStop = True
                        End If
                    Catch ex As Exception
                    End Try
                End If
            End Set
        End Property

        ''' <summary>
        ''' 比較処理を開始する
        ''' </summary>
        Friend Function [CompStart]() As Boolean

            Return False

        End Function

        ''' <summary>
        ''' ソート処理終了後に発生するイベント
        ''' </summary>
        Private Sub FileSortEndSubCallBack(ByVal Ar As System.IAsyncResult)
            ' Used as the AsyncCallback of the sort delegate's BeginInvoke, so it runs on a
            ' thread-pool thread once the sort returns.
            Try
                ' AsyncState must be the CYRIBEX_SORT_FILE_LIST_INFO passed at BeginInvoke, since
                ' it carries the delegate needed for EndInvoke.
                Dim BClsSortFileList_Info As CYRIBEX_SORT_FILE_LIST_INFO = DirectCast(Ar.AsyncState, CYRIBEX_SORT_FILE_LIST_INFO)
                ' EndInvoke must be called on the same delegate instance that started the call, so
                ' that instance is taken from the state object.
                Dim ADelegate_SortFileList As SortFileList_Invoke = BClsSortFileList_Info.Delegate_SortFileList

                '*****************************************************************
                ' 同期処理が終わるまで待機する
                ADelegate_SortFileList.EndInvoke(BClsSortFileList_Info.Cls_FileList, BClsSortFileList_Info.Cls_Label, Ar)
                '*****************************************************************
            Catch ex As Exception
            Finally
                ' Because this is in Finally, a caller polling the flag stops waiting even when
                ' EndInvoke rethrows an exception from the sort.
                BlnCls_FileListSortEnd = True
            End Try
        End Sub

        Private Function CheckFileSize(ByVal ClsVal_FileInfo As FileInfo) As Boolean

            Return True
        End Function

        ''' <summary>
        ''' Fileを比較する
        ''' </summary>
        Private Function [CompFile]() As Boolean

            Return False
        End Function


        ''' <summary>
        ''' FileのClass名を取得する
        ''' </summary>
        ''' <param name="ClsVal_FileInfo">取得元のFlleInfo</param>
        ''' <remarks>Class名が取得できない場合は[Nothing]が戻されます</remarks>
        Private Function GetClassFolderName(ByVal IntVal_Index As Integer, ByVal ClsVal_FileInfo As FileInfo) As String
            ' Stays Nothing when the folder path is shorter than the cut length or when anything
            ' throws.
            Dim StrClassFolderName As String = Nothing
            Try
                Dim IntRootPathLength As Integer = 0
                ' With an empty or null root the cut length stays 0, so the whole DirectoryName is
                ' returned.
                If String.IsNullOrEmpty(StrCls_CompRootFolder(IntVal_Index)) = False Then
                    IntRootPathLength = StrCls_CompRootFolder(IntVal_Index).Length
                    ' Adds one for the separator that follows the root. For example, root
                    ' "C:\Data" (7 chars) gives 8, and a file in "C:\Data\Sub\A" yields "Sub\A";
                    ' root "C:\Data\" is already 8.
                    If StrCls_CompRootFolder(IntVal_Index).EndsWith(Path.DirectorySeparatorChar) = False Then
                        IntRootPathLength = IntRootPathLength + 1
                    End If
                End If
                ' A file lying directly in root "C:\Data" has DirectoryName length 7, which is
                ' less than 8, so it gets Nothing. The cut is made by length only, and the prefix
                ' is not compared with the root text.
                If ClsVal_FileInfo.DirectoryName.Length >= IntRootPathLength Then
                    StrClassFolderName = ClsVal_FileInfo.DirectoryName.Substring(IntRootPathLength)
                End If
            Catch ex As Exception
            End Try
            Return StrClassFolderName
        End Function


        ''' <summary>
        ''' ファイルを処理する
        ''' </summary>
        Private Function CompFileProcessing() As Boolean

            Dim BlnRC As Boolean = False

            Dim ClsNowDate As New CYRIBEXDate

            Return BlnRC

        End Function

        ''' <summary>
        ''' ファイルコピー処理が終了した時に発生するイベントメソッド
        ''' </summary>
        Public Sub EventVal_CopyFileEndCallback(ByVal sender As Object, ByVal e As LANMETRO.CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopyEventArgs)
            ' Clearing the flag tells code waiting on BlnCls_FileCopyFlag that the copy has ended;
            ' the event arguments are not read.
            Try
                BlnCls_FileCopyFlag = False

            Catch ex As Exception
            End Try
        End Sub

        Private Function GetCompFileProcessing_CopyMoveFileName(ByVal ClsVal_Item As CYRIBEXCompListItem) As String
            Dim StrCopyMoveFileName As String = Nothing
            Try

                Select Case ClsVal_Item.SourceOrDestination
                    Case 0
                    Case Else
                End Select

            Catch ex As Exception
            End Try
            Return StrCopyMoveFileName
        End Function

        ''' <summary>
        ''' Log情報をファイルに書き込む
        ''' </summary>
        Private Function SetLogInfo() As Boolean

            Dim BlnRC As Boolean = False

            Dim ClsNowDate As New CYRIBEXDate

            Return BlnRC

        End Function

        ''' <summary>
        ''' Log情報をファイルに書き込む
        ''' </summary>
        Private Function SetLogEndInfo() As Boolean

            Dim BlnRC As Boolean = False

            Dim ClsNowDate As New CYRIBEXDate

            Return BlnRC

        End Function

        ''' <summary>
        ''' ログファイルにログを書き込む
        ''' </summary>
        ''' <param name="StrVal_Data">書き込むデーター</param>
        Private Sub Write_LogFile(ByVal StrVal_Data As String, ByVal StrVal_BeforeSpace As String)
            ' When both arguments are null or empty a bare line break is written. Otherwise the
            ' prefix is concatenated in front of the data, where a Nothing part counts as "", so
            ' ("abc", "  ") writes "  abc". A Nothing stream makes the write throw, and the Catch
            ' drops that line.
            Try

                If String.IsNullOrEmpty(StrVal_Data) = True AndAlso String.IsNullOrEmpty(StrVal_BeforeSpace) = True Then
                    Cls_LogStream.WriteLine()
                    Exit Sub
                End If
                Cls_LogStream.WriteLine(StrVal_BeforeSpace & StrVal_Data)

            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when there is no stream or when Close and Dispose succeed, and False only
        ''' if either throws; because the field is reset to Nothing, a second call does nothing and
        ''' returns True.
        ''' </summary>
        Private Function Dispose_LogStream() As Boolean
            Dispose_LogStream = False

            Try
                If Cls_LogStream IsNot Nothing Then
                    Cls_LogStream.Close()
                    Cls_LogStream.Dispose()
                    Cls_LogStream = Nothing
                End If
                Dispose_LogStream = True

            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' CSV出力の為の情報を設定する
        ''' </summary>
        Private Function SetCsvOutInfo() As Boolean


            Return False

        End Function

        ''' <summary>
        ''' Csv.ファイルを作成する
        ''' </summary>
        Private Function CreateCsvFile() As Boolean

            Dim BlnRC As Boolean = False

            Dim ClsNowDate As New CYRIBEXDate

            Return BlnRC

        End Function

        ''' <summary>
        ''' The lister passes the side index 0 or 1 as sender, so CType unboxes it to choose the
        ''' counter and label.
        ''' </summary>
        Private Sub GetFileListOneAdd_Callback(ByVal sender As Object, ByVal e As LANMETRO.CYRIBEXFile.CYRIBEXFileFolderListEventArgs)
            Try
                If BlnCls_StopFlag = True Then
                    ' Setting SearchStop asks the lister to end this search once CompStop has been
                    ' raised.
                    e.SearchStop = True
                Else
                    IntCls_LabelCounter(CType(sender, Integer)) += 1
                    If Cls_SenderForm.WindowState <> FormWindowState.Minimized Then
                        ' The "#,0" pattern groups thousands with the current culture's separator,
                        ' so 12345 becomes "12,345" on an en-US system.
                        Dim strCounterString As String = Format(IntCls_LabelCounter(CType(sender, Integer)), "#,0")
                        If Cls_SenderForm.InvokeRequired = True Then
                            ' When the event arrives on a worker thread, the label update is
                            ' marshalled to the form's thread and Invoke waits for it to finish.
                            Cls_SenderForm.Invoke(New SetLable_Invoke(AddressOf SetLabelCounter), sender, strCounterString)
                        Else
                            SetLabelCounter(CType(sender, Integer), strCounterString, False)
                        End If
                    End If
                End If


                ' Pumps pending window messages so the form stays responsive when the listing runs
                ' on the UI thread.
                Application.DoEvents()
            Catch ex As Exception
            End Try
        End Sub

        Private Sub GetFileListOneFolderEnd_Callback(ByVal sender As Object, ByVal e As LANMETRO.CYRIBEXFile.CYRIBEXFileFolderListEventArgs)
            Try

                If BlnCls_StopFlag = True Then
                    ' Stops the search at folder boundaries too, so a stop is still noticed in
                    ' folders that add no files.
                    e.SearchStop = True
                End If
                Application.DoEvents()
            Catch ex As Exception
            End Try
        End Sub

        Private Sub GetFileListEnd_Callback(ByVal sender As Object, ByVal e As LANMETRO.CYRIBEXFile.CYRIBEXFileFolderListEventArgs)

            Try
                ' ArrayList.Clone makes a shallow copy, so later changes to the lister's own list
                ' do not alter the stored one, while the items are still shared.
                Cls_FileList(CType(sender, Integer)) = CType(e.List.Clone, ArrayList)
                ' Clearing the flag after the list is stored lets a poller safely read
                ' Cls_FileList for that side once the flag reads False.
                BlnCls_CompStartFlag(CType(sender, Integer)) = False
            Catch ex As Exception
            End Try

        End Sub

    End Class
End Class
