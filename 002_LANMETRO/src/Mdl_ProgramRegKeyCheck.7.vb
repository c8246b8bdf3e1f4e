' Generates a random registration code and draws it onto a PictureBox, and supplies byte
' utilities: an 8-byte block permutation with an inverse, a hand-written Base64 encoder and
' decoder, distinct random byte generation, array bound queries and UTF-16 string-to-byte
' conversion. Fnc_SetRegNo2 picks a code length and sizes the shared IntPub_RegKey array. It then
' calls Fnc_GetRegKey, which calls Fnc_GetChar for each position to fill that array and to build
' the same code as a string. Drawing relies on the shared TypeMdl_FontInfo record being set before
' each PicPrintTextString call. Each function wraps its body in Try...Catch and reports failure
' through its return value.
Option Strict Off
Option Explicit On

Partial Module Mdl_ProgramRegKeyCheck

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_SetRegNo2
    '
    ' Description  : 登録コードを作成してピクチャボックスに表示する関数
    '
    ' Parameter: CtrlPara_Pic           :ピクチャボックス
    '
    ' Return Value: 成功:True 失敗:False
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Fnc_SetRegNo2(ByRef CtrlPara_Pic As PictureBox) As Boolean
        ' BlnRtn becomes True only after the whole drawing sequence has run, so any exception
        ' caught below makes the function return False.
        Dim BlnRtn As Boolean
        Fnc_SetRegNo2 = False
        Try
            Dim StrSetData As String
            Dim IntX As Integer
            Dim IntY As Integer

            '文字設定
            Dim StrRegKeyString As String
            Dim IntNewRegKeyLen As Integer
            Dim IntCopyNo As Integer
            Dim IntWork As Integer
            Dim StrOneKey As String

            ' The shared font record is rewritten before each group of PicPrintTextString calls: a
            ' 15-point bold heading, then 11-point instruction lines, then a 13-point label.
            With TypeMdl_FontInfo
                .Str_FontName = "ＭＳ 明朝"
                .Bln_Bold = True
                .Int_Size = 15
            End With

            ' Positions are fixed pixel offsets inside the picture box: IntX stays 5 for the intro
            ' lines and only IntY moves down (5, 34, 54, 91).
            IntX = 5
            IntY = 5
            StrSetData = "ご利用ありがとうございます。"
            PicPrintTextString(CtrlPara_Pic, IntX, IntY, StrSetData, System.Drawing.Brushes.Black)

            With TypeMdl_FontInfo
                .Str_FontName = "ＭＳ 明朝"
                .Bln_Bold = False
                .Int_Size = 11
            End With

            StrSetData = "登録コードの入力確認を行います。"
            IntY = 34
            PicPrintTextString(CtrlPara_Pic, IntX, IntY, StrSetData, System.Drawing.Brushes.Black)

            StrSetData = "表示されている登録コードを入力し、＜登録＞を押してください。"
            IntY = 54
            PicPrintTextString(CtrlPara_Pic, IntX, IntY, StrSetData, System.Drawing.Brushes.Black)

            With TypeMdl_FontInfo
                .Str_FontName = "ＭＳ 明朝"
                .Bln_Bold = False
                .Int_Size = 13
            End With

            StrSetData = "登録コード"
            IntY = 91
            PicPrintTextString(CtrlPara_Pic, IntX, IntY, StrSetData, System.Drawing.Brushes.Black)

            ' Int(Rnd() * 15) yields 0 to 14 and anything below 10 is drawn again, so the code is
            ' 10 to 14 characters long.
            Do
                IntNewRegKeyLen = Int(Rnd() * 15)
            Loop While IntNewRegKeyLen < 10
            ' IntPub_RegKey must be sized before Fnc_GetRegKey runs, because that function writes
            ' one character code into every index from 0 to length - 1 of the shared array.
            IntPub_RegKey2Len = IntNewRegKeyLen
            ReDim IntPub_RegKey(IntPub_RegKey2Len - 1)
            Call Fnc_GetRegKey(IntPub_RegKey2Len, StrRegKeyString)
            With TypeMdl_FontInfo
                .Str_FontName = "ＭＳ 明朝"
                .Bln_Bold = True

                .Int_Size = 20
                ' RGB(255, 0, 0) packs red into the low byte, giving 255, so the stored color
                ' string is "&HFF".
                .Str_ForeColor = "&H" & Hex(RGB(255, 0, 0))
            End With

            IntY = 120
            IntX = 20
            Do
                IntCopyNo = Int(Rnd() * 4)
            Loop Until IntCopyNo = 2 OrElse IntCopyNo = 3 OrElse IntCopyNo = 4
            ' Each character is drawn on its own in a Gothic face at IntY 120, starting at IntX
            ' 20, so the spacing can vary from character to character.
            For IntWork = 0 To IntPub_RegKey2Len - 1
                StrOneKey = Mid(StrRegKeyString, IntWork + 1, 1)
                TypeMdl_FontInfo.Int_Angle = 0

                TypeMdl_FontInfo.Str_FontName = "ＭＳ ゴシック"
                Call PicPrintTextString(CtrlPara_Pic, IntX, IntY, StrOneKey, System.Drawing.Brushes.Red)
                ' Int(Rnd() * 4) yields 0 to 3 and the loop rejects 0, so each step adds 1 to 3
                ' pixels to the 25-pixel advance. For example, the first character at X 20 with
                ' IntCopyNo 2 puts the second at 47.
                Do
                    IntCopyNo = Int(Rnd() * 4)
                Loop Until IntCopyNo >= 1 And IntCopyNo <= 4
                IntX = IntX + 25 + IntCopyNo
            Next
            TypeMdl_FontInfo.Int_Angle = 0
            ' Refresh repaints the control so that the text drawn above becomes visible.
            CtrlPara_Pic.Refresh()
            BlnRtn = True
        Catch ExceptionErr As Exception
        End Try
        Fnc_SetRegNo2 = BlnRtn
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_GetDimInfo
    '
    ' Description  : 配列の添え字の最小値と最大値を取得する関数
    '
    ' Parameter: StrRef_Dim         :配列
    '             IntRef_Min        :添え字の最小値
    '             IntRef_Max        :添え字の最大値
    '
    ' Return Value: 成功:True 失敗:False
    '----------------------------------------------------------------------------------------------------------------------
    Private Function Fnc_GetDimInfo(ByRef StrRef_Dim() As String, ByRef IntRef_Min As Integer, ByRef IntRef_Max As Integer) As Boolean
        Dim BlnRtn As Boolean
        Fnc_GetDimInfo = False
        Try
            ' If the array is Nothing, LBound throws and the Catch reports 0 and 0 with False. An
            ' empty array instead gives 0 and -1 and returns True.
            IntRef_Min = LBound(StrRef_Dim)
            IntRef_Max = UBound(StrRef_Dim)
            BlnRtn = True
        Catch ExceptionErr As Exception
            IntRef_Min = 0
            IntRef_Max = 0
        End Try
        Fnc_GetDimInfo = BlnRtn
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_GetAsc
    '
    ' Description  : キャラクター変数からアスキーコードを変換する関数
    '
    ' Parameter: StrRef_Char   :キャラクター変数
    '             IntRef_No      :文字の位置
    '
    ' Return Value: 成功:アスキーコード 失敗:0
    '----------------------------------------------------------------------------------------------------------------------
    Private Function Fnc_GetAsc(ByRef StrRef_Char As String, Optional ByRef IntRef_No As Integer = 0) As Integer
        Fnc_GetAsc = 0
        Try
            Dim StrSelect As String

            StrSelect = StrRef_Char
            ' The default IntRef_No of 0 selects the first character; any other value is a 1-based
            ' position passed to Mid. A position past the end yields an empty string and so a
            ' result of 0, which means 0 stands for both "no character" and failure. A negative
            ' position makes Mid raise, and the Catch leaves 0.
            If IntRef_No = 0 Then
                If Not String.IsNullOrEmpty(StrSelect) Then
                    StrSelect = Left(StrSelect, 1)
                End If
            Else
                If Not String.IsNullOrEmpty(StrSelect) Then
                    StrSelect = Mid(StrSelect, IntRef_No, 1)
                End If
            End If

            If String.IsNullOrEmpty(StrSelect) = True Then
                Fnc_GetAsc = 0
            Else
                ' Asc works through the current ANSI code page, so characters outside ASCII return
                ' code-page values rather than 7-bit codes.
                Fnc_GetAsc = Asc(StrSelect)
            End If
        Catch ExceptionErr As Exception
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_GetRegKey
    '
    ' Description  : 登録キーを設定する関数
    '
    ' Parameter: IntRef_KeySize     :キーサイズ
    '             StrRef_Key        :キーを格納する文字列
    '
    ' Return Value: 成功:TRUE 失敗:FALSE
    '----------------------------------------------------------------------------------------------------------------------
    Private Function Fnc_GetRegKey(ByRef IntRef_KeySize As Integer, ByRef StrRef_Key As String) As Boolean

        Fnc_GetRegKey = False
        Try
            Dim BlnNumOrChar As Boolean
            Dim IntWork As Integer
            Dim StrRegKeyString As String
            Dim IntKeyCountNo As Integer
            Dim IntCount As Integer

            ' Int(Rnd() * 100) yields 0 to 99, and the values 0 to 50 choose digits, so the code
            ' starts with a digit run in 51 of 100 cases.
            If 50 >= Int(Rnd() * 100) Then
                BlnNumOrChar = True
            Else
                BlnNumOrChar = False
            End If

            ' The run length is 2 or 3. The results 0 and 1 of Mod 4 are turned into 3, so with
            ' 1000 equally likely draws a length of 3 is chosen in three cases out of four.
            IntKeyCountNo = Int(Rnd() * 1000) Mod 4
            Select Case IntKeyCountNo
                Case 2, 3
                Case Else
                    IntKeyCountNo = 3
            End Select

            IntCount = 0
            StrRegKeyString = vbNullString
            ' Every index 0 to IntRef_KeySize - 1 of IntPub_RegKey is written, so the caller must
            ' size it first. The kind flips after each run: with a run length of 2 and a digit
            ' start, the kinds go digit, digit, letter, letter, digit, and so on.
            For IntWork = 0 To IntRef_KeySize - 1
                ' The character code is stored in the shared array and turned back with Chr, so
                ' the array and the returned string hold the same characters.
                IntPub_RegKey(IntWork) = Asc(Fnc_GetChar(BlnNumOrChar))
                StrRegKeyString = StrRegKeyString & Chr(IntPub_RegKey(IntWork))

                IntCount = IntCount + 1
                If IntCount >= IntKeyCountNo Then
                    BlnNumOrChar = Not BlnNumOrChar
                    IntCount = 0
                End If
            Next IntWork
            ' StrRef_Key is assigned only after the loop finishes, so on an exception the caller's
            ' string is left as it was and the result stays False.
            StrRef_Key = StrRegKeyString
            Fnc_GetRegKey = True
        Catch ExceptionErr As Exception
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_GetChar
    '
    ' Description  : ランダムな数字または英字を１文字取得する関数
    '
    ' Parameter: BlnRef_NoOrABC     :True:数字 False:英字
    '
    ' Return Value: 成功:文字 失敗:Nothing
    '----------------------------------------------------------------------------------------------------------------------
    Private Function Fnc_GetChar(ByRef BlnRef_NoOrABC As Boolean) As String
        Fnc_GetChar = vbNullString
        Try
            Dim IntRndNo As Integer
            ' True asks for a digit and False asks for a lowercase letter.
            If BlnRef_NoOrABC = True Then
                Do
                    ' Int(Rnd() * 10) yields 0 to 9 and the loop rejects 0 and 1, so the digit is
                    ' '2' to '9', made by offsetting from Asc("0").
                    IntRndNo = Int(Rnd() * 10)
                Loop While IntRndNo < 2 OrElse IntRndNo > 9
                Fnc_GetChar = Chr(Asc("0") + IntRndNo)
            Else
                Do
                    ' Int(Rnd() * 25) yields 0 to 24, so 'z' never appears. The accepted list
                    ' leaves out 8, 11, 14 and 16, which are 'i', 'l', 'o' and 'q', so letters
                    ' come from 21 of the lowercase letters; for example, 9 gives 'j'.
                    IntRndNo = Int(Rnd() * 25)
                    Select Case IntRndNo
                        Case 0 To 7, 9, 10, 12, 13, 15, 17 To 24
                            Exit Do
                    End Select
                Loop
                Fnc_GetChar = Chr(Asc("a") + IntRndNo)
            End If
        Catch ExceptionErr As Exception
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_RetBlockMove
    '
    ' Description  : ブロック移動したデータを元に戻す
    '
    ' Parameter: IntRef_DataSize    :データサイズ
    '             ByteRef_Data      :データ配列のポインタ
    '             IntRef_MoveNo     :ブロック移動バターンＮｏ
    '             IntRef_Offset     :オフセット
    '
    ' Return Value: 成功:True 失敗: False
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Fnc_RetBlockMove(ByRef IntRef_DataSize As Integer, ByRef ByteRef_Data() As Byte, ByRef IntRef_MoveNo As Integer, Optional ByRef IntRef_Offset As Integer = 0) As Boolean
        Fnc_RetBlockMove = False
        Try
            Dim ByteBuf() As Byte
            Dim ByteBlock() As Byte
            Dim IntDataSize As Integer
            Dim IntRest As Integer
            Dim IntSearch As Integer
            Dim StrMovePattern As String
            Dim StrMoveCode() As String
            Dim IntMoveCode(7) As Integer
            Dim IntCount As Integer

            ' The input is copied so the permutation reads from an unchanged source while it
            ' builds a separate output. ByteBuf takes the array's real length, which may be larger
            ' than IntRef_DataSize.
            ReDim ByteBuf(ByteRef_Data.Length - 1)
            ByteRef_Data.CopyTo(ByteBuf, 0)

            ' 現セクターのブロックサイズの算出
            IntDataSize = IntRef_DataSize
            ' The working size is rounded up to a multiple of 8. For example, a size of 13 leaves
            ' a remainder of 5 and becomes 16; ReDim Preserve fills the three new bytes with zero.
            IntRest = IntRef_DataSize Mod 8
            If IntRest <> 0 Then
                IntDataSize = IntRef_DataSize + (8 - IntRest)
                ReDim Preserve ByteBuf(IntDataSize - 1)
            End If

            ' ブロック移動の為の領域確保
            ReDim ByteBlock(IntDataSize - 1)

            ' ブロック移動パターンの設定
            Select Case IntRef_MoveNo
                ' Each pattern holds the letters j to q once each, and each letter's distance from
                ' 'j' is the source position inside a block. For a given number this table undoes
                ' BlockMove: here case 1 is [6,2,0,4,5,3,7,1] and BlockMove's case 1 is
                ' [2,7,1,5,3,4,0,6], and the Case Else pair matches the same way. Numbers outside
                ' 1 to 9 all use Case Else.
                Case 1
                    StrMovePattern = "p|l|j|n|o|m|q|k"
                Case 2
                    StrMovePattern = "p|l|o|k|j|n|q|m"
                Case 3
                    StrMovePattern = "l|p|m|k|o|j|q|n"
                Case 4
                    StrMovePattern = "n|l|m|o|q|k|j|p"
                Case 5
                    StrMovePattern = "o|j|m|q|k|p|l|n"
                Case 6
                    StrMovePattern = "o|p|m|k|j|q|l|n"
                Case 7
                    StrMovePattern = "n|p|l|j|q|m|k|o"
                Case 8
                    StrMovePattern = "n|p|j|l|o|q|m|k"
                Case 9
                    StrMovePattern = "k|m|n|l|p|j|q|o"
                Case Else
                    StrMovePattern = "k|j|m|n|q|l|p|o"
            End Select

            ' ブロック移動のパターンセット
            StrMoveCode = Split(StrMovePattern, "|")
            ' パターンをアスキーコードに変換し順番を整数に変える。
            For IntCount = 0 To 7
                ' Subtracting Asc("j") maps 'j' to 'q' onto 0 to 7; for example, "p" gives 112 -
                ' 106 = 6.
                IntMoveCode(IntCount) = Asc(StrMoveCode(IntCount)) - Asc("j")
            Next IntCount

            ' With a nonzero offset, bytes 0 through IntRef_Offset are copied unchanged. Byte
            ' IntRef_Offset is then overwritten when the first block, which starts at that offset,
            ' is processed.
            If IntRef_Offset <> 0 Then
                For IntSearch = 0 To IntRef_Offset ' オフセットまでデータ移設
                    ByteBlock(IntSearch) = ByteRef_Data(IntSearch)
                Next IntSearch
            End If
            ' Data Key Set By Block 8bit
            For IntSearch = IntRef_Offset To IntDataSize - 1 Step 8
                ' For block start b, output[b + i] = input[b + code[i]]. Each pass touches b to b
                ' + 7, so the buffers hold the loop only when IntDataSize - IntRef_Offset is a
                ' multiple of 8; otherwise the index error lands in the Catch.
                For IntCount = 0 To 7
                    ' ブロック移設
                    ByteBlock(IntSearch + IntCount) = ByteBuf(IntMoveCode(IntCount) + IntSearch)
                Next IntCount
            Next IntSearch

            ' データ移設
            ReDim ByteRef_Data(ByteBlock.Length - 1)
            ' The caller's array is replaced by a new one of the padded length, so after the call
            ' its length is a multiple of 8.
            ByteBlock.CopyTo(ByteRef_Data, 0)

            ' The pattern-number argument is overwritten with the unpadded data size, so the
            ' caller's variable no longer holds the pattern after the call.
            IntRef_MoveNo = IntRef_DataSize
            Fnc_RetBlockMove = True
        Catch ExceptionErr As Exception
            Dim IntSearch As Integer
            ' On failure the caller's array has not yet been replaced, so it keeps its original
            ' length but every byte is set to zero.
            For IntSearch = LBound(ByteRef_Data) To UBound(ByteRef_Data)
                ByteRef_Data(IntSearch) = 0
            Next
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : BlockMove
    '
    ' Description  : データのブロック移動を行う
    '
    ' Parameter: IntRef_DataSize    :データサイズ
    '             ByteRef_Data      :データ配列のポインタ
    '             IntRef_MoveNo     :ブロック移動バターンＮｏ
    '             IntRef_Offset     :オフセット
    '
    ' Return Value: 成功:True 失敗: False
    '----------------------------------------------------------------------------------------------------------------------
    Public Function BlockMove(ByRef IntRef_DataSize As Integer, ByRef ByteRef_Data() As Byte, ByRef IntRef_MoveNo As Integer, Optional ByRef IntRef_Offset As Integer = 0) As Boolean
        BlockMove = False
        Try
            Dim ByteBuf() As Byte
            Dim ByteBlock() As Byte
            Dim IntDataSize As Integer
            Dim IntRest As Integer
            Dim IntSearch As Integer
            Dim StrMovePattern As String
            Dim StrMoveCode() As String
            Dim IntMoveCode(7) As Integer
            Dim IntCount As Integer

            ' セクター    入力データ
            ' ブロック    処理範囲の開始位置 ～ 次セクターの開始位置 - 1
            ' ブロックサイズ    セクターブロックの データサイズ

            ReDim ByteBuf(ByteRef_Data.Length - 1)
            ' The steps match Fnc_RetBlockMove: copy, pad with zeros to a multiple of 8, permute
            ' each 8-byte block, then replace the caller's array.
            ByteRef_Data.CopyTo(ByteBuf, 0)

            ' 現セクターのブロックサイズの算出
            IntDataSize = IntRef_DataSize
            ' The padding rule is the same as in Fnc_RetBlockMove; for example, 13 bytes become
            ' 16, so the output array can be longer than the input.
            IntRest = IntRef_DataSize Mod 8
            If IntRest <> 0 Then
                IntDataSize = IntRef_DataSize + (8 - IntRest)
                ReDim Preserve ByteBuf(IntDataSize - 1)
            End If

            ' ブロック移動の為の領域確保
            ReDim ByteBlock(IntDataSize - 1)

            ' ブロック移動パターンの設定
            Select Case IntRef_MoveNo
                ' Worked case 1: "l|q|k|o|m|n|j|p" becomes [2,7,1,5,3,4,0,6], so the block
                ' ABCDEFGH becomes CHBFDEAG. Fnc_RetBlockMove's case 1, [6,2,0,4,5,3,7,1], turns
                ' CHBFDEAG back into ABCDEFGH.
                Case 1
                    StrMovePattern = "l|q|k|o|m|n|j|p"
                Case 2
                    StrMovePattern = "n|m|k|q|o|l|j|p"
                Case 3
                    StrMovePattern = "o|m|j|l|q|n|k|p"
                Case 4
                    StrMovePattern = "p|o|k|l|j|m|q|n"
                Case 5
                    StrMovePattern = "k|n|p|l|q|j|o|m"
                Case 6
                    StrMovePattern = "n|m|p|l|q|j|k|o"
                Case 7
                    StrMovePattern = "m|p|l|o|j|q|k|n"
                Case 8
                    StrMovePattern = "l|q|m|p|j|n|k|o"
                Case 9
                    StrMovePattern = "o|j|m|k|l|q|n|p"
                Case Else
                    StrMovePattern = "k|j|o|l|m|q|p|n"
            End Select

            ' ブロック移動のパターンセット
            StrMoveCode = Split(StrMovePattern, "|")
            ' パターンをアスキーコードに変換し順番を整数に変える。
            For IntCount = 0 To 7
                ' The letters map to 0 to 7 exactly as in Fnc_RetBlockMove, so the two pattern
                ' tables must keep using the letters 'j' to 'q'.
                IntMoveCode(IntCount) = Asc(StrMoveCode(IntCount)) - Asc("j")
            Next IntCount

            ' Bytes 0 through IntRef_Offset are carried over unchanged, and permutation starts at
            ' IntRef_Offset.
            If IntRef_Offset <> 0 Then
                For IntSearch = 0 To IntRef_Offset ' オフセットまでデータ移設
                    ByteBlock(IntSearch) = ByteRef_Data(IntSearch)
                Next IntSearch
            End If
            ' Data Key Set By Block 8bit
            For IntSearch = IntRef_Offset To IntDataSize - 1 Step 8
                ' Each output byte at b + i takes the input byte at b + code[i], under the same
                ' multiple-of-8 rule for the span after the offset.
                For IntCount = 0 To 7
                    ' ブロック移設
                    ByteBlock(IntSearch + IntCount) = ByteBuf(IntMoveCode(IntCount) + IntSearch)
                Next IntCount
            Next IntSearch

            ' データ移設
            ReDim ByteRef_Data(ByteBlock.Length - 1)
            ByteBlock.CopyTo(ByteRef_Data, 0)

            ' As in Fnc_RetBlockMove, the pattern-number argument returns holding the unpadded
            ' data size.
            IntRef_MoveNo = IntRef_DataSize
            BlockMove = True
        Catch ExceptionErr As Exception
            Dim IntSearch As Integer
            ' On failure the original array is zero-filled in place rather than left partly
            ' permuted.
            For IntSearch = LBound(ByteRef_Data) To UBound(ByteRef_Data)
                ByteRef_Data(IntSearch) = 0
            Next
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_EncodeBase64
    '
    ' Description  : Base64にエンコードする関数
    '
    ' Parameter: ByteRef_Source     :エンコード元データのポインタ
    '             StrRef_Base64      :エンコード後データのポインタ
    '             BlnRef_AddCrLf     :CR-LFを返すタイプ
    '             IntRef_LineCount   :行の文字数
    '
    ' Return Value: 成功:True 失敗: False
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Fnc_EncodeBase64(ByRef ByteRef_Source() As Byte, ByRef StrRef_Base64 As String, Optional ByRef BlnRef_AddCrLf As Boolean = True, Optional ByRef IntRef_LineCount As Integer = 0) As Boolean
        Fnc_EncodeBase64 = False
        Try
            Dim IntDataCount As Integer
            Dim IntMinNo As Integer
            Dim IntMaxNo As Integer
            Dim IntRest As Integer
            Dim IntNo As Integer

            Dim ByteData() As Byte
            Dim IntSearch As Integer
            Dim IntTblNo As Integer
            Dim StrBase64 As String

            ' The result is preset from Fnc_GetDimInfoByte. If the element count is zero, that
            ' value is returned and StrRef_Base64 and IntRef_LineCount are left unchanged.
            Fnc_EncodeBase64 = Fnc_GetDimInfoByte(ByteRef_Source, IntDataCount, IntMaxNo, IntMinNo, 1)
            ' データがある場合
            If IntDataCount Then
                ' IntNo counts the characters on the current output line. Seeding it from
                ' IntRef_LineCount lets line wrapping continue across successive calls that append
                ' to the same text.
                IntNo = IntRef_LineCount
                ReDim ByteData(ByteRef_Source.Length - 1)
                ByteRef_Source.CopyTo(ByteData, 0)
                StrBase64 = vbNullString
                ' This computes the last start index of whole 3-byte groups. For example, 7 bytes
                ' from index 0 give 7 - 1 = 6, then 6 - 1 = 5, so groups start at 0 and 3, and
                ' byte 6 is left for the remainder handling.
                IntRest = IntMaxNo - IntMinNo + 1
                IntRest = IntRest - (IntRest Mod 3)
                If IntMinNo = 0 Then
                    IntRest = IntRest - 1
                End If
                For IntSearch = IntMinNo To IntRest Step 3
                    ' Before each character, IntNo is incremented; when it would pass 74, a CrLf
                    ' is inserted first and the count restarts at 1. Lines therefore carry at most
                    ' 74 encoded characters. When BlnRef_AddCrLf is False, no breaks are added and
                    ' IntNo stays at its seed.
                    If BlnRef_AddCrLf = True Then
                        ' 改行の挿入判断
                        IntNo = IntNo + 1
                        If IntNo > 74 Then
                            StrBase64 = StrBase64 & vbCrLf
                            IntNo = 1
                        End If
                    End If
                    ' Each group of 3 bytes becomes four 6-bit indices. For example, bytes 77, 97
                    ' and 110 give 77 \ 4 = 19; (77 And 3) * 16 + 97 \ 16 = 22; (97 And 15) * 4 +
                    ' 110 \ 64 = 5; and 110 And 63 = 46.
                    IntTblNo = ByteData(IntSearch) \ 4
                    StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)

                    If BlnRef_AddCrLf = True Then
                        ' 改行の挿入判断
                        IntNo = IntNo + 1
                        If IntNo > 74 Then
                            StrBase64 = StrBase64 & vbCrLf
                            IntNo = 1
                        End If
                    End If
                    IntTblNo = ByteData(IntSearch) And 3
                    IntTblNo = IntTblNo * (2 * 2 * 2 * 2)
                    IntTblNo = IntTblNo + (ByteData(IntSearch + 1) \ (2 * 2 * 2 * 2))
                    StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)

                    If BlnRef_AddCrLf = True Then
                        ' 改行の挿入判断
                        IntNo = IntNo + 1
                        If IntNo > 74 Then
                            StrBase64 = StrBase64 & vbCrLf
                            IntNo = 1
                        End If
                    End If
                    IntTblNo = ByteData(IntSearch + 1) And (2 * 2 * 2 * 2 - 1)
                    IntTblNo = IntTblNo * 4
                    IntTblNo = IntTblNo + ByteData(IntSearch + 2) \ (4 * 4 * 4)
                    StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)

                    If BlnRef_AddCrLf = True Then
                        ' 改行の挿入判断
                        IntNo = IntNo + 1
                        If IntNo > 74 Then
                            StrBase64 = StrBase64 & vbCrLf
                            IntNo = 1
                        End If
                    End If
                    IntTblNo = ByteData(IntSearch + 2) And (4 * 4 * 4 - 1)
                    StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)
                Next IntSearch
                ' The remainder of the count by 3 picks the tail. The leftover bytes sit at
                ' IntMaxNo, and also at IntMaxNo - 1 when two remain.
                Select Case IntDataCount Mod 3
                    Case 0
                    Case 1
                        If BlnRef_AddCrLf = True Then
                            ' 改行の挿入判断
                            IntNo = IntNo + 1
                            If IntNo > 74 Then
                                StrBase64 = StrBase64 & vbCrLf
                                IntNo = 1
                            End If
                        End If
                        ' A single leftover byte gives two characters, the second made from its
                        ' low 2 bits shifted up by 4 with zero fill; for example, 77 gives indices
                        ' 19 and 16.
                        IntTblNo = ByteData(IntMaxNo) \ 4
                        StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)

                        If BlnRef_AddCrLf = True Then
                            ' 改行の挿入判断
                            IntNo = IntNo + 1
                            If IntNo > 74 Then
                                StrBase64 = StrBase64 & vbCrLf
                                IntNo = 1
                            End If
                        End If
                        IntTblNo = ByteData(IntMaxNo) And 3
                        IntTblNo = IntTblNo * (2 * 2 * 2 * 2)
                        StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)

                        If BlnRef_AddCrLf = True Then
                            ' 改行の挿入判断
                            IntNo = IntNo + 1
                            If IntNo > 74 Then
                                StrBase64 = StrBase64 & vbCrLf
                                IntNo = 1
                            End If
                        End If
                        ' Table index 64 is appended twice, in the positions where standard Base64
                        ' places padding. These two characters are not counted in IntNo.
                        StrBase64 = StrBase64 & Fnc_GetBase64Code((4 * 4 * 4)) & Fnc_GetBase64Code((4 * 4 * 4))
                    Case 2
                        If BlnRef_AddCrLf = True Then
                            ' 改行の挿入判断
                            IntNo = IntNo + 1
                            If IntNo > 74 Then
                                StrBase64 = StrBase64 & vbCrLf
                                IntNo = 1
                            End If
                        End If
                        ' Two leftover bytes give three characters; for example, 77 and 97 give
                        ' indices 19, 22 and (97 And 15) * 4 = 4.
                        IntTblNo = ByteData(IntMaxNo - 1) \ 4
                        StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)

                        If BlnRef_AddCrLf = True Then
                            ' 改行の挿入判断
                            IntNo = IntNo + 1
                            If IntNo > 74 Then
                                StrBase64 = StrBase64 & vbCrLf
                                IntNo = 1
                            End If
                        End If
                        IntTblNo = ByteData(IntMaxNo - 1) And 3
                        IntTblNo = IntTblNo * (2 * 2 * 2 * 2)
                        IntTblNo = IntTblNo + ByteData(IntMaxNo) \ (2 * 2 * 2 * 2)
                        StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)

                        If BlnRef_AddCrLf = True Then
                            ' 改行の挿入判断
                            IntNo = IntNo + 1
                            If IntNo > 74 Then
                                StrBase64 = StrBase64 & vbCrLf
                                IntNo = 1
                            End If
                        End If
                        IntTblNo = ByteData(IntMaxNo) And (2 * 2 * 2 * 2 - 1)
                        IntTblNo = IntTblNo * 4
                        StrBase64 = StrBase64 & Fnc_GetBase64Code(IntTblNo)

                        If BlnRef_AddCrLf = True Then
                            ' 改行の挿入判断
                            IntNo = IntNo + 1
                            If IntNo > 74 Then
                                StrBase64 = StrBase64 & vbCrLf
                                IntNo = 1
                            End If
                        End If
                        ' One index-64 character completes the final 4-character group for a
                        ' two-byte remainder.
                        StrBase64 = StrBase64 & Fnc_GetBase64Code((4 * 4 * 4))
                End Select
                ' The returned line count lets the next call continue the same line.
                IntRef_LineCount = IntNo
                StrRef_Base64 = StrBase64

                Fnc_EncodeBase64 = True
            End If
        Catch ExceptionErr As Exception
        End Try
    End Function
    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : DecodeBase64
    '
    ' Description  : Base64をデコードする関数
    '
    ' Parameter: StrRef_Base64     :文字列のポインタ
    '             ByteRef_Data      :デ一タのポインタ
    '             IntRef_DataSize   :データサイズ
    '
    ' Return Value: 成功:True  失敗:False
    '----------------------------------------------------------------------------------------------------------------------
    Public Function DecodeBase64(ByRef StrRef_Base64 As String, ByRef ByteRef_Data() As Byte, ByRef IntRef_DataSize As Integer) As Boolean
        DecodeBase64 = False
        Try
            Dim IntLineLen As Integer
            Dim StrWork As String
            Dim StrChar As String
            Dim IntSourceSize As Integer
            Dim IntLoopBlockLen As Integer
            Dim IntLoopCheck As Integer
            Dim IntNo As Integer
            Dim ByteTable As Byte
            Dim IntAddress As Integer
            Dim ByteDecode(2) As Byte
            ' The outputs are cleared first, so every early exit returns Nothing, a size of 0 and
            ' False.
            ByteRef_Data = Nothing
            IntRef_DataSize = 0

            ' ＣＲＬＦ除外
            StrWork = Replace(StrRef_Base64, vbCr, "")
            StrWork = Replace(StrWork, vbLf, "")

            IntLineLen = Len(StrWork) ' 文字数

            If IntLineLen = 0 Then Exit Function

            ' パディング削除
            Do While "=" = Right(StrWork, 1)
                ' Trailing "=" characters are stripped one at a time. Input made only of "=" ends
                ' up empty and exits with False at the next check.
                StrWork = Left(StrWork, IntLineLen - 1)
                IntLineLen = IntLineLen - 1
            Loop

            If IntLineLen = 0 Then Exit Function

            ' データバッファサイズの設定
            IntSourceSize = IntLineLen \ 4 * 3
            Select Case IntLineLen Mod 4
                Case 0
                Case Else
                    IntSourceSize = IntSourceSize + (IntLineLen Mod 4 - 1)
            End Select

            If IntSourceSize <> 0 Then
                ' デコードデータ領域確保
                ReDim Preserve ByteRef_Data(IntSourceSize - 1)

                ' バッファにデコードしてデコードデータを設定
                IntRef_DataSize = IntSourceSize ' Base64文字変換

                IntNo = 0
                ' Each pass reads up to four characters starting at IntLoopCheck. Mid past the end
                ' returns an empty string, so a short final group stops reading early.
                ' IntLoopBlockLen records how many bytes (1 to 3) the group writes.
                For IntLoopCheck = 0 To IntLineLen - 1 Step 4
                    ' データの参照
                    IntLoopBlockLen = 0
                    StrChar = Mid(StrWork, IntLoopCheck + 1, 1)
                    If Not String.IsNullOrEmpty(StrChar) Then
                        IntLoopBlockLen = 1

                        ' Fnc_GetNoBase64 returns the character's table value into ByteDecode(0)
                        ' by reference. A False result exits with DecodeBase64 False, leaving the
                        ' bytes decoded so far and the estimated size. A value up to 63 shifted
                        ' left by 2 is at most 252, which still fits in a Byte.
                        If Fnc_GetNoBase64(StrChar, ByteDecode(0)) = False Then Exit Function ' デコードエラー
                        ByteDecode(0) = ByteDecode(0) * 4

                        StrChar = Mid(StrWork, IntLoopCheck + 2, 1)
                        If Not String.IsNullOrEmpty(StrChar) Then
                            IntLoopBlockLen = 2

                            If Fnc_GetNoBase64(StrChar, ByteTable) = False Then Exit Function ' デコードエラー

                            ' The top 2 bits of the second value complete byte 0, and its low 4
                            ' bits become the high nibble of byte 1. For example, 19 * 4 + 22 \ 16
                            ' = 77, and (22 And 15) * 16 = 96.
                            IntAddress = ByteTable \ (2 * 2 * 2 * 2)
                            ByteDecode(0) = ByteDecode(0) + IntAddress
                            IntAddress = (ByteTable And (2 * 2 * 2 * 2 - 1)) * (2 * 2 * 2 * 2)
                            ByteDecode(1) = IntAddress
                            StrChar = Mid(StrWork, IntLoopCheck + 3, 1)

                            If Not String.IsNullOrEmpty(StrChar) Then
                                IntLoopBlockLen = 3

                                If Fnc_GetNoBase64(StrChar, ByteTable) = False Then Exit Function ' デコードエラー
                                ' The third value's middle 4 bits (And 60, then \ 4) finish byte
                                ' 1, and its low 2 bits become the top of byte 2. Continuing the
                                ' example, 5 gives 96 + 1 = 97 and (5 And 3) * 64 = 64, then
                                ' adding the fourth value 46 gives 110.
                                IntAddress = (ByteTable And 60) \ 4
                                ByteDecode(1) = ByteDecode(1) + IntAddress
                                IntAddress = (ByteTable And 3) * (4 * 4 * 4)
                                ByteDecode(2) = IntAddress
                                StrChar = Mid(StrWork, IntLoopCheck + 4, 1)
                                ' The fourth character is read whenever a third exists, and its
                                ' value is added as the low 6 bits of byte 2.
                                If Fnc_GetNoBase64(StrChar, ByteTable) = False Then Exit Function ' デコードエラー

                                ByteDecode(2) = ByteDecode(2) + ByteTable
                            End If
                        End If
                    End If

                    ' Before each byte is written, the array is grown by ReDim Preserve if the
                    ' index is past the current size, and IntRef_DataSize follows. A group that
                    ' writes more bytes than the estimate allowed for therefore still fits.
                    If 1 <= IntLoopBlockLen Then
                        If IntRef_DataSize <= IntNo Then
                            ReDim Preserve ByteRef_Data(IntNo)
                            IntRef_DataSize = IntNo + 1

                        End If

                        ByteRef_Data(IntNo) = ByteDecode(0)
                        IntNo = IntNo + 1

                        If 2 <= IntLoopBlockLen Then
                            If IntRef_DataSize <= IntNo Then
                                ReDim Preserve ByteRef_Data(IntNo)
                                IntRef_DataSize = IntNo + 1
                            End If

                            ByteRef_Data(IntNo) = ByteDecode(1)
                            IntNo = IntNo + 1
                            If 3 <= IntLoopBlockLen Then
                                If IntRef_DataSize <= IntNo Then
                                    ReDim Preserve ByteRef_Data(IntNo)
                                    IntRef_DataSize = IntNo + 1

                                End If

                                ByteRef_Data(IntNo) = ByteDecode(2)
                                IntNo = IntNo + 1
                            End If
                        End If
                    End If
                Next IntLoopCheck
            End If

            ' True is reached only after every group has been decoded without a lookup failure.
            DecodeBase64 = True
        Catch ExceptionErr As Exception
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : GetRandomCode
    '
    ' Description  : 乱数を作成する関数
    '
    ' Parameter: IntRef_DataSize      :乱数の数
    '             ByteRef_Data        :乱数データを格納する配列のポインタ
    '
    ' Return Value: 成功:True 失敗:False
    '----------------------------------------------------------------------------------------------------------------------
    Public Function GetRandomCode(ByRef IntRef_DataSize As Integer, ByRef ByteRef_Data() As Byte) As Boolean
        GetRandomCode = False
        Try
            Dim ShortMapRndNo() As Short
            Dim IntSearch As Integer
            Dim IntIndexNo As Integer
            Dim ShortWork As Short

            ' A size of zero or less returns False without touching ByteRef_Data.
            If 0 >= IntRef_DataSize Then
                Exit Function
            End If

            ReDim ByteRef_Data(IntRef_DataSize - 1)
            ' The map is indexed by byte value 0 to 255: -1 marks a value as unused and 0 marks it
            ' as already handed out, which keeps every stored value distinct.
            ReDim ShortMapRndNo(255)

            For IntSearch = 0 To 256 - 1
                ShortMapRndNo(IntSearch) = -1 ' 乱数マップの初期化
            Next IntSearch

            IntIndexNo = 0
            Do
                ' GetRndNo(254) yields 0 to 254. Zero is rejected (255 cannot be drawn but is also
                ' excluded), so stored values are 1 to 254.
                ShortWork = GetRndNo(254) ' 乱数発生
                If 0 = ShortWork OrElse 255 = ShortWork Then
                    Continue Do
                End If

                ' An already-used value is simply drawn again, so the loop keeps drawing until
                ' enough distinct values have been collected.
                If -1 = ShortMapRndNo(ShortWork) Then
                    ' 該当数値の初使用
                    ByteRef_Data(IntIndexNo) = ShortWork
                    ShortMapRndNo(ShortWork) = 0 ' 使用数値マークアップ
                    IntIndexNo = IntIndexNo + 1
                    ' 必要乱数を超えた場合
                    If IntRef_DataSize - 1 = IntIndexNo Then
                        Exit Do ' 抜ける
                    End If
                End If

            Loop
            GetRandomCode = True
        Catch ExceptionErr As Exception
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : GetRndNo
    '
    ' Description  : 乱数を取り出す関数
    '
    ' Parameter: ShoRef_MaxNo    :上限値
    '
    ' Return Value: 成功:乱数 失敗:0
    '----------------------------------------------------------------------------------------------------------------------
    Public Function GetRndNo(ByRef ShoRef_MaxNo As Short) As Short
        GetRndNo = 0
        Try
            Dim ShortRndTopNo As Short
            ' The upper bound is made exclusive by adding 1, and Rnd() is in [0, 1), so the result
            ' is 0 to ShoRef_MaxNo inclusive; for example, 254 gives 0 to 254. A maximum of 32767
            ' overflows Short on this addition, and the Catch returns 0.
            ShortRndTopNo = ShoRef_MaxNo + 1
            Do
                ' Int returns a floating value that is converted to Short under Option Strict Off.
                GetRndNo = Int(Rnd() * ShortRndTopNo)
            Loop While GetRndNo >= ShortRndTopNo
        Catch ExceptionErr As Exception
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_GetDimInfoByte
    '
    ' Description  : 1次元のバイト配列の添え字の最小値と最大値を取得する関数
    '
    ' Parameter: ByteRef_Dim         :配列
    '             IntRef_Count        :要素数
    '             IntRef_MaxNo        :添え字の最大値
    '             IntRef_MinNo        :添え字の最小値
    '             IntPara_Dimension   :次元
    '
    ' Return Value: 成功:True  失敗:False
    '----------------------------------------------------------------------------------------------------------------------
    Private Function Fnc_GetDimInfoByte(ByRef ByteRef_Dim() As Byte, ByRef IntRef_Count As Integer, ByRef IntRef_MaxNo As Integer, ByRef IntRef_MinNo As Integer, Optional ByRef IntPara_Dimension As Short = 1) As Boolean
        Fnc_GetDimInfoByte = False
        Try
            Dim ShortDimCount As Short
            ' A dimension of zero or less falls back to dimension 1.
            If 0 < IntPara_Dimension Then ' 初期設定
                ShortDimCount = IntPara_Dimension
            Else
                ShortDimCount = 1
            End If

            IntRef_MinNo = LBound(ByteRef_Dim, ShortDimCount)
            IntRef_MaxNo = UBound(ByteRef_Dim, ShortDimCount)
            ' An empty array with bounds 0 and -1 gives a count of 0 without reaching the Catch.
            IntRef_Count = IntRef_MaxNo - IntRef_MinNo + 1
            Fnc_GetDimInfoByte = True
        Catch ExceptionErr As Exception
            ' Error 9 (subscript out of range) is treated as an empty array and still reports
            ' success. Any other error zeroes the outputs and returns False.
            Select Case Err.Number
                Case 9
                    ' 要素数0
                    IntRef_Count = 0
                    IntRef_MaxNo = 0
                    IntRef_MinNo = 0
                    Fnc_GetDimInfoByte = True
                Case Else
                    IntRef_Count = 0
                    IntRef_MaxNo = 0
                    IntRef_MinNo = 0
            End Select
        End Try
    End Function

    '----------------------------------------------------------------------------------------------------------------------
    ' Name    : Fnc_SetStringToDim
    '
    ' Description  : 文字列を配列に設定する関数
    '
    ' Parameter: StrRef_String         :文字列
    '             ByteRef_Data          :データ配列
    '             IntRef_Size           :データサイズ
    '
    ' Return Value: 成功:True  失敗:False
    '----------------------------------------------------------------------------------------------------------------------
    Public Function Fnc_SetStringToDim(ByRef StrRef_String As String, ByRef ByteRef_Data() As Byte, ByRef IntRef_Size As Integer) As Boolean
        Fnc_SetStringToDim = False
        Try
            ' Encoding.Unicode produces UTF-16 little-endian bytes, two per character; for
            ' example, "AB" becomes 65, 0, 66, 0, so IntRef_Size is a byte count rather than a
            ' character count. A Nothing string makes GetBytes throw, and the Catch returns False
            ' with the outputs unchanged.
            ByteRef_Data = System.Text.Encoding.Unicode.GetBytes(StrRef_String)
            IntRef_Size = ByteRef_Data.Length
            Fnc_SetStringToDim = True
        Catch ExceptionErr As Exception
        End Try
    End Function
End Module
