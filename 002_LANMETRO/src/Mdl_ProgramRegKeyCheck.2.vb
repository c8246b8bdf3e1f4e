Imports System.IO

Partial Module Mdl_ProgramRegKeyCheck

#Region "Const and Variable definition"

    'Checkサム計算対象の開始位置.

#If False Then
    Private Const FILE_ATTRIBUTE_SPARSE_FILE As Integer = &H200
#End If

#End Region

    ''' <summary>
    ''' Checks a registration key against each licence data file in ClsRef_RList and returns a date
    ''' that reports the outcome: DateRef_Date when a file accepts the key, otherwise the day before
    ''' it. A caller that passes date D tests for success by comparing the result with D. The key is
    ''' base64-encoded and copied into four tier copies. Each entry's file is then verified by its
    ''' size and byte-count checksums, decoded by XOR and substitution passes, and scanned in up to
    ''' 25 slots for a tier whose key bytes match. Exceptions are swallowed, so a failure falls
    ''' through to the day-before result.
    ''' </summary>
    Public Function Fnc_InputRegKeyCheck(
     ByRef IntRef_ProgramSerialNo As Integer,
     ByRef StrRef_RegKey As String,
     ByRef StrRef_WriteKey As String,
     ByRef StrRef_UserName As String,
     ByRef DateRef_Date As Date,
     ByRef BlnRef_CheckOk As Boolean,
     ByRef ClsRef_RList As ArrayList
     ) As Date

        ' Starts at one day before DateRef_Date and becomes DateRef_Date only on a successful
        ' match, so any path that ends early still reports failure.
        Dim DateTarget As Date
        Dim BlnEnd As Boolean
        ' File number for the legacy VB file I/O. Zero means no file is open, and the Finally
        ' blocks test this before calling FileClose.
        Dim DbiSerial As Short = 0
        Dim CstMySelf As New CYRIBEXFile

        Try
            Dim DirIndex As Integer
            Dim J As Integer
            Dim IntHeadChkPoint As Integer

            Dim ByteTable() As Byte = Nothing
            Dim ByteToTable() As Byte = Nothing
            Dim ByteBuff() As Byte = Nothing

            Dim ByteRegKey01() As Byte
            Dim ByteRegKey02() As Byte
            Dim ByteRegKey04() As Byte
            Dim ByteRegKey08() As Byte

            Dim StrBase64 As String = Nothing
            Dim Size_of_RegKey As Integer

            Dim Int32_pg_serial_No(3) As Integer

            Dim ByteChangeTable() As Byte
            Dim ByteXorTable() As Byte
            Dim StrChangeTable As String
            Dim StrChangeTableName() As String

            Dim ByteFileBuff() As Byte
            Dim WLength As Integer
            Dim Wseed As Integer
            Dim seed As Integer

            Dim Int_Bit_Chg_Bit_num As Integer
            Dim Int_Bit_Chg_Bit_tbl_no As Integer
            Dim Int_Bit_Chg_Cnt_No As Integer
            Dim Int_Bit_Chg_bit_no As Integer

            Dim Int16_KeyData(3) As Short
            Dim ByteKeyString(256) As Byte

            Dim BlnChangeFlag As Boolean
            Dim ByteBit As Byte

            Dim IntReadPoint As Integer
            Dim Int32_RegInput As Integer = Nothing

            Dim DateNow As Date
            Dim ByteTmp(1) As Byte
            Dim WbyteData() As Byte = Nothing
            Dim IntOrgTrueChk As Short
            Dim Blngoto_CheckEnd As Boolean

            Dim Int32_CheckRegKeyPoint(3) As Integer

            DateTarget = DateAdd(DateInterval.Day, -1, DateRef_Date)

            ' An empty key, or one shorter than eight characters, skips all checking, so
            ' DateTarget stays at the day before.
            If String.IsNullOrEmpty(StrRef_RegKey) = True OrElse
               StrRef_RegKey.Length < 8 Then
            Else

                ' Characters five to eight of the key go into ByteKeyString slots 0, 1, 3 and 4,
                ' and slot 2 stays zero. For the key "ABCDEFGH", slot 0 gets Asc("E") and slot 4
                ' gets Asc("H").
                ByteKeyString(4) = Asc(Mid$(StrRef_RegKey, 8, 1))
                ByteKeyString(3) = Asc(Mid$(StrRef_RegKey, 7, 1))
                ByteKeyString(1) = Asc(Mid$(StrRef_RegKey, 6, 1))
                ByteKeyString(0) = Asc(Mid$(StrRef_RegKey, 5, 1))

                ' The key is turned into bytes, base64-encoded, and the base64 text turned back
                ' into bytes. After the second call, ByteBuff and Size_of_RegKey describe the
                ' encoded form, not the raw key.
                Fnc_SetStringToDim(StrRef_RegKey, ByteBuff, Size_of_RegKey)

                Fnc_EncodeBase64(ByteBuff, StrBase64, True, 0)

                Fnc_SetStringToDim(StrBase64, ByteBuff, Size_of_RegKey)

                ' Because the parameter is ByRef, this also clears the caller's key variable once
                ' the key has been encoded.
                StrRef_RegKey = Nothing
                StrBase64 = Nothing

                'レジストリキーの文字数チェックを行うように.
                If Size_of_RegKey <= 163 Then
                    ' An encoded key of 163 bytes or fewer only clears BlnPub_SampleProgram; no
                    ' licence file is examined.
                    BlnPub_SampleProgram = False
                Else
                    ' Holds 256 entries, one per byte value, and is refilled by
                    ' Fnc_SetChangeTableNo before each substitution pass over the decoded data.
                    ReDim ByteChangeTable(255)

                    ' Four separate copies of the encoded key. ByteRegKey04, 02 and 08 later
                    ' supply the expected bytes for the Demo, Full01 and Full02 tiers, and because
                    ' each is its own array, a change to one cannot reach the others or ByteBuff.
                    ReDim ByteRegKey01(ByteBuff.Length - 1)
                    ByteBuff.CopyTo(ByteRegKey01, 0)

                    ReDim ByteRegKey02(ByteBuff.Length - 1)
                    ByteBuff.CopyTo(ByteRegKey02, 0)

                    ReDim ByteRegKey04(ByteBuff.Length - 1)
                    ByteBuff.CopyTo(ByteRegKey04, 0)

                    ReDim ByteRegKey08(ByteBuff.Length - 1)
                    ByteBuff.CopyTo(ByteRegKey08, 0)

                    ' All four serial slots start out as the encoded key length.
                    For DirIndex = 0 To 3
                        Int32_pg_serial_No(DirIndex) = Size_of_RegKey
                    Next

                    'ビットのみを入れる処理.
                    Call AGBitChange2(ByteBuff, ByteTable)

                    ' ByteToTable is Nothing before this call and is indexed right after it, so
                    ' this call is what gives it its contents. The call also receives the key
                    ' copies and ByteChangeTable.
                    Call GetInputRegKeyToChange(IntRef_ProgramSerialNo,
                                                ByteTable,
                                                ByteToTable,
                                                ByteKeyString,
                                                Int32_pg_serial_No,
                                                ByteRegKey01,
                                                ByteRegKey02,
                                                ByteRegKey04,
                                                ByteRegKey08,
                                                Int32_CheckRegKeyPoint,
                                                ByteChangeTable
                                                )

                    ' Walks the licence list in order and stops at the first entry that passes
                    ' every check.
                    For I As Integer = 0 To ClsRef_RList.Count - 1
                        ' When a check has already succeeded (BlnRef_CheckOk True), entries whose
                        ' IntCls_CheckNo is -1 are skipped; otherwise every entry is tried.
                        If BlnRef_CheckOk = False OrElse DirectCast(ClsRef_RList(I), CYRIBEX_R_LIST_INFO).IntCls_CheckNo <> -1 Then

                            ' The file already recorded as accepted in Str_OkFileName is skipped,
                            ' comparing bare file names only.
                            If String.IsNullOrEmpty(ClsPub_PG_RUN_INFO.Str_OkFileName) = False Then
                                Dim StrWkFileName As String = DirectCast(ClsRef_RList(I), CYRIBEX_R_LIST_INFO).StrCls_DAT_File

                                Using CstMyselfName As New CYRIBEXFile

                                    StrWkFileName = CstMyselfName.GetFileNameOnly(StrWkFileName)

                                    If StrWkFileName = ClsPub_PG_RUN_INFO.Str_OkFileName Then
                                        Continue For
                                    End If

                                End Using
                            End If

                            Dim StrFileWkName As String = DirectCast(ClsRef_RList(I), CYRIBEX_R_LIST_INFO).StrCls_DAT_File
                            Dim StrNameOnly As String = Nothing
                            Dim StrNameOnly2 As String = Nothing
                            Dim BlnCheckEnd As Boolean
                            Dim ByteWk() As Byte

                            Using CstMyselfName As New CYRIBEXFile

                                'ライセンスファイルから、拡張子を削除する.
                                StrNameOnly = CstMyselfName.GetFileNameOnly(StrFileWkName)

                                ' StrNameOnly2 keeps the name with its extension, while
                                ' StrNameOnly loses it through CutExName. Both are passed later to
                                ' the key-writing step.
                                StrNameOnly2 = StrNameOnly
                                StrNameOnly = CstMyselfName.CutExName(StrNameOnly)

                            End Using

                            Try
                                Dim IntWk As Integer = 0
                                Dim ByteReadBuff() As Byte = Nothing
                                Dim AptSize As Integer
                                Dim AptCheck_SumData() As Integer
                                Dim AptCheck_SumData2() As Integer

                                Using CstMyselfFile As New CYRIBEXFile
                                    IntWk = CInt(CstMyselfFile.GetFileSize(StrFileWkName))
                                End Using

                                If IntWk = 0 Then
                                    Exit For
                                Else
                                    ReDim ByteReadBuff(0 To IntWk - 1)
                                End If

                                Using CstByteReadFile As New FileStream(StrFileWkName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                                    ' The whole file is read into a buffer of exactly its size, so
                                    ' the fixed offsets used below index into this buffer
                                    ' directly.
                                    CstByteReadFile.Read(ByteReadBuff, 0, ByteReadBuff.Length)
                                End Using

                                AptSize = 0

                                ' The Int32 stored at file offset 4 must equal the file's real
                                ' length. Any mismatch ends the list scan.
                                CopyMemory_I_B(AptSize, ByteReadBuff(4), 4)
                                'データのサイズが一致しない場合
                                If AptSize <> IntWk Then
                                    Exit For
                                End If

                                ' AptCheck_SumData counts each byte value (256 bins).
                                ' AptCheck_SumData2 counts byte values by their remainder mod 8 (8
                                ' bins).
                                ReDim AptCheck_SumData(255)
                                ReDim AptCheck_SumData2(7)

                                'Check数の確認設定処理
                                Dim intCheck_Loop_i01 As Integer = 0
                                Dim Int_Check_Loop_i02 As Integer = 0
                                For Int_Check_Loop_i02 = 0 To AptCheck_SumData.Length - 1 '256
                                    '初期化
                                    AptCheck_SumData(intCheck_Loop_i01) = 0
                                Next
                                For intCheck_Loop_i01 = 0 To AptCheck_SumData2.Length - 1 '8
                                    '初期化
                                    AptCheck_SumData2(intCheck_Loop_i01) = 0
                                Next

                                'Checkサムの数をカウントする処理.
                                For Int_Check_Loop_i02 = CstIntMdl_CheckSumSize To ByteReadBuff.Length - 1
                                    ' Counting runs from CstIntMdl_CheckSumSize to the end of the
                                    ' file. A byte of 0x13 (19) adds one to bin 19 of the first
                                    ' table and one to bin 3 of the second, since 19 mod 8 is 3.
                                    AptCheck_SumData(ByteReadBuff(Int_Check_Loop_i02)) += 1
                                    intCheck_Loop_i01 = ByteReadBuff(Int_Check_Loop_i02) Mod 8
                                    AptCheck_SumData2(intCheck_Loop_i01) += 1
                                Next

                                Dim intCtr01 As Integer
                                Dim intCtr02 As Integer
                                'Checkサムの数の比較を行う処理.
                                Dim intByteRead As Integer = 8
                                Dim intByteCnt As Integer = 0
                                Dim ByteErrFlg As Boolean = False

                                ' The stored 256 counts are Int32 values at offsets 8 to 1031 (8 +
                                ' 256 × 4 = 1032). The first count that differs ends the list
                                ' scan.
                                For Int_Check_Loop_i02 = 8 To AptCheck_SumData.Length - 1 + 8
                                    intCtr01 = 0
                                    CopyMemory_I_B(intCtr01, ByteReadBuff(intByteRead), 4)
                                    If AptCheck_SumData(intByteCnt) <> intCtr01 Then
                                        'エラー
                                        ByteErrFlg = True
                                        Exit For
                                    End If
                                    intByteCnt += 1
                                    intByteRead += 4
                                Next

                                If ByteErrFlg = True Then
                                    Exit For
                                End If

                                intByteCnt = 0
                                ' The eight mod-8 counts follow straight after, at offsets 1032 to
                                ' 1063, and are compared the same way.
                                intByteRead = 1032
                                For Int_Check_Loop_i02 = 0 To AptCheck_SumData2.Length - 1 '8
                                    intCtr02 = 0
                                    CopyMemory_I_B(intCtr02, ByteReadBuff(intByteRead), 4)
                                    If AptCheck_SumData2(Int_Check_Loop_i02) <> intCtr02 Then
                                        'エラー
                                        ByteErrFlg = True
                                        Exit For
                                    End If
                                    intByteRead += 4
                                Next

                                If ByteErrFlg = True Then
                                    Exit For
                                End If

                            Catch ex As Exception
                            Finally
                                ' Closes a file left open by the previous list entry before this
                                ' entry's file is reopened below.
                                If DbiSerial <> 0 Then
                                    FileClose(DbiSerial)
                                End If
                                DbiSerial = 0

                            End Try
                            ' After the checksum pass, the same file is opened again through
                            ' FreeFile and FileOpen, whose positions are 1-based.
                            DbiSerial = CShort(FreeFile())
                            FileOpen(DbiSerial, StrFileWkName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared, -1)

                            'Chkサムの開始場所をここで読み込む.
                            Seek(DbiSerial, 1129)
                            ' The Int32 read at position 1129 gives the position where the encoded
                            ' block begins; the next Seek moves there.
                            FileGet(DbiSerial, seed, -1)

                            'Chkサム部分までスキップ.
                            Seek(DbiSerial, seed)

                            BlnCheckEnd = False     '終了するかどうか.
                            ReDim ByteXorTable(63)

                            ' The first 64 bytes of the block are the XOR key, still masked.
                            FileGet(DbiSerial, ByteXorTable, -1, False, False)

                            ' The first byte of ByteToTable, modulo 10, picks one of ten name
                            ' lists. A remainder of 0 falls to Case Else.
                            Select Case ByteToTable(0) Mod 10
                                Case 1
                                    StrChangeTable = "CC|CW|CI|BV|BY|CX|CF|CM|BX|CO|CE|CH|DB|CV|CP|CZ|CS|BW|DE|DD|DA|BZ|CR|CG|CN|CL|BT|CQ|CD|DF|CB|BU|CY|CK|CU|CT|DG|DC|CJ|CA|CH|CW|BW|CB|CE|CO|CK|BT|BV|CI|CD|CM|DC|CF|CR|CS|CZ|DF|BZ|CG|CX|DD|CV|CT"
                                Case 2
                                    StrChangeTable = "CC|CR|DG|DB|CJ|CU|CD|CF|BU|BW|CG|CS|DC|CX|BV|CO|BT|CN|CK|DF|CP|DD|CQ|BX|CE|CW|CZ|CY|DA|CI|CA|CM|BZ|CH|CV|DE|CT|CL|BY|CB|DC|CQ|CL|CK|CJ|DB|CR|CG|CH|CN|CU|CF|CX|CC|CT|CV|CP|CW|DD|DF|CD|BU|CY|DA"
                                Case 3
                                    StrChangeTable = "CM|DF|CC|CG|CJ|CE|CB|CH|DE|CZ|CK|DC|CN|CF|CO|DD|DA|CA|CS|BW|BT|CY|CW|CV|DB|CQ|CD|BZ|BY|CX|BU|CU|BX|DG|CP|BV|CR|CT|CI|CL|CD|CQ|CL|CY|CV|BZ|CG|CX|CE|CS|DE|CW|CO|CI|CH|CU|CR|DF|CF|DB|DD|DC|CM|CJ"
                                Case 4
                                    StrChangeTable = "CZ|CD|CU|CA|CI|CY|BZ|BU|BT|CH|CV|BX|CO|BW|CL|CW|CB|DG|CF|CX|CJ|DC|CN|BV|CK|DE|DD|CQ|CT|CP|DB|CS|DA|CM|DF|CC|CR|CE|CG|BY|CG|CL|BV|CN|DB|CE|CM|CX|CR|CO|CI|CP|CA|CT|CV|DC|CH|DE|DF|CS|DA|CZ|CF|CU"
                                Case 5
                                    StrChangeTable = "DB|DE|CG|CN|CH|CJ|BX|CR|CC|CQ|CF|CY|CT|CI|DF|CB|BV|BZ|CS|CP|CX|BY|CO|CZ|BU|CM|BT|CE|CD|CL|DC|CA|BW|DA|CW|CK|DG|DD|CV|CU|CI|CX|DE|BU|BX|CL|CC|CH|CS|DA|CR|CF|DB|CU|CD|CN|CE|DD|CM|CP|CQ|CV|CO|CJ"
                                Case 6
                                    StrChangeTable = "DA|DC|CH|CS|CE|DE|BU|CD|DD|CW|CF|DF|CY|BY|CT|BT|CK|CN|BV|CB|CL|CZ|CU|CV|CJ|CO|CG|CR|DB|CC|BX|BZ|CX|CM|CQ|DG|CI|BW|CP|CA|DE|BV|CX|CF|CY|CL|DC|CG|DB|CI|DF|CC|CZ|CU|CQ|CM|CT|CD|CR|CK|DA|CP|CJ|DD"
                                Case 7
                                    StrChangeTable = "BX|CM|CJ|DG|DE|BW|CX|CT|CQ|CF|CE|CH|CB|CK|DD|CO|CU|CP|CV|CI|BY|CN|BT|DF|DB|BV|CR|CG|DC|CL|DA|CW|BZ|BU|CD|CS|CA|CC|CZ|CY|CH|CU|CN|BU|CB|CP|DF|DA|CX|CQ|CV|CS|CT|DD|DE|CD|CJ|CG|DB|CR|CF|CO|CK|CE"
                                Case 8
                                    StrChangeTable = "CY|BZ|CM|DF|DA|CW|CQ|DC|DB|BY|CC|CN|CO|BU|BW|CA|CZ|CG|BV|DE|CJ|CL|CP|CF|CX|CI|CU|CH|CE|DG|CR|CB|DD|BT|CK|CV|CD|CT|CS|BX|CY|CM|BV|DB|CN|CB|CQ|CP|DD|DA|CD|CV|CK|CH|CF|CZ|CR|DC|CE|CX|CW|CG|DF|DE"
                                Case 9
                                    StrChangeTable = "DF|DD|DE|CO|BX|CP|CY|CK|BT|CV|BV|DB|CD|CC|CW|CH|CS|CG|CM|CA|CT|CZ|CF|CN|CU|CB|CQ|CX|CJ|CR|BU|DG|CI|DA|BZ|CE|CL|DC|BW|BY|CJ|BU|BW|CM|BX|CD|CZ|CR|CO|CU|CT|DC|DB|CQ|CK|CI|CX|CW|CH|DA|CP|CF|CE|CY"
                                Case Else
                                    StrChangeTable = "CB|CT|DD|CC|BW|CY|CE|DB|CO|CG|CD|CJ|BX|DA|CK|BU|CA|CF|CW|BY|BV|CV|CI|CS|DG|CM|BZ|CZ|CH|CQ|CL|CU|CN|DE|CX|CR|BT|CP|DC|DF|CH|CG|CZ|CY|CB|CQ|CM|CN|CP|DF|DC|DB|CO|CD|DD|CU|CL|DE|CF|CT|CX|CJ|CV|CI"
                            End Select

                            ' Splitting gives 64 two-letter names, one for each XOR key byte.
                            StrChangeTableName = Split(StrChangeTable, "|", -1, CompareMethod.Binary)

                            '元の値を作る.
                            For DirIndex = 0 To 63
                                ' AlphabetToNumber maps each name, less &H48, to an index into
                                ' ByteToTable, and that byte unmasks the matching XOR key byte.
                                ByteXorTable(DirIndex) = ByteXorTable(DirIndex) Xor
                                                         ByteToTable(AlphabetToNumber(StrChangeTableName(DirIndex)) - &H48)
                            Next

                            '変換をかけるデータのサイズ.
                            WLength = 13830 - 264
                            ' The block length is 13830 − 264 = 13566 bytes, read from the block
                            ' start.
                            ReDim ByteFileBuff(WLength - 1)

                            ' Reading again from seed puts the block's first 64 bytes, still
                            ' masked, at the start of ByteFileBuff. Only bytes from 64 onward are
                            ' decoded.
                            FileGet(DbiSerial, ByteFileBuff, seed, False, False)

                            Wseed = 0
                            ' Bytes 64 onward are XORed with the 64-byte key in a cycle. Byte 64
                            ' uses key byte 0, byte 127 uses key byte 63, and byte 128 wraps back
                            ' to key byte 0.
                            For DirIndex = 64 To WLength - 1
                                ByteFileBuff(DirIndex) = ByteFileBuff(DirIndex) Xor ByteXorTable(Wseed)

                                '64バイトごとにリセットを行う.
                                Wseed += 1
                                If 64 <= Wseed Then
                                    Wseed = 0
                                End If
                            Next

                            '変更を受けるビット数.
                            CopyMemory_I_B(Int_Bit_Chg_Bit_num, ByteFileBuff(128), 4)
                            '変更を受けるビットテーブル
                            CopyMemory_I_B(Int_Bit_Chg_Bit_tbl_no, ByteFileBuff(132), 4)
                            'バイトシフトの位置
                            CopyMemory_I_B(Int_Bit_Chg_Cnt_No, ByteFileBuff(136), 4)
                            'bitシフト数
                            CopyMemory_I_B(Int_Bit_Chg_bit_no, ByteFileBuff(140), 1)

                            ' The decoded header holds four parameters at offsets 128, 132, 136
                            ' and 140; the last is read as a single byte. The first parameter
                            ' selects the substitution table used here.
                            Call Fnc_SetChangeTableNo(Int_Bit_Chg_Bit_num, ByteChangeTable)
                            'ByteChangeTableを使用してchg処理. (データ部のみ)
                            For DirIndex = 144 To WLength - 1
                                ' Substitution touches only the data part from offset 144, so the
                                ' header stays readable for the passes below.
                                ByteFileBuff(DirIndex) = ByteChangeTable(ByteFileBuff(DirIndex))
                            Next

                            Wseed = 0
                            For DirIndex = 144 To WLength - 1
                                ' Each data byte is then XORed with decoded header bytes 64 to 127
                                ' in a 64-byte cycle. Byte 144 uses byte 64, byte 207 uses byte
                                ' 127, and byte 208 uses byte 64 again.
                                ByteFileBuff(DirIndex) = ByteFileBuff(DirIndex) Xor ByteFileBuff(Wseed + 64) '値をxor.
                                Wseed += 1
                                If 64 <= Wseed Then
                                    Wseed = 0
                                End If
                            Next

                            'ビット位置の再変更を実行する必要あり.
                            Call Fnc_RetBlockMove(WLength, ByteFileBuff, Int_Bit_Chg_Cnt_No, 144)

                            ' After Fnc_RetBlockMove reorders the blocks, a second substitution
                            ' with the table chosen by the header's second parameter finishes the
                            ' decoding. Running these passes in any other order would give
                            ' different bytes.
                            Call Fnc_SetChangeTableNo(Int_Bit_Chg_Bit_tbl_no, ByteChangeTable)

                            'ByteChangeTableを使用してchg処理. (データ部のみ)
                            For DirIndex = 144 To WLength - 1
                                ByteFileBuff(DirIndex) = ByteChangeTable(ByteFileBuff(DirIndex))
                            Next

                            ' ByteWk keeps a copy of the fully decoded block for SetPgNameInfo and
                            ' the key-writing step.
                            ByteWk = ByteFileBuff.Clone

                            BlnChangeFlag = False

                            ' Up to 25 slots are tried. BlnChangeFlag flips after each slot, so
                            ' consecutive slots alternate which mask applies to the first byte of
                            ' each pair.
                            For DirIndex = 0 To 24

                                For IntHeadChkPoint = 0 To 3

                                    ' An entry stays at its tier number plus one (1 to 4) when all
                                    ' 172 bytes match. On the first mismatch it is overwritten
                                    ' with that tier's IntOrgTrueChk value (9, &H12, &H1B or
                                    ' &H24).
                                    Int16_KeyData(IntHeadChkPoint) = CShort(IntHeadChkPoint + 1)

                                    ' Each slot starts at the header's fourth parameter plus 144,
                                    ' plus the slot number times FILE_ATTRIBUTE_SPARSE_FILE. The
                                    ' read point restarts from there for every tier.
                                    IntReadPoint = Int_Bit_Chg_bit_no + DirIndex * FILE_ATTRIBUTE_SPARSE_FILE + 144

                                    ' Each tier has its own mask pair and expected bytes: Sample
                                    ' uses ByteBuff, Demo ByteRegKey04, Full01 ByteRegKey02 and
                                    ' Full02 ByteRegKey08.
                                    Select Case IntHeadChkPoint

                                        Case 0  'Sample
                                            ByteTmp(0) = &HAA
                                            ByteTmp(1) = &H55
                                            ReDim WbyteData(ByteBuff.Length - 1)
                                            ByteBuff.CopyTo(WbyteData, 0)
                                            IntOrgTrueChk = 9

                                        Case 1  'Demo
                                            ByteTmp(0) = &HF
                                            ByteTmp(1) = &HF0
                                            ReDim WbyteData(ByteRegKey04.Length - 1)
                                            ByteRegKey04.CopyTo(WbyteData, 0)
                                            IntOrgTrueChk = &H12

                                        Case 2  'Full01
                                            ByteTmp(0) = &HF0
                                            ByteTmp(1) = &HF
                                            ReDim WbyteData(ByteRegKey02.Length - 1)
                                            ByteRegKey02.CopyTo(WbyteData, 0)
                                            IntOrgTrueChk = &H1B

                                        Case 3  'Full02
                                            ByteTmp(0) = &H55
                                            ByteTmp(1) = &HAA
                                            ReDim WbyteData(ByteRegKey08.Length - 1)
                                            ByteRegKey08.CopyTo(WbyteData, 0)
                                            IntOrgTrueChk = &H24

                                    End Select

                                    ' Each of the 172 key bytes is rebuilt from two consecutive
                                    ' file bytes, one masked by each ByteTmp entry, so a slot
                                    ' spans 344 bytes.
                                    For J = 0 To 171

                                        ' For Full01, with the flag False, the byte pair 0x3A,
                                        ' 0xC5 gives (0x3A And &HF) Or (0xC5 And &HF0) = 0xCA.
                                        ' With the flag True, the masks swap between the two
                                        ' bytes.
                                        If BlnChangeFlag Then
                                            ByteBit = ByteFileBuff(IntReadPoint) And ByteTmp(0)
                                            IntReadPoint += 1
                                            ByteBit = ByteBit Or ByteFileBuff(IntReadPoint) And ByteTmp(1)
                                        Else
                                            ByteBit = ByteFileBuff(IntReadPoint) And ByteTmp(1)
                                            IntReadPoint += 1
                                            ByteBit = ByteBit Or ByteFileBuff(IntReadPoint) And ByteTmp(0)
                                        End If

                                        IntReadPoint += 1

                                        If WbyteData(J) <> ByteBit Then
                                            Int16_KeyData(IntHeadChkPoint) = IntOrgTrueChk
                                            Exit For
                                        End If

                                    Next

                                Next

                                ' The flip happens before the result is judged, so the next slot
                                ' uses the opposite byte order whether or not this slot matched.
                                BlnChangeFlag = Not BlnChangeFlag

                                DateNow = Now
                                ' IsInputRegKeyOk returns DateNow itself when the four tier
                                ' results form an accepted pattern; any other return value leads
                                ' to the next slot.
                                If DateNow = IsInputRegKeyOk(Int16_KeyData, DateNow) Then
                                    ' When BlnRef_CheckOk is already True, a match leads to
                                    ' writing the key through Fnc_SetIniMyRegKey and checking it
                                    ' again, instead of taking the date-window path below.
                                    If BlnRef_CheckOk = True Then
                                        ' Records the input time and reads it back, and that value
                                        ' is passed into the key-writing call.
                                        SetRegInputTime()
                                        Int32_RegInput = GetRegInputTime()
                                        Blngoto_CheckEnd = True

                                        For IntHeadChkPoint = 0 To 3
                                            ' Only tiers whose entry still equals 1 take this
                                            ' path, and their expected key bytes become WbyteData.
                                            If 1 = Int16_KeyData(IntHeadChkPoint) Then
                                                Select Case IntHeadChkPoint

                                                    Case 0  'Sample
                                                        ReDim WbyteData(ByteBuff.Length - 1)
                                                        ByteBuff.CopyTo(WbyteData, 0)

                                                    Case 1  'Demo
                                                        ReDim WbyteData(ByteRegKey04.Length - 1)
                                                        ByteRegKey04.CopyTo(WbyteData, 0)

                                                    Case 2  'Full01
                                                        ReDim WbyteData(ByteRegKey02.Length - 1)
                                                        ByteRegKey02.CopyTo(WbyteData, 0)

                                                    Case 3  'Full02
                                                        ReDim WbyteData(ByteRegKey08.Length - 1)
                                                        ByteRegKey08.CopyTo(WbyteData, 0)

                                                End Select

                                                Dim ClsOrg_NAM_INFO As New NSDPGName.CYRIBEX_PG_Name_Info
                                                Dim StrNameFileName As String
                                                StrNameFileName = DirectCast(ClsRef_RList(I), CYRIBEX_R_LIST_INFO).StrCls_NAME_File

                                                Using CstMyselfName As New CYRIBEXFile
                                                    ' The NAM file is read only when it exists;
                                                    ' otherwise ClsOrg_NAM_INFO stays freshly
                                                    ' constructed.
                                                    If CstMyselfName.IsFile(StrNameFileName) = True Then
                                                        ' NAMファイルを読込む.
                                                        Using CstMyselfInfo As New CYRIBEXInfoFile

                                                            CstMyselfInfo.Cryptography = True
                                                            CstMyselfInfo.ReadInfoFile(StrNameFileName, ClsOrg_NAM_INFO, GetType(NSDPGName.CYRIBEX_PG_Name_Info), Nothing)

                                                        End Using
                                                    End If
                                                End Using

                                                DateNow = Now

                                                Dim IntCnt As Integer = 0
                                                ' WbyteData is handed to Fnc_SetIniMyRegKey, so
                                                ' every retry after the first starts again from this
                                                ' copy.
                                                Dim ByteBuffBackup() As Byte = WbyteData.Clone

                                                Do

                                                    If IntCnt <> 0 Then
                                                        WbyteData = ByteBuffBackup.Clone
                                                    End If

                                                    ' When both the write and Fnc_IniRegKeyCheck
                                                    ' succeed, DateTarget becomes DateRef_Date and the
                                                    ' tier loop ends. A write that succeeds on the
                                                    ' twelfth or a later attempt but fails the recheck
                                                    ' also ends the loop, without success.
                                                    If DateNow = Fnc_SetIniMyRegKey(WbyteData, StrRef_WriteKey, StrRef_UserName, Int32_RegInput, DirIndex, DateNow, ClsRef_RList, ByteWk, StrNameOnly, StrNameOnly2, ClsOrg_NAM_INFO) Then

                                                        ' IntPub_ProgramSerialNo is wrapped in parentheses,
                                                        ' so it is passed as a copy even if the parameter is
                                                        ' ByRef.
                                                        If DateNow = Fnc_IniRegKeyCheck(DateNow, (IntPub_ProgramSerialNo), ClsRef_RList) Then
                                                            Blngoto_CheckEnd = False
                                                            DateTarget = DateRef_Date

                                                            BlnCheckEnd = True 'Check End.
                                                            Exit For

                                                        End If

                                                        If IntCnt > 10 Then
                                                            Exit For
                                                        End If

                                                    End If
                                                    IntCnt += 1
                                                Loop

                                            End If
                                        Next

                                        ' Either way the slot loop ends here. Blngoto_CheckEnd
                                        ' only records whether the key was written and confirmed.
                                        If Blngoto_CheckEnd = False Then
                                            Exit For
                                        End If
                                        Exit For
                                    End If

                                    ' Checks that the decoded block names this licence file. A
                                    ' mismatch ends the slot scan for this entry.
                                    If SetPgNameInfo(ByteWk, StrNameOnly, True) = False Then
                                        Exit For
                                    Else

                                    End If

                                    Dim _Dif_Days As CYRIBEXDate.CYRIBEXDateDiff = Nothing
                                    Try

                                        Dim blnisOk As Boolean
                                        _Dif_Days = New CYRIBEXDate.CYRIBEXDateDiff
                                        blnisOk = True

                                        ' A start day later than today gives a negative day count
                                        ' and rejects the entry. In the same way, an end day
                                        ' earlier than today rejects it.
                                        If ClsPub_PG_RUN_INFO.Bln_StartDay = True Then
                                            If CInt(_Dif_Days.DateDiff(DateInterval.Day, ClsPub_PG_RUN_INFO.Date_StartDay, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) < 0 Then
                                                blnisOk = False
                                            End If
                                        End If

                                        If ClsPub_PG_RUN_INFO.Bln_EndDay = True Then
                                            If CInt(_Dif_Days.DateDiff(DateInterval.Day, Now, ClsPub_PG_RUN_INFO.Date_EndDay, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) < 0 Then
                                                blnisOk = False
                                            End If
                                        End If

                                        ' On acceptance, the entry records its own list index in
                                        ' IntCls_CheckNo and DateTarget becomes DateRef_Date.
                                        If blnisOk = True Then
                                            '一致した時.
                                            DirectCast(ClsRef_RList(I), CYRIBEX_R_LIST_INFO).IntCls_CheckNo = I
                                            DateTarget = DateRef_Date
                                            BlnCheckEnd = True 'Check End.
                                        End If

                                    Catch ex As Exception

                                    Finally
                                        _Dif_Days = Nothing
                                    End Try
                                    ' Once a slot matches, the scan of this file ends, whether or
                                    ' not the date window passed.
                                    Exit For
                                End If

                            Next

                            ' A successful entry stops the list scan; otherwise the next entry is
                            ' tried.
                            If BlnCheckEnd Then
                                Exit For
                            Else
                            End If
                        End If
                    Next
                End If

            End If


        Catch ex As Exception

        Finally
            ' Closes the legacy file handle if one is still open, even after an exception.
            If BlnEnd = False Then
                BlnEnd = True
                If DbiSerial <> 0 Then
                    FileClose(DbiSerial)
                End If
                DbiSerial = 0

            End If
            CstMySelf.Dispose()
            CstMySelf = Nothing
        End Try

        Return DateTarget

    End Function

    ''' <summary>
    ''' Undoes the last substitution on decoded bytes 145 to 287, then checks that the licence file
    ''' name is stored there. Unless only the name is to be checked, it also copies the licence
    ''' settings into ClsPub_PG_RUN_INFO. Returns True only when the name matches.
    ''' </summary>
    Private Function SetPgNameInfo(
     ByVal ByteVal_Data() As Byte,
     ByVal StrVal_LicenseFileName As String,
     ByVal BlnVal_CheckLicenseFileName_Only As Boolean
    ) As Boolean
        SetPgNameInfo = False

        ' The thread culture is saved here and restored in Finally. The restore also runs on the
        ' early Exit Function when the name differs.
        Dim cultureInfoOld As System.Globalization.CultureInfo =
        System.Globalization.CultureInfo.CurrentCulture

        Try

            System.Threading.Thread.CurrentThread.CurrentCulture =
         System.Globalization.CultureInfo.InvariantCulture

            ' Works on a clone so the caller's ByteWk stays unchanged.
            Dim ByteWkTable() As Byte = ByteVal_Data.Clone

            Using CstPGChangeCode As New NSDPGName.CYRIBEX_ChangeCodeTable
                ' Byte 144 of the decoded data selects which code table GetCode returns.
                Dim ByteChangeCode() As Byte = CstPGChangeCode.GetCode(ByteWkTable(144)) 'プログラムバージョン情報を取得した位置のバイトから.
                'ByteChangeCode()を解析して、逆変換を行う.
                Dim ByteReverseTable(256) As Byte
                Dim IntWk As Integer
                Dim IntWk2 As Integer

                ' Inverts the table. If GetCode gives 200 at index 5, ByteReverseTable(200)
                ' becomes 5, so looking up a coded byte returns its original value.
                For index = 0 To 255
                    ByteReverseTable(ByteChangeCode(index)) = index
                Next

                ' Only bytes 145 to 287 are restored; byte 144 itself stays coded.
                IntWk = 287
                For IntWk2 = 145 To IntWk
                    ByteWkTable(IntWk2) = ByteReverseTable(ByteWkTable(IntWk2))
                Next
            End Using

            ' Called before the Shift_JIS encoding is requested on the next line.
            setCodePagesEncodingProvider()

            Dim ByteLicenseFileName() As Byte =
         System.Text.Encoding.GetEncoding("shift_jis").GetBytes(StrVal_LicenseFileName)

            ' The name's Shift_JIS bytes must match the stored bytes from offset 187 on. A
            ' two-byte name compares offsets 187 and 188, and any difference returns False.
            For index = 0 To ByteLicenseFileName.Length - 1
                If ByteWkTable(index + 187) <> ByteLicenseFileName(index) Then
                    Exit Function
                End If
            Next

            ' With BlnVal_CheckLicenseFileName_Only True, only the name check counts and nothing
            ' is stored.
            If BlnVal_CheckLicenseFileName_Only = True Then
                SetPgNameInfo = True
            Else

                ClsPub_PG_RUN_INFO.Str_LicenseFileName =
                StrVal_LicenseFileName

                ' Settings are read at fixed offsets: four Int32 priorities from 145, a start-day
                ' flag and date, an end-day flag and date, then Int32 values at 179 and 183, just
                ' before the name at 187.
                Dim FileTimeWk As Long = 0
                '開始開始優先度順を取得.
                ClsPub_PG_RUN_INFO.Int32_Priority01 =
             ConvertInt32(ByteWkTable, 145)
                ClsPub_PG_RUN_INFO.Int32_Priority02 =
             ConvertInt32(ByteWkTable, 149)
                ClsPub_PG_RUN_INFO.Int32_Priority03 =
             ConvertInt32(ByteWkTable, 153)
                ClsPub_PG_RUN_INFO.Int32_Priority04 =
             ConvertInt32(ByteWkTable, 157)
                '開始日を使用するかしないかの変数を取得.
                If ConvertInt16(ByteWkTable, 161) = 0 Then
                    ClsPub_PG_RUN_INFO.Bln_StartDay = False
                Else
                    ClsPub_PG_RUN_INFO.Bln_StartDay = True
                End If

                '開始日を取得.
                FileTimeWk = ConvertInt64(ByteWkTable, 162)
                ' Date.FromFileTime throws for out-of-range values. The catch then leaves
                ' Date_StartDay unchanged, even though Bln_StartDay has already been set.
                Try
                    ClsPub_PG_RUN_INFO.Date_StartDay =
                    Date.FromFileTime(FileTimeWk)
                Catch ex As Exception
                    'ただここで処理をする必要性はない.
                End Try

                '終了日を使用するかしないかの変数を取得.
                If ConvertInt16(ByteWkTable, 170) = 0 Then
                    ClsPub_PG_RUN_INFO.Bln_EndDay = False
                Else
                    ClsPub_PG_RUN_INFO.Bln_EndDay = True
                End If

                '終了日を取得.
                FileTimeWk = ConvertInt64(ByteWkTable, 171)
                ' Same handling for the end date: an out-of-range value keeps the previous
                ' Date_EndDay while Bln_EndDay has already been set.
                Try
                    ClsPub_PG_RUN_INFO.Date_EndDay =
                Date.FromFileTime(FileTimeWk)
                Catch ex As Exception
                    'ここは処理する必要はない.
                End Try

                ClsPub_PG_RUN_INFO.Int32_PgNameNo =
             ConvertInt32(ByteWkTable, 179)

                ClsPub_PG_RUN_INFO.Int32_UsedLicenseNo =
                ConvertInt32(ByteWkTable, 183)

                ' True here means the name matched and every field was stored.
                SetPgNameInfo = True
            End If

        Catch ex As Exception
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture =
             cultureInfoOld
        End Try

    End Function

End Module
