' Decides whether the registration key holds for the passed date by decoding three key sources and
' matching the result against one block of the program's DAT file. Fnc_IniRegKeyCheckA starts with
' the day before the passed date as its result and replaces it with the passed date only when the
' final comparison succeeds, so callers can tell the outcome by comparing the two. The data flows
' from a .KCF header, through base64 keys read from a .DAT and an .INI profile file, into three
' 64-byte arrays that are interleaved into P4BinaryData. That array is then compared with one of
' 25 blocks unpacked from the program DAT file. Along the way the function writes the module
' values IntPub_RegKeyCheckValue_1, IntPub_RegKeyCheckValue_2, StrMdl_MyIniName and
' DateMdl_CheckDay, and reads the IntPub_PgLoaderSetNoValue values.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Devices
Imports System.Security.Cryptography
Imports System.IO

Partial Module Mdl_ProgramRegKeyCheck
    '**********************************************************************************
    '機能：　指定された登録キーファイルの情報を読み込む
    '
    '返り値：加入期間内ならば加入期間の最終日付を返す

    '機能説明
    '　加入されている登録キーをチェック
    '日付で使用期限をチェック
    '
    '　引数1.IN DateRef_Date       :加入有無チェック対象の日付
    '　引数2.IntRef_ProgramSerialNo  :シリアルナンバー
    '**********************************************************************************
    Public Function Fnc_IniRegKeyCheckA(ByRef DateRef_Date As Date, ByRef IntRef_ProgramSerialNo As Integer) As Date
        Dim FileNo As Short
        Dim blnFileCloseFlag As Boolean
        Dim strIniFilePath As String
        Dim strIniFileFolderName As String
        Dim strIniFileOrThisCheck As String
        Dim strRegKey1FileFullPath As String
        Dim strRegKey2FileFullPath As String
        Dim strFileFullPath As String = Nothing
        Dim RegKeyData() As Byte = Nothing
        Dim IniKeyData() As Byte = Nothing
        Dim ChangeTable() As Byte = Nothing
        Dim P1HeadCheckData() As Byte = Nothing
        Dim MaskTableShiftNo As Integer
        Dim MaskTableShiftNoA As Integer
        Dim ListIndex As Integer
        Dim LoopIniNo As Integer
        Dim LoopCountI As Integer
        Dim LoopCountS As Integer
        Dim LoopCount As Integer
        Dim FileBinaryData() As Byte = Nothing
        Dim MaskTable() As Byte = Nothing
        Dim MaskNoTable() As Byte = Nothing
        Dim RegKeyDataPath As String = Nothing
        Dim IniDataPath As String = Nothing
        Dim KeyCreateDate As String = Nothing
        Dim DateReadKeyString As String = Nothing
        Dim P4CheckRegKeyData() As Byte = Nothing
        Dim CheckRegKeyBinaryOffset As Integer
        Dim P4BinaryData() As Byte = Nothing
        Dim Size_P4BinaryData As Integer
        Dim CreateA As String = Nothing
        Dim CheckString As String = Nothing
        Dim CreateList() As String
        Dim WorkValueLong As Integer
        Dim ChkLoopCountI As Integer
        Dim RegInputTime As Integer
        Dim HeadDataOffset As Integer
        Dim LoaderCheckNo As Integer
        Dim EOLData As Integer
        Dim WorkString As String = Nothing
        Dim ErrJmpFlag As Boolean
        Dim BlockMoveByte As Integer
        Dim BlockMoveOffset As Integer
        Dim AlphabetOffset As Short
        Dim FirstHexMask As Byte
        Dim SecondHexMask As Byte
        Dim DateSetting As Short
        Dim KeyFileDateNo As Short
        ' Two Integers read from the decoded DAT block; each seeds one of the two substitution
        ' passes run over bytes from index 144 onwards.
        Dim LongNoData(1) As Integer
        Dim KeyIniFileDateNo As Integer
        Dim LicenseFilePath As String
        Dim BinaryTimeOutDateData() As Byte
        Dim ErrorTimeout As Boolean
        Dim IniOpenNo As Integer
        Dim IniSize As Integer
        Dim OpenData() As Byte
        Dim RangeCheckData(0) As Byte
        Dim dateGetFRT As Date
        ' Created for each call and disposed in the Finally block, so every path, including a
        ' caught exception, releases it.
        Dim objCyribexFileClass As New CYRIBEXFile
        Dim List_CYRIBEX_R_List_Info As ArrayList = Nothing

        Try
            ' Length of each block compared at the end: 172 bytes of P4BinaryData against 172
            ' unpacked bytes, each unpacked byte built from two file bytes.
            IniSize = 172

            ' Default result is one day before the checked date; every early Exit Function and
            ' every caught exception returns this value unchanged.
            Fnc_IniRegKeyCheckA = DateAdd(DateInterval.Day, -1, DateRef_Date)

            List_CYRIBEX_R_List_Info = New ArrayList

            ' The folder path returned here prefixes each matching list entry when the DAT paths
            ' are built below.
            Dim GetStrMyPath As String = objCyribexFileClass.GetMyPath
            Dim files() As String = GetFileList(
        GetStrMyPath, FileAttribute.Normal, False, "", False, False)

            ' Matching uses the executable's name unless several program keys are in use and a
            ' license file name has been set, in which case that name replaces it.
            Dim strExeFilePath As String = objCyribexFileClass.GetMyExeName
            If BlnMdl_SingleProgramKey = False AndAlso Not String.IsNullOrEmpty(StrPub_LicenseFileName) Then
                strExeFilePath = StrPub_LicenseFileName
            End If


            For loopI As Integer = 0 To files.Length - 1
                ' An entry is kept when it begins with the chosen name followed by a directory
                ' separator and, compared upper-cased, ends with a separator followed by DAT.
                If files(loopI).StartsWith(strExeFilePath & System.IO.Path.DirectorySeparatorChar) AndAlso files(loopI).ToUpper.EndsWith(System.IO.Path.DirectorySeparatorChar & "DAT") Then
                    Dim objList As New CYRIBEX_R_LIST_INFO

                    ' Each kept entry yields a DAT path prefixed with the program folder and a
                    ' companion name built by CutExName with ".NAME" appended.
                    objList.StrCls_DAT_File = GetStrMyPath & files(loopI)
                    objList.StrCls_NAME_File = objCyribexFileClass.CutExName(files(loopI)) & ".NAME"

                    List_CYRIBEX_R_List_Info.Add(objList)
                End If
            Next

            ' When GetFRTDateOrTime(3, …) reports failure, both check values are set and the
            ' function returns the day-before default without touching any key file.
            If GetFRTDateOrTime(3, dateGetFRT) = False Then
                IntPub_RegKeyCheckValue_1 = 1
                IntPub_RegKeyCheckValue_2 = 2
                Exit Function
            End If

            ' A FileNo of zero marks that no file is open; the Finally block relies on this to
            ' decide whether FileClose is still needed.
            FileNo = 0
            blnFileCloseFlag = False

            For loopI As Integer = 0 To List_CYRIBEX_R_List_Info.Count - 1
                Dim objList As CYRIBEX_R_LIST_INFO = List_CYRIBEX_R_List_Info(loopI)

                If Not objCyribexFileClass.IsFile(objList.StrCls_DAT_File) Then
                    Continue For
                End If

                strFileFullPath = objList.StrCls_DAT_File

            Next

            ' Selects the program's own key file: with a single program key it is the executable
            ' path with a DAT extension; otherwise it is the license name plus ".DAT" in the
            ' program folder, falling back to the executable path when no license name is set.
            If BlnMdl_SingleProgramKey Then
                strFileFullPath = objCyribexFileClass.GetMyFullPathAndChengeExtension("DAT")
            Else
                If Not String.IsNullOrEmpty(StrPub_LicenseFileName) Then
                    strFileFullPath = objCyribexFileClass.GetMyPath & System.IO.Path.DirectorySeparatorChar & StrPub_LicenseFileName & ".DAT"
                Else
                    strFileFullPath = objCyribexFileClass.GetMyFullPathAndChengeExtension("DAT")
                End If
            End If

            ' No key file means no check can pass, so the day-before default is returned.
            If objCyribexFileClass.IsFile(strFileFullPath) = False Then
                '万一登録キーファイルが存在しない場合は終了する。
                Exit Function
            End If

            ' The file must be larger than 1024 bytes; a file of exactly 1024 bytes is also
            ' rejected.
            If 1024 >= objCyribexFileClass.GetFileSize(strFileFullPath) Then
                '万一登録キーファイルが出来上がっていないならば終了する。
                Exit Function
            End If

            ' Opened read-only and shared, so other readers of the same file are not blocked.
            FileNo = FreeFile()
            FileOpen(FileNo, strFileFullPath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)

            ' Binary-mode positions are 1-based, so position 1065 is the byte at zero-based offset
            ' 1064.
            Seek(FileNo, 1065)
            ' ReDim with upper bound 64 makes 65 bytes, and FileGet fills the whole array from the
            ' current position.
            ReDim BinaryTimeOutDateData(64)
            FileGet(FileNo, BinaryTimeOutDateData)


            ' Closed at once and FileNo reset to zero so the Finally block does not try to close
            ' it a second time.
            FileClose(FileNo)
            FileNo = 0

            ChkLoopCountI = 0
            ' After the increment ChkLoopCountI is 1, and since 4 >= 1 it is reset to 0, so each
            ' byte from 4 to 63 is XORed with byte 0 alone; bytes 0 to 3 and byte 64 are left
            ' unchanged.
            For LoopCountI = 4 To 63
                BinaryTimeOutDateData(LoopCountI) = BinaryTimeOutDateData(LoopCountI) Xor BinaryTimeOutDateData(ChkLoopCountI)
                ChkLoopCountI += 1
                If 4 >= ChkLoopCountI Then
                    ChkLoopCountI = 0
                End If
            Next LoopCountI


            ' Bytes 4 and 5, already XORed, fill the 16-bit DateSetting that seeds the
            ' substitution table.
            CopyMemory_S_B(DateSetting, BinaryTimeOutDateData(4), 2)
            ' ChangeTable is indexed by byte value, so it must hold an entry for each of the 256
            ' byte values; only bytes 6 to 63 are substituted, leaving the seed bytes at 4 and 5
            ' as they were.
            Fnc_SetChangeTableNo(DateSetting, ChangeTable)
            For LoopCountI = 6 To 63
                BinaryTimeOutDateData(LoopCountI) = ChangeTable(BinaryTimeOutDateData(LoopCountI))
            Next LoopCountI
            ' KeyFileDateNo comes from bytes 6 and 7 after substitution.
            CopyMemory_S_B(KeyFileDateNo, BinaryTimeOutDateData(6), 2)

            ' 1024 bytes, the exact amount the header read below fills; every later index is 0 to
            ' 524 plus HeadDataOffset, so an offset that pushes an index past 1023 throws, and the
            ' Catch turns that into the default result.
            ReDim P1HeadCheckData(1023)
            'iniファイルのある場所を取得

            '何かが原因でﾚｼﾞｽﾄﾘのパスを取得できない場合の対処

            Call Fnc_GetAppAndProgramFloderName(RegKeyDataPath, IniDataPath, KeyCreateDate)

            ' The key folder is looked up first under the common application data folder, then
            ' under the user's application data folder, and last under the program folder, each
            ' followed by RegKeyDataPath and IniDataPath.
            IntPub_RegKeyCheckValue_2 = 2
            strIniFileFolderName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

            If String.IsNullOrEmpty(strIniFileFolderName) Then
                strIniFileFolderName = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                If String.IsNullOrEmpty(strIniFileFolderName) Then
                    strIniFilePath = objCyribexFileClass.GetMyPath & System.IO.Path.DirectorySeparatorChar & RegKeyDataPath & System.IO.Path.DirectorySeparatorChar & IniDataPath
                Else
                    strIniFilePath = strIniFileFolderName.Trim() & System.IO.Path.DirectorySeparatorChar & RegKeyDataPath & System.IO.Path.DirectorySeparatorChar & IniDataPath
                End If
            Else
                strIniFilePath = strIniFileFolderName.Trim() & System.IO.Path.DirectorySeparatorChar & RegKeyDataPath & System.IO.Path.DirectorySeparatorChar & IniDataPath
            End If


            ' If the key folder is missing, nothing further runs and the default result is
            ' returned with both check values already set.
            IntPub_RegKeyCheckValue_1 = 1
            If objCyribexFileClass.IsFolder(strIniFilePath) Then

                '加入情報をチェック
                'フォルダがあることを確認してからファイルの有無をチェック

                strIniFileOrThisCheck = strIniFilePath & System.IO.Path.DirectorySeparatorChar & KeyCreateDate & ".INI"

                ' The module-level INI name is stored even when a later step fails.
                StrMdl_MyIniName = strIniFileOrThisCheck
                ' The three key files share the KeyCreateDate base name and differ only in
                ' extension: .INI, .DAT and .KCF.
                strRegKey1FileFullPath = strIniFilePath & System.IO.Path.DirectorySeparatorChar & KeyCreateDate & ".DAT"
                strRegKey2FileFullPath = strIniFilePath & System.IO.Path.DirectorySeparatorChar & KeyCreateDate & ".KCF"

                ' The .KCF header is required; without it, or when it is 1024 bytes or smaller,
                ' the default is returned.
                If objCyribexFileClass.IsFile(strRegKey2FileFullPath) = False Then
                    '第一関門
                    Exit Function
                End If

                If 1024 >= objCyribexFileClass.GetFileSize(strRegKey2FileFullPath) Then
                    Exit Function
                End If

                FileNo = FreeFile()
                FileOpen(FileNo, strRegKey2FileFullPath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
                ' The first 4-byte Integer of the .KCF file is the offset added to every header
                ' index below, both in this buffer and in the two decoded base64 buffers that
                ' reuse it.
                FileGet(FileNo, HeadDataOffset)


                ' Reads the 1024 bytes that follow the Integer, from file position 5 onwards.
                FileGet(FileNo, P1HeadCheckData)
                FileClose(FileNo)
                FileNo = 0

                ' RegInputTime Mod 10 gives the seed 0 to 9 for a non-negative value; the same
                ' seed is used again for the two base64 buffers below.
                RegInputTime = GetRegInputTime()

                MaskTableShiftNo = RegInputTime Mod 10
                Fnc_SetChangeTableNo(MaskTableShiftNo, ChangeTable)

                'P1HeadCheckData（ヘッダー）のデータを変換テーブルで書き換える
                LoaderCheckNo = IntPub_PgLoaderSetNoValue_01 - IntPub_PgLoaderSetNoValue_02 + 1
                ' Substitution starts at an index worked out from the two loader values and runs
                ' up to header index 524, so byte 524 is substituted before it is read below.
                For LoopCountI = IntPub_PgLoaderSetNoValue_01 - IntPub_PgLoaderSetNoValue_02 + 1 To 524
                    P1HeadCheckData(LoopCountI + HeadDataOffset) = ChangeTable(P1HeadCheckData(LoopCountI + HeadDataOffset))
                Next LoopCountI

                If 1 <= LoaderCheckNo Then
                    LoaderCheckNo = LoaderCheckNo * -1
                End If

                EOLData = RangeCheckData(LoaderCheckNo)
                ' This byte, range 0 to 255, selects the bit masks, the token string, the field
                ' layout and the one block that must match; the final loop only tries blocks 0 to
                ' 24, so any larger value always leaves the default result.
                KeyIniFileDateNo = P1HeadCheckData(524 + HeadDataOffset)


                ' The second byte of each pair is ANDed with zero, so only byte 522 gives
                ' SecondHexMask's seed and only byte 520 gives MaskTableShiftNoA.
                SecondHexMask = P1HeadCheckData(522 + HeadDataOffset) Or (P1HeadCheckData(523 + HeadDataOffset) And &H0)
                MaskTableShiftNoA = P1HeadCheckData(520 + HeadDataOffset) Or (P1HeadCheckData(521 + HeadDataOffset) And &H0)

                ' ListIndex wraps at 254, so MaskTable needs at least 254 entries; header bytes 0
                ' to 259 are XORed with bytes found at CstIntMdl_Key_AllMask plus the offset plus
                ' MaskTable(i), and indices 254 to 259 reuse MaskTable entries 0 to 5.
                Call Fnc_GetChangeTableNo254(CInt(SecondHexMask), MaskTable)
                ListIndex = 0
                For LoopCountI = 0 To 259
                    P1HeadCheckData(LoopCountI + HeadDataOffset) = P1HeadCheckData(LoopCountI + HeadDataOffset) Xor P1HeadCheckData(CstIntMdl_Key_AllMask + HeadDataOffset + MaskTable(ListIndex))
                    ListIndex += 1
                    If ListIndex >= 254 Then
                        ListIndex = 0
                    End If
                Next LoopCountI


                'ここで前処理完了 
                LoopIniNo = 64
                ' For each of 64 positions from CstIntMdl_Key3_Key0StartNo, the byte keeps its
                ' &HC3 bits and takes the bits of CstIntMdl_IniOneRegKeySize from the byte 64
                ' places further on.
                For LoopCountI = 0 To (LoopIniNo - 1)
                    P1HeadCheckData(LoopCountI + CstIntMdl_Key3_Key0StartNo + HeadDataOffset) = (P1HeadCheckData(LoopCountI + CstIntMdl_Key3_Key0StartNo + HeadDataOffset) And &HC3) Or (P1HeadCheckData(LoopCountI + CstIntMdl_Key3_Key0StartNo + LoopIniNo + HeadDataOffset) And CstIntMdl_IniOneRegKeySize)
                Next LoopCountI

                ' Bytes 2 to 65 keep their CstIntMdl_IniOneRegKeySize bits and take their &HC3
                ' bits from bytes 66 to 129; this runs after the loop above, so it sees any bytes
                ' that loop changed.
                For LoopCountI = 0 To (LoopIniNo - 1)
                    P1HeadCheckData(LoopCountI + 2 + HeadDataOffset) = (P1HeadCheckData(LoopCountI + 2 + HeadDataOffset) And CstIntMdl_IniOneRegKeySize) Or (P1HeadCheckData(LoopCountI + 2 + LoopIniNo + HeadDataOffset) And &HC3)
                Next LoopCountI

                ' Only the low nibble of byte 258 is kept, so the substitution seed is 0 to 15.
                WorkValueLong = (P1HeadCheckData(258 + HeadDataOffset) And &HF) Or (P1HeadCheckData(259 + HeadDataOffset) And &H0)
                Fnc_SetChangeTableNo(WorkValueLong, ChangeTable)

                For LoopCountI = 0 To (LoopIniNo - 1)
                    P1HeadCheckData(LoopCountI + 2 + HeadDataOffset) = ChangeTable(P1HeadCheckData(LoopCountI + 2 + HeadDataOffset))
                Next LoopCountI

                ' The 64 substituted bytes from header index 2 become RegKeyData, the .KCF
                ' contribution to the final comparison.
                ReDim RegKeyData(LoopIniNo - 1)
                For LoopCountI = 0 To LoopIniNo - 1
                    RegKeyData(LoopCountI) = P1HeadCheckData(LoopCountI + 2 + HeadDataOffset)
                Next LoopCountI

                '書き込み場所先頭
                CheckRegKeyBinaryOffset = (P1HeadCheckData(0 + HeadDataOffset) And &HF) Or (P1HeadCheckData(1 + HeadDataOffset) And &H0)
                ' The block offset comes from the low nibble of header byte 0, range 0 to 15, and
                ' Fnc_RetBlockMove works on RegKeyData in place from index 0 with
                ' CstIntMdl_IniOneRegKeySize as the size.
                Call Fnc_RetBlockMove(CstIntMdl_IniOneRegKeySize, RegKeyData, CheckRegKeyBinaryOffset, 0)


                ' Only the first 60 of the 64 bytes are unmasked, so bytes 60 to 63 keep their
                ' block-moved values; with 60 steps ListIndex never reaches the wrap at 254.
                Call Fnc_GetMaskNo(MaskTableShiftNoA, MaskNoTable)
                ListIndex = 0
                For LoopCountI = 0 To 59
                    RegKeyData(LoopCountI) = RegKeyData(LoopCountI) Xor P1HeadCheckData(CstIntMdl_Key3_Key0StartNo + HeadDataOffset + MaskNoTable(ListIndex))
                    ListIndex += 1
                    If ListIndex >= 254 Then
                        ListIndex = 0
                    End If
                Next LoopCountI

                CreateA = "Key"
                CheckString = "DATAKey1"


                ' Reads the DATAKey1 value of section Key from the .DAT key file; when it is empty
                ' the nested checks are skipped and the default result stands.
                objCyribexFileClass.GetProfileStr(strRegKey1FileFullPath, CreateA, CheckString, DateReadKeyString)



                'タイムアウト判断を行う
                If Not String.IsNullOrEmpty(DateReadKeyString) Then

                    ' The decoded bytes replace the header buffer while HeadDataOffset from the
                    ' .KCF file stays in force.
                    DecodeBase64(DateReadKeyString, P1HeadCheckData, Size_P4BinaryData)

                    ' Resizing back to 1024 pads a short decode with zeros and cuts off a longer
                    ' one, so the fixed indices below stay within range whatever the key's length.
                    ReDim Preserve P1HeadCheckData(1023)

                    ' Same seed as the .KCF pass, because RegInputTime has not changed.
                    MaskTableShiftNo = RegInputTime Mod 10
                    Fnc_SetChangeTableNo(MaskTableShiftNo, ChangeTable)

                    'P1HeadCheckData（ヘッダー）のデータを変換テーブルで書き換える
                    For LoopCountI = 0 To 523
                        P1HeadCheckData(LoopCountI + HeadDataOffset) = ChangeTable(P1HeadCheckData(LoopCountI + HeadDataOffset))
                    Next

                    SecondHexMask = P1HeadCheckData(522 + HeadDataOffset) Or (P1HeadCheckData(523 + HeadDataOffset) And &H0)
                    MaskTableShiftNoA = P1HeadCheckData(520 + HeadDataOffset) Or (P1HeadCheckData(521 + HeadDataOffset) And &H0)

                    Call Fnc_GetChangeTableNo254(CInt(SecondHexMask), MaskTable)
                    ListIndex = 0
                    For LoopCountI = 0 To 259
                        P1HeadCheckData(LoopCountI + HeadDataOffset) = P1HeadCheckData(LoopCountI + HeadDataOffset) Xor P1HeadCheckData(CstIntMdl_Key_AllMask + HeadDataOffset + MaskTable(ListIndex))
                        ListIndex += 1
                        If ListIndex >= 254 Then
                            ListIndex = 0
                        End If
                    Next LoopCountI


                    'ここで前処理完了 

                    LoopIniNo = 64
                    For LoopCountI = 0 To (LoopIniNo - 1)
                        P1HeadCheckData(LoopCountI + HeadDataOffset) = (P1HeadCheckData(LoopCountI + HeadDataOffset) And &HF) Or (P1HeadCheckData(LoopCountI + LoopIniNo + HeadDataOffset) And &HF0)
                    Next LoopCountI

                    ' Bytes 128 to 191 keep their high nibble and take the low nibble from bytes
                    ' 192 to 255; these become IniKeyData.
                    For LoopCountI = 0 To (LoopIniNo - 1)
                        P1HeadCheckData(LoopCountI + 128 + HeadDataOffset) = (P1HeadCheckData(LoopCountI + 128 + HeadDataOffset) And &HF0) Or (P1HeadCheckData(LoopCountI + 128 + LoopIniNo + HeadDataOffset) And &HF)
                    Next LoopCountI

                    ' Low nibble of byte 258 again seeds the substitution, range 0 to 15, applied
                    ' to the 64 bytes starting at index 128.
                    WorkValueLong = (P1HeadCheckData(258 + HeadDataOffset) And &HF) Or (P1HeadCheckData(259 + HeadDataOffset) And &H0)
                    Fnc_SetChangeTableNo(WorkValueLong, ChangeTable)

                    For LoopCountI = 0 To (LoopIniNo - 1)
                        P1HeadCheckData(LoopCountI + 128 + HeadDataOffset) = ChangeTable(P1HeadCheckData(LoopCountI + 128 + HeadDataOffset))
                    Next LoopCountI

                    ReDim IniKeyData(LoopIniNo - 1)
                    For LoopCountI = 0 To LoopIniNo - 1
                        IniKeyData(LoopCountI) = P1HeadCheckData(LoopCountI + 128 + HeadDataOffset)
                    Next LoopCountI

                    ' The block offset for this key comes from the low nibble of byte 256.
                    CheckRegKeyBinaryOffset = (P1HeadCheckData(256 + HeadDataOffset) And &HF) Or (P1HeadCheckData(257 + HeadDataOffset) And &H0)
                    Call Fnc_RetBlockMove(CstIntMdl_IniOneRegKeySize, IniKeyData, CheckRegKeyBinaryOffset, 0)

                    Call Fnc_GetMaskNo(MaskTableShiftNoA, MaskNoTable)
                    ListIndex = 0
                    For LoopCountI = 0 To 59
                        IniKeyData(LoopCountI) = IniKeyData(LoopCountI) Xor P1HeadCheckData(HeadDataOffset + MaskNoTable(ListIndex))
                        ListIndex += 1
                        If ListIndex >= 254 Then
                            ListIndex = 0
                        End If
                    Next LoopCountI


                    CreateA = "Key"
                    CheckString = "DATAKey1"


                    ' Same section and key, read from the .INI file this time; an empty value
                    ' again leaves the default result.
                    objCyribexFileClass.GetProfileStr(strIniFileOrThisCheck, CreateA, CheckString, DateReadKeyString)

                    'タイムアウト判断を行う
                    If Not String.IsNullOrEmpty(DateReadKeyString) Then
                        ' Decoded and resized to 1024 bytes just as the .DAT key was, so the fixed
                        ' indices below stay within range.
                        DecodeBase64(DateReadKeyString, P1HeadCheckData, Size_P4BinaryData)

                        ReDim Preserve P1HeadCheckData(1023)

                        MaskTableShiftNo = RegInputTime Mod 10
                        Fnc_SetChangeTableNo(MaskTableShiftNo, ChangeTable)

                        'P1HeadCheckData（ヘッダー）のデータを変換テーブルで書き換える
                        For LoopCountI = 0 To 523
                            P1HeadCheckData(LoopCountI + HeadDataOffset) = ChangeTable(P1HeadCheckData(LoopCountI + HeadDataOffset))
                        Next

                        SecondHexMask = P1HeadCheckData(522 + HeadDataOffset) Or (P1HeadCheckData(523 + HeadDataOffset) And &H0)
                        MaskTableShiftNoA = P1HeadCheckData(520 + HeadDataOffset) Or (P1HeadCheckData(521 + HeadDataOffset) And &H0)

                        Call Fnc_GetChangeTableNo254(CInt(SecondHexMask), MaskTable)
                        ListIndex = 0
                        For LoopCountI = 0 To 259
                            P1HeadCheckData(LoopCountI + HeadDataOffset) = P1HeadCheckData(LoopCountI + HeadDataOffset) Xor P1HeadCheckData(CstIntMdl_Key_AllMask + HeadDataOffset + MaskTable(ListIndex))
                            ListIndex += 1
                            If ListIndex >= 254 Then
                                ListIndex = 0
                            End If
                        Next LoopCountI


                        'ここで前処理完了 
                        '保存されているデータ P1HeadCheckData
                        LoopIniNo = 64
                        ' This buffer uses an &H55 and &HAA bit split: bytes 128 to 191 take their
                        ' odd-position bits from bytes 192 to 255.
                        For LoopCountI = 0 To (LoopIniNo - 1)
                            P1HeadCheckData(LoopCountI + 128 + HeadDataOffset) = (P1HeadCheckData(LoopCountI + 128 + HeadDataOffset) And &H55) Or (P1HeadCheckData(LoopCountI + 128 + LoopIniNo + HeadDataOffset) And &HAA)
                        Next LoopCountI

                        ' Bytes 0 to 63 keep their &HAA bits and take their &H55 bits from bytes
                        ' 64 to 127; these become P4CheckRegKeyData.
                        For LoopCountI = 0 To (LoopIniNo - 1)
                            P1HeadCheckData(LoopCountI + 0 + HeadDataOffset) = (P1HeadCheckData(LoopCountI + 0 + HeadDataOffset) And &HAA) Or (P1HeadCheckData(LoopCountI + 0 + LoopIniNo + HeadDataOffset) And &H55)
                        Next LoopCountI

                        '書き込みデータ 
                        ReDim P4CheckRegKeyData(LoopIniNo - 1)
                        For LoopCountI = 0 To LoopIniNo - 1
                            P4CheckRegKeyData(LoopCountI) = P1HeadCheckData(LoopCountI + 0 + HeadDataOffset)
                        Next LoopCountI

                        '書き込みシリアルナンバー
                        CheckRegKeyBinaryOffset = (P1HeadCheckData(258 + HeadDataOffset) And &HF) Or (P1HeadCheckData(259 + HeadDataOffset) And &H0)
                        Call Fnc_RetBlockMove(CstIntMdl_IniOneRegKeySize, P4CheckRegKeyData, CheckRegKeyBinaryOffset, 0)

                        WorkValueLong = (P1HeadCheckData(256 + HeadDataOffset) And &HF) Or (P1HeadCheckData(257 + HeadDataOffset) And &H0)
                        Fnc_SetChangeTableNo(WorkValueLong, ChangeTable)
                        ' Here substitution follows the block move and covers only bytes 0 to 59,
                        ' where the earlier keys substituted all 64 bytes before their move.
                        For LoopCountI = 0 To 59
                            P4CheckRegKeyData(LoopCountI) = ChangeTable(P4CheckRegKeyData(LoopCountI))
                        Next LoopCountI

                        Call Fnc_GetMaskNo(MaskTableShiftNoA, MaskNoTable)
                        ListIndex = 0
                        For LoopCountI = 0 To 59
                            P4CheckRegKeyData(LoopCountI) = P4CheckRegKeyData(LoopCountI) Xor P1HeadCheckData(128 + HeadDataOffset + MaskNoTable(ListIndex))
                            ListIndex += 1
                            If ListIndex >= 254 Then
                                ListIndex = 0
                            End If
                        Next LoopCountI

                        ' P4BinaryData is filled up to index 179 and compared up to index 171, so
                        ' CstIntMdl_CreateCheckRegKeySize must be at least 180.
                        ReDim P4BinaryData(CstIntMdl_CreateCheckRegKeySize - 1)

                        CheckRegKeyBinaryOffset = CInt(IniSize / 3 - 1)
                        CheckRegKeyBinaryOffset = 59
                        LoopCountS = 0
                        ' Interleaves the three keys in groups of three; for example
                        ' P4BinaryData(3), (4) and (5) receive P4CheckRegKeyData(1), IniKeyData(1)
                        ' and RegKeyData(1). The comparison uses bytes 0 to 171, so it includes
                        ' P4CheckRegKeyData(57) at 171 but not entries 58 and 59 or the other two
                        ' keys' entry 57.
                        For LoopCountI = 0 To 179 Step 3
                            P4BinaryData(LoopCountI + 0) = P4CheckRegKeyData(LoopCountS)
                            P4BinaryData(LoopCountI + 1) = IniKeyData(LoopCountS)
                            P4BinaryData(LoopCountI + 2) = RegKeyData(LoopCountS)
                            LoopCountS += 1
                        Next LoopCountI

                        ' Same choice of program DAT file as at the top of the function, worked
                        ' out again here.
                        If BlnMdl_SingleProgramKey Then
                            LicenseFilePath = objCyribexFileClass.GetMyFullPathAndChengeExtension("DAT")
                        Else
                            If Not String.IsNullOrEmpty(StrPub_LicenseFileName) Then
                                LicenseFilePath = objCyribexFileClass.GetMyPath & System.IO.Path.DirectorySeparatorChar & StrPub_LicenseFileName & ".DAT"
                            Else
                                LicenseFilePath = objCyribexFileClass.GetMyFullPathAndChengeExtension("DAT")
                            End If
                        End If
                        FileNo = FreeFile()
                        FileOpen(FileNo, LicenseFilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)

                        ' Reads a 4-byte Integer at position 1128 + (1 + KeyIniFileDateNo) × 4 +
                        ' 1; for KeyIniFileDateNo 0 that is position 1133 and for 2 it is 1141,
                        ' one 4-byte entry apart for each value.
                        FileGet(FileNo, CheckRegKeyBinaryOffset, 1128 + (1 + KeyIniFileDateNo) * 4 + 1)
                        ' A zero or negative position skips the block check entirely; the file,
                        ' still open, is then closed by the Finally block.
                        If 0 < CheckRegKeyBinaryOffset Then
                            Dim rangeTimeDate As Integer

                            ' &H34FE is 13566 bytes, read from the 1-based position just fetched.
                            rangeTimeDate = &H34FE
                            ReDim FileBinaryData(rangeTimeDate - 1)
                            FileGet(FileNo, FileBinaryData, CheckRegKeyBinaryOffset)

                            FileClose(FileNo)
                            FileNo = 0

                            Select Case KeyIniFileDateNo
                                Case 0 '1111 0000
                                    SecondHexMask = &HF0
                                    FirstHexMask = &HF
                                Case 1
                                    SecondHexMask = &HC3
                                    FirstHexMask = CstIntMdl_IniOneRegKeySize
                                Case 2
                                    SecondHexMask = &HAA
                                    FirstHexMask = &H55
                                Case 3
                                    SecondHexMask = &HB8
                                    FirstHexMask = &H47
                                Case 4
                                    SecondHexMask = &H99
                                    FirstHexMask = &H66
                                Case 5
                                    SecondHexMask = &H33
                                    FirstHexMask = &HCC
                                Case 6
                                    SecondHexMask = &HF
                                    FirstHexMask = &HF0
                                Case 7
                                    SecondHexMask = &H5F
                                    FirstHexMask = &HA0
                                Case 8
                                    SecondHexMask = &H5D
                                    FirstHexMask = &HA2
                                Case 9
                                    SecondHexMask = &HCD
                                    FirstHexMask = &H32
                                Case 10
                                    SecondHexMask = &H89
                                    FirstHexMask = &H76
                                Case 11
                                    SecondHexMask = &H9
                                    FirstHexMask = &HF6
                                Case 12
                                    SecondHexMask = &H4D
                                    FirstHexMask = &HB2
                                Case 13
                                    SecondHexMask = &HC5
                                    FirstHexMask = &H3A
                                Case 14
                                    SecondHexMask = &H81
                                    FirstHexMask = &H7E
                                Case 15
                                    SecondHexMask = &H91
                                    FirstHexMask = &H6E
                                Case 16
                                    SecondHexMask = &H95
                                    FirstHexMask = &H6A
                                Case 17
                                    SecondHexMask = CstIntMdl_CreateCheckRegKeySize
                                    FirstHexMask = &H4B
                                Case 18
                                    SecondHexMask = &HBC
                                    FirstHexMask = &H43
                                Case 19
                                    SecondHexMask = &HEC
                                    FirstHexMask = &H13
                                Case 20
                                    SecondHexMask = &HBA
                                    FirstHexMask = &H45
                                Case 21
                                    SecondHexMask = &HBE
                                    FirstHexMask = &H41
                                Case 22
                                    SecondHexMask = &HF6
                                    FirstHexMask = &H9
                                Case 23
                                    SecondHexMask = &HB6
                                    FirstHexMask = &H49
                                Case 24
                                    SecondHexMask = &H96
                                    FirstHexMask = &H69
                            End Select

                            Select Case KeyIniFileDateNo
                                Case 0, 8, 16, 24
                                    AlphabetOffset = 5

                                    MaskTableShiftNo = P4BinaryData(0) Mod 10


                                    Select Case MaskTableShiftNo
                                        Case 1
                                            WorkString = "AH.AG.W.AR.AA.V.AD.L.O.Z.AZ.Y.AB.Q.AU.S.AX.AT.R.AS.AP.J.AW.F.AJ.AL.G.T.AO.AI.AM.X.AE.H.AK.E.M.AV.AC.AN.AY.U.I.N.K.P.AF.AQ.AL.X.L.AR.AO.E.R.AW.T.AB.M.AY.P.AT.Y.AF"
                                        Case 2
                                            WorkString = "AA.M.AZ.AD.X.Z.AB.AC.AK.E.AV.F.Q.I.AP.L.S.AH.AM.P.AQ.N.AJ.AG.T.AI.O.AF.AL.R.H.AW.AX.W.G.V.AO.AE.AN.AU.AY.U.AS.AR.Y.J.AT.K.AX.AR.P.AJ.X.W.U.S.AF.AV.AC.AL.AS.AO.Q.AH"
                                        Case 3
                                            WorkString = "K.AW.AV.R.AN.AA.Z.AE.F.L.H.AU.AC.AX.AQ.AS.AJ.T.AT.AL.AK.O.Y.AP.G.W.AI.P.AF.AY.AM.AB.S.M.AD.J.U.X.AG.AZ.E.I.AO.V.Q.AH.AR.N.AV.I.W.AH.Q.K.AD.AU.F.AG.AA.R.AB.AO.AM.L"
                                        Case 4
                                            WorkString = "AZ.T.AT.U.W.K.Y.M.E.AF.AE.AB.AG.X.AC.N.V.S.AD.O.AP.G.AO.AI.AV.F.I.AK.P.H.AY.AS.AA.AJ.AX.AQ.L.AN.Q.Z.AL.AU.J.R.AH.AM.AW.AR.X.AY.P.AO.AK.M.AV.Q.AX.V.AC.AE.AD.E.W.AT"
                                        Case 5
                                            WorkString = "AY.R.L.J.V.AM.AH.AG.F.H.AA.AS.AC.X.Y.AV.S.AD.AK.AR.T.I.AP.W.AX.Q.AF.K.O.AU.M.Z.AE.E.AW.U.G.AQ.AJ.AI.AZ.AN.P.AB.AO.N.AT.AL.AL.Y.R.X.AR.V.AM.AC.F.AO.AH.U.AW.AS.O.S"
                                        Case 6
                                            WorkString = "AR.AJ.Q.AW.AB.AV.I.R.AI.F.AG.AM.AF.AU.M.AA.P.AD.Z.AY.AQ.AH.AX.K.AE.W.T.H.L.AP.S.AL.AC.AN.U.AS.Y.V.AK.G.X.AT.AZ.J.AO.N.O.E.AP.AM.F.Y.R.AK.AV.AJ.AN.S.AE.AT.AR.AO.O.AW"
                                        Case 7
                                            WorkString = "Z.Q.N.AX.S.F.U.AP.R.AT.K.H.AN.AK.M.AQ.G.AD.O.W.AV.V.AW.J.AG.AZ.I.AC.AY.AS.Y.T.AU.X.AM.AE.AI.AL.AB.L.AO.E.AH.AA.AR.AJ.AF.P.AN.M.U.AD.AA.AH.AT.E.P.H.AF.AW.AS.AO.X.V"
                                        Case 8
                                            WorkString = "AP.V.O.AV.AH.AN.S.AD.AX.AS.AW.AC.T.AE.AY.P.R.Y.AT.AI.H.L.AF.AR.N.I.F.AL.X.G.AU.AB.AK.K.U.AG.AM.AQ.Q.J.AA.E.AZ.AO.AJ.M.Z.W.N.M.AM.Z.E.AD.R.AI.AG.Y.G.L.AB.O.K.AH"
                                        Case 9
                                            WorkString = "AZ.K.S.V.Z.Y.AJ.AX.AG.U.AQ.E.T.L.AB.AT.AO.Q.O.AS.AL.AU.AN.N.AR.AH.AI.J.AY.AE.I.F.AF.AM.AC.X.AV.AD.H.AA.P.G.AK.M.R.AW.AP.W.R.AU.O.AM.AB.AN.AV.AI.AX.AY.T.AA.Y.AO.AE.P"
                                        Case Else
                                            WorkString = "AG.F.AX.R.E.AY.AV.Y.AD.AN.O.AB.K.X.AC.U.S.AS.AO.J.AK.AW.Z.V.M.AE.P.AH.AU.AJ.AT.L.Q.H.AP.AZ.W.AI.AM.I.T.AL.AA.N.G.AQ.AF.AR.AX.AL.AO.P.AK.AI.AU.AR.W.Y.T.AQ.R.AJ.AN.AG"
                                    End Select
                                Case 1, 9, 17
                                    AlphabetOffset = 7

                                    MaskTableShiftNo = P4BinaryData(0) Mod 10


                                    Select Case MaskTableShiftNo
                                        Case 1
                                            WorkString = "Y.AF.BA.V.AS.J.AC.W.AP.AV.X.AN.O.AD.AI.AG.AX.AW.S.L.T.AH.AO.N.AY.AJ.K.AE.G.AM.AQ.M.BB.U.I.AR.AK.H.AL.AT.R.Z.Q.AB.AZ.AU.AA.P.N.H.AI.AF.M.AR.Y.AA.AD.AT.V.AP.AB.X.AH.AW"
                                        Case 2
                                            WorkString = "AR.Y.AT.AG.BA.AV.M.AY.J.S.AW.AL.AK.I.AA.AO.V.G.AU.T.AX.Q.AB.U.K.W.AI.P.BB.AS.AZ.AQ.AF.AE.AH.X.AP.Z.R.AC.AM.AD.AN.H.L.O.N.AJ.Q.AT.AG.AK.AS.AY.BA.R.J.Y.AD.U.AI.V.W.AM"
                                        Case 3
                                            WorkString = "G.K.Y.I.AP.AT.M.V.AD.AG.AI.AM.J.H.AW.BA.X.W.S.AY.L.T.N.AE.AV.AK.AR.O.AC.AA.Z.AS.P.AN.AF.BB.AO.AB.AJ.AZ.AL.R.Q.AQ.U.AX.AH.AU.Y.AR.G.V.AV.AA.P.AP.AW.AQ.J.AO.AG.Q.X.AK"
                                        Case 4
                                            WorkString = "AI.G.AM.Z.AS.AJ.T.AE.AH.AZ.AQ.AB.S.AP.L.P.AW.AT.AK.I.V.AN.AY.AG.O.X.H.AR.W.BB.AD.AC.AL.K.AU.BA.AX.AV.R.AO.U.Q.AF.AA.J.Y.N.M.AO.AM.AT.AX.BA.AA.L.S.AK.AP.AF.AY.AQ.AL.AZ.V"
                                        Case 5
                                            WorkString = "L.Z.T.AE.AD.AT.X.V.S.AB.Y.H.AM.AJ.AZ.AS.AR.W.AH.O.AG.U.BA.AC.R.AQ.AP.K.AK.AO.AF.AN.I.N.Q.AI.AY.AV.AL.BB.AU.P.AA.M.AX.AW.J.G.AR.AT.Q.AY.AO.AG.AI.AE.AX.AP.I.H.AB.AD.X.AK"
                                        Case 6
                                            WorkString = "AF.L.I.AZ.W.AO.U.AD.AT.AG.Z.AV.AQ.AN.BB.AK.AS.AY.S.AM.V.AH.AR.P.Q.Y.AX.K.BA.R.AW.N.H.X.AI.AP.J.AE.O.AB.AA.G.T.M.AL.AU.AC.AJ.P.M.O.AH.J.S.AN.AE.H.W.AO.AR.V.AP.AL.AG"
                                        Case 7
                                            WorkString = "AV.H.AL.G.AG.I.K.U.AX.AB.AU.AM.W.AD.BA.S.O.X.AI.AF.Z.AC.AO.AT.AR.AP.R.AN.AJ.Y.Q.AK.AY.V.T.N.AA.AQ.P.AH.BB.L.AS.AW.AZ.M.AE.J.AX.AS.AB.AH.U.V.X.P.AI.AO.Y.AW.AA.AV.AN.AK"
                                        Case 8
                                            WorkString = "AN.J.H.Z.L.W.AC.AZ.AL.N.AB.AU.U.AM.AH.I.AP.P.K.AV.AR.M.Y.Q.AK.AY.AF.S.AE.AA.X.BA.R.O.AX.AG.AQ.AT.G.AJ.AO.AS.AI.AD.V.AW.T.BB.N.K.AT.AA.AW.L.AR.AB.U.S.R.AQ.AY.AH.AU.T"
                                        Case 9
                                            WorkString = "BA.AB.R.AG.AX.AS.I.Q.AC.V.AI.P.M.G.Y.Z.N.AN.AZ.AF.O.AP.X.AR.AK.BB.AH.AE.AW.AU.AV.AO.AL.AD.H.T.W.AQ.U.L.AY.AT.K.J.AA.S.AM.AJ.AE.I.AJ.Y.AU.AA.AM.H.AK.AW.AN.R.AP.AG.AC.AY"
                                        Case Else
                                            WorkString = "AZ.AY.J.BB.AO.G.U.H.P.AX.AC.AD.Q.AM.AU.AI.AN.X.T.R.BA.AK.AT.AL.W.AF.AH.S.AV.AB.Z.K.N.AG.AS.AP.AJ.Y.O.V.AW.L.I.M.AE.AA.AR.AQ.U.AN.AQ.AD.AP.G.AZ.AS.Q.AT.AH.AR.AL.AW.AB.R"
                                    End Select
                                Case 2, 10, 18
                                    AlphabetOffset = 11

                                    MaskTableShiftNo = P4BinaryData(0) Mod 10

                                    Select Case MaskTableShiftNo
                                        Case 1
                                            WorkString = "AS.AB.AG.AW.U.AR.AQ.T.AI.AV.M.K.V.Q.BF.AM.BB.N.AO.P.AA.AD.Y.AX.AL.AT.AF.Z.O.R.BD.BA.AZ.AK.AJ.AC.X.AH.S.AU.BE.AN.L.AE.AY.W.BC.AP.AG.AU.AV.V.AM.AA.AX.AP.K.AB.Z.AQ.AZ.AJ.AK.AI"
                                        Case 2
                                            WorkString = "Y.AJ.V.AA.R.BA.BB.X.AB.AI.AW.BC.AN.BE.O.AM.L.AX.AV.P.AY.AT.BD.AU.AK.N.AD.AZ.AG.AC.T.AH.AO.AE.Z.AL.K.AQ.W.BF.AF.AP.S.AR.AS.M.Q.U.AK.BB.R.AG.AN.V.AW.AU.O.K.AC.AS.AF.AE.BD.BC"
                                        Case 3
                                            WorkString = "AD.Q.K.AV.AR.BC.V.AL.BB.T.AM.AT.AN.X.Y.U.BD.AK.Z.BF.AH.AI.AQ.AS.AX.BA.AP.M.AE.AZ.AG.AA.N.AY.R.P.S.W.L.AC.O.AO.AU.AF.AW.AJ.BE.AB.O.AI.BC.Y.W.AF.U.AL.AC.AJ.AZ.T.BD.Q.AD.AX"
                                        Case 4
                                            WorkString = "AI.AN.Q.AW.S.AP.AJ.BF.N.BD.T.U.AU.AB.O.AA.AY.K.AG.AC.BA.BB.R.AM.AK.AR.AV.AL.Y.Z.V.AH.AS.L.AE.BC.AZ.AQ.AT.AX.BE.AF.X.M.AO.W.AD.P.AV.AR.S.AS.L.AG.AO.AD.U.AK.W.AZ.AB.AW.BB.AL"
                                        Case 5
                                            WorkString = "BA.AD.AI.AJ.AP.AO.AU.U.AT.S.L.AG.AR.BE.N.AV.Q.M.V.X.AM.W.O.AB.P.AL.BC.AY.AZ.AQ.BF.AN.Z.Y.BB.AX.K.AF.AK.AC.T.AW.AE.AH.R.AA.AS.BD.AX.AR.X.P.AF.AT.AW.AV.AI.BC.AB.BB.Z.W.AN.K"
                                        Case 6
                                            WorkString = "AF.M.BA.BB.N.AO.L.AD.AP.U.AA.AL.AK.S.AZ.K.BD.BE.AB.W.AR.AI.T.BF.V.AJ.Y.AH.X.O.P.AG.AN.R.Q.AS.AC.AX.BC.AW.AE.AM.Z.AU.AV.AY.AT.AQ.BD.O.K.AB.Q.AR.BB.L.AM.AX.U.BA.AY.AO.Y.AQ"
                                        Case 7
                                            WorkString = "AE.R.AR.AT.AC.K.AV.BC.Z.AF.AG.U.AL.AA.S.O.BB.AM.AS.BF.AB.X.AJ.M.Q.L.T.BA.AD.AZ.AP.BE.BD.Y.AK.V.P.W.AO.AH.N.AI.AX.AU.AY.AN.AW.AQ.AB.AV.S.V.BC.AK.BD.AZ.AT.T.Y.AJ.W.U.AP.AE"
                                        Case 8
                                            WorkString = "AS.AI.AM.AX.AE.AA.BB.BF.V.AT.S.AB.AV.AZ.AN.T.AO.O.W.BE.AR.AJ.X.K.AG.AP.AF.AQ.BD.R.Q.AU.BC.AD.AL.Z.N.P.BA.AC.Y.AK.AY.AW.M.U.L.AH.BB.AN.K.AY.BE.AK.O.W.R.AE.Y.BA.AD.AT.AV.AC"
                                        Case 9
                                            WorkString = "AY.AM.P.O.AW.K.AK.AG.Z.BB.AV.Y.X.AO.AU.AT.BA.BC.AE.BF.AJ.AX.W.AZ.BE.AC.Q.AS.L.AI.R.AH.M.N.T.AF.AR.AN.AP.AB.AA.AD.U.V.AQ.S.AL.BD.AW.BC.BD.AH.Z.M.BB.AG.T.AC.AZ.X.Q.AP.AT.AB"
                                        Case Else
                                            WorkString = "Z.M.AP.AF.AY.AC.T.AH.V.AG.AW.N.AV.AX.AN.Y.BB.AR.AI.AS.AM.BC.P.AT.AD.S.AO.AA.AQ.BA.W.Q.AJ.AK.K.BE.BD.AL.O.L.U.R.X.AB.AE.BF.AU.AZ.AL.AX.AK.O.BB.AZ.AH.AB.Y.W.BD.AI.BA.BC.AC.K"
                                    End Select
                                Case 3, 11, 19
                                    AlphabetOffset = 20

                                    MaskTableShiftNo = P4BinaryData(0) Mod 10

                                    Select Case MaskTableShiftNo
                                        Case 1
                                            WorkString = "BJ.BG.BB.BM.T.W.X.BI.BH.BD.BA.AJ.BK.AL.AH.AN.AV.AZ.AC.AS.BL.AT.Y.AK.AR.AF.AB.AQ.BN.AO.AD.AG.BC.U.AX.AM.AI.BE.Z.AP.AW.V.AE.AU.AA.BF.AY.BO.AI.AG.AB.BE.BB.AT.AL.AF.AU.AY.AE.BD.AV.BL.BI.AJ"
                                        Case 2
                                            WorkString = "U.AM.AQ.AI.AF.BC.AC.BO.AT.AO.Z.AA.AW.T.BJ.AG.BL.BB.BN.AZ.BI.BD.X.W.V.AU.AX.AJ.AS.BK.AR.BA.BG.BH.AV.AB.AY.AK.AH.AP.Y.AE.BM.AL.BF.BE.AD.AN.Y.AZ.AH.BJ.AS.AJ.AY.BA.AR.BD.BH.BK.AK.AV.AL.AI"
                                        Case 3
                                            WorkString = "AU.U.AR.BG.AY.AG.AV.AF.BC.BD.BM.Z.AO.AD.AM.BL.V.BE.AA.AH.BF.AE.AZ.AK.AT.AX.AB.AQ.X.AP.AW.AN.Y.AS.BK.BN.BO.BH.AC.BA.AJ.T.AI.BI.BB.AL.W.BJ.BE.AY.AE.AS.AN.AW.AL.AO.Z.AZ.AD.AP.AT.BB.AM.BK"
                                        Case 4
                                            WorkString = "AT.AL.BN.AM.AE.AV.AU.BG.Y.BH.AD.BO.BK.AR.AH.AK.AB.BB.BL.AC.BM.T.AZ.AS.Z.AP.W.AF.BF.BE.AA.U.BA.AW.AQ.AX.BD.AN.BC.AJ.X.AI.BJ.AY.V.AG.AO.BI.AZ.AS.AA.AJ.BM.BC.BD.X.AU.AR.BH.AY.BJ.AG.BF.AM"
                                        Case 5
                                            WorkString = "BO.W.BJ.AA.AO.BK.AI.BM.BC.BE.AK.Y.AQ.AR.AP.AW.AM.BI.AE.AS.BH.AF.AU.BL.AN.BA.AV.BF.AC.AT.AG.Z.BN.AZ.BD.T.AB.U.AY.AD.AH.AL.AX.BB.X.AJ.BG.V.AR.AQ.BG.BI.BE.AI.AU.AY.BK.AO.BJ.AX.AG.AS.BB.AB"
                                        Case 6
                                            WorkString = "BL.BH.AI.Y.AO.AL.BF.V.BJ.BK.AT.AH.BM.AQ.AK.AB.AA.T.AP.AC.AM.AN.AS.X.BC.U.AW.AU.AV.AX.BB.AJ.BN.BG.AF.BO.BA.W.AG.AR.BI.AE.AZ.BD.Z.AD.BE.AY.V.AZ.BH.BJ.Y.AW.BN.AK.AX.AU.BG.U.AF.W.AJ.BE"
                                        Case 7
                                            WorkString = "AM.AT.BA.BL.BM.BJ.BN.AE.AD.Y.BO.BH.BE.BB.BC.U.AJ.AV.AL.AZ.AQ.W.AN.AS.AR.BG.AO.AB.AA.AH.AP.AW.BF.BI.V.AX.BK.Z.AG.AY.AC.AF.X.T.BD.AU.AK.AI.AG.AR.BF.BL.AX.AY.BH.AJ.BJ.BI.AO.AM.AW.BE.AK.BA"
                                        Case 8
                                            WorkString = "AD.BI.AC.AS.V.AA.BH.BD.BN.BO.BF.AF.BL.AQ.BC.AI.AL.W.BA.AY.U.AW.AM.AK.Z.AR.Y.AP.AJ.AV.BG.BB.T.BJ.AH.AN.BK.AG.AT.AO.AU.AX.AB.X.AE.AZ.BM.BE.BC.BL.BJ.AX.BM.AY.AE.BB.AH.AJ.AA.AM.AL.BA.BF.AW"
                                        Case 9
                                            WorkString = "AF.BN.T.W.BM.BE.AE.AQ.AH.AA.AV.BH.AX.AJ.AW.BO.AB.BF.AT.X.AI.AN.BL.AC.BB.BC.AZ.V.AD.AG.AP.AK.Z.BD.BA.AU.BK.AL.AO.Y.AY.BG.AS.AM.BJ.AR.BI.U.V.AU.AI.BL.BE.AT.BK.BF.AH.BC.AO.AD.BM.BJ.AS.AK"
                                        Case Else
                                            WorkString = "AS.AZ.Z.AP.X.AO.AD.V.BO.AN.AM.AC.Y.AR.BC.BJ.AY.BA.BI.BM.AE.AJ.AB.BB.BN.AG.AA.BK.W.U.AX.AQ.BH.AI.T.AH.AT.AF.BF.AV.AU.BD.BE.BG.AL.AK.AW.BL.AQ.AN.Y.AR.AS.BF.AM.Z.BK.AO.AA.AZ.AL.BG.AD.AY"
                                    End Select
                                Case 4, 12, 20
                                    AlphabetOffset = 24

                                    MaskTableShiftNo = P4BinaryData(0) Mod 10

                                    Select Case MaskTableShiftNo
                                        Case 1
                                            WorkString = "BS.AH.BO.BH.AT.AQ.AU.AM.AA.AE.BG.AS.AG.AF.BB.BR.AI.BP.BL.BK.BD.AY.X.BC.BF.AJ.Y.BN.BQ.AD.AZ.AV.AO.BE.BI.AK.AN.AX.AP.BA.AB.BM.AW.AR.AL.AC.Z.BJ.BO.AZ.AN.AW.AH.BC.AL.BK.BB.BR.AT.AU.BI.BD.BP.AR"
                                        Case 2
                                            WorkString = "BN.AO.BR.AI.Z.AG.BD.BB.AB.AA.AK.BJ.AQ.BQ.AU.AC.AS.AX.BM.AL.AZ.BI.X.AH.AN.BK.BP.BF.AE.AV.Y.BE.AP.AT.AR.BG.BL.BH.AJ.AF.AW.AY.AM.AD.BA.BO.BS.BC.AA.AL.AH.BG.BK.AD.AV.BE.BA.AW.AQ.AS.BD.AI.AZ.AU"
                                        Case 3
                                            WorkString = "AQ.BB.BI.AF.BG.BC.BH.AU.BJ.AJ.AD.BR.AX.BS.AK.AS.AL.BN.AO.AP.BO.AC.AN.AA.BL.BM.AE.AG.AY.AW.BQ.AH.BA.BD.BP.BK.Z.AV.BE.AM.BF.AB.AT.X.Y.AZ.AR.AI.BO.AY.AK.AB.AN.AZ.BG.AO.AX.BJ.AV.BM.BR.BQ.AL.BP"
                                        Case 4
                                            WorkString = "AQ.AM.AW.AN.BH.AJ.AD.BA.AE.AT.AZ.AG.AK.BJ.BL.X.BQ.AO.BR.AC.BF.AR.AB.BB.AX.AP.BS.AL.AS.AU.AI.BM.BG.AY.BK.AA.BI.Z.BP.BE.BC.Y.BD.AV.AF.AH.BN.BO.BL.AC.BR.AP.AQ.Y.AK.AO.AT.BD.AV.BA.AY.AH.AJ.BE"
                                        Case 5
                                            WorkString = "AL.AX.BR.BL.BJ.AC.AS.BH.BM.BC.AR.AD.AM.AY.AI.BI.BO.AQ.BE.BA.AP.BF.BG.AE.AA.BN.AW.BD.AF.Z.BP.Y.AH.AZ.AV.AG.BS.X.AN.BB.AU.AJ.AO.AB.AT.AK.BQ.BK.AD.AG.BP.AU.AN.AY.BO.AO.BD.BQ.BL.AX.AI.AW.AK.AQ"
                                        Case 6
                                            WorkString = "AA.BH.AN.AR.BO.AC.AB.BD.AE.AM.AD.AY.Y.AP.AL.Z.AZ.BJ.BN.AW.AX.BI.BB.AV.AF.AI.AS.AG.AU.BC.BL.BG.AH.BF.BM.BS.BR.X.BP.AT.AJ.BQ.BK.BA.AQ.AK.AO.BE.AG.AA.Z.BH.AN.AM.BP.BC.AH.AZ.BQ.AE.AR.AJ.BL.AQ"
                                        Case 7
                                            WorkString = "AF.AZ.AE.BF.AL.BC.AO.AA.BA.AM.BK.BJ.BQ.AB.AK.AW.AY.AP.BL.BO.AJ.AC.AQ.AU.Y.AD.AG.BM.BI.AN.BP.Z.BN.BB.BG.AI.AR.BD.BS.AH.AX.X.AS.BR.BE.BH.AV.AT.BC.BN.BD.AA.AJ.AC.AV.BP.AQ.BE.BO.AR.AS.BM.BL.AW"
                                        Case 8
                                            WorkString = "BS.Z.Y.AC.BB.AL.BC.AP.AU.X.BA.AN.BF.AZ.BL.BP.AB.BD.AK.AR.AT.AF.BN.BM.BH.BE.BK.AW.BQ.BR.AO.AJ.AS.AA.BJ.AY.AH.AV.AE.AG.BG.AD.AX.BO.BI.AQ.AI.AM.AU.BM.X.BF.AQ.AJ.AZ.BK.AX.AY.BL.AS.AP.BB.AL.AC"
                                        Case 9
                                            WorkString = "AG.AE.AZ.BA.AO.BE.BL.AH.AF.BO.BM.Z.AJ.X.AP.BD.AY.BG.AS.AR.AB.AV.BJ.AK.AD.BB.BF.AI.AU.BS.BP.AW.Y.BC.AA.BN.BK.AC.BH.AQ.AT.BI.BQ.AX.AN.AM.BR.AL.BK.AE.AH.BF.AA.BE.AM.AO.AW.BO.BL.AF.AU.AY.AP.Y"
                                        Case Else
                                            WorkString = "AF.BA.AR.Z.BN.AL.AB.AP.BD.AY.X.AW.AZ.AO.BO.BH.AT.BM.AU.AI.BL.AQ.AS.AC.AX.AV.BR.AA.Y.BI.BC.AG.AM.AD.BP.AN.AH.BK.AE.BJ.BB.BS.BQ.AJ.BE.BF.BG.AK.BJ.AM.AX.BQ.AH.BR.AK.BP.BL.BK.BE.BB.AN.AL.AI.BN"
                                    End Select
                                Case 5, 13, 21
                                    AlphabetOffset = 30

                                    MaskTableShiftNo = P4BinaryData(0) Mod 10

                                    Select Case MaskTableShiftNo
                                        Case 1
                                            WorkString = "AV.AG.AJ.AM.AF.BU.AT.BJ.AU.BV.AX.BS.AO.BH.AW.AL.AI.AZ.BT.BX.BD.AS.BQ.BM.AR.BA.BL.BI.BW.BF.BY.BR.AP.BE.AE.AQ.BG.AN.AD.BK.BO.AH.AK.BC.BB.BP.AY.BN.BE.BT.AJ.AX.BB.BQ.BD.BM.BF.BR.BU.AS.BX.AU.AR.BH"
                                        Case 2
                                            WorkString = "BT.BP.BX.BH.BN.BS.AP.BD.BA.AJ.BC.BV.AG.BY.BG.BF.AE.AT.AU.AN.BL.AZ.AY.AK.AH.AS.BB.BR.AV.BE.AX.BW.AQ.BM.AW.BO.AF.AM.AI.AD.AO.BQ.BK.BJ.AL.AR.BU.BI.AY.BV.BQ.AN.BN.AX.AI.BX.BP.AZ.BK.AK.AP.BH.AO.BG"
                                        Case 3
                                            WorkString = "AH.BJ.AT.BD.BS.AJ.AP.AG.BI.AS.AR.AK.BL.BH.AV.AM.AI.AO.BN.AD.BW.AL.BA.BE.AU.AQ.BG.AX.BB.BP.AZ.AN.BQ.BV.BM.BF.AE.BC.BR.BX.BU.AY.BO.BK.BT.AW.AF.BY.BJ.AL.AS.BV.AG.BB.BO.AV.BI.BF.AT.BS.BL.BP.BN.BQ"
                                        Case 4
                                            WorkString = "BB.AX.BE.AN.BM.AO.BL.AH.AF.AZ.BD.AK.BY.AE.AG.BI.BX.BV.BH.BS.BC.BA.BG.BP.AL.AM.BW.AY.AW.AP.BK.AJ.BQ.BT.AR.BO.AI.BF.AQ.AS.AT.BU.AV.BR.BN.AD.BJ.AU.BH.BM.AE.BF.AJ.BB.AS.AP.BR.BC.BJ.AQ.BQ.BG.BD.AT"
                                        Case 5
                                            WorkString = "AR.AZ.BX.AD.AV.BD.BR.BL.BA.AG.BO.AI.AQ.AU.AW.BM.BN.BV.BF.BB.BU.AK.BY.BJ.BS.AX.BC.BE.BI.AS.BK.AE.AF.AP.BH.AY.BW.AT.BP.AL.AJ.BT.AM.AH.BG.AO.BQ.AN.AD.BI.BQ.AH.AZ.BF.AQ.AN.BX.BJ.BA.AY.BD.BO.BR.BK"
                                        Case 6
                                            WorkString = "AQ.BM.BV.BW.AD.AF.BT.AT.AL.BL.AP.BO.BX.AH.BB.AN.BS.BN.BQ.AI.AZ.AV.AS.AR.BF.BA.AW.BR.BK.AO.AE.BU.AU.BP.BJ.AG.BG.AX.BY.BE.BI.AK.AM.BC.AY.BH.AJ.BD.AU.BQ.BC.AE.AH.AW.BW.BV.BA.BP.BJ.BO.AT.BT.BS.BE"
                                        Case 7
                                            WorkString = "AM.BL.BE.BK.BD.BR.AS.AP.AJ.BH.AU.AH.AX.BU.BS.BQ.BM.AI.BB.AG.AT.BW.BY.BG.AQ.AR.AW.BN.BX.AF.BF.AZ.BP.BO.BC.BI.AL.AV.AO.BV.AE.AY.BJ.AD.BT.AN.BA.AK.BX.AX.BW.BV.BI.AM.AU.BM.BH.BB.BP.AQ.AP.BE.BF.BC"
                                        Case 8
                                            WorkString = "AP.BH.AK.AU.BL.BR.AV.AL.BD.BV.BP.AS.AI.BU.BO.BW.AR.AJ.BI.BS.AO.AZ.AT.AG.AH.AW.BB.BJ.BA.BF.BG.BY.BC.AN.BX.BN.AE.AM.BM.BE.BQ.AD.BK.BT.AQ.AY.AX.AF.AR.BE.BK.AT.AI.AP.BM.AN.AY.BI.BH.BF.BN.BJ.BO.BQ"
                                        Case 9
                                            WorkString = "BT.BD.BV.BB.AN.BJ.BY.AY.AK.BK.AO.BI.AD.AG.BE.BX.AH.AF.AJ.AI.BP.AX.AQ.AP.AU.AR.BM.BO.AV.BA.BR.BN.BC.BQ.AL.AM.BU.BG.AT.AE.AS.AZ.BS.BH.BF.BW.AW.BL.AJ.BL.BM.BB.AK.AS.BE.BP.BN.AN.BT.BK.BW.BF.AE.BU"
                                        Case Else
                                            WorkString = "BF.BG.BI.BA.AX.AP.AQ.AZ.BM.BS.BB.BK.BD.AM.AW.BX.AY.AF.AD.AG.AV.BU.AO.AL.BE.BY.AT.BO.AE.BP.AS.AR.AI.BN.AK.BQ.BJ.BR.AN.BL.BW.AH.AJ.BH.BC.BT.AU.BV.AP.BG.BW.BC.AL.BF.AD.BX.AH.BN.BL.BJ.AX.AQ.BA.AZ"
                                    End Select
                                Case 6, 14, 22
                                    AlphabetOffset = 8

                                    MaskTableShiftNo = P4BinaryData(0) Mod 10

                                    Select Case MaskTableShiftNo
                                        Case 1
                                            WorkString = "Q.V.Y.U.AQ.AT.AW.N.AO.AX.AI.R.AG.AY.L.O.AD.H.BA.AV.J.I.AZ.AN.S.AH.M.AA.X.AF.AP.AJ.AC.AS.K.AR.AK.Z.AM.AE.BC.AU.W.BB.AB.P.T.AL.Z.U.AP.M.Q.AY.AR.Y.AN.X.AX.AL.AG.V.T.AH"
                                        Case 2
                                            WorkString = "O.AD.AY.AO.AM.BA.I.N.AV.AQ.U.AS.AC.AH.AJ.AK.AW.X.AA.AT.AU.AX.AP.AL.Z.AI.L.AE.BC.AF.K.V.Q.BB.AG.J.R.P.H.Y.M.AZ.T.W.AB.AR.S.AN.AW.M.J.V.AL.AP.AR.AK.X.AV.K.Y.AB.AA.S.BA"
                                        Case 3
                                            WorkString = "BB.AE.AG.X.AX.K.T.W.AL.BA.M.L.AT.AB.AM.S.N.AV.AY.R.J.AK.AC.AD.AA.O.AJ.AQ.I.AR.Z.AZ.AH.U.AI.P.AO.AS.Y.AP.H.AU.Q.AW.AN.BC.V.AF.AX.AE.M.T.S.AM.AF.W.BA.N.AT.AV.Z.AC.R.AQ"
                                        Case 4
                                            WorkString = "AT.AO.I.BA.P.AA.AR.W.AF.AD.R.H.S.U.Q.AM.AS.X.T.AH.AG.BB.M.AJ.AY.Z.AL.AV.AP.Y.BC.AU.AI.K.AN.AW.AK.L.AQ.N.AZ.O.AC.AB.AX.J.AE.V.N.AH.AI.K.AG.V.AN.AU.U.R.AS.AT.S.AV.X.BA"
                                        Case 5
                                            WorkString = "AS.AZ.AU.W.N.AP.AJ.AF.AC.P.AH.J.Q.V.BB.Y.T.AX.X.AT.AI.M.AE.AL.H.BC.L.AV.AW.AN.BA.AG.AA.AD.AY.K.R.I.AK.AR.Z.AB.AM.O.S.U.AO.AQ.Z.AT.AQ.I.AW.AD.AP.AJ.H.AU.AN.AR.AE.AM.X.S"
                                        Case 6
                                            WorkString = "K.AT.AU.AM.BC.W.L.I.AE.O.N.V.AO.AK.AF.AA.AZ.T.U.AW.AD.R.AC.S.BB.Z.BA.AH.AP.J.AB.AX.M.X.Y.Q.AJ.AI.AV.AY.AN.P.AL.AQ.AG.AS.H.AR.AP.S.BB.AU.V.AE.AA.Z.AQ.U.AX.H.AJ.AF.Y.BA"
                                        Case 7
                                            WorkString = "AA.AQ.AR.AG.AB.J.I.AV.Q.BB.BA.AJ.X.AZ.O.AI.AF.Y.U.AE.N.Z.AU.R.P.AT.V.AN.AW.T.S.AM.AD.AO.BC.L.AX.H.AY.K.AP.AS.AK.AH.W.AL.AC.M.AT.AC.BB.AP.AB.S.W.AZ.K.AM.O.AL.AK.Y.R.V"
                                        Case 8
                                            WorkString = "U.AS.AR.AG.R.AZ.AP.AU.AO.BB.AY.AH.AC.AN.Z.M.L.S.AV.O.AW.AL.AD.AF.BA.V.AA.J.AB.Y.AE.T.AM.BC.AT.N.W.AX.P.AI.K.H.AK.X.AJ.I.Q.AQ.I.T.M.Z.AV.AG.AB.Q.AK.AX.AZ.N.AW.AP.BA.AC"
                                        Case 9
                                            WorkString = "AY.AI.AP.AV.W.Y.S.O.AE.H.AC.K.R.BC.M.AF.N.BB.AA.AU.U.AO.AZ.J.AW.X.AR.AK.BA.Z.AM.AX.T.AL.AQ.AG.AJ.V.P.Q.AT.AH.AS.L.AN.I.AD.AB.T.U.V.AB.P.AE.AH.AS.BB.AD.Z.AY.S.AC.AP.AJ"
                                        Case Else
                                            WorkString = "AF.AE.AZ.R.AX.AV.L.AK.X.J.V.I.BA.AN.AY.AP.AW.AS.Y.AR.AQ.AL.Q.AJ.H.AB.AG.AO.BC.AA.M.S.AH.AC.T.AM.U.W.AT.O.N.AI.BB.AU.Z.P.AD.K.AO.AW.J.BB.AG.AR.AI.X.AK.AA.AX.AH.P.AB.AJ.AV"
                                    End Select
                                Case 7, 15, 23
                                    AlphabetOffset = 25

                                    MaskTableShiftNo = P4BinaryData(0) Mod 10

                                    Select Case MaskTableShiftNo
                                        Case 1
                                            WorkString = "BC.AJ.BE.BH.AV.AB.AC.BF.AY.AQ.Z.AX.BK.AS.AH.AP.AL.BP.BM.BQ.AZ.AE.BB.BR.AU.AT.AO.AA.AG.AR.BD.BL.BA.AM.AI.BT.BS.AF.BI.AD.AW.BJ.BO.BG.AK.Y.BN.AN.BG.AQ.AY.AO.BP.BA.BN.BM.AT.AI.BD.BF.AJ.AP.BJ.BQ"
                                        Case 2
                                            WorkString = "AO.AT.BQ.AM.AB.AR.AS.BK.BI.BE.BA.AQ.AK.AL.AZ.AA.Y.BB.Z.AX.AH.AI.AY.BN.BP.AN.BC.AF.AJ.AE.BJ.AP.BR.AG.BD.BO.AU.BF.BT.AV.AW.BS.BH.BL.BG.AD.AC.BM.AZ.AA.BF.AC.AY.AG.AS.BL.BE.AX.AW.BR.AR.BP.AI.BC"
                                        Case 3
                                            WorkString = "AQ.BO.AJ.AX.BT.BQ.BE.BN.AK.Y.AH.BA.AF.Z.AC.AE.BB.BI.BS.BF.AI.BH.AU.AY.AM.BL.AS.AP.BC.AW.AD.AT.AO.AA.BD.AB.BP.AZ.BM.AR.AV.BR.BJ.AG.AN.AL.BK.BG.AP.BI.BS.Z.BO.AT.AY.AL.BA.AD.BP.BH.BM.AR.BG.BR"
                                        Case 4
                                            WorkString = "BF.BS.BT.AJ.AR.AI.AV.BR.AE.BC.BE.BJ.AQ.BK.AM.AN.BO.AD.AB.BN.AA.AO.AK.BB.AZ.AS.BQ.BP.AL.AF.AH.AP.AX.BH.AT.AC.Z.BL.BG.AG.BI.Y.BM.AW.AU.BD.AY.BA.BM.AT.AL.AP.AG.AU.BE.AS.BO.BH.BB.BF.AV.AQ.AW.BD"
                                        Case 5
                                            WorkString = "BP.AS.AV.AO.AF.BD.BR.BA.AL.AJ.BC.BK.AE.AA.AT.AD.AB.BQ.BF.AP.AG.AX.BL.AM.BI.AN.AQ.AR.AW.Y.BO.BM.BT.AI.AZ.BJ.BE.AC.BN.AH.AU.AY.BB.AK.BH.BG.BS.Z.AG.AB.BP.AV.AP.AI.BD.AS.AJ.AH.BO.BB.BF.AU.AD.AY"
                                        Case 6
                                            WorkString = "AO.AF.AM.Y.AZ.AT.BL.BB.BG.BE.AU.BS.BA.BH.BF.BQ.BN.Z.AJ.AY.AG.BJ.AW.AS.AD.BT.AA.AH.AI.BR.AP.AV.AC.AE.AX.BD.AQ.AL.BC.AK.AB.BP.BO.BK.BM.BI.AN.AR.BN.AR.BC.BJ.AI.AL.BD.AU.BL.AO.BG.AX.BR.AK.BP.AN"
                                        Case 7
                                            WorkString = "BR.BN.AC.BB.AR.Z.AS.AQ.AF.BD.BA.AE.BT.AB.BE.AV.BG.AM.BK.AI.BQ.AY.AX.BL.AG.AA.AN.AU.AT.BS.AW.AK.AL.AH.BJ.Y.BI.AZ.AP.BO.AJ.BH.BF.AD.AO.BP.BM.BC.BF.AS.AG.AH.AR.AT.AD.AL.BN.BM.AW.BS.BA.BQ.BE.AN"
                                        Case 8
                                            WorkString = "BA.AT.BG.AH.AV.BS.AC.AE.Z.AO.AZ.AY.BC.AI.BK.AJ.BP.BE.AN.BI.AM.AW.BJ.AX.BN.BR.AQ.BM.AU.BQ.BD.AA.AK.BT.AS.AG.AD.BO.BL.AL.AR.BF.AB.Y.AF.AP.BB.BH.AX.AS.BR.AQ.Z.AY.BE.AI.AH.AM.AK.AT.BO.AU.AV.BS"
                                        Case 9
                                            WorkString = "BD.BN.AA.BH.AD.AR.AF.AZ.Z.BP.AM.BI.AE.BR.AL.BK.AQ.AX.AW.BA.AV.BS.AP.BC.AY.BF.BL.AI.AB.AT.BG.BJ.BB.AN.AJ.BM.BQ.AC.BT.AO.AU.AS.AK.BE.AG.BO.AH.Y.AX.BI.AZ.BC.BK.AN.AB.AU.BS.AJ.AI.AV.BH.BB.AL.AC"
                                        Case Else
                                            WorkString = "BP.Z.AO.AT.BE.AG.BN.AJ.BQ.AF.BK.AW.AV.AU.AI.AL.BC.BB.AE.BG.AX.BA.AD.AK.Y.AM.BO.BL.BM.BH.AY.BR.AN.BF.AA.BS.AQ.AH.AP.AR.BT.AB.BI.BJ.AZ.AC.BD.AS.AM.AR.BF.BA.BP.AI.BH.AP.AY.BJ.BL.BQ.AT.AO.AN.BB"
                                    End Select
                            End Select


                            CreateList = Split(WorkString, ".")

                            ' The first byte to unmask is worked out from the other two loader
                            ' values.
                            LoaderCheckNo = ((IntPub_PgLoaderSetNoValue_03 - IntPub_PgLoaderSetNoValue_04) * -1) - 2

                            ' Each of the first 64 file bytes from the start index is XORed with
                            ' the P4BinaryData byte at AlphabetToNumber(token) minus
                            ' AlphabetOffset; that result must land inside P4BinaryData.
                            For LoopCountI = LoaderCheckNo To 63
                                FileBinaryData(LoopCountI) = FileBinaryData(LoopCountI) Xor P4BinaryData(AlphabetToNumber(CreateList(LoopCountI)) - AlphabetOffset)
                            Next

                            ' Runs after the first 64 bytes are unmasked and uses them as a
                            ' repeating 64-byte key: byte 64 with byte 0, byte 127 with byte 63,
                            ' byte 128 with byte 0 again.
                            ChkLoopCountI = 0
                            For LoopCountI = 64 To (rangeTimeDate - 1)
                                FileBinaryData(LoopCountI) = FileBinaryData(LoopCountI) Xor FileBinaryData(ChkLoopCountI)
                                ChkLoopCountI += 1
                                If 64 <= ChkLoopCountI Then
                                    ChkLoopCountI = 0
                                End If
                            Next LoopCountI

                            ' The layout of bytes 128 to 140 depends on KeyIniFileDateNo Mod 5:
                            ' three 4-byte Integers and one single byte occupy those 13 bytes in
                            ' an order that turns with the remainder. These bytes get the XOR
                            ' above but none of the later passes, which start at index 144.
                            Select Case KeyIniFileDateNo
                                Case 0, 5, 10, 15, 20
                                    CopyMemory_I_B(BlockMoveOffset, FileBinaryData(128), 4)
                                    CopyMemory_I_B(LongNoData(0), FileBinaryData(132), 4)
                                    CopyMemory_I_B(LongNoData(1), FileBinaryData(136), 4)
                                    BlockMoveByte = FileBinaryData(140)

                                Case 1, 6, 11, 16, 21
                                    BlockMoveByte = FileBinaryData(128)
                                    CopyMemory_I_B(BlockMoveOffset, FileBinaryData(129), 4)
                                    CopyMemory_I_B(LongNoData(1), FileBinaryData(133), 4)
                                    CopyMemory_I_B(LongNoData(0), FileBinaryData(137), 4)
                                Case 2, 7, 12, 17, 22
                                    CopyMemory_I_B(LongNoData(1), FileBinaryData(128), 4)
                                    BlockMoveByte = FileBinaryData(132)
                                    CopyMemory_I_B(LongNoData(0), FileBinaryData(133), 4)
                                    CopyMemory_I_B(BlockMoveOffset, FileBinaryData(137), 4)
                                Case 3, 8, 13, 18, 23
                                    CopyMemory_I_B(LongNoData(1), FileBinaryData(128), 4)
                                    CopyMemory_I_B(BlockMoveOffset, FileBinaryData(132), 4)
                                    BlockMoveByte = FileBinaryData(136)
                                    CopyMemory_I_B(LongNoData(0), FileBinaryData(137), 4)
                                Case 4, 9, 14, 19, 24
                                    CopyMemory_I_B(LongNoData(0), FileBinaryData(128), 4)
                                    CopyMemory_I_B(BlockMoveOffset, FileBinaryData(132), 4)
                                    CopyMemory_I_B(LongNoData(1), FileBinaryData(136), 4)
                                    BlockMoveByte = FileBinaryData(140)
                            End Select

                            IniOpenNo = BlockMoveByte + 144

                            ' First substitution over bytes 144 onwards, seeded by LongNoData(0).
                            Fnc_SetChangeTableNo(LongNoData(0), ChangeTable)
                            For LoopCountI = 144 To (rangeTimeDate - 1)
                                FileBinaryData(LoopCountI) = ChangeTable(FileBinaryData(LoopCountI))
                            Next LoopCountI

                            ' Bytes 144 onwards are XORed with bytes 64 to 127 in turn: byte 144
                            ' with 64, byte 207 with 127, byte 208 with 64 again.
                            ChkLoopCountI = 0
                            For LoopCountI = 144 To (rangeTimeDate - 1)
                                FileBinaryData(LoopCountI) = FileBinaryData(LoopCountI) Xor FileBinaryData(ChkLoopCountI + 64)
                                ChkLoopCountI += 1
                                If 64 <= ChkLoopCountI Then
                                    ChkLoopCountI = 0
                                End If
                            Next LoopCountI

                            CheckRegKeyBinaryOffset = BlockMoveOffset
                            ' Fnc_RetBlockMove works on the whole 13566-byte buffer from index
                            ' 144, using BlockMoveOffset read from the layout fields.
                            Fnc_RetBlockMove(rangeTimeDate, FileBinaryData, CheckRegKeyBinaryOffset, 144)

                            ' Second substitution, seeded by LongNoData(1), over the block-moved
                            ' bytes.
                            Fnc_SetChangeTableNo(LongNoData(1), ChangeTable)
                            For LoopCountI = 144 To (rangeTimeDate - 1)
                                FileBinaryData(LoopCountI) = ChangeTable(FileBinaryData(LoopCountI))
                            Next LoopCountI

                            ' Blocks alternate their bit split: even-numbered blocks take
                            ' SecondHexMask bits from the first byte of each pair, odd-numbered
                            ' ones take FirstHexMask bits from it.
                            ErrJmpFlag = False

                            ' 25 blocks 512 bytes apart, each reading 172 pairs (344 bytes); with
                            ' BlockMoveByte at its maximum of 255, the last block's final read is
                            ' index 144 + 255 + 12288 + 343 = 13030, inside the 13566-byte buffer.
                            For LoopCountI = 0 To 24
                                IniOpenNo = BlockMoveByte + 144 + LoopCountI * 512
                                OpenData = New Byte(IniSize - 1) {}

                                If ErrJmpFlag Then
                                    For LoopCount = 0 To IniSize - 1
                                        ' Each output byte comes from two adjacent bytes, so
                                        ' OpenData(0) uses the block's bytes 0 and 1 and
                                        ' OpenData(1) uses bytes 2 and 3; the merged value is also
                                        ' written back into FileBinaryData.
                                        FileBinaryData(IniOpenNo) = (FileBinaryData(IniOpenNo) And FirstHexMask) Or (FileBinaryData(IniOpenNo + 1) And SecondHexMask)
                                        OpenData(LoopCount) = FileBinaryData(IniOpenNo)
                                        IniOpenNo += 2
                                    Next LoopCount
                                Else
                                    For LoopCount = 0 To IniSize - 1
                                        FileBinaryData(IniOpenNo) = (FileBinaryData(IniOpenNo) And SecondHexMask) Or (FileBinaryData(IniOpenNo + 1) And FirstHexMask)
                                        OpenData(LoopCount) = FileBinaryData(IniOpenNo)
                                        IniOpenNo += 2
                                    Next LoopCount
                                End If

                                ' Toggled after each block so the next block uses the opposite
                                ' mask order.
                                ErrJmpFlag = Not ErrJmpFlag

                                ' A block matches only if all 172 unpacked bytes equal
                                ' P4BinaryData(0) to (171); the first difference ends the
                                ' comparison.
                                ErrorTimeout = True

                                For LoopCount = 0 To IniSize - 1
                                    If P4BinaryData(LoopCount) <> OpenData(LoopCount) Then
                                        ErrorTimeout = False
                                        Exit For
                                    End If
                                Next LoopCount

                                If (ErrorTimeout) Then
                                    ' Only a match at the block whose number equals
                                    ' KeyIniFileDateNo counts; a match at any other block is
                                    ' ignored and the loop goes on. On success both the result and
                                    ' DateMdl_CheckDay become the checked date.
                                    If (LoopCountI = KeyIniFileDateNo) Then
                                        Fnc_IniRegKeyCheckA = DateRef_Date
                                        DateMdl_CheckDay = DateRef_Date
                                        Exit For
                                    End If
                                End If


                            Next LoopCountI


                        End If

                    End If
                End If
            End If
        Catch ex As Exception
        Finally
            ' The DAT list is emptied and released on every exit path.
            If List_CYRIBEX_R_List_Info IsNot Nothing Then
                List_CYRIBEX_R_List_Info.Clear()
                List_CYRIBEX_R_List_Info = Nothing
            End If
            ' A file left open by an early exit or an exception is closed here; a FileNo of zero
            ' means it was already closed in the body.
            If blnFileCloseFlag = False Then
                blnFileCloseFlag = True
                If FileNo <> 0 Then
                    FileClose(FileNo)
                End If
                FileNo = 0
            End If
            ' objCyribexFileClass is disposed on every exit path.
            objCyribexFileClass.Dispose()
            objCyribexFileClass = Nothing
        End Try

    End Function
End Module
