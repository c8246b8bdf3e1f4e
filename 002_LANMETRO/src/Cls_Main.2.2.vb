' Defines helper classes nested in Cls_Main that run a file or folder search through the
' CYRIBEXFile engine, hold the settings for comparing two files, and keep per-index progress
' counters shown on form labels. Engine callbacks check a stop flag and, while it is set, report
' back through the event argument's stop property instead of counting. Counters are Long arrays
' paired by index with Label arrays. Text updates are skipped while the owning form is minimized,
' and Application.DoEvents keeps the form responsive during long runs. Most methods end in an
' empty Catch, so a failure shows up only as an unchanged label, False, or Nothing.
Imports System.Environment
Partial Public Class Cls_Main
#Region "オリジナル型定義"

#Region "ファイル・フォルダ検索のエンジンクラス"
    '*******************************************************************************************************************************
    'フォルダ構成/ファイル一覧を取得するクラス
    '*******************************************************************************************************************************
    Public Class Main_SearchFileFolder
        Implements IDisposable

#Region "クラス変数"
        ''' <summary>
        ''' Created by the constructor. Dispose keeps asking it to stop while it reports Running,
        ''' and only then disposes it.
        ''' </summary>
        Private Cls_File As CYRIBEXFile                         'ファイル情報クラス
        Private StrCls_SearchRootFolder As String           '検索開始フォルダ（ルートフォルダ）
        Private BlnCls_SubFolder As Boolean                 'サブフォルダ検索フラグ
        ''' <summary>
        ''' Cleared by the constructor, and cleared again by GetFileListEnd_Callback once the engine
        ''' reports that every folder has been listed.
        ''' </summary>
        Private BlnCls_SearchStartFlag As Boolean           '検索開始フラグ

        Private StrCls_SearchFileNameString As String       '検索ファイル文字列（ファイル名・フォルダ名）
        Private StrCls_SearchFolderNameString() As String   '検索フォルダ文字列（フォルダ名）
        Private StrCls_SearchFileContentsString As String   '検索ファイル内容文字列（テキストファイルの検索文字列）


        ''' <summary>
        ''' Stays Nothing until GetFileListEnd_Callback runs. That callback stores the result of
        ''' Clone on the list carried by the end event.
        ''' </summary>
        Private Cls_FileList As ArrayList                   '検索開始フォルダの配下にある全てのファイル一覧
        ''' <summary>
        ''' SearchFileList, SearchFolderList and SearchContentList return these fields directly, or
        ''' Nothing. Dispose clears each list before dropping it, so a caller that still holds the
        ''' reference will find it empty.
        ''' </summary>
        Private Cls_SearchFileList As ArrayList             '検索したファイル一覧
        Private Cls_SearchFolderList As ArrayList           '検索したフォルダー一覧
        Private Cls_SearchContent As ArrayList              '検索した文字列を含んだテキストファイルの中身
        'サブフォルダ検索除外フラグ
        Private BlnCls_SubFolder_exclude As Boolean

        'ファイルフォルダ検索イベント
        Private IntCls_EventVal_GetFileListOneAdd As CYRIBEXFile.FileListEventHandler               '１項目のファイルが取得できたことを通知するイベント
        Private IntCls_EventVal_GetFileListOneFolderEnd As CYRIBEXFile.FileListEventHandler         '指定されたフォルダのファイル一覧取得の終了を通知するイベント
        Private IntCls_EventVal_GetFileListEnd As CYRIBEXFile.FileListEventHandler                  '全てのフォルダのファイル一覧取得の終了を通知するイベント

        Private IntCls_SearchFileFoler_Style As CYRIBEX_SearchFileFoler_Style   'ファイルフォルダ検索スタイル
        ''' <summary>
        ''' Read by GetFileListOneAdd_Callback. While it is True, the callback sets e.SearchStop
        ''' instead of counting, so setting SearchStop from the form ends the engine's run at its
        ''' next item.
        ''' </summary>
        Private BlnCls_StopFlag As Boolean                                  '中止フラグ

        ''' <summary>
        ''' The three arrays are parallel: index n of the label array, the name-label array and the
        ''' Long counter array describe one counter. The constructor gives each array a single slot,
        ''' index 0. The indexed properties have no Try, so any other index throws to the caller.
        ''' </summary>
        Private Cls_LabelCounterName() As Label                                 'ラベルカウンタークリア対象ラベル
        Private Cls_LabelCounter() As Label                                 'ラベルカウンター
        Private IntCls_LabelCounter() As Long               'カウンター
        ''' <summary>
        ''' Needs to be set before a search starts. The item callback reads its WindowState and
        ''' InvokeRequired, and if it is unset the Catch swallows the failure after the count has
        ''' already advanced.
        ''' </summary>
        Private Cls_SenderForm As Form                      'ラベルカウンター・プログレスバーの表示先画面
#End Region
        'ファイルフォルダ検索時の画面表示デリゲート
        Public Delegate Sub SetLable_Invoke(ByVal IntVal_No As Integer, _
                                            ByVal StrVal_Test As String)

        'コンストラクタ
        Public Sub New()
            ' Fields are reset explicitly, so a fresh instance has no result lists and no engine
            ' handlers until a search fills them.
            MyBase.New()
            Try
                Cls_File = New CYRIBEXFile()
                Cls_FileList = Nothing
                Cls_SearchFileList = Nothing
                Cls_SearchFolderList = Nothing
                Cls_SearchContent = Nothing
                IntCls_EventVal_GetFileListOneAdd = Nothing
                IntCls_EventVal_GetFileListOneFolderEnd = Nothing
                IntCls_EventVal_GetFileListEnd = Nothing
                BlnCls_SearchStartFlag = False

                ' ReDim with upper bound 0 creates one-element arrays, so counter 0 exists and
                ' starts at 0 with no label attached.
                ReDim Cls_LabelCounter(0)
                ReDim Cls_LabelCounterName(0)
                ReDim IntCls_LabelCounter(0)
            Catch ex As Exception
            End Try
        End Sub

        'デストラクタ(IDisposable)
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                If Cls_File Is Nothing = False Then
                    ' Busy loop. StopGetFileList is set again on each pass until the engine leaves
                    ' the Running state, so Dispose blocks until the engine has wound down. Only
                    ' then is the engine disposed.
                    While Cls_File.IsGetFileRunning = CYRIBEXFile.CYRIBEX_File_Run_Style.Running
                        Cls_File.StopGetFileList = True
                    End While
                    Cls_File.Dispose()
                    Cls_File = Nothing
                End If

                If Cls_FileList Is Nothing = False Then
                    Cls_FileList.Clear()
                    Cls_FileList = Nothing
                End If

                If Cls_SearchFileList Is Nothing = False Then
                    Cls_SearchFileList.Clear()
                    Cls_SearchFileList = Nothing
                End If

                If Cls_SearchFolderList Is Nothing = False Then
                    Cls_SearchFolderList.Clear()
                    Cls_SearchFolderList = Nothing
                End If

                If Cls_SearchContent Is Nothing = False Then
                    Cls_SearchContent.Clear()
                    Cls_SearchContent = Nothing
                End If

                If IntCls_EventVal_GetFileListOneAdd Is Nothing = False Then
                    IntCls_EventVal_GetFileListOneAdd = Nothing
                End If
                If IntCls_EventVal_GetFileListOneFolderEnd Is Nothing = False Then
                    IntCls_EventVal_GetFileListOneFolderEnd = Nothing
                End If
                If IntCls_EventVal_GetFileListEnd Is Nothing = False Then
                    IntCls_EventVal_GetFileListEnd = Nothing
                End If

                ' Setting the slots to Nothing only drops the references. The Label controls are
                ' not disposed here and stay with the form that owns them.
                If Cls_LabelCounter Is Nothing = False Then
                    For IntC As Integer = 0 To Cls_LabelCounter.Length - 1
                        Cls_LabelCounter(IntC) = Nothing
                    Next
                    Cls_LabelCounter = Nothing
                End If
                If Cls_LabelCounterName Is Nothing = False Then
                    For IntC As Integer = 0 To Cls_LabelCounterName.Length - 1
                        Cls_LabelCounterName(IntC) = Nothing
                    Next
                    Cls_LabelCounterName = Nothing
                End If
                If Cls_SenderForm Is Nothing = False Then
                    Cls_SenderForm = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

#Region "公開プロパティ"
        '検索対象フォルダ
        Public Property SearchFolder() As String
            Get
                Return StrCls_SearchRootFolder
            End Get
            Set(ByVal value As String)
                StrCls_SearchRootFolder = value
            End Set
        End Property

        'サブフォルダ検索フラグ
        Public Property SubFolder() As Boolean
            Get
                Return BlnCls_SubFolder
            End Get
            Set(ByVal value As Boolean)
                BlnCls_SubFolder = value
            End Set
        End Property

        '除外フォルダ
        Public Property SubFolderExclude() As Boolean
            Get
                Return BlnCls_SubFolder_exclude
            End Get
            Set(ByVal value As Boolean)
                BlnCls_SubFolder_exclude = value
            End Set
        End Property

        '検索ファイル名
        Public Property SearchFileNameString() As String
            Get
                Return StrCls_SearchFileNameString
            End Get
            Set(ByVal value As String)
                StrCls_SearchFileNameString = value
            End Set
        End Property

        '検索ファイルの内容文字列
        Public Property SearchFileContentsString() As String
            Get
                Return StrCls_SearchFileContentsString
            End Get
            Set(ByVal value As String)
                StrCls_SearchFileContentsString = value
            End Set
        End Property

        'ファイル検索結果
        Public ReadOnly Property SearchFileList() As ArrayList
            Get
                Return Cls_SearchFileList
            End Get
        End Property

        'フォルダ検索結果
        Public ReadOnly Property SearchFolderList() As ArrayList
            Get
                Return Cls_SearchFolderList
            End Get
        End Property

        'ファイル中身検索結果
        Public ReadOnly Property SearchContentList() As ArrayList
            Get
                Return Cls_SearchContent
            End Get
        End Property

        '検索件数ラベルの設定
        Public Default Property CounterLabel(ByVal IntVal_Index As Integer) As Label
            Get
                ' Default property, so instance(0) = someLabel attaches the label for counter 0.
                Return Cls_LabelCounter(IntVal_Index)
            End Get
            Set(ByVal value As Label)
                Cls_LabelCounter(IntVal_Index) = value
            End Set
        End Property
        Public Property CounterLabelName(ByVal IntVal_Index As Integer) As Label
            Get
                Return Cls_LabelCounterName(IntVal_Index)
            End Get
            Set(ByVal value As Label)
                Cls_LabelCounterName(IntVal_Index) = value
            End Set
        End Property
        'Labelカウンター・プログレスバー表示先の画面クラス
        Public Property SenderForm() As Form
            Get
                Return Cls_SenderForm
            End Get
            Set(ByVal value As Form)
                Cls_SenderForm = value
            End Set
        End Property

        '中止フラグ
        Public Property SearchStop() As Boolean
            Get
                Return BlnCls_StopFlag
            End Get
            Set(ByVal value As Boolean)
                BlnCls_StopFlag = value
            End Set
        End Property
#End Region

#Region "フォルダ・ファイル"
        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：SearchFileFolder()
        '　機能　　　 ：検索を実行する
        '　機能　　　 ：
        '　戻り値　　 ：検索成功：True, 検索失敗：Flase
        '　引数　　　 ：
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Function SearchFileFolder() As Boolean
            Dim BlnRet As Boolean = False


            Return BlnRet
        End Function

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：GetSearchOneWord( _
        '　機能　　　 ：１つの検索ワードの前後に*をつける
        '　機能　　　 ：
        '　戻り値　　 ：検索文字列（*で前後をはさんでいる文字列）
        '　引数　　　 ：StrVal_OneWord : 検索するワード
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Function GetSearchOneWord(ByVal StrVal_OneWord As String) As String
            Dim StrRet As String = Nothing

            Try
                ' Produces a wildcard pattern. For example, "abc" becomes "*abc*" and "*abc"
                ' becomes "*abc*", while "*abc*" is returned as is.
                StrRet = StrVal_OneWord
                ' Nothing, empty and whitespace-only words are returned unchanged with no
                ' asterisks added, so an empty word never turns into a match-all "**".
                If String.IsNullOrEmpty(StrRet) = False Then
                    If String.IsNullOrEmpty(StrRet.Trim) = False Then
                        If StrRet.StartsWith("*") = False Then
                            StrRet = "*" & StrRet
                        End If
                        If StrRet.EndsWith("*") = False Then
                            StrRet = StrRet & "*"
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
            Return StrRet
        End Function

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：GetFileListOneAdd_Callback( _
        '　機能　　　 ：ファイル一覧を１つ追加したことを通知する
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：sender : イベントの発信元オブジェクト
        '　　　　　　 ：e      : 
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Sub GetFileListOneAdd_Callback(ByVal sender As Object, _
                                               ByVal e As CYRIBEXFile.CYRIBEXFileFolderListEventArgs)
            Try
                If BlnCls_StopFlag = True Then
                    e.SearchStop = True
                Else
                    ' The engine's sender is cast to Integer and used as the counter index. The
                    ' count is raised before the minimized check, so it stays correct while the
                    ' form is minimized and only the display falls behind.
                    IntCls_LabelCounter(CType(sender, Integer)) += 1

                    If Cls_SenderForm.WindowState <> FormWindowState.Minimized Then
                        '表示件数の更新
                        Dim StrText As String = Format(IntCls_LabelCounter(CType(sender, Integer)), "#,0")
                        If Cls_SenderForm.InvokeRequired = True Then
                            ' When called from a worker thread, the update is marshalled to the
                            ' form's thread through Invoke, which waits for it to finish. The
                            ' boxed sender arrives as IntVal_No, and the optional DoEvents
                            ' argument keeps its default False.
                            Cls_SenderForm.Invoke(New SetLable_Invoke(AddressOf SetLabelCounter), _
                                                  New Object() {sender, _
                                                                StrText})
                        Else
                            SetLabelCounter(CType(sender, Integer), StrText, False)
                        End If

                    End If
                End If

                ' Runs on every notification, including stopped ones, so the form keeps processing
                ' input, such as a stop click that sets the flag.
                Application.DoEvents()
            Catch ex As Exception
            End Try
        End Sub
        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：GetFileListOneFolderEnd_Callback( _
        '　機能　　　 ：指定されたフォルダの全てのファイル一覧取得の完了を通知する
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：sender : イベントの発信元オブジェクト
        '　　　　　　 ：e      : 
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Sub GetFileListOneFolderEnd_Callback(ByVal sender As Object, _
                                                     ByVal e As CYRIBEXFile.CYRIBEXFileFolderListEventArgs)


        End Sub

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：GetFileListEnd_Callback( _
        '　機能　　　 ：指定されたフォルダの配下の全てのファイル一覧取得の完了を通知する
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：sender : イベントの発信元オブジェクト
        '　　　　　　 ：e      : 
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Sub GetFileListEnd_Callback(ByVal sender As Object, _
                                            ByVal e As CYRIBEXFile.CYRIBEXFileFolderListEventArgs)
            Try
                ' Stores what Clone returns rather than e.List itself, so the engine's event
                ' argument is not kept as the result.
                Cls_FileList = e.List.Clone
                BlnCls_SearchStartFlag = False
            Catch ex As Exception
            End Try
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：SetLabelCounter( _
        '　機能　　　 ：カウンターラベルに文字列を設定する
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：IntVal_Index   : カウンターラベル設定対象ラベルのインデックス
        '　　　　　　 ：StrVal_Text    : 表示する文字列
        '　　　　　　 ：BlnVal_Doevents: DoEvents()を実行する場合:True, 実行しない場合:False
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Sub SetLabelCounter(ByVal IntVal_Index As Integer, _
                                   ByVal StrVal_Text As String, _
                                   Optional ByVal BlnVal_Doevents As Boolean = False)
            Try
                ' A slot with no label is skipped silently. An index outside the array throws and
                ' is caught, so nothing is shown.
                If Cls_LabelCounter(IntVal_Index) Is Nothing = False Then
                    Cls_LabelCounter(IntVal_Index).Text = StrVal_Text
                    If BlnVal_Doevents = True Then
                        Application.DoEvents()
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：SetCountAndLabelCounter( _
        '　機能　　　 ：カウンター変数を＋１し、設定されているラベルカウンターに表示をする
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：IntVal_Index : カウンターラベル設定対象ラベルのインデックス
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Sub SetCountAndLabelCounter(ByVal IntVal_Index As Integer)
            Try
                ' Adds one and shows the new value with DoEvents enabled. For example, a counter
                ' at 999 becomes 1000 and the label reads "1,000".
                IntCls_LabelCounter(IntVal_Index) += 1
                SetLabelCounter(IntVal_Index, Format(IntCls_LabelCounter(IntVal_Index), "#,0"), True)
            Catch ex As Exception
            End Try
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：SearchFileContents()
        '　機能　　　 ：指定されたファイルの保存内容に文字列が含まれるかチェックする
        '　機能　　　 ：
        '　戻り値　　 ：インスタンスを生成できた場合はTrue, できなかった場合はFalse
        '　引数　　　 ：
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Function SearchFileContents() As Boolean
            Return False
        End Function

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：GetBeforeCrLfPoint( _
        '　機能　　　 ：指定された位置より前の改行位置を返す
        '　機能　　　 ：
        '　戻り値　　 ：>=0:対象位置までの改行後の文字位置(文字列の先頭からの文字数), 0:前に改行文字がなかった
        '　引数　　　 ：StrRef_Text      : チェック先の文字列
        '　　　　　　 ：IntVal_CheckPoint: チェック開始位置(1~)
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Function GetBeforeCrLfPoint(ByRef StrRef_Text As String, _
                                            ByVal IntVal_CheckPoint As Integer) As Integer
            ' Starts at 0, which is also the result when no line break precedes the check point,
            ' meaning the line begins at the start of the text.
            Dim IntRet As Integer = 0
            Dim IntCrLfPoint As Integer
            ' Left keeps the first IntVal_CheckPoint characters, so the check point counts from 1.
            ' If it exceeds the length, Left returns the whole string.
            Dim StrTargetWord As String = Left(StrRef_Text, IntVal_CheckPoint)
            ' CRLF is tried before LF and CR so that a CRLF pair is skipped as a whole; trying CR
            ' first would point between the CR and its LF. Every kind is tried, and the break
            ' nearest the check point gives the result.
            Dim StrChkLine() As String = {vbCr & vbLf, vbLf, vbCr}

            ' Example: for "ab" & vbCrLf & "cd" with check point 5, the inspected text is "ab" &
            ' vbCrLf & "c". CRLF at 2 gives 4, LF at 3 gives 4, and CR at 2 gives 3, so the result
            ' is 4.
            For IntC As Integer = 0 To StrChkLine.Length - 1
                IntCrLfPoint = StrTargetWord.LastIndexOf(StrChkLine(IntC))
                If IntCrLfPoint <> -1 Then
                    If IntCrLfPoint + StrChkLine(IntC).Length > IntRet Then
                        IntRet = IntCrLfPoint + StrChkLine(IntC).Length
                    End If
                End If
            Next
            ' The value is the 0-based index of the first character of the line containing the
            ' check point. In the example, 4 is the index of "c".
            Return IntRet
        End Function

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：GetAfterCrLfPoint( _
        '　機能　　　 ：指定された位置以降の改行位置を返す
        '　機能　　　 ：
        '　戻り値　　 ：>=0:対象位置からの改行前の文字位置(文字列の先頭からの文字数), -1:改行文字がなかった
        '　引数　　　 ：StrRef_Text      : チェック先の文字列
        '　　　　　　 ：IntVal_CheckPoint: チェック開始位置(1~)
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Function GetAfterCrLfPoint(ByRef StrRef_Text As String, _
                                           ByVal IntVal_CheckPoint As Integer) As Integer
            ' Stays -1 when no break is found from the start point onward.
            Dim IntRet As Integer = -1
            Dim IntCrLfPoint As Integer
            Dim IntPos As Integer = -1
            Dim StrChkLine() As String = {vbCr & vbLf, vbLf, vbCr}

            ' Every kind is tried, and the break nearest the start point gives the result. CRLF is
            ' tried first, so a CRLF pair wins over the lone CR at the same position.
            For IntC As Integer = 0 To StrChkLine.Length - 1
                ' IndexOf treats IntVal_CheckPoint as a 0-based start index. A value greater than
                ' the text length throws ArgumentOutOfRangeException, and with no Try here that
                ' exception reaches the caller.
                IntCrLfPoint = StrRef_Text.IndexOf(StrChkLine(IntC), IntVal_CheckPoint)
                If IntCrLfPoint <> -1 AndAlso (IntPos = -1 OrElse IntCrLfPoint < IntPos) Then
                    IntPos = IntCrLfPoint
                    ' The result is the index just past the break, not the break itself. For "ab"
                    ' & vbCrLf & "cd" from start 1, CRLF is found at 2, giving 4, the index of
                    ' "c". The LF at 3 is not nearer, and the CR at 2 only ties, so 4 stands.
                    IntRet = IntCrLfPoint + StrChkLine(IntC).Length
                End If
            Next

            Return IntRet
        End Function

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：CutCrLfPoint( _
        '　機能　　　 ：指定された文字列から改行位置を削除する
        '　機能　　　 ：
        '　戻り値　　 ：改行を削除した文字行
        '　引数　　　 ：StrRef_Text : 処理対象の文字列
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Function CutCrLfPoint(ByRef StrRef_Text As String) As String
            ' The ByRef text is never assigned, so the caller's string is left as it was.
            Dim StrRet As String = StrRef_Text
            Dim StrChkLine() As String = {vbCr & vbLf, vbLf, vbCr}

            ' Every CR and LF is removed whatever the pairing. For example, "a" & vbCrLf & "b" &
            ' vbLf & "c" & vbCr & "d" becomes "abcd".
            For IntC As Integer = 0 To StrChkLine.Length - 1
                StrRet = StrRet.Replace(StrChkLine(IntC), "")
            Next

            Return StrRet
        End Function

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：GetCsvFileName()
        '　機能　　　 ：Csvファイルの出力名を取得する
        '　機能　　　 ：
        '　戻り値　　 ：ファイル情報
        '　引数　　　 ：
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Function GetCsvFileName() As System.IO.FileInfo
            Dim Cls_RetFile As System.IO.FileInfo = Nothing

            Try
                Dim StrTargetFolder As String = Nothing

                ' Only the three listed settings choose a folder. Any other value leaves the
                ' folder as Nothing, and the method returns Nothing.
                Select Case ClsPub_PgInfo.Int_CreateCsvFolder
                    Case CYRIBEXCreateCsvFolder.Desktop
                        StrTargetFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
                    Case CYRIBEXCreateCsvFolder.MyDocument
                        StrTargetFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                    Case CYRIBEXCreateCsvFolder.SelectFolder
                        StrTargetFolder = ClsPub_PgInfo.Str_CreateCsvFolder
                End Select

                If String.IsNullOrEmpty(StrTargetFolder) = False Then
                    Dim ClsTargetFolder As System.IO.DirectoryInfo = _
                        New System.IO.DirectoryInfo(StrTargetFolder)

                    ' CreateDirectory also creates any missing parent folders and returns a new
                    ' DirectoryInfo. That is why existence is checked again below before the name
                    ' is built.
                    If ClsTargetFolder.Exists = False Then
                        '出力先フォルダが存在しない場合
                        ClsTargetFolder = System.IO.Directory.CreateDirectory(ClsTargetFolder.FullName)
                    End If

                    If ClsTargetFolder.Exists = True Then
                        Dim StrFileName As String = ClsPub_PgInfo.Str_CreateCsvFileName

                        If String.IsNullOrEmpty(StrFileName) = False Then
                            ' Only the last extension is removed. For example, "report.txt" gives
                            ' "report" and "a.b.c" gives "a.b". A name without a dot is kept
                            ' whole.
                            Dim IntPoint As Integer = StrFileName.LastIndexOf("."c)

                            If IntPoint <> -1 Then
                                StrFileName = StrFileName.Substring(0, IntPoint)
                            End If
                        End If

                        ' The configured name always ends up with a .csv extension. An empty or
                        ' missing name yields ".csv", because concatenating Nothing adds no text.
                        StrFileName = StrFileName & ".csv"

                        Dim Cls_TargetFileName As System.IO.FileInfo = _
                            New System.IO.FileInfo(ClsTargetFolder.FullName & System.IO.Path.DirectorySeparatorChar & StrFileName)

                        If Cls_TargetFileName.Exists = True Then
                            ' An existing file is deleted, so the returned FileInfo names a path
                            ' that no longer exists. Failures such as a locked file or a denied
                            ' folder are caught, and the method then returns Nothing.
                            Cls_TargetFileName.Delete()
                        End If

                        Cls_RetFile = Cls_TargetFileName
                    End If
                End If
            Catch ex As Exception
            End Try

            Return Cls_RetFile
        End Function

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：GetCsvOutItem()
        '　機能　　　 ：Csvへ出力するItemの一覧を取得する
        '　機能　　　 ：
        '　戻り値　　 ：各項目のNSD_Csv_Out_Kind値
        '　引数　　　 ：
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Function GetCsvOutItem() As CYRIBEX_Csv_Out_Kind()
            Dim CYRIBEX_OutItem() As CYRIBEX_Csv_Out_Kind = Nothing

            Try
                Dim StrWork() As String = Nothing

                Dim IntCnt As Integer = 0
                Dim IntCtlGroup As Integer = 0

                Do
                    Dim IntDtl As Integer = -1

                    Dim BlnCheckDetail As Boolean = False

                    With ClsPub_PgInfo
                    End With

                    If IntCtlGroup <> 0 Then
                        Exit Do
                    End If

                    If BlnCheckDetail = True Then
                        ReDim Preserve StrWork(IntCnt)

                        Dim StrConvWork As String = Nothing

                        ' Builds a sort key from two 3-digit numbers. For example, detail 5 and
                        ' group 12 give "005 012". The zero padding makes text order match numeric
                        ' order for values up to 999.
                        StrConvWork = IntDtl.ToString.PadLeft(3, "0"c)
                        StrConvWork &= " " & IntCtlGroup.ToString.PadLeft(3, "0"c)

                        StrWork(IntCnt) = StrConvWork

                        IntCnt += 1
                    End If

                    IntCtlGroup += 1
                Loop

                If StrWork Is Nothing = False Then
                    Call SortString(StrWork, False)

                    For IntC As Integer = 0 To StrWork.Length - 1
                        ReDim Preserve CYRIBEX_OutItem(IntC)

                        ' Right(key, 3) takes the group part back out. In the example, "012"
                        ' becomes 12, and that number is cast to CYRIBEX_Csv_Out_Kind, so the
                        ' output follows the order SortString leaves the keys in.
                        CYRIBEX_OutItem(IntC) = CType(Convert.ToInt32(Right(StrWork(IntC), 3)), CYRIBEX_Csv_Out_Kind)
                    Next
                End If
            Catch ex As Exception
            End Try

            ' Nothing when no key was collected, so callers need to check for Nothing before
            ' reading the array.
            Return CYRIBEX_OutItem
        End Function

#End Region

#Region "SearchFileContentsで検索対象となったデータ"
        Public Class SearchContentInfo
            ''' <summary>
            ''' Starts as Nothing, so the list has to be created before entries are added.
            ''' </summary>
            Public Cls_ContentEntryList As ArrayList = Nothing
        End Class
#End Region

#Region "検索コンテンツ情報エントリー"
        ''' <summary>
        ''' Plain data holder with public fields and no behavior. ByteCls_Data stays Nothing until
        ''' it is assigned, and the two positions start at 0.
        ''' </summary>
        Public Class SearchContentEntryInfo
            Public IntCls_StartPoint As Integer = 0
            Public IntCls_EndPoint As Integer = 0
            Public StrCls_LineString As String = ""
            Public ByteCls_Data() As Byte
        End Class
#End Region

#Region "ファイルフォルダ検索スタイル"
        ''' <summary>
        ''' The underlying values 0 to 4 are fixed, so any code that stores or compares them as
        ''' integers depends on this numbering.
        ''' </summary>
        Public Enum CYRIBEX_SearchFileFoler_Style As Integer
            FileOrFolerName = 0
            FileNameOnly = 1
            FolderNameOnly = 2
            FileContentsOnly = 3
            FileTextContentsOnly = 4
        End Enum
#End Region
    End Class
#End Region

#Region "１ファイル文字コード・内容一致・更新日時判定クラス"
    '*******************************************************************************************************************************
    '１ファイル文字コード・Crlfの有無・ファイルの内容が一致するかを判定するクラス
    '*******************************************************************************************************************************
    Public Class Main_OneFileCheck
        Implements IDisposable

#Region "クラス変数"
        ''' <summary>
        ''' Two slots: index 0 is the left file (FileName1) and index 1 is the right file
        ''' (FileName2).
        ''' </summary>
        Private Cls_File() As System.IO.FileInfo                    '比較するファイル
        '２ファイル処理比較モード
        Private IntCls_CompMode As CYRIBEXFileComp.CYRIBEXOneFileComp.CYRIBEXFileCompStyle = CYRIBEXFileComp.CYRIBEXOneFileComp.CYRIBEXFileCompStyle.Comp_Binary
        'Crlf比較フラグ
        Private BlnCls_OneFile_Check_CrLf As Boolean
        '最終行スペース・タブは読み飛ばしフラグ
        Private BlnCls_OneFile_LastLineSpaceOrTab As Boolean
        '比較時に文字コードを無視するフラグ
        Private BlnCls_OneFile_Charset As Boolean
        '比較時にチェックしない行がある場合はTrue
        Public BlnCls_OneFile_SelectIgnoreRow As Boolean
        '比較時にチェックしない行を指定する正規表現条件
        Public StrCls_OneFile_SelectIgnoreRowText As String

        ''' <summary>
        ''' Read by OneFileCompEvent. While it is True, the callback sets e.CompStop instead of
        ''' updating the label.
        ''' </summary>
        Private BlnCls_StopFlag As Boolean                          '中止フラグ


        Private Cls_LabelCounterName() As Label                                 'ラベルカウンタークリア対象ラベル
        Private Cls_LabelCounter() As Label                                     'ラベルカウンター
        Private IntCls_LabelCounter() As Long                                   'カウンター

        Private Cls_SenderForm As Form                          'ラベルカウンター・プログレスバーの表示先画面
#End Region

        'コンストラクタ
        Public Sub New()
            MyBase.New()
            Try

                ' ReDim with upper bound 1 creates two slots, 0 and 1, both Nothing until a file
                ' name is set.
                ReDim Cls_File(1)

                ReDim Cls_LabelCounter(0)
                ReDim Cls_LabelCounterName(0)
                ReDim IntCls_LabelCounter(0)
            Catch ex As Exception
            End Try
        End Sub

        'デストラクタ(IDisposable)
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                If Cls_LabelCounter Is Nothing = False Then
                    For IntC As Integer = 0 To Cls_LabelCounter.Length - 1
                        Cls_LabelCounter(IntC) = Nothing
                    Next
                    Cls_LabelCounter = Nothing
                End If
                If Cls_LabelCounterName Is Nothing = False Then
                    For IntC As Integer = 0 To Cls_LabelCounterName.Length - 1
                        Cls_LabelCounterName(IntC) = Nothing
                    Next
                    Cls_LabelCounterName = Nothing
                End If
                If Cls_SenderForm Is Nothing = False Then
                    Cls_SenderForm = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

#Region "公開プロパティ"
        '比較元(左側)ファイル名
        Public Property FileName1() As String
            Get
                Dim StrRet As String = Nothing

                If Cls_File(0) Is Nothing = False Then
                    StrRet = Cls_File(0).FullName
                End If

                Return StrRet
            End Get
            Set(ByVal value As String)
                ' The slot is cleared before the new FileInfo is built. An empty name, or a path
                ' the FileInfo constructor rejects (its exception is caught), therefore leaves
                ' Nothing rather than the previous file.
                Cls_File(0) = Nothing
                Try
                    If String.IsNullOrEmpty(value) = False Then
                        Cls_File(0) = New System.IO.FileInfo(value)
                    End If
                Catch ex As Exception
                End Try
            End Set
        End Property

        '比較元(右側)ファイル名
        Public Property FileName2() As String
            Get
                Dim StrRet As String = Nothing

                If Cls_File(1) Is Nothing = False Then
                    StrRet = Cls_File(1).FullName
                End If

                Return StrRet
            End Get
            Set(ByVal value As String)
                ' Same rule as FileName1: the right-side slot is cleared first, so a rejected path
                ' leaves it Nothing.
                Cls_File(1) = Nothing
                Try
                    If String.IsNullOrEmpty(value) = False Then
                        Cls_File(1) = New System.IO.FileInfo(value)
                    End If
                Catch ex As Exception
                End Try
            End Set
        End Property

        '比較モード
        Public Property CompMode() As CYRIBEXFileComp.CYRIBEXOneFileComp.CYRIBEXFileCompStyle
            Get
                Return IntCls_CompMode
            End Get
            Set(ByVal value As CYRIBEXFileComp.CYRIBEXOneFileComp.CYRIBEXFileCompStyle)
                IntCls_CompMode = value
            End Set
        End Property

        'CrLf比較フラグ
        Public Property EqualCrLf() As Boolean
            Get
                Return BlnCls_OneFile_Check_CrLf
            End Get
            Set(ByVal value As Boolean)
                BlnCls_OneFile_Check_CrLf = value
            End Set
        End Property

        '末行半角スペース・タブ無視フラグ
        Public Property IgnoreLastSpaceTab() As Boolean
            Get
                Return BlnCls_OneFile_LastLineSpaceOrTab
            End Get
            Set(ByVal value As Boolean)
                BlnCls_OneFile_LastLineSpaceOrTab = value
            End Set
        End Property

        '文字コード比較無視
        Public Property IgnoreCharset() As Boolean
            Get
                Return BlnCls_OneFile_Charset
            End Get
            Set(ByVal value As Boolean)
                BlnCls_OneFile_Charset = value
            End Set
        End Property

        '文字列あり行比較無視(有効/無効)
        Public Property IgnoreSelectIgnoreRow() As Boolean
            Get
                Return BlnCls_OneFile_SelectIgnoreRow
            End Get
            Set(ByVal value As Boolean)
                BlnCls_OneFile_SelectIgnoreRow = value
            End Set
        End Property

        '文字列あり行比較無視(正規表現指定)
        Public Property IgnoreSelectIgnoreRowText() As String
            Get
                Return StrCls_OneFile_SelectIgnoreRowText
            End Get
            Set(ByVal value As String)
                StrCls_OneFile_SelectIgnoreRowText = value
            End Set
        End Property

        'カウンターラベル
        Public Default Property CounterLabel(ByVal IntVal_Index As Integer) As Label
            Get
                Return Cls_LabelCounter(IntVal_Index)
            End Get
            Set(ByVal value As Label)
                Cls_LabelCounter(IntVal_Index) = value
            End Set
        End Property
        Public Property CounterLabelName(ByVal IntVal_Index As Integer) As Label
            Get
                Return Cls_LabelCounterName(IntVal_Index)
            End Get
            Set(ByVal value As Label)
                Cls_LabelCounterName(IntVal_Index) = value
            End Set
        End Property
        'Labelカウンター・プログレスバー表示先の画面クラス
        Public Property SenderForm() As Form
            Get
                Return Cls_SenderForm
            End Get
            Set(ByVal value As Form)
                Cls_SenderForm = value
            End Set
        End Property

        '中止フラグ
        Public Property CompStop() As Boolean
            Get
                Return BlnCls_StopFlag
            End Get
            Set(ByVal value As Boolean)
                BlnCls_StopFlag = value
            End Set
        End Property
#End Region

#Region "処理"
        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：IsFileOk( _
        '　機能　　　 ：指定されたIndexのファイル情報があり、存在するかをチェックする。
        '　機能　　　 ：
        '　戻り値　　 ：ファイル情報あり, かつファイルが存在する: True, それ以外：False
        '　引数　　　 ：IntVal_Index : 処理対象データのIndex
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Function IsFileOk(ByVal IntVal_Index As Integer) As Boolean
            Dim BlnRet As Boolean = False

            Try
                ' An index other than 0 or 1 throws and is caught, giving False. True needs both a
                ' FileInfo in the slot and a file that exists on disk.
                If Cls_File(IntVal_Index) Is Nothing = False Then
                    If Cls_File(IntVal_Index).Exists = True Then
                        BlnRet = True
                    End If
                End If
            Catch ex As Exception
            End Try

            Return BlnRet
        End Function
        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：IsEqualFile( _
        '　機能　　　 ：２ファイルのデータが一致するかチェックする
        '　機能　　　 ：
        '　戻り値　　 ：True:一致している False:一致していない
        '　引数　　　 ：
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Function IsEqualFile() As Boolean
            Dim BlnRet As Boolean = False

            Return BlnRet
        End Function

#End Region

#Region "ファイル比較時コールバック"
        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：OneFileCompEvent( _
        '　機能　　　 ：２つのファイルデータを比較する処理中に呼ばれる
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：sender: イベントの発生したオブジェクト
        '　　　　　　 ：e     : 
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Private Sub OneFileCompEvent(ByVal sender As Object, _
                                     ByVal e As CYRIBEXFileComp.CYRIBEXFileCompEventArgs)
            Try

                ' A stop request is passed back through the event argument, so the comparison ends
                ' at the comparer's next progress report.
                If BlnCls_StopFlag = True Then
                    e.CompStop = True
                Else
                    If Cls_LabelCounter(0) Is Nothing = False Then
                        ' Only counter label 0 is used, and it shows progress as compared/total.
                        ' For example, 1024 of 4096 reads "1024/4096", without thousands
                        ' separators.
                        Cls_LabelCounter(0).Text = e.CompSize.ToString & "/" & e.AllSize.ToString
                        System.Windows.Forms.Application.DoEvents()
                    End If
                End If

            Catch ex As Exception
            End Try
        End Sub

#End Region

    End Class
#End Region

#End Region

    Partial Public Class Main_Comp

#Region "クラス変数"
        ''' <summary>
        ''' Parallel by index: label n shows counter n. The arrays have to be allocated before any
        ''' counter method is called, or each call fails inside its Catch and does nothing.
        ''' </summary>
        Private Cls_LabelCounter() As Label                 'ラベルカウンター
        Private IntCls_LabelCounter() As Long               'カウンター
        Private Cls_SenderForm As Form                      'ラベルカウンター・プログレスバーの表示先画面
#End Region

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：SetLabelCounter( _
        '　機能　　　 ：カウンターラベルに文字列を設定する
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：IntVal_Index   : カウンターラベル設定対象ラベルのインデックス
        '　　　　　　 ：StrVal_Text    : 表示する文字列
        '　　　　　　 ：BlnVal_Doevents: DoEvents()を実行する場合:True, 実行しない場合:False
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Sub SetLabelCounter(ByVal IntVal_Index As Integer, _
                                   ByVal StrVal_Text As String, _
                                   Optional ByVal BlnVal_Doevents As Boolean = False)
            Try
                If Cls_LabelCounter(IntVal_Index) Is Nothing = False Then
                    ' While the form is minimized, the text is left stale but DoEvents still runs
                    ' when requested. If SenderForm is Nothing, the exception is caught, so
                    ' neither the text nor DoEvents happens.
                    If Cls_SenderForm.WindowState <> FormWindowState.Minimized Then
                        Cls_LabelCounter(IntVal_Index).Text = StrVal_Text
                    End If

                    If BlnVal_Doevents = True Then
                        Application.DoEvents()
                    End If
                End If
            Catch ex As Exception
            End Try
        End Sub

        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：SetCountAndLabelCounter( _
        '　機能　　　 ：カウンター変数を＋１し、設定されているラベルカウンターに表示をする
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：IntVal_Index : カウンターラベル設定対象ラベルのインデックス
        '　　　　　　 ：BlnVal_DispSkip : ラベル表示をパスする場合:True, 表示する場合:False(初期false)
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Sub SetCountAndLabelCounter(ByVal IntVal_Index As Integer, _
                                           Optional ByVal BlnVal_DispSkip As Boolean = False)
            Try
                ' The count always advances. BlnVal_DispSkip only decides whether the label is
                ' refreshed, and when it is skipped DoEvents still runs, so the form stays
                ' responsive either way.
                IntCls_LabelCounter(IntVal_Index) += 1
                If BlnVal_DispSkip = False Then
                    SetLabelCounter(IntVal_Index, Format(IntCls_LabelCounter(IntVal_Index), "#,0"), True)
                Else
                    Application.DoEvents()
                End If
            Catch ex As Exception
            End Try
        End Sub
        '---------------------------------------------------------------------------------------------------------------------------
        '　メソッド   ：SetNotCountAndLabelCounter( _
        '　機能　　　 ：カウンター変数をそのままで、設定されているラベルカウンターに表示をする
        '　機能　　　 ：
        '　戻り値　　 ：
        '　引数　　　 ：IntVal_Index : カウンターラベル設定対象ラベルのインデックス
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Sub SetNotCountAndLabelCounter(ByVal IntVal_Index As Integer)
            Try
                ' Redraws the current count without changing it, for example to bring a label up
                ' to date after display was skipped.
                SetLabelCounter(IntVal_Index, Format(IntCls_LabelCounter(IntVal_Index), "#,0"), True)
            Catch ex As Exception
            End Try
        End Sub

#Region "イベントSTRUCT"
        '---------------------------------------------------------------------------------------------------------------------------
        '　クラス     ：CYRIBEX_SORT_FILE_LIST_INFO
        '　機能　　　 ：ソート終了を通知するイベントクラス
        '　機能　　　 ：
        '　備考　　　 ：
        '---------------------------------------------------------------------------------------------------------------------------
        Public Class CYRIBEX_SORT_FILE_LIST_INFO
            ''' <summary>
            ''' Delegate that runs the sort. The caller fills Cls_Label, and Cls_FileList receives
            ''' the sorted list.
            ''' </summary>
            Public Delegate_SortFileList As SortFileList_Invoke = Nothing           'ラベル表示用画面移譲関数
            Public Cls_FileList As ArrayList = Nothing                   '[Out]ソート済みのファイル一覧
            Public Cls_Label As Label = Nothing
        End Class

#End Region
        '表示する文字列
        '-------------------------------------------------------------------------------
        '引数：IntVal_No：増減したいラベル
        '　　：StrVal_Test:表示するテキスト
        Public Delegate Sub SetLable_Invoke(ByVal IntVal_No As Integer, _
                                            ByVal StrVal_Test As String)

        'ファイルソート開始時
        '-------------------------------------------------------------------------------
        '機能：ファイルソート開始する
        '引数：ClsRef_FileInfo:ソートしたい対象配列
        '　　：IntVal_SortStyle: ソートしたい順番
        '　　：IntVal_ComparisonType:比較する場合の区別
        Public Delegate Sub SortFileList_Invoke(ByRef ClsRef_FileInfo As ArrayList, _
                                                ByVal IntVal_SortStyle As Cls_Main.Main_Comp_FileListSort_FileInfo.CYRIBEX_FILE_SEARCH_SORT_STYLE, _
                                                ByVal IntVal_ComparisonType As System.StringComparison, _
                                                ByRef ClsRef_Lable As Label)

    End Class

    Partial Public Class Main_ShareList
        Implements IDisposable
#Region "クラス変数定義"
#End Region

        'コンストラクタ
        Public Sub New()
            MyBase.New()
            Try
                ' Starts with an empty list, so ShareList is not Nothing until Dispose runs or the
                ' setter assigns Nothing.
                Cls_ShareItemList = New ArrayList()
            Catch ex As Exception
            End Try
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                '管理領域解放
                If Cls_ShareItemList Is Nothing = False Then
                    Cls_ShareItemList.Clear()
                    Cls_ShareItemList = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

#Region "プロパティ"
        Public Property ShareList() As ArrayList
            Get
                Return Cls_ShareItemList
            End Get
            Set(ByVal value As ArrayList)
                ' Replaces the list outright and accepts Nothing. Dispose checks for Nothing
                ' before clearing, so either state is handled there.
                Cls_ShareItemList = value
            End Set
        End Property

#End Region

    End Class
End Class
