' Prepares protect keys by pushing four registry-key buffers through byte-substitution tables,
' then through DataRoll, BlockMove and, for the first key, AGBitChange2, appending a 4-byte
' integer after each stage. It also converts between characters and six-bit values of the Base64
' alphabet. GetInputRegKeyToChange depends on the caller's length array IntRef_RegKeyLen, which
' grows by 8 per key. It fills IntRef_SetDataTableNo with the first-stage table number of each
' key, and the second stage reads those numbers back to build each key's final suffix. The two
' Base64 helpers stand apart from it.
Option Strict Off
Option Explicit On
Module Mdl_Algorithm17

    '----------------------------------------------------------------
    '           アルゴリズムにもとづき，プロテクトキーを用意する
    '
    '   INPUT   : IntRef_ProgramSerialNo       プログラムシリアル番号
    '           : ByteRef_SourceRegKey()       プロテクトキー
    '           : ByteRef_RegKeyDummyBuff()    ダミーデータ
    '           : IntRef_RegKeyLen()           入力のレジストリーキー長
    '           : ByteRef_RegKey1()            入力の置き換え前第１レジストリーキー
    '           : ByteRef_RegKey2()            入力の置き換え前第２レジストリーキー
    '           : ByteRef_RegKey3()            入力の置き換え前第３レジストリーキー
    '           : ByteRef_RegKey4()            入力の置き換え前第４レジストリーキー
    '
    '   OUTPUT  : IntRef_SetDataTableNo()      置き換えテーブルNO
    '           : ByteRef_ChangeTable()        置き換えテーブル
    '           : ByteRef_RegKey1()            出力の置き換え後第１レジストリーキー
    '           : ByteRef_RegKey2()            出力の置き換え後第２レジストリーキー
    '           : ByteRef_RegKey3()            出力の置き換え後第３レジストリーキー
    '           : ByteRef_RegKey4()            出力の置き換え後第４レジストリーキー
    '           : ByteRef_SSourceRegKey()      比較用プロテクトキー
    '           : RTN                          TRUE  : 正常終了
    '                                          FALSE : エラー
    '
    '----------------------------------------------------------------
    Public Function GetInputRegKeyToChange(ByRef IntRef_ProgramSerialNo As Integer, ByRef ByteRef_SourceRegKey() As Byte, ByRef ByteRef_SSourceRegKey() As Byte, ByRef ByteRef_RegKeyDummyBuff() As Byte, ByRef IntRef_RegKeyLen() As Integer, ByRef ByteRef_RegKey1() As Byte, ByRef ByteRef_RegKey2() As Byte, ByRef ByteRef_RegKey3() As Byte, ByRef ByteRef_RegKey4() As Byte, ByRef IntRef_SetDataTableNo() As Integer, ByRef ByteRef_ChangeTable() As Byte) As Boolean

        ' ｴﾗｰ時の処理ﾙｰﾁﾝ名の設定
        On Error GoTo ErrorSkip

        Dim Wk_int_No As Integer                '/* ワーク                       */
        Dim Wk_int_I As Integer                 '/* カウンタ                     */
        Dim Wk_int_Method_No As Integer         '/* メソッド番号                 */
        Dim Wk_int_Loop As Integer              '/* ローテイト時のループNO       */
        Dim Wk_int_ChangeTableNo As Integer     '/* 置き換えテーブルNO           */

        '/* 検索プロテクトキーバックアップ */
        ReDim ByteRef_SSourceRegKey(ByteRef_SourceRegKey.Length - 1)
        ' Keeps an unaltered copy of the source key in ByteRef_SSourceRegKey for later comparison,
        ' before the source is read to build the second key.
        ByteRef_SourceRegKey.CopyTo(ByteRef_SSourceRegKey, 0)

        Wk_int_Method_No = 2
        Wk_int_Loop = 0
        ' Derives a digit 0 to 9 from the first two dummy bytes and stores it back into the dummy
        ' buffer; for example, bytes 7 and 8 give (7+8) Mod 10 = 5, which selects the table for
        ' the first key.
        ByteRef_RegKeyDummyBuff(2) = ((CInt(ByteRef_RegKeyDummyBuff(0)) + CInt(ByteRef_RegKeyDummyBuff(1))) Mod 10)
        Wk_int_No = (ByteRef_RegKeyDummyBuff(2) Mod 10)

        '/* Change Table No. Get */
        Wk_int_ChangeTableNo = Wk_int_No
        ' ByteRef_ChangeTable is then used as a lookup indexed by each key byte, so a byte value
        ' beyond its end raises an error and the function returns False.
        Call Fnc_GetChangeTableNo(Wk_int_ChangeTableNo, ByteRef_ChangeTable)

        '/* Change Regist */
        ReDim ByteRef_RegKey1(CInt(IntRef_RegKeyLen(0) + 3))
        ' The array has Len+4 slots; the four at Len to Len+3 receive the table number right after
        ' this loop.
        For Wk_int_I = 0 To CInt(IntRef_RegKeyLen(0) - 4)
            ByteRef_RegKey1(Wk_int_I) = CByte(ByteRef_ChangeTable(ByteRef_RegKey1(Wk_int_I)))
        Next Wk_int_I

        '/* Set Table No ( Add Subtable No)*/
        Call Mdl_API.CopyMemory_B_I(ByteRef_RegKey1(IntRef_RegKeyLen(0)), Wk_int_ChangeTableNo, 4)
        ' Slot 0 belongs to key 1, slot 1 to key 3, slot 2 to key 2 and slot 3 to key 4; the
        ' suffix stage reads them with this same pairing.
        IntRef_SetDataTableNo(0) = Wk_int_ChangeTableNo
        ' The recorded length now includes the 4-byte table number.
        IntRef_RegKeyLen(0) = CInt(IntRef_RegKeyLen(0) + 4)

        Call Mdl_API.CopyMemory_I_B(Wk_int_No, ByteRef_RegKey3(36), 4)

        ' Abs before Mod keeps the table number in 0 to 9 whatever the sign of Wk_int_No; for
        ' example, -23 gives 3.
        Wk_int_No = (System.Math.Abs(Wk_int_No) Mod 10)
        '/* Change Table No. Get */
        Wk_int_ChangeTableNo = Wk_int_No
        Call Fnc_GetChangeTableNo(Wk_int_ChangeTableNo, ByteRef_ChangeTable)

        ReDim ByteRef_RegKey3(CInt(IntRef_RegKeyLen(2) + 3))
        For Wk_int_I = 0 To CInt(IntRef_RegKeyLen(2) - 4)
            ByteRef_RegKey3(Wk_int_I) = CByte(ByteRef_ChangeTable(ByteRef_RegKey3(Wk_int_I)))
        Next Wk_int_I

        '/* Set Table No ( Add Subtable No)*/
        Call Mdl_API.CopyMemory_B_I(ByteRef_RegKey3(IntRef_RegKeyLen(2)), Wk_int_ChangeTableNo, 4)
        IntRef_SetDataTableNo(1) = Wk_int_ChangeTableNo
        IntRef_RegKeyLen(2) = CInt(IntRef_RegKeyLen(2) + 4)

        ' The table number for key 2 comes from GetRndNo(4) rather than from a dummy byte.
        Wk_int_No = Mdl_ProgramRegKeyCheck.GetRndNo(4)

        '/* Change Table No. Get */
        Wk_int_ChangeTableNo = Wk_int_No
        Call Fnc_GetChangeTableNo(Wk_int_ChangeTableNo, ByteRef_ChangeTable)

        '/* Change Regist */
        ReDim ByteRef_RegKey2(CInt(IntRef_RegKeyLen(1) + 3))
        ' Key 2 is built from the source protect key instead of its own buffer and covers all Len
        ' bytes, not Len-3.
        For Wk_int_I = 0 To CInt(IntRef_RegKeyLen(1) - 1)
            ByteRef_RegKey2(Wk_int_I) = CByte(ByteRef_ChangeTable(ByteRef_SourceRegKey(Wk_int_I)))
        Next Wk_int_I

        '/* Set Table No ( Add Subtable No)*/
        Call Mdl_API.CopyMemory_B_I(ByteRef_RegKey2(IntRef_RegKeyLen(1)), Wk_int_ChangeTableNo, 4)
        IntRef_SetDataTableNo(2) = Wk_int_ChangeTableNo
        IntRef_RegKeyLen(1) = CInt(IntRef_RegKeyLen(1) + 4)

        ' Key 4 takes its table from dummy byte 4; the same byte is read again for its suffix
        ' below.
        Wk_int_No = CLng(ByteRef_RegKeyDummyBuff(4)) Mod 10

        '/* Change Table No. Get */
        Wk_int_ChangeTableNo = Wk_int_No
        Call Fnc_GetChangeTableNo(Wk_int_ChangeTableNo, ByteRef_ChangeTable)

        '/* Change Regist */
        ReDim ByteRef_RegKey4(CInt(IntRef_RegKeyLen(3) + 3))
        For Wk_int_I = 0 To CInt(IntRef_RegKeyLen(3) - 1)
            ByteRef_RegKey4(Wk_int_I) = CByte(ByteRef_ChangeTable(ByteRef_RegKey4(Wk_int_I)))
        Next Wk_int_I

        '/* Set Table No ( Add Subtable No)*/
        Call Mdl_API.CopyMemory_B_I(ByteRef_RegKey4(IntRef_RegKeyLen(3)), Wk_int_ChangeTableNo, 4)
        IntRef_SetDataTableNo(3) = Wk_int_ChangeTableNo
        IntRef_RegKeyLen(3) = CInt(IntRef_RegKeyLen(3) + 4)

        '/* 前処理 */

        Call Mdl_API.CopyMemory_I_B(Wk_int_No, ByteRef_RegKey1(36), 4)
        Wk_int_No = (System.Math.Abs(Wk_int_No) Mod 10)

        ' In the second stage every key is rolled with loop 0 and method 2, then block-moved by a
        ' number; key 1 also gets AGBitChange2, with the same array as source and target.
        Call DataRoll(Wk_int_Loop, Wk_int_Method_No, IntRef_RegKeyLen(0), ByteRef_RegKey1)
        Call BlockMove(IntRef_RegKeyLen(0), ByteRef_RegKey1, Wk_int_No, 0)
        Call AGBitChange2(ByteRef_RegKey1, ByteRef_RegKey1)

        ' ReDim Preserve keeps the transformed bytes and adds four slots at the current length for
        ' the suffix.
        ReDim Preserve ByteRef_RegKey1(CInt(IntRef_RegKeyLen(0) + 3))

        ' The suffix is the first-stage table number times 5, plus the second-stage number, plus
        ' the serial; for example, table 3, number 4 and serial 100 give 15+4+100 = 119. An
        ' Integer overflow here ends in False.
        Call Mdl_API.CopyMemory_B_I(ByteRef_RegKey1(IntRef_RegKeyLen(0)), CInt((IntRef_SetDataTableNo(0) * 5) + Wk_int_ChangeTableNo + IntRef_ProgramSerialNo), 4)
        IntRef_RegKeyLen(0) = CInt(IntRef_RegKeyLen(0) + 4)

        Call DataRoll(Wk_int_Loop, Wk_int_Method_No, IntRef_RegKeyLen(1), ByteRef_RegKey2)

        ' The second-stage number for key 2 is drawn from GetRndNo(4) again rather than from the
        ' dummy buffer.
        Wk_int_No = Mdl_ProgramRegKeyCheck.GetRndNo(4)
        Wk_int_ChangeTableNo = Wk_int_No

        Call BlockMove(IntRef_RegKeyLen(1), ByteRef_RegKey2, Wk_int_No, 0)

        ReDim Preserve ByteRef_RegKey2(CInt(IntRef_RegKeyLen(1) + 3))
        ' Key 2 pairs with slot 2, where its first-stage table number was stored.
        Call Mdl_API.CopyMemory_B_I(ByteRef_RegKey2(IntRef_RegKeyLen(1)), CInt((IntRef_SetDataTableNo(2) * 5) + Wk_int_ChangeTableNo + IntRef_ProgramSerialNo), 4)
        IntRef_RegKeyLen(1) = CInt(IntRef_RegKeyLen(1) + 4)

        Call DataRoll(Wk_int_Loop, Wk_int_Method_No, IntRef_RegKeyLen(2), ByteRef_RegKey3)

        ' The second-stage number for key 3 is dummy byte 3 Mod 10.
        Wk_int_No = CLng(ByteRef_RegKeyDummyBuff(3)) Mod 10
        Wk_int_ChangeTableNo = Wk_int_No

        Call BlockMove(IntRef_RegKeyLen(2), ByteRef_RegKey3, Wk_int_No, 0)

        ReDim Preserve ByteRef_RegKey3(CInt(IntRef_RegKeyLen(2) + 3))
        ' Key 3 pairs with slot 1 of the table-number array.
        Call Mdl_API.CopyMemory_B_I(ByteRef_RegKey3(IntRef_RegKeyLen(2)), CInt((IntRef_SetDataTableNo(1) * 5) + Wk_int_ChangeTableNo + IntRef_ProgramSerialNo), 4)
        IntRef_RegKeyLen(2) = CInt(IntRef_RegKeyLen(2) + 4)

        Call DataRoll(Wk_int_Loop, Wk_int_Method_No, IntRef_RegKeyLen(3), ByteRef_RegKey4)

        ' Because dummy byte 4 is reused, this number equals the first-stage table of key 4, so
        ' its suffix is table*6 + serial; for example, table 2 and serial 100 give 112.
        Wk_int_No = CLng(ByteRef_RegKeyDummyBuff(4)) Mod 10
        Wk_int_ChangeTableNo = Wk_int_No

        Call BlockMove(IntRef_RegKeyLen(3), ByteRef_RegKey4, Wk_int_No, 0)

        ReDim Preserve ByteRef_RegKey4(CInt(IntRef_RegKeyLen(3) + 3))
        Call Mdl_API.CopyMemory_B_I(ByteRef_RegKey4(IntRef_RegKeyLen(3)), CInt((IntRef_SetDataTableNo(3) * 5) + Wk_int_ChangeTableNo + IntRef_ProgramSerialNo), 4)
        IntRef_RegKeyLen(3) = CInt(IntRef_RegKeyLen(3) + 4)

        ' True is reached only when every step ran without raising an error.
        GetInputRegKeyToChange = True

        Exit Function
ErrorExit:
        Exit Function
' Any runtime error lands here; the result becomes False, and the ByRef arrays keep whatever
' partial changes were already made.
ErrorSkip:
        GetInputRegKeyToChange = False
        Resume ErrorExit
    End Function

    Private Const CstIntMdl_CreateCheckRegKeySize As Integer = 172
    Const CstIntMdl_DebugNo As Integer = 1

    Private IntMdl_Algorithm As Integer                     ' アルゴリズム

    Public IntPub_Algorithm As Integer                      ' アルゴリズム

    '----------------------------------------------------------------
    '       文字からU2キー符号を作成する
    '
    '   INPUT   : StrRef_String      文字
    '           : ByteRef_No         キー符号
    '
    '----------------------------------------------------------------
    Public Function Fnc_GetNoBase64(ByRef StrRef_String As String, ByRef ByteRef_No As Byte) As Boolean
        Dim Wk_cbyte_No As Byte

        ' ｴﾗｰ時の処理ﾙｰﾁﾝ名の設定
        On Error GoTo ErrorSkip

        ' Maps a Base64 alphabet character to its value: A-Z to 0-25, a-z to 26-51, 0-9 to 52-61,
        ' '+' to 62 and '/' to 63; for example, 'c' gives 99-97+26 = 28. Any other character,
        ' including '=', leaves the value at 0 and still returns True.
        Select Case StrRef_String
            Case "A" To "Z"
                Wk_cbyte_No = CByte(Asc(StrRef_String) - Asc("A"))
            Case "a" To "z"
                Wk_cbyte_No = CByte(Asc(StrRef_String) - Asc("a") + 26)
            Case "0" To "9"
                Wk_cbyte_No = CByte(Asc(StrRef_String) - Asc("0") + 52)
            Case "+"
                Wk_cbyte_No = CByte(62)
            Case "/"
                Wk_cbyte_No = CByte(63)
        End Select
        ByteRef_No = Wk_cbyte_No

        Fnc_GetNoBase64 = True
        Exit Function

ErrorExit:
        Exit Function
ErrorSkip:
        Fnc_GetNoBase64 = False
        Resume ErrorExit

    End Function

    '----------------------------------------------------------------
    '       U2キー符号から文字を作成する
    '
    '   INPUT   : IntRef_No          キー符号
    '
    '   OUTPUT  : STR                文字
    '
    '----------------------------------------------------------------
    Public Function Fnc_GetBase64Code(ByRef IntRef_No As Integer) As String
        ' ｴﾗｰ時の処理ﾙｰﾁﾝ名の設定
        On Error GoTo ErrorSkip

        Dim Str_AsStr As String = Nothing

        ' Does the reverse of Fnc_GetNoBase64 and also maps 64 to the '=' padding character; for
        ' example, 27 gives Chr(97+1) = "b". Values outside 0 to 64 leave the result as Nothing.
        Select Case IntRef_No
            Case 0 To 25
                Str_AsStr = Chr(Asc("A") + IntRef_No)
            Case 26 To 51
                Str_AsStr = Chr(Asc("a") + IntRef_No - 26)
            Case 52 To 61
                Str_AsStr = Chr(Asc("0") + IntRef_No - 52)
            Case 62
                Str_AsStr = Chr(Asc("+"))
            Case 63
                Str_AsStr = Chr(Asc("/"))
            Case 64
                Str_AsStr = Chr(Asc("="))
        End Select

        Fnc_GetBase64Code = Str_AsStr

        Exit Function

ErrorExit:
        Exit Function
ErrorSkip:
        ' The error path returns an empty string, which differs from the Nothing returned for
        ' out-of-range values.
        Fnc_GetBase64Code = ""
        Resume ErrorExit

    End Function

End Module
