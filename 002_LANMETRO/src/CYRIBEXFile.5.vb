' Matches strings against patterns that use "*" and "?", defines settings and result types for a
' file search, and totals the size of a folder tree. SearchWcString splits the pattern into
' literal and wildcard tokens. It then tries start positions from left to right, backtracks into
' the last "*" when a later token lands in the wrong place, and returns the matched range.
' FindDataW has a fixed sequential Unicode layout so that the declared FindFirstFileW call can
' fill it. CYRIBEXFolderSize.GetFolderSize checks the folder, attaches the caller's handlers and
' runs GetFileList on a new CYRIBEXFile with three callbacks: the file and folder callbacks update
' shared counters, refresh a display control and raise events, and the end callback raises the end
' event and detaches the handlers. The stop flag and each event's SearchStop are read inside those
' callbacks, so a stop request takes effect at the next file or folder found.
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class CYRIBEXFile

    ''' <summary>
    ''' 文字列がワイルドカードを使った判別を行う
    ''' </summary>
    ''' <param name="StrVal_SourceString">判別文字列</param>
    ''' <param name="StrVal_SearchString">ワイルドカード？*付き文字列</param>
    ''' <param name="IntRef_StartPoint">判別開始位置(初期値0)</param>
    ''' <param name="IntRef_EndPoint">判別終了位置</param>
    ''' <param name="IntVal_SearchStartPoint">検索する文字列の開始位置(初期値全て)</param>
    ''' <param name="BlnVal_LageSmallStringEqual">大文字小文字区別しない=true,する=false</param>
    ''' <returns>真・偽</returns>
    Private Function SearchWcString(ByVal StrVal_SourceString As String,
                                    ByVal StrVal_SearchString As String,
                                    ByRef IntRef_StartPoint As Integer,
                                    ByRef IntRef_EndPoint As Integer,
                                    Optional ByVal IntVal_SearchStartPoint As Integer = 0,
                                    Optional ByVal BlnVal_LageSmallStringEqual As Boolean = False) As Boolean

        ' Stays False unless a full match is found. Any exception inside the Try is caught and
        ' leaves it False. The ByRef start and end points are written only on success, so on
        ' failure the caller's values are left as they were.
        Dim BlnL_RetRange As Boolean = False
        Try

            ' An empty or Nothing source or pattern returns False at once.
            If StrVal_SourceString Is Nothing OrElse StrVal_SourceString.Length = 0 Then Exit Try
            If StrVal_SearchString Is Nothing OrElse StrVal_SearchString.Length = 0 Then Exit Try
            Dim StrL_Target As String = StrVal_SourceString
            Dim IntL_StrTargetLen As Integer = StrL_Target.Length
            Dim StrL_Search As String = StrVal_SearchString
            Dim StrL_SearchStrArr() As String = Nothing
            Dim IntL_SearchStrArrCnt As Integer = 0
            Dim StrL_NotWcString As String = ""
            Dim IntL_SourceSearchStartPos As Integer
            ' When set, no later start position can match and the retry loop stops. A failure
            ' without it lets the loop try again from a further position.
            Dim BlnL_BreakErr As Boolean

            ' The source index is the current position in the working copy of the source. The
            ' search index is the token being matched.
            Dim IntL_SourceIndex As Integer
            Dim IntL_SearchIndex As Integer

            Dim IntL_SearchToWork As Integer

            Dim BlnL_SorceCheck As Boolean

            Dim I_SourceIndxWork As Integer

            ' The last "*" met in this pass: the index of the token after it (-1 when none) and the
            ' source position where that token's match begins.
            Dim IntL_StarIndex As Integer
            Dim IntL_StarPoint As Integer
            ' BlnL_AfterStar is True while the next literal may be found further ahead because a
            ' "*" precedes it, and it is cleared once that literal is found. BlnL_Miss marks a
            ' token that matched in the wrong place and triggers the backtrack at the end of the
            ' token loop.
            Dim BlnL_AfterStar As Boolean
            Dim BlnL_Miss As Boolean

            '==============================
            '検索文字列に**が残存すれば*にまとめる。
            '残存しなければ途中でループから抜ける
            '==============================
            Do '検索文字列残存チェックループ
                ' Replace does not rescan its own output, so "****" becomes "**" in one pass and
                ' "*" in the next. The loop repeats until the length stops shrinking, which
                ' collapses any run of stars to one: "a****b" becomes "a**b", then "a*b", then is
                ' unchanged and the loop exits.
                IntL_SearchToWork = StrL_Search.Length
                StrL_Search = StrL_Search.Replace("**", "*")
                If StrL_Search.Length = IntL_SearchToWork Then
                    Exit Do
                End If
            Loop

            '==============================
            '大文字・小文字を区別しないのなら全て大文字にする
            '==============================
            If BlnVal_LageSmallStringEqual Then
                ' With both strings upper-cased, the literal IndexOf lookups no longer depend on
                ' letter case.
                StrL_Target = StrL_Target.ToUpper
                StrL_Search = StrL_Search.ToUpper
            End If
            '==============================
            '検索文字をワイルドカードで分け配列に格納する
            '==============================
            Dim I_SearchCnt As Integer
            ' Each "*" and "?" becomes its own entry, and every run of other characters becomes
            ' one literal entry. For example, "ab?c*d" gives ["ab", "?", "c", "*", "d"].
            For I_SearchCnt = 0 To StrL_Search.Length - 1
                Dim StrL_SearchOneChar As String = StrL_Search.Substring(I_SearchCnt, 1)
                If StrL_SearchOneChar = "*" OrElse
                   StrL_SearchOneChar = "?" Then
                    ' Any pending literal is stored before the wildcard, so the entries keep the
                    ' order of the pattern.
                    If Not StrL_NotWcString = "" Then
                        ReDim Preserve StrL_SearchStrArr(IntL_SearchStrArrCnt)
                        StrL_SearchStrArr(IntL_SearchStrArrCnt) = StrL_NotWcString
                        IntL_SearchStrArrCnt = IntL_SearchStrArrCnt + 1
                    End If
                    ReDim Preserve StrL_SearchStrArr(IntL_SearchStrArrCnt)
                    StrL_SearchStrArr(IntL_SearchStrArrCnt) = StrL_SearchOneChar
                    IntL_SearchStrArrCnt = IntL_SearchStrArrCnt + 1
                    StrL_NotWcString = ""
                Else
                    StrL_NotWcString = StrL_NotWcString & StrL_SearchOneChar
                End If
            Next
            ' The literal after the last wildcard is flushed here. Without this step, the ".txt"
            ' of "*.txt" or a pattern with no wildcard at all would never reach the array.
            If Not StrL_NotWcString = "" Then
                ReDim Preserve StrL_SearchStrArr(IntL_SearchStrArrCnt)
                StrL_SearchStrArr(IntL_SearchStrArrCnt) = StrL_NotWcString
                IntL_SearchStrArrCnt = IntL_SearchStrArrCnt + 1
            End If

            '==============================
            '判別の開始
            '==============================
            '戻り初期設定
            IntL_SourceIndex = IntVal_SearchStartPoint
            ' IntVal_SearchStartPoint sets where the first pass starts. Characters before it are
            ' never examined.
            BlnL_BreakErr = False
            IntL_SourceSearchStartPos = 0
            Do ' メインループ
                '==============================
                'BlnL_SorceCheck=true 検索文字を全て見つけた
                '               =false 見つからない検索文字があった
                '==============================
                BlnL_SorceCheck = True
                ' Remembers the start of this pass. It becomes IntRef_StartPoint on success and
                ' tells the end of the loop whether the pass consumed anything.
                IntL_SourceSearchStartPos = IntL_SourceIndex
                ' The "*" state is reset each pass, so backtracking never returns to a "*" met
                ' from an earlier start position.
                IntL_StarIndex = -1
                BlnL_AfterStar = False
                ' The retry loop ends with False once the start position is past the end of the
                ' source.
                If IntL_SourceIndex > IntL_StrTargetLen Then
                    Exit Do
                End If
                ' The loop variable is reassigned when backtracking, so this For can revisit
                ' earlier tokens. Its upper bound is read once, and the token array does not
                ' change while matching.
                For IntL_SearchIndex = 0 To StrL_SearchStrArr.Length - 1
                    BlnL_Miss = False
                    Select Case StrL_SearchStrArr(IntL_SearchIndex) '検索条件文字
                        Case "?"
                            ' "?" consumes exactly one character and needs one to exist. For a
                            ' 3-character source, "?" at position 3 fails and also ends the
                            ' search.
                            If IntL_StrTargetLen >= IntL_SourceIndex + 1 Then
                                IntL_SourceIndex = IntL_SourceIndex + 1
                                '検索元の先頭が進んだ状態
                            Else
                                BlnL_SorceCheck = False
                                BlnL_BreakErr = True
                                Exit For
                            End If
                        Case "*"
                            '検索元の先頭を進めることなく次に処理順を変える
                            IntL_StarIndex = IntL_SearchIndex + 1
                            IntL_StarPoint = IntL_SourceIndex
                            BlnL_AfterStar = True
                        Case Else '＊・？以外なら
                            ' Literal tokens are looked up with IndexOf from the current position.
                            ' Only a literal after "*" may lie further ahead; any other must start
                            ' at the current position. On success the position moves past the
                            ' token. For example, "bc" found at index 3 moves the position to 5.
                            I_SourceIndxWork = StrL_Target.IndexOf(StrL_SearchStrArr(IntL_SearchIndex), IntL_SourceIndex)
                            ' A missing first token stops the whole search, because searching from
                            ' any later position cannot find it either. For a later token, the
                            ' next pass simply starts from the position this pass reached.
                            If I_SourceIndxWork = -1 Then
                                '指定文字が見つからない場合
                                If IntL_SearchIndex = 0 Then
                                    '先頭の検索文字が見つからないのなら終了
                                    BlnL_BreakErr = True
                                End If
                                BlnL_SorceCheck = False
                                Exit For
                            Else
                                '見つかった場合
                                If BlnL_AfterStar Then
                                    ' The "*" takes the characters skipped to reach the literal.
                                    IntL_StarPoint = IntL_StarPoint + I_SourceIndxWork - IntL_SourceIndex
                                    BlnL_AfterStar = False
                                ElseIf I_SourceIndxWork <> IntL_SourceIndex Then
                                    ' A literal with no "*" directly before it must begin exactly
                                    ' at the current position. For example, pattern "abc" on
                                    ' "xabc" finds "abc" at 1 while the position is 0; that is a
                                    ' miss, and with no "*" to widen, the search ends False.
                                    BlnL_Miss = True
                                End If
                                ' The position moves past the matched literal, so the next token
                                ' is checked right after it.
                                IntL_SourceIndex = I_SourceIndxWork + StrL_SearchStrArr(IntL_SearchIndex).Length
                            End If
                    End Select  '＊・？以外なら
                    ' The whole name must be used up unless the pattern ends with "*".
                    If IntL_SearchIndex = StrL_SearchStrArr.Length - 1 AndAlso StrL_SearchStrArr(IntL_SearchIndex) <> "*" AndAlso IntL_SourceIndex <> IntL_StrTargetLen Then
                        BlnL_Miss = True
                    End If
                    If BlnL_Miss Then
                        ' Without a "*" before, nothing else can fit. Otherwise that "*" takes one
                        ' character more and the tokens after it are checked again.
                        IntL_StarPoint = IntL_StarPoint + 1
                        ' A StarPoint beyond the source end means the "*" cannot take any more
                        ' characters.
                        If IntL_StarIndex = -1 OrElse IntL_StarPoint > IntL_StrTargetLen Then
                            BlnL_SorceCheck = False
                            BlnL_BreakErr = True
                            Exit For
                        End If
                        IntL_SourceIndex = IntL_StarPoint
                        ' Setting the index to StarIndex - 1 lets Next step to the token right
                        ' after the "*". BlnL_AfterStar lets that literal float forward again.
                        IntL_SearchIndex = IntL_StarIndex - 1
                        BlnL_AfterStar = True
                    End If
                Next
                '判別終了
                '==============================
                'BlnL_BreakErr:これ以上検索しても見つからない
                '==============================
                If BlnL_SorceCheck Then
                    '判別終了
                    BlnL_RetRange = True
                    ' The end point is the position after the last consumed token, not always the
                    ' source end. For example, "a*" on "abc" returns start 0 and end 1, because a
                    ' trailing "*" consumes nothing.
                    IntRef_StartPoint = IntL_SourceSearchStartPos
                    IntRef_EndPoint = IntL_SourceIndex
                    Exit Do
                End If
                If BlnL_BreakErr Then
                    Exit Do
                End If
                ' The position never falls below the start of the pass: "?" and literals move it
                ' forward, and a backtrack sets it to StarPoint, which is at or after the start.
                ' Bumping it when nothing was consumed therefore makes every retry begin further
                ' on, and the loop ends once the start passes the source length.
                If IntL_SourceSearchStartPos = IntL_SourceIndex Then
                    IntL_SourceIndex = IntL_SourceIndex + 1
                End If
            Loop  'メインループ
        Catch ex As Exception
        End Try
        ' True only when some start position matched every token.
        Return BlnL_RetRange

    End Function
    ''' <summary>
    ''' ファイルのコールバック関数用データクラス&lt;br/&gt;
    ''' </summary>
    Public Class NSDFILE_GET_INFO_2

        ''' <summary>
        ''' ファイル一覧(ファイル・ディレクトリ・リンク情報が入り)&lt;/br/&gt;
        ''' </summary>
        Public FileList As GetFileListAll
        ''' <summary>
        ''' ファイル情報
        ''' </summary>
        Public ClsFileGetInfo As FILE_GET_INFO

    End Class
    ''' <summary>
    ''' FILE_GET_INFO(ファイル・フォルダー情報クラス)
    ''' </summary>
    Public Class FILE_GET_INFO
        ''' <summary>
        ''' 返すファイル・フォルダーの条件 (RecurselateUpで設定)
        ''' </summary>
        Public Int_Attributes As FileAttributes = CType(0, FileAttributes)
        ''' <summary>
        ''' 除外するファイル・フォルダーの条件 (RecurselateUpで設定)
        ''' </summary>
        Public Int_NotAttributes As FileAttributes = FileAttributes.System
        ''' <summary>
        ''' ディレクトリを除外するよう設定された場合、除外するディレクトリを指定(RecurselateUpで設定)
        ''' </summary>
        Public Int_NotCheckFolderAttributes As FileAttributes = FileAttributes.System
        ''' <summary>
        ''' 検索パス (元データでの設定)
        ''' </summary>
        Public Str_Path As String = Nothing
        ''' <summary>
        ''' 検索条件 (文字列)(元データでの設定)(RecurselateUpで設定)
        ''' </summary>
        Public Str_SearchPattern() As String = Nothing
        ''' <summary>
        ''' 検索条件(FindFirstFileWに渡す文字列の設定方法)(RecurselateUpで設定)
        ''' </summary>
        Public Int_SearchPatternStyle As Integer = 0
        ''' <summary>
        ''' サブフォルダーを探すかを設定する真・偽&lt;br/&gt;(元データでの設定)
        ''' </summary>
        Public Bln_SubFolder As Boolean = False
        ''' <summary>
        ''' サブフォルダーを探す場合、何段検索するか 
        ''' (元データでの設定)
        ''' </summary>
        ''' <value>0=全ての階層
        ''' 1以上=指定段までの階層</value>
        Public Int_SubFolderCheckCount As Integer = 1
        ''' <summary>
        ''' フォルダーにアクセスするのならtrueを指定
        ''' (元データでの設定)
        ''' </summary>
        Public Bln_AccessFolder As Boolean = True

        ''' <summary>
        ''' サイズ範囲で選択してから見つけたファイルをリストに追加するか 
        ''' (元データでの設定)&lt;br/&gt;
        ''' Bln_GetFileList_SelectFileSize=trueなら
        ''' 　Int_GetFileList_SelectFileSize_Style=0
        ''' 　　&lt;以上
        ''' 　　 Int_GetFileList_SelectFileSize_Size
        ''' 　　&lt;=以上
        ''' 　　 Int_GetFileList_SelectFileSize_Size
        ''' 　　=と等しい
        ''' 　　 Int_GetFileList_SelectFileSize_Size
        ''' 　　&lt; 未満
        ''' 　　 Int_GetFileList_SelectFileSize_Size
        ''' </summary>
        Public Bln_GetFileList_SelectFileSize As Boolean
        ''' <summary>
        ''' サイズをBln_GetFileList_SelectFileSizeで指定されている値のうち、
        ''' どの値と比較するかを指定する
        ''' </summary>
        Public Int_GetFileList_SelectFileSize_Style As Integer
        ''' <summary>
        ''' サイズをBln_GetFileList_SelectFileSizeで指定されている値で境界bytes
        ''' </summary>
        Public Int_GetFileList_SelectFileSize_Size As Integer
        ''' <summary>
        ''' 日付範囲で比較する基準日
        ''' (元データでの設定)
        ''' </summary>
        Public Date_GetFileList_GetDate_StdYMD As Date
        ''' <summary>
        ''' 日付範囲で選択してから見つけたファイルをリストに追加するか 
        ''' (元データでの設定)
        ''' </summary>
        Public Bln_GetFileList_GetDate As Boolean
        ''' <summary>
        ''' 日付範囲での比較を何で行うか
        ''' </summary>
        Public Int_GetFileList_GetDate_Kind As Integer
        ''' <summary>
        ''' 日の曜日を比較条件に入れるか->Int_GetFileList_GetDate_Kind(1=入れる)
        ''' </summary>
        Public Int_GetFileList_GetDate_Style As Integer
        ''' <summary>
        ''' 月を比較条件に入れるか->Int_GetFileList_GetDate_Kind(2=入れる)
        ''' </summary>
        Public Int_GetFileList_GetDate_Style_Month As Integer
        ''' <summary>
        ''' 日をを比較条件に入れるか->Int_GetFileList_GetDate_Kind(3=入れる)
        ''' </summary>
        Public Int_GetFileList_GetDate_Style_Day As Integer
        ''' <summary>
        ''' 日付の開始年月日
        ''' </summary>
        Public Date_GetFileList_GetDate_Style_StartYMD As Date
        ''' <summary>
        ''' 日付の終了年月日
        ''' </summary>
        Public Date_GetFileList_GetDate_Style_EndYMD As Date
        ''' <summary>
        ''' 呼び出し元のフォルダー情報をコピーして返す(RecurselateUpで設定)
        ''' </summary>
        Public Bln_AddRange As Boolean = False

        ''' <summary>
        ''' 呼び出し元の情報 CYRIBEXFile型以外なら設定なしとみなされる
        ''' </summary>
        Public Obj_Sender As Object = Nothing

        ''' <summary>
        ''' フォルダを検索する場合、クラス№で分岐するかどうか(RecurselateUpで設定)
        ''' </summary>
        Public Bln_ClassNoCheck As Boolean = False
        ''' <summary>
        ''' クラス№(RecurselateUpで設定)
        ''' </summary>
        Public Int_ClassNo As Integer = 0
        ''' <summary>
        ''' Reads and writes Obj_Sender directly, so the property and the field always hold the same
        ''' value.
        ''' </summary>
        Public Property Sender() As Object
            Get
                Return Obj_Sender
            End Get
            Set(value As Object)
                Obj_Sender = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' ドライブ情報クラス(ユーザー定義)
    ''' </summary>
    Public Class CYRIBEXDriveInfo
        ''' <summary>
        ''' ドライブの種類
        ''' </summary>
        Public DriveType As CYRIBEXFile.CYRIBEX_DRIVE_TYPE = CYRIBEXFile.CYRIBEX_DRIVE_TYPE.Unknown
        ''' <summary>
        ''' ファイルシステムの種類
        ''' </summary>
        Public DriveFormat As String = Nothing
        ''' <summary>
        ''' ドライブ名
        ''' </summary>
        Public DriveName As String = Nothing
    End Class
    ''' <summary>
    ''' ファイルとフォルダーの検索を行うためのWin32APIよりファイル名を取得(unicode)
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1, CharSet:=CharSet.Unicode)>
    Public Class FindDataW
        ''' <summary>
        ''' ファイルの属性を格納する
        ''' </summary>
        Public fileAttributes As Integer = 0
        ''' <summary>
        ''' ファイルの作成日時を格納する（下位ビット）
        ''' </summary>
        Public creationTime_lowDateTime As Integer = 0
        ''' <summary>
        ''' ファイルの作成日時を格納する（上位ビット）
        ''' </summary>
        Public creationTime_highDateTime As Integer = 0
        ''' <summary>
        ''' ファイルの最終アクセス日時を格納する（下位ビット）
        ''' </summary>
        Public lastAccessTime_lowDateTime As Integer = 0
        ''' <summary>
        ''' ファイルの最終アクセス日時を格納する（上位ビット）
        ''' </summary>
        Public lastAccessTime_highDateTime As Integer = 0
        ''' <summary>
        ''' ファイルの最終書き込み日時を格納する（下位ビット）
        ''' </summary>
        Public lastWriteTime_lowDateTime As Integer = 0
        ''' <summary>
        ''' ファイルの最終書き込み日時を格納する（上位ビット）
        ''' </summary>
        Public lastWriteTime_highDateTime As Integer = 0
        ''' <summary>
        ''' ファイルの全サイズを格納する(上位ビット)
        ''' </summary>
        Public nFileSizeHigh As Integer = 0
        ''' <summary>
        ''' ファイルの全サイズを格納する(下位ビット)
        ''' </summary>
        Public nFileSizeLow As Integer = 0
        ''' <summary>
        ''' 将来は使用しない
        ''' </summary>
        Public dwReserved0 As Integer = 0
        ''' <summary>
        ''' 将来は使用しない
        ''' </summary>
        Public dwReserved1 As Integer = 0
        ''' <summary>
        ''' 取得したファイル・ディレクトリ名を保存する
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public fileName As String = Nothing
        ''' <summary>
        ''' 古い書式の名前（8.3形式）
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)>
        Public alternateFileName As String = Nothing
    End Class
    ''' <summary>
    ''' Win32API呼び出しの為の関数
    ''' </summary>
    Public Class FindDataLib


        ''' <summary>
        ''' GetFileListのファイルとフォルダーの検索を行うためのWin32API・関数定義
        ''' </summary>
        ''' <param name="fileName">検索するファイル名・フォルダー名</param>
        ''' <param name="findFileData">検索したファイルがオブジェクトデータに返ります</param>
        ''' <returns>検索に使用するハンドルを返します。</returns>
        Public Declare Unicode Function FindFirstFileW Lib "Kernel32.dll" (ByVal fileName As String, <[In], Out> ByVal findFileData As FindDataW) As IntPtr
    End Class
    ''' <summary>
    ''' フォルダーサイズを取得する関数をまとめたクラス
    ''' </summary>
    Partial Public Class CYRIBEXFolderSize
        Implements IDisposable

        ''' <summary>
        ''' ファイル発見イベントの登録中のハンドラー
        ''' </summary>
        Private IntCls_Instance_Event_GetFolderSizeOneAdd As FolderSizeEventHandler = Nothing
        ''' <summary>
        ''' フォルダー発見イベントの登録中のハンドラー
        ''' </summary>
        Private IntCls_Instance_Event_GetFolderSizeOneFolderAdd As FolderSizeEventHandler = Nothing
        ''' <summary>
        ''' 終了イベントの登録中のハンドラー
        ''' </summary>
        Private IntCls_Instance_Event_GetFolderSizeEnd As FolderSizeEventHandler = Nothing
        ''' <summary>
        ''' フォルダー確認用クラス
        ''' </summary>
        Private Cls_File As CYRIBEXFile = New CYRIBEXFile
        ''' <summary>
        ''' フォルダー容量取得ファイル・フォルダー検索クラス
        ''' </summary>
        Private Cls_FileAndFolder_GetList As CYRIBEXFile = Nothing
        ''' <summary>
        ''' フォルダーサイズの取得状態
        ''' </summary>
        Private IntCls_GetFolderSizeRun As Integer = 0
        ''' <summary>
        ''' フォルダーサイズの取得を中止するならTrue
        ''' </summary>
        Private BlnCls_StopGetFolderSize As Boolean = False
        ''' <summary>
        ''' 表示するコントロール情報
        ''' </summary>
        Private FolderSize_Control As CYRIBEX_Asynchronization_DispControl = Nothing
        ''' <summary>
        ''' ファイル数
        ''' </summary>
        Private LngCls_FileCount As Long = 0
        ''' <summary>
        ''' フォルダー数
        ''' </summary>
        Private LngCls_FolderCount As Long = 0
        ''' <summary>
        ''' フォルダーサイズ
        ''' </summary>
        Private LngCls_FolderSize As Long = 0
        ''' <summary>
        ''' 終了状態
        ''' </summary>
        Private IntCls_EndStyle As CYRIBEXFolderSize_EndStyle = CYRIBEXFolderSize_EndStyle.NoErr

        ''' <summary>
        ''' フォルダーサイズの取得が終了した時のイベント
        ''' </summary>
        Public Event Event_GetFolderSizeEnd As FolderSizeEventHandler
        ''' <summary>
        ''' 一つのファイルを発見したイベント
        ''' </summary>
        Public Event Event_GetFolderSizeOneAdd As FolderSizeEventHandler
        ''' <summary>
        ''' 一つのフォルダを発見したイベント
        ''' </summary>
        Public Event Event_GetFolderSizeOneFolderAdd As FolderSizeEventHandler

        ''' <summary>
        ''' 使用中のクラスを破棄する
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' Both CYRIBEXFile instances are disposed and their fields cleared, so a second call
            ' finds them Nothing and does nothing. Exceptions are swallowed.
            Try
                If Cls_FileAndFolder_GetList Is Nothing = False Then
                    Cls_FileAndFolder_GetList.Dispose()
                    Cls_FileAndFolder_GetList = Nothing
                End If
                If Cls_File Is Nothing = False Then
                    Cls_File.Dispose()
                    Cls_File = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' フォルダーサイズの取得中か、していないか,中止要求中かの取得を返す
        ''' </summary>
        Public ReadOnly Property IsGetFolderSizeRunning() As CYRIBEXFile.CYRIBEX_File_Run_Style
            Get
                ' Casts the stored integer to the run-style enum. GetFolderSize sets it to
                ' Running, and either its failure path or the end callback sets it back to Stop.
                Return CType(IntCls_GetFolderSizeRun, CYRIBEXFile.CYRIBEX_File_Run_Style)
            End Get
        End Property
        ''' <summary>
        ''' フォルダーサイズの取得を中止するときTrueを指定
        ''' </summary>
        Public Property StopGetFolderSize() As Boolean
            Get
                Return BlnCls_StopGetFolderSize
            End Get
            Set(ByVal value As Boolean)
                ' A True value is read by the next file or folder callback, which then asks the
                ' search object to stop and records UserStop. GetFolderSize resets the flag to
                ' False at its start, so a stop set before a run is discarded.
                BlnCls_StopGetFolderSize = value
            End Set
        End Property
        ''' <summary>
        ''' フォルダーサイズ取得の終了状態に対応するメッセージを返す
        ''' </summary>
        Public Function GetEndStyleMsg(ByVal IntVal_EndStyle As CYRIBEXFolderSize_EndStyle) As String
            ' This default is returned for any end style not listed below, and also if the Select
            ' throws.
            Dim StrL_EndMsg As String = "不明なエラーで終了しました。"
            Try
                Select Case IntVal_EndStyle
                    Case CYRIBEXFolderSize_EndStyle.NoErr
                        StrL_EndMsg = "フォルダーサイズを取得しました。"
                    Case CYRIBEXFolderSize_EndStyle.Running
                        StrL_EndMsg = "フォルダーサイズの取得中です。"
                    Case CYRIBEXFolderSize_EndStyle.ErrStop
                        StrL_EndMsg = "フォルダーサイズの取得中にエラーが発生しました。"
                    Case CYRIBEXFolderSize_EndStyle.UserStop
                        StrL_EndMsg = "フォルダーサイズの取得を中止しました。"
                    Case CYRIBEXFolderSize_EndStyle.NotSourceFolder
                        StrL_EndMsg = "サイズを取得するフォルダーがありません。"
                End Select
            Catch ex As Exception
            End Try
            Return StrL_EndMsg
        End Function
        ''' <summary>
        ''' フォルダーのサイズを取得する
        ''' </summary>
        ''' <param name="StrVal_Folder">取得するフォルダーのルートパス</param>
        ''' <param name="BlnVal_SubFolder">サブフォルダーも検索するならTrue,しないならFalse</param>
        Public Function GetFolderSize(ByVal StrVal_Folder As String,
                                      ByVal BlnVal_SubFolder As Boolean,
                                      ByVal EventVal_GetFolderSizeOneAdd As FolderSizeEventHandler,
                                      ByVal EventVal_GetFolderSizeOneFolderAdd As FolderSizeEventHandler,
                                      ByVal EventVal_GetFolderSizeEnd As FolderSizeEventHandler,
                                      ByVal Val_Control As CYRIBEX_Asynchronization_DispControl) As Boolean

            ' BlnL_RetVal holds GetFileList's result and stays False for a missing folder or an
            ' exception. BlnL_ListCreated records whether this run created a search object, and
            ' that decides who raises the end event.
            Dim BlnL_RetVal As Boolean = False
            Dim BlnL_ListCreated As Boolean = False
            '実行中
            IntCls_GetFolderSizeRun = CYRIBEX_File_Run_Style.Running
            '中止切り替え
            BlnCls_StopGetFolderSize = False
            ' The end style starts as NoErr and changes only on the paths that set ErrStop,
            ' UserStop or NotSourceFolder.
            IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.NoErr

            Try
                ' Cls_File is used only for this existence check; the search itself runs on a
                ' separate object.
                If Cls_File.IsFolder(StrVal_Folder) = False Then
                    '指定フォルダーがない
                    IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.NotSourceFolder
                    Exit Try
                End If
                'サイズクリア
                LngCls_FolderSize = 0
                ' The totals are cleared only after the folder check. For a missing folder, the
                ' end event therefore carries whatever totals the previous run left.
                LngCls_FolderCount = 0
                LngCls_FileCount = 0

                'ファイル発見、フォルダー発見、終了イベント振り分け
                AddHandler_Event_GetFolderSizeOneAdd(EventVal_GetFolderSizeOneAdd)
                ' The handlers are attached before the search starts because the callbacks raise
                ' these events during GetFileList. Each one is detached again in the end callback
                ' or in the failure path below.
                AddHandler_Event_GetFolderSizeOneFolderAdd(EventVal_GetFolderSizeOneFolderAdd)
                AddHandler_Event_GetFolderSizeEnd(EventVal_GetFolderSizeEnd)
                'コントロール情報
                FolderSize_Control = Val_Control
                'フォルダー容量取得ファイル・フォルダー検索クラス
                If Cls_FileAndFolder_GetList Is Nothing = False Then
                    ' Any earlier search object is disposed and replaced, so each run starts with
                    ' a new CYRIBEXFile.
                    Cls_FileAndFolder_GetList.Dispose()
                    Cls_FileAndFolder_GetList = Nothing
                End If
                ' The callbacks use this object to request a stop and to release its collections
                ' at the end.
                Cls_FileAndFolder_GetList = New CYRIBEXFile
                ' Once this is set, the Finally block no longer raises the end event itself, even
                ' if GetFileList fails.
                BlnL_ListCreated = True
                'フォルダー容量取得スタート
                BlnL_RetVal = Cls_FileAndFolder_GetList.GetFileList(StrVal_Folder,
                                                        Nothing,
                                                        BlnVal_SubFolder,
                                                        CType(0, FileAttributes), CType(0, FileAttributes),
                                                        FileAttributes.System,
                                                        AddressOf GetFolderSize_OneFileCallBack,
                                                        AddressOf GetFolderSize_OneFolderCallBack,
                                                        AddressOf GetFolderSize_EndCallBack,
                                                        False)
            Catch ex As Exception
                ' An exception from the check, the setup or GetFileList marks the run as ErrStop.
                IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.ErrStop
            Finally
                ' On a True result the run stays Running and the handlers stay attached; the end
                ' callback releases them.
                If BlnL_RetVal = False Then
                    ' A False result with no other reason recorded counts as an error.
                    If IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.NoErr Then
                        IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.ErrStop
                    End If
                    ' When no search object was created in this run, because the folder was missing or
                    ' setup failed first, no end callback can run, so the end event is raised
                    ' here. The end handler is attached again because the early exit skipped the
                    ' registration above.
                    If BlnL_ListCreated = False Then
                        AddHandler_Event_GetFolderSizeEnd(EventVal_GetFolderSizeEnd)
                        ' For example, a missing folder gives end style NotSourceFolder. The
                        ' file-size slot is 0 because no single file is being reported.
                        Dim EvntL_FolderSize As New CYRIBEXFolderSizeEventArgs(LngCls_FileCount, 0, LngCls_FolderCount, LngCls_FolderSize, IntCls_EndStyle)
                        RaiseEvent Event_GetFolderSizeEnd(Me, EvntL_FolderSize)
                        EvntL_FolderSize = Nothing
                    End If
                    ' The handlers are detached even when the end event was not raised here, so a
                    ' later run does not deliver events to them.
                    RemoveHandler_Event_GetFolderSizeOneAdd()
                    RemoveHandler_Event_GetFolderSizeOneFolderAdd()
                    RemoveHandler_Event_GetFolderSizeEnd()
                    ' Marks the run as stopped for IsGetFolderSizeRunning.
                    IntCls_GetFolderSizeRun = CYRIBEX_File_Run_Style.Stop
                End If
            End Try

            Return BlnL_RetVal


        End Function

        ''' <summary>
        ''' ファイル発見イベントにハンドラーを登録する
        ''' </summary>
        ''' <param name="Ev">登録するハンドラー</param>
        Private Sub AddHandler_Event_GetFolderSizeOneAdd(ByVal Ev As FolderSizeEventHandler)
            ' Only the latest delegate is kept in the field, and the matching Remove detaches that
            ' one. A Nothing argument attaches nothing and leaves the field unchanged.
            Try
                If Ev Is Nothing = False Then
                    IntCls_Instance_Event_GetFolderSizeOneAdd = Ev
                    AddHandler Event_GetFolderSizeOneAdd, IntCls_Instance_Event_GetFolderSizeOneAdd
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' フォルダー発見イベントにハンドラーを登録する
        ''' </summary>
        ''' <param name="Ev">登録するハンドラー</param>
        Private Sub AddHandler_Event_GetFolderSizeOneFolderAdd(ByVal Ev As FolderSizeEventHandler)
            ' Same pattern as the file handler: the delegate is stored so it can be removed when
            ' the run ends.
            Try
                If Ev Is Nothing = False Then
                    IntCls_Instance_Event_GetFolderSizeOneFolderAdd = Ev
                    AddHandler Event_GetFolderSizeOneFolderAdd, IntCls_Instance_Event_GetFolderSizeOneFolderAdd
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' 終了イベントにハンドラーを登録する
        ''' </summary>
        ''' <param name="Ev">登録するハンドラー</param>
        Private Sub AddHandler_Event_GetFolderSizeEnd(ByVal Ev As FolderSizeEventHandler)
            ' Same pattern again. GetFolderSize's failure path calls this a second time to attach
            ' the end handler when the early exit skipped the first registration.
            Try
                If Ev Is Nothing = False Then
                    IntCls_Instance_Event_GetFolderSizeEnd = Ev
                    AddHandler Event_GetFolderSizeEnd, IntCls_Instance_Event_GetFolderSizeEnd
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' ファイル発見イベントのハンドラーを解除する
        ''' </summary>
        Private Sub RemoveHandler_Event_GetFolderSizeOneAdd()
            ' Clearing the field means a second call does nothing, so both the failure path and
            ' the end callback can call it.
            Try
                If IntCls_Instance_Event_GetFolderSizeOneAdd Is Nothing = False Then
                    RemoveHandler Event_GetFolderSizeOneAdd, IntCls_Instance_Event_GetFolderSizeOneAdd
                    IntCls_Instance_Event_GetFolderSizeOneAdd = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' フォルダー発見イベントのハンドラーを解除する
        ''' </summary>
        Private Sub RemoveHandler_Event_GetFolderSizeOneFolderAdd()
            ' Same removal pattern as the file handler.
            Try
                If IntCls_Instance_Event_GetFolderSizeOneFolderAdd Is Nothing = False Then
                    RemoveHandler Event_GetFolderSizeOneFolderAdd, IntCls_Instance_Event_GetFolderSizeOneFolderAdd
                    IntCls_Instance_Event_GetFolderSizeOneFolderAdd = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' 終了イベントのハンドラーを解除する
        ''' </summary>
        Private Sub RemoveHandler_Event_GetFolderSizeEnd()
            Try
                ' Same removal pattern. The field is cleared so that repeated removal is harmless.
                If IntCls_Instance_Event_GetFolderSizeEnd Is Nothing = False Then
                    RemoveHandler Event_GetFolderSizeEnd, IntCls_Instance_Event_GetFolderSizeEnd
                    IntCls_Instance_Event_GetFolderSizeEnd = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' GetFolderSizeでフォルダーの下のファイル一覧取得中に
        ''' ファイルが発見されたとき呼び出されるコールバック関数
        ''' </summary>
        ''' <param name="sender">呼び出し元のオブジェクト</param>
        ''' <param name="e">追加された名前０以降 ファイル一覧
        ''' </param>
        ''' <remarks>フォルダーのサイズ対策</remarks>
        Private Sub GetFolderSize_OneFileCallBack(
                                        ByVal sender As Object,
                                        ByVal e As CYRIBEXFileFolderListEventArgs)
            Try

                ' When a stop is requested, this file is not counted. The search object is told to
                ' stop, and the end style becomes UserStop.
                If BlnCls_StopGetFolderSize Then
                    'フォルダーサイズ取得中止が設定された場合
                    If Cls_FileAndFolder_GetList Is Nothing = False Then
                        Cls_FileAndFolder_GetList.StopGetFileList = True
                    End If
                    IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.UserStop
                    Exit Sub
                End If
                Dim LngL_FileSize As Long = -1
                ' サイズゲット
                With e.List
                    ' Reads the newest entry, the last one in e.List, as a FileInfo and adds its
                    ' Length in bytes to the total.
                    LngL_FileSize = CType(.Item(.Count - 1), FileInfo).Length
                End With
                '全サイズ変更
                LngCls_FolderSize += LngL_FileSize
                LngCls_FileCount += 1
                ' The display is refreshed before the event is raised, so it already shows the new
                ' totals when handlers run.
                SetControl_FolderSize()

                Dim EvntL_FolderSize As New CYRIBEXFolderSizeEventArgs(LngCls_FileCount,
                                                                 LngL_FileSize,
                                                                 LngCls_FolderCount,
                                                                 LngCls_FolderSize,
                                                                 CYRIBEXFolderSize_EndStyle.Running)
                RaiseEvent Event_GetFolderSizeOneAdd(Me, EvntL_FolderSize)
                ' A handler's stop request goes to the search through e.SearchStop. It is also
                ' kept in the stop flag, so the next callback refuses to count anything more.
                If EvntL_FolderSize.SearchStop Then
                    '処理中断
                    BlnCls_StopGetFolderSize = True
                    e.SearchStop = True
                    IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.UserStop
                End If
                EvntL_FolderSize = Nothing
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' GetFolderSizeでフォルダー下のフォルダー一覧取得中に
        ''' フォルダーが発見されたとき呼び出されるコールバック関数
        ''' </summary>
        ''' <param name="sender">呼び出し元のオブジェクト</param>
        ''' <param name="e">追加された名前０以降 フォルダー一覧</param>
        ''' <remarks>フォルダーのサイズ対策</remarks>
        Private Sub GetFolderSize_OneFolderCallBack(
                                        ByVal sender As Object,
                                        ByVal e As CYRIBEXFileFolderListEventArgs)
            Try

                ' Same stop handling as the file callback: nothing is counted and UserStop is
                ' recorded.
                If BlnCls_StopGetFolderSize Then
                    'フォルダーサイズ取得中止が設定された場合
                    If Cls_FileAndFolder_GetList Is Nothing = False Then
                        Cls_FileAndFolder_GetList.StopGetFileList = True
                    End If
                    IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.UserStop
                    Exit Sub
                End If
                'フォルダー数変更
                LngCls_FolderCount = CLng(e.List.Count - 1)
                SetControl_FolderSize()

                ' The file-size slot is 0 because this event reports a folder.
                Dim EvntL_FolderSize As New CYRIBEXFolderSizeEventArgs(LngCls_FileCount,
                                                                 0,
                                                                 LngCls_FolderCount,
                                                                 LngCls_FolderSize,
                                                                 CYRIBEXFolderSize_EndStyle.Running)
                RaiseEvent Event_GetFolderSizeOneFolderAdd(Me, EvntL_FolderSize)
                If EvntL_FolderSize.SearchStop Then
                    '処理中断
                    BlnCls_StopGetFolderSize = True
                    e.SearchStop = True
                    IntCls_EndStyle = CYRIBEXFolderSize_EndStyle.UserStop
                End If
                EvntL_FolderSize = Nothing
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' GetFolderSizeでフォルダーの検索が完全に終了した場合に呼び
        ''' 出されるコールバック関数
        ''' </summary>
        ''' <param name="sender">呼び出し元のオブジェクト</param>
        ''' <param name="e">追加された名前０フォルダー一覧</param>
        Private Sub GetFolderSize_EndCallBack(
                                        ByVal sender As Object,
                                        ByVal e As CYRIBEXFileFolderListEventArgs)

            Try

                ' A final display refresh so the control shows the end totals.
                SetControl_FolderSize()
                Dim EvntL_FolderSize As New CYRIBEXFolderSizeEventArgs(LngCls_FileCount,
                                                                 0,
                                                                 LngCls_FolderCount,
                                                                 LngCls_FolderSize,
                                                                 IntCls_EndStyle)
                ' The end style is NoErr unless a callback recorded UserStop.
                RaiseEvent Event_GetFolderSizeEnd(Me, EvntL_FolderSize)
                EvntL_FolderSize = Nothing
            Catch ex As Exception

            Finally
                ' The Finally block detaches the handlers, releases the search's collections and
                ' sets Stop even if raising the end event threw. The search object itself is kept
                ' until the next GetFolderSize or Dispose.
                RemoveHandler_Event_GetFolderSizeOneAdd()
                RemoveHandler_Event_GetFolderSizeOneFolderAdd()
                RemoveHandler_Event_GetFolderSizeEnd()
                If Cls_FileAndFolder_GetList Is Nothing = False Then
                    Cls_FileAndFolder_GetList.Dispose_GetFileList_Collections()
                End If
                IntCls_GetFolderSizeRun = CYRIBEX_File_Run_Style.Stop

            End Try

        End Sub
        ''' <summary>
        ''' フォルダーのサイズコントロール書き込み
        ''' </summary>
        Public Sub SetControl_FolderSize()

            ' Exceptions are swallowed, including the one raised when FolderSize_Control is
            ' Nothing, so a run without a display control only counts.
            Try
                With FolderSize_Control.Control

                    ' Only the first entry that has a control and the ChangeText style is used,
                    ' and Exit For stops after one Invoke.
                    For IntL_Loop As Integer = 0 To .Count - 1
                        With CType(.Item(IntL_Loop), CYRIBEX_DispControl)
                            If .Obj_Control Is Nothing = False Then
                                Select Case .Int_ControlStyle
                                    ' Invoke runs SetControl_FolderSize_Sub synchronously on the
                                    ' thread that owns the form containing the control's parent. A
                                    ' control without a parent or form throws, and the exception
                                    ' is swallowed.
                                    Case CYRIBEX_DispControl_Style.ChangeText
                                        'コントロールの文字を書き換える
                                        CType(CType(CType(.Obj_Control, Control).Parent, Control).FindForm, Control).Invoke(New SetControlGetFolderSizeHandler(AddressOf SetControl_FolderSize_Sub))
                                        Exit For
                                End Select
                            End If
                        End With
                    Next
                End With
            Catch ex As Exception
            End Try

        End Sub

    End Class


End Class
