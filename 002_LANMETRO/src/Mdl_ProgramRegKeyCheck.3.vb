Imports System.IO

Partial Module Mdl_ProgramRegKeyCheck

#Region "Fnc_IniRegKeyCheck"
    '========================================================================================
    '= 機能：iniとDATが同時に改ざんされた場合への対応（登録キー確認処理）
    '========================================================================================
    Public Function Fnc_IniRegKeyCheck(ByRef DateRef_Date As Date, ByRef IntRef_ProgramSerialNo As Integer, ByRef ClsRef_R_FileList As ArrayList) As Date
        ' Holds the VB file number of whichever file is open at the moment, and 0 means none is
        ' open. Every Finally block here tests for 0 before closing and then sets the number back
        ' to 0, so one variable serves the DAT header read, the KCF read and the time-data read in
        ' turn.
        Dim IntTmp_FileNo As Short
        ' Starts False before the list loop and is set only in the outer Finally, so that cleanup
        ' runs at most once.
        Dim BlnTmp_FilerFlag As Boolean
        ' The return value. It starts as the day before DateRef_Date and becomes DateRef_Date
        ' itself only when a list entry passes every check, so a caller can tell success from
        ' failure by comparing the result with the date it passed in.
        Dim DteTmp_Date As Date
        ' Offset of the key data inside the 1024-byte work buffer, taken from the first 4 bytes of
        ' the KCF file. Every later index into that buffer adds it, for all three key parts.
        Dim IntTmp_KeyDataPointer As Integer
        Dim IntTmp_DecodeSize As Integer
        ' Length of the time-data block read from the list entry's DAT file. It is set just before
        ' the read and then bounds every loop over that block.
        Dim IntTmp_TimeDataSize As Integer
        ' This and the next variable are a pair of complementary bit masks chosen by the mask
        ' number, used to merge neighbouring byte pairs of the time data. They are declared
        ' outside the Try and start at 0.
        Dim ByteTmp_Mask_Key_Base2 As Byte
        Dim ByteTmp_Mask_Key_Base3 As Byte
        ' Amount subtracted from each converted letter code before it indexes the interleaved key.
        ' Each mask group sets its own value.
        Dim IntTmp_AlphabetOffset As Short
        ' Block-move count read from the time-data header and handed to the move over bytes 144
        ' onward.
        Dim IntTmp_BlockMoveNo As Integer
        ' Slot offset, a single byte from the time-data header. Each of the 25 comparison slots
        ' starts at 144 plus this value plus 512 times the slot number.
        Dim IntTmp_TimeDataWorkNo As Integer
        Dim DtmTmp_CreateFDateTime As Date
        Dim IntTmp_ProSubNo As Short
        Dim IntTmp_ProNo As Short
        ' This helper serves every file test below and is disposed in the outer Finally, so it
        ' must not be disposed early.
        Dim ClsTmp_CyribexCtr As New CYRIBEXFile

        ' An exception not caught by an inner Try lands in the outer Catch, which ends the whole
        ' check. The function then returns the day-before date, because DteTmp_Date changes only
        ' on success.
        Try
            Dim IntTmp_WorkNo As Integer
            Dim StrTmp_IniRegKeyCheckFloderName As String = Nothing
            Dim IntTmp_CheckNo As Integer
            Dim IntTmp_ReadByte As Integer
            Dim IntTmp_WorkPointer As Integer
            Dim StrTmp_IniFileName As String = Nothing
            Dim StrTmp_DatFileName As String = Nothing
            Dim StrTmp_KeyCheckFileName As String = Nothing
            Dim StrTmp_FolderName As String = Nothing
            Dim StrTmp_ProFolderName As String = Nothing
            Dim StrTmp_MstFolderName As String = Nothing
            ' Filled by Fnc_GetChangeTableNo254 and indexed by a counter that wraps at 254, so it
            ' must hold at least 254 entries. Each entry is added to a buffer offset, so that sum
            ' must stay below 1024.
            Dim StrTmp_ChangeTable254() As Byte = Nothing
            ' General substitution table. Each byte is replaced by the entry it indexes, so the
            ' table must cover all 256 byte values. It is refilled several times with different
            ' table numbers.
            Dim StrTmp_ChangeTable1() As Byte = Nothing
            ' The 1024-byte work buffer shared by all three key parts. Each part is decoded in
            ' place, and its 64-byte block is copied out before the next part replaces the buffer.
            Dim StrTmp_Mask_All_Key() As Byte = Nothing
            ' The whole KCF file: the 4-byte pointer, the 1024-byte key block and, after them, the
            ' run information read once a slot matches.
            Dim BytTmp_KeyCheckFileData() As Byte = Nothing
            ' Only used to size the KCF read, and the KCF must be larger than 1024 bytes to be
            ' read at all.
            Dim IntTmp_Mask_KeyFileSize As Integer = 0
            ' Number from GetRegInputTime. Only its last decimal digit is used, as a substitution
            ' table number.
            Dim IntTmp_Date As Integer
            ' Mask number from the KCF part. It selects the time-data pointer, the mask pair, the
            ' letter list, the header layout and the one slot whose match counts.
            Dim IntTmp_MaskNo As Integer
            ' Byte 520 of the part being decoded. It chooses the Fnc_GetMaskNo table for that
            ' part.
            Dim IntTmp_Mask_Key_Base As Integer
            Dim IntTmp_File_Key_Base1 As Integer
            ' This and the next two arrays are the three 64-byte key parts, from the INI, DAT and
            ' KCF data respectively. Only their first 60 bytes are unmasked and interleaved.
            Dim StrTmp_Mask_Key_Base1() As Byte = Nothing
            Dim StrTmp_Mask_Key_Base2() As Byte = Nothing
            Dim StrTmp_Mask_Key_Base3() As Byte = Nothing
            ' Index table from Fnc_GetMaskNo. Its entries pick which buffer bytes unmask each of
            ' the 60 key bytes.
            Dim StrTmp_OtherChangeTable() As Byte = Nothing
            ' The 180 interleaved key bytes built from the three parts. Only the first 172 of them
            ' are compared with each slot of the time data.
            Dim BytTmp_CreateRegKey() As Byte = Nothing
            ' One slot's worth of merged time-data bytes, rebuilt for each of the 25 slots.
            Dim BytTmp_CompareKey() As Byte = Nothing
            Dim StrTmp_Key_FileData1 As String = Nothing
            Dim StrTmp_Key_FileData2 As String = Nothing
            Dim StrTmp_Key_FileData3 As String = Nothing
            Dim StrTmp_DataReadFileName As String = Nothing
            ' The time-data block from the list entry's DAT file. Once decoded, bytes 0 to 63 are
            ' its first XOR key, 64 to 127 a second key, 128 to 140 the layout numbers, and 144
            ' onward hold the 25 slots.
            Dim BytTmp_TimeData() As Byte = Nothing
            ' Bytes compared per slot. With Base1, Base2 and Base3 taking turns, 172 bytes cover
            ' Base1 entries 0 to 57 and Base2 and Base3 entries 0 to 56. Bytes 172 to 179 are
            ' built but never compared.
            Dim IntTmp_CreateCheckRegKeySize As Integer
            Dim StrTmp_CreateRegKeyVal As String = Nothing
            ' The codes of the chosen letter list after splitting. Entry n tells which interleaved
            ' key byte unmasks time-data byte n.
            Dim StrTmp_TimeData_No() As String = Nothing
            ' Repeating-key index shared by several XOR loops. Each loop resets it to 0 before it
            ' starts.
            Dim LngTmp_DataPointer As Integer
            ' Two substitution table numbers from the time-data header. Element 0 is applied
            ' before the XOR with bytes 64 to 127 and the block move, and element 1 after.
            Dim DtmTmp_NewOldDate(1) As Integer
            Dim IntTmp_File_Key_Base2 As Integer
            ' Flips on every slot to swap which of the two complementary masks applies to the
            ' first byte of each pair.
            Dim BlnTmp_MaskReverse As Boolean
            Dim IntTmp_File_Key_Base3 As Integer
            ' Match flag for one slot. It is set True at the start of the slot and cleared by the
            ' first differing byte.
            Dim BlnTmp_Hitto_KeyFileCode As Boolean
            ' Path of the list entry's DAT file. Both the 65-byte header and the time-data block
            ' are read from it.
            Dim StrTmp_SaveDataFileName As String = Nothing
            Dim BytTmp_WorkGetData() As Byte
            Dim StrTmp_LoaderName As String = Nothing
            Dim ByteTmp_Decoding_No As Byte
            Dim StrTmp_WorkMyExeName As String
            Dim StrTmp_LicenseFileName As String

            ' A single-element array, so only index 0 is valid when it is read during the KCF
            ' decoding.
            BytTmp_WorkGetData = New Byte(0) {}
            IntTmp_CreateCheckRegKeySize = 172
            ' Fallback result. If no entry passes, the caller gets a date one day earlier than the
            ' one it passed in.
            DteTmp_Date = DateAdd(DateInterval.Day, -1, DateRef_Date)

            ' Wrapping counter into the 254-entry table and the Fnc_GetMaskNo table, reset to 0
            ' before each loop that uses it.
            Dim IntTmp_Mask_Key_Base11 As Integer
            ' Holds the block length of 64 once it is set, and each 64-byte block is paired with
            ' the block 64 bytes further on.
            Dim IntTmp_Mask_Key_Base12 As Integer
            Dim BlnTmp_Exist As Boolean

            GetFileList(ClsTmp_CyribexCtr.GetMyPath(), 0, False, "", False, BlnTmp_Exist)

            StrTmp_WorkMyExeName = ClsTmp_CyribexCtr.GetMyExeName()

            If Not BlnMdl_SingleProgramKey AndAlso Not String.IsNullOrEmpty(StrPub_LicenseFileName) Then
                StrTmp_LicenseFileName = StrPub_LicenseFileName
            End If

            ' If GetFRTDateOrTime with 3 fails, no list entry is examined. Both check values are
            ' set at once and the result is the fallback date.
            If Not GetFRTDateOrTime(3, DtmTmp_CreateFDateTime) Then
                IntPub_RegKeyCheckValue_1 = 1
                IntPub_RegKeyCheckValue_2 = 2
            Else
                ' The file number and cleanup flag start cleared before the loop, so the outer
                ' Finally can tell whether a file is still open.
                IntTmp_FileNo = 0
                BlnTmp_FilerFlag = False
                ' Entries are tried in list order, and the first one that passes every check ends
                ' the loop. An entry that fails at any step just leaves BlnTmp_KeyCheckOk False.
                ' An empty list goes straight to the fallback result.
                For IntTmp_FileListNo As Integer = 0 To ClsRef_R_FileList.Count - 1
                    Dim BlnTmp_KeyCheckOk As Boolean = False
                    ' CType throws if an item cannot be converted to CYRIBEX_R_LIST_INFO. No
                    ' per-entry Try catches that, so it ends the whole check.
                    Dim ClsTmp_R_ListInfo As CYRIBEX_R_LIST_INFO = CType(ClsRef_R_FileList(IntTmp_FileListNo), CYRIBEX_R_LIST_INFO)
                    ' An entry whose DAT file does not exist is skipped without touching any file.
                    If ClsTmp_CyribexCtr.IsFile(ClsTmp_R_ListInfo.StrCls_DAT_File) Then
                        StrTmp_SaveDataFileName = ClsTmp_R_ListInfo.StrCls_DAT_File
                        ' DAT files of 1024 bytes or fewer are skipped outright. The header and
                        ' the time-data pointer that this entry needs lie at byte offsets from
                        ' 1064 onward.
                        If 1024 < ClsTmp_CyribexCtr.GetFileSize(StrTmp_SaveDataFileName) Then
                            ' An upper bound of 64 gives 65 elements, so FileGet reads 65 bytes.
                            Dim BytTmp_DatHeader(64) As Byte
                            ' The DAT file's bare name. It is filled after the time data is read
                            ' and compared with the licence name once a slot matches.
                            Dim StrTmp_DatFileNameOnly As String

                            ' A failed open or read is swallowed, and the header keeps whatever
                            ' bytes it already holds.
                            Try
                                ' 通常起動ファイル
                                IntTmp_FileNo = CShort(FreeFile())
                                ' Opened read-only and shared, so other readers of the DAT file
                                ' are not blocked while the header is read.
                                FileOpen(IntTmp_FileNo, StrTmp_SaveDataFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared) '開く
                                ' VB file positions are 1-based, so position 1065 is byte offset
                                ' 1064.
                                Seek(IntTmp_FileNo, 1065)
                                FileGet(IntTmp_FileNo, BytTmp_DatHeader)
                            Catch ex As Exception
                            Finally
                                ' FileNo is reset to 0 here so the outer Finally does not close
                                ' the same number a second time.
                                If IntTmp_FileNo <> 0 Then FileClose(IntTmp_FileNo) : IntTmp_FileNo = 0
                            End Try
                            LngTmp_DataPointer = 0
                            ' Bytes 0 to 3 act only as XOR key and stay unchanged. Bytes 4 to 63
                            ' must be unmasked before the number at bytes 4 and 5 is read.
                            For IntTmp_ReadByte = 4 To 63
                                BytTmp_DatHeader(IntTmp_ReadByte) = BytTmp_DatHeader(IntTmp_ReadByte) Xor BytTmp_DatHeader(LngTmp_DataPointer)
                                LngTmp_DataPointer += 1
                                If 4 >= LngTmp_DataPointer Then LngTmp_DataPointer = 0
                            Next

                            ' The two bytes at offsets 4 and 5 choose the substitution table that
                            ' is applied to bytes 6 to 63.
                            CopyMemory_S_B(IntTmp_ProNo, BytTmp_DatHeader(4), 2)
                            ' Fills the substitution table for the two-byte number just unmasked.
                            ' Bytes 4 and 5 must stay as they are, because they hold that number.
                            Fnc_SetChangeTableNo(IntTmp_ProNo, StrTmp_ChangeTable1)
                            For IntTmp_ReadByte = 6 To 63
                                BytTmp_DatHeader(IntTmp_ReadByte) = StrTmp_ChangeTable1(BytTmp_DatHeader(IntTmp_ReadByte))
                            Next
                            CopyMemory_S_B(IntTmp_ProSubNo, BytTmp_DatHeader(6), 2)
                            ' All key data is decoded inside this one 1024-byte buffer at offset
                            ' IntTmp_KeyDataPointer, so every index plus the pointer must stay
                            ' below 1024.
                            ReDim StrTmp_Mask_All_Key(1023)

                            ' iniファイルのキーデータ
                            Fnc_GetAppAndProgramFloderName(StrTmp_ProFolderName, StrTmp_MstFolderName, StrTmp_LoaderName)
                            ' The public check values get the same 2 and 1 as in the early-failure
                            ' branch, and they are set whatever the outcome for every entry that
                            ' gets this far.
                            IntPub_RegKeyCheckValue_2 = 2
                            ' Folder order is the common application data folder first, then the
                            ' user's application data folder, then the program's own folder. The
                            ' Pro and Mst folder names are appended in every case.
                            StrTmp_FolderName = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                            If String.IsNullOrEmpty(StrTmp_FolderName) Then
                                StrTmp_FolderName = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                                'クラシックログオン用
                                If String.IsNullOrEmpty(StrTmp_FolderName) Then
                                    '全てのフォルダーが取得できない時
                                    StrTmp_IniRegKeyCheckFloderName = ClsTmp_CyribexCtr.GetMyPath() & Path.DirectorySeparatorChar & StrTmp_ProFolderName & Path.DirectorySeparatorChar & StrTmp_MstFolderName
                                Else
                                    ' Trim is applied to special-folder paths but not to the
                                    ' program-folder path used when both special folders are
                                    ' empty.
                                    StrTmp_IniRegKeyCheckFloderName = StrTmp_FolderName.Trim() & Path.DirectorySeparatorChar & StrTmp_ProFolderName & Path.DirectorySeparatorChar & StrTmp_MstFolderName
                                End If
                            Else
                                'XPログオン用
                                StrTmp_IniRegKeyCheckFloderName = StrTmp_FolderName.Trim() & Path.DirectorySeparatorChar & StrTmp_ProFolderName & Path.DirectorySeparatorChar & StrTmp_MstFolderName
                            End If
                            IntPub_RegKeyCheckValue_1 = 1
                            ' If the settings folder does not exist, this entry stops here and the
                            ' INI name is not recorded.
                            If ClsTmp_CyribexCtr.IsFolder(StrTmp_IniRegKeyCheckFloderName) Then
                                ' The INI, DAT and KCF files all sit in the settings folder and
                                ' share the loader name. They differ only by extension.
                                StrTmp_IniFileName = StrTmp_IniRegKeyCheckFloderName & Path.DirectorySeparatorChar & StrTmp_LoaderName & ".INI"
                                ' StrMdl_MyIniName is set here even when the rest of the check
                                ' fails.
                                StrMdl_MyIniName = StrTmp_IniFileName

                                StrTmp_DatFileName = StrTmp_IniRegKeyCheckFloderName & Path.DirectorySeparatorChar & StrTmp_LoaderName & ".DAT"
                                StrTmp_KeyCheckFileName = StrTmp_IniRegKeyCheckFloderName & Path.DirectorySeparatorChar & StrTmp_LoaderName & ".KCF"
                                ' Without the KCF file nothing more is done for this entry.
                                If ClsTmp_CyribexCtr.IsFile(StrTmp_KeyCheckFileName) Then
                                    ' キーファイル（KCF）の処理
                                    IntTmp_Mask_KeyFileSize = CInt(ClsTmp_CyribexCtr.GetFileSize(StrTmp_KeyCheckFileName))
                                    ' The KCF must be larger than 1024 bytes. Its run information
                                    ' follows the 4-byte pointer and the 1024-byte key block.
                                    If 1024 < IntTmp_Mask_KeyFileSize Then
                                        ' Sized to the file so that the next FileGet reads the
                                        ' whole file in one call.
                                        ReDim BytTmp_KeyCheckFileData(IntTmp_Mask_KeyFileSize - 1)
                                        Try
                                            IntTmp_FileNo = CShort(FreeFile())
                                            FileOpen(IntTmp_FileNo, StrTmp_KeyCheckFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared) '開く
                                            FileGet(IntTmp_FileNo, BytTmp_KeyCheckFileData)
                                            ' The whole-file read leaves the position at the end
                                            ' of the file, so this seek back to position 1 is
                                            ' needed before the pointer can be read.
                                            Seek(IntTmp_FileNo, 1)
                                            ' The first 4 bytes hold the offset of the key data
                                            ' inside StrTmp_Mask_All_Key. 524 plus this value must
                                            ' stay below 1024, so the pointer may be at most 499.
                                            FileGet(IntTmp_FileNo, IntTmp_KeyDataPointer)
                                            ' The 1024-byte key block follows the pointer and
                                            ' begins at byte offset 4 of the file.
                                            FileGet(IntTmp_FileNo, StrTmp_Mask_All_Key)
                                        Catch ex As Exception
                                        Finally
                                            ' Closing here and zeroing the number lets the same
                                            ' variable be reused for the DAT read that comes
                                            ' later.
                                            If IntTmp_FileNo <> 0 Then FileClose(IntTmp_FileNo) : IntTmp_FileNo = 0
                                        End Try

                                        ' マスク固有データのデコード作業
                                        IntTmp_Date = GetRegInputTime()
                                        Fnc_SetChangeTableNo(IntTmp_Date Mod 10, StrTmp_ChangeTable1)
                                        ' The start index comes from the two loader values and
                                        ' must be 0. Then bytes 0 to 524 are all substituted, and
                                        ' the one-element array below is read at its only valid
                                        ' index.
                                        IntTmp_CheckNo = IntPub_PgLoaderSetNoValue_01 - IntPub_PgLoaderSetNoValue_02 + 1
                                        ' Unlike the DAT and INI parts, which stop at 523, this
                                        ' loop runs to 524. So the mask-number byte is substituted
                                        ' only in the KCF data, just before it is read.
                                        For IntTmp_ReadByte = IntPub_PgLoaderSetNoValue_01 - IntPub_PgLoaderSetNoValue_02 + 1 To 524
                                            StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) = StrTmp_ChangeTable1(StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer))
                                        Next
                                        If IntTmp_CheckNo >= 1 Then
                                            IntTmp_CheckNo = IntTmp_CheckNo * -1
                                        End If
                                        ' Only an index of 0 is valid in the one-element array.
                                        ' Any other value throws, and the outer Catch then ends
                                        ' the whole check with the fallback date.
                                        ByteTmp_Decoding_No = BytTmp_WorkGetData(IntTmp_CheckNo)
                                        ' The mask number is taken only from the KCF part, as a
                                        ' byte from 0 to 255. Only values 0 to 24 can lead to a
                                        ' match, because the slot search runs over slots 0 to 24
                                        ' and needs the slot index to equal this number.
                                        IntTmp_MaskNo = StrTmp_Mask_All_Key(524 + IntTmp_KeyDataPointer)
                                        ' And binds tighter than Or, so byte 521 is masked to 0
                                        ' and the value is byte 520 alone, from 0 to 255. It later
                                        ' chooses the Fnc_GetMaskNo table for this part.
                                        IntTmp_Mask_Key_Base = StrTmp_Mask_All_Key(520 + IntTmp_KeyDataPointer) Or StrTmp_Mask_All_Key(521 + IntTmp_KeyDataPointer) And 0
                                        ' The same precedence applies, so only byte 522 chooses
                                        ' the 254-entry table. The CByte cannot overflow, because
                                        ' the result is a single byte.
                                        Fnc_GetChangeTableNo254(CByte(StrTmp_Mask_All_Key(522 + IntTmp_KeyDataPointer) Or StrTmp_Mask_All_Key(523 + IntTmp_KeyDataPointer) And 0), StrTmp_ChangeTable254)
                                        IntTmp_Mask_Key_Base11 = 0
                                        For IntTmp_ReadByte = 0 To 259
                                            ' Bytes 0 to 259 are XORed with bytes in the mask
                                            ' region, picked through the 254-entry table. The
                                            ' table index wraps at 254, so byte 254 uses entry 0
                                            ' again.
                                            StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) = StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) Xor StrTmp_Mask_All_Key(CstIntMdl_Key_AllMask + IntTmp_KeyDataPointer + StrTmp_ChangeTable254(IntTmp_Mask_Key_Base11))
                                            IntTmp_Mask_Key_Base11 += 1
                                            If IntTmp_Mask_Key_Base11 >= 254 Then IntTmp_Mask_Key_Base11 = 0
                                        Next
                                        ' Each block is 64 bytes long and is paired with the block
                                        ' 64 bytes further on.
                                        IntTmp_Mask_Key_Base12 = 64
                                        For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                            ' 195 and 60 are complementary bit masks. Each byte
                                            ' keeps bits 0, 1, 6 and 7 and takes bits 2 to 5 from
                                            ' the byte 64 places later.
                                            StrTmp_Mask_All_Key(IntTmp_ReadByte + CstIntMdl_Key3_Key0StartNo + IntTmp_KeyDataPointer) = CByte(StrTmp_Mask_All_Key(IntTmp_ReadByte + CstIntMdl_Key3_Key0StartNo + IntTmp_KeyDataPointer) And 195 Or StrTmp_Mask_All_Key(IntTmp_ReadByte + CstIntMdl_Key3_Key0StartNo + IntTmp_Mask_Key_Base12 + IntTmp_KeyDataPointer) And 60)
                                        Next
                                        ' The block at 2 takes the opposite split of the same
                                        ' 64-byte pairing. It keeps bits 2 to 5 and takes bits 0,
                                        ' 1, 6 and 7 from the byte 64 places later.
                                        For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                            StrTmp_Mask_All_Key(IntTmp_ReadByte + 2 + IntTmp_KeyDataPointer) = CByte(StrTmp_Mask_All_Key(IntTmp_ReadByte + 2 + IntTmp_KeyDataPointer) And 60 Or StrTmp_Mask_All_Key(IntTmp_ReadByte + 2 + IntTmp_Mask_Key_Base12 + IntTmp_KeyDataPointer) And 195)
                                        Next
                                        ' The low four bits of byte 258 give a table number from 0
                                        ' to 15.
                                        IntTmp_File_Key_Base1 = StrTmp_Mask_All_Key(258 + IntTmp_KeyDataPointer) And 15 Or StrTmp_Mask_All_Key(259 + IntTmp_KeyDataPointer) And 0
                                        ' The table picked by the low nibble of byte 258 is
                                        ' applied to the 64 bytes at 2 before they are copied out.
                                        Fnc_SetChangeTableNo(IntTmp_File_Key_Base1, StrTmp_ChangeTable1)
                                        For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                            StrTmp_Mask_All_Key(IntTmp_ReadByte + 2 + IntTmp_KeyDataPointer) = StrTmp_ChangeTable1(StrTmp_Mask_All_Key(IntTmp_ReadByte + 2 + IntTmp_KeyDataPointer))
                                        Next
                                        ' Base3 is a copy of buffer bytes 2 to 65 past the
                                        ' pointer, so later changes to the buffer do not affect
                                        ' it.
                                        ReDim StrTmp_Mask_Key_Base3(IntTmp_Mask_Key_Base12 - 1)
                                        For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                            StrTmp_Mask_Key_Base3(IntTmp_ReadByte) = StrTmp_Mask_All_Key(IntTmp_ReadByte + 2 + IntTmp_KeyDataPointer)
                                        Next
                                        ' The block-move number is the low four bits of byte 0,
                                        ' from 0 to 15. Byte 1 is cancelled by the And 0.
                                        IntTmp_WorkNo = StrTmp_Mask_All_Key(0 + IntTmp_KeyDataPointer) And 15 Or StrTmp_Mask_All_Key(1 + IntTmp_KeyDataPointer) And 0
                                        ' The copy goes through the block move before it is
                                        ' unmasked. Unmasking first would give different bytes.
                                        Fnc_RetBlockMove(CstIntMdl_IniOneRegKeySize, StrTmp_Mask_Key_Base3, IntTmp_WorkNo, 0)
                                        ' The table is chosen by byte 520 of this same KCF part,
                                        ' read before the buffer is overwritten.
                                        Fnc_GetMaskNo(IntTmp_Mask_Key_Base, StrTmp_OtherChangeTable)
                                        IntTmp_Mask_Key_Base11 = 0
                                        ' Only 60 of the 64 bytes are unmasked, matching the 60
                                        ' entries per part that the interleave uses. With 60 steps
                                        ' the counter never reaches 254, so only the table's first
                                        ' 60 entries are used.
                                        For IntTmp_ReadByte = 0 To 59
                                            ' Base3 is unmasked against the Key3 region, Base2
                                            ' against the region at the pointer, and Base1 against
                                            ' the region at 128 plus the pointer.
                                            StrTmp_Mask_Key_Base3(IntTmp_ReadByte) = StrTmp_Mask_Key_Base3(IntTmp_ReadByte) Xor StrTmp_Mask_All_Key(CstIntMdl_Key3_Key0StartNo + IntTmp_KeyDataPointer + StrTmp_OtherChangeTable(IntTmp_Mask_Key_Base11))
                                            IntTmp_Mask_Key_Base11 += 1
                                            If IntTmp_Mask_Key_Base11 >= 254 Then IntTmp_Mask_Key_Base11 = 0
                                        Next
                                        StrTmp_Key_FileData1 = "Key"
                                        StrTmp_Key_FileData2 = "DATAKey1"
                                        ' The [Key] DATAKey1 entry of the loader DAT file in the
                                        ' settings folder holds the second part. If it is empty,
                                        ' this entry fails and the loop moves to the next list
                                        ' entry.
                                        ClsTmp_CyribexCtr.GetProfileStr(StrTmp_DatFileName, StrTmp_Key_FileData1, StrTmp_Key_FileData2, StrTmp_Key_FileData3)
                                        ' An empty DAT value ends this entry, with
                                        ' BlnTmp_KeyCheckOk still False.
                                        If Not String.IsNullOrEmpty(StrTmp_Key_FileData3) Then
                                            ' The decoded data lands at the start of the buffer
                                            ' but is still indexed with the KCF pointer, so the
                                            ' KCF must be read first.
                                            DecodeBase64(StrTmp_Key_FileData3, StrTmp_Mask_All_Key, IntTmp_DecodeSize)
                                            ' ReDim Preserve puts the buffer back to 1024 bytes
                                            ' whatever length was decoded. Shorter data is padded
                                            ' with zero bytes and longer data is cut off.
                                            ReDim Preserve StrTmp_Mask_All_Key(1023)
                                            ' Same date-based table as for the KCF part, but this
                                            ' loop stops at 523 and leaves byte 524 as decoded.
                                            Fnc_SetChangeTableNo(IntTmp_Date Mod 10, StrTmp_ChangeTable1)
                                            For IntTmp_ReadByte = 0 To 523
                                                StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) = StrTmp_ChangeTable1(StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer))
                                            Next
                                            ' Bytes 520 and 522 are read again, now from the DAT
                                            ' part. Each part carries its own mask and table
                                            ' numbers in the same positions.
                                            IntTmp_Mask_Key_Base = StrTmp_Mask_All_Key(520 + IntTmp_KeyDataPointer) Or StrTmp_Mask_All_Key(521 + IntTmp_KeyDataPointer) And 0
                                            Fnc_GetChangeTableNo254(CByte(StrTmp_Mask_All_Key(522 + IntTmp_KeyDataPointer) Or StrTmp_Mask_All_Key(523 + IntTmp_KeyDataPointer) And 0), StrTmp_ChangeTable254)
                                            IntTmp_Mask_Key_Base11 = 0
                                            ' Same wrapping XOR as for the KCF part, over bytes 0
                                            ' to 259 of the DAT data, with the table from this
                                            ' part's byte 522.
                                            For IntTmp_ReadByte = 0 To 259
                                                StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) = StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) Xor StrTmp_Mask_All_Key(CstIntMdl_Key_AllMask + IntTmp_KeyDataPointer + StrTmp_ChangeTable254(IntTmp_Mask_Key_Base11))
                                                IntTmp_Mask_Key_Base11 += 1
                                                If IntTmp_Mask_Key_Base11 >= 254 Then IntTmp_Mask_Key_Base11 = 0
                                            Next
                                            IntTmp_Mask_Key_Base12 = 64
                                            For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                                ' 15 and 240 are complementary. Each byte of the
                                                ' first block keeps its low four bits and takes the
                                                ' high four bits from 64 places later.
                                                StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) = CByte(StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) And 15 Or StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_Mask_Key_Base12 + IntTmp_KeyDataPointer) And 240)
                                            Next
                                            For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                                ' The block at 128 keeps its high four bits and
                                                ' takes the low four bits from the block at 192.
                                                StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_KeyDataPointer) = CByte(StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_KeyDataPointer) And 240 Or StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_Mask_Key_Base12 + IntTmp_KeyDataPointer) And 15)
                                            Next
                                            ' The low nibble of byte 258 again picks the table,
                                            ' this time for the block at 128.
                                            IntTmp_File_Key_Base1 = StrTmp_Mask_All_Key(258 + IntTmp_KeyDataPointer) And 15 Or StrTmp_Mask_All_Key(259 + IntTmp_KeyDataPointer) And 0
                                            Fnc_SetChangeTableNo(IntTmp_File_Key_Base1, StrTmp_ChangeTable1)
                                            For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                                StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_KeyDataPointer) = StrTmp_ChangeTable1(StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_KeyDataPointer))
                                            Next
                                            ' Base2 is copied from buffer bytes 128 to 191 past
                                            ' the pointer, which is the block just merged and
                                            ' substituted.
                                            ReDim StrTmp_Mask_Key_Base2(IntTmp_Mask_Key_Base12 - 1)
                                            For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                                StrTmp_Mask_Key_Base2(IntTmp_ReadByte) = StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_KeyDataPointer)
                                            Next
                                            ' For the DAT part the block-move number comes from
                                            ' byte 256, where the KCF part used byte 0. For
                                            ' example, a byte 256 of 201 gives 201 And 15 = 9.
                                            IntTmp_WorkNo = StrTmp_Mask_All_Key(256 + IntTmp_KeyDataPointer) And 15 Or StrTmp_Mask_All_Key(257 + IntTmp_KeyDataPointer) And 0
                                            Fnc_RetBlockMove(CstIntMdl_IniOneRegKeySize, StrTmp_Mask_Key_Base2, IntTmp_WorkNo, 0)
                                            Fnc_GetMaskNo(IntTmp_Mask_Key_Base, StrTmp_OtherChangeTable)
                                            IntTmp_Mask_Key_Base11 = 0
                                            ' Unmasked against the region at the pointer. As with
                                            ' Base3, only 60 bytes are done and only the first 60
                                            ' table entries are used.
                                            For IntTmp_ReadByte = 0 To 59
                                                StrTmp_Mask_Key_Base2(IntTmp_ReadByte) = StrTmp_Mask_Key_Base2(IntTmp_ReadByte) Xor StrTmp_Mask_All_Key(IntTmp_KeyDataPointer + StrTmp_OtherChangeTable(IntTmp_Mask_Key_Base11))
                                                IntTmp_Mask_Key_Base11 += 1
                                                If IntTmp_Mask_Key_Base11 >= 254 Then IntTmp_Mask_Key_Base11 = 0
                                            Next
                                            StrTmp_Key_FileData1 = "Key"
                                            StrTmp_Key_FileData2 = "DATAKey1"
                                            ' The INI file's [Key] DATAKey1 entry gives the third
                                            ' part. It is the same key name as in the DAT file,
                                            ' but a different file.
                                            ClsTmp_CyribexCtr.GetProfileStr(StrTmp_IniFileName, StrTmp_Key_FileData1, StrTmp_Key_FileData2, StrTmp_Key_FileData3)
                                            ' An empty INI value ends the entry, even though the
                                            ' KCF and DAT parts decoded.
                                            If Not String.IsNullOrEmpty(StrTmp_Key_FileData3) Then
                                                ' Base2 and Base3 are both already in their own
                                                ' arrays, so the DAT data in the buffer may now be
                                                ' replaced.
                                                DecodeBase64(StrTmp_Key_FileData3, StrTmp_Mask_All_Key, IntTmp_DecodeSize)
                                                ' As for the DAT part, the buffer goes back to 1024
                                                ' bytes before the pointer-based indexes are used.
                                                ReDim Preserve StrTmp_Mask_All_Key(1023)
                                                Fnc_SetChangeTableNo(IntTmp_Date Mod 10, StrTmp_ChangeTable1)
                                                For IntTmp_ReadByte = 0 To 523
                                                    StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) = StrTmp_ChangeTable1(StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer))
                                                Next
                                                ' Mask and table numbers for the INI part come from
                                                ' the same positions, 520 and 522.
                                                IntTmp_Mask_Key_Base = StrTmp_Mask_All_Key(520 + IntTmp_KeyDataPointer) Or StrTmp_Mask_All_Key(521 + IntTmp_KeyDataPointer) And 0
                                                Fnc_GetChangeTableNo254(CByte(StrTmp_Mask_All_Key(522 + IntTmp_KeyDataPointer) Or StrTmp_Mask_All_Key(523 + IntTmp_KeyDataPointer) And 0), StrTmp_ChangeTable254)
                                                IntTmp_Mask_Key_Base11 = 0
                                                ' Same wrapping XOR over bytes 0 to 259 of the INI
                                                ' data.
                                                For IntTmp_ReadByte = 0 To 259
                                                    StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) = StrTmp_Mask_All_Key(IntTmp_ReadByte + IntTmp_KeyDataPointer) Xor StrTmp_Mask_All_Key(CstIntMdl_Key_AllMask + IntTmp_KeyDataPointer + StrTmp_ChangeTable254(IntTmp_Mask_Key_Base11))
                                                    IntTmp_Mask_Key_Base11 += 1
                                                    If IntTmp_Mask_Key_Base11 >= 254 Then IntTmp_Mask_Key_Base11 = 0
                                                Next
                                                IntTmp_Mask_Key_Base12 = 64
                                                For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                                    ' 85 and 170 are complementary and split each byte
                                                    ' into alternate bits, with the partner byte 64
                                                    ' places later.
                                                    StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_KeyDataPointer) = CByte(StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_KeyDataPointer) And 85 Or StrTmp_Mask_All_Key(IntTmp_ReadByte + 128 + IntTmp_Mask_Key_Base12 + IntTmp_KeyDataPointer) And 170)
                                                Next
                                                ' The block at 0 keeps its odd bits (170) and takes
                                                ' the even bits (85) from the byte 64 places later.
                                                ' The block at 128 was merged first, with the
                                                ' opposite split.
                                                For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                                    StrTmp_Mask_All_Key(IntTmp_ReadByte + 0 + IntTmp_KeyDataPointer) = CByte(StrTmp_Mask_All_Key(IntTmp_ReadByte + 0 + IntTmp_KeyDataPointer) And 170 Or StrTmp_Mask_All_Key(IntTmp_ReadByte + 0 + IntTmp_Mask_Key_Base12 + IntTmp_KeyDataPointer) And 85)
                                                Next
                                                ' Base1 is copied from buffer bytes 0 to 63 past the
                                                ' pointer.
                                                ReDim StrTmp_Mask_Key_Base1(IntTmp_Mask_Key_Base12 - 1)
                                                For IntTmp_ReadByte = 0 To IntTmp_Mask_Key_Base12 - 1
                                                    StrTmp_Mask_Key_Base1(IntTmp_ReadByte) = StrTmp_Mask_All_Key(IntTmp_ReadByte + 0 + IntTmp_KeyDataPointer)
                                                Next
                                                ' For the INI part the byte roles swap compared with
                                                ' the DAT part: the move number comes from byte 258
                                                ' and the table number from byte 256. For example, a
                                                ' byte 258 of 55 gives move number 55 And 15 = 7.
                                                IntTmp_WorkNo = StrTmp_Mask_All_Key(258 + IntTmp_KeyDataPointer) And 15 Or StrTmp_Mask_All_Key(259 + IntTmp_KeyDataPointer) And 0
                                                ' Base1 goes through the block move before its
                                                ' substitution and unmasking.
                                                Fnc_RetBlockMove(CstIntMdl_IniOneRegKeySize, StrTmp_Mask_Key_Base1, IntTmp_WorkNo, 0)
                                                IntTmp_File_Key_Base1 = StrTmp_Mask_All_Key(256 + IntTmp_KeyDataPointer) And 15 Or StrTmp_Mask_All_Key(257 + IntTmp_KeyDataPointer) And 0
                                                ' This table is applied to the 60 used Base1 bytes
                                                ' only, not to the buffer.
                                                Fnc_SetChangeTableNo(IntTmp_File_Key_Base1, StrTmp_ChangeTable1)
                                                ' Unlike the DAT and KCF parts, Base1 is substituted
                                                ' after the block move, not before. The order must
                                                ' stay the same as when the key was written.
                                                For IntTmp_ReadByte = 0 To 59
                                                    StrTmp_Mask_Key_Base1(IntTmp_ReadByte) = StrTmp_ChangeTable1(StrTmp_Mask_Key_Base1(IntTmp_ReadByte))
                                                Next
                                                ' The table from byte 520 of the INI part picks
                                                ' which bytes of the block at 128 unmask Base1.
                                                Fnc_GetMaskNo(IntTmp_Mask_Key_Base, StrTmp_OtherChangeTable)
                                                IntTmp_Mask_Key_Base11 = 0
                                                For IntTmp_ReadByte = 0 To 59
                                                    StrTmp_Mask_Key_Base1(IntTmp_ReadByte) = StrTmp_Mask_Key_Base1(IntTmp_ReadByte) Xor StrTmp_Mask_All_Key(128 + IntTmp_KeyDataPointer + StrTmp_OtherChangeTable(IntTmp_Mask_Key_Base11))
                                                    IntTmp_Mask_Key_Base11 += 1
                                                    If IntTmp_Mask_Key_Base11 >= 254 Then IntTmp_Mask_Key_Base11 = 0
                                                Next
                                                ' The fill loop writes indexes 0 to 179, so
                                                ' CstIntMdl_CreateCheckRegKeySize must be at least
                                                ' 180.
                                                ReDim BytTmp_CreateRegKey(CstIntMdl_CreateCheckRegKeySize - 1)
                                                IntTmp_WorkNo = CInt(IntTmp_CreateCheckRegKeySize / 3 - 1)
                                                IntTmp_WorkNo = 59
                                                ' One pointer walks all three parts in step, so
                                                ' entry n of each part lands at bytes 3n, 3n+1 and
                                                ' 3n+2.
                                                IntTmp_WorkPointer = 0
                                                ' The three parts are interleaved byte by byte. For
                                                ' example, bytes 6, 7 and 8 are Base1(2), Base2(2)
                                                ' and Base3(2).
                                                For IntTmp_ReadByte = 0 To 179 Step 3
                                                    BytTmp_CreateRegKey(IntTmp_ReadByte) = StrTmp_Mask_Key_Base1(IntTmp_WorkPointer)
                                                    BytTmp_CreateRegKey(IntTmp_ReadByte + 1) = StrTmp_Mask_Key_Base2(IntTmp_WorkPointer)
                                                    BytTmp_CreateRegKey(IntTmp_ReadByte + 2) = StrTmp_Mask_Key_Base3(IntTmp_WorkPointer)
                                                    IntTmp_WorkPointer += 1
                                                Next
                                                ' The time data comes from the list entry's DAT
                                                ' file, not from the loader DAT file in the settings
                                                ' folder.
                                                StrTmp_DataReadFileName = StrTmp_SaveDataFileName
                                                Try
                                                    IntTmp_FileNo = CShort(FreeFile())
                                                    ' This reopens the same list-entry DAT file whose
                                                    ' header was read at the start of the entry.
                                                    FileOpen(IntTmp_FileNo, StrTmp_DataReadFileName, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared) '開く
                                                    ' This reads a 4-byte value at byte offset 1128 +
                                                    ' (MaskNo + 1) * 4. For mask 2 that is offset 1140,
                                                    ' read as position 1141.
                                                    FileGet(IntTmp_FileNo, IntTmp_WorkNo, 1128 + (1 + IntTmp_MaskNo) * 4 + 1)
                                                    ' A zero or negative value means this file holds no
                                                    ' data for the mask. Continue For goes to the next
                                                    ' list entry, and the Finally still closes the file.
                                                    If 0 >= IntTmp_WorkNo Then
                                                        Continue For
                                                    End If
                                                    ' The stored position moves forward by MaskNo * 2 +
                                                    ' 2. For example, a stored 5000 with mask 2 gives
                                                    ' position 5006.
                                                    IntTmp_WorkNo = IntTmp_WorkNo + (IntTmp_MaskNo * 2 + 1 + 1)
                                                    ' All decoding below assumes a block of exactly
                                                    ' 13566 bytes.
                                                    IntTmp_TimeDataSize = 13566
                                                    ' A fresh array of 13566 bytes, filled by the next
                                                    ' read from the position just computed.
                                                    ReDim BytTmp_TimeData(IntTmp_TimeDataSize - 1)
                                                    ' With a position argument in Binary mode, the read
                                                    ' starts at that 1-based byte position.
                                                    FileGet(IntTmp_FileNo, BytTmp_TimeData, IntTmp_WorkNo)
                                                Catch ex As Exception
                                                Finally
                                                    If IntTmp_FileNo <> 0 Then FileClose(IntTmp_FileNo) : IntTmp_FileNo = 0
                                                End Try
                                                StrTmp_DatFileNameOnly = StrTmp_DataReadFileName
                                                ' A separate helper reduces the path for the
                                                ' licence-name comparison and is disposed at once.
                                                ' The shared helper is left as it is.
                                                Using ClsTmp_NameCtr As New CYRIBEXFile
                                                    StrTmp_DatFileNameOnly = ClsTmp_NameCtr.GetFileNameOnly(StrTmp_DatFileNameOnly)
                                                    StrTmp_DatFileNameOnly = ClsTmp_NameCtr.CutExName(StrTmp_DatFileNameOnly)
                                                End Using
                                                ' Each of the 25 mask numbers gets a pair whose two
                                                ' bytes add up to 255, so each is the bitwise
                                                ' complement of the other and every merged bit comes
                                                ' from exactly one byte of a pair. For example, mask
                                                ' 3 gives 184 and 71, binary 10111000 and 01000111.
                                                Select Case IntTmp_MaskNo
                                                    Case 0
                                                        ByteTmp_Mask_Key_Base2 = 240
                                                        ByteTmp_Mask_Key_Base3 = 15
                                                    Case 1
                                                        ByteTmp_Mask_Key_Base2 = 195
                                                        ByteTmp_Mask_Key_Base3 = 60
                                                    Case 2
                                                        ByteTmp_Mask_Key_Base2 = 170
                                                        ByteTmp_Mask_Key_Base3 = 85
                                                    Case 3
                                                        ByteTmp_Mask_Key_Base2 = 184
                                                        ByteTmp_Mask_Key_Base3 = 71
                                                    Case 4
                                                        ByteTmp_Mask_Key_Base2 = 153
                                                        ByteTmp_Mask_Key_Base3 = 102
                                                    Case 5
                                                        ByteTmp_Mask_Key_Base2 = 51
                                                        ByteTmp_Mask_Key_Base3 = 204
                                                    Case 6
                                                        ByteTmp_Mask_Key_Base2 = 15
                                                        ByteTmp_Mask_Key_Base3 = 240
                                                    Case 7
                                                        ByteTmp_Mask_Key_Base2 = 95
                                                        ByteTmp_Mask_Key_Base3 = 160
                                                    Case 8
                                                        ByteTmp_Mask_Key_Base2 = 93
                                                        ByteTmp_Mask_Key_Base3 = 162
                                                    Case 9
                                                        ByteTmp_Mask_Key_Base2 = 205
                                                        ByteTmp_Mask_Key_Base3 = 50
                                                    Case 10
                                                        ByteTmp_Mask_Key_Base2 = 137
                                                        ByteTmp_Mask_Key_Base3 = 118
                                                    Case 11
                                                        ByteTmp_Mask_Key_Base2 = 9
                                                        ByteTmp_Mask_Key_Base3 = 246
                                                    Case 12
                                                        ByteTmp_Mask_Key_Base2 = 77
                                                        ByteTmp_Mask_Key_Base3 = 178
                                                    Case 13
                                                        ByteTmp_Mask_Key_Base2 = 197
                                                        ByteTmp_Mask_Key_Base3 = 58
                                                    Case 14
                                                        ByteTmp_Mask_Key_Base2 = 129
                                                        ByteTmp_Mask_Key_Base3 = 126
                                                    Case 15
                                                        ByteTmp_Mask_Key_Base2 = 145
                                                        ByteTmp_Mask_Key_Base3 = 110
                                                    Case 16
                                                        ByteTmp_Mask_Key_Base2 = 149
                                                        ByteTmp_Mask_Key_Base3 = 106
                                                    Case 17
                                                        ByteTmp_Mask_Key_Base2 = 180
                                                        ByteTmp_Mask_Key_Base3 = 75
                                                    Case 18
                                                        ByteTmp_Mask_Key_Base2 = 188
                                                        ByteTmp_Mask_Key_Base3 = 67
                                                    Case 19
                                                        ByteTmp_Mask_Key_Base2 = 236
                                                        ByteTmp_Mask_Key_Base3 = 19
                                                    Case 20
                                                        ByteTmp_Mask_Key_Base2 = 186
                                                        ByteTmp_Mask_Key_Base3 = 69
                                                    Case 21
                                                        ByteTmp_Mask_Key_Base2 = 190
                                                        ByteTmp_Mask_Key_Base3 = 65
                                                    Case 22
                                                        ByteTmp_Mask_Key_Base2 = 246
                                                        ByteTmp_Mask_Key_Base3 = 9
                                                    Case 23
                                                        ByteTmp_Mask_Key_Base2 = 182
                                                        ByteTmp_Mask_Key_Base3 = 73
                                                    Case 24
                                                        ByteTmp_Mask_Key_Base2 = 150
                                                        ByteTmp_Mask_Key_Base3 = 105
                                                End Select
                                                ' The cases follow the mask number Mod 8, and each
                                                ' group has its own letter offset. Within a group,
                                                ' the first key byte Mod 10 picks one of ten lists,
                                                ' with 0 falling to Case Else.
                                                Select Case IntTmp_MaskNo
                                                    ' Mask numbers run only from 0 to 24, so the group
                                                    ' for remainder 0 has four members and every other
                                                    ' group has three.
                                                    Case 0, 8, 16, 24
                                                        IntTmp_AlphabetOffset = 5
                                                        ' BytTmp_CreateRegKey(0) is Base1(0), so the list
                                                        ' chosen depends on the decoded INI data.
                                                        Select Case BytTmp_CreateRegKey(0) Mod 10
                                                            Case 1
                                                                StrTmp_CreateRegKeyVal = "AH.AG.W.AR.AA.V.AD.L.O.Z.AZ.Y.AB.Q.AU.S.AX.AT.R.AS.AP.J.AW.F.AJ.AL.G.T.AO.AI.AM.X.AE.H.AK.E.M.AV.AC.AN.AY.U.I.N.K.P.AF.AQ.AL.X.L.AR.AO.E.R.AW.T.AB.M.AY.P.AT.Y.AF"
                                                            Case 2
                                                                StrTmp_CreateRegKeyVal = "AA.M.AZ.AD.X.Z.AB.AC.AK.E.AV.F.Q.I.AP.L.S.AH.AM.P.AQ.N.AJ.AG.T.AI.O.AF.AL.R.H.AW.AX.W.G.V.AO.AE.AN.AU.AY.U.AS.AR.Y.J.AT.K.AX.AR.P.AJ.X.W.U.S.AF.AV.AC.AL.AS.AO.Q.AH"
                                                            Case 3
                                                                StrTmp_CreateRegKeyVal = "K.AW.AV.R.AN.AA.Z.AE.F.L.H.AU.AC.AX.AQ.AS.AJ.T.AT.AL.AK.O.Y.AP.G.W.AI.P.AF.AY.AM.AB.S.M.AD.J.U.X.AG.AZ.E.I.AO.V.Q.AH.AR.N.AV.I.W.AH.Q.K.AD.AU.F.AG.AA.R.AB.AO.AM.L"
                                                            Case 4
                                                                StrTmp_CreateRegKeyVal = "AZ.T.AT.U.W.K.Y.M.E.AF.AE.AB.AG.X.AC.N.V.S.AD.O.AP.G.AO.AI.AV.F.I.AK.P.H.AY.AS.AA.AJ.AX.AQ.L.AN.Q.Z.AL.AU.J.R.AH.AM.AW.AR.X.AY.P.AO.AK.M.AV.Q.AX.V.AC.AE.AD.E.W.AT"
                                                            Case 5
                                                                StrTmp_CreateRegKeyVal = "AY.R.L.J.V.AM.AH.AG.F.H.AA.AS.AC.X.Y.AV.S.AD.AK.AR.T.I.AP.W.AX.Q.AF.K.O.AU.M.Z.AE.E.AW.U.G.AQ.AJ.AI.AZ.AN.P.AB.AO.N.AT.AL.AL.Y.R.X.AR.V.AM.AC.F.AO.AH.U.AW.AS.O.S"
                                                            Case 6
                                                                StrTmp_CreateRegKeyVal = "AR.AJ.Q.AW.AB.AV.I.R.AI.F.AG.AM.AF.AU.M.AA.P.AD.Z.AY.AQ.AH.AX.K.AE.W.T.H.L.AP.S.AL.AC.AN.U.AS.Y.V.AK.G.X.AT.AZ.J.AO.N.O.E.AP.AM.F.Y.R.AK.AV.AJ.AN.S.AE.AT.AR.AO.O.AW"
                                                            Case 7
                                                                StrTmp_CreateRegKeyVal = "Z.Q.N.AX.S.F.U.AP.R.AT.K.H.AN.AK.M.AQ.G.AD.O.W.AV.V.AW.J.AG.AZ.I.AC.AY.AS.Y.T.AU.X.AM.AE.AI.AL.AB.L.AO.E.AH.AA.AR.AJ.AF.P.AN.M.U.AD.AA.AH.AT.E.P.H.AF.AW.AS.AO.X.V"
                                                            Case 8
                                                                StrTmp_CreateRegKeyVal = "AP.V.O.AV.AH.AN.S.AD.AX.AS.AW.AC.T.AE.AY.P.R.Y.AT.AI.H.L.AF.AR.N.I.F.AL.X.G.AU.AB.AK.K.U.AG.AM.AQ.Q.J.AA.E.AZ.AO.AJ.M.Z.W.N.M.AM.Z.E.AD.R.AI.AG.Y.G.L.AB.O.K.AH"
                                                            Case 9
                                                                StrTmp_CreateRegKeyVal = "AZ.K.S.V.Z.Y.AJ.AX.AG.U.AQ.E.T.L.AB.AT.AO.Q.O.AS.AL.AU.AN.N.AR.AH.AI.J.AY.AE.I.F.AF.AM.AC.X.AV.AD.H.AA.P.G.AK.M.R.AW.AP.W.R.AU.O.AM.AB.AN.AV.AI.AX.AY.T.AA.Y.AO.AE.P"
                                                            Case Else
                                                                StrTmp_CreateRegKeyVal = "AG.F.AX.R.E.AY.AV.Y.AD.AN.O.AB.K.X.AC.U.S.AS.AO.J.AK.AW.Z.V.M.AE.P.AH.AU.AJ.AT.L.Q.H.AP.AZ.W.AI.AM.I.T.AL.AA.N.G.AQ.AF.AR.AX.AL.AO.P.AK.AI.AU.AR.W.Y.T.AQ.R.AJ.AN.AG"
                                                        End Select
                                                    ' Each group pairs its own offset with its own ten
                                                    ' lists. Changing a list or an offset alone would
                                                    ' send the lookups to other key bytes.
                                                    Case 1, 9, 17
                                                        IntTmp_AlphabetOffset = 7
                                                        Select Case BytTmp_CreateRegKey(0) Mod 10
                                                            Case 1
                                                                StrTmp_CreateRegKeyVal = "Y.AF.BA.V.AS.J.AC.W.AP.AV.X.AN.O.AD.AI.AG.AX.AW.S.L.T.AH.AO.N.AY.AJ.K.AE.G.AM.AQ.M.BB.U.I.AR.AK.H.AL.AT.R.Z.Q.AB.AZ.AU.AA.P.N.H.AI.AF.M.AR.Y.AA.AD.AT.V.AP.AB.X.AH.AW"
                                                            Case 2
                                                                StrTmp_CreateRegKeyVal = "AR.Y.AT.AG.BA.AV.M.AY.J.S.AW.AL.AK.I.AA.AO.V.G.AU.T.AX.Q.AB.U.K.W.AI.P.BB.AS.AZ.AQ.AF.AE.AH.X.AP.Z.R.AC.AM.AD.AN.H.L.O.N.AJ.Q.AT.AG.AK.AS.AY.BA.R.J.Y.AD.U.AI.V.W.AM"
                                                            Case 3
                                                                StrTmp_CreateRegKeyVal = "G.K.Y.I.AP.AT.M.V.AD.AG.AI.AM.J.H.AW.BA.X.W.S.AY.L.T.N.AE.AV.AK.AR.O.AC.AA.Z.AS.P.AN.AF.BB.AO.AB.AJ.AZ.AL.R.Q.AQ.U.AX.AH.AU.Y.AR.G.V.AV.AA.P.AP.AW.AQ.J.AO.AG.Q.X.AK"
                                                            Case 4
                                                                StrTmp_CreateRegKeyVal = "AI.G.AM.Z.AS.AJ.T.AE.AH.AZ.AQ.AB.S.AP.L.P.AW.AT.AK.I.V.AN.AY.AG.O.X.H.AR.W.BB.AD.AC.AL.K.AU.BA.AX.AV.R.AO.U.Q.AF.AA.J.Y.N.M.AO.AM.AT.AX.BA.AA.L.S.AK.AP.AF.AY.AQ.AL.AZ.V"
                                                            Case 5
                                                                StrTmp_CreateRegKeyVal = "L.Z.T.AE.AD.AT.X.V.S.AB.Y.H.AM.AJ.AZ.AS.AR.W.AH.O.AG.U.BA.AC.R.AQ.AP.K.AK.AO.AF.AN.I.N.Q.AI.AY.AV.AL.BB.AU.P.AA.M.AX.AW.J.G.AR.AT.Q.AY.AO.AG.AI.AE.AX.AP.I.H.AB.AD.X.AK"
                                                            Case 6
                                                                StrTmp_CreateRegKeyVal = "AF.L.I.AZ.W.AO.U.AD.AT.AG.Z.AV.AQ.AN.BB.AK.AS.AY.S.AM.V.AH.AR.P.Q.Y.AX.K.BA.R.AW.N.H.X.AI.AP.J.AE.O.AB.AA.G.T.M.AL.AU.AC.AJ.P.M.O.AH.J.S.AN.AE.H.W.AO.AR.V.AP.AL.AG"
                                                            Case 7
                                                                StrTmp_CreateRegKeyVal = "AV.H.AL.G.AG.I.K.U.AX.AB.AU.AM.W.AD.BA.S.O.X.AI.AF.Z.AC.AO.AT.AR.AP.R.AN.AJ.Y.Q.AK.AY.V.T.N.AA.AQ.P.AH.BB.L.AS.AW.AZ.M.AE.J.AX.AS.AB.AH.U.V.X.P.AI.AO.Y.AW.AA.AV.AN.AK"
                                                            Case 8
                                                                StrTmp_CreateRegKeyVal = "AN.J.H.Z.L.W.AC.AZ.AL.N.AB.AU.U.AM.AH.I.AP.P.K.AV.AR.M.Y.Q.AK.AY.AF.S.AE.AA.X.BA.R.O.AX.AG.AQ.AT.G.AJ.AO.AS.AI.AD.V.AW.T.BB.N.K.AT.AA.AW.L.AR.AB.U.S.R.AQ.AY.AH.AU.T"
                                                            Case 9
                                                                StrTmp_CreateRegKeyVal = "BA.AB.R.AG.AX.AS.I.Q.AC.V.AI.P.M.G.Y.Z.N.AN.AZ.AF.O.AP.X.AR.AK.BB.AH.AE.AW.AU.AV.AO.AL.AD.H.T.W.AQ.U.L.AY.AT.K.J.AA.S.AM.AJ.AE.I.AJ.Y.AU.AA.AM.H.AK.AW.AN.R.AP.AG.AC.AY"
                                                            Case Else
                                                                StrTmp_CreateRegKeyVal = "AZ.AY.J.BB.AO.G.U.H.P.AX.AC.AD.Q.AM.AU.AI.AN.X.T.R.BA.AK.AT.AL.W.AF.AH.S.AV.AB.Z.K.N.AG.AS.AP.AJ.Y.O.V.AW.L.I.M.AE.AA.AR.AQ.U.AN.AQ.AD.AP.G.AZ.AS.Q.AT.AH.AR.AL.AW.AB.R"
                                                        End Select
                                                    Case 2, 10, 18
                                                        IntTmp_AlphabetOffset = 11
                                                        Select Case BytTmp_CreateRegKey(0) Mod 10
                                                            Case 1
                                                                StrTmp_CreateRegKeyVal = "AS.AB.AG.AW.U.AR.AQ.T.AI.AV.M.K.V.Q.BF.AM.BB.N.AO.P.AA.AD.Y.AX.AL.AT.AF.Z.O.R.BD.BA.AZ.AK.AJ.AC.X.AH.S.AU.BE.AN.L.AE.AY.W.BC.AP.AG.AU.AV.V.AM.AA.AX.AP.K.AB.Z.AQ.AZ.AJ.AK.AI"
                                                            Case 2
                                                                StrTmp_CreateRegKeyVal = "Y.AJ.V.AA.R.BA.BB.X.AB.AI.AW.BC.AN.BE.O.AM.L.AX.AV.P.AY.AT.BD.AU.AK.N.AD.AZ.AG.AC.T.AH.AO.AE.Z.AL.K.AQ.W.BF.AF.AP.S.AR.AS.M.Q.U.AK.BB.R.AG.AN.V.AW.AU.O.K.AC.AS.AF.AE.BD.BC"
                                                            Case 3
                                                                StrTmp_CreateRegKeyVal = "AD.Q.K.AV.AR.BC.V.AL.BB.T.AM.AT.AN.X.Y.U.BD.AK.Z.BF.AH.AI.AQ.AS.AX.BA.AP.M.AE.AZ.AG.AA.N.AY.R.P.S.W.L.AC.O.AO.AU.AF.AW.AJ.BE.AB.O.AI.BC.Y.W.AF.U.AL.AC.AJ.AZ.T.BD.Q.AD.AX"
                                                            Case 4
                                                                StrTmp_CreateRegKeyVal = "AI.AN.Q.AW.S.AP.AJ.BF.N.BD.T.U.AU.AB.O.AA.AY.K.AG.AC.BA.BB.R.AM.AK.AR.AV.AL.Y.Z.V.AH.AS.L.AE.BC.AZ.AQ.AT.AX.BE.AF.X.M.AO.W.AD.P.AV.AR.S.AS.L.AG.AO.AD.U.AK.W.AZ.AB.AW.BB.AL"
                                                            Case 5
                                                                StrTmp_CreateRegKeyVal = "BA.AD.AI.AJ.AP.AO.AU.U.AT.S.L.AG.AR.BE.N.AV.Q.M.V.X.AM.W.O.AB.P.AL.BC.AY.AZ.AQ.BF.AN.Z.Y.BB.AX.K.AF.AK.AC.T.AW.AE.AH.R.AA.AS.BD.AX.AR.X.P.AF.AT.AW.AV.AI.BC.AB.BB.Z.W.AN.K"
                                                            Case 6
                                                                StrTmp_CreateRegKeyVal = "AF.M.BA.BB.N.AO.L.AD.AP.U.AA.AL.AK.S.AZ.K.BD.BE.AB.W.AR.AI.T.BF.V.AJ.Y.AH.X.O.P.AG.AN.R.Q.AS.AC.AX.BC.AW.AE.AM.Z.AU.AV.AY.AT.AQ.BD.O.K.AB.Q.AR.BB.L.AM.AX.U.BA.AY.AO.Y.AQ"
                                                            Case 7
                                                                StrTmp_CreateRegKeyVal = "AE.R.AR.AT.AC.K.AV.BC.Z.AF.AG.U.AL.AA.S.O.BB.AM.AS.BF.AB.X.AJ.M.Q.L.T.BA.AD.AZ.AP.BE.BD.Y.AK.V.P.W.AO.AH.N.AI.AX.AU.AY.AN.AW.AQ.AB.AV.S.V.BC.AK.BD.AZ.AT.T.Y.AJ.W.U.AP.AE"
                                                            Case 8
                                                                StrTmp_CreateRegKeyVal = "AS.AI.AM.AX.AE.AA.BB.BF.V.AT.S.AB.AV.AZ.AN.T.AO.O.W.BE.AR.AJ.X.K.AG.AP.AF.AQ.BD.R.Q.AU.BC.AD.AL.Z.N.P.BA.AC.Y.AK.AY.AW.M.U.L.AH.BB.AN.K.AY.BE.AK.O.W.R.AE.Y.BA.AD.AT.AV.AC"
                                                            Case 9
                                                                StrTmp_CreateRegKeyVal = "AY.AM.P.O.AW.K.AK.AG.Z.BB.AV.Y.X.AO.AU.AT.BA.BC.AE.BF.AJ.AX.W.AZ.BE.AC.Q.AS.L.AI.R.AH.M.N.T.AF.AR.AN.AP.AB.AA.AD.U.V.AQ.S.AL.BD.AW.BC.BD.AH.Z.M.BB.AG.T.AC.AZ.X.Q.AP.AT.AB"
                                                            Case Else
                                                                StrTmp_CreateRegKeyVal = "Z.M.AP.AF.AY.AC.T.AH.V.AG.AW.N.AV.AX.AN.Y.BB.AR.AI.AS.AM.BC.P.AT.AD.S.AO.AA.AQ.BA.W.Q.AJ.AK.K.BE.BD.AL.O.L.U.R.X.AB.AE.BF.AU.AZ.AL.AX.AK.O.BB.AZ.AH.AB.Y.W.BD.AI.BA.BC.AC.K"
                                                        End Select
                                                    Case 3, 11, 19
                                                        IntTmp_AlphabetOffset = 20
                                                        Select Case BytTmp_CreateRegKey(0) Mod 10
                                                            Case 1
                                                                StrTmp_CreateRegKeyVal = "BJ.BG.BB.BM.T.W.X.BI.BH.BD.BA.AJ.BK.AL.AH.AN.AV.AZ.AC.AS.BL.AT.Y.AK.AR.AF.AB.AQ.BN.AO.AD.AG.BC.U.AX.AM.AI.BE.Z.AP.AW.V.AE.AU.AA.BF.AY.BO.AI.AG.AB.BE.BB.AT.AL.AF.AU.AY.AE.BD.AV.BL.BI.AJ"
                                                            Case 2
                                                                StrTmp_CreateRegKeyVal = "U.AM.AQ.AI.AF.BC.AC.BO.AT.AO.Z.AA.AW.T.BJ.AG.BL.BB.BN.AZ.BI.BD.X.W.V.AU.AX.AJ.AS.BK.AR.BA.BG.BH.AV.AB.AY.AK.AH.AP.Y.AE.BM.AL.BF.BE.AD.AN.Y.AZ.AH.BJ.AS.AJ.AY.BA.AR.BD.BH.BK.AK.AV.AL.AI"
                                                            Case 3
                                                                StrTmp_CreateRegKeyVal = "AU.U.AR.BG.AY.AG.AV.AF.BC.BD.BM.Z.AO.AD.AM.BL.V.BE.AA.AH.BF.AE.AZ.AK.AT.AX.AB.AQ.X.AP.AW.AN.Y.AS.BK.BN.BO.BH.AC.BA.AJ.T.AI.BI.BB.AL.W.BJ.BE.AY.AE.AS.AN.AW.AL.AO.Z.AZ.AD.AP.AT.BB.AM.BK"
                                                            Case 4
                                                                StrTmp_CreateRegKeyVal = "AT.AL.BN.AM.AE.AV.AU.BG.Y.BH.AD.BO.BK.AR.AH.AK.AB.BB.BL.AC.BM.T.AZ.AS.Z.AP.W.AF.BF.BE.AA.U.BA.AW.AQ.AX.BD.AN.BC.AJ.X.AI.BJ.AY.V.AG.AO.BI.AZ.AS.AA.AJ.BM.BC.BD.X.AU.AR.BH.AY.BJ.AG.BF.AM"
                                                            Case 5
                                                                StrTmp_CreateRegKeyVal = "BO.W.BJ.AA.AO.BK.AI.BM.BC.BE.AK.Y.AQ.AR.AP.AW.AM.BI.AE.AS.BH.AF.AU.BL.AN.BA.AV.BF.AC.AT.AG.Z.BN.AZ.BD.T.AB.U.AY.AD.AH.AL.AX.BB.X.AJ.BG.V.AR.AQ.BG.BI.BE.AI.AU.AY.BK.AO.BJ.AX.AG.AS.BB.AB"
                                                            Case 6
                                                                StrTmp_CreateRegKeyVal = "BL.BH.AI.Y.AO.AL.BF.V.BJ.BK.AT.AH.BM.AQ.AK.AB.AA.T.AP.AC.AM.AN.AS.X.BC.U.AW.AU.AV.AX.BB.AJ.BN.BG.AF.BO.BA.W.AG.AR.BI.AE.AZ.BD.Z.AD.BE.AY.V.AZ.BH.BJ.Y.AW.BN.AK.AX.AU.BG.U.AF.W.AJ.BE"
                                                            Case 7
                                                                StrTmp_CreateRegKeyVal = "AM.AT.BA.BL.BM.BJ.BN.AE.AD.Y.BO.BH.BE.BB.BC.U.AJ.AV.AL.AZ.AQ.W.AN.AS.AR.BG.AO.AB.AA.AH.AP.AW.BF.BI.V.AX.BK.Z.AG.AY.AC.AF.X.T.BD.AU.AK.AI.AG.AR.BF.BL.AX.AY.BH.AJ.BJ.BI.AO.AM.AW.BE.AK.BA"
                                                            Case 8
                                                                StrTmp_CreateRegKeyVal = "AD.BI.AC.AS.V.AA.BH.BD.BN.BO.BF.AF.BL.AQ.BC.AI.AL.W.BA.AY.U.AW.AM.AK.Z.AR.Y.AP.AJ.AV.BG.BB.T.BJ.AH.AN.BK.AG.AT.AO.AU.AX.AB.X.AE.AZ.BM.BE.BC.BL.BJ.AX.BM.AY.AE.BB.AH.AJ.AA.AM.AL.BA.BF.AW"
                                                            Case 9
                                                                StrTmp_CreateRegKeyVal = "AF.BN.T.W.BM.BE.AE.AQ.AH.AA.AV.BH.AX.AJ.AW.BO.AB.BF.AT.X.AI.AN.BL.AC.BB.BC.AZ.V.AD.AG.AP.AK.Z.BD.BA.AU.BK.AL.AO.Y.AY.BG.AS.AM.BJ.AR.BI.U.V.AU.AI.BL.BE.AT.BK.BF.AH.BC.AO.AD.BM.BJ.AS.AK"
                                                            Case Else
                                                                StrTmp_CreateRegKeyVal = "AS.AZ.Z.AP.X.AO.AD.V.BO.AN.AM.AC.Y.AR.BC.BJ.AY.BA.BI.BM.AE.AJ.AB.BB.BN.AG.AA.BK.W.U.AX.AQ.BH.AI.T.AH.AT.AF.BF.AV.AU.BD.BE.BG.AL.AK.AW.BL.AQ.AN.Y.AR.AS.BF.AM.Z.BK.AO.AA.AZ.AL.BG.AD.AY"
                                                        End Select
                                                    Case 4, 12, 20
                                                        IntTmp_AlphabetOffset = 24
                                                        Select Case BytTmp_CreateRegKey(0) Mod 10
                                                            Case 1
                                                                StrTmp_CreateRegKeyVal = "BS.AH.BO.BH.AT.AQ.AU.AM.AA.AE.BG.AS.AG.AF.BB.BR.AI.BP.BL.BK.BD.AY.X.BC.BF.AJ.Y.BN.BQ.AD.AZ.AV.AO.BE.BI.AK.AN.AX.AP.BA.AB.BM.AW.AR.AL.AC.Z.BJ.BO.AZ.AN.AW.AH.BC.AL.BK.BB.BR.AT.AU.BI.BD.BP.AR"
                                                            Case 2
                                                                StrTmp_CreateRegKeyVal = "BN.AO.BR.AI.Z.AG.BD.BB.AB.AA.AK.BJ.AQ.BQ.AU.AC.AS.AX.BM.AL.AZ.BI.X.AH.AN.BK.BP.BF.AE.AV.Y.BE.AP.AT.AR.BG.BL.BH.AJ.AF.AW.AY.AM.AD.BA.BO.BS.BC.AA.AL.AH.BG.BK.AD.AV.BE.BA.AW.AQ.AS.BD.AI.AZ.AU"
                                                            Case 3
                                                                StrTmp_CreateRegKeyVal = "AQ.BB.BI.AF.BG.BC.BH.AU.BJ.AJ.AD.BR.AX.BS.AK.AS.AL.BN.AO.AP.BO.AC.AN.AA.BL.BM.AE.AG.AY.AW.BQ.AH.BA.BD.BP.BK.Z.AV.BE.AM.BF.AB.AT.X.Y.AZ.AR.AI.BO.AY.AK.AB.AN.AZ.BG.AO.AX.BJ.AV.BM.BR.BQ.AL.BP"
                                                            Case 4
                                                                StrTmp_CreateRegKeyVal = "AQ.AM.AW.AN.BH.AJ.AD.BA.AE.AT.AZ.AG.AK.BJ.BL.X.BQ.AO.BR.AC.BF.AR.AB.BB.AX.AP.BS.AL.AS.AU.AI.BM.BG.AY.BK.AA.BI.Z.BP.BE.BC.Y.BD.AV.AF.AH.BN.BO.BL.AC.BR.AP.AQ.Y.AK.AO.AT.BD.AV.BA.AY.AH.AJ.BE"
                                                            Case 5
                                                                StrTmp_CreateRegKeyVal = "AL.AX.BR.BL.BJ.AC.AS.BH.BM.BC.AR.AD.AM.AY.AI.BI.BO.AQ.BE.BA.AP.BF.BG.AE.AA.BN.AW.BD.AF.Z.BP.Y.AH.AZ.AV.AG.BS.X.AN.BB.AU.AJ.AO.AB.AT.AK.BQ.BK.AD.AG.BP.AU.AN.AY.BO.AO.BD.BQ.BL.AX.AI.AW.AK.AQ"
                                                            Case 6
                                                                StrTmp_CreateRegKeyVal = "AA.BH.AN.AR.BO.AC.AB.BD.AE.AM.AD.AY.Y.AP.AL.Z.AZ.BJ.BN.AW.AX.BI.BB.AV.AF.AI.AS.AG.AU.BC.BL.BG.AH.BF.BM.BS.BR.X.BP.AT.AJ.BQ.BK.BA.AQ.AK.AO.BE.AG.AA.Z.BH.AN.AM.BP.BC.AH.AZ.BQ.AE.AR.AJ.BL.AQ"
                                                            Case 7
                                                                StrTmp_CreateRegKeyVal = "AF.AZ.AE.BF.AL.BC.AO.AA.BA.AM.BK.BJ.BQ.AB.AK.AW.AY.AP.BL.BO.AJ.AC.AQ.AU.Y.AD.AG.BM.BI.AN.BP.Z.BN.BB.BG.AI.AR.BD.BS.AH.AX.X.AS.BR.BE.BH.AV.AT.BC.BN.BD.AA.AJ.AC.AV.BP.AQ.BE.BO.AR.AS.BM.BL.AW"
                                                            Case 8
                                                                StrTmp_CreateRegKeyVal = "BS.Z.Y.AC.BB.AL.BC.AP.AU.X.BA.AN.BF.AZ.BL.BP.AB.BD.AK.AR.AT.AF.BN.BM.BH.BE.BK.AW.BQ.BR.AO.AJ.AS.AA.BJ.AY.AH.AV.AE.AG.BG.AD.AX.BO.BI.AQ.AI.AM.AU.BM.X.BF.AQ.AJ.AZ.BK.AX.AY.BL.AS.AP.BB.AL.AC"
                                                            Case 9
                                                                StrTmp_CreateRegKeyVal = "AG.AE.AZ.BA.AO.BE.BL.AH.AF.BO.BM.Z.AJ.X.AP.BD.AY.BG.AS.AR.AB.AV.BJ.AK.AD.BB.BF.AI.AU.BS.BP.AW.Y.BC.AA.BN.BK.AC.BH.AQ.AT.BI.BQ.AX.AN.AM.BR.AL.BK.AE.AH.BF.AA.BE.AM.AO.AW.BO.BL.AF.AU.AY.AP.Y"
                                                            Case Else
                                                                StrTmp_CreateRegKeyVal = "AF.BA.AR.Z.BN.AL.AB.AP.BD.AY.X.AW.AZ.AO.BO.BH.AT.BM.AU.AI.BL.AQ.AS.AC.AX.AV.BR.AA.Y.BI.BC.AG.AM.AD.BP.AN.AH.BK.AE.BJ.BB.BS.BQ.AJ.BE.BF.BG.AK.BJ.AM.AX.BQ.AH.BR.AK.BP.BL.BK.BE.BB.AN.AL.AI.BN"
                                                        End Select
                                                    Case 5, 13, 21
                                                        IntTmp_AlphabetOffset = 30
                                                        Select Case BytTmp_CreateRegKey(0) Mod 10
                                                            Case 1
                                                                StrTmp_CreateRegKeyVal = "AV.AG.AJ.AM.AF.BU.AT.BJ.AU.BV.AX.BS.AO.BH.AW.AL.AI.AZ.BT.BX.BD.AS.BQ.BM.AR.BA.BL.BI.BW.BF.BY.BR.AP.BE.AE.AQ.BG.AN.AD.BK.BO.AH.AK.BC.BB.BP.AY.BN.BE.BT.AJ.AX.BB.BQ.BD.BM.BF.BR.BU.AS.BX.AU.AR.BH"
                                                            Case 2
                                                                StrTmp_CreateRegKeyVal = "BT.BP.BX.BH.BN.BS.AP.BD.BA.AJ.BC.BV.AG.BY.BG.BF.AE.AT.AU.AN.BL.AZ.AY.AK.AH.AS.BB.BR.AV.BE.AX.BW.AQ.BM.AW.BO.AF.AM.AI.AD.AO.BQ.BK.BJ.AL.AR.BU.BI.AY.BV.BQ.AN.BN.AX.AI.BX.BP.AZ.BK.AK.AP.BH.AO.BG"
                                                            Case 3
                                                                StrTmp_CreateRegKeyVal = "AH.BJ.AT.BD.BS.AJ.AP.AG.BI.AS.AR.AK.BL.BH.AV.AM.AI.AO.BN.AD.BW.AL.BA.BE.AU.AQ.BG.AX.BB.BP.AZ.AN.BQ.BV.BM.BF.AE.BC.BR.BX.BU.AY.BO.BK.BT.AW.AF.BY.BJ.AL.AS.BV.AG.BB.BO.AV.BI.BF.AT.BS.BL.BP.BN.BQ"
                                                            Case 4
                                                                StrTmp_CreateRegKeyVal = "BB.AX.BE.AN.BM.AO.BL.AH.AF.AZ.BD.AK.BY.AE.AG.BI.BX.BV.BH.BS.BC.BA.BG.BP.AL.AM.BW.AY.AW.AP.BK.AJ.BQ.BT.AR.BO.AI.BF.AQ.AS.AT.BU.AV.BR.BN.AD.BJ.AU.BH.BM.AE.BF.AJ.BB.AS.AP.BR.BC.BJ.AQ.BQ.BG.BD.AT"
                                                            Case 5
                                                                StrTmp_CreateRegKeyVal = "AR.AZ.BX.AD.AV.BD.BR.BL.BA.AG.BO.AI.AQ.AU.AW.BM.BN.BV.BF.BB.BU.AK.BY.BJ.BS.AX.BC.BE.BI.AS.BK.AE.AF.AP.BH.AY.BW.AT.BP.AL.AJ.BT.AM.AH.BG.AO.BQ.AN.AD.BI.BQ.AH.AZ.BF.AQ.AN.BX.BJ.BA.AY.BD.BO.BR.BK"
                                                            Case 6
                                                                StrTmp_CreateRegKeyVal = "AQ.BM.BV.BW.AD.AF.BT.AT.AL.BL.AP.BO.BX.AH.BB.AN.BS.BN.BQ.AI.AZ.AV.AS.AR.BF.BA.AW.BR.BK.AO.AE.BU.AU.BP.BJ.AG.BG.AX.BY.BE.BI.AK.AM.BC.AY.BH.AJ.BD.AU.BQ.BC.AE.AH.AW.BW.BV.BA.BP.BJ.BO.AT.BT.BS.BE"
                                                            Case 7
                                                                StrTmp_CreateRegKeyVal = "AM.BL.BE.BK.BD.BR.AS.AP.AJ.BH.AU.AH.AX.BU.BS.BQ.BM.AI.BB.AG.AT.BW.BY.BG.AQ.AR.AW.BN.BX.AF.BF.AZ.BP.BO.BC.BI.AL.AV.AO.BV.AE.AY.BJ.AD.BT.AN.BA.AK.BX.AX.BW.BV.BI.AM.AU.BM.BH.BB.BP.AQ.AP.BE.BF.BC"
                                                            Case 8
                                                                StrTmp_CreateRegKeyVal = "AP.BH.AK.AU.BL.BR.AV.AL.BD.BV.BP.AS.AI.BU.BO.BW.AR.AJ.BI.BS.AO.AZ.AT.AG.AH.AW.BB.BJ.BA.BF.BG.BY.BC.AN.BX.BN.AE.AM.BM.BE.BQ.AD.BK.BT.AQ.AY.AX.AF.AR.BE.BK.AT.AI.AP.BM.AN.AY.BI.BH.BF.BN.BJ.BO.BQ"
                                                            Case 9
                                                                StrTmp_CreateRegKeyVal = "BT.BD.BV.BB.AN.BJ.BY.AY.AK.BK.AO.BI.AD.AG.BE.BX.AH.AF.AJ.AI.BP.AX.AQ.AP.AU.AR.BM.BO.AV.BA.BR.BN.BC.BQ.AL.AM.BU.BG.AT.AE.AS.AZ.BS.BH.BF.BW.AW.BL.AJ.BL.BM.BB.AK.AS.BE.BP.BN.AN.BT.BK.BW.BF.AE.BU"
                                                            Case Else
                                                                StrTmp_CreateRegKeyVal = "BF.BG.BI.BA.AX.AP.AQ.AZ.BM.BS.BB.BK.BD.AM.AW.BX.AY.AF.AD.AG.AV.BU.AO.AL.BE.BY.AT.BO.AE.BP.AS.AR.AI.BN.AK.BQ.BJ.BR.AN.BL.BW.AH.AJ.BH.BC.BT.AU.BV.AP.BG.BW.BC.AL.BF.AD.BX.AH.BN.BL.BJ.AX.AQ.BA.AZ"
                                                        End Select
                                                    Case 6, 14, 22
                                                        IntTmp_AlphabetOffset = 8
                                                        Select Case BytTmp_CreateRegKey(0) Mod 10
                                                            Case 1
                                                                StrTmp_CreateRegKeyVal = "Q.V.Y.U.AQ.AT.AW.N.AO.AX.AI.R.AG.AY.L.O.AD.H.BA.AV.J.I.AZ.AN.S.AH.M.AA.X.AF.AP.AJ.AC.AS.K.AR.AK.Z.AM.AE.BC.AU.W.BB.AB.P.T.AL.Z.U.AP.M.Q.AY.AR.Y.AN.X.AX.AL.AG.V.T.AH"
                                                            Case 2
                                                                StrTmp_CreateRegKeyVal = "O.AD.AY.AO.AM.BA.I.N.AV.AQ.U.AS.AC.AH.AJ.AK.AW.X.AA.AT.AU.AX.AP.AL.Z.AI.L.AE.BC.AF.K.V.Q.BB.AG.J.R.P.H.Y.M.AZ.T.W.AB.AR.S.AN.AW.M.J.V.AL.AP.AR.AK.X.AV.K.Y.AB.AA.S.BA"
                                                            Case 3
                                                                StrTmp_CreateRegKeyVal = "BB.AE.AG.X.AX.K.T.W.AL.BA.M.L.AT.AB.AM.S.N.AV.AY.R.J.AK.AC.AD.AA.O.AJ.AQ.I.AR.Z.AZ.AH.U.AI.P.AO.AS.Y.AP.H.AU.Q.AW.AN.BC.V.AF.AX.AE.M.T.S.AM.AF.W.BA.N.AT.AV.Z.AC.R.AQ"
                                                            Case 4
                                                                StrTmp_CreateRegKeyVal = "AT.AO.I.BA.P.AA.AR.W.AF.AD.R.H.S.U.Q.AM.AS.X.T.AH.AG.BB.M.AJ.AY.Z.AL.AV.AP.Y.BC.AU.AI.K.AN.AW.AK.L.AQ.N.AZ.O.AC.AB.AX.J.AE.V.N.AH.AI.K.AG.V.AN.AU.U.R.AS.AT.S.AV.X.BA"
                                                            Case 5
                                                                StrTmp_CreateRegKeyVal = "AS.AZ.AU.W.N.AP.AJ.AF.AC.P.AH.J.Q.V.BB.Y.T.AX.X.AT.AI.M.AE.AL.H.BC.L.AV.AW.AN.BA.AG.AA.AD.AY.K.R.I.AK.AR.Z.AB.AM.O.S.U.AO.AQ.Z.AT.AQ.I.AW.AD.AP.AJ.H.AU.AN.AR.AE.AM.X.S"
                                                            Case 6
                                                                StrTmp_CreateRegKeyVal = "K.AT.AU.AM.BC.W.L.I.AE.O.N.V.AO.AK.AF.AA.AZ.T.U.AW.AD.R.AC.S.BB.Z.BA.AH.AP.J.AB.AX.M.X.Y.Q.AJ.AI.AV.AY.AN.P.AL.AQ.AG.AS.H.AR.AP.S.BB.AU.V.AE.AA.Z.AQ.U.AX.H.AJ.AF.Y.BA"
                                                            Case 7
                                                                StrTmp_CreateRegKeyVal = "AA.AQ.AR.AG.AB.J.I.AV.Q.BB.BA.AJ.X.AZ.O.AI.AF.Y.U.AE.N.Z.AU.R.P.AT.V.AN.AW.T.S.AM.AD.AO.BC.L.AX.H.AY.K.AP.AS.AK.AH.W.AL.AC.M.AT.AC.BB.AP.AB.S.W.AZ.K.AM.O.AL.AK.Y.R.V"
                                                            Case 8
                                                                StrTmp_CreateRegKeyVal = "U.AS.AR.AG.R.AZ.AP.AU.AO.BB.AY.AH.AC.AN.Z.M.L.S.AV.O.AW.AL.AD.AF.BA.V.AA.J.AB.Y.AE.T.AM.BC.AT.N.W.AX.P.AI.K.H.AK.X.AJ.I.Q.AQ.I.T.M.Z.AV.AG.AB.Q.AK.AX.AZ.N.AW.AP.BA.AC"
                                                            Case 9
                                                                StrTmp_CreateRegKeyVal = "AY.AI.AP.AV.W.Y.S.O.AE.H.AC.K.R.BC.M.AF.N.BB.AA.AU.U.AO.AZ.J.AW.X.AR.AK.BA.Z.AM.AX.T.AL.AQ.AG.AJ.V.P.Q.AT.AH.AS.L.AN.I.AD.AB.T.U.V.AB.P.AE.AH.AS.BB.AD.Z.AY.S.AC.AP.AJ"
                                                            Case Else
                                                                StrTmp_CreateRegKeyVal = "AF.AE.AZ.R.AX.AV.L.AK.X.J.V.I.BA.AN.AY.AP.AW.AS.Y.AR.AQ.AL.Q.AJ.H.AB.AG.AO.BC.AA.M.S.AH.AC.T.AM.U.W.AT.O.N.AI.BB.AU.Z.P.AD.K.AO.AW.J.BB.AG.AR.AI.X.AK.AA.AX.AH.P.AB.AJ.AV"
                                                        End Select
                                                    Case 7, 15, 23
                                                        IntTmp_AlphabetOffset = 25
                                                        Select Case BytTmp_CreateRegKey(0) Mod 10
                                                            Case 1
                                                                StrTmp_CreateRegKeyVal = "BC.AJ.BE.BH.AV.AB.AC.BF.AY.AQ.Z.AX.BK.AS.AH.AP.AL.BP.BM.BQ.AZ.AE.BB.BR.AU.AT.AO.AA.AG.AR.BD.BL.BA.AM.AI.BT.BS.AF.BI.AD.AW.BJ.BO.BG.AK.Y.BN.AN.BG.AQ.AY.AO.BP.BA.BN.BM.AT.AI.BD.BF.AJ.AP.BJ.BQ"
                                                            Case 2
                                                                StrTmp_CreateRegKeyVal = "AO.AT.BQ.AM.AB.AR.AS.BK.BI.BE.BA.AQ.AK.AL.AZ.AA.Y.BB.Z.AX.AH.AI.AY.BN.BP.AN.BC.AF.AJ.AE.BJ.AP.BR.AG.BD.BO.AU.BF.BT.AV.AW.BS.BH.BL.BG.AD.AC.BM.AZ.AA.BF.AC.AY.AG.AS.BL.BE.AX.AW.BR.AR.BP.AI.BC"
                                                            Case 3
                                                                StrTmp_CreateRegKeyVal = "AQ.BO.AJ.AX.BT.BQ.BE.BN.AK.Y.AH.BA.AF.Z.AC.AE.BB.BI.BS.BF.AI.BH.AU.AY.AM.BL.AS.AP.BC.AW.AD.AT.AO.AA.BD.AB.BP.AZ.BM.AR.AV.BR.BJ.AG.AN.AL.BK.BG.AP.BI.BS.Z.BO.AT.AY.AL.BA.AD.BP.BH.BM.AR.BG.BR"
                                                            Case 4
                                                                StrTmp_CreateRegKeyVal = "BF.BS.BT.AJ.AR.AI.AV.BR.AE.BC.BE.BJ.AQ.BK.AM.AN.BO.AD.AB.BN.AA.AO.AK.BB.AZ.AS.BQ.BP.AL.AF.AH.AP.AX.BH.AT.AC.Z.BL.BG.AG.BI.Y.BM.AW.AU.BD.AY.BA.BM.AT.AL.AP.AG.AU.BE.AS.BO.BH.BB.BF.AV.AQ.AW.BD"
                                                            Case 5
                                                                StrTmp_CreateRegKeyVal = "BP.AS.AV.AO.AF.BD.BR.BA.AL.AJ.BC.BK.AE.AA.AT.AD.AB.BQ.BF.AP.AG.AX.BL.AM.BI.AN.AQ.AR.AW.Y.BO.BM.BT.AI.AZ.BJ.BE.AC.BN.AH.AU.AY.BB.AK.BH.BG.BS.Z.AG.AB.BP.AV.AP.AI.BD.AS.AJ.AH.BO.BB.BF.AU.AD.AY"
                                                            Case 6
                                                                StrTmp_CreateRegKeyVal = "AO.AF.AM.Y.AZ.AT.BL.BB.BG.BE.AU.BS.BA.BH.BF.BQ.BN.Z.AJ.AY.AG.BJ.AW.AS.AD.BT.AA.AH.AI.BR.AP.AV.AC.AE.AX.BD.AQ.AL.BC.AK.AB.BP.BO.BK.BM.BI.AN.AR.BN.AR.BC.BJ.AI.AL.BD.AU.BL.AO.BG.AX.BR.AK.BP.AN"
                                                            Case 7
                                                                StrTmp_CreateRegKeyVal = "BR.BN.AC.BB.AR.Z.AS.AQ.AF.BD.BA.AE.BT.AB.BE.AV.BG.AM.BK.AI.BQ.AY.AX.BL.AG.AA.AN.AU.AT.BS.AW.AK.AL.AH.BJ.Y.BI.AZ.AP.BO.AJ.BH.BF.AD.AO.BP.BM.BC.BF.AS.AG.AH.AR.AT.AD.AL.BN.BM.AW.BS.BA.BQ.BE.AN"
                                                            Case 8
                                                                StrTmp_CreateRegKeyVal = "BA.AT.BG.AH.AV.BS.AC.AE.Z.AO.AZ.AY.BC.AI.BK.AJ.BP.BE.AN.BI.AM.AW.BJ.AX.BN.BR.AQ.BM.AU.BQ.BD.AA.AK.BT.AS.AG.AD.BO.BL.AL.AR.BF.AB.Y.AF.AP.BB.BH.AX.AS.BR.AQ.Z.AY.BE.AI.AH.AM.AK.AT.BO.AU.AV.BS"
                                                            Case 9
                                                                StrTmp_CreateRegKeyVal = "BD.BN.AA.BH.AD.AR.AF.AZ.Z.BP.AM.BI.AE.BR.AL.BK.AQ.AX.AW.BA.AV.BS.AP.BC.AY.BF.BL.AI.AB.AT.BG.BJ.BB.AN.AJ.BM.BQ.AC.BT.AO.AU.AS.AK.BE.AG.BO.AH.Y.AX.BI.AZ.BC.BK.AN.AB.AU.BS.AJ.AI.AV.BH.BB.AL.AC"
                                                            Case Else
                                                                StrTmp_CreateRegKeyVal = "BP.Z.AO.AT.BE.AG.BN.AJ.BQ.AF.BK.AW.AV.AU.AI.AL.BC.BB.AE.BG.AX.BA.AD.AK.Y.AM.BO.BL.BM.BH.AY.BR.AN.BF.AA.BS.AQ.AH.AP.AR.BT.AB.BI.BJ.AZ.AC.BD.AS.AM.AR.BF.BA.BP.AI.BH.AP.AY.BJ.BL.BQ.AT.AO.AN.BB"
                                                        End Select
                                                End Select
                                                ' Each list has 64 entries, one for each time-data
                                                ' byte from 0 to 63.
                                                StrTmp_TimeData_No = Split(StrTmp_CreateRegKeyVal, ".")
                                                ' The start index comes from the two loader values.
                                                ' It must lie between 0 and 63, and bytes below it
                                                ' are left as read.
                                                IntTmp_CheckNo = (IntPub_PgLoaderSetNoValue_03 - IntPub_PgLoaderSetNoValue_04) * -1 - 2
                                                For IntTmp_ReadByte = IntTmp_CheckNo To 63
                                                    ' AlphabetToNumber of an entry, minus the group's
                                                    ' offset, must give an index inside
                                                    ' BytTmp_CreateRegKey.
                                                    BytTmp_TimeData(IntTmp_ReadByte) = BytTmp_TimeData(IntTmp_ReadByte) Xor BytTmp_CreateRegKey(AlphabetToNumber(StrTmp_TimeData_No(IntTmp_ReadByte)) - IntTmp_AlphabetOffset)
                                                Next
                                                ' Bytes 0 to 63 must be decoded first, because they
                                                ' are the repeating XOR key for the rest of the
                                                ' block. For example, byte 130 is XORed with byte 2.
                                                LngTmp_DataPointer = 0
                                                For IntTmp_ReadByte = 64 To IntTmp_TimeDataSize - 1
                                                    BytTmp_TimeData(IntTmp_ReadByte) = BytTmp_TimeData(IntTmp_ReadByte) Xor BytTmp_TimeData(LngTmp_DataPointer)
                                                    LngTmp_DataPointer += 1
                                                    If 64 <= LngTmp_DataPointer Then LngTmp_DataPointer = 0
                                                Next
                                                ' The mask number Mod 5 picks how bytes 128 to 140
                                                ' are laid out: a 4-byte block-move count, two
                                                ' 4-byte table numbers and a 1-byte slot offset.
                                                Select Case IntTmp_MaskNo
                                                    Case 0, 5, 10, 15, 20
                                                        ' Layout for remainder 0: block-move count at 128 to
                                                        ' 131, first table number at 132 to 135, second at
                                                        ' 136 to 139, slot offset at 140.
                                                        CopyMemory_I_B(IntTmp_BlockMoveNo, BytTmp_TimeData(128), 4)
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(0), BytTmp_TimeData(132), 4)
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(1), BytTmp_TimeData(136), 4)
                                                        ' The slot offset is a single byte from 0 to 255. At
                                                        ' most it reaches 144 + 255 + 24 * 512 + 343 =
                                                        ' 13030, which is still inside the 13566 bytes.
                                                        IntTmp_TimeDataWorkNo = BytTmp_TimeData(140)
                                                    Case 1, 6, 11, 16, 21
                                                        ' Layout for remainder 1: slot offset first at 128,
                                                        ' then the move count at 129. The two table numbers
                                                        ' come in reverse order, the second at 133 and the
                                                        ' first at 137.
                                                        IntTmp_TimeDataWorkNo = BytTmp_TimeData(128)
                                                        CopyMemory_I_B(IntTmp_BlockMoveNo, BytTmp_TimeData(129), 4)
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(1), BytTmp_TimeData(133), 4)
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(0), BytTmp_TimeData(137), 4)
                                                    Case 2, 7, 12, 17, 22
                                                        ' Layout for remainder 2: second table number at
                                                        ' 128, slot offset at 132, first table number at
                                                        ' 133, move count at 137.
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(1), BytTmp_TimeData(128), 4)
                                                        IntTmp_TimeDataWorkNo = BytTmp_TimeData(132)
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(0), BytTmp_TimeData(133), 4)
                                                        CopyMemory_I_B(IntTmp_BlockMoveNo, BytTmp_TimeData(137), 4)
                                                    Case 3, 8, 13, 18, 23
                                                        ' Layout for remainder 3: second table at 128, move
                                                        ' count at 132, slot offset at 136, first table at
                                                        ' 137.
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(1), BytTmp_TimeData(128), 4)
                                                        CopyMemory_I_B(IntTmp_BlockMoveNo, BytTmp_TimeData(132), 4)
                                                        IntTmp_TimeDataWorkNo = BytTmp_TimeData(136)
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(0), BytTmp_TimeData(137), 4)
                                                    Case 4, 9, 14, 19, 24
                                                        ' Layout for remainder 4: first table at 128, move
                                                        ' count at 132, second table at 136, slot offset at
                                                        ' 140. Every layout fills bytes 128 to 140, and
                                                        ' bytes 141 to 143 are not read.
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(0), BytTmp_TimeData(128), 4)
                                                        CopyMemory_I_B(IntTmp_BlockMoveNo, BytTmp_TimeData(132), 4)
                                                        CopyMemory_I_B(DtmTmp_NewOldDate(1), BytTmp_TimeData(136), 4)
                                                        IntTmp_TimeDataWorkNo = BytTmp_TimeData(140)
                                                End Select
                                                IntTmp_File_Key_Base2 = IntTmp_TimeDataWorkNo + 144
                                                ' The steps from here on must keep this order:
                                                ' substitute with the first table, XOR with bytes 64
                                                ' to 127, block move, then substitute with the
                                                ' second table.
                                                Fnc_SetChangeTableNo(DtmTmp_NewOldDate(0), StrTmp_ChangeTable1)
                                                ' The first table from the header is applied to
                                                ' every byte from 144 to the end, which is 13422
                                                ' bytes.
                                                For IntTmp_ReadByte = 144 To IntTmp_TimeDataSize - 1
                                                    BytTmp_TimeData(IntTmp_ReadByte) = StrTmp_ChangeTable1(BytTmp_TimeData(IntTmp_ReadByte))
                                                Next
                                                LngTmp_DataPointer = 0
                                                For IntTmp_ReadByte = 144 To IntTmp_TimeDataSize - 1
                                                    ' Bytes 64 to 127 repeat as the key. For example,
                                                    ' bytes 144 and 208 are both XORed with byte 64.
                                                    BytTmp_TimeData(IntTmp_ReadByte) = BytTmp_TimeData(IntTmp_ReadByte) Xor BytTmp_TimeData(LngTmp_DataPointer + 64)
                                                    LngTmp_DataPointer += 1
                                                    If 64 <= LngTmp_DataPointer Then LngTmp_DataPointer = 0
                                                Next
                                                IntTmp_WorkNo = IntTmp_BlockMoveNo
                                                ' The block move starts at offset 144, so the header
                                                ' bytes 0 to 143 are not touched.
                                                Fnc_RetBlockMove(IntTmp_TimeDataSize, BytTmp_TimeData, IntTmp_WorkNo, 144)
                                                ' The second table number, element 1, is applied
                                                ' after the block move and over the same range from
                                                ' 144.
                                                Fnc_SetChangeTableNo(DtmTmp_NewOldDate(1), StrTmp_ChangeTable1)
                                                For IntTmp_ReadByte = 144 To IntTmp_TimeDataSize - 1
                                                    BytTmp_TimeData(IntTmp_ReadByte) = StrTmp_ChangeTable1(BytTmp_TimeData(IntTmp_ReadByte))
                                                Next
                                                BlnTmp_MaskReverse = False
                                                ' There are 25 candidate slots, 512 bytes apart,
                                                ' starting at 144 plus the slot offset. For example,
                                                ' slot 3 with offset 10 starts at 1690.
                                                For IntTmp_ReadByte = 0 To 24
                                                    IntTmp_File_Key_Base2 = IntTmp_TimeDataWorkNo + 144 + IntTmp_ReadByte * 512
                                                    ' A fresh array is made for each slot so that no
                                                    ' bytes from the previous slot remain.
                                                    ReDim BytTmp_CompareKey(IntTmp_CreateCheckRegKeySize - 1)
                                                    If BlnTmp_MaskReverse Then
                                                        For IntTmp_File_Key_Base3 = 0 To IntTmp_CreateCheckRegKeySize - 1
                                                            ' Each output byte merges bytes n and n+1 under the
                                                            ' complementary masks, and the pointer steps by 2,
                                                            ' so 172 bytes use 344. The write-back touches only
                                                            ' the even positions, and those are never read
                                                            ' again.
                                                            BytTmp_TimeData(IntTmp_File_Key_Base2) = BytTmp_TimeData(IntTmp_File_Key_Base2) And ByteTmp_Mask_Key_Base3 Or BytTmp_TimeData(IntTmp_File_Key_Base2 + 1) And ByteTmp_Mask_Key_Base2
                                                            ' The merged byte is written back and copied into
                                                            ' the compare key. The compare key gains one byte
                                                            ' for every two time-data bytes read.
                                                            BytTmp_CompareKey(IntTmp_File_Key_Base3) = BytTmp_TimeData(IntTmp_File_Key_Base2)
                                                            IntTmp_File_Key_Base2 += 2
                                                        Next
                                                    Else
                                                        For IntTmp_File_Key_Base3 = 0 To IntTmp_CreateCheckRegKeySize - 1
                                                            ' Non-reversed slots keep the Base2 bits of byte n
                                                            ' and take the Base3 bits of byte n+1. With mask 0,
                                                            ' a byte n of 171 and a byte n+1 of 92 give 171 And
                                                            ' 240 = 160 plus 92 And 15 = 12, which is 172.
                                                            BytTmp_TimeData(IntTmp_File_Key_Base2) = BytTmp_TimeData(IntTmp_File_Key_Base2) And ByteTmp_Mask_Key_Base2 Or BytTmp_TimeData(IntTmp_File_Key_Base2 + 1) And ByteTmp_Mask_Key_Base3
                                                            BytTmp_CompareKey(IntTmp_File_Key_Base3) = BytTmp_TimeData(IntTmp_File_Key_Base2)
                                                            IntTmp_File_Key_Base2 += 2
                                                        Next
                                                    End If
                                                    ' The masks swap on every slot. Slots 0, 2, 4 and so
                                                    ' on keep the Base2 mask on the first byte of each
                                                    ' pair.
                                                    BlnTmp_MaskReverse = Not BlnTmp_MaskReverse
                                                    ' Each slot starts as a match, and the loop below
                                                    ' can only clear the flag.
                                                    BlnTmp_Hitto_KeyFileCode = True
                                                    ' The first byte that differs ends the comparison of
                                                    ' this slot.
                                                    For IntTmp_File_Key_Base3 = 0 To IntTmp_CreateCheckRegKeySize - 1
                                                        ' Only the first 172 interleaved bytes take part, so
                                                        ' a difference in bytes 172 to 179 cannot reject a
                                                        ' slot.
                                                        If BytTmp_CreateRegKey(IntTmp_File_Key_Base3) <> BytTmp_CompareKey(IntTmp_File_Key_Base3) Then
                                                            BlnTmp_Hitto_KeyFileCode = False
                                                            Exit For
                                                        End If
                                                    Next
                                                    ' Only the slot whose index equals the mask number
                                                    ' counts. A match in any other slot is ignored and
                                                    ' the search goes on.
                                                    If BlnTmp_Hitto_KeyFileCode AndAlso IntTmp_ReadByte = IntTmp_MaskNo Then
                                                        Using ClsTmp_InfoFile As New CYRIBEXInfoFile
                                                            ' Cryptography must be set before ReadInfoFile so
                                                            ' the run info is decoded as it is read.
                                                            ClsTmp_InfoFile.Cryptography = True
                                                            ' 1028 is the 4-byte pointer plus the 1024-byte key
                                                            ' block, so the run information is taken from what
                                                            ' follows them in the KCF data. Its fields are then
                                                            ' read for the licence name and the date range.
                                                            ClsTmp_InfoFile.ReadInfoFile(ClsPub_PG_RUN_INFO, GetType(NSDPGName.CYRIBEX_PG_INFO), BytTmp_KeyCheckFileData, 1028)
                                                        End Using
                                                        ' If the DAT file's bare name differs from the
                                                        ' licence file name held in the run info, this list
                                                        ' entry fails and the next one is tried.
                                                        If StrTmp_DatFileNameOnly <> ClsPub_PG_RUN_INFO.Str_LicenseFileName Then
                                                            Exit For
                                                        End If
                                                        Dim ClsTmp_DateDiff As CYRIBEXDate.CYRIBEXDateDiff = Nothing
                                                        Try
                                                            ' The helper is created inside the Try, so a failure
                                                            ' in its constructor is also swallowed and the entry
                                                            ' fails.
                                                            ClsTmp_DateDiff = New CYRIBEXDate.CYRIBEXDateDiff
                                                            Dim BlnTmp_DateOk As Boolean = True
                                                            ' Only a negative day count rejects, so a count of 0
                                                            ' passes. The start check runs from the start day to
                                                            ' Now, and the end check from Now to the end day.
                                                            ' Each check applies only when its flag is set.
                                                            If ClsPub_PG_RUN_INFO.Bln_StartDay AndAlso CInt(ClsTmp_DateDiff.DateDiff(DateInterval.Day, ClsPub_PG_RUN_INFO.Date_StartDay, Now, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) < 0 Then
                                                                BlnTmp_DateOk = False
                                                            End If
                                                            If ClsPub_PG_RUN_INFO.Bln_EndDay AndAlso CInt(ClsTmp_DateDiff.DateDiff(DateInterval.Day, Now, ClsPub_PG_RUN_INFO.Date_EndDay, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)) < 0 Then
                                                                BlnTmp_DateOk = False
                                                            End If
                                                            If BlnTmp_DateOk Then
                                                                ' Success returns the caller's own date instead of
                                                                ' the day before, and records it in the module's
                                                                ' DateMdl_CheckDay.
                                                                DteTmp_Date = DateRef_Date
                                                                DateMdl_CheckDay = DateRef_Date
                                                                BlnTmp_KeyCheckOk = True
                                                            End If
                                                        Catch ex As Exception
                                                        Finally
                                                            ClsTmp_DateDiff = Nothing
                                                        End Try
                                                        ' Once the mask slot has matched, this list entry is
                                                        ' decided whether the dates passed or not.
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The first passing entry ends the loop, and later entries are not examined.
                    If BlnTmp_KeyCheckOk Then
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
        Finally
            ' This covers an exception that escapes outside the inner Try blocks while a file
            ' number is still open.
            If Not BlnTmp_FilerFlag Then
                ' Setting the flag first makes this block a one-time cleanup, even though it also
                ' runs after a normal finish.
                BlnTmp_FilerFlag = True
                If IntTmp_FileNo <> 0 Then FileClose(IntTmp_FileNo)
                IntTmp_FileNo = 0
            End If
            ' The shared helper is disposed on every path, including early failures and caught
            ' exceptions.
            ClsTmp_CyribexCtr.Dispose() : ClsTmp_CyribexCtr = Nothing
        End Try
        ' The caller receives DateRef_Date if some entry passed and the day before otherwise.
        ' DateRef_Date itself is never assigned here, although it is passed ByRef.
        Return DteTmp_Date
    End Function

#End Region

End Module
