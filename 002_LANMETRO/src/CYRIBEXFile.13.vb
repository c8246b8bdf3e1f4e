' Writes text line by line through a shared StreamWriter, and inspects raw bytes to work out which
' text encoding they use. AppendSW_Line gets the writer's newline from GetNewLineCode, splits the
' incoming text on it and writes each piece with WriteLine, so line endings follow the writer's
' setting. GetTextEncoding runs its stages in order. It first compares the data with the byte
' order marks built by GetBOMCode, then looks for NUL patterns that suggest UTF-16, then for
' ISO-2022-JP escape sequences, and last scores Shift_JIS, EUC-JP and UTF-8 by counting valid
' multibyte sequences. IsBOM checks the start of an open FileStream against one encoding's mark
' and rewinds the stream, and GetOneReadBuffSize turns a requested read size into a usable even
' size.
Partial Public Class CYRIBEXFile
    Implements System.IDisposable

    Partial Public Class CYRIBEXTextFile
        Implements System.IDisposable

        ''' <summary>
        ''' Writer used by AppendSW_Line. Its NewLine and Encoding decide both where incoming text
        ''' is split and which line ending is written; if it is Nothing, the resulting exception is
        ''' swallowed and AppendSW_Line returns 0.
        ''' </summary>
        Private Cls_Sw As System.IO.StreamWriter

        ''' <summary>
        ''' Returns the number of lines written: 0 for null or empty text, or when a failure happens
        ''' before the write loop. If a write fails partway, the count of lines already written is
        ''' returned. Example with NewLine vbCrLf: "A" &amp; vbCrLf &amp; "B" &amp; vbCrLf splits
        ''' into "A", "B", "". With BlnVal_LastNullAdd False the empty last piece is dropped, two
        ''' lines are written and 2 is returned. With True all three pieces are written and 3 is
        ''' returned.
        ''' </summary>
        Public Function AppendSW_Line(ByVal StrVal_TextData As String, Optional ByVal BlnVal_LastNullAdd As Boolean = False) As Long
            Dim LngRet_SaveCount As Long = 0
            Try
                ' --------------------------------------------------
                ' テキストデータ有りの場合
                ' --------------------------------------------------
                If String.IsNullOrEmpty(StrVal_TextData) = False Then
                    ' --------------------------------------------------
                    ' 改行コードをバイトデータに変換
                    ' --------------------------------------------------
                    Dim ByteNewLine() As Byte = Nothing
                    ' Ary_StrNewLine holds exactly one separator, the writer's newline taken
                    ' through its encoding. If the writer's NewLine is empty, Environment.NewLine
                    ' is used instead, and vbCrLf when that is empty too.
                    Dim Ary_StrNewLine() As String = GetNewLineCode(Cls_Sw.NewLine, Cls_Sw.Encoding, ByteNewLine)

                    ' --------------------------------------------------
                    ' 改行分、行データ分割
                    ' --------------------------------------------------
                    Dim Cls_Split() As String = StrVal_TextData.Split(Ary_StrNewLine, StringSplitOptions.None)
                    ' 最後の改行を無視する場合(StreamWriterの仕様で最後の改行なしの行をWriteLineするため不要)
                    If BlnVal_LastNullAdd = False AndAlso String.IsNullOrEmpty(Cls_Split(Cls_Split.Length - 1)) = True Then
                        ' With a single piece, Exit Try leaves the outer Try before anything is
                        ' written, so the function returns 0.
                        If Cls_Split.Length = 1 Then
                            ' *にて↓のエラーの場合は行データのリストに空のデータは追加しない｡
                            ' -------------------------------
                            ' 労災保険料算定・納付書印刷エラー
                            ' [ERR]納付済額が納付額を超えています。
                            ' A93*********************************
                            Exit Try
                        Else
                            ' Drops the empty last piece so that a trailing newline in the input
                            ' does not become an extra blank line, since WriteLine already ends
                            ' every written line. Example: "A" & vbCrLf gives {"A", ""}, which
                            ' becomes {"A"}.
                            ReDim Preserve Cls_Split(Cls_Split.Length - 2)
                        End If
                    End If

                    ' --------------------------------------------------
                    ' 行データをテキストに出力
                    ' --------------------------------------------------
                    '↑↑↑↑↑ のエラーが発生するを助長するので、Try追加
                    Try
                        ' Every piece goes through WriteLine, so each output line, including the
                        ' last one, ends with the writer's NewLine even when the input had no
                        ' final newline. An exception inside this loop ends it, but the count
                        ' gathered so far is kept.
                        For LngCntFor As Long = 0 To Cls_Split.Length - 1
                            Dim StrTmpWrite As String = Cls_Split(LngCntFor)

                            ' 強制的に改行コードを変更して出力
                            Select Case Cls_Sw.NewLine
                                ' When the writer ends lines with LF, splitting CRLF text on LF
                                ' leaves a CR at the end of each piece. Removing that CR keeps the
                                ' output from ending lines with CR LF. Example: "A" & vbCrLf & "B"
                                ' splits into "A" & vbCr and "B", which are written as "A" and
                                ' "B".
                                Case vbLf
                                    If StrTmpWrite.EndsWith(ControlChars.Cr) = True Then
                                        StrTmpWrite = StrTmpWrite.Substring(0, StrTmpWrite.Length - 1)
                                    End If
                                ' Mirror of the LF case: only a single LF at the very end of a
                                ' piece is removed before the piece is written.
                                Case vbCr
                                    If StrTmpWrite.EndsWith(ControlChars.Lf) = True Then
                                        StrTmpWrite = StrTmpWrite.Substring(0, StrTmpWrite.Length - 1)
                                    End If
                            End Select

                            Cls_Sw.WriteLine(StrTmpWrite)
                            LngRet_SaveCount += 1
                        Next
                    Catch ex As Exception
                        '↑↑↑↑↑ のエラーが発生するを助長するので、Try追加
                    End Try
                End If
                ' --------------------------------------------------
            Catch ex As Exception

            End Try
            Return LngRet_SaveCount
        End Function
        ''' <summary>
        ''' Returns Nothing when the input is Nothing, when no stage decides, when the top
        ''' byte-pattern scores tie, or when an exception occurs. The stages run in a fixed order
        ''' and the first one that sets BlnUnicode ends the search: BOM match, then control bytes,
        ''' then ISO-2022-JP escapes, then the Shift_JIS, EUC-JP and UTF-8 scores.
        ''' </summary>
        Public Function GetTextEncoding(ByVal ByteVal_Data() As Byte) As System.Text.Encoding
            Dim ClsRet_Encoding As System.Text.Encoding = Nothing
            Try
                If ByteVal_Data IsNot Nothing Then
                    Dim BlnUnicode As Boolean = False
                    Dim IntCntBOM As Integer = 0

                    ' --------------------------------------------------
                    ' テキストエンコード
                    ' --------------------------------------------------
                    ' BOMが付いていればそれによる判定
                    ' UTF32LE
                    ' UTF32BE
                    ' UTF8
                    ' UTF16LE
                    ' UTF16BE
                    For IntCntBOM = 0 To 4
                        ' 文字定義
                        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                        ' The provider registered on the line above makes code-page encodings such
                        ' as shift_jis, euc-jp and iso-2022-jp available through GetEncoding, both
                        ' here and in the later stages.
                        Dim ClsTmp_Encoding As System.Text.Encoding = Nothing
                        ' The order of the candidates matters. UTF-32LE is tried before UTF-16LE
                        ' because its mark, FF FE 00 00, begins with the UTF-16LE mark FF FE;
                        ' trying UTF-16LE first would report UTF-32LE data as UTF-16LE.
                        Select Case IntCntBOM
                            Case 0
                                ClsTmp_Encoding = System.Text.Encoding.GetEncoding(12000) '文字コード：UTF-32LE
                            Case 1
                                ClsTmp_Encoding = System.Text.Encoding.GetEncoding(12001) '文字コード：UTF-32BE
                            Case 2
                                ClsTmp_Encoding = System.Text.Encoding.GetEncoding(65001) '文字コード：UTF-8
                            Case 3
                                ClsTmp_Encoding = System.Text.Encoding.GetEncoding(1200)  '文字コード：UTF-16LE
                            Case 4
                                ClsTmp_Encoding = System.Text.Encoding.GetEncoding(1201)  '文字コード：UTF-16BE
                        End Select
                        ' BOM確認
                        Dim ByteTmp_BOM() As Byte = Nothing
                        ' GetBOMCode returns the mark's length and bytes for this candidate. Data
                        ' shorter than the mark cannot match, so that candidate is skipped.
                        Dim IntCntSize As Integer = GetBOMCode(ClsTmp_Encoding, ByteTmp_BOM)
                        If ByteVal_Data.Length >= IntCntSize Then
                            Dim BlnTmp_BOM As Boolean = True
                            Dim IntCntBytePos As Integer = 0
                            For IntCntBytePos = 0 To IntCntSize - 1
                                If ByteVal_Data(IntCntBytePos) <> ByteTmp_BOM(IntCntBytePos) Then
                                    BlnTmp_BOM = False
                                    Exit For
                                End If
                            Next
                            ' A full match decides the encoding from the mark alone. Because
                            ' BlnUnicode is now True, every heuristic stage below is skipped.
                            If BlnTmp_BOM = True Then
                                BlnUnicode = True
                                ClsRet_Encoding = ClsTmp_Encoding
                                Exit For
                            End If
                        End If
                    Next

                    ' --------------------------------------------------
                    ' 文字コード判定
                    ' --------------------------------------------------
                    If BlnUnicode = False Then
                        ' --------------------------------------------------
                        ' 制御文字の確認
                        ' --------------------------------------------------
                        Dim IntCntByte As Integer = 0
                        ' The first byte in the range 00–07, or equal to FF, sets BlnUnicode even
                        ' if no encoding is chosen here. That blocks the ISO-2022-JP and
                        ' byte-pattern stages, so data of this kind without the UTF-16 pattern
                        ' below ends up returning Nothing.
                        For IntCntByte = 0 To ByteVal_Data.Length - 1
                            Dim BytVal_Data As Byte = ByteVal_Data(IntCntByte)
                            If (&H0 <= BytVal_Data AndAlso BytVal_Data <= &H6) OrElse BytVal_Data = &H7 OrElse &HFF <= BytVal_Data Then
                                BlnUnicode = True
                                '先頭と最後は除外
                                Select Case IntCntByte
                                    ' A hit at the first or last index is not examined further,
                                    ' because the pattern check below needs a preceding byte. The
                                    ' scan simply moves on.
                                    Case 0, ByteVal_Data.Length - 1
                                        '継続
                                    Case Else
                                        ' A NUL that follows a byte of 7F or less is read as the
                                        ' zero half of a UTF-16 code unit, and the NUL's index
                                        ' decides the byte order. Example: "AB" in UTF-16LE is 41
                                        ' 00 42 00, where the NUL at odd index 1 gives UTF-16LE.
                                        ' In UTF-16BE it is 00 41 00 42; the NUL at index 0 is
                                        ' skipped, and the one at even index 2 gives UTF-16BE.
                                        If ByteVal_Data(IntCntByte - 1) <= &H7F AndAlso ByteVal_Data(IntCntByte) = &H0 Then
                                            If IntCntByte Mod 2 = 1 Then
                                                ClsRet_Encoding = System.Text.Encoding.Unicode          '文字コード：UTF-16LE
                                            Else
                                                ClsRet_Encoding = System.Text.Encoding.GetEncoding(1201)    '文字コード：UTF-16BE
                                            End If
                                            ' The first pair that matches fixes the byte order,
                                            ' and scanning stops.
                                            Exit For
                                        End If
                                End Select
                            End If
                        Next
                        ' --------------------------------------------------
                        ' 制御文字が存在しない場合
                        ' --------------------------------------------------
                        If BlnUnicode = False Then
                            ' --------------------------------------------------
                            ' ISO_2022_JP
                            ' --------------------------------------------------
                            For IntCntByte = 0 To ByteVal_Data.Length - 2
                                ' Byte 27 is ESC, which starts every ISO-2022-JP designation. The
                                ' loop stops one byte before the end, so index + 1 is always
                                ' inside the array.
                                If ByteVal_Data(IntCntByte) = 27 Then
                                    ' An ESC followed by a byte of 128 or more makes the method
                                    ' return ASCII instead of trying any ISO-2022-JP sequence.
                                    If ByteVal_Data(IntCntByte + 1) >= 128 Then
                                        ClsRet_Encoding = System.Text.Encoding.ASCII                '文字コード：ASCII
                                        BlnUnicode = True
                                        Exit For
                                    ElseIf ByteVal_Data.Length - 2 > IntCntByte Then
                                        Select Case ByteVal_Data(IntCntByte + 1)
                                            Case &H24
                                                Select Case ByteVal_Data(IntCntByte + 2)
                                                    Case &H40, &H42
                                                        ClsRet_Encoding = System.Text.Encoding.GetEncoding("iso-2022-jp")   '文字コード：ISO_2022_JP
                                                        BlnUnicode = True
                                                        Exit For
                                                End Select
                                            Case &H28
                                                Select Case ByteVal_Data(IntCntByte + 2)
                                                    Case &H42, &H49, &H4A
                                                        ClsRet_Encoding = System.Text.Encoding.GetEncoding("iso-2022-jp")   '文字コード：ISO_2022_JP
                                                        BlnUnicode = True
                                                        Exit For
                                                End Select
                                        End Select
                                    End If
                                    ' Longer escapes: ESC $ ( D (1B 24 28 44) and ESC & @ ESC $ B.
                                    ' The Length - 3 and Length - 5 guards keep every look-ahead
                                    ' index inside the array. These checks run for any ESC that
                                    ' the three-byte cases did not match.
                                    If ByteVal_Data.Length - 3 > IntCntByte AndAlso ByteVal_Data(IntCntByte + 1) = &H24 AndAlso ByteVal_Data(IntCntByte + 2) = &H28 AndAlso ByteVal_Data(IntCntByte + 3) = &H44 Then
                                        ClsRet_Encoding = System.Text.Encoding.GetEncoding("iso-2022-jp")       '文字コード：ISO_2022_JP
                                        BlnUnicode = True
                                        Exit For
                                    ElseIf ByteVal_Data.Length - 5 > IntCntByte AndAlso ByteVal_Data(IntCntByte + 1) = &H26 AndAlso ByteVal_Data(IntCntByte + 2) = &H40 AndAlso ByteVal_Data(IntCntByte + 3) = &H1B AndAlso ByteVal_Data(IntCntByte + 4) = &H24 AndAlso ByteVal_Data(IntCntByte + 5) = &H42 Then
                                        ClsRet_Encoding = System.Text.Encoding.GetEncoding("iso-2022-jp")       '文字コード：ISO_2022_JP
                                        BlnUnicode = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' --------------------------------------------------
                        End If
                        ' --------------------------------------------------
                    End If

                    ' --------------------------------------------------
                    ' Shift_JIS、EUC-JP、UTF-8
                    ' --------------------------------------------------
                    If BlnUnicode = False Then
                        ' Each counter adds up the bytes that form valid multibyte characters in
                        ' its encoding. All three loops run while the index is below Length - 2,
                        ' so looking up to two bytes ahead stays in range, and the final two bytes
                        ' are never read as lead bytes.
                        Dim IntCntShiftJIS As Integer = 0       'Shift_JISコードのバイト数を確認する
                        Dim IntCntEUCJP As Integer = 0          'EUC_JPコードのバイト数を確認する
                        Dim IntCntUTF8 As Integer = 0           'UTF_8コードのバイト数を確認する

                        Dim IntCntByte As Integer = 0

                        ' --------------------------------------------------
                        ' ShiftJISの確認
                        ' --------------------------------------------------
                        IntCntByte = 0
                        While IntCntByte < ByteVal_Data.Length - 2
                            Dim ByteTmp_Data As Byte = ByteVal_Data(IntCntByte)
                            ' A lead byte 81–9F or E0–FC followed by a trail byte 40–7E or 80–FC
                            ' counts as one two-byte character and adds 2. The extra step skips
                            ' the trail byte so it is not read again as a lead byte. Example: 82
                            ' A0 adds 2 and moves the index on by 2.
                            If (&H81 <= ByteTmp_Data AndAlso ByteTmp_Data <= &H9F) OrElse (&HE0 <= ByteTmp_Data AndAlso ByteTmp_Data <= &HFC) Then
                                Dim ByteTmp_Data1 As Byte = ByteVal_Data(IntCntByte + 1)
                                If (&H40 <= ByteTmp_Data1 AndAlso ByteTmp_Data1 <= &H7E) OrElse (&H80 <= ByteTmp_Data1 AndAlso ByteTmp_Data1 <= &HFC) Then
                                    ' 文字現れる数を増やす
                                    IntCntShiftJIS += 2
                                    ' 検索ｶｰｿﾙを1進める
                                    IntCntByte += 1
                                End If
                            End If
                            ' 検索文字を1進める
                            IntCntByte += 1
                        End While

                        ' --------------------------------------------------
                        ' EUC-JPの確認
                        ' --------------------------------------------------
                        IntCntByte = 0
                        While IntCntByte < ByteVal_Data.Length - 2
                            Dim ByteTmp_Data As Byte = ByteVal_Data(IntCntByte)

                            ' 8E followed by A1–DF is a half-width katakana pair and adds 2.
                            If ByteTmp_Data = &H8E Then
                                ' 半角仮名
                                Dim ByteTmp_Data1 As Byte = ByteVal_Data(IntCntByte + 1)
                                If &HA1 <= ByteTmp_Data1 AndAlso ByteTmp_Data1 <= &HDF Then
                                    ' 文字現れる数を増やす
                                    IntCntEUCJP += 2
                                    ' 検索ｶｰｿﾙを1進める
                                    IntCntByte += 1
                                End If
                            ElseIf ByteTmp_Data = &H8F Then
                                ' 補助漢字
                                If IntCntByte < ByteVal_Data.Length - 2 Then
                                    ' 8F starts a three-byte character. Both following bytes must
                                    ' be A1–FE; the character then adds 3, and the two bytes it
                                    ' used are skipped.
                                    Dim ByteTmp_Data1 As Byte = ByteVal_Data(IntCntByte + 1)
                                    If &HA1 <= ByteTmp_Data1 AndAlso ByteTmp_Data1 <= &HFE Then
                                        Dim ByteTmp_Data2 As Byte = ByteVal_Data(IntCntByte + 2)
                                        If &HA1 <= ByteTmp_Data2 AndAlso ByteTmp_Data2 <= &HFE Then
                                            ' 文字現れる数を増やす
                                            IntCntEUCJP += 3
                                            ' 検索ｶｰｿﾙを2進める
                                            IntCntByte += 2
                                        End If
                                    End If
                                End If
                            ElseIf &HA1 <= ByteTmp_Data AndAlso ByteTmp_Data <= &HFE Then
                                ' Any other lead byte from A1 to FE needs a trail byte from A1 to
                                ' FE to score a two-byte character. Example: A4 A2 adds 2.
                                Dim ByteTmp_Data1 As Byte = ByteVal_Data(IntCntByte + 1)
                                If &HA1 <= ByteTmp_Data1 AndAlso ByteTmp_Data1 <= &HFE Then
                                    ' 文字現れる数を増やす
                                    IntCntEUCJP += 2
                                    ' 検索ｶｰｿﾙを1進める
                                    IntCntByte += 1
                                End If
                            End If
                            ' 検索文字を1進める
                            IntCntByte += 1
                        End While

                        ' --------------------------------------------------
                        ' UTF_8
                        ' --------------------------------------------------
                        IntCntByte = 0
                        While IntCntByte < ByteVal_Data.Length - 2
                            Dim ByteTmp_Data As Byte = ByteVal_Data(IntCntByte)

                            ' C0–DF followed by one byte in 80–BF scores a two-byte sequence.
                            ' E0–EF followed by two bytes in 80–BF scores a three-byte sequence.
                            ' Lead bytes of F0 and above are not scored.
                            If &HC0 <= ByteTmp_Data AndAlso ByteTmp_Data <= &HDF Then
                                Dim ByteTmp_Data1 As Byte = ByteVal_Data(IntCntByte + 1)
                                If &H80 <= ByteTmp_Data1 AndAlso ByteTmp_Data1 <= &HBF Then
                                    ' 文字現れる数を増やす
                                    IntCntUTF8 += 2
                                    ' 検索ｶｰｿﾙを1進める
                                    IntCntByte += 1
                                End If
                            ElseIf &HE0 <= ByteTmp_Data AndAlso ByteTmp_Data <= &HEF Then
                                If IntCntByte < ByteVal_Data.Length - 2 Then
                                    Dim ByteTmp_Data1 As Byte = ByteVal_Data(IntCntByte + 1)
                                    If &H80 <= ByteTmp_Data1 AndAlso ByteTmp_Data1 <= &HBF Then
                                        Dim ByteTmp_Data2 As Byte = ByteVal_Data(IntCntByte + 2)
                                        If &H80 <= ByteTmp_Data2 AndAlso ByteTmp_Data2 <= &HBF Then
                                            ' 文字現れる数を増やす
                                            IntCntUTF8 += 3
                                            ' 検索ｶｰｿﾙを2進める
                                            IntCntByte += 2
                                        End If
                                    End If
                                End If
                            End If
                            ' 検索文字を1進める
                            IntCntByte += 1
                        End While

                        ' --------------------------------------------------
                        ' 文字コード判定
                        ' --------------------------------------------------
                        If IntCntEUCJP > IntCntShiftJIS AndAlso IntCntEUCJP > IntCntUTF8 Then
                            ' Each branch needs a score strictly greater than both others, so a
                            ' tie at the top leaves Nothing. Example: for E3 81 82 only index 0 is
                            ' scanned. UTF-8 scores 3, Shift_JIS scores 2 (it reads E3 81 as a
                            ' pair), EUC-JP scores 0, so UTF-8 is chosen.
                            ClsRet_Encoding = System.Text.Encoding.GetEncoding("euc-jp")    '文字コード：EUC - JP
                        ElseIf IntCntShiftJIS > IntCntEUCJP AndAlso IntCntShiftJIS > IntCntUTF8 Then
                            ClsRet_Encoding = System.Text.Encoding.GetEncoding("shift_jis") '文字コード：シフトJIS
                        ElseIf IntCntUTF8 > IntCntEUCJP AndAlso IntCntUTF8 > IntCntShiftJIS Then
                            ClsRet_Encoding = System.Text.Encoding.UTF8                     '文字コード：UTF-8
                        End If
                        ' --------------------------------------------------
                    End If
                    ' --------------------------------------------------
                End If
            Catch ex As Exception

            End Try
            Return ClsRet_Encoding
        End Function
        '改行コードの取得
        Private Function GetNewLineCode(ByVal StrVal_NewLineCode As String, ByVal ClsVal_Encoding As System.Text.Encoding, ByRef ByteRef_NewLine() As Byte) As String()
            ' Returns a one-element array holding the newline after it has been encoded with
            ' ClsVal_Encoding and decoded back, and passes the encoded bytes out through
            ' ByteRef_NewLine. Example: vbCrLf with UTF-8 gives the bytes 0D 0A and the array
            ' {vbCrLf}. If an exception occurs, such as with a Nothing encoding, the result is
            ' Nothing.
            Dim AryRet_StrNewLine() As String = Nothing
            Try
                ' --------------------------------------------------
                ' 改行コード
                ' --------------------------------------------------
                If String.IsNullOrEmpty(StrVal_NewLineCode) = False Then
                    ByteRef_NewLine = ClsVal_Encoding.GetBytes(StrVal_NewLineCode)
                Else
                    ' Fallback order for an empty writer newline: the platform newline first, then
                    ' vbCrLf.
                    If String.IsNullOrEmpty(System.Environment.NewLine) = False Then
                        ByteRef_NewLine = ClsVal_Encoding.GetBytes(System.Environment.NewLine)
                    Else
                        ByteRef_NewLine = ClsVal_Encoding.GetBytes(vbCrLf)
                    End If
                End If

                ' 改行確認用文字列
                ReDim AryRet_StrNewLine(0)
                AryRet_StrNewLine(0) = ClsVal_Encoding.GetString(ByteRef_NewLine)
                ' --------------------------------------------------
            Catch ex As Exception

            End Try
            Return AryRet_StrNewLine
        End Function
        '一度の読み込み時にファイルサイズを超えた時に読み込みを停止するための処理
        Private Function GetOneReadBuffSize(ByVal IntVal_OneReadBufferSize As Integer) As Integer
            ' Sizes of 4 or less become 4096, and odd sizes go up by one so the result is even.
            ' Examples: 0 becomes 4096, 3 becomes 4096, 4097 becomes 4098, and 4096 is returned
            ' unchanged.
            Dim IntRet_OneReadBufferSize = IntVal_OneReadBufferSize
            Try
                ' --------------------------------------------------
                ' 行取得用のバイト数を算出する(読み込みバイト数は奇数は設定できない)
                ' --------------------------------------------------
                If IntRet_OneReadBufferSize <= 4 Then
                    IntRet_OneReadBufferSize = 4096
                End If
                If IntRet_OneReadBufferSize Mod 2 = 1 Then
                    IntRet_OneReadBufferSize += 1
                End If
                ' --------------------------------------------------
            Catch ex As Exception

            End Try
            Return IntRet_OneReadBufferSize
        End Function

        ''' <summary>
        ''' Returns True when the stream starts with ClsVal_Encoding's mark, and puts the mark's
        ''' length in IntRef_BOMCount; otherwise it returns False with a count of 0.
        ''' ByteRef_CheckBOM receives the bytes that were read. For a code page other than the five
        ''' Unicode ones, it exits before touching the stream and leaves ByteRef_CheckBOM as
        ''' Nothing.
        ''' </summary>
        Private Function IsBOM(ByRef Ref_FS As System.IO.FileStream, ByVal ClsVal_Encoding As System.Text.Encoding, ByRef IntRef_BOMCount As Integer, ByRef ByteRef_CheckBOM() As Byte) As Boolean
            Dim BlnRet_IsBOM As Boolean = False
            Try
                ' --------------------------------------------------
                ' BOM情報を確認する
                ' --------------------------------------------------
                IntRef_BOMCount = 0

                ' --------------------------------------------------
                ' BOM確認用バイトデータ領域の確保
                ' --------------------------------------------------
                ByteRef_CheckBOM = Nothing
                ' The code page sets how many leading bytes are read: 2 for UTF-16, 4 for UTF-32
                ' and 3 for UTF-8.
                Select Case ClsVal_Encoding.CodePage
                    Case 1200, 1201       'Unicode(プラットフォームのエンディアン)'Unicode(ビッグ エンディアン)
                        ' 2バイト判定領域
                        ReDim ByteRef_CheckBOM(1)
                    Case 12000, 12001 'UTF-32（リトル エンディアン)'UTF-32（ビッグ エンディアン）
                        ' 4バイト判定領域
                        ReDim ByteRef_CheckBOM(3)
                    Case 65001 '文字コード_S：UTF-8対応（BOM付き）
                        ' 3バイト判定領域
                        ReDim ByteRef_CheckBOM(2)
                    Case Else
                        Exit Try
                End Select

                ' --------------------------------------------------
                ' シーク開始
                ' --------------------------------------------------
                Ref_FS.Position = 0
                ' A file shorter than the mark returns fewer bytes, so the length check below
                ' fails and the result stays False with a count of 0.
                Dim LngIdx As Long = Ref_FS.Read(ByteRef_CheckBOM, 0, ByteRef_CheckBOM.Length)
                ' Rewinding after the read leaves the stream at its start whatever the result. The
                ' caller can then use IntRef_BOMCount to skip the mark.
                Ref_FS.Position = 0

                ' --------------------------------------------------
                ' BOM情報が認識されたか確認
                ' --------------------------------------------------
                If LngIdx = ByteRef_CheckBOM.Length Then
                    Select Case ClsVal_Encoding.CodePage
                        ' Only the first two bytes are compared here, so any data that begins with
                        ' FF FE passes for code page 1200.
                        Case 1200       'Unicode(プラットフォームのエンディアン)
                            If ByteRef_CheckBOM(0) = &HFF AndAlso ByteRef_CheckBOM(1) = &HFE Then
                                ' 先頭が[FF][FE]の場合
                                ' BOMあり
                                IntRef_BOMCount = 2
                                BlnRet_IsBOM = True
                            End If
                        Case 1201       'Unicode(ビッグ エンディアン)
                            If ByteRef_CheckBOM(0) = &HFE AndAlso ByteRef_CheckBOM(1) = &HFF Then
                                ' 先頭が[FE][FF]の場合
                                ' BOMあり
                                IntRef_BOMCount = 2
                                BlnRet_IsBOM = True
                            End If
                        Case 12000      'UTF-32（リトル エンディアン)
                            If ByteRef_CheckBOM(0) = &HFF AndAlso ByteRef_CheckBOM(1) = &HFE AndAlso ByteRef_CheckBOM(2) = &H0 AndAlso ByteRef_CheckBOM(3) = &H0 Then
                                ' 先頭が[FF][FE][00][00]の場合
                                ' BOMあり
                                IntRef_BOMCount = 4
                                BlnRet_IsBOM = True
                            End If
                        Case 12001      'UTF-32（ビッグ エンディアン）
                            If ByteRef_CheckBOM(0) = &H0 AndAlso ByteRef_CheckBOM(1) = &H0 AndAlso ByteRef_CheckBOM(2) = &HFE AndAlso ByteRef_CheckBOM(3) = &HFF Then
                                ' 先頭が[00][00][FE][FF]の場合
                                ' BOMあり
                                IntRef_BOMCount = 4
                                BlnRet_IsBOM = True
                            End If
                        Case 65001      '文字コード_S：UTF-8対応（BOM付き）
                            If (ByteRef_CheckBOM(0) = &HEF AndAlso ByteRef_CheckBOM(1) = &HBB AndAlso ByteRef_CheckBOM(2) = &HBF) Then
                                ' 先頭が[EF][BB][BF]の場合
                                ' BOMあり
                                IntRef_BOMCount = 3
                                BlnRet_IsBOM = True
                            End If
                    End Select
                End If
                ' --------------------------------------------------
            Catch ex As Exception

            End Try
            Return BlnRet_IsBOM
        End Function
        ''' <summary>
        ''' Returns the mark's length and fills ByteRef_BOM for code pages 1200, 1201, 12000, 12001
        ''' and 65001. Any other code page gives 0 and leaves ByteRef_BOM as Nothing, and so does a
        ''' Nothing encoding, whose exception is swallowed.
        ''' </summary>
        Private Function GetBOMCode(ByVal ClsVal_Encoding As System.Text.Encoding, ByRef ByteRef_BOM() As Byte) As Integer
            Dim IntRet_Count As Integer = 0
            Try
                ByteRef_BOM = Nothing
                ' --------------------------------------------------
                ' BOM情報を取得する
                ' --------------------------------------------------
                Select Case ClsVal_Encoding.CodePage
                    Case 1200
                        ' BOM情報あり
                        IntRet_Count = 2
                        ReDim ByteRef_BOM(IntRet_Count - 1)
                        ByteRef_BOM(0) = &HFF
                        ByteRef_BOM(1) = &HFE
                    Case 1201
                        ' BOM情報あり
                        IntRet_Count = 2
                        ReDim ByteRef_BOM(IntRet_Count - 1)
                        ByteRef_BOM(0) = &HFE
                        ByteRef_BOM(1) = &HFF
                    Case 12000
                        ' BOM情報あり
                        IntRet_Count = 4
                        ReDim ByteRef_BOM(IntRet_Count - 1)
                        ByteRef_BOM(0) = &HFF
                        ByteRef_BOM(1) = &HFE
                        ByteRef_BOM(2) = &H0
                        ByteRef_BOM(3) = &H0
                    Case 12001
                        ' BOM情報あり
                        IntRet_Count = 4
                        ReDim ByteRef_BOM(IntRet_Count - 1)
                        ByteRef_BOM(0) = &H0
                        ByteRef_BOM(1) = &H0
                        ByteRef_BOM(2) = &HFE
                        ByteRef_BOM(3) = &HFF
                    Case 65001
                        ' BOM情報あり
                        IntRet_Count = 3
                        ReDim ByteRef_BOM(IntRet_Count - 1)
                        ByteRef_BOM(0) = &HEF
                        ByteRef_BOM(1) = &HBB
                        ByteRef_BOM(2) = &HBF
                End Select
                ' --------------------------------------------------
            Catch ex As Exception

            End Try
            Return IntRet_Count
        End Function
    End Class
End Class
