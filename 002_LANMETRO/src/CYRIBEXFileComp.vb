''' <summary>
''' Compares two files for sameness under configurable rules and reports Equal or NotEqual. A caller
''' first fills CompFile, and optionally StandardFolder, the encodings and the option properties, on
''' a CYRIBEXOneFileComp. Comparison then builds FileInfo objects for both paths and runs the name,
''' attribute, creation-date, last-write-date, size and content checks in that order, stopping at
''' the first that fails; Comparison_DataOnly runs only the content check. Content is compared
''' either as byte chunks through the native memcmp, raising Event_FileComp progress events that a
''' handler can cancel through CompStop, or as whole decoded strings after optional normalization.
''' Every private check reads the shared Cls_FileInfo pair, which only a comparison call fills, and
''' exceptions are swallowed so that a failure ends as NotEqual.
''' </summary>
Public Class CYRIBEXFileComp

    ''' <summary>
    ''' Binds the C runtime memcmp with the cdecl convention. Each byte array is passed as a pointer
    ''' to its first element, and the result is 0 only when the first count bytes of both arrays
    ''' match. Comp_FileData_Binary only tests that result for zero or nonzero, so its sign is never
    ''' used.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("msvcrt.dll", EntryPoint:="memcmp", CallingConvention:=System.Runtime.InteropServices.CallingConvention.Cdecl)>
    Private Shared Function memcmp(ByVal b1() As Byte, ByVal b2() As Byte, ByVal count As UIntPtr) As Integer
    End Function

    ''' <summary>
    ''' Holds one origin/destination pair and all comparison options. Each call to Comparison or
    ''' Comparison_DataOnly rebuilds Cls_FileInfo from CompFile, so the same instance can compare
    ''' another pair once CompFile is changed. Options keep their values between calls.
    ''' </summary>
    Public Class CYRIBEXOneFileComp
        Implements IDisposable

        '----------------------------------------
        ' ファイル比較
        '----------------------------------------

        '----------------------------------------
        ' 列挙
        '----------------------------------------

        'ファイル比較結果
        Enum CYRIBEXFileCompResult
            ''' <summary>
            ''' Every comparer starts its result at NotEqual (0) and raises it to Equal only on
            ''' success, so an exception caught part way leaves NotEqual.
            ''' </summary>
            NotEqual = 0
            Equal = -1
        End Enum

        'ファイル比較方法
        Enum CYRIBEXFileCompStyle
            ''' <summary>
            ''' Binary compares raw bytes. Comp_Text decodes both files with TextEncoding before
            ''' comparing strings. Comp_CheckText first tries to detect each file's encoding and
            ''' falls back to TextEncoding.
            ''' </summary>
            Comp_Binary = 0
            Comp_Text
            Comp_CheckText
        End Enum

        ' 比較対象の場所の指定
        Enum CYRIBEXCompPlace
            ''' <summary>
            ''' The values 0 and 1 are used directly as indexes into the two-element path, FileInfo
            ''' and encoding arrays.
            ''' </summary>
            Comp_Origin = 0
            Comp_Destination
        End Enum

        ' ファイル比較詳細
        Enum CYRIBEXCompDataKind
            ''' <summary>
            ''' In binary mode the whole content is compared, and GetCompSize rejects the pair
            ''' unless the byte lengths are equal. In text mode the whole decoded strings are
            ''' compared.
            ''' </summary>
            All_ByteOrString = 0
            ''' <summary>
            ''' Compares the first StartByteOrStringSize bytes, or characters in text mode. Both
            ''' files must be at least that long.
            ''' </summary>
            Start_ByteOrString
            ''' <summary>
            ''' Compares the last LastByteOrStringSize bytes, or characters in text mode. Both files
            ''' must be at least that long.
            ''' </summary>
            Last_ByteOrString
            ''' <summary>
            ''' Both files must be at least SmallFileSize long, and the shorter length is compared
            ''' from the start.
            ''' </summary>
            SmallFileSize
            ''' <summary>
            ''' Binary mode compares only the common prefix up to the shorter length, so "abc" and
            ''' "abcdef" match. Text mode compares whole strings unless IsCompFileSize demands equal
            ''' lengths.
            ''' </summary>
            NoCheck_FileSize
        End Enum

        ' ファイル日付比較種類
        Enum CYRIBEXCompDateKind
            ''' <summary>
            ''' Selects which timestamp Comp_Date reads: CreationTimeUtc or LastWriteTimeUtc.
            ''' </summary>
            Creation = 0
            LastWrite
        End Enum

        '----------------------------------------
        ' 変数
        '----------------------------------------

        Private StrCls_CompStandardFolder(1) As String
        ''' <summary>
        ''' Comparison and Comparison_DataOnly create FileInfo objects from these paths. A Nothing
        ''' or empty path makes the constructor throw, and the comparison ends as NotEqual.
        ''' </summary>
        Private StrCls_CompFile(1) As String

        ''' <summary>
        ''' Index 0 is the origin and 1 the destination, as in CYRIBEXCompPlace. Comparison fills
        ''' these.
        ''' </summary>
        Private Cls_FileInfo(1) As IO.FileInfo
        ''' <summary>
        ''' Default encodings, set to Encoding.Default by the constructor. Comp_Text reads with them
        ''' directly, and Comp_CheckText uses them when detection returns Nothing.
        ''' </summary>
        Private Cls_TextEnc(1) As System.Text.Encoding

        ''' <summary>
        ''' GetTextEncoding reads at most this many bytes (65536 by default) from the start of a
        ''' file for detection.
        ''' </summary>
        Private IntCls_CheckTextEncodingSize As Integer = &H10000

        '----------------------------------------
        ' 念のためファイル情報
        Private Cls_File As CYRIBEXFile = Nothing
        ''' <summary>
        ''' Used both for the final text comparison and for finding ignored rows, so it also decides
        ''' whether the ignored-row prefix matches case-sensitively.
        ''' </summary>
        Private Cls_StringComparison As StringComparison = StringComparison.Ordinal

        ' 比較方法、基準フォルダ以降のファイル名
        Private BlnCls_Comp_StandardFolderName As Boolean = False

        ' 比較方法、ファイル名は絶対パス
        Private BlnCls_Comp_FileName As Boolean = False
        ''' <summary>
        ''' Used only by Comp_FileName, for both the relative-path and the bare-name comparison.
        ''' </summary>
        Private IntCls_Comp_FileName_StringComparison As StringComparison = StringComparison.Ordinal

        ' 比較方法、ファイル属性
        Private BlnCls_Comp_File_Attribute As Boolean = False
        ' すべての属性を比較
        Private BlnCls_Comp_File_AllAttribute As Boolean = False
        ''' <summary>
        ''' Bit mask of attributes compared when IsCompFileAttributeAll is False. Zero means no
        ''' attribute is checked and the check passes.
        ''' </summary>
        Private IntCls_CompFileAttribute As IO.FileAttributes = CType(0, IO.FileAttributes)

        ' 比較方法、作成日時
        Private BlnCls_CreateDate As Boolean = False
        ' 比較方法、作成日時　差2秒まで
        Private BlnCls_CreateDate_2_Time_difference As Boolean = False

        ' 比較方法、更新日時
        Private BlnCls_LastWriteDate As Boolean = False
        ' 比較方法、更新日時　差2秒まで
        Private BlnCls_LastWriteDate_2_Time_difference As Boolean = False

        ' ファイルデータ比較の種類
        Private IntCls_CompDataKind As CYRIBEXCompDataKind = CYRIBEXCompDataKind.All_ByteOrString

        ' データチェック　先頭から　バイト数
        Private LngCls_Start_ByteOrString_Size As Long = &H2710
        ' データチェック　末尾から　バイト数
        Private LngCls_Last_ByteOrString_Size As Long = &H2710

        ' データチェック 小さいファイル　バイト数で
        Private LngCls_SmallFileSize As Long = &H2710

        ' データチェック ファイルサイズが違えば、その時点で違うとみなす
        Private BlnCls_Comp_FileSize As Boolean = False

        ' テキスト比較で、比較中に
        ' ちょっと置換して、比較せんと駄目なら
        ' 比較する場合は　True
        Private BlnCls_TextCompString As Boolean = True

        ' ファイル比較方法
        Private IntCls_FileCompStyle As CYRIBEXFileCompStyle = CYRIBEXFileCompStyle.Comp_Binary
        ' CRLF全部をLFへ変換してチェック
        Private BlnCls_CrLfCheck As Boolean = True
        ' 行末、空白、TABも無視
        Private BlnCls_LineLastSpaceOrTabCheck As Boolean = True
        ' CHARSET判定をするならTrue
        Private BlnCls_CHARSET_Check As Boolean = True

        ' 任意の行を消すならTrue
        Public BlnCls_SelectIgnoreRow As Boolean = False
        ' 任意の行を消す場合の文字列
        ' 消す行の先頭に文字列が　存在すると消す
        Public StrCls_SelectIgnoreRowText As String = Nothing

        ' ファイルデータのチェックをしない場合、falseとする
        Private BlnCls_FileDataCheck As Boolean = True

        '----------------------------------------
        ' 初期処理
        '----------------------------------------
        Public Sub New()
            ' Exceptions are swallowed, so a failed construction leaves Cls_File as Nothing.
            Try
                Dim lngCnt As Integer
                For lngCnt = 0 To 1 Step 1
                    ' Both sides start with the same system default encoding until TextEncoding is
                    ' set.
                    Cls_TextEnc(lngCnt) = System.Text.Encoding.Default
                Next
                ' Within this class Cls_File is only created here and released in Dispose.
                Cls_File = New CYRIBEXFile
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Clears the FileInfo and encoding arrays before releasing Cls_File. A second call, or a
        ''' call after a failed constructor, meets a Nothing Cls_File; the exception is caught and
        ''' the call has no further effect.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                Dim lngCnt As Integer
                For lngCnt = 0 To 1 Step 1
                    Cls_FileInfo(lngCnt) = Nothing
                    Cls_TextEnc(lngCnt) = Nothing
                Next
                Cls_File.Dispose()
                Cls_File = Nothing
            Catch ex As Exception

            End Try

        End Sub

        '----------------------------------------
        ' プロパティ
        '----------------------------------------

        ' 比較対象ディレクトリ
        Default Public Property StandardFolder(IntVal_Index As CYRIBEXCompPlace) As String
            Get
                ' Indexes outside CYRIBEXCompPlace read as Nothing, and writes to them are
                ' ignored.
                StandardFolder = Nothing
                Select Case IntVal_Index
                    Case CYRIBEXCompPlace.Comp_Origin,
                         CYRIBEXCompPlace.Comp_Destination
                        ' This is the class's default property, so
                        ' instance(CYRIBEXCompPlace.Comp_Origin) reads the origin folder.
                        StandardFolder = StrCls_CompStandardFolder(IntVal_Index)
                End Select
            End Get
            Set(value As String)
                Select Case IntVal_Index
                    Case CYRIBEXCompPlace.Comp_Origin,
                         CYRIBEXCompPlace.Comp_Destination
                        ' Only the length of the stored folder is used later: Comp_FileName cuts
                        ' that many leading characters off the matching CompFile path.
                        StrCls_CompStandardFolder(IntVal_Index) = value
                End Select
            End Set
        End Property

        ' 比較対象ファイルパス
        Public Property CompFile(IntVal_Index As CYRIBEXCompPlace) As String
            Get
                CompFile = Nothing
                Select Case IntVal_Index
                    Case CYRIBEXCompPlace.Comp_Origin,
                         CYRIBEXCompPlace.Comp_Destination
                        ' Returns the path as last set. It stays Nothing until assigned.
                        CompFile = StrCls_CompFile(IntVal_Index)
                End Select
            End Get
            Set(value As String)
                Select Case IntVal_Index
                    Case CYRIBEXCompPlace.Comp_Origin,
                         CYRIBEXCompPlace.Comp_Destination
                        ' Both entries must be set before Comparison or Comparison_DataOnly, which
                        ' build FileInfo objects from them.
                        StrCls_CompFile(IntVal_Index) = value
                End Select
            End Set
        End Property

        ' 書き込む際のエンコード
        Public Property TextEncoding(IntVal_Index As CYRIBEXCompPlace) As System.Text.Encoding
            Get
                TextEncoding = Nothing
                Select Case IntVal_Index
                    Case CYRIBEXCompPlace.Comp_Origin,
                         CYRIBEXCompPlace.Comp_Destination
                        ' Despite the write wording above, the comparison code only reads files
                        ' with these encodings.
                        TextEncoding = Cls_TextEnc(IntVal_Index)
                End Select
            End Get
            Set(value As System.Text.Encoding)
                Select Case IntVal_Index
                    Case CYRIBEXCompPlace.Comp_Origin,
                         CYRIBEXCompPlace.Comp_Destination
                        ' Setting Nothing leaves StreamReader without an explicit encoding. For
                        ' Comp_CheckText it also removes the fallback used when detection fails.
                        Cls_TextEnc(IntVal_Index) = value
                End Select
            End Set
        End Property


        ' エンコード判定に使うファイルサイズ
        Public Property CheckTextEncodingSize As Integer
            Get
                ' With a value of 0 the detection buffer is empty. A file shorter than the limit
                ' is read in full instead.
                Return IntCls_CheckTextEncodingSize
            End Get
            Set(value As Integer)
                IntCls_CheckTextEncodingSize = value
            End Set
        End Property

        ' 文字列比較時、文字コード比較なら True
        Public Property CompStringComparison As StringComparison
            Get
                ' Applied in Comp_FileData_Text to the final String.Compare and to IndexOf when
                ' searching for ignored rows.
                Return Cls_StringComparison
            End Get
            Set(value As StringComparison)
                Cls_StringComparison = value
            End Set
        End Property


        '----------------------------------------
        ' 比較オプション
        '----------------------------------------

        ' 比較方法 標準フォルダ以降のファイル名 
        Public Property IsCompStandardFolderName As Boolean
            Get
                ' Takes precedence over IsCompFileName. When True, the paths are compared after
                ' their StandardFolder prefixes are removed by length.
                Return BlnCls_Comp_StandardFolderName
            End Get
            Set(value As Boolean)
                BlnCls_Comp_StandardFolderName = value
            End Set
        End Property

        ' 比較方法 ファイル名は絶対パス
        Public Property IsCompFileName As Boolean
            Get
                ' When True, only FileInfo.Name, the last path segment, is compared; directories
                ' are ignored.
                Return BlnCls_Comp_FileName
            End Get
            Set(value As Boolean)
                BlnCls_Comp_FileName = value
            End Set
        End Property

        ' 文字列比較時、文字コード比較なら True
        Public Property CompFileNameStringComparison As StringComparison
            Get
                Return IntCls_Comp_FileName_StringComparison
            End Get
            Set(value As StringComparison)
                IntCls_Comp_FileName_StringComparison = value
            End Set
        End Property

        Public Property IsCompFileAttribute As Boolean
            Get
                ' Master switch: when False, Comp_FileAttribute always returns Equal whatever the
                ' other two attribute settings say.
                Return BlnCls_Comp_File_Attribute
            End Get
            Set(value As Boolean)
                BlnCls_Comp_File_Attribute = value
            End Set
        End Property

        Public Property IsCompFileAttributeAll As Boolean
            Get
                ' When True, the complete attribute values must match exactly, and
                ' CompFileAttribute is ignored.
                Return BlnCls_Comp_File_AllAttribute
            End Get
            Set(value As Boolean)
                BlnCls_Comp_File_AllAttribute = value
            End Set
        End Property

        Public Property CompFileAttribute As IO.FileAttributes
            Get
                ' Example: a mask of ReadOnly Or Hidden makes a ReadOnly+Archive file equal to a
                ' ReadOnly file, because both masked values are ReadOnly.
                Return IntCls_CompFileAttribute
            End Get
            Set(value As IO.FileAttributes)
                IntCls_CompFileAttribute = value
            End Set
        End Property

        ' 作成日時の比較
        Public Property IsCompCreateDate As Boolean
            Get
                ' When False, creation times are not compared and that check passes.
                Return BlnCls_CreateDate
            End Get
            Set(value As Boolean)
                BlnCls_CreateDate = value
            End Set
        End Property

        ' 作成日時の比較で差2秒まで
        Public Property IsCreateDate2Timedifference As Boolean
            Get
                ' Widens the creation-time check from an exact second match to an absolute
                ' difference of up to 2 seconds.
                Return BlnCls_CreateDate_2_Time_difference
            End Get
            Set(value As Boolean)
                BlnCls_CreateDate_2_Time_difference = value
            End Set
        End Property

        ' 更新日時の比較
        Public Property IsCompLastWriteDate As Boolean
            Get
                ' When False, last-write times are not compared and that check passes.
                Return BlnCls_LastWriteDate
            End Get
            Set(value As Boolean)
                BlnCls_LastWriteDate = value
            End Set
        End Property

        ' 更新日時の比較で差2秒まで
        Public Property IsLastWriteDate2Timedifference As Boolean
            Get
                ' Widens the last-write check to an absolute difference of up to 2 seconds. A
                ' 3-second gap still fails.
                Return BlnCls_LastWriteDate_2_Time_difference
            End Get
            Set(value As Boolean)
                BlnCls_LastWriteDate_2_Time_difference = value
            End Set
        End Property

        ' ファイルデータ比較の種類
        Public Property CompDataKind As CYRIBEXCompDataKind
            Get
                ' Chooses which span of data the binary and text comparers look at; see the enum
                ' values.
                Return IntCls_CompDataKind
            End Get
            Set(value As CYRIBEXCompDataKind)
                IntCls_CompDataKind = value
            End Set
        End Property

        ' データチェック 先頭から　バイト数
        Public Property StartByteOrStringSize As Long
            Get
                ' Default is 10000 (&H2710). It counts bytes in binary mode and characters after
                ' decoding in text mode.
                Return LngCls_Start_ByteOrString_Size
            End Get
            Set(value As Long)
                LngCls_Start_ByteOrString_Size = value
            End Set
        End Property

        ' データチェック 末尾から　バイト数
        Public Property LastByteOrStringSize As Long
            Get
                ' Default is 10000. In binary mode the streams seek back this far from their ends
                ' before reading.
                Return LngCls_Last_ByteOrString_Size
            End Get
            Set(value As Long)
                LngCls_Last_ByteOrString_Size = value
            End Set
        End Property

        ' データチェック 小さいファイル　バイト数
        Public Property SmallFileSize As Long
            Get
                ' Default is 10000. Both files must reach this length or the content check fails.
                Return LngCls_SmallFileSize
            End Get
            Set(value As Long)
                LngCls_SmallFileSize = value
            End Set
        End Property

        ' データチェック ファイルサイズが違えば、その時点で違うとみなす
        Public Property IsCompFileSize As Boolean
            Get
                ' In binary mode Comp_FileSize then requires equal byte lengths. In text mode the
                ' flag only matters with NoCheck_FileSize, where the decoded lengths must match.
                Return BlnCls_Comp_FileSize
            End Get
            Set(value As Boolean)
                BlnCls_Comp_FileSize = value
            End Set
        End Property


        ' テキスト比較で、比較中に
        ' ちょっと置換して、比較せんと駄目なら
        ' 比較する場合は　True
        Public Property IsTextCompString As Boolean
            Get
                ' When False, the final string comparison is skipped, and text content counts as
                ' equal only through the NoCheck_FileSize length test.
                Return BlnCls_TextCompString
            End Get
            Set(value As Boolean)
                BlnCls_TextCompString = value
            End Set
        End Property


        ' ファイル比較方法
        Public Property FileCompStyle As CYRIBEXFileCompStyle
            Get
                ' Also decides whether Comp_FileSize compares byte lengths; text styles skip that
                ' test.
                Return IntCls_FileCompStyle
            End Get
            Set(value As CYRIBEXFileCompStyle)
                IntCls_FileCompStyle = value
            End Set
        End Property

        ' CRLF全部をLFへ変換してチェック
        Public Property CrLfCheck As Boolean
            Get
                ' True keeps line endings as they are. False turns CRLF and lone CR into LF before
                ' comparing, so files differing only in line endings match.
                Return BlnCls_CrLfCheck
            End Get
            Set(value As Boolean)
                BlnCls_CrLfCheck = value
            End Set
        End Property

        ' 行末、空白、TABも無視
        Public Property LineLastSpaceOrTabCheck As Boolean
            Get
                ' True strips tabs, half-width spaces and full-width spaces that stand directly
                ' before a line break, in both texts.
                Return BlnCls_LineLastSpaceOrTabCheck
            End Get
            Set(value As Boolean)
                BlnCls_LineLastSpaceOrTabCheck = value
            End Set
        End Property

        ' CHARSET判定をするならTrue
        Public Property CHARSET_Check As Boolean
            Get
                ' When False, the XML encoding declaration or one HTML meta charset value is cut
                ' from each text before comparing, so files that differ only there match.
                Return BlnCls_CHARSET_Check
            End Get
            Set(value As Boolean)
                BlnCls_CHARSET_Check = value
            End Set
        End Property

        ' 任意の行を消すならTrue
        Public Property SelectIgnoreRow_Check As Boolean
            Get
                ' Needs a non-empty SelectIgnoreRowText to have any effect.
                Return BlnCls_SelectIgnoreRow
            End Get
            Set(value As Boolean)
                BlnCls_SelectIgnoreRow = value
            End Set
        End Property

        ' 任意の行を消す場合の文字列
        ' 消す行の先頭に文字列が　存在すると消す
        Public Property SelectIgnoreRowText_Check As String
            Get
                ' Rows that begin with this text are removed from both texts before comparing.
                Return StrCls_SelectIgnoreRowText
            End Get
            Set(value As String)
                StrCls_SelectIgnoreRowText = value
            End Set
        End Property

        ' ファイルデータのチェックをしない場合、falseとする
        Public Property IsFileDataCheck As Boolean
            Get
                ' When False, Comparison decides on the name, attribute, date and size checks
                ' alone. Comparison_DataOnly ignores this flag.
                Return BlnCls_FileDataCheck
            End Get
            Set(value As Boolean)
                BlnCls_FileDataCheck = value
            End Set
        End Property


        '----------------------------------------
        ' ファイル比較
        '   比較するだけなら Val_EventFileCompからの戻りを見れば良い
        '----------------------------------------

        ' EVENT変数
        Public Event Event_FileComp As FileCompEventHandler

        ' ファイル比較
        Public Function Comparison(BlnVal_BainaryOrText As Boolean,
                                   Optional Val_EventFileComp As FileCompEventHandler = Nothing) As CYRIBEXFileCompResult

            ' Stays NotEqual if either file is missing, any check fails or an exception occurs.
            Comparison = CYRIBEXFileCompResult.NotEqual

            Try
                ' The handler is attached only for this call and detached in Finally, so progress
                ' events reach it only while this comparison runs.
                AddHandler_Event_FileComp(Val_EventFileComp)

                Dim lngCnt As Integer

                For lngCnt = 0 To 1 Step 1
                    ' Each call builds fresh FileInfo objects, so the later checks see the current
                    ' lengths, attributes and times.
                    Cls_FileInfo(lngCnt) = New IO.FileInfo(StrCls_CompFile(lngCnt))
                    ' A missing file on either side ends the comparison as NotEqual without
                    ' running any check.
                    If Cls_FileInfo(lngCnt).Exists = False Then
                        Exit Try
                    End If
                Next

                ' AndAlso short-circuits, so cheaper metadata checks run first and content is read
                ' only when all of them pass.
                If Comp_FileName() = CYRIBEXFileCompResult.Equal AndAlso
               Comp_FileAttribute() = CYRIBEXFileCompResult.Equal AndAlso
               Comp_Date(CYRIBEXCompDateKind.Creation) = CYRIBEXFileCompResult.Equal AndAlso
               Comp_Date(CYRIBEXCompDateKind.LastWrite) = CYRIBEXFileCompResult.Equal Then

                    ' Passing False skips Comp_FileSize, so a size mismatch is left to the content
                    ' check.
                    If BlnVal_BainaryOrText = False OrElse
               Comp_FileSize() = CYRIBEXFileCompResult.Equal Then

                        ' Content is read only when IsFileDataCheck is True. Otherwise the
                        ' metadata checks alone yield Equal.
                        If BlnCls_FileDataCheck = False OrElse
                    Comp_FileData() = CYRIBEXFileCompResult.Equal Then
                            Comparison = CYRIBEXFileCompResult.Equal
                        End If
                    End If
                End If

            Catch ex As Exception

            Finally
                ' Runs even after Exit Try or an exception, so a passed handler never stays
                ' attached to the event.
                RemoveHandler_Event_FileComp()
            End Try

        End Function

        ' ファイルの比較
        Public Function Comparison_DataOnly(Val_EventFileComp As FileCompEventHandler) As CYRIBEXFileCompResult


            ' Skips the name, attribute, date and size checks, and ignores IsFileDataCheck.
            Comparison_DataOnly = CYRIBEXFileCompResult.NotEqual

            Try
                ' The handler is optional in practice: Nothing attaches nothing, and the binary
                ' loop then raises no progress events.
                AddHandler_Event_FileComp(Val_EventFileComp)

                Dim lngCnt As Integer

                For lngCnt = 0 To 1 Step 1
                    Cls_FileInfo(lngCnt) = New IO.FileInfo(StrCls_CompFile(lngCnt))
                    If Cls_FileInfo(lngCnt).Exists = False Then
                        Exit Try
                    End If
                Next

                ' Uses the same FileCompStyle and CompDataKind settings as Comparison.
                If Comp_FileData() = CYRIBEXFileCompResult.Equal Then
                    Comparison_DataOnly = CYRIBEXFileCompResult.Equal
                End If

            Catch ex As Exception

            Finally
                RemoveHandler_Event_FileComp()
            End Try

        End Function


        '----------------------------------------
        ' ファイルテキストエンコード判定
        '----------------------------------------

        ' ファイル単品のテキストエンコード判定
        Public Function GetTextEncoding(ClsVal_File As IO.FileInfo) As System.Text.Encoding
            ' Returns Nothing when the file cannot be opened or read, or when detection finds
            ' nothing.
            GetTextEncoding = Nothing
            Try

                ' The read size is the smaller of CheckTextEncodingSize and the file length.
                ' Example: a 3000-byte file gives a 3000-byte buffer, and a 1 MB file gives 65536
                ' bytes by default.
                Dim lngChk As Integer = IntCls_CheckTextEncodingSize
                If IntCls_CheckTextEncodingSize > ClsVal_File.Length Then
                    lngChk = ClsVal_File.Length
                End If

                ' FileShare.Read lets other readers keep the file open while detection runs.
                Using FS As New IO.FileStream(ClsVal_File.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                    Try
                        ' An upper bound of lngChk - 1 gives an array of exactly lngChk bytes.
                        Dim bin(lngChk - 1) As Byte
                        Dim lngByte As Long = FS.Read(bin, 0, bin.Length)
                        ' 文字コードを判別する
                        Using cls As New CYRIBEXFile.CYRIBEXTextFile
                            ' Detection is handed to the nested CYRIBEXTextFile class, which
                            ' receives the whole buffer.
                            GetTextEncoding = cls.GetTextEncoding(bin)
                        End Using

                        FS.Close()
                    Catch ex As Exception
                        ' ファイル読み込みできず

                    End Try
                End Using

            Catch ex As Exception

            End Try
        End Function


        '----------------------------------------
        ' 関数
        '----------------------------------------

        ' ファイル比較　ファイル名
        Private Function Comp_FileName() As CYRIBEXFileCompResult

            ' Starts at NotEqual, so a Nothing StandardFolder or any other exception in the
            ' branches below leaves a mismatch.
            Comp_FileName = CYRIBEXFileCompResult.NotEqual

            Try
                ' Relative-path comparison takes precedence over name comparison; when neither is
                ' enabled the check passes.
                If BlnCls_Comp_StandardFolderName = True Then

                    ' 比較方法
                    ' 基準フォルダ部分の文字を外し
                    ' その後が、一緒なら比較対象とする

                    Dim StrCheck(1) As String

                    Dim lngCnt As Integer

                    For lngCnt = 0 To 1 Step 1

                        ' Mid is 1-based, so starting at Length + 1 drops exactly Length
                        ' characters. Example: folder "C:\a" (4 characters) and file
                        ' "C:\a\x\y.txt" give "\x\y.txt". The path is not checked to really begin
                        ' with that folder.
                        StrCheck(lngCnt) = Mid(StrCls_CompFile(lngCnt),
                                               StrCls_CompStandardFolder(lngCnt).Length + 1)
                    Next

                    ' Two files under different roots match when their remaining relative paths
                    ' are equal under CompFileNameStringComparison.
                    If String.Compare(StrCheck(0), StrCheck(1), IntCls_Comp_FileName_StringComparison) = 0 Then
                        Comp_FileName = CYRIBEXFileCompResult.Equal
                    End If


                Else

                    ' ファイル名以降
                    If BlnCls_Comp_FileName = True Then

                        Dim StrCheck(1) As String

                        Dim lngCnt As Integer

                        For lngCnt = 0 To 1 Step 1

                            ' Name holds only the last path segment, so "C:\a\f.txt" and
                            ' "D:\b\f.txt" both give "f.txt" and compare equal.
                            StrCheck(lngCnt) = Cls_FileInfo(lngCnt).Name

                        Next

                        If String.Compare(StrCheck(0), StrCheck(1), IntCls_Comp_FileName_StringComparison) = 0 Then
                            Comp_FileName = CYRIBEXFileCompResult.Equal
                        End If

                    Else


                        ' ファイル名は比較しない
                        Comp_FileName = CYRIBEXFileCompResult.Equal
                    End If
                End If

            Catch ex As Exception
                ' Any exception, such as a Nothing StandardFolder or a path shorter than its
                ' folder, counts as a name mismatch.
                Comp_FileName = CYRIBEXFileCompResult.NotEqual
            End Try

        End Function

        ' ファイル比較　ファイル属性
        Private Function Comp_FileAttribute() As CYRIBEXFileCompResult

            ' Default NotEqual covers exceptions while reading attributes.
            Comp_FileAttribute = CYRIBEXFileCompResult.NotEqual

            Try
                If BlnCls_Comp_File_Attribute = True Then

                    ' 常に、すべての属性が同じなら
                    If BlnCls_Comp_File_AllAttribute = True Then
                        ' Every attribute bit must match, including Archive, which often differs
                        ' between otherwise identical copies.
                        If Cls_FileInfo(0).Attributes = Cls_FileInfo(1).Attributes Then
                            Comp_FileAttribute = CYRIBEXFileCompResult.Equal
                        End If
                    Else

                        ' 比較項目の指定がないなら、常にOK
                        If IntCls_CompFileAttribute = 0 Then
                            ' No bits are selected, so nothing needs to match.
                            Comp_FileAttribute = CYRIBEXFileCompResult.Equal
                        Else
                            ' Both attribute values are masked before comparing, so bits outside
                            ' the mask never cause a mismatch.
                            If (IntCls_CompFileAttribute And Cls_FileInfo(0).Attributes) =
                              (IntCls_CompFileAttribute And Cls_FileInfo(1).Attributes) Then
                                Comp_FileAttribute = CYRIBEXFileCompResult.Equal
                            End If
                        End If
                    End If

                Else
                    ' Attribute comparison is disabled, so the check always passes.
                    Comp_FileAttribute = CYRIBEXFileCompResult.Equal

                End If
            Catch ex As Exception

            End Try

        End Function


        ' ファイル比較　日付
        Private Function Comp_Date(IntVal_DateKind As CYRIBEXCompDateKind) As CYRIBEXFileCompResult

            ' Called once for creation time and once for last-write time. Each call passes when
            ' its own flag is off.
            Comp_Date = CYRIBEXFileCompResult.NotEqual

            Try
                Dim blnCheck As Boolean = False
                ' Picks the enabling flag that matches the requested kind. Any other kind leaves
                ' blnCheck False, and the check passes.
                Select Case IntVal_DateKind
                    Case CYRIBEXCompDateKind.Creation
                        blnCheck = BlnCls_CreateDate
                    Case CYRIBEXCompDateKind.LastWrite
                        blnCheck = BlnCls_LastWriteDate
                End Select

                If blnCheck = True Then
                    ' UTC times are compared, so a change of local time zone or daylight saving
                    ' does not shift the difference.
                    Dim cls_diff As New CYRIBEXDate.CYRIBEXDateDiff
                    Dim lngDiff As Long = 0
                    Dim blncheck_2 As Boolean = False

                    Select Case IntVal_DateKind
                        Case CYRIBEXCompDateKind.Creation
                            lngDiff = cls_diff.DateDiff(DateInterval.Second,
                                                        Cls_FileInfo(0).CreationTimeUtc,
                                                        Cls_FileInfo(1).CreationTimeUtc,
                                                        FirstDayOfWeek.Sunday,
                                                        FirstWeekOfYear.Jan1)
                            blncheck_2 = BlnCls_CreateDate_2_Time_difference

                        Case CYRIBEXCompDateKind.LastWrite
                            lngDiff = cls_diff.DateDiff(DateInterval.Second,
                                                        Cls_FileInfo(0).LastWriteTimeUtc,
                                                        Cls_FileInfo(1).LastWriteTimeUtc,
                                                        FirstDayOfWeek.Sunday,
                                                        FirstWeekOfYear.Jan1)
                            blncheck_2 = BlnCls_LastWriteDate_2_Time_difference

                    End Select

                    ' The absolute value makes the result independent of which file is newer.
                    lngDiff = Math.Abs(lngDiff)
                    Dim blnRet As Boolean = False
                    ' Example: times 1 second apart pass only with the 2-second allowance; 3
                    ' seconds apart always fails.
                    If blncheck_2 = True Then
                        If lngDiff <= 2 Then
                            blnRet = True
                        End If
                    Else
                        If lngDiff = 0 Then
                            blnRet = True
                        End If
                    End If

                    If blnRet = True Then
                        Comp_Date = CYRIBEXFileCompResult.Equal
                    End If

                Else
                    ' Date comparison of this kind is disabled, so the check passes.
                    Comp_Date = CYRIBEXFileCompResult.Equal

                End If
            Catch ex As Exception

            End Try

        End Function

        ' ファイル比較　サイズ
        Private Function Comp_FileSize() As CYRIBEXFileCompResult

            ' Called from Comparison only when its argument is True.
            Comp_FileSize = CYRIBEXFileCompResult.NotEqual

            Try
                ' サイズ比較する
                If BlnCls_Comp_FileSize = True Then
                    ' まず必ずチェック
                    Select Case IntCls_FileCompStyle
                        ' Byte lengths must match exactly in binary mode.
                        Case CYRIBEXFileCompStyle.Comp_Binary
                            If Cls_FileInfo(0).Length = Cls_FileInfo(1).Length Then
                                Comp_FileSize = CYRIBEXFileCompResult.Equal
                            End If


                        ' Decoded text can differ in byte length because of encoding, BOM or line
                        ' endings, so the size test is left to the data comparison.
                        Case CYRIBEXFileCompStyle.Comp_Text, CYRIBEXFileCompStyle.Comp_CheckText
                            '------------------------------------
                            ' text場合はデータで見る
                            '------------------------------------
                            Comp_FileSize = CYRIBEXFileCompResult.Equal

                    End Select

                Else
                    ' Size comparison is disabled, so the check passes.
                    Comp_FileSize = CYRIBEXFileCompResult.Equal
                End If
            Catch ex As Exception

            End Try

        End Function


        ' ファイル比較　データ
        Private Function Comp_FileData() As CYRIBEXFileCompResult

            Comp_FileData = CYRIBEXFileCompResult.NotEqual

            Try
                ' Any other style value leaves the default NotEqual.
                Select Case IntCls_FileCompStyle
                    Case CYRIBEXFileCompStyle.Comp_Binary
                        Comp_FileData = Comp_FileData_Binary()
                    Case CYRIBEXFileCompStyle.Comp_CheckText,
                         CYRIBEXFileCompStyle.Comp_Text
                        Comp_FileData = Comp_FileData_Text()
                End Select

            Catch ex As Exception

            End Try

        End Function


        '--------------------------------------------------
        ' ファイル比較 ByteOrString
        '--------------------------------------------------
        Private Function Comp_FileData_Binary() As CYRIBEXFileCompResult

            ' Result is Equal only when the whole requested span is read and every chunk matches.
            ' A mismatch, a read-count difference or a cancel leaves NotEqual.
            Comp_FileData_Binary = CYRIBEXFileCompResult.NotEqual

            Try
                ' -1 means the lengths rule out this kind of comparison, for example different
                ' lengths under All_ByteOrString.
                Dim lngCompSize As Long = GetCompSize()
                If lngCompSize <> -1 Then

                    ' Two empty files match before any stream is opened. A GetCompSize of 0 for
                    ' other reasons still goes through the loop, which returns Equal at once.
                    If Cls_FileInfo(0).Length = 0 AndAlso
                            Cls_FileInfo(1).Length = 0 Then

                        Comp_FileData_Binary = CYRIBEXFileCompResult.Equal

                    Else

                        Select Case IntCls_CompDataKind
                            Case CYRIBEXCompDataKind.Start_ByteOrString

                                ' GetCompSize gives the smallest of the origin length, the limit
                                ' and the destination length. Example with the 10000 default:
                                ' lengths 20000 and 8000 give 8000, which is below the limit and
                                ' fails.
                                If lngCompSize < LngCls_Start_ByteOrString_Size Then
                                    Exit Try
                                End If

                            Case CYRIBEXCompDataKind.Last_ByteOrString

                                ' Passes only when both files are at least LastByteOrStringSize
                                ' long, because GetCompSize caps the size at the shorter of the
                                ' limit and the two lengths.
                                If lngCompSize < LngCls_Last_ByteOrString_Size Then
                                    Exit Try
                                End If

                            Case CYRIBEXCompDataKind.SmallFileSize

                                ' GetCompSize already returns -1 for this case, so the pair would
                                ' not reach this point.
                                If Cls_FileInfo(0).Length < LngCls_SmallFileSize OrElse
                            Cls_FileInfo(1).Length < LngCls_SmallFileSize Then
                                    Exit Try
                                End If

                            Case CYRIBEXCompDataKind.All_ByteOrString

                            ' All_ByteOrString was already limited to equal lengths by
                            ' GetCompSize, and NoCheck_FileSize compares the shorter length
                            ' without a minimum.
                            Case CYRIBEXCompDataKind.NoCheck_FileSize
                        End Select

                        ' Chunk size grows with the data size: above 2 MiB, 1 MiB, 512 KiB, 256
                        ' KiB or 128 KiB it is 2 MiB, 1 MiB, 512 KiB, 256 KiB or 128 KiB. Data of
                        ' 64 KiB or less is read in one piece, and anything between keeps 65536.
                        ' Example: 100000 bytes are read as 65536 and then 34464.
                        Dim intBuffSize As Integer = &H10000
                        Select Case lngCompSize
                            Case Is > &H200000
                                intBuffSize = &H200000

                            Case Is > &H100000
                                intBuffSize = &H100000

                            Case Is > &H80000
                                intBuffSize = &H80000

                            Case Is > &H40000
                                intBuffSize = &H40000

                            Case Is > &H20000
                                intBuffSize = &H20000

                            Case Is <= &H10000
                                intBuffSize = lngCompSize
                        End Select

                        ' The total stays fixed as AllSize in every progress event, while
                        ' lngCompSize counts down.
                        Dim lngMaxSize As Long = lngCompSize
                        Dim lngAllCount As Long = 0

                        Using FS As New IO.FileStream(Cls_FileInfo(0).FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                            Using FS2 As New IO.FileStream(Cls_FileInfo(1).FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)

                                Try
                                    If IntCls_CompDataKind = CYRIBEXCompDataKind.Last_ByteOrString Then
                                        ' The negative offset positions each stream that many
                                        ' bytes before its end. Example: lengths 20000 and 15000
                                        ' with a 10000 limit seek to offsets 10000 and 5000.
                                        FS.Seek(lngCompSize * -1, IO.SeekOrigin.End)
                                        FS2.Seek(lngCompSize * -1, IO.SeekOrigin.End)
                                    End If

                                    Dim bin() As Byte = Nothing
                                    Dim bin2() As Byte = Nothing

                                    Do While True
                                        ' Reaching zero means every chunk matched, which is the
                                        ' only way to Equal here.
                                        If lngCompSize = 0 Then
                                            Comp_FileData_Binary = CYRIBEXFileCompResult.Equal
                                            Exit Do
                                        End If
                                        ' A negative remainder ends the loop without Equal.
                                        If lngCompSize < 0 Then Exit Do

                                        ' The last chunk is shortened to what remains. Example:
                                        ' 34464 bytes remain after one 65536-byte chunk of 100000.
                                        Dim lngReadSize As Long = intBuffSize
                                        If lngCompSize < lngReadSize Then
                                            lngReadSize = lngCompSize
                                        End If

                                        ' Buffers are resized to the chunk length each time, so
                                        ' both arrays and the memcmp count agree. CInt is safe
                                        ' because a chunk is at most 2 MiB.
                                        ReDim bin(CInt(lngReadSize - 1))
                                        Dim lngRead As Long = FS.Read(bin, 0, bin.Length)

                                        ReDim bin2(CInt(lngReadSize - 1))
                                        Dim lngRead2 As Long = FS2.Read(bin2, 0, bin2.Length)

                                        ' A differing read count is treated as a mismatch before
                                        ' memcmp runs, and memcmp compares only the bytes actually
                                        ' read.
                                        If lngRead <> lngRead2 OrElse
                                   memcmp(bin, bin2, New UIntPtr(CUInt(lngRead))) <> 0 Then
                                            Exit Do
                                        End If

                                        ' Counts the bytes confirmed equal so far, reported as
                                        ' CompSize.
                                        lngAllCount += lngRead
                                        ' Events are raised only when a handler was passed to the
                                        ' comparison call. Handlers added to Event_FileComp from
                                        ' outside receive nothing otherwise.
                                        If IntCls_Instance_Event_FileComp IsNot Nothing Then
                                            Dim eve As New CYRIBEXFileCompEventArgs(lngMaxSize, lngAllCount)
                                            RaiseEvent Event_FileComp(Me, eve)

                                            ' A handler that sets CompStop ends the loop, and the
                                            ' pair is reported as NotEqual even if the rest would
                                            ' have matched.
                                            If eve.CompStop = True Then Exit Do
                                        End If

                                        ' Decrementing by the bytes read, not the chunk size,
                                        ' keeps the remainder exact.
                                        lngCompSize -= lngRead
                                    Loop

                                    FS.Close()
                                    FS2.Close()

                                Catch ex As Exception
                                    ' エラー
                                    If FS IsNot Nothing Then FS.Close()
                                    If FS2 IsNot Nothing Then FS2.Close()
                                End Try
                            End Using
                        End Using

                    End If
                End If

            Catch ex As Exception
                ' エラー

            End Try

        End Function

        '--------------------------------------------------
        ' ファイル比較　ファイル　テキスト
        '--------------------------------------------------
        Private Function Comp_FileData_Text() As CYRIBEXFileCompResult

            ' Works on decoded strings, so lengths and limits below count characters, not bytes.
            Comp_FileData_Text = CYRIBEXFileCompResult.NotEqual

            Try
                Dim lngCompSize As Long = GetCompSize()

                ' For All_ByteOrString and NoCheck_FileSize a -1 size is tolerated, because files
                ' of different byte length can still decode to the same text. For the other kinds
                ' it ends with NotEqual.
                Select Case IntCls_CompDataKind
                    Case CYRIBEXCompDataKind.All_ByteOrString,
                         CYRIBEXCompDataKind.NoCheck_FileSize
                    Case Else
                        If lngCompSize = -1 Then
                            Exit Try
                        End If
                End Select

                ' Two empty files match without being opened.
                If Cls_FileInfo(0).Length = 0 AndAlso
                        Cls_FileInfo(1).Length = 0 Then
                    Comp_FileData_Text = CYRIBEXFileCompResult.Equal
                Else

                    Dim TextEnc(1) As System.Text.Encoding
                    Dim lngCnt As Integer
                    ' Detection is attempted for each file separately, so two files in different
                    ' encodings can still decode to equal text.
                    If IntCls_FileCompStyle = CYRIBEXFileCompStyle.Comp_CheckText Then
                        For lngCnt = 0 To 1 Step 1
                            TextEnc(lngCnt) = GetTextEncoding(Cls_FileInfo(lngCnt))
                            If TextEnc(lngCnt) Is Nothing Then
                                TextEnc(lngCnt) = Cls_TextEnc(lngCnt)
                            End If
                        Next
                    Else
                        ' Comp_Text reads with the configured encodings without detection.
                        TextEnc(0) = Cls_TextEnc(0)
                        TextEnc(1) = Cls_TextEnc(1)
                    End If

                    ' The True argument lets a byte order mark in a file override the encoding
                    ' passed here.
                    Using SR As New IO.StreamReader(Cls_FileInfo(0).FullName, TextEnc(0), True),
                              SR2 As New IO.StreamReader(Cls_FileInfo(1).FullName, TextEnc(1), True)
                        Try
                            ' Both files are read completely into memory before any normalization.
                            Dim Text1 As String = SR.ReadToEnd()
                            Dim Text2 As String = SR2.ReadToEnd()

                            ' CrLfチェックでない場合: 改行コードを LF で統一してから、比較する
                            If BlnCls_CrLfCheck = False Then
                                ' CRLF is replaced before lone CR. Otherwise "a\r\nb" would become
                                ' "a\n\nb" instead of "a\nb".
                                Text1 = Text1.Replace(vbCrLf, vbLf)
                                Text1 = Text1.Replace(vbCr, vbLf)

                                Text2 = Text2.Replace(vbCrLf, vbLf)
                                Text2 = Text2.Replace(vbCr, vbLf)
                            End If


                            ' ファイルデータ空白チェック
                            If BlnCls_LineLastSpaceOrTabCheck = True Then
                                ' The same trimming runs on each text in turn, through the shared
                                ' strText variable.
                                For lngCnt = 0 To 1 Step 1
                                    Dim strText As String = Nothing

                                    Select Case lngCnt
                                        Case 0
                                            strText = Text1
                                        Case 1
                                            strText = Text2
                                    End Select

                                    Dim lngLength As Integer

                                    ' One pass removes only one character before each break, so
                                    ' passes repeat until the length stops changing. Example: "a
                                    ' \t \n" becomes "a \t\n", then "a \n", then "a\n". Trailing
                                    ' blanks on a final row without a line break are kept.
                                    Do

                                        lngLength = strText.Length

                                        ' 空白削除
                                        strText = strText.Replace(vbTab & vbLf, vbLf)
                                        strText = strText.Replace(Space(1) & vbLf, vbLf)
                                        ' StrConv with VbStrConv.Wide produces the wide form of a
                                        ' space, so full-width spaces before LF are removed as
                                        ' well.
                                        strText = strText.Replace(StrConv(Space(1), VbStrConv.Wide) & vbLf, vbLf)

                                        ' When line endings were left unnormalized, blanks before
                                        ' CR, and so before CRLF, are stripped too.
                                        If BlnCls_CrLfCheck = True Then
                                            strText = strText.Replace(vbTab & vbCr, vbCr)
                                            strText = strText.Replace(Space(1) & vbCr, vbCr)
                                            strText = strText.Replace(StrConv(Space(1), VbStrConv.Wide) & vbCr, vbCr)

                                            strText = strText.Replace(vbTab & vbCrLf, vbCrLf)
                                            strText = strText.Replace(Space(1) & vbCrLf, vbCrLf)
                                            strText = strText.Replace(StrConv(Space(1), VbStrConv.Wide) & vbCrLf, vbCrLf)
                                        End If

                                    Loop While lngLength <> strText.Length

                                    Select Case lngCnt
                                        Case 0
                                            Text1 = strText
                                        Case 1
                                            Text2 = strText
                                    End Select

                                Next
                            End If

                            ' CHARSET判定をするならTrue
                            If BlnCls_CHARSET_Check = False Then

                                ' Cuts at most one declaration from each text: an XML encoding
                                ' first, otherwise one HTML meta charset.
                                For lngCnt = 0 To 1 Step 1
                                    Dim strText As String = Nothing

                                    Select Case lngCnt
                                        Case 0
                                            ' The upper-cased copy is used only for
                                            ' case-insensitive searching; cuts are applied to the
                                            ' original text at the same positions, so its case is
                                            ' kept.
                                            strText = Text1.ToUpper
                                        Case 1
                                            strText = Text2.ToUpper
                                    End Select

                                    ' xml encoding消す
                                    Dim lngIndex As Integer = -1
                                    ' Only the first XML declaration is examined.
                                    lngIndex = strText.IndexOf("<?XML ")
                                    If lngIndex <> -1 Then

                                        ' The declaration's closing ">" bounds the scan; reaching
                                        ' it means nothing is removed.
                                        Dim lngEnd As Integer = strText.IndexOf(">", lngIndex + 1)
                                        If lngEnd <> -1 Then

                                            Dim strFind As String = "ENCODING"
                                            ' The search for ENCODING starts at the declaration,
                                            ' and the scan below stops at its ">".
                                            Dim lngCharset As Integer = strText.IndexOf(strFind, lngIndex)
                                            If lngCharset <> -1 Then

                                                ' The scan reads the character at lngCompLen + 1, so
                                                ' the first character examined is the second one
                                                ' after ENCODING. A directly following "=" is
                                                ' therefore never examined.
                                                Dim lngCompLen As Integer = lngCharset + strFind.Length
                                                Dim blnEqual As Boolean = False
                                                Dim lngDbl As Integer = 0
                                                Dim lngSingle As Integer = 0

                                                ' Skips "=" and spaces, then follows the value. A
                                                ' closing quote counts only for the quote type that
                                                ' opened it. A space or "?" after two matching
                                                ' quotes ends the value with lngCompLen on that
                                                ' terminator.
                                                Do
                                                    If lngEnd <= lngCompLen Then
                                                        lngCompLen = lngCharset - 1
                                                        Exit Do
                                                    End If

                                                    ' Reads one character of the upper-cased copy at a
                                                    ' time.
                                                    Dim strChar As String = strText.Substring(lngCompLen + 1, 1)
                                                    If blnEqual = False Then
                                                        ' "=" と空白は読み飛ばす
                                                        If strChar <> "=" AndAlso strChar <> " " Then
                                                            ' The first other character decides whether the
                                                            ' value is double-quoted, single-quoted or unquoted.
                                                            Select Case strChar
                                                                Case """"
                                                                    lngDbl += 1
                                                                Case "'"
                                                                    lngSingle += 1
                                                            End Select
                                                            blnEqual = True
                                                        End If
                                                    Else
                                                        ' A space or "?" ends the scan. Only a value closed
                                                        ' by its second quote moves the cut end onto the
                                                        ' terminator, which keeps the terminator.
                                                        If strChar = " " OrElse strChar = "?" Then
                                                            If lngDbl = 2 OrElse
                                                               lngSingle = 2 Then
                                                                lngCompLen += 1
                                                            End If
                                                            Exit Do
                                                        End If

                                                        ' An opening quote can still appear after unquoted
                                                        ' characters, and it then starts the quote count.
                                                        If lngDbl = 0 AndAlso lngSingle = 0 Then
                                                            Select Case strChar
                                                                Case """"
                                                                    lngDbl += 1
                                                                Case "'"
                                                                    lngSingle += 1
                                                            End Select
                                                        Else
                                                            ' Only the quote type that was already opened is
                                                            ' counted, so an apostrophe inside a double-quoted
                                                            ' value is ignored.
                                                            Select Case strChar
                                                                Case """"
                                                                    If lngDbl <> 0 Then lngDbl += 1
                                                                Case "'"
                                                                    If lngSingle <> 0 Then lngSingle += 1
                                                            End Select
                                                        End If
                                                    End If

                                                    lngCompLen += 1
                                                Loop

                                                ' True only when the scan found a terminator;
                                                ' hitting the ">" bound set lngCompLen before
                                                ' lngCharset.
                                                If lngCharset < lngCompLen Then
                                                    Dim strL As String = Nothing
                                                    Dim strR As String = Nothing
                                                    Select Case lngCnt
                                                        Case 0
                                                            strL = Text1.Substring(0, lngCharset)
                                                            strR = Text1.Substring(lngCompLen)
                                                        Case 1
                                                            strL = Text2.Substring(0, lngCharset)
                                                            strR = Text2.Substring(lngCompLen)
                                                    End Select

                                                    Try
                                                        ' Leading spaces of the remainder are dropped, so a
                                                        ' following attribute moves up next to the text
                                                        ' before ENCODING.
                                                        Do While strR.StartsWith(Space(1))
                                                            strR = strR.Substring(1)
                                                        Loop

                                                    Catch ex2 As Exception

                                                    End Try

                                                    Try
                                                        ' Before "?>" every trailing space is removed;
                                                        ' otherwise one space is kept. Example: '<?xml
                                                        ' version="1.0" encoding="UTF-8"?>' becomes '<?xml
                                                        ' version="1.0"?>', and '<?xml encoding="UTF-8"
                                                        ' standalone="yes"?>' becomes '<?xml
                                                        ' standalone="yes"?>'.
                                                        Dim lngCntnt = 2
                                                        If strR.StartsWith("?>") Then lngCntnt = 1

                                                        Do While strL.EndsWith(Space(lngCntnt))
                                                            strL = strL.Substring(0, strL.Length - 1)
                                                        Loop

                                                    Catch ex2 As Exception

                                                    End Try

                                                    Select Case lngCnt
                                                        Case 0
                                                            Text1 = strL & strR
                                                        Case 1
                                                            Text2 = strL & strR
                                                    End Select
                                                    ' Skips the HTML search for this text, so a text
                                                    ' with an XML encoding keeps any meta charset.
                                                    Continue For
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' HTML handling applies only when there is an <HTML tag
                                    ' followed by </HEAD, with <HEAD before that end.
                                    lngIndex = strText.IndexOf("<HTML")
                                    If lngIndex <> -1 Then
                                        ' The start of </HEAD bounds both the META search and the
                                        ' value scan.
                                        Dim lngEnd As Integer = strText.IndexOf("</HEAD", lngIndex + 1)
                                        If lngEnd <> -1 Then
                                            ' ヘッダーの範囲
                                            lngIndex = strText.IndexOf("<HEAD", lngIndex)
                                            ' The <HEAD found must lie before </HEAD, or the text
                                            ' is left unchanged.
                                            If lngIndex <> -1 _
                                           AndAlso lngIndex < lngEnd Then
                                                Dim lngStart As Integer = lngIndex
                                                Do

                                                    ' Walks META tags in order from the head start and
                                                    ' stops at the first one past </HEAD.
                                                    lngStart = strText.IndexOf("<META", lngStart)

                                                    If lngStart = -1 OrElse
                                               lngStart > lngEnd Then
                                                        Exit Do
                                                    End If

                                                    ' The end of this META tag, used to check that
                                                    ' CHARSET belongs to it.
                                                    Dim lngSele As Integer = strText.IndexOf(">", lngStart + 1)

                                                    ' META の範囲です
                                                    Dim strFind As String = "CHARSET"
                                                    ' CHARSET is accepted only inside the current META
                                                    ' tag, as in charset="utf-8" or content="text/html;
                                                    ' charset=utf-8".
                                                    Dim lngCharset As Integer = strText.IndexOf(strFind, lngStart)
                                                    If lngCharset <> -1 _
                                                   AndAlso lngCharset < lngSele Then

                                                        Dim lngCompLen As Integer = lngCharset + strFind.Length
                                                        Dim blnEqual As Boolean = False
                                                        Dim lngDbl As Integer = 0
                                                        Dim lngSingle As Integer = 0

                                                        ' "="と""、または、"="と''か調べ 外す
                                                        Do
                                                            ' Unlike the XML case, the bound here is the start
                                                            ' of </HEAD, not the end of the META tag.
                                                            If lngEnd <= lngCompLen Then
                                                                lngCompLen = lngCharset - 1
                                                                Exit Do
                                                            End If

                                                            Dim strChar As String = strText.Substring(lngCompLen + 1, 1)
                                                            If blnEqual = False Then
                                                                ' "=" と空白は読み飛ばす
                                                                If strChar <> "=" AndAlso strChar <> " " Then
                                                                    Select Case strChar
                                                                        Case """"
                                                                            lngDbl += 1
                                                                        Case "'"
                                                                            lngSingle += 1
                                                                    End Select
                                                                    blnEqual = True
                                                                End If
                                                            Else
                                                                ' Space, ">" or ";" end the value. Cutting through
                                                                ' the terminator happens after a quoted value or an
                                                                ' unquoted one. Example: '<meta charset="utf-8">'
                                                                ' becomes '<meta >'. In content="text/html;
                                                                ' charset=utf-8" only charset=utf-8 is cut, and the
                                                                ' closing quote of content stays.
                                                                If strChar = " " OrElse strChar = ">" OrElse strChar = ";" Then
                                                                    If lngDbl = 2 OrElse
                                                                  lngSingle = 2 OrElse
                                                                  (lngDbl = 0 AndAlso lngSingle = 0) Then
                                                                        lngCompLen += 1
                                                                    End If
                                                                    Exit Do
                                                                End If

                                                                If lngDbl = 0 AndAlso lngSingle = 0 Then
                                                                    Select Case strChar
                                                                        Case """"
                                                                            lngDbl += 1
                                                                        Case "'"
                                                                            lngSingle += 1
                                                                    End Select
                                                                Else
                                                                    Select Case strChar
                                                                        Case """"
                                                                            If lngDbl <> 0 Then lngDbl += 1
                                                                        Case "'"
                                                                            If lngSingle <> 0 Then lngSingle += 1
                                                                    End Select
                                                                End If
                                                            End If

                                                            lngCompLen += 1
                                                        Loop

                                                        If lngCharset >= lngCompLen Then
                                                            ' 次
                                                            Continue Do
                                                        End If

                                                        ' charsetより前と後を１つにする
                                                        Dim StrR As String = Nothing
                                                        ' The cut is made in the original-case text at
                                                        ' positions found in the upper-cased copy.
                                                        Select Case lngCnt
                                                            Case 0
                                                                Dim StrL As String = Text1.Substring(0, lngCharset)
                                                                StrR = Text1.Substring(lngCompLen)
                                                                Text1 = StrL & StrR
                                                            Case 1
                                                                Dim StrL As String = Text2.Substring(0, lngCharset)
                                                                StrR = Text2.Substring(lngCompLen)
                                                                Text2 = StrL & StrR
                                                        End Select
                                                        ' Only the first charset found is removed from each
                                                        ' text.
                                                        Continue For
                                                    End If

                                                    ' A META without a charset is skipped by continuing
                                                    ' the search from its closing ">".
                                                    lngStart = lngSele
                                                Loop
                                            End If
                                        End If
                                    End If
                                Next
                            End If

                            ' 任意の行を消す場合の文字列
                            If BlnCls_SelectIgnoreRow = True _
                           AndAlso IsNothing(StrCls_SelectIgnoreRowText) = False _
                           AndAlso StrCls_SelectIgnoreRowText <> "" Then
                                ' 任意の行を消す
                                ' 検索文字列
                                Dim StrFind As String = StrCls_SelectIgnoreRowText

                                ' A row is removed only when the search text begins it, at index 0
                                ' or right after CR or LF; matches inside a row are stepped past.
                                ' The removed span runs from the line break before the row up to
                                ' its own line break, and that break stays. Example with "#":
                                ' "a\n#x\nb" becomes "a\nb", "a\n#x" becomes "a", and "#x\nb"
                                ' becomes "\nb".
                                For lngCnt = 0 To 1 Step 1
                                    Dim strText As String = Nothing

                                    Select Case lngCnt
                                        Case 0
                                            strText = Text1
                                        Case 1
                                            strText = Text2
                                    End Select

                                    ' 検索開始位置
                                    Dim lngStart As Integer = 0

                                    ' lngStart is not moved after a removal, because text before
                                    ' the removed row is unchanged, so consecutive ignored rows go
                                    ' one after another. Example with "#": "a\n#x\n#y\nb" becomes
                                    ' "a\n#y\nb", then "a\nb".
                                    Do While True

                                        ' 検索する
                                        Dim lngIndex As Integer = strText.IndexOf(StrFind, lngStart, Cls_StringComparison)
                                        ' ない場合、終了
                                        If lngIndex = -1 Then Exit Do

                                        ' 行頭ではない場合

                                        Dim lngNoRowFeet As Integer = lngIndex

                                        ' 開始位置が行末ではない場合
                                        If lngNoRowFeet <> 0 AndAlso
                                      strText.Substring(lngIndex - 1, 1) <> vbCrLf AndAlso
                                      strText.Substring(lngIndex - 1, 1) <> vbCr AndAlso
                                      strText.Substring(lngIndex - 1, 1) <> vbLf Then

                                            ' The match is inside a row, so the search resumes
                                            ' just after it.
                                            lngStart = lngIndex + StrFind.Length
                                            Continue Do
                                        End If


                                        ' 改行を探す
                                        Dim lngNoRowAfter As Integer = -1

                                        ' The row end is searched from the match position, trying
                                        ' CRLF first, then CR, then LF.
                                        lngNoRowAfter = strText.IndexOf(vbCrLf, lngNoRowFeet)

                                        If lngNoRowAfter = -1 Then
                                            lngNoRowAfter = strText.IndexOf(vbCr, lngNoRowFeet)
                                            If lngNoRowAfter = -1 Then
                                                lngNoRowAfter = strText.IndexOf(vbLf, lngNoRowFeet)
                                            End If
                                        End If

                                        ' With no line break after it, the row is the last one: it
                                        ' is cut off together with the break in front of it.
                                        If lngNoRowAfter = -1 Then
                                            ' なし
                                            If lngNoRowFeet = 0 Then
                                                strText = ""
                                            Else
                                                ' A CRLF in front is removed as two characters; a
                                                ' lone CR or LF as one.
                                                If lngNoRowFeet >= 2 AndAlso strText.Substring(lngNoRowFeet - 2, 2) = vbCrLf Then
                                                    strText = strText.Substring(0, lngNoRowFeet - 2)
                                                Else
                                                    strText = strText.Substring(0, lngNoRowFeet - 1)
                                                End If
                                            End If
                                        Else
                                            ' あった場合

                                            Dim StrL As String = Nothing
                                            Dim StrR As String = Nothing
                                            ' A row at the very start has no break in front, so
                                            ' only the row itself goes and its own break remains.
                                            If lngNoRowFeet = 0 Then
                                                StrL = ""
                                            Else
                                                ' Drops the single break character in front of the
                                                ' row; the next line widens this to two characters
                                                ' for CRLF.
                                                StrL = strText.Substring(0, lngNoRowFeet - 1)
                                                If lngNoRowFeet >= 2 AndAlso strText.Substring(lngNoRowFeet - 2, 2) = vbCrLf Then
                                                    StrL = strText.Substring(0, lngNoRowFeet - 2)
                                                End If
                                            End If
                                            ' The remainder starts at the row's own line break,
                                            ' which keeps the rows on either side separated.
                                            StrR = strText.Substring(lngNoRowAfter)

                                            strText = StrL & StrR
                                        End If
                                    Loop

                                    ' The edited text is written back to the matching side.
                                    Select Case lngCnt
                                        Case 0
                                            Text1 = strText
                                        Case 1
                                            Text2 = strText
                                    End Select
                                Next
                            End If

                            ' Local copy of IsTextCompString; the size rules below can switch it
                            ' off for this call only.
                            Dim flgCompString As Boolean = BlnCls_TextCompString

                            ' ファイル容量
                            Select Case IntCls_CompDataKind
                                ' Example with the 10000 default: texts of 9000 and 12000
                                ' characters skip the comparison and stay NotEqual. Texts that are
                                ' long enough are cut to their first 10000 characters.
                                Case CYRIBEXCompDataKind.Start_ByteOrString

                                    If Text1.Length < LngCls_Start_ByteOrString_Size Then
                                        flgCompString = False
                                    End If

                                    If Text2.Length < LngCls_Start_ByteOrString_Size Then
                                        flgCompString = False
                                    End If

                                    ' lngCompSize is reused here as a character count; its byte
                                    ' value was needed only for the -1 test.
                                    lngCompSize = LngCls_Start_ByteOrString_Size
                                    Text1 = Left(Text1, lngCompSize)
                                    Text2 = Left(Text2, lngCompSize)

                                ' Same rule as Start_ByteOrString, but the last characters are
                                ' kept via Right.
                                Case CYRIBEXCompDataKind.Last_ByteOrString

                                    If Text1.Length < LngCls_Last_ByteOrString_Size Then
                                        flgCompString = False
                                    End If

                                    If Text2.Length < LngCls_Last_ByteOrString_Size Then
                                        flgCompString = False
                                    End If

                                    lngCompSize = LngCls_Last_ByteOrString_Size
                                    Text1 = Right(Text1, lngCompSize)
                                    Text2 = Right(Text2, lngCompSize)

                                ' Both texts are cut to the shorter length and must still be at
                                ' least SmallFileSize. Example: 12000 and 15000 characters with a
                                ' 10000 limit compare their first 12000 characters.
                                Case CYRIBEXCompDataKind.SmallFileSize

                                    lngCompSize = Text1.Length
                                    If lngCompSize > Text2.Length Then
                                        lngCompSize = Text2.Length
                                    End If

                                    Text1 = Left(Text1, lngCompSize)
                                    Text2 = Left(Text2, lngCompSize)

                                    If Text1.Length < LngCls_SmallFileSize Then
                                        flgCompString = False
                                    End If

                                    If Text2.Length < LngCls_SmallFileSize Then
                                        flgCompString = False
                                    End If


                                ' Unlike binary mode, the whole texts are compared here, so one
                                ' text being a prefix of the other does not make them equal.
                                Case CYRIBEXCompDataKind.NoCheck_FileSize

                                    ' 普通に見る
                                    If BlnCls_Comp_FileSize = True Then
                                        ' Equal lengths set Equal in advance. That result stands
                                        ' only if the string comparison is skipped; otherwise the
                                        ' comparison decides.
                                        If Text1.Length = Text2.Length Then
                                            Comp_FileData_Text = CYRIBEXFileCompResult.Equal
                                        Else
                                            flgCompString = False
                                        End If
                                    End If

                                ' Whole normalized texts are compared, with no length condition.
                                Case CYRIBEXCompDataKind.All_ByteOrString

                            End Select

                            ' When a size rule or IsTextCompString turned this off, the result set
                            ' above, usually NotEqual, is kept.
                            If flgCompString = True Then
                                ' 比較
                                If String.Compare(Text1, Text2, Cls_StringComparison) = 0 Then
                                    Comp_FileData_Text = CYRIBEXFileCompResult.Equal
                                Else
                                    Comp_FileData_Text = CYRIBEXFileCompResult.NotEqual
                                End If
                            End If

                            ' Closes the readers on success; the Catch below and the Using block
                            ' also release them.
                            SR.Close()
                            SR2.Close()

                        Catch ex As Exception
                            ' ファイルデータ
                            If SR IsNot Nothing Then SR.Close()
                            If SR2 IsNot Nothing Then SR2.Close()

                        End Try
                    End Using
                End If

            Catch ex As Exception

            End Try
        End Function

        ' 比較データサイズ
        Private Function GetCompSize() As Long

            ' -1 tells both data comparers that the lengths rule out the selected kind of
            ' comparison.
            GetCompSize = -1

            Try

                Select Case IntCls_CompDataKind
                    ' Example: lengths 500 and 500 give 500, while 500 and 501 give -1.
                    Case CYRIBEXCompDataKind.All_ByteOrString
                        If Cls_FileInfo(0).Length = Cls_FileInfo(1).Length Then
                            GetCompSize = Cls_FileInfo(0).Length
                        End If
                    ' The result is the smallest of the origin length, the limit and the
                    ' destination length. Example: 20000 and 12000 with a 10000 limit give 10000;
                    ' 20000 and 8000 give 8000.
                    Case CYRIBEXCompDataKind.Start_ByteOrString
                        GetCompSize = Cls_FileInfo(0).Length
                        If GetCompSize >= LngCls_Start_ByteOrString_Size Then
                            GetCompSize = LngCls_Start_ByteOrString_Size
                        End If
                        If GetCompSize > Cls_FileInfo(1).Length Then
                            GetCompSize = Cls_FileInfo(1).Length
                        End If

                    ' Same capping as Start_ByteOrString; the binary comparer then reads that many
                    ' bytes from each file's end.
                    Case CYRIBEXCompDataKind.Last_ByteOrString
                        GetCompSize = Cls_FileInfo(0).Length
                        If GetCompSize > LngCls_Last_ByteOrString_Size Then
                            GetCompSize = LngCls_Last_ByteOrString_Size
                        End If
                        If GetCompSize > Cls_FileInfo(1).Length Then
                            GetCompSize = Cls_FileInfo(1).Length
                        End If

                    ' Example with a 10000 limit: lengths 8000 and 20000 give -1, and 12000 and
                    ' 20000 give 12000.
                    Case CYRIBEXCompDataKind.SmallFileSize
                        GetCompSize = Cls_FileInfo(0).Length
                        If GetCompSize > Cls_FileInfo(1).Length Then
                            GetCompSize = Cls_FileInfo(1).Length
                        End If

                        ' The shorter file must reach the limit, or the pair is rejected.
                        If LngCls_SmallFileSize > GetCompSize Then
                            GetCompSize = -1
                        End If

                    ' Never -1: the shorter length is used, and 0 if either file is empty.
                    Case CYRIBEXCompDataKind.NoCheck_FileSize
                        GetCompSize = Cls_FileInfo(0).Length
                        If GetCompSize > Cls_FileInfo(1).Length Then
                            GetCompSize = Cls_FileInfo(1).Length
                        End If
                End Select
            Catch ex As Exception

            End Try
        End Function

        '----------------------------------------
        ' イベント
        '----------------------------------------

        '----------------------------------------
        ' 処理中のイベントハンドルを設定
        '----------------------------------------
        Private IntCls_Instance_Event_FileComp As FileCompEventHandler = Nothing

        ''' <summary>
        ''' Keeps the delegate in a field so the same instance can be detached later. The field
        ''' being set is also what lets the binary loop raise progress events.
        ''' </summary>
        Private Sub AddHandler_Event_FileComp(Ev As FileCompEventHandler)
            Try
                If Ev IsNot Nothing Then
                    ' A new handler replaces the field's value; RemoveHandler_Event_FileComp
                    ' detaches only the one held there.
                    IntCls_Instance_Event_FileComp = Ev
                    AddHandler Event_FileComp, IntCls_Instance_Event_FileComp
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Runs in the Finally of both comparison calls and clears the field, so the next call
        ''' starts with no handler.
        ''' </summary>
        Private Sub RemoveHandler_Event_FileComp()

            Try
                If IntCls_Instance_Event_FileComp IsNot Nothing Then
                    RemoveHandler Event_FileComp, IntCls_Instance_Event_FileComp
                    IntCls_Instance_Event_FileComp = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Signature shared by Event_FileComp and the handler parameter of the comparison calls.
        ''' </summary>
        Public Delegate Sub FileCompEventHandler(sender As Object, e As CYRIBEXFileCompEventArgs)

    End Class

    '----------------------------------------
    ' イベントデータクラス
    '----------------------------------------

    Public Class CYRIBEXFileCompEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Created once per matched chunk in binary comparison, with the total to compare and the
        ''' bytes confirmed so far. Example for 100000 bytes: (100000, 65536), then (100000,
        ''' 100000).
        ''' </summary>
        Public Sub New(LngVal_AllSize As Long,
                       LngVal_CompSize As Long)
            Try
                LngCls_AllSize = LngVal_AllSize
                LngCls_CompSize = LngVal_CompSize

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Total bytes in the compared span, which can be shorter than the files for the Start,
        ''' Last and prefix kinds.
        ''' </summary>
        Private LngCls_AllSize As Long

        '全体ファイルサイズ
        ReadOnly Property AllSize As Long
            Get
                Return LngCls_AllSize
            End Get
        End Property

        ''' <summary>
        ''' Running count of bytes compared and found equal.
        ''' </summary>
        Private LngCls_CompSize As Long

        '完了サイズ
        ReadOnly Property CompSize As Long
            Get
                Return LngCls_CompSize
            End Get
        End Property

        ''' <summary>
        ''' A handler sets this to True to end the comparison; the pair is then reported as
        ''' NotEqual.
        ''' </summary>
        Private BlnCls_Stop As Boolean = False

        '処理停止フラグ
        '   Trueであれば 処理を停止
        Property CompStop As Boolean
            Get
                Return BlnCls_Stop
            End Get
            Set(value As Boolean)
                BlnCls_Stop = value
            End Set
        End Property
    End Class


End Class
