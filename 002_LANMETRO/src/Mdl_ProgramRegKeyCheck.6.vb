' Builds license key data for each entry of a run list and saves it as three files in a
' per-program data folder. The INI file gets the user name and the first key block as Base64, the
' DAT file gets the second block as Base64, and a binary KCF file gets the third block followed by
' a run record. The incoming registration key bytes are split three ways into 60-byte slices. Each
' slice goes through an XOR mask, a byte substitution table and a BlockMove shift, all picked at
' random, and the random picks are stored in the same 1024-byte block so they can be reversed. The
' stored bits are interleaved with random bits, a 254-byte code table is XORed in, and the used
' region passes through one last substitution picked by IntRef_AllTableNo Mod 10. The result
' equals DateRef_Date only once at least one entry has been fully written.
Option Explicit On

Imports System.IO

Partial Module Mdl_ProgramRegKeyCheck

    ''' <summary>
    ''' Length of each of the three key slices. ByteRef_RegKey is dealt byte by byte into three
    ''' arrays of this size, so the split loop can take at most three times this many bytes (180).
    ''' </summary>
    Private Const CstIntMdl_IniOneRegKeySize As Integer = 60
#If False Then
    ''' <summary>
    ''' The literal False condition excludes everything up to #End If from compilation, so none of
    ''' these declarations is part of the build.
    ''' </summary>
    Private Const CstIntMdl_Key_AllMask As Integer = 260               'Keyデータの入るマスクサイズ260 256  + 4

    Private Const CstIntMdl_Key3_Key0StartNo As Integer = 130 'KEY3のデータの開始位置

    ' ファイル属性
    Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10
    'ディレクトリ (マスクで確認する場合は 同時にFILE_ATTRIBUTE_DIRECTORYも確認したほうがよい)
    Private Const FILE_ATTRIBUTE_REPARSE_POINT As Integer = &H400
#End If
    '再解析ポイントを持つ (リンク フォルダ関連)

    'チェック用  ※不具合でこのような対応

    ''' <summary>
    ''' レジストリ書き込みおよび情報書き込み用
    ''' </summary>
    ''' <param name="ByteRef_RegKey"></param>
    ''' <param name="StrRef_WriteKey"></param>
    ''' <param name="StrRef_UserName"></param>
    ''' <param name="IntRef_AllTableNo"></param>
    ''' <param name="IntRef_GetFileBlockNo"></param>
    ''' <param name="DateRef_Date"></param>
    ''' <param name="ClsRef_RList"></param>
    ''' <param name="ByteRef_CheckData"></param>
    ''' <param name="StrVal_LicenseFileName">ライセンスファイル名</param>
    ''' <param name="StrVal_OkFileName">OK(NG)結果出力用のファイル名(*) ありの場合は頭のNGINFOは負つけない拡張子をつけない</param>
    ''' <param name="ClsVal_PG_RUN_NAME_INFO"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function Fnc_SetIniMyRegKey(ByRef ByteRef_RegKey() As Byte, ByRef StrRef_WriteKey As String,
                                       ByRef StrRef_UserName As String, ByRef IntRef_AllTableNo As Integer,
                                       ByRef IntRef_GetFileBlockNo As Integer,
                                       ByRef DateRef_Date As Date, ByRef ClsRef_RList As ArrayList,
                                       ByRef ByteRef_CheckData() As Byte,
                                       ByVal StrVal_LicenseFileName As String, ByVal StrVal_OkFileName As String,
                                       ByVal ClsVal_PG_RUN_NAME_INFO As NSDPGName.CYRIBEX_PG_Name_Info) As Date

        ' FreeFile handle of the file currently open, or 0 when none is open. Finally closes it
        ' only when it is nonzero, so every normal FileClose below resets it to 0.
        Dim IntLocal_FileNo As Short                       '１〜
        ' Guard so the close step in Finally runs once.
        Dim BlnLocal_FileClose As Boolean
        ' Used for the path lookup and the INI writes for every entry, and disposed in Finally.
        Dim ClsLocal_File As New CYRIBEXFile

        Try

            Dim StrLocal_PGIni As String

            Dim StrLocal_Ini As String = Nothing
            Dim StrLocal_Dat As String = Nothing
            Dim StrLocal_RegKeyFile As String = Nothing

            Dim StrLocal_Section As String = Nothing
            Dim StrLocal_Key As String = Nothing

            Dim IntLocal_MovePosition As Integer
            Dim IntLocal_PvCount As Integer
            Dim IntLocal_No2 As Integer

            Dim StrLocal_DataFolder As String = Nothing

            Dim ByteLocal_PvKey1EncBase64 As Byte() = Nothing
            Dim ByteLocal_PvKey1CodeTable As Byte() = Nothing
            Dim ByteLocal_PvKey2EncBase64 As Byte() = Nothing
            Dim ByteLocal_PvKey2CodeTable As Byte() = Nothing
            Dim ByteLocal_PvKey3EncBase64 As Byte() = Nothing
            Dim ByteLocal_PvKey3CodeTable As Byte() = Nothing
            Dim ByteLocal_PvCheckNo(2) As Byte

            Dim ByteLocal_CheckFunctionNoChangeTable1 As Byte() = Nothing
            Dim ByteLocal_CheckFunctionNoChangeTable2 As Byte() = Nothing
            Dim ByteLocal_CheckFunctionNoChangeTable3 As Byte() = Nothing

            Dim ByteLocal_PvKey1 As Byte() = Nothing
            Dim ByteLocal_PvKey2 As Byte() = Nothing
            Dim ByteLocal_PvKey3 As Byte() = Nothing

            Dim IntLocal_PvKeyAreaPosition(2) As Integer  'キーの書き込み位置取得
            Dim IntLocal_PvMaskPosition(2) As Integer    'マスクの書き込み位置取得
            Dim IntLocal_PvCopyPosition(2) As Integer    'コピー元の書き込み位置取得
            Dim ByteLocal_PvKeyMask As Byte() = Nothing
            Dim ByteLocal_PvWorkChangeTable As Byte() = Nothing
            Dim ByteLocal_PvKeyChangeTable2 As Byte() = Nothing
            Dim ByteLocal_ADDKey As Byte() = Nothing

            Dim IntLocal_DummyPosition As Integer

            Dim StrLocal_KeyOneData(2) As String
            Dim IntLocal_FileSize As Integer

            Dim StrLocal_DatIni As String = Nothing

            Dim ByteLocal_Redata() As Byte = Nothing

            ' Default result is DateRef_Date moved back one day, then one month, then one year. It
            ' is what comes back on an early exit, on a list with no usable entries, or on an
            ' exception swallowed before any entry finishes, so a caller can spot failure because
            ' the result differs from DateRef_Date.
            Fnc_SetIniMyRegKey = DateAdd(DateInterval.Year, -1, DateAdd(DateInterval.Month, -1,
                                         DateAdd(DateInterval.Day, -1, DateRef_Date)))
            IntLocal_FileNo = 0
            BlnLocal_FileClose = False

            'アプリケーションのデータ書き込みフォルダ取得
            Dim StrLocal_ProjectName As String = Nothing
            Dim StrLocal_PG_Name As String = Nothing
            Dim StrLocal_PG_PATH As String = Nothing

            ' Fills the project name, program name and program path name by reference. These build
            ' the folder and the three file names below.
            Fnc_GetAppAndProgramFloderName(StrLocal_ProjectName,
                                         StrLocal_PG_Name, StrLocal_PG_PATH)

            ' INI path beside the program. StrLocal_Ini starts with this value, but each entry
            ' replaces it with the data-folder path.
            StrLocal_PGIni = ClsLocal_File.GetMyPath & Path.DirectorySeparatorChar & StrLocal_PG_PATH & ".INI"
            StrLocal_Ini = StrLocal_PGIni

            'ライセンスファイル生成
            'ライセンスファイルの作成
            If SetPgNameInfo(ByteRef_CheckData, StrVal_LicenseFileName, False) = False Then
                ' License file setup failed, so the function returns the backdated result and
                ' writes nothing.
                Exit Function
            End If

            Dim IntLocal_No As Integer
            ' Each entry is processed in full, but every entry targets the same three output paths
            ' and each pass deletes them first. Only the last processed entry's files remain.
            For IntLocal_No = 0 To ClsRef_RList.Count - 1
                With DirectCast(ClsRef_RList.Item(IntLocal_No), CYRIBEX_R_LIST_INFO)
                    ' Entries marked -1 are skipped and do not change the result.
                    If .IntCls_CheckNo = -1 Then
                        Continue For
                    End If
                    StrLocal_DatIni = .StrCls_DAT_File     'INIファイル読み込み

                    '書き込みデータ
                    'バイナリ書き込み
                    IntLocal_FileNo = CShort(FreeFile())
                    ' Opened read-only and shared only to pull one small block, then closed before
                    ' any output is written.
                    FileOpen(IntLocal_FileNo, StrLocal_DatIni, OpenMode.Binary,
                             OpenAccess.Read, OpenShare.Shared, -1)


                    ' Seek is 1-based, so reading starts at zero-based byte 1064. ReDim(64) gives
                    ' 65 elements, and FileGet fills all of them.
                    Seek(IntLocal_FileNo, 1024 + 40 + 1)
                    ReDim ByteLocal_Redata(64)
                    FileGet(IntLocal_FileNo, ByteLocal_Redata)
                    FileClose(IntLocal_FileNo)
                    IntLocal_FileNo = 0

                    '復号
                    IntLocal_PvCount = 0 'KEY順

                    ' Bytes 0 to 3 are left as read. The counter is incremented and then reset
                    ' whenever it is 4 or less, which holds right after each increment. As
                    ' written, every byte from 4 to 63 is therefore XORed with byte 0.
                    For IntLocal_No2 = 4 To 63
                        ByteLocal_Redata(IntLocal_No2) = ByteLocal_Redata(IntLocal_No2) Xor
                                                           ByteLocal_Redata(IntLocal_PvCount)
                        IntLocal_PvCount += 1
                        If 4 >= IntLocal_PvCount Then
                            IntLocal_PvCount = 0
                        End If
                    Next

                    Dim ShtLocal_DataPosition As Short
                    Dim IntLocal_ChangeTableNo As Integer

                    ' After the XOR step, bytes 4 and 5 form the Short that picks the substitution
                    ' table applied to bytes 6 to 63.
                    CopyMemory_S_B(ShtLocal_DataPosition, ByteLocal_Redata(4), 2)       'データ位置取得
                    Fnc_SetChangeTableNo(ShtLocal_DataPosition, ByteLocal_PvWorkChangeTable)
                    For IntLocal_No2 = 6 To 63
                        ByteLocal_Redata(IntLocal_No2) = ByteLocal_PvWorkChangeTable(ByteLocal_Redata(IntLocal_No2))
                    Next
                    Dim ShtLocal_MADE_Position As Short
                    ' Taken from bytes 6 and 7 after the substitution.
                    CopyMemory_S_B(ShtLocal_MADE_Position, ByteLocal_Redata(6), 2)       'データ位置取得

                    'Keyはアプリケーションデータフォルダに書き込み
                    StrLocal_DataFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                    ' Prefers the all-users application data folder, then the per-user one, then
                    ' the program folder. Each choice gets ProjectName and PG_Name appended as two
                    ' folder levels.
                    If String.IsNullOrEmpty(StrLocal_DataFolder) = True Then
                        StrLocal_DataFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                        If String.IsNullOrEmpty(StrLocal_DataFolder) = True Then
                            StrLocal_Ini = ClsLocal_File.GetMyPath & Path.DirectorySeparatorChar & StrLocal_ProjectName &
                                            Path.DirectorySeparatorChar & StrLocal_PG_Name
                        Else
                            StrLocal_Ini = StrLocal_DataFolder.Trim & Path.DirectorySeparatorChar & StrLocal_ProjectName &
                                            Path.DirectorySeparatorChar & StrLocal_PG_Name
                        End If
                    Else
                        StrLocal_Ini = StrLocal_DataFolder.Trim & Path.DirectorySeparatorChar & StrLocal_ProjectName &
                                        Path.DirectorySeparatorChar & StrLocal_PG_Name
                    End If

                    'フォルダ作成
                    Directory.CreateDirectory(StrLocal_Ini)

                    '書込用Key生成
                    StrLocal_RegKeyFile = StrLocal_Ini & Path.DirectorySeparatorChar & StrLocal_PG_PATH & ".KCF"
                    ' All three outputs share the program path name and differ only by extension.
                    StrLocal_Dat = StrLocal_Ini & Path.DirectorySeparatorChar & StrLocal_PG_PATH & ".DAT"
                    StrLocal_Ini = StrLocal_Ini & Path.DirectorySeparatorChar & StrLocal_PG_PATH & ".INI"
                    'Iniファイルがある場合削除
                    Using ClsLocal_DelFile As New CYRIBEXFile
                        ' Old files are removed first so every output starts empty. A binary
                        ' FilePut over a longer existing KCF would otherwise leave its old tail
                        ' bytes in place.
                        If ClsLocal_DelFile.IsFile(StrLocal_Ini) = True Then
                            ClsLocal_DelFile.DeleteFile(StrLocal_Ini)
                        End If
                        If ClsLocal_DelFile.IsFile(StrLocal_Dat) = True Then
                            ClsLocal_DelFile.DeleteFile(StrLocal_Dat)
                        End If

                        If ClsLocal_DelFile.IsFile(StrLocal_RegKeyFile) = True Then
                            ClsLocal_DelFile.DeleteFile(StrLocal_RegKeyFile)
                        End If
                    End Using
                    ' The user name is stored as plain text under USER/NAME.
                    StrLocal_Section = "USER"
                    StrLocal_Key = "NAME"
                    '　名前書込み
                    ClsLocal_File.SetPrivateProfile(StrLocal_Ini, StrLocal_Section, StrLocal_Key,
                                                          StrRef_UserName)

                    'ライセンスファイル書き込み調整データ生成
                    ReDim ByteLocal_ADDKey(1023)
                    ' The 1024-byte block starts as random bytes. Only the offsets written below
                    ' carry data, and the rest stays random filler.
                    For IntLocal_PvCount = 0 To 1023
                        ByteLocal_ADDKey(IntLocal_PvCount) = CByte(GetRndNo(Byte.MaxValue))
                    Next
                    '1,2,3生成
                    ReDim ByteLocal_PvKey1(CstIntMdl_IniOneRegKeySize - 1)
                    ReDim ByteLocal_PvKey2(CstIntMdl_IniOneRegKeySize - 1)
                    ReDim ByteLocal_PvKey3(CstIntMdl_IniOneRegKeySize - 1)
                    Dim IntLocal_PvCount2 As Integer = 0
                    Dim IntLocal_PvCount3 As Integer = 0

                    ' ReDim Preserve keeps the existing bytes and zero-fills any added ones, or
                    ' drops extras. This guarantees exactly CstIntMdl_CreateCheckRegKeySize bytes
                    ' for the split below.
                    ReDim Preserve ByteRef_RegKey(CstIntMdl_CreateCheckRegKeySize - 1)  'チェック番号，対象ライセンスファイル名分拡張

                    ' Deals the key out in groups of three: bytes 0, 1 and 2 go to slot 0 of KEY1,
                    ' KEY2 and KEY3, bytes 3, 4 and 5 go to slot 1, and so on. Each pass reads
                    ' three bytes, so the size must be a multiple of 3 and no more than 180 for
                    ' the indexes to stay in range.
                    For IntLocal_PvCount = 0 To CstIntMdl_CreateCheckRegKeySize - 1 Step 3
                        ByteLocal_PvKey1(IntLocal_PvCount2) = ByteRef_RegKey(IntLocal_PvCount3)
                        IntLocal_PvCount3 += 1

                        ByteLocal_PvKey2(IntLocal_PvCount2) = ByteRef_RegKey(IntLocal_PvCount3)

                        IntLocal_PvCount3 += 1
                        ByteLocal_PvKey3(IntLocal_PvCount2) = ByteRef_RegKey(IntLocal_PvCount3)
                        IntLocal_PvCount3 += 1
                        IntLocal_PvCount2 += 1
                    Next

                    Fnc_GetChangeTableNo(IntLocal_ChangeTableNo, ByteLocal_PvKeyChangeTable2)
                    ' Random base offset for every field in the block, rounded down to a multiple
                    ' of 3 and never 0. A draw of 100 gives 100 \ 3 * 3 = 99. If the draw stays at
                    ' 255 or below, the highest index used, 524 + 255 = 779, stays inside the 1024
                    ' bytes.
                    Do
                        'ダミーの位置設定
                        IntLocal_DummyPosition = CShort(GetRndNo(Byte.MaxValue) \ 3) * 3 '座標変換，3データで1グループになっている，
                    Loop While IntLocal_DummyPosition = 0
                    IntPub_Debug_Check_No(0) = IntLocal_PvCopyPosition(0)
                    ' Random XOR source for KEY1. The same bytes are stored in the block so the
                    ' mask can be undone.
                    GetRandomCode(64, ByteLocal_PvKey1EncBase64)  'ベース64データ取得

                    'KEY1生成
                    IntLocal_PvMaskPosition(0) = GetRndNo(20)
                    IntPub_Debug_Check_No(1) = IntLocal_PvMaskPosition(0)
                    ' The random mask number selects the index table. The number itself is stored
                    ' at offset 520.
                    Fnc_GetMaskNo(IntLocal_PvMaskPosition(0), ByteLocal_PvKeyMask)
                    'マスク生成
                    For IntLocal_PvCount = 0 To CstIntMdl_IniOneRegKeySize - 1
                        ' Each mask entry indexes the 64-byte random source, so the mask table's
                        ' values must stay below 64.
                        ByteLocal_PvKey1(IntLocal_PvCount) = ByteLocal_PvKey1(IntLocal_PvCount) Xor
                            ByteLocal_PvKey1EncBase64(ByteLocal_PvKeyMask(IntLocal_PvCount))
                    Next

                    '位置データ書き込み
                    IntLocal_PvKeyAreaPosition(0) = GetRndNo(10)
                    IntPub_Debug_Check_No(2) = IntLocal_PvKeyAreaPosition(0)
                    ' The substitution table is picked by a random number stored at offset 256, so
                    ' a reader can fetch the same table and invert it.
                    Fnc_GetChangeTableNo(IntLocal_PvKeyAreaPosition(0), ByteLocal_PvWorkChangeTable)
                    For IntLocal_PvCount = 0 To CstIntMdl_IniOneRegKeySize - 1
                        ByteLocal_PvKey1(IntLocal_PvCount) = ByteLocal_PvWorkChangeTable(ByteLocal_PvKey1(IntLocal_PvCount))
                    Next
                    '書き込み座標調整
                    IntLocal_PvCopyPosition(0) = GetRndNo(10)
                    IntPub_Debug_Check_No(3) = IntLocal_PvCopyPosition(0)
                    IntLocal_MovePosition = IntLocal_PvCopyPosition(0)
                    ' For KEY1 the move comes after the substitution. KEY2 and KEY3 move first, so
                    ' each key must be undone in its own order. The move amount is stored at
                    ' offset 258.
                    BlockMove(CstIntMdl_IniOneRegKeySize, ByteLocal_PvKey1, IntLocal_MovePosition, 0)

                    '書き込みデータ生成
                    Dim int_PvKeyAreaSize As Integer = ByteLocal_PvKey1.Length
                    For IntLocal_PvCount = 0 To int_PvKeyAreaSize - 1  'キー1
                        ' Each KEY1 byte is split over two bytes 60 apart: bits &HAA go in the
                        ' first, bits &H55 in the second, and the other bits are random. ORing the
                        ' masked halves restores it. For example, &HC3 gives &H82 and &H41, and
                        ' &H82 Or &H41 = &HC3.
                        ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) = CByte((ByteLocal_PvKey1(IntLocal_PvCount) And &HAA) Or
                            (CByte(GetRndNo(Byte.MaxValue)) And &H55))
                        ByteLocal_ADDKey(IntLocal_PvCount + int_PvKeyAreaSize + IntLocal_DummyPosition) = CByte((ByteLocal_PvKey1(IntLocal_PvCount) And &H55) Or
                            (CByte(GetRndNo(Byte.MaxValue)) And &HAA))
                    Next IntLocal_PvCount
                    For IntLocal_PvCount = 0 To int_PvKeyAreaSize - 1 'キー3
                        ' The random XOR source goes to offsets 128 to 247 with the masks swapped.
                        ByteLocal_ADDKey(IntLocal_PvCount + 128 + IntLocal_DummyPosition) =
                            CByte((ByteLocal_PvKey1EncBase64(IntLocal_PvCount) And &H55) Or (CByte(GetRndNo(Byte.MaxValue)) And &HAA))
                        ByteLocal_ADDKey(IntLocal_PvCount + 128 + int_PvKeyAreaSize + IntLocal_DummyPosition) =
                            CByte((ByteLocal_PvKey1EncBase64(IntLocal_PvCount) And &HAA) Or (CByte(GetRndNo(Byte.MaxValue)) And &H55))
                    Next IntLocal_PvCount

                    ' The table number sits in the low nibble under random high bits. It can be
                    ' recovered only while the number stays below 16.
                    ByteLocal_ADDKey(256 + IntLocal_DummyPosition) =
                        CByte(IntLocal_PvKeyAreaPosition(0) Or (CByte(GetRndNo(Byte.MaxValue)) And &HF0))

                    ByteLocal_ADDKey(257 + IntLocal_DummyPosition) = CByte(GetRndNo(Byte.MaxValue))

                    ByteLocal_ADDKey(258 + IntLocal_DummyPosition) =
                        CByte(IntLocal_PvCopyPosition(0) Or (CByte(GetRndNo(Byte.MaxValue)) And &HF0)) '位置データ2
                    ByteLocal_ADDKey(259 + IntLocal_DummyPosition) = CByte(GetRndNo(Byte.MaxValue))

                    'キー管理データ生成
                    GetRandomCode(254, ByteLocal_PvKey1CodeTable)
                    'データコード決定 チェック番号
                    ByteLocal_PvCheckNo(0) = CByte(GetRndNo(10))
                    IntPub_Debug_Check_No(4) = ByteLocal_PvCheckNo(0)
                    Fnc_GetChangeTableNo254(CInt(ByteLocal_PvCheckNo(0)), ByteLocal_CheckFunctionNoChangeTable1)
                    IntLocal_PvCount2 = 0
                    ' XORs offsets 0 to 259 with the 254-byte code table, read through an index
                    ' table picked by the check number. The plain code table is stored from
                    ' CstIntMdl_Key_AllMask onward. The counter wraps at 254, so the last six
                    ' positions reuse entries 0 to 5.
                    For IntLocal_PvCount = 0 To 259
                        ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) =
                            ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) Xor
                            ByteLocal_PvKey1CodeTable(ByteLocal_CheckFunctionNoChangeTable1(IntLocal_PvCount2))
                        ByteLocal_ADDKey(IntLocal_PvCount + CstIntMdl_Key_AllMask + IntLocal_DummyPosition) =
                            ByteLocal_PvKey1CodeTable(IntLocal_PvCount2)
                        IntLocal_PvCount2 += 1
                        If IntLocal_PvCount2 >= 254 Then IntLocal_PvCount2 = 0
                    Next

                    ' Trailer: the mask number, random filler, the check number that picked the
                    ' index table, then more filler.
                    ByteLocal_ADDKey(520 + IntLocal_DummyPosition) = CByte(IntLocal_PvMaskPosition(0))
                    ByteLocal_ADDKey(521 + IntLocal_DummyPosition) = CByte(GetRndNo(10))
                    ByteLocal_ADDKey(522 + IntLocal_DummyPosition) = ByteLocal_PvCheckNo(0) 'チェックナンバー
                    ByteLocal_ADDKey(523 + IntLocal_DummyPosition) = CByte(GetRndNo(10))
                    'チェックデータの書き込み位置
                    Fnc_GetChangeTableNo(IntRef_AllTableNo Mod 10, ByteLocal_PvWorkChangeTable)
                    ' The final substitution covers offsets 0 to 523 and uses a table picked by
                    ' IntRef_AllTableNo Mod 10. That number is not stored in the block, so a
                    ' reader must supply it separately.
                    For IntLocal_PvCount = 0 To 523
                        ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) =
                            ByteLocal_PvWorkChangeTable(ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition))
                    Next

                    'チェック時のキー生成　レジストリ書込みデータ
                    Fnc_EncodeBase64(ByteLocal_ADDKey, StrLocal_KeyOneData(0), False, 0)
                    ' The INI gets the Base64 of all 1024 bytes, filler included, under [Key]
                    ' DATAKey1.
                    StrLocal_Section = "Key"
                    StrLocal_Key = "DATAKey1"

                    '　レジストリ書き込み
                    ClsLocal_File.SetPrivateProfile(StrLocal_Ini, StrLocal_Section, StrLocal_Key, StrLocal_KeyOneData(0))

                    ' KEY2 reuses the same 1024-byte buffer and rewrites the same offsets as KEY1.
                    GetRandomCode(64, ByteLocal_PvKey2EncBase64)  'ベース64データ取得
                    'KEY2生成
                    IntLocal_PvMaskPosition(0) = GetRndNo(20)
                    IntPub_Debug_Check_No(5) = ByteLocal_PvCheckNo(0)
                    Fnc_GetMaskNo(IntLocal_PvMaskPosition(0), ByteLocal_PvKeyMask)
                    'マスク生成
                    For IntLocal_PvCount = 0 To CstIntMdl_IniOneRegKeySize - 1
                        ByteLocal_PvKey2(IntLocal_PvCount) = ByteLocal_PvKey2(IntLocal_PvCount) Xor
                                         ByteLocal_PvKey2EncBase64(ByteLocal_PvKeyMask(IntLocal_PvCount))
                    Next

                    '書き込みデータに混ぜる
                    '書き込みデータ生成
                    'Key1のマスク処理+key2のマスク処理+位置データ(キー)+チェックナンバー+乱数
                    '位置データは1の1バイト目に書き込み位置データ(*4), チェックナンバー(キー管理の中)書き込み位置データ(*4)  生成

                    '書き込み座標調整
                    IntLocal_PvCopyPosition(0) = GetRndNo(10)
                    IntPub_Debug_Check_No(6) = ByteLocal_PvCheckNo(0)
                    IntLocal_MovePosition = IntLocal_PvCopyPosition(0)
                    ' For KEY2 the move comes before the substitution, the reverse of KEY1.
                    BlockMove(CstIntMdl_IniOneRegKeySize, ByteLocal_PvKey2, IntLocal_MovePosition, 0)
                    int_PvKeyAreaSize = ByteLocal_PvKey2.Length

                    IntLocal_PvKeyAreaPosition(0) = GetRndNo(10)            '書き込み位置エクレ方
                    IntPub_Debug_Check_No(7) = ByteLocal_PvCheckNo(0)
                    Fnc_GetChangeTableNo(IntLocal_PvKeyAreaPosition(0), ByteLocal_PvWorkChangeTable)
                    'データエクレ方調整
                    For IntLocal_PvCount = 0 To int_PvKeyAreaSize - 1
                        ByteLocal_PvKey2(IntLocal_PvCount) = ByteLocal_PvWorkChangeTable(ByteLocal_PvKey2(IntLocal_PvCount))
                    Next

                    'レジストリ用データでキーを書き込む
                    For IntLocal_PvCount = 0 To int_PvKeyAreaSize - 1  'キー3
                        ' KEY2's random source is split by nibble: the low nibble at offsets 0 to
                        ' 59 and the high nibble at 60 to 119.
                        ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) = CByte((ByteLocal_PvKey2EncBase64(IntLocal_PvCount) And &HF) Or
                            (CByte(GetRndNo(Byte.MaxValue)) And &HF0))
                        ByteLocal_ADDKey(IntLocal_PvCount + int_PvKeyAreaSize + IntLocal_DummyPosition) = CByte((ByteLocal_PvKey2EncBase64(IntLocal_PvCount) And &HF0) Or
                            (CByte(GetRndNo(Byte.MaxValue)) And &HF))
                    Next

                    For IntLocal_PvCount = 0 To int_PvKeyAreaSize - 1 'キー2
                        ' KEY2 itself goes to offsets 128 to 247, high nibble first.
                        ByteLocal_ADDKey(IntLocal_PvCount + 128 + IntLocal_DummyPosition) =
                            CByte((ByteLocal_PvKey2(IntLocal_PvCount) And &HF0) Or (CByte(GetRndNo(Byte.MaxValue)) And &HF))
                        ByteLocal_ADDKey(IntLocal_PvCount + 128 + int_PvKeyAreaSize + IntLocal_DummyPosition) =
                            CByte((ByteLocal_PvKey2(IntLocal_PvCount) And &HF) Or (CByte(GetRndNo(Byte.MaxValue)) And &HF0))
                    Next IntLocal_PvCount
                    ' KEY2 stores the move amount at 256 and the table number at 258, the opposite
                    ' of KEY1.
                    ByteLocal_ADDKey(256 + IntLocal_DummyPosition) =
                        CByte(IntLocal_PvCopyPosition(0) Or (CByte(GetRndNo(Byte.MaxValue)) And &HF0))
                    ByteLocal_ADDKey(257 + IntLocal_DummyPosition) = CByte(GetRndNo(Byte.MaxValue))
                    ByteLocal_ADDKey(258 + IntLocal_DummyPosition) =
                        CByte(IntLocal_PvKeyAreaPosition(0) Or (CByte(GetRndNo(Byte.MaxValue)) And &HF0))
                    ByteLocal_ADDKey(259 + IntLocal_DummyPosition) = CByte(GetRndNo(Byte.MaxValue))

                    GetRandomCode(254, ByteLocal_PvKey2CodeTable)         'データコード決定
                    'データコード決定 チェック番号
                    ByteLocal_PvCheckNo(0) = CByte(GetRndNo(10))
                    IntPub_Debug_Check_No(8) = ByteLocal_PvCheckNo(0)
                    Fnc_GetChangeTableNo254(CInt(ByteLocal_PvCheckNo(0)), ByteLocal_CheckFunctionNoChangeTable2)
                    IntLocal_PvCount2 = 0
                    ' Same code-table step as KEY1, with a new table and its own check number.
                    For IntLocal_PvCount = 0 To 259
                        ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) =
                            ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) Xor
                            ByteLocal_PvKey2CodeTable(ByteLocal_CheckFunctionNoChangeTable2(IntLocal_PvCount2))
                        ByteLocal_ADDKey(IntLocal_PvCount + CstIntMdl_Key_AllMask + IntLocal_DummyPosition) =
                            ByteLocal_PvKey2CodeTable(IntLocal_PvCount2)
                        IntLocal_PvCount2 += 1
                        If IntLocal_PvCount2 >= 254 Then IntLocal_PvCount2 = 0
                    Next

                    ByteLocal_ADDKey(520 + IntLocal_DummyPosition) = CByte(IntLocal_PvMaskPosition(0))
                    ByteLocal_ADDKey(521 + IntLocal_DummyPosition) = CByte(GetRndNo(10))
                    ByteLocal_ADDKey(522 + IntLocal_DummyPosition) = ByteLocal_PvCheckNo(0)
                    ByteLocal_ADDKey(523 + IntLocal_DummyPosition) = CByte(GetRndNo(10))
                    IntPub_Debug_Check_No(9) = ByteLocal_ADDKey(520 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(10) = ByteLocal_ADDKey(521 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(11) = ByteLocal_ADDKey(522 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(12) = ByteLocal_ADDKey(523 + IntLocal_DummyPosition)

                    'チェックデータの書き込み位置
                    Fnc_GetChangeTableNo(IntRef_AllTableNo Mod 10, ByteLocal_PvWorkChangeTable)
                    For IntLocal_PvCount = 0 To 523
                        ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) =
                            ByteLocal_PvWorkChangeTable(ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition))
                    Next

                    'チェック時のキー生成　レジストリ書込みデータ
                    Fnc_EncodeBase64(ByteLocal_ADDKey, StrLocal_KeyOneData(1), False, 0)
                    ' Same section and key names as KEY1, but this block goes to the DAT file.
                    StrLocal_Section = "Key"
                    StrLocal_Key = "DATAKey1"

                    '　レジストリ書き込み
                    ClsLocal_File.SetPrivateProfile(StrLocal_Dat, StrLocal_Section, StrLocal_Key, StrLocal_KeyOneData(1))

                    'KEY3生成
                    For IntLocal_PvCount = 0 To 1023
                        ' KEY3 starts from a freshly randomised block, unlike KEY2.
                        ByteLocal_ADDKey(IntLocal_PvCount) = CByte(GetRndNo(Byte.MaxValue))
                    Next
                    GetRandomCode(64, ByteLocal_PvKey3EncBase64)  'ベース64データ取得
                    'KEY3生成
                    IntLocal_PvMaskPosition(0) = GetRndNo(20)
                    IntPub_Debug_Check_No(13) = IntLocal_PvMaskPosition(0)
                    Fnc_GetMaskNo(IntLocal_PvMaskPosition(0), ByteLocal_PvKeyMask)
                    'マスク生成
                    For IntLocal_PvCount = 0 To CstIntMdl_IniOneRegKeySize - 1
                        ByteLocal_PvKey3(IntLocal_PvCount) = ByteLocal_PvKey3(IntLocal_PvCount) Xor
                                                        ByteLocal_PvKey3EncBase64(ByteLocal_PvKeyMask(IntLocal_PvCount))
                    Next

                    '書き込みデータ生成
                    'Key1のマスク処理+key2のマスク処理+位置データ(キー)+チェックナンバー+乱数
                    '位置データは1の1バイト目に書き込み位置データ(*4), チェックナンバー(キー管理の中)書き込み位置データ(*4)  生成

                    '書き込み座標調整
                    IntLocal_PvCopyPosition(0) = GetRndNo(10)
                    IntPub_Debug_Check_No(14) = IntLocal_PvCopyPosition(0)
                    IntLocal_MovePosition = IntLocal_PvCopyPosition(0)
                    ' The move comes before the substitution, as with KEY2.
                    BlockMove(CstIntMdl_IniOneRegKeySize, ByteLocal_PvKey3, IntLocal_MovePosition, 0)
                    int_PvKeyAreaSize = ByteLocal_PvKey3.Length

                    IntLocal_PvKeyAreaPosition(0) = GetRndNo(10)            '書き込み位置エクレ方
                    IntPub_Debug_Check_No(15) = IntLocal_PvKeyAreaPosition(0)
                    Fnc_GetChangeTableNo(IntLocal_PvKeyAreaPosition(0), ByteLocal_PvWorkChangeTable)
                    'データエクレ方調整
                    For IntLocal_PvCount = 0 To int_PvKeyAreaSize - 1
                        ByteLocal_PvKey3(IntLocal_PvCount) = ByteLocal_PvWorkChangeTable(ByteLocal_PvKey3(IntLocal_PvCount))
                    Next

                    ' KEY3 keeps its move amount at offset 0 and filler at offset 1, because its
                    ' data starts at offset 2.
                    ByteLocal_ADDKey(0 + IntLocal_DummyPosition) =
                        CByte(IntLocal_PvCopyPosition(0) Or (CByte(GetRndNo(Byte.MaxValue)) And &HF0))
                    ByteLocal_ADDKey(1 + IntLocal_DummyPosition) = CByte(GetRndNo(Byte.MaxValue))
                    IntPub_Debug_Check_No(16) = ByteLocal_ADDKey(0 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(17) = ByteLocal_ADDKey(1 + IntLocal_DummyPosition)

                    'レジストリ用データでキーを書き込む
                    For IntLocal_PvCount = 0 To int_PvKeyAreaSize - 1
                        ' KEY3 is split with masks &H3C and &HC3 over offsets 2 to 121. Its random
                        ' source follows at CstIntMdl_Key3_Key0StartNo with the masks swapped.
                        ByteLocal_ADDKey(IntLocal_PvCount + 2 + IntLocal_DummyPosition) = CByte((ByteLocal_PvKey3(IntLocal_PvCount) And &H3C) Or
                            (CByte(GetRndNo(Byte.MaxValue)) And &HC3))
                        ByteLocal_ADDKey(IntLocal_PvCount + 2 + int_PvKeyAreaSize + IntLocal_DummyPosition) = CByte((ByteLocal_PvKey3(IntLocal_PvCount) And &HC3) Or
                            (CByte(GetRndNo(Byte.MaxValue)) And &H3C))
                    Next
                    For IntLocal_PvCount = 0 To int_PvKeyAreaSize - 1
                        ByteLocal_ADDKey(IntLocal_PvCount + CstIntMdl_Key3_Key0StartNo + IntLocal_DummyPosition) =
                            CByte((ByteLocal_PvKey3EncBase64(IntLocal_PvCount) And &HC3) Or (CByte(GetRndNo(Byte.MaxValue)) And &H3C))
                        ByteLocal_ADDKey(IntLocal_PvCount + CstIntMdl_Key3_Key0StartNo + int_PvKeyAreaSize +
                                                    IntLocal_DummyPosition) =
                            CByte((ByteLocal_PvKey3EncBase64(IntLocal_PvCount) And &H3C) Or (CByte(GetRndNo(Byte.MaxValue)) And &HC3))
                    Next IntLocal_PvCount

                    ' As with KEY2, the table number goes to offset 258.
                    ByteLocal_ADDKey(258 + IntLocal_DummyPosition) =
                        CByte(IntLocal_PvKeyAreaPosition(0) Or (CByte(GetRndNo(Byte.MaxValue)) And &HF0))
                    ByteLocal_ADDKey(259 + IntLocal_DummyPosition) = CByte(GetRndNo(Byte.MaxValue))
                    IntPub_Debug_Check_No(18) = ByteLocal_ADDKey(258 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(19) = ByteLocal_ADDKey(259 + IntLocal_DummyPosition)

                    GetRandomCode(254, ByteLocal_PvKey3CodeTable)         'データコード決定
                    'データコード決定 チェック番号
                    ByteLocal_PvCheckNo(0) = CByte(GetRndNo(10))
                    IntPub_Debug_Check_No(20) = ByteLocal_PvCheckNo(0)
                    Fnc_GetChangeTableNo254(CInt(ByteLocal_PvCheckNo(0)), ByteLocal_CheckFunctionNoChangeTable3)
                    IntLocal_PvCount2 = 0
                    For IntLocal_PvCount = 0 To 259
                        ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) =
                            ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) Xor
                            ByteLocal_PvKey3CodeTable(ByteLocal_CheckFunctionNoChangeTable3(IntLocal_PvCount2))
                        ByteLocal_ADDKey(IntLocal_PvCount + CstIntMdl_Key_AllMask + IntLocal_DummyPosition) =
                            ByteLocal_PvKey3CodeTable(IntLocal_PvCount2)
                        IntLocal_PvCount2 += 1
                        If IntLocal_PvCount2 >= 254 Then IntLocal_PvCount2 = 0
                    Next

                    ByteLocal_ADDKey(520 + IntLocal_DummyPosition) = CByte(IntLocal_PvMaskPosition(0))
                    ByteLocal_ADDKey(521 + IntLocal_DummyPosition) = CByte(GetRndNo(10))
                    ByteLocal_ADDKey(522 + IntLocal_DummyPosition) = ByteLocal_PvCheckNo(0) 'チェックナンバー
                    ByteLocal_ADDKey(523 + IntLocal_DummyPosition) = CByte(GetRndNo(10))
                    ' Only KEY3 carries this extra byte at offset 524. CByte raises
                    ' OverflowException for a block number outside 0 to 255, and the empty Catch
                    ' swallows it. The INI and DAT files are then already written, but the KCF is
                    ' not.
                    ByteLocal_ADDKey(524 + IntLocal_DummyPosition) = CByte(IntRef_GetFileBlockNo)
                    IntPub_Debug_Check_No(21) = ByteLocal_ADDKey(520 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(22) = ByteLocal_ADDKey(521 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(23) = ByteLocal_ADDKey(522 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(24) = ByteLocal_ADDKey(523 + IntLocal_DummyPosition)
                    IntPub_Debug_Check_No(25) = ByteLocal_ADDKey(524 + IntLocal_DummyPosition)
                    'チェックデータの書き込み位置
                    Fnc_GetChangeTableNo(IntRef_AllTableNo Mod 10, ByteLocal_PvWorkChangeTable)
                    ' The final substitution covers 525 bytes here so that it includes offset 524.
                    For IntLocal_PvCount = 0 To 524
                        ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition) =
                            ByteLocal_PvWorkChangeTable(ByteLocal_ADDKey(IntLocal_PvCount + IntLocal_DummyPosition))
                    Next

                    '保存ファイルの書き込み
                    '書き込み
                    IntLocal_FileNo = CShort(FreeFile())
                    ' KCF layout: a 4-byte Integer holding the base offset at position 1, the raw
                    ' 1024-byte block at position 5, and the run record at position 1029. Unlike
                    ' KEY1 and KEY2, KEY3 is not Base64 encoded.
                    FileOpen(IntLocal_FileNo, StrLocal_RegKeyFile, OpenMode.Binary,
                             OpenAccess.ReadWrite, OpenShare.Shared, -1)

                    IntLocal_FileSize = 1
                    FilePut(IntLocal_FileNo, IntLocal_DummyPosition, IntLocal_FileSize)
                    ' Positions advance by the Integer size and then the block size: 1 + 4 = 5,
                    ' then 5 + 1024 = 1029.
                    IntLocal_FileSize += 4
                    FilePut(IntLocal_FileNo, ByteLocal_ADDKey, IntLocal_FileSize)
                    IntLocal_FileSize += ByteLocal_ADDKey.Length
                    Using ClsLocal_InfoFile As New CYRIBEXInfoFile
                        Dim ByteLocal_Write() As Byte = Nothing

                        ClsLocal_InfoFile.Cryptography = True
                        ' Fills the shared ClsPub_PG_RUN_INFO in place before serialising it, so
                        ' these values stay set after the call.
                        With ClsPub_PG_RUN_INFO
                            .Str_OkFileName = StrVal_OkFileName
                            .Str_PgName = ClsVal_PG_RUN_NAME_INFO.Str_PGName
                            .Str_CustomizeName = ClsVal_PG_RUN_NAME_INFO.Str_CustomizeName
                        End With

                        ' Serialises the run record as CYRIBEX_PG_INFO with Cryptography on. The
                        ' resulting bytes are appended after the key block.
                        ClsLocal_InfoFile.WriteInfoFile(ClsPub_PG_RUN_INFO, GetType(NSDPGName.CYRIBEX_PG_INFO),
                                                        ByteLocal_Write)

                        FilePut(IntLocal_FileNo, ByteLocal_Write, IntLocal_FileSize)

                    End Using
                    FileClose(IntLocal_FileNo)
                    IntLocal_FileNo = 0

                    ' The entry is complete, so the result becomes DateRef_Date. A later entry
                    ' that fails does not reset it.
                    Fnc_SetIniMyRegKey = DateRef_Date
                End With

            Next IntLocal_No

            ' Exit Function inside Try still runs the Finally block.
            Exit Function

        Catch ex As Exception
        Finally
            ' Exceptions are swallowed by the empty Catch. This step closes any file left open by
            ' a failure during the read or the write.
            If BlnLocal_FileClose = False Then
                BlnLocal_FileClose = True
                If IntLocal_FileNo <> 0 Then
                    FileClose(IntLocal_FileNo)
                End If
                IntLocal_FileNo = 0
            End If
            ' Releases the helper used for every entry, on both the success and the failure path.
            ClsLocal_File.Dispose()
            ClsLocal_File = Nothing
        End Try

    End Function

End Module
