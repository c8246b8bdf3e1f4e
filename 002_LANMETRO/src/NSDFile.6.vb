' Deletes a folder tree through per-item callbacks, counts the lines in text files, and opens text
' files for writing, all in classes nested inside CYRIBEXFile. During a delete, a listing object
' calls DeleteFolder_OneFileCallBack for each file, DeleteFolder_OneAllFolderCallBack for each
' folder, and DeleteFolder_EndCallBack once at the end. Each callback raises its own event, so a
' handler can cancel through DeleteStop, and the stop flag and end style they share carry that
' outcome to the end event. CYRIBEXTextFile writes through a StreamWriter over its own FileStream,
' and it counts lines by scanning raw bytes in fixed-size chunks, carrying a newline split across
' a chunk edge into the next chunk. Most public methods swallow exceptions and return False, 0 or
' the count reached so far.
Partial Public Class CYRIBEXFile
    Implements System.IDisposable

    Partial Public Class CYRIBEXDeleteFolder
        Implements System.IDisposable

#If False Then
        ''' <summary>
        ''' Helper the file callback uses to delete each file.
        ''' </summary>
        Private Cls_File As CYRIBEXFile ' ファイル処理
        ''' <summary>
        ''' Listing object whose collections are released in DeleteFolder_EndCallBack once the walk
        ''' ends.
        ''' </summary>
        Private Cls_FileAndFolder_GetList As CYRIBEXFile ' ファイルとフォルダ一覧取得
        ''' <summary>
        ''' Set when a handler requests a stop; after that, every later callback only sets
        ''' SearchStop and reports UserStop, without deleting anything.
        ''' </summary>
        Private BlnCls_StopDeleteFolder As Boolean ' フォルダ削除中止
        ''' <summary>
        ''' Outcome reported in the end event: UserStop after a cancel, and ErrStop after any
        ''' exception in the folder callback.
        ''' </summary>
        Private IntCls_EndStyle As CYRIBEXDeleteFolder_EndStyle ' 終了スタイル
        ''' <summary>
        ''' When False, the folder equal to StrCls_RootFolder (compared case-insensitively) is kept,
        ''' and only its contents are deleted.
        ''' </summary>
        Private BlnCls_RootDelete As Boolean ' フォルダも削除
        Private StrCls_RootFolder As String ' 一番最初のフォルダ

        ''' <summary>
        ''' These three fields hold the delegate attached through each AddHandler_ method, so the
        ''' matching RemoveHandler_ method detaches that same instance.
        ''' </summary>
        Private IntCls_Instance_Event_DeleteFolderOneFile As DeleteFolderEventHandler
        Private IntCls_Instance_Event_DeleteFolderOneFolder As DeleteFolderEventHandler
        Private IntCls_Instance_Event_DeleteFolderEnd As DeleteFolderEventHandler
#End If

        Public Event Event_DeleteFolderOneFolder As DeleteFolderEventHandler 'イベント
        Public Event Event_DeleteFolderEnd As DeleteFolderEventHandler 'イベント

        ''' <summary>
        ''' Attaches Ev to the per-file event and remembers it; a Nothing Ev is ignored. A second
        ''' call overwrites the stored delegate while the earlier one stays attached, so only the
        ''' latest one can be removed by RemoveHandler_Event_DeleteFolderOneFile.
        ''' </summary>
        Private Sub AddHandler_Event_DeleteFolderOneFile(Ev As DeleteFolderEventHandler) ' AddHandler
            Try
                If Ev Is Nothing Then Return
                Me.IntCls_Instance_Event_DeleteFolderOneFile = Ev
                AddHandler Me.Event_DeleteFolderOneFile, Me.IntCls_Instance_Event_DeleteFolderOneFile
            Catch ex As Exception
                ' エラーの場合最初からやり直し(起こらない現象)
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern as the per-file attach, for the per-folder event.
        ''' </summary>
        Private Sub AddHandler_Event_DeleteFolderOneFolder(Ev As DeleteFolderEventHandler) ' AddHandler
            Try
                If Ev Is Nothing Then Return
                Me.IntCls_Instance_Event_DeleteFolderOneFolder = Ev
                AddHandler Me.Event_DeleteFolderOneFolder, Me.IntCls_Instance_Event_DeleteFolderOneFolder
            Catch ex As Exception
                ' エラーの場合最初からやり直し(起こらない現象)
            End Try
        End Sub

        ''' <summary>
        ''' Same pattern for the end event, which DeleteFolder_EndCallBack raises once when the walk
        ''' finishes.
        ''' </summary>
        Private Sub AddHandler_Event_DeleteFolderEnd(Ev As DeleteFolderEventHandler) ' AddHandler
            Try
                If Ev Is Nothing Then Return
                Me.IntCls_Instance_Event_DeleteFolderEnd = Ev
                AddHandler Me.Event_DeleteFolderEnd, Me.IntCls_Instance_Event_DeleteFolderEnd
            Catch ex As Exception
                ' エラーの場合最初からやり直し(起こらない現象)
            End Try
        End Sub

        ''' <summary>
        ''' Detaches only the delegate stored by the matching AddHandler_ method and then clears the
        ''' field, so a repeated call does nothing.
        ''' </summary>
        Private Sub RemoveHandler_Event_DeleteFolderOneFile() ' RemoveHandler
            Try
                If Me.IntCls_Instance_Event_DeleteFolderOneFile Is Nothing Then Exit Sub
                RemoveHandler Me.Event_DeleteFolderOneFile, Me.IntCls_Instance_Event_DeleteFolderOneFile
                Me.IntCls_Instance_Event_DeleteFolderOneFile = Nothing
            Catch ex As Exception
                ' エラーの場合最初からやり直し(起こらない現象)
            End Try
        End Sub

        Private Sub RemoveHandler_Event_DeleteFolderOneFolder() ' RemoveHandler
            Try
                If Me.IntCls_Instance_Event_DeleteFolderOneFolder Is Nothing Then Exit Sub
                RemoveHandler Me.Event_DeleteFolderOneFolder, Me.IntCls_Instance_Event_DeleteFolderOneFolder
                Me.IntCls_Instance_Event_DeleteFolderOneFolder = Nothing
            Catch ex As Exception
                ' エラーの場合最初からやり直し(起こらない現象)
            End Try
        End Sub

        Private Sub RemoveHandler_Event_DeleteFolderEnd() ' RemoveHandler
            Try
                If Me.IntCls_Instance_Event_DeleteFolderEnd Is Nothing Then Exit Sub
                RemoveHandler Me.Event_DeleteFolderEnd, Me.IntCls_Instance_Event_DeleteFolderEnd
                Me.IntCls_Instance_Event_DeleteFolderEnd = Nothing
            Catch ex As Exception
                ' エラーの場合最初からやり直し(起こらない現象)
            End Try
        End Sub

        ''' <summary>
        ''' Called by the listing for each file found. Unless a stop was already requested, it
        ''' raises the per-file event with the path and Running, then either cancels the walk or
        ''' deletes the file. Exceptions, including a failed delete, are swallowed and leave the end
        ''' style unchanged.
        ''' </summary>
        Private Sub DeleteFolder_OneFileCallBack(ByVal sender As System.Object, ByVal e As CYRIBEXFileFolderListEventArgs) ' フォルダ削除(１ファイル)
            Try
                If Me.BlnCls_StopDeleteFolder = False Then
                    Dim IntTempEndStyle As CYRIBEXDeleteFolderEventArgs = New CYRIBEXDeleteFolderEventArgs(StrVal_DeleteName:=e.AddPath _
                                                                                                   , IntVal_EndStyle:=CYRIBEXDeleteFolder_EndStyle.Running)
                    ' The args object is shared with the handlers: a handler sets DeleteStop on it
                    ' to cancel, and the flag is read back right after the event returns. Sender
                    ' is passed as Nothing.
                    RaiseEvent Event_DeleteFolderOneFile(Nothing, IntTempEndStyle)

                    If IntTempEndStyle.DeleteStop Then ' 削除中止
                        ' SearchStop tells the listing to stop walking, and the class flag makes
                        ' any callbacks still delivered skip their work.
                        e.SearchStop = True
                        Me.BlnCls_StopDeleteFolder = True
                        Me.IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.UserStop

                    Else
                        Me.Cls_File.DeleteFile(e.AddPath)

                    End If
                    IntTempEndStyle = Nothing
                Else
                    e.SearchStop = True
                    Me.IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.UserStop
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Called for each folder. It uses the same cancel logic as the file callback, but deletes
        ''' the folder itself, skipping the root when BlnCls_RootDelete is False. Any exception
        ''' here, such as deleting a folder that still has entries, sets the end style to ErrStop.
        ''' </summary>
        Private Sub DeleteFolder_OneAllFolderCallBack(ByVal sender As System.Object, ByVal e As CYRIBEXFileFolderListEventArgs) ' フォルダ削除(フォルダ)
            Try
                If Me.BlnCls_StopDeleteFolder = False Then
                    Dim IntTempEndStyle As CYRIBEXDeleteFolderEventArgs = New CYRIBEXDeleteFolderEventArgs(StrVal_DeleteName:=e.AddPath _
                                                                                                   , IntVal_EndStyle:=CYRIBEXDeleteFolder_EndStyle.Running)
                    RaiseEvent Event_DeleteFolderOneFolder(Nothing, IntTempEndStyle)

                    If IntTempEndStyle.DeleteStop Then ' 削除中止
                        e.SearchStop = True
                        Me.BlnCls_StopDeleteFolder = True
                        Me.IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.UserStop

                    Else
                        Dim Bln_Delete As Boolean = True
                        If Me.BlnCls_RootDelete = False Then ' ルートフォルダは削除しない
                            ' Example: root "C:\Data" and path "c:\DATA" both upper-case to
                            ' "C:\DATA", so the root is kept; "C:\Data\" with a trailing separator
                            ' does not match and goes on to the delete.
                            If Me.StrCls_RootFolder.ToUpper = e.AddPath.ToUpper Then Bln_Delete = False
                        End If

                        If Bln_Delete Then
                            Dim DI As New System.IO.DirectoryInfo(e.AddPath)
                            If DI.Exists Then ' 読み取り専用解除
                                ' The read-only bit is known to be set here, so Xor clears only
                                ' that bit and leaves the other attributes as they are.
                                If (DI.Attributes And System.IO.FileAttributes.ReadOnly) <> 0 Then
                                    DI.Attributes = DI.Attributes Xor System.IO.FileAttributes.ReadOnly
                                End If
                            End If
                            ' DirectoryInfo.Delete with no arguments removes only an empty folder,
                            ' so this relies on the folder's contents already being deleted.
                            ' Otherwise it throws, and the Catch sets the end style to ErrStop.
                            DI.Delete()
                        End If

                    End If
                    IntTempEndStyle = Nothing
                Else
                    e.SearchStop = True
                    Me.IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.UserStop
                End If
            Catch ex As Exception
                ' Only the folder callback records errors; the file callback's Catch leaves the
                ' end style unchanged.
                Me.IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.ErrStop
            End Try
        End Sub

        ''' <summary>
        ''' Called once when the walk ends, including after a cancel. It raises the end event with
        ''' no path, the accumulated end style, and DeleteStop mirroring the stop flag, then
        ''' releases the listing's collections in Finally, so they are freed even if a handler
        ''' throws.
        ''' </summary>
        Private Sub DeleteFolder_EndCallBack(ByVal sender As System.Object, ByVal e As CYRIBEXFileFolderListEventArgs) ' フォルダ削除(終了)
            Try
                Dim IntTempEndStyle As CYRIBEXDeleteFolderEventArgs = New CYRIBEXDeleteFolderEventArgs(StrVal_DeleteName:=Nothing _
                                                                                               , IntVal_EndStyle:=Me.IntCls_EndStyle)
                IntTempEndStyle.DeleteStop = Me.BlnCls_StopDeleteFolder
                RaiseEvent Event_DeleteFolderEnd(Nothing, IntTempEndStyle)
                IntTempEndStyle = Nothing
            Catch ex As Exception
            Finally
                If Me.Cls_FileAndFolder_GetList Is Nothing = False Then
                    Me.Cls_FileAndFolder_GetList.Dispose_GetFileList_Collections()
                End If
            End Try
        End Sub

        ''' <summary>
        ''' Event arguments passed to delete handlers: DeleteName and EndStyle are fixed at
        ''' construction, and DeleteStop is the one value a handler writes back.
        ''' </summary>
        Public Class CYRIBEXDeleteFolderEventArgs ' イベント引数クラス定義
            Inherits EventArgs

            Private Bln_Stop As Boolean = False ' 停止
            Private StrCls_DeletePath As String = Nothing ' カレント
            ''' <summary>
            ''' Stored as Integer; Nothing makes it 0, which EndStyle reads back as NoErr.
            ''' </summary>
            Private IntCls_EndStyle As Integer = Nothing ' 終了スタイル

            Public Sub New(ByVal StrVal_DeleteName As String, ByVal IntVal_EndStyle As CYRIBEXDeleteFolder_EndStyle) ' コンストラクタ
                Try
                    Me.StrCls_DeletePath = StrVal_DeleteName
                    Me.IntCls_EndStyle = IntVal_EndStyle
                Catch ex As Exception
                    ' エラーの場合最初からやり直し(起こらない現象)
                End Try
            End Sub

            Public ReadOnly Property DeleteName As String ' カレント
                Get
                    Return Me.StrCls_DeletePath
                End Get
            End Property

            Public ReadOnly Property EndStyle As CYRIBEXDeleteFolder_EndStyle  ' 終了スタイル
                Get
                    Return Me.IntCls_EndStyle
                End Get
            End Property

            ''' <summary>
            ''' A handler sets this to True to cancel, and the callbacks read it right after raising
            ''' the event. On the end event it reports whether a stop was requested.
            ''' </summary>
            Public Property DeleteStop As Boolean ' 停止
                Get
                    Return Me.Bln_Stop
                End Get
                Set(ByVal value As Boolean)
                    Me.Bln_Stop = value
                End Set
            End Property

        End Class

        Public Delegate Sub DeleteFolderEventHandler(ByVal sender As System.Object, ByVal e As CYRIBEXDeleteFolderEventArgs)

        ''' <summary>
        ''' Running is passed while items are processed; the callbacks set UserStop or ErrStop to
        ''' report how the walk ended.
        ''' </summary>
        Public Enum CYRIBEXDeleteFolder_EndStyle ' 終了スタイル
            NoErr = 0
            Running = 1 ' 実行中
            ErrStop = 2 ' エラー停止
            UserStop = 3 ' ユーザ停止
            NotDeleteFolder = 6 ' 削除するフォルダがない
        End Enum

    End Class
    ''' <summary>
    ''' Event arguments carrying source and destination paths, a stop flag for a handler to set, and
    ''' an extra object a handler can read or replace.
    ''' </summary>
    Public Class CYRIBEXFileComparerEventArgs ' イベント引数クラス定義
        Inherits EventArgs

        Private BlnCls_Stop As Boolean = False ' チェック停止
        Private StrCls_SourceFile As String = Nothing ' 元ファイル
        Private StrCls_DestinationFile As String = Nothing ' 先ファイル
        Private ObjCls_Object As Object = Nothing ' 追加オブジェクト

        Public Sub New(ByVal StrVa_SourceFile As String, ByVal StrVal_DestinationFile As String _
                       , ByVal ObjVal_Object As Object)
        End Sub

        Public ReadOnly Property SourceFile As String ' 元ファイル
            Get
                Return Me.StrCls_SourceFile
            End Get
        End Property

        Public ReadOnly Property DestinationFile As String ' 先ファイル
            Get
                Return Me.StrCls_DestinationFile
            End Get
        End Property

        Public Property CheckStop As Boolean ' チェック停止
            Get
                Return Me.BlnCls_Stop
            End Get
            Set(value As Boolean)
                Me.BlnCls_Stop = value
            End Set
        End Property

        Public Property SenderObject As Object ' 追加オブジェクト
            Get
                Return Me.ObjCls_Object
            End Get
            Set(value As Object)
                Me.ObjCls_Object = value
            End Set
        End Property

    End Class

    Partial Public Class CYRIBEXTextFile
        Implements IDisposable

        ''' <summary>
        ''' Supplies the file and folder checks and folder creation used by Open_SWFile, plus the
        ''' file check in GetTotalLineCount.
        ''' </summary>
        Private Cls_File As CYRIBEXFile ' ファイル処理
#If False Then
        Private Cls_Sw As System.IO.StreamWriter ' ストリーム
#End If
        ''' <summary>
        ''' Close_Sw closes the writer only while this flag is True, and then clears it.
        ''' </summary>
        Private BlnCls_StreamOpen As Boolean ' ストリームオープン
        ''' <summary>
        ''' Underlying stream the writer is built on. It is opened with FileShare.ReadWrite, so
        ''' others can still open the file for reading or writing while it is held.
        ''' </summary>
        Private Cls_WFs As System.IO.FileStream
        Private StrCls_FileName As String ' ファイル名

        Public Sub New()
            Cls_File = New CYRIBEXFile
            Cls_Sw = Nothing
            BlnCls_StreamOpen = False
            Cls_WFs = Nothing
            StrCls_FileName = Nothing
        End Sub

        ''' <summary>
        ''' Disposes the helper, then closes and disposes the writer before the underlying stream,
        ''' so buffered text is flushed into Cls_WFs before that stream is disposed. Errors are
        ''' swallowed.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' Dispose
            Try
                If Cls_File Is Nothing = False Then Cls_File.Dispose() : Cls_File = Nothing
                If Cls_Sw Is Nothing = False Then Close_Sw() : Dispose_Sw()
                Dispose_WFs()
            Catch ex As Exception

            End Try
        End Sub

        Private Sub Close_Sw() ' クローズ
            Try
                If BlnCls_StreamOpen Then
                    If Cls_Sw Is Nothing = False Then Cls_Sw.Close()
                    BlnCls_StreamOpen = False
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Disposes the writer whether or not Close_Sw closed it, then clears the field so a
        ''' repeated call does nothing.
        ''' </summary>
        Private Sub Dispose_Sw() ' Dispose
            Try
                If Cls_Sw Is Nothing = False Then Cls_Sw.Dispose() : Cls_Sw = Nothing
            Catch ex As Exception

            End Try
        End Sub

        Private Sub Dispose_WFs() ' Dispose
            Try
                If Cls_WFs Is Nothing = False Then Cls_WFs.Dispose() : Cls_WFs = Nothing
            Catch ex As Exception

            End Try
        End Sub

        Public ReadOnly Property FileName As String ' ファイル名プロパティ
            Get
                Return StrCls_FileName
            End Get
        End Property

        ''' <summary>
        ''' If the file doesn't exist, creates its parent folder; then opens or truncates the file
        ''' and wraps it in a StreamWriter with the given encoding and line ending. Returns True
        ''' only when every step succeeds; on failure, FileName keeps its earlier value.
        ''' </summary>
        Public Function Open_SWFile(ByVal StrVal_FileName As String, ByVal ClsVal_Encoding As System.Text.Encoding _
                                    , ByVal StrVal_NewLineCode As String) As Boolean ' ファイルオープン(書込用)
            Dim BlnTemp As Boolean = False
            Try
                ' Releases any writer left from an earlier open before a new one is assigned.
                Me.Close_Sw() : Me.Dispose_Sw() : Me.Dispose_Sw()
                If Me.Cls_File.IsFile(StrVal_FileName) = False Then
                    ' The folder part of the path must exist before the FileStream can create the
                    ' file in it.
                    Dim StrTempFolder As String = Me.Cls_File.CutLastPath(StrVal_FileName)
                    If Me.Cls_File.IsFolder(StrTempFolder) = False Then
                        Me.Cls_File.CreateFolder(StrTempFolder)
                    End If
                End If
                ' ストリームオープン (an existing file is emptied, so no old text is left after the new)
                Cls_WFs = New System.IO.FileStream(StrVal_FileName, System.IO.FileMode.Create, System.IO.FileAccess.ReadWrite, System.IO.FileShare.ReadWrite)
                Me.Cls_Sw = New System.IO.StreamWriter(Cls_WFs, encoding:=ClsVal_Encoding)
                ' WriteLine ends each line with this string, so the caller chooses the line
                ' ending, for example vbCrLf or vbLf.
                Cls_Sw.NewLine = StrVal_NewLineCode ' 改行コードセット
                ' Set only after the stream and writer exist, so FileName names the file that is
                ' actually open.
                Me.StrCls_FileName = StrVal_FileName
                BlnTemp = True
            Catch ex As Exception
            End Try
            Return BlnTemp
        End Function

        ''' <summary>
        ''' Counts lines as UTF-8, passing Nothing as the newline code for GetNewLineCode to resolve
        ''' and reading 4096 bytes at a time; returns 0 if anything throws.
        ''' </summary>
        Public Function GetTotalLineCount(ByVal StrVal_FileName As String) As Long ' ファイルから総行数取得
            Dim LngTemp As Long = 0
            Try
                ' Registering the code-pages provider makes legacy code pages available to
                ' GetEncoding. Every overload repeats it, so each one works even when it is the
                ' first called.
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                Dim Ece As System.Text.Encoding = System.Text.Encoding.GetEncoding("UTF-8")
                LngTemp = Me.GetTotalLineCount(StrVal_FileName, Ece, Nothing, 4096)
            Catch ex As Exception
                ' 出力せず
            End Try
            Return LngTemp
        End Function

        ''' <summary>
        ''' Same as the UTF-8 overload, but looks the encoding up by name; an unknown name throws,
        ''' and the method returns 0.
        ''' </summary>
        Public Function GetTotalLineCount(ByVal StrVal_FileName As String, ByVal StrVal_EncodeingName As String) As Long ' 総行数取得
            Dim LngTemp As Long = 0
            Try
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                Dim Ece As System.Text.Encoding = System.Text.Encoding.GetEncoding(StrVal_EncodeingName)
                LngTemp = Me.GetTotalLineCount(StrVal_FileName, Ece, Nothing, 4096)
            Catch ex As Exception
                ' 出力せず
            End Try
            Return LngTemp
        End Function

        ''' <summary>
        ''' Same, with the encoding looked up by code page number; an unknown number gives 0.
        ''' </summary>
        Public Function GetTotalLineCount(ByVal StrVal_FileName As String, ByVal IntVal_EncodeCodePage As Integer) As Long ' 総行数取得
            Dim LngTemp As Long = 0
            Try
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                Dim Ece As System.Text.Encoding = System.Text.Encoding.GetEncoding(IntVal_EncodeCodePage)
                LngTemp = Me.GetTotalLineCount(StrVal_FileName, Ece, Nothing, 4096)
            Catch ex As Exception
                ' 出力せず
            End Try
            Return LngTemp
        End Function

        ''' <summary>
        ''' Counts lines by scanning raw bytes for the encoded newline sequence instead of decoding
        ''' text. A final line without a trailing newline is also counted, so "ab CRLF cd" gives 2
        ''' and "ab CRLF" gives 1. Returns 0 when the file doesn't exist, and on a read error
        ''' returns the lines counted so far.
        ''' </summary>
        Public Function GetTotalLineCount(ByVal StrVal_FileName As String, ByVal ClsVal_Encoding As System.Text.Encoding _
                                    , Optional ByVal StrVal_NewLineCode As String = Nothing _
                                    , Optional ByVal IntVal_OneReadBufferSize As Integer = 4096) As Long ' 総行数取得
            Dim LngTemp As Long = 0
            Try
                If Me.Cls_File.IsFile(StrVal_FileName) Then
                    Dim ByRetArray() As Byte = Nothing
                    ' ByRetArray receives the newline as bytes in the chosen encoding. Its length
                    ' (1, 2 or 4) selects the matching branches below; for any other length, no
                    ' newline is counted.
                    Me.GetNewLineCode(StrVal_NewLineCode, ClsVal_Encoding, ByRetArray)

                    Dim Fso As System.IO.FileStream = Nothing ' 読込ストリーム
                    ' The chunk size comes from GetOneReadBuffSize applied to the requested size.
                    Dim OneReadBuffSize As Integer = Me.GetOneReadBuffSize(IntVal_OneReadBufferSize) ' 1回あたり読み込みバイト数
                    Dim ReadSize As Integer = OneReadBuffSize ' 1回あたり読み込みバイト数
                    ' Number of bytes at the end of the previous chunk that matched the start of
                    ' the newline. They are placed at the front of the next buffer, so a newline
                    ' split across two chunks is still found.
                    Dim AddSize As Integer = 0 ' 追加読込バイト数

                    ' True when the last byte position examined was not a newline, meaning the
                    ' text so far ends with an unterminated line.
                    Dim BlnStatus As Boolean = False ' (TRUE：バッファにbufferSize分読み込んだ かつ 開業コードがない かつ TOF出ていない) ときTRUE
                    Try
                        Fso = New System.IO.FileStream(StrVal_FileName, mode:=System.IO.FileMode.Open _
                                                           , access:=System.IO.FileAccess.Read, share:=System.IO.FileShare.Read)
                        Dim IntTempReadSize As Integer = 0 ' 読み込んだバイト数
                        ' Example, CRLF with a 4-byte chunk on "ab CR LF cd": the first read fills
                        ' "ab CR LF", the CR LF is cut and carried, and "a" and "b" leave
                        ' BlnStatus True. The second read gets "cd" after the rebuilt CR LF; the
                        ' pair counts 1, "c" sets BlnStatus True, and the final step adds 1, for
                        ' 2.
                        Do
                            Dim ByArray() As Byte = Nothing ' バッファ
                            OneReadBuffSize = ReadSize
                            ' Example: with 4096 and 1 carried byte, 4097 bytes are read into a
                            ' 4098-byte buffer, which keeps the buffer length even.
                            If AddSize Mod 2 = 1 Then OneReadBuffSize += 1 ' 追加取得が奇数の場合は１バイト多く読み込んで偶数にする
                            Dim ReadStart As Integer = OneReadBuffSize + AddSize ' バッファの格納数
                            ReDim ByArray(ReadStart - 1)
                            ' New data goes after the carried bytes. The loop ends once a read
                            ' returns fewer bytes than requested.
                            IntTempReadSize = Fso.Read(ByArray, AddSize, OneReadBuffSize) ' ファイルから読み込み
                            ' The carried bytes are always a leading part of the newline, so they
                            ' are rebuilt from ByRetArray instead of being copied from the old
                            ' buffer.
                            Select Case AddSize
                                Case 1
                                    ByArray(0) = ByRetArray(0)
                                Case 2
                                    ByArray(0) = ByRetArray(0)
                                    ByArray(1) = ByRetArray(1)
                                Case 3 ' 以降３バイトの場合のみ発生する
                                    ByArray(0) = ByRetArray(0)
                                    ByArray(1) = ByRetArray(1)
                                    ByArray(2) = ByRetArray(2)
                                Case 4
                                    ByArray(0) = ByRetArray(0)
                                    ByArray(1) = ByRetArray(1)
                                    ByArray(2) = ByRetArray(2)
                                    ByArray(3) = ByRetArray(3)
                                Case Else 'Case 0
                            End Select
                            ' Bufferの終わりが改行コードかチェックして残りバイト数を算出
                            If IntTempReadSize + AddSize >= ByRetArray.Length Then ' サイズ以上読み込みした場合
                                ' Checks the last bytes of the full buffer for a whole newline or
                                ' a leading part of one, trying the longest match first. Example
                                ' with CRLF: a buffer ending in CR LF carries 2 bytes, and one
                                ' ending in a lone CR carries 1.
                                AddSize = 0
                                Select Case ByRetArray.Length ' 改行コードサイズ
                                    Case 1 ' 1バイト
                                        ' 改行コードがBufferの終わりかチェック(改行コードある場合１バイト減らす)
                                        If ByArray(ReadStart - 1) = ByRetArray(0) Then AddSize = 1
                                    Case 2 ' 2バイト
                                        ' 改行コードがBufferの終わりかチェック(改行コードある場合２バイト減らす)
                                        If ByArray(ReadStart - 2) = ByRetArray(0) AndAlso ByArray(ReadStart - 1) = ByRetArray(1) Then
                                            AddSize = 2
                                        ElseIf ByArray(ReadStart - 1) = ByRetArray(0) Then
                                            ' 改行コードがBufferの終わりかチェック(改行コードある場合１バイト減らす)
                                            AddSize = 1
                                        End If
                                    Case 4 ' 4バイト
                                        ' 改行コードがBufferの終わりかチェック(改行コードある場合４バイト減らす)
                                        If ByArray(ReadStart - 4) = ByRetArray(0) AndAlso ByArray(ReadStart - 3) = ByRetArray(1) _
                                                        AndAlso ByArray(ReadStart - 2) = ByRetArray(2) AndAlso ByArray(ReadStart - 1) = ByRetArray(3) Then
                                            AddSize = 4
                                        ElseIf ByArray(ReadStart - 3) = ByRetArray(0) AndAlso ByArray(ReadStart - 2) = ByRetArray(1) AndAlso ByArray(ReadStart - 1) = ByRetArray(2) Then
                                            ' 改行コードがBufferの終わりかチェック(改行コードある場合3バイト減らす)
                                            AddSize = 3
                                        ElseIf ByArray(ReadStart - 2) = ByRetArray(0) AndAlso ByArray(ReadStart - 1) = ByRetArray(1) Then
                                            ' 改行コードがBufferの終わりかチェック(改行コードある場合２バイト減らす)
                                            AddSize = 2
                                        End If
                                    Case Else
                                End Select
                                ' Cutting the carried bytes off here keeps them from being counted
                                ' twice, because the next chunk counts them.
                                If AddSize <> 0 Then
                                    ReDim Preserve ByArray(ReadStart - AddSize - 1)
                                End If
                                ' After a short read, the tail of the buffer is unused, so the
                                ' buffer is cut to the carried bytes plus the bytes actually read;
                                ' ReadStart minus OneReadBuffSize equals the carried count.
                                If IntTempReadSize < OneReadBuffSize Then
                                    ReDim Preserve ByArray(IntTempReadSize + (ReadStart - OneReadBuffSize) - 1)
                                End If
                                ' 改行コードの数を数える
                                Dim IntLoopCount As Integer = 0
                                ' Last index at which a whole newline can still start. Example: 10
                                ' bytes with a 2-byte newline gives 8, so the pair at 8 and 9 is
                                ' the last one tested.
                                Dim IntEndCount As Integer = ByArray.Length - 1 - (ByRetArray.Length - 1)
                                Select Case ByRetArray.Length ' 改行コードサイズ
                                    Case 1 ' 1バイト
                                        Do
                                            If IntLoopCount > IntEndCount Then Exit Do
                                            If ByArray(IntLoopCount) = ByRetArray(0) Then
                                                BlnStatus = False
                                                LngTemp += 1
                                            Else
                                                BlnStatus = True
                                            End If
                                            IntLoopCount += 1
                                        Loop
                                    Case 2 ' 2バイト
                                        Do
                                            If IntLoopCount > IntEndCount Then Exit Do
                                            ' On a match, the index jumps past the whole newline,
                                            ' so its second byte is never tested as the start of
                                            ' another one.
                                            If ByArray(IntLoopCount) = ByRetArray(0) AndAlso ByArray(IntLoopCount + 1) = ByRetArray(1) Then
                                                BlnStatus = False
                                                LngTemp += 1
                                                IntLoopCount += 1
                                            Else
                                                BlnStatus = True
                                            End If
                                            IntLoopCount += 1
                                        Loop
                                    Case 4 ' 4バイト
                                        Do
                                            If IntLoopCount > IntEndCount Then Exit Do
                                            If ByArray(IntLoopCount) = ByRetArray(0) AndAlso ByArray(IntLoopCount + 1) = ByRetArray(1) _
                                                AndAlso ByArray(IntLoopCount + 2) = ByRetArray(2) AndAlso ByArray(IntLoopCount + 3) = ByRetArray(3) Then
                                                BlnStatus = False
                                                LngTemp += 1
                                                IntLoopCount += 3
                                            Else
                                                BlnStatus = True
                                            End If
                                            IntLoopCount += 1
                                        Loop
                                    Case Else
                                End Select

                            End If
                        Loop While IntTempReadSize >= OneReadBuffSize
                        ' An empty file, or one whose last examined position is a newline, gets no
                        ' extra line.
                        If BlnStatus Then ' 最後が改行でない場合１件プラス
                            LngTemp += 1
                        End If
                        Fso.Close()
                    Catch ex As Exception
                        ' 出力せず
                    Finally
                        ' The stream is released here whether the scan finished or threw.
                        If Fso Is Nothing = False Then
                            Fso.Dispose() : Fso = Nothing ' Dispose
                        End If
                    End Try

                End If
            Catch ex As Exception
                ' 出力せず
            End Try

            Return LngTemp

        End Function

        ''' <summary>
        ''' Forwards to the encoding overload with UTF-8, a Nothing newline code and 4096-byte
        ''' reads; returns 0 if the encoding lookup or that call throws.
        ''' </summary>
        Public Function DeleteStartLineCount(ByVal StrVal_FileName As String _
                               , ByVal LngVal_CutLineCount As Long) As Long ' 先頭から行数取得
            Dim LngTemp As Long = 0
            Try
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                Dim Ece As System.Text.Encoding = System.Text.Encoding.GetEncoding("UTF-8")
                LngTemp = Me.DeleteStartLineCount(StrVal_FileName, LngVal_CutLineCount, Ece, Nothing, 4096)
            Catch ex As Exception
                ' 出力せず
            End Try
            Return LngTemp
        End Function

        ''' <summary>
        ''' Same, with the encoding looked up by name; an unknown name returns 0.
        ''' </summary>
        Public Function DeleteStartLineCount(ByVal StrVal_FileName As String _
                               , ByVal LngVal_CutLineCount As Long, ByVal StrVal_EncodeingName As String) As Long ' 先頭から行数取得
            Dim LngTemp As Long = 0
            Try
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                Dim Ece As System.Text.Encoding = System.Text.Encoding.GetEncoding(StrVal_EncodeingName)
                LngTemp = Me.DeleteStartLineCount(StrVal_FileName, LngVal_CutLineCount, Ece, Nothing, 4096)
            Catch ex As Exception
                ' 出力せず
            End Try
            Return LngTemp
        End Function

        ''' <summary>
        ''' Same, with the encoding looked up by code page number; an unknown number returns 0.
        ''' </summary>
        Public Function DeleteStartLineCount(ByVal StrVal_FileName As String _
                               , ByVal LngVal_CutLineCount As Long, ByVal IntVal_EncodeCodePage As Integer) As Long ' 先頭から行数取得
            Dim LngTemp As Long = 0
            Try
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                Dim Ece As System.Text.Encoding = System.Text.Encoding.GetEncoding(IntVal_EncodeCodePage)
                LngTemp = Me.DeleteStartLineCount(StrVal_FileName, LngVal_CutLineCount, Ece, Nothing, 4096)
            Catch ex As Exception
                ' 出力せず
            End Try
            Return LngTemp
        End Function

    End Class

End Class
