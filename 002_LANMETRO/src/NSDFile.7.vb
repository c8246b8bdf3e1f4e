' Edits text files in place at the byte level, removing a number of lines from the start or the
' end and adding lines at the end or the start. The two delete methods search the raw bytes for
' the encoded newline chunk by chunk. A newline cut by a chunk border is carried into the next
' pass so it is matched once. Afterwards the kept bytes are shifted down to the file's start, or
' the file is simply shortened. Adding at the end goes through a StreamWriter in append mode,
' while adding at the start grows the file, moves the old bytes toward its end and writes the new
' text, with an optional byte order mark, in front. All public methods catch exceptions without
' rethrowing and return whatever result was set before the failure, usually zero or False.
Imports System.IO
Imports System.Text

Partial Public Class CYRIBEXFile
    Implements IDisposable
    Partial Public Class CYRIBEXTextFile
        Implements IDisposable

        ''' <summary>
        ''' 開始の行を消す関数
        ''' </summary>
        ''' <param name="StrVal_FileName">消したいテキストファイル絶対パス</param>
        ''' <param name="LngVal_CutLineCount">開始から取り除きたい行数</param>
        ''' <param name="ClsVal_Encoding">文字コード</param>
        ''' <param name="StrVal_NewLineCode">改行コード</param>
        ''' <param name="IntVal_OneReadBufferSize">一度に読み込むサイズ</param>
        ''' <returns>削除できた行数を返します。失敗すると0.</returns>
        Public Function DeleteStartLineCount(StrVal_FileName As String, _
                                             LngVal_CutLineCount As Long, _
                                             ClsVal_Encoding As Encoding, _
                                             Optional ByVal StrVal_NewLineCode As String = Nothing, _
                                             Optional ByVal IntVal_OneReadBufferSize As Integer = 4096) As Long

            'default value
            DeleteStartLineCount = 0

            ' Any exception from the helpers or the file access ends here silently with the result
            ' still 0, so a caller cannot tell a failed call from one that had nothing to remove.
            Try

                'ファイルが存在している場合
                If Cls_File.IsFile(StrVal_FileName) = True Then

                    'LngVal_CutLineCountが0なら処理なし
                    Dim LngTmp_CutLineCountVal As Long = LngVal_CutLineCount
                    ' A count of zero or below returns 0 without opening the file.
                    ' LngTmp_CutLineCountVal is a working copy that the search lowers once per
                    ' newline found, and reaching zero ends the search.
                    If LngTmp_CutLineCountVal > 0 Then

                        'read line count
                        Dim LngTmp_ReadLineCount As Long = 0

                        ' GetNewLineCode fills this with the encoded newline bytes used as the
                        ' search pattern; only pattern lengths of 1, 2 and 4 bytes have search
                        ' branches below.
                        Dim ByteAryTmp_newline_tmp As Byte() = Nothing
                        '改行コードをバイト配列にする
                        GetNewLineCode(StrVal_NewLineCode, ClsVal_Encoding, ByteAryTmp_newline_tmp)

                        'file read stream
                        Dim FileSTreamTmp_r As FileStream = Nothing

                        'ファイルサイズを取得
                        Dim LngTmp_FileSize As Long = Cls_File.GetFileSize(StrVal_FileName)

                        '1度のRead容量
                        Dim IntTmp_OneReadSize As Integer = 0
                        ' The chunk size comes from GetOneReadBuffSize, not straight from the
                        ' argument, and sets how many file bytes one pass reads.
                        IntTmp_OneReadSize = GetOneReadBuffSize(IntVal_OneReadBufferSize)

                        '1度の処理 read read container
                        Dim IntTmp_OneReadRW As Integer = IntTmp_OneReadSize

                        'write start pointer
                        Dim LngTmp_WriteStartPos As Long = 0

                        ' Carry count: how many bytes at the end of the previous buffer matched
                        ' the first bytes of the newline. Those bytes are cut from that buffer and
                        ' placed at the front of the next one, so a newline split by a chunk
                        ' border is still found, and found once. Example with CR LF: a buffer
                        ' ending in CR sets this to 1, and the next buffer starts with that CR
                        ' followed by the newly read bytes.
                        Dim IntTmp_BeforBuffNewCode As Integer = 0

                        ' Both streams open with FileShare.ReadWrite so the read-write stream
                        ' opened after the search can coexist with this read stream on the same
                        ' file.
                        Try

                            'read start
                            FileSTreamTmp_r = New FileStream( _
                                                    StrVal_FileName, _
                                                    FileMode.Open, _
                                                    FileAccess.Read, _
                                                    FileShare.ReadWrite _
                                                )

                            Dim IntTmp_FilestartByteCount As Integer = 0
                            Dim ByteAryTmp_FileRptr_tmp As Byte() = Nothing
                            ' IsBOM fills IntTmp_FilestartByteCount and ByteAryTmp_FileRptr_tmp
                            ' from the start of the file; when that count is nonzero, those bytes
                            ' are written back at offset 0 before the kept data, so the leading
                            ' bytes survive the shift.
                            IsBOM(FileSTreamTmp_r, ClsVal_Encoding, IntTmp_FilestartByteCount, ByteAryTmp_FileRptr_tmp)

                            Dim ByteAryTmp_ByteData_O() As Byte = Nothing
                            Dim IntTmp_ByteDataLength As Integer = 0

                            'lastreadlinenewline:改行が出てきたか

                            Do

                                ' Each pass allocates a fresh buffer sized for the carried bytes
                                ' plus the bytes to read.
                                ByteAryTmp_ByteData_O = Nothing
                                IntTmp_OneReadRW = IntTmp_OneReadSize
                                ' An odd carry (1 or 3) makes this pass request one byte more than
                                ' the usual chunk size.
                                If IntTmp_BeforBuffNewCode Mod 2 = 1 Then
                                    IntTmp_OneReadRW = IntTmp_OneReadRW + 1
                                End If
                                ' Buffer length is carry plus bytes requested. Example: a
                                ' 4096-byte chunk with a carry of 1 requests 4097 bytes into a
                                ' 4098-byte buffer.
                                Dim LngTmp_OneReadLast As Long = IntTmp_OneReadRW + IntTmp_BeforBuffNewCode

                                ReDim ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 1)
                                ' Reading starts at index carry, leaving the front free for the
                                ' carried newline bytes restored below. A count below
                                ' IntTmp_OneReadRW means the end of the file was reached, which
                                ' also ends the outer loop.
                                IntTmp_ByteDataLength = FileSTreamTmp_r.Read(ByteAryTmp_ByteData_O, IntTmp_BeforBuffNewCode, IntTmp_OneReadRW)

                                ' The carried bytes are rebuilt from the newline pattern itself
                                ' instead of being saved, which works because a carry is only set
                                ' when those bytes matched the pattern's first bytes exactly.
                                Select Case IntTmp_BeforBuffNewCode

                                    Case 1
                                        ByteAryTmp_ByteData_O(0) = ByteAryTmp_newline_tmp(0)

                                    Case 2
                                        ByteAryTmp_ByteData_O(0) = ByteAryTmp_newline_tmp(0)
                                        ByteAryTmp_ByteData_O(1) = ByteAryTmp_newline_tmp(1)

                                    Case 3
                                        ByteAryTmp_ByteData_O(0) = ByteAryTmp_newline_tmp(0)
                                        ByteAryTmp_ByteData_O(1) = ByteAryTmp_newline_tmp(1)
                                        ByteAryTmp_ByteData_O(2) = ByteAryTmp_newline_tmp(2)

                                    Case 4
                                        ByteAryTmp_ByteData_O(0) = ByteAryTmp_newline_tmp(0)
                                        ByteAryTmp_ByteData_O(1) = ByteAryTmp_newline_tmp(1)
                                        ByteAryTmp_ByteData_O(2) = ByteAryTmp_newline_tmp(2)
                                        ByteAryTmp_ByteData_O(3) = ByteAryTmp_newline_tmp(3)

                                    Case Else

                                End Select

                                ' A read shorter than the newline cannot hold one, so the search
                                ' is skipped; in that case the carry keeps its old value.
                                If IntTmp_ByteDataLength >= ByteAryTmp_newline_tmp.Length Then

                                    'read second newline check
                                    IntTmp_BeforBuffNewCode = 0

                                    ' The next carry is decided by testing whether the buffer's
                                    ' tail matches the whole newline or its leading part, longest
                                    ' match first.
                                    Select Case ByteAryTmp_newline_tmp.Length

                                        Case 1

                                            If ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 1) = ByteAryTmp_newline_tmp(0) Then  '1byte
                                                'last read smp newline
                                                IntTmp_BeforBuffNewCode = 1
                                            End If

                                        ' Example with CR LF: a tail of CR LF gives carry 2 and is
                                        ' searched again as the start of the next buffer; a tail
                                        ' ending only in CR gives carry 1, so that CR is tested
                                        ' with the byte that follows it in the file.
                                        Case 2
                                            If ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 2) = ByteAryTmp_newline_tmp(0) AndAlso _
                                                    ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 1) = ByteAryTmp_newline_tmp(1) Then 'CRLF(1byteありえない)
                                                IntTmp_BeforBuffNewCode = 2
                                            ElseIf ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 1) = ByteAryTmp_newline_tmp(0) Then 'LF(50% 1byte)
                                                IntTmp_BeforBuffNewCode = 1
                                            End If

                                        ' For 4-byte patterns the full pattern and its first three
                                        ' and first two bytes are tested; a tail matching only the
                                        ' first byte sets no carry.
                                        Case 4
                                            If ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 4) = ByteAryTmp_newline_tmp(0) AndAlso _
                                                    ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 3) = ByteAryTmp_newline_tmp(1) AndAlso _
                                                    ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 2) = ByteAryTmp_newline_tmp(2) AndAlso _
                                                    ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 1) = ByteAryTmp_newline_tmp(3) Then

                                                IntTmp_BeforBuffNewCode = 4

                                            ElseIf ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 3) = ByteAryTmp_newline_tmp(0) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 2) = ByteAryTmp_newline_tmp(1) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 1) = ByteAryTmp_newline_tmp(2) Then

                                                IntTmp_BeforBuffNewCode = 3

                                            ElseIf ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 2) = ByteAryTmp_newline_tmp(0) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_OneReadLast - 1) = ByteAryTmp_newline_tmp(1) Then

                                                IntTmp_BeforBuffNewCode = 2

                                            End If

                                    End Select

                                    ' Removes the carried bytes from this buffer so they are
                                    ' searched only once, as the front of the next buffer.
                                    If IntTmp_BeforBuffNewCode <> 0 Then
                                        ReDim Preserve ByteAryTmp_ByteData_O(LngTmp_OneReadLast - IntTmp_BeforBuffNewCode - 1)
                                    End If

                                    ' On the final, short read the unused end of the buffer is
                                    ' cut, leaving carry plus bytes read. Example: carry 0, 4096
                                    ' requested and 100 read leaves a 100-byte buffer.
                                    If IntTmp_ByteDataLength < IntTmp_OneReadRW Then
                                        ReDim Preserve ByteAryTmp_ByteData_O(IntTmp_ByteDataLength + LngTmp_OneReadLast - IntTmp_OneReadRW - 1)
                                    End If

                                    Dim LngTmp_ByteData_Pointer As Integer = 0
                                    ' The last index at which a whole newline can begin, so the
                                    ' comparisons of later bytes never index past the buffer.
                                    Dim LngTmp_ByteData_EndPointer As Integer = ByteAryTmp_ByteData_O.Length - 1 - (ByteAryTmp_newline_tmp.Length - 1)
                                    '検索

                                    Select Case ByteAryTmp_newline_tmp.Length

                                        ' LngTmp_WriteStartPos grows by one for each byte examined
                                        ' and so counts bytes consumed since the scan began; on
                                        ' the newline that completes the count it is moved past
                                        ' that newline and the scan stops.
                                        Case 1
                                            Do
                                                If LngTmp_ByteData_Pointer > LngTmp_ByteData_EndPointer Then
                                                    Exit Do
                                                End If

                                                If ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer) = ByteAryTmp_newline_tmp(0) Then
                                                    ' Every newline found closes one line that is to be
                                                    ' removed.
                                                    LngTmp_CutLineCountVal = LngTmp_CutLineCountVal - 1
                                                    LngTmp_ReadLineCount = LngTmp_ReadLineCount + 1
                                                    ' Example: removing 2 lines from 'a' LF 'b' LF 'c'
                                                    ' stops at the second LF at offset 3, and adding the
                                                    ' newline length gives 4, so the kept data starts at
                                                    ' 'c'.
                                                    If LngTmp_CutLineCountVal = 0 Then
                                                        'end
                                                        LngTmp_WriteStartPos = LngTmp_WriteStartPos + ByteAryTmp_newline_tmp.Length
                                                        Exit Do
                                                    End If

                                                End If

                                                LngTmp_WriteStartPos = LngTmp_WriteStartPos + 1
                                                LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer + 1

                                            Loop

                                        Case 2

                                            Do
                                                If LngTmp_ByteData_Pointer > LngTmp_ByteData_EndPointer Then
                                                    ' When the pointer passes the last possible start,
                                                    ' the bytes still left in the buffer are added to
                                                    ' LngTmp_WriteStartPos so it stays in step with the
                                                    ' file across passes.
                                                    LngTmp_WriteStartPos = LngTmp_WriteStartPos + (ByteAryTmp_ByteData_O.Length - LngTmp_ByteData_Pointer)
                                                    Exit Do
                                                End If

                                                If ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer) = ByteAryTmp_newline_tmp(0) AndAlso _
                                                    ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer + 1) = ByteAryTmp_newline_tmp(1) Then

                                                    ' A complete pair closes one line; the matching
                                                    ' continues at the byte after the pair unless the
                                                    ' count has reached zero.
                                                    LngTmp_CutLineCountVal = LngTmp_CutLineCountVal - 1
                                                    LngTmp_ReadLineCount = LngTmp_ReadLineCount + 1
                                                    If LngTmp_CutLineCountVal = 0 Then
                                                        'end
                                                        LngTmp_WriteStartPos = LngTmp_WriteStartPos + ByteAryTmp_newline_tmp.Length
                                                        Exit Do
                                                    End If

                                                    ' A match that is not the last skips both bytes, one
                                                    ' step here and one below, so the second byte of the
                                                    ' pair is not tested as the start of another
                                                    ' newline.
                                                    LngTmp_WriteStartPos = LngTmp_WriteStartPos + 1
                                                    LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer + 1

                                                End If

                                                LngTmp_WriteStartPos = LngTmp_WriteStartPos + 1
                                                LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer + 1

                                            Loop

                                        Case 4
                                            Do
                                                If LngTmp_ByteData_Pointer > LngTmp_ByteData_EndPointer Then
                                                    ' The bytes the 4-byte search cannot reach at the
                                                    ' buffer's end are still counted into
                                                    ' LngTmp_WriteStartPos.
                                                    LngTmp_WriteStartPos = LngTmp_WriteStartPos + (ByteAryTmp_ByteData_O.Length - LngTmp_ByteData_Pointer)
                                                    Exit Do
                                                End If

                                                If ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer) = ByteAryTmp_newline_tmp(0) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer + 1) = ByteAryTmp_newline_tmp(1) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer + 2) = ByteAryTmp_newline_tmp(2) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer + 3) = ByteAryTmp_newline_tmp(3) Then

                                                    ' A full 4-byte match closes one line in the same
                                                    ' way as the shorter patterns.
                                                    LngTmp_CutLineCountVal = LngTmp_CutLineCountVal - 1
                                                    LngTmp_ReadLineCount = LngTmp_ReadLineCount + 1
                                                    If LngTmp_CutLineCountVal = 0 Then
                                                        'end
                                                        LngTmp_WriteStartPos = LngTmp_WriteStartPos + ByteAryTmp_newline_tmp.Length
                                                        Exit Do
                                                    End If

                                                    ' Together with the step below this skips all four
                                                    ' bytes of a matched newline.
                                                    LngTmp_WriteStartPos = LngTmp_WriteStartPos + 3
                                                    LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer + 3

                                                End If

                                                LngTmp_WriteStartPos = LngTmp_WriteStartPos + 1
                                                LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer + 1

                                            Loop

                                    End Select

                                End If

                                ' The search stops as soon as enough newlines are found; otherwise
                                ' it continues until a short read shows the file's end.
                                If LngTmp_CutLineCountVal = 0 Then Exit Do

                            Loop While IntTmp_ByteDataLength >= IntTmp_OneReadRW

                            'You've reached the end or 0

                            Dim FileStreamTmp_rw As FileStream = Nothing

                            ' A second stream opened for reading and writing moves the kept bytes
                            ' down to the file's start while the read stream keeps reading further
                            ' on.
                            Try

                                '読み書きモードを開く
                                FileStreamTmp_rw = New FileStream( _
                                                        StrVal_FileName, _
                                                        FileMode.Open, _
                                                        FileAccess.ReadWrite, _
                                                        FileShare.ReadWrite _
                                                    )

                                '1度の処理 read read container
                                IntTmp_OneReadRW = IntTmp_OneReadSize

                                ' This becomes the new file length; if it stays at 0 the file is
                                ' emptied.
                                Dim LngTmp_NewFileEndLength As Long = 0

                                ' When the file ran out before enough newlines were found, the
                                ' tail is counted as one more line and nothing is copied, so the
                                ' file, leading bytes included, is cut to zero bytes. Example:
                                ' asking to remove 5 lines from a file with 2 newlines returns 3
                                ' and leaves an empty file.
                                If LngTmp_CutLineCountVal <> 0 Then
                                    LngTmp_ReadLineCount = LngTmp_ReadLineCount + 1
                                Else
                                    'end
                                    'set one read value
                                    FileSTreamTmp_r.Position = LngTmp_WriteStartPos

                                    ' The read stream has been moved to LngTmp_WriteStartPos, the
                                    ' first byte after the removed lines, and from there the rest
                                    ' of the file is copied chunk by chunk to the start through
                                    ' the write stream.
                                    Dim IntTmp_ReadByteCount As Integer = 0
                                    Dim BlnTmp_First As Boolean = True

                                    Do
                                        Dim ByteAryTmp_byte_dP As Byte() = Nothing
                                        ReDim ByteAryTmp_byte_dP(IntTmp_OneReadSize - 1)
                                        IntTmp_ReadByteCount = FileSTreamTmp_r.Read(ByteAryTmp_byte_dP, 0, IntTmp_OneReadSize)

                                        ' A zero-byte read means nothing follows the removed
                                        ' lines; leaving before the first write also skips the
                                        ' leading bytes, so the file ends up empty.
                                        If IntTmp_ReadByteCount = 0 Then
                                            'none 0byte End and exit do
                                            Exit Do
                                        Else
                                            ' The last chunk is trimmed to the bytes read so no
                                            ' stale buffer bytes are written.
                                            If IntTmp_ReadByteCount < IntTmp_OneReadSize Then
                                                ReDim Preserve ByteAryTmp_byte_dP(IntTmp_ReadByteCount - 1)
                                            End If
                                        End If

                                        ' Only before the first chunk are the leading bytes saved
                                        ' by IsBOM written, so the kept data follows them.
                                        If BlnTmp_First = True Then
                                            If IntTmp_FilestartByteCount Then
                                                FileStreamTmp_rw.Write(ByteAryTmp_FileRptr_tmp, 0, ByteAryTmp_FileRptr_tmp.Length)
                                                LngTmp_NewFileEndLength = LngTmp_NewFileEndLength + ByteAryTmp_FileRptr_tmp.Length
                                            End If
                                            BlnTmp_First = False
                                        End If

                                        'byteData Write
                                        FileStreamTmp_rw.Write(ByteAryTmp_byte_dP, 0, ByteAryTmp_byte_dP.Length)
                                        ' The new length is the leading bytes plus every copied
                                        ' byte.
                                        LngTmp_NewFileEndLength = LngTmp_NewFileEndLength + ByteAryTmp_byte_dP.Length

                                    Loop While IntTmp_ReadByteCount = IntTmp_OneReadSize

                                End If

                                ' Cuts off the old tail that lies beyond the copied data. Example:
                                ' a 10-byte file with no leading bytes, whose removed lines take 4
                                ' bytes, ends at length 6.
                                FileStreamTmp_rw.SetLength(LngTmp_NewFileEndLength)
                                FileStreamTmp_rw.Flush()
                                FileStreamTmp_rw.Close()

                                ' Set only after the copy and truncation succeeded; it is the
                                ' number of newlines consumed, or that plus one when the file ran
                                ' out first.
                                DeleteStartLineCount = LngTmp_ReadLineCount

                            Catch ex As Exception

                            Finally
                                ' Disposing in Finally releases the write handle even when a write
                                ' threw.
                                If FileStreamTmp_rw IsNot Nothing Then
                                    FileStreamTmp_rw.Dispose()
                                    FileStreamTmp_rw = Nothing
                                End If
                            End Try

                            ' The read stream is closed only after the write stream is done,
                            ' because the copy loop reads through it.
                            FileSTreamTmp_r.Close()

                        Catch ex As Exception

                        Finally
                            ' Runs on every path, so the read handle is released even when the
                            ' search or the copy threw.
                            If FileSTreamTmp_r IsNot Nothing Then
                                FileSTreamTmp_r.Dispose()
                                FileSTreamTmp_r = Nothing
                            End If
                        End Try

                    End If

                End If

            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' 最後から行を消す関数
        ''' </summary>
        ''' <param name="StrVal_FileName">消したいテキストファイル絶対パス</param>
        ''' <param name="LngVal_CutLineCount">末尾から取り除きたい行数</param>
        ''' <returns>削除できた行数を返します。失敗すると0.</returns>
        Public Function DeleteEndLineCount(StrVal_FileName As String, _
                                           LngVal_CutLineCount As Long _
                                           ) As Long

            'default value
            DeleteEndLineCount = 0
            ' Any failure here leaves the result at 0.
            Try

                Dim EncodeingTmp_return As Encoding = Nothing

                ' Registering CodePagesEncodingProvider makes legacy code-page encodings available
                ' to GetEncoding on .NET Core and later; it is repeated on every call.
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

                ' In the main overload the encoding is only used to turn the newline into bytes.
                EncodeingTmp_return = System.Text.Encoding.GetEncoding("UTF-8")

                ' Delegates to the Encoding overload, passing Nothing as the newline for
                ' GetNewLineCode to resolve and a 4096-byte chunk.
                DeleteEndLineCount = DeleteEndLineCount(StrVal_FileName, _
                                                        LngVal_CutLineCount, _
                                                        EncodeingTmp_return, _
                                                        Nothing, _
                                                        4096)

            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' 最後から行を消す関数
        ''' </summary>
        ''' <param name="StrVal_FileName">消したいテキストファイル絶対パス</param>
        ''' <param name="LngVal_CutLineCount">末尾から取り除きたい行数</param>
        '''<param name="StrVal_EncodeingName">文字コード名(UTF8など)</param>
        ''' <returns>削除できた行数を返します。失敗すると0.</returns>
        Public Function DeleteEndLineCount(StrVal_FileName As String, _
                                            LngVal_CutLineCount As Long, _
                                            StrVal_EncodeingName As String
                                        ) As Long

            'default value
            DeleteEndLineCount = 0
            ' An encoding name that GetEncoding does not know throws, and the exception is caught
            ' here, so the result stays 0.
            Try

                Dim EncodeingTmp_return As Encoding = Nothing

                ' The provider is registered before the lookup so names of code-page encodings can
                ' be resolved.
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

                ' The name is resolved as given; the resulting encoding only decides the newline
                ' bytes searched for.
                EncodeingTmp_return = System.Text.Encoding.GetEncoding(StrVal_EncodeingName)

                ' Delegates to the Encoding overload with Nothing as the newline and a 4096-byte
                ' chunk.
                DeleteEndLineCount = DeleteEndLineCount(StrVal_FileName, _
                                                        LngVal_CutLineCount, _
                                                        EncodeingTmp_return, _
                                                        Nothing, _
                                                        4096)

            Catch ex As Exception

            End Try

        End Function


        ''' <summary>
        ''' 最後から行を消す関数
        ''' </summary>
        ''' <param name="StrVal_FileName">消したいテキストファイル絶対パス</param>
        ''' <param name="LngVal_CutLineCount">末尾から取り除きたい行数</param>
        '''<param name="IntVal_EncodeCodePage">文字コードコードページコード(65001 UTF-8など)</param>
        ''' <returns>削除できた行数を返します。失敗すると0.</returns>
        Public Function DeleteEndLineCount(StrVal_FileName As String, _
                                            LngVal_CutLineCount As Long, _
                                            IntVal_EncodeCodePage As Integer
                                        ) As Long

            'default value
            DeleteEndLineCount = 0
            ' A code page that is neither built in nor supplied by the registered provider throws,
            ' and the result stays 0.
            Try

                Dim EncodeingTmp_return As Encoding = Nothing

                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

                ' The number is passed straight to GetEncoding after the provider is registered.
                EncodeingTmp_return = System.Text.Encoding.GetEncoding(IntVal_EncodeCodePage)

                ' Delegates to the Encoding overload with Nothing as the newline and a 4096-byte
                ' chunk.
                DeleteEndLineCount = DeleteEndLineCount(StrVal_FileName, _
                                                        LngVal_CutLineCount, _
                                                        EncodeingTmp_return, _
                                                        Nothing, _
                                                        4096)

            Catch ex As Exception

            End Try

        End Function


        ''' <summary>
        ''' 最後から行を消す関数
        ''' </summary>
        ''' <param name="StrVal_FileName">消したいテキストファイル絶対パス</param>
        ''' <param name="LngVal_CutLineCount">末尾から取り除きたい行数</param>
        ''' <param name="ClsVal_Encoding">文字コード</param>
        ''' <param name="StrVal_NewLineCode">改行コード</param>
        ''' <param name="IntVal_OneReadBufferSize">一度に読み込むサイズ</param>
        ''' <returns>削除できた行数を返します。失敗すると0.</returns>
        Public Function DeleteEndLineCount(StrVal_FileName As String, _
                                    LngVal_CutLineCount As Long, _
                                    ClsVal_Encoding As Encoding, _
                                    Optional ByVal StrVal_NewLineCode As String = Nothing, _
                                    Optional ByVal IntVal_OneReadBufferSize As Integer = 4096) As Long

            'default value
            DeleteEndLineCount = 0

            ' Exceptions are swallowed, so a failure anywhere returns 0 and leaves the file as it
            ' was unless the length was already changed.
            Try

                'ファイルが存在している場合
                If Cls_File.IsFile(StrVal_FileName) = True Then

                    'LngVal_CutLineCountが0なら処理なし
                    Dim LngTmp_CutLineCountVal As Long = LngVal_CutLineCount
                    ' A count of zero or below returns 0 without opening the file; the working
                    ' copy is lowered once per counted line.
                    If LngTmp_CutLineCountVal > 0 Then

                        'read line count
                        Dim LngTmp_ReadLineCount As Long = 0

                        ' The newline pattern from GetNewLineCode; the backward search has
                        ' branches for lengths 1, 2 and 4.
                        Dim ByteAryTmp_newline_tmp As Byte() = Nothing
                        '改行コードをバイト配列にする
                        GetNewLineCode(StrVal_NewLineCode, ClsVal_Encoding, ByteAryTmp_newline_tmp)

                        'file read stream
                        Dim FileSTreamTmp_r As FileStream = Nothing

                        '1度のRead容量
                        Dim IntTmp_OneReadSize As Integer = 0
                        ' Chunk size for each backward pass.
                        IntTmp_OneReadSize = GetOneReadBuffSize(IntVal_OneReadBufferSize)

                        '1度の処理 read read container
                        Dim IntTmp_OneReadRW As Integer = IntTmp_OneReadSize

                        'file read pointer
                        Dim LngTmp_ReadPos As Long = Cls_File.GetFileSize(StrVal_FileName)
                        'write start pointer
                        Dim LngTmp_WriteStartPos As Long = LngTmp_ReadPos
                        ' LngTmp_WriteStartPos follows the scan as the file offset one past the
                        ' byte under the pointer. LngTmp_ByteDataEnd is the length the file will
                        ' be cut to; it starts at the file size and, each time a line is counted,
                        ' moves to just after the newline found, so that newline stays and
                        ' everything after it goes.
                        Dim LngTmp_ByteDataEnd As Long = LngTmp_ReadPos
                        ' Carry count for the backward scan: how many bytes at the start of the
                        ' later buffer matched the end of the newline. They are left unsearched
                        ' there and rebuilt from the pattern at the end of the next, earlier
                        ' buffer, so a newline split by a chunk border is matched once.
                        Dim IntTmp_BeforBuffNewCode As Integer = 0

                        ' Both streams share read-write access so the second stream can open the
                        ' file while this one is still open.
                        Try

                            '1度の処理 read read container
                            Dim IntTmp_OneWriteRW As Integer = 0
                            '1度の処理 read read container
                            Dim IntTmp_OneWRestLenght As Integer = 0

                            'read start
                            FileSTreamTmp_r = New FileStream( _
                                                    StrVal_FileName, _
                                                    FileMode.Open, _
                                                    FileAccess.Read, _
                                                    FileShare.ReadWrite _
                                                )

                            Dim ByteAryTmp_ByteData_O() As Byte = Nothing
                            Dim IntTmp_ByteDataLength As Integer = 0

                            'lastreadlinenewline:改行が出てきたか

                            Do

                                ByteAryTmp_ByteData_O = Nothing
                                IntTmp_OneReadRW = IntTmp_OneReadSize
                                ' An odd carry makes this pass request one byte more than the
                                ' usual chunk size.
                                If IntTmp_BeforBuffNewCode Mod 2 = 1 Then
                                    IntTmp_OneReadRW = IntTmp_OneReadRW + 1
                                End If
                                IntTmp_OneWRestLenght = 0

                                ' Near the start of the file fewer bytes remain than a full chunk,
                                ' so only LngTmp_ReadPos bytes are read; that short read also ends
                                ' the outer loop.
                                If LngTmp_ReadPos < IntTmp_OneReadRW Then

                                    'The end of the read
                                    'Can return number of bytes
                                    IntTmp_OneWRestLenght = LngTmp_ReadPos

                                Else
                                    IntTmp_OneWRestLenght = IntTmp_OneReadRW
                                End If


                                '============================================================
                                '1度の処理 read read container
                                IntTmp_OneWriteRW = IntTmp_OneWRestLenght
                                ' The buffer holds the bytes to read plus the carried newline
                                ' tail. Example: with 100 bytes left and a carry of 1, 100 bytes
                                ' are read into a 101-byte buffer whose last byte is the newline's
                                ' final byte.
                                IntTmp_OneWRestLenght = IntTmp_OneWRestLenght + IntTmp_BeforBuffNewCode


                                ReDim ByteAryTmp_ByteData_O(IntTmp_OneWRestLenght - 1)
                                ' The read position moves back by the bytes to read, so each pass
                                ' covers the range just before the previous one.
                                LngTmp_ReadPos = LngTmp_ReadPos - IntTmp_OneWriteRW
                                FileSTreamTmp_r.Position = LngTmp_ReadPos

                                ' File bytes fill the buffer from index 0, leaving the final carry
                                ' slots for the newline tail.
                                IntTmp_ByteDataLength = FileSTreamTmp_r.Read(ByteAryTmp_ByteData_O, 0, IntTmp_OneWriteRW)

                                ' The carried bytes are rebuilt from the end of the newline
                                ' pattern and placed at the buffer's end, where they stand for the
                                ' file bytes that began the previous buffer.
                                Select Case IntTmp_BeforBuffNewCode

                                    Case 1
                                        ByteAryTmp_ByteData_O(ByteAryTmp_ByteData_O.Length - 1) = ByteAryTmp_newline_tmp(ByteAryTmp_newline_tmp.Length - 1)

                                    Case 2
                                        ByteAryTmp_ByteData_O(ByteAryTmp_ByteData_O.Length - 2) = ByteAryTmp_newline_tmp(ByteAryTmp_newline_tmp.Length - 2)
                                        ByteAryTmp_ByteData_O(ByteAryTmp_ByteData_O.Length - 1) = ByteAryTmp_newline_tmp(ByteAryTmp_newline_tmp.Length - 1)

                                    Case 3
                                        ByteAryTmp_ByteData_O(ByteAryTmp_ByteData_O.Length - 3) = ByteAryTmp_newline_tmp(ByteAryTmp_newline_tmp.Length - 3)
                                        ByteAryTmp_ByteData_O(ByteAryTmp_ByteData_O.Length - 2) = ByteAryTmp_newline_tmp(ByteAryTmp_newline_tmp.Length - 2)
                                        ByteAryTmp_ByteData_O(ByteAryTmp_ByteData_O.Length - 1) = ByteAryTmp_newline_tmp(ByteAryTmp_newline_tmp.Length - 1)

                                    Case Else

                                End Select

                                ' A read shorter than the newline holds no complete one, so the
                                ' search is skipped and the carry is kept.
                                If IntTmp_ByteDataLength >= ByteAryTmp_newline_tmp.Length Then

                                    'read second newline check
                                    IntTmp_BeforBuffNewCode = 0

                                    ' The new carry tests whether the buffer starts with a
                                    ' trailing part of the newline, longest first. Example with CR
                                    ' LF: a buffer starting with LF gives carry 1, since its CR
                                    ' may be the last byte of the next, earlier buffer. A 1-byte
                                    ' newline never needs a carry.
                                    Select Case ByteAryTmp_newline_tmp.Length

                                        Case 1

                                        Case 2

                                            If ByteAryTmp_ByteData_O(0) = ByteAryTmp_newline_tmp(1) Then '(50% 1byte)
                                                'last read smp newline
                                                IntTmp_BeforBuffNewCode = 1
                                            End If

                                        ' For 4-byte patterns the last three, last two and last
                                        ' byte of the pattern are tested against the buffer's
                                        ' first bytes.
                                        Case 4

                                            If ByteAryTmp_ByteData_O(0) = ByteAryTmp_newline_tmp(1) AndAlso _
                                                    ByteAryTmp_ByteData_O(1) = ByteAryTmp_newline_tmp(2) AndAlso _
                                                    ByteAryTmp_ByteData_O(2) = ByteAryTmp_newline_tmp(3) Then

                                                IntTmp_BeforBuffNewCode = 3

                                            ElseIf ByteAryTmp_ByteData_O(0) = ByteAryTmp_newline_tmp(2) AndAlso _
                                                ByteAryTmp_ByteData_O(1) = ByteAryTmp_newline_tmp(3) Then

                                                IntTmp_BeforBuffNewCode = 2

                                            ElseIf ByteAryTmp_ByteData_O(0) = ByteAryTmp_newline_tmp(3) Then

                                                IntTmp_BeforBuffNewCode = 1

                                            End If

                                    End Select

                                    ' The scan runs from the buffer's last byte, including any
                                    ' carry bytes, down toward index 0.
                                    Dim LngTmp_ByteData_Pointer As Integer = ByteAryTmp_ByteData_O.Length - 1
                                    Dim LngTmp_ByteData_EndPointer As Integer = 0
                                    '検索

                                    Select Case ByteAryTmp_newline_tmp.Length

                                        ' Example: removing 1 line from 'a' LF 'b' LF 'c' LF (6
                                        ' bytes) passes over the final LF at offset 5, counts the
                                        ' LF at offset 3 and sets LngTmp_ByteDataEnd to 4, leaving
                                        ' 'a' LF 'b' LF.
                                        Case 1

                                            Do
                                                If LngTmp_ByteData_Pointer < LngTmp_ByteData_EndPointer Then
                                                    Exit Do
                                                End If

                                                ' A newline that ends the file closes the last line and is not counted.
                                                If ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer) = ByteAryTmp_newline_tmp(0) AndAlso LngTmp_WriteStartPos <> LngTmp_ByteDataEnd Then
                                                    LngTmp_CutLineCountVal = LngTmp_CutLineCountVal - 1
                                                    LngTmp_ReadLineCount = LngTmp_ReadLineCount + 1
                                                    ' Moving the cut point to just after this newline
                                                    ' keeps the newline that ends the line before the
                                                    ' removed one.
                                                    LngTmp_ByteDataEnd = LngTmp_WriteStartPos
                                                    If LngTmp_CutLineCountVal = 0 Then
                                                        'end
                                                        Exit Do
                                                    End If

                                                End If

                                                ' Keeps LngTmp_WriteStartPos one past the pointer's
                                                ' file offset as both step down.
                                                LngTmp_WriteStartPos = LngTmp_WriteStartPos - 1
                                                LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer - 1

                                            Loop

                                        ' Case 2 compares the pair ending at the pointer, so it
                                        ' stops one byte early, and also before the carry bytes at
                                        ' the buffer's start, which the next pass will match.
                                        Case 2

                                            Do
                                                If LngTmp_ByteData_Pointer < LngTmp_ByteData_EndPointer + 1 + IntTmp_BeforBuffNewCode Then

                                                    If LngTmp_ByteData_Pointer >= 0 Then
                                                        If IntTmp_BeforBuffNewCode Then
                                                            ' On leaving, LngTmp_WriteStartPos drops by the
                                                            ' bytes not scanned, ending at this buffer's file
                                                            ' offset plus the carry, which is one past the last
                                                            ' byte of the next buffer once the carry is
                                                            ' appended. Example: buffer starting at offset 1000,
                                                            ' pointer stopped at 1, carry 1: 1002 minus (1 + 1 -
                                                            ' 1) gives 1001.
                                                            LngTmp_WriteStartPos = LngTmp_WriteStartPos - (LngTmp_ByteData_Pointer + 1 - IntTmp_BeforBuffNewCode)
                                                        Else
                                                            LngTmp_WriteStartPos = LngTmp_WriteStartPos - (LngTmp_ByteData_Pointer + 1)
                                                        End If
                                                    End If
                                                    Exit Do
                                                End If

                                                ' A pair counts only when it does not end at the
                                                ' current cut point, which keeps a newline that ends
                                                ' the file from being counted as a line.
                                                If ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer - 1) = ByteAryTmp_newline_tmp(0) AndAlso _
                                                    ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer) = ByteAryTmp_newline_tmp(1) AndAlso _
                                                    LngTmp_WriteStartPos <> LngTmp_ByteDataEnd Then

                                                    LngTmp_CutLineCountVal = LngTmp_CutLineCountVal - 1
                                                    LngTmp_ReadLineCount = LngTmp_ReadLineCount + 1
                                                    ' The new cut point is just after this pair, so the
                                                    ' newline before the removed line is kept.
                                                    LngTmp_ByteDataEnd = LngTmp_WriteStartPos
                                                    If LngTmp_CutLineCountVal = 0 Then
                                                        'end
                                                        Exit Do
                                                    End If

                                                    ' A counted pair that is not the last moves past
                                                    ' both bytes, one step here and one below.
                                                    LngTmp_WriteStartPos = LngTmp_WriteStartPos - 1
                                                    LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer - 1

                                                End If

                                                LngTmp_WriteStartPos = LngTmp_WriteStartPos - 1
                                                LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer - 1

                                            Loop

                                        Case 4

                                            Do
                                                ' Case 4 stops three bytes early so the comparison
                                                ' of four bytes ending at the pointer stays inside
                                                ' the buffer, and also before the carry bytes at the
                                                ' buffer's start.
                                                If LngTmp_ByteData_Pointer < LngTmp_ByteData_EndPointer + 3 + IntTmp_BeforBuffNewCode Then

                                                    If LngTmp_ByteData_Pointer >= 0 Then
                                                        If IntTmp_BeforBuffNewCode Then
                                                            ' Same adjustment as for 2-byte newlines:
                                                            ' LngTmp_WriteStartPos ends at the buffer's file
                                                            ' offset plus the carry.
                                                            LngTmp_WriteStartPos = LngTmp_WriteStartPos - (LngTmp_ByteData_Pointer + 1 - IntTmp_BeforBuffNewCode)
                                                        Else
                                                            LngTmp_WriteStartPos = LngTmp_WriteStartPos - (LngTmp_ByteData_Pointer + 1)
                                                        End If
                                                    End If
                                                    Exit Do
                                                End If

                                                ' Four bytes ending at the pointer must equal the
                                                ' pattern and must not end at the current cut point.
                                                If ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer - 3) = ByteAryTmp_newline_tmp(0) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer - 2) = ByteAryTmp_newline_tmp(1) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer - 1) = ByteAryTmp_newline_tmp(2) AndAlso _
                                                ByteAryTmp_ByteData_O(LngTmp_ByteData_Pointer) = ByteAryTmp_newline_tmp(3) AndAlso _
                                                LngTmp_WriteStartPos <> LngTmp_ByteDataEnd Then

                                                    LngTmp_CutLineCountVal = LngTmp_CutLineCountVal - 1
                                                    LngTmp_ReadLineCount = LngTmp_ReadLineCount + 1
                                                    ' The cut point moves to just after this newline.
                                                    LngTmp_ByteDataEnd = LngTmp_WriteStartPos
                                                    If LngTmp_CutLineCountVal = 0 Then
                                                        'end
                                                        Exit Do
                                                    End If

                                                    ' A counted match that is not the last moves past
                                                    ' all four bytes together with the step below.
                                                    LngTmp_WriteStartPos = LngTmp_WriteStartPos - 3
                                                    LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer - 3

                                                End If

                                                LngTmp_WriteStartPos = LngTmp_WriteStartPos - 1
                                                LngTmp_ByteData_Pointer = LngTmp_ByteData_Pointer - 1

                                            Loop

                                    End Select

                                End If

                                ' The scan stops when enough lines are counted, otherwise when a
                                ' short read shows the start of the file was reached.
                                If LngTmp_CutLineCountVal = 0 Then Exit Do

                            Loop While IntTmp_ByteDataLength >= IntTmp_OneReadRW

                            'You've reached the end or 0

                            Dim FileStreamTmp_rw As FileStream = Nothing

                            ' The second stream only changes the length; no bytes move, because
                            ' the removed lines sit at the end.
                            Try

                                '読み書きモードを開く
                                FileStreamTmp_rw = New FileStream( _
                                                        StrVal_FileName, _
                                                        FileMode.Open, _
                                                        FileAccess.ReadWrite, _
                                                        FileShare.ReadWrite _
                                                    )

                                ' The file is cut just after the earliest counted newline. With
                                ' fewer lines than requested, the first line has no newline before
                                ' it and is never counted, so it stays. Example: removing 5 lines
                                ' from 'a' LF 'b' returns 1 and leaves 'a' LF.
                                Dim LngTmp_NewFileEndLength As Long = LngTmp_ByteDataEnd

                                ' Keeps the length given to SetLength from going below zero.
                                If LngTmp_NewFileEndLength < 0 Then
                                    LngTmp_NewFileEndLength = 0
                                End If

                                ' Shortening the file is all the removal needs.
                                FileStreamTmp_rw.SetLength(LngTmp_NewFileEndLength)
                                FileStreamTmp_rw.Flush()
                                FileStreamTmp_rw.Close()

                                ' Set only after the truncation succeeded; it is the number of
                                ' lines counted, which can be fewer than requested.
                                DeleteEndLineCount = LngTmp_ReadLineCount

                            Catch ex As Exception

                            Finally
                                ' Disposing in Finally releases the write handle even when
                                ' SetLength threw.
                                If FileStreamTmp_rw IsNot Nothing Then
                                    FileStreamTmp_rw.Dispose()
                                    FileStreamTmp_rw = Nothing
                                End If
                            End Try

                            ' The read stream is closed only after the write stream is finished
                            ' with the file.
                            FileSTreamTmp_r.Close()

                        Catch ex As Exception

                        Finally
                            ' Runs on every path, so the read handle is released even when the
                            ' scan threw.
                            If FileSTreamTmp_r IsNot Nothing Then
                                FileSTreamTmp_r.Dispose()
                                FileSTreamTmp_r = Nothing
                            End If
                        End Try

                    End If

                End If

            Catch ex As Exception

            End Try


        End Function


        ''' <summary>
        ''' 末尾に１行の場合追記する
        ''' </summary>
        ''' <param name="StrVal_FileName">追記したいテキストファイル絶対パス</param>
        ''' <param name="StrVal_TextData">追記したいテキスト</param>
        ''' <param name="ClsVal_Encoding">文字コード</param>
        ''' <param name="StrVal_NewLineCode">改行コード</param>
        ''' <returns>正常終了した場合true,異常終了した場合falseを返します。</returns>
        Public Function AppendOneLine(StrVal_FileName As String, _
                                    StrVal_TextData As String, _
                                    ClsVal_Encoding As Encoding, _
                                    StrVal_NewLineCode As String _
                                    ) As Boolean

            'default value
            AppendOneLine = False

            ' Null or empty text returns False without opening the file; StreamWriter in append
            ' mode creates the file when it is missing. The text is written as given, newlines
            ' inside it included, and only the terminating newline uses StrVal_NewLineCode.
            Try

                'テキストデータが存在している場合
                If String.IsNullOrEmpty(StrVal_TextData) = False Then
                    '空白でない
                    'writer data stream instance
                    Dim StreamWriterTmp_AddWrite As StreamWriter = Nothing

                    '書き込むファイルが既に存在している場合は、追記する
                    Try

                        'write start
                        StreamWriterTmp_AddWrite = New StreamWriter( _
                                                        StrVal_FileName, _
                                                        True, _
                                                        ClsVal_Encoding _
                                                        )
                        'set newline
                        StreamWriterTmp_AddWrite.NewLine = StrVal_NewLineCode

                        'write set
                        StreamWriterTmp_AddWrite.WriteLine(StrVal_TextData)

                        'close write stream
                        StreamWriterTmp_AddWrite.Close()

                        '正常終了
                        AppendOneLine = True

                    Catch ex As Exception

                    Finally

                        '後処理
                        If StreamWriterTmp_AddWrite IsNot Nothing Then
                            ' Dispose()メソッドを呼び出す
                            StreamWriterTmp_AddWrite.Dispose()

                            ' 破棄する
                            StreamWriterTmp_AddWrite = Nothing
                        End If
                        '後処理終了。

                    End Try

                End If

            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' 先頭に１行の場合追記する
        ''' </summary>
        ''' <param name="StrVal_FileName">追記したいテキストファイル絶対パス</param>
        ''' <param name="StrVal_TextData">追記したいテキスト</param>
        ''' <param name="ClsVal_Encoding">文字コード</param>
        ''' <param name="StrVal_NewLineCode">改行コード</param>
        ''' <param name="IntVal_BOMStyle">BOMの設定方法:CYRIBEXFile.CYRIBEX_BOM_Style</param>
        ''' <returns>正常終了した場合true,異常終了した場合falseを返します。</returns>
        Public Function AppendStartOneLine(StrVal_FileName As String, _
                                            StrVal_TextData As String, _
                                            ClsVal_Encoding As Encoding, _
                                            StrVal_NewLineCode As String, _
                                            Optional ByVal IntVal_BOMStyle As CYRIBEX_BOM_Style = CYRIBEX_BOM_Style.CheckAndSet_BOM _
                                        ) As Boolean

            'default value
            AppendStartOneLine = False

            ' Exceptions are swallowed and leave the result False.
            Try

                'テキストデータが存在している場合
                If String.IsNullOrEmpty(StrVal_TextData) = False Then

                    ''追加テキストソース配列
                    Dim StrAry_AddTargetTextTmp As String() = Nothing
                    ''１行目が配列として選択されます。
                    StrAry_AddTargetTextTmp = StrVal_TextData.Split({StrVal_NewLineCode}, StringSplitOptions.None)

                    ' Only the part before the first StrVal_NewLineCode is passed on, with
                    ' BlnVal_LastNullAdd False and a 4096-byte buffer. Example: 'abc' CR LF 'def'
                    ' with CR LF passes 'abc'. An empty first part, as when the text begins with
                    ' the newline, makes AppendStartNLine return 0 at once.
                    If AppendStartNLine(StrVal_FileName, _
                                        StrAry_AddTargetTextTmp(0), _
                                        ClsVal_Encoding, _
                                        StrVal_NewLineCode, _
                                        IntVal_BOMStyle, _
                                        False, _
                                        4096 _
                                        ) = 1 Then
                        ' AppendStartNLine returns the count of lines written, so success here
                        ' means exactly one.
                        AppendStartOneLine = True
                    End If

                End If

            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' 末尾にn行の場合追記する
        ''' </summary>
        ''' <param name="StrVal_FileName">追記したいテキストファイル絶対パス</param>
        ''' <param name="StrVal_TextData">追記したいテキスト</param>
        ''' <param name="ClsVal_Encoding">文字コード</param>
        ''' <param name="StrVal_NewLineCode">改行コード</param>
        ''' <param name="BlnVal_LastNullAdd">追記したいテキストindex配列最終が空欄の場合最後に改行付加有りでnull追加</param>
        Public Function AppendNLine(StrVal_FileName As String, _
                                    StrVal_TextData As String, _
                                    ClsVal_Encoding As Encoding, _
                                    StrVal_NewLineCode As String, _
                                    Optional ByVal BlnVal_LastNullAdd As Boolean = False _
                                    ) As Long

            'default value
            AppendNLine = 0
            ' Exceptions are swallowed; because the result counts lines as they are written, a
            ' failure part way returns the lines written up to then.
            Try

                'テキストデータが存在している場合
                If String.IsNullOrEmpty(StrVal_TextData) = False Then

                    ' GetNewLineCode returns the separators used to split the text.
                    Dim ByteAryTmp_newline_tmp As Byte() = Nothing
                    '改行コードをバイト配列にする
                    Dim StrAryTmp_newline_tmp As String() = GetNewLineCode(StrVal_NewLineCode, ClsVal_Encoding, ByteAryTmp_newline_tmp)

                    ''追加テキストソース配列
                    Dim StrAry_AddTargetTextTmp As String() = Nothing
                    ''１行目が配列として選択されます。
                    StrAry_AddTargetTextTmp = StrVal_TextData.Split(StrAryTmp_newline_tmp, StringSplitOptions.None)

                    '追加最終が空行の場合は、lastにも空行追加しない
                    If BlnVal_LastNullAdd = False AndAlso _
                        String.IsNullOrEmpty(StrAry_AddTargetTextTmp(StrAry_AddTargetTextTmp.Length - 1)) _
                    Then
                        '無空欄の場合
                        If StrAry_AddTargetTextTmp.Length = 1 Then
                            'empty from return.
                            Exit Try
                        Else
                            ' A text ending in a newline yields an empty last piece; unless
                            ' BlnVal_LastNullAdd is set it is dropped. Example: 'x' LF 'y' LF
                            ' writes 2 lines instead of 3 with an extra empty one.
                            ReDim Preserve StrAry_AddTargetTextTmp(StrAry_AddTargetTextTmp.Length - 2)
                        End If
                    End If

                    'writer data stream instance
                    Dim StreamWriterTmp_AddWrite As StreamWriter = Nothing

                    '書き込むファイルが既に存在している場合は、追記する
                    Try

                        'write start
                        StreamWriterTmp_AddWrite = New StreamWriter( _
                                                        StrVal_FileName, _
                                                        True, _
                                                        ClsVal_Encoding _
                                                        )
                        'set newline
                        StreamWriterTmp_AddWrite.NewLine = StrVal_NewLineCode

                        ' Index over the split pieces; each piece is written as one line with
                        ' StrVal_NewLineCode after it.
                        Dim LngTmp_AppendLineIndexCntr As Long = 0

                        Do While LngTmp_AppendLineIndexCntr < StrAry_AddTargetTextTmp.Length

                            Dim StrTmp_LineText As String = StrAry_AddTargetTextTmp(LngTmp_AppendLineIndexCntr)
                            ' With an LF target a trailing CR is removed from the piece, and with
                            ' a CR target a trailing LF is removed, so leftovers of another
                            ' newline style do not sit before the written newline. Example: with
                            ' LF, the piece 'a' CR is written as 'a' LF.
                            Select Case StrVal_NewLineCode

                                Case vbLf

                                    If StrTmp_LineText.EndsWith(ControlChars.Cr) = True Then
                                        StrTmp_LineText = StrTmp_LineText.Substring(0, StrTmp_LineText.Length - 1)
                                    End If

                                Case vbCr

                                    If StrTmp_LineText.EndsWith(ControlChars.Lf) = True Then
                                        StrTmp_LineText = StrTmp_LineText.Substring(0, StrTmp_LineText.Length - 1)
                                    End If

                            End Select

                            'write set
                            StreamWriterTmp_AddWrite.WriteLine(StrTmp_LineText)
                            ' The count grows only after each WriteLine returns.
                            AppendNLine = AppendNLine + 1

                            LngTmp_AppendLineIndexCntr = LngTmp_AppendLineIndexCntr + 1

                        Loop

                        'close write stream
                        StreamWriterTmp_AddWrite.Close()

                    Catch ex As Exception

                    Finally

                        '後処理
                        If StreamWriterTmp_AddWrite IsNot Nothing Then
                            ' Dispose()メソッドを呼び出す
                            StreamWriterTmp_AddWrite.Dispose()

                            ' 破棄する
                            StreamWriterTmp_AddWrite = Nothing
                        End If
                        '後処理終了。

                    End Try

                End If

            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' 先頭にn行の場合追記する
        ''' </summary>
        ''' <param name="StrVal_FileName">追記したいテキストファイル絶対パス</param>
        ''' <param name="StrVal_TextData">追記したいテキスト</param>
        ''' <param name="ClsVal_Encoding">文字コード</param>
        ''' <param name="StrVal_NewLineCode">改行コード</param>
        ''' <param name="IntVal_BOMStyle">BOMの設定方法:CYRIBEXFile.CYRIBEX_BOM_Style</param>
        ''' <param name="BlnVal_LastNullAdd">追記したいテキストindex配列最終が空欄の場合最後に改行付加有りでnull追加</param>
        ''' <param name="IntVal_OneReadBufferSize">一度に読み込むサイズ</param>
        Public Function AppendStartNLine(StrVal_FileName As String, _
                                           StrVal_TextData As String, _
                                           ClsVal_Encoding As Encoding, _
                                           StrVal_NewLineCode As String, _
                                           Optional ByVal IntVal_BOMStyle As CYRIBEX_BOM_Style = CYRIBEX_BOM_Style.CheckAndSet_BOM, _
                                           Optional ByVal BlnVal_LastNullAdd As Boolean = False, _
                                           Optional ByVal IntVal_OneReadBufferSize As Integer = 4096 _
                                           ) As Long

            'default value
            AppendStartNLine = 0
            ' Exceptions are swallowed and leave the result at 0.
            Try

                'テキストデータが存在している場合
                If String.IsNullOrEmpty(StrVal_TextData) = False Then

                    Dim ByteAryTmp_newline_tmp As Byte() = Nothing
                    '改行コードをバイト配列にする
                    Dim StrAryTmp_newline_tmp As String() = GetNewLineCode(StrVal_NewLineCode, ClsVal_Encoding, ByteAryTmp_newline_tmp)

                    ''追加テキストソース配列
                    Dim StrAry_AddTargetTextTmp As String() = Nothing
                    ''１行目が配列として選択されます。
                    StrAry_AddTargetTextTmp = StrVal_TextData.Split(StrAryTmp_newline_tmp, StringSplitOptions.None)

                    '追加最終が空行の場合は、lastにも空行追加しない

                    If BlnVal_LastNullAdd = False AndAlso _
                        String.IsNullOrEmpty(StrAry_AddTargetTextTmp(StrAry_AddTargetTextTmp.Length - 1)) _
                    Then
                        '無空欄の場合
                        If StrAry_AddTargetTextTmp.Length = 1 Then
                            'empty from return.
                            Exit Try
                        Else
                            ' Same handling as in AppendNLine: an empty last piece from a trailing
                            ' newline is dropped unless BlnVal_LastNullAdd is set.
                            ReDim Preserve StrAry_AddTargetTextTmp(StrAry_AddTargetTextTmp.Length - 2)
                        End If
                    End If

                    ' The number of lines prepended, returned only when the whole write succeeds.
                    Dim LngTmp_newCnt As Long = StrAry_AddTargetTextTmp.Length

                    ' Starts as Nothing, which string concatenation with + treats as empty.
                    Dim StrTmp_NewStringm As String = Nothing

                    '改行追加
                    For LngTmp_AppendLineIndexCntr As Long = 0 To StrAry_AddTargetTextTmp.Length - 1

                        ' Each piece is cleaned of a leftover CR or LF in the same way as in
                        ' AppendNLine.
                        Dim StrTmp_LineText As String = StrAry_AddTargetTextTmp(LngTmp_AppendLineIndexCntr)

                        Select Case StrVal_NewLineCode

                            Case vbLf

                                If StrTmp_LineText.EndsWith(ControlChars.Cr) = True Then
                                    StrTmp_LineText = StrTmp_LineText.Substring(0, StrTmp_LineText.Length - 1)
                                End If

                            Case vbCr

                                If StrTmp_LineText.EndsWith(ControlChars.Lf) = True Then
                                    StrTmp_LineText = StrTmp_LineText.Substring(0, StrTmp_LineText.Length - 1)
                                End If

                        End Select

                        ' Every line, the last included, gets the newline, so the old first line
                        ' stays on its own line. Example: 'x' and 'y' with CR LF give 'x' CR LF
                        ' 'y' CR LF.
                        StrTmp_NewStringm = StrTmp_NewStringm + StrTmp_LineText + StrVal_NewLineCode
                    Next

                    ' GetBytes adds no preamble, so any byte order mark is written separately
                    ' below.
                    Dim ByteAryTmp_AddText As Byte() = ClsVal_Encoding.GetBytes(StrTmp_NewStringm)

                    '書込するstream
                    'file write stream
                    Dim FileStreamTmp_w As FileStream = Nothing

                    'date file write Try
                    Try

                        '=========================
                        ''ファイルが存在しない
                        If Cls_File.IsFile(StrVal_FileName) = False Then

                            '読み書きモードを開く
                            Try

                                ' CreateNew throws if the file was created after the existence
                                ' check; the inner Catch then leaves the result at 0.
                                FileStreamTmp_w = New FileStream( _
                                                                    StrVal_FileName, _
                                                                    FileMode.CreateNew, _
                                                                    FileAccess.ReadWrite, _
                                                                    FileShare.ReadWrite _
                                                                )

                                'write BOM

                                Select Case IntVal_BOMStyle
                                    ' For a new file only Set_BOM and CheckAndNewSet_BOM write a
                                    ' mark, and only when GetBOMCode gives a nonzero result for
                                    ' the encoding; the default CheckAndSet_BOM writes none.
                                    Case CYRIBEX_BOM_Style.Set_BOM, CYRIBEX_BOM_Style.CheckAndNewSet_BOM

                                        Dim ByteAryTmp_BOM As Byte() = Nothing
                                        If GetBOMCode(ClsVal_Encoding, ByteAryTmp_BOM) Then
                                            FileStreamTmp_w.Write(ByteAryTmp_BOM, 0, ByteAryTmp_BOM.Length)
                                        End If

                                End Select

                                '書込終了のためストリームを閉じる
                                FileStreamTmp_w.Write(ByteAryTmp_AddText, 0, ByteAryTmp_AddText.Length)
                                FileStreamTmp_w.Close()

                                ' Result for a new file: the number of lines written.
                                AppendStartNLine = LngTmp_newCnt

                            Catch ex As Exception

                            End Try

                        Else

                            '===================================
                            ''ファイルは存在している場合'
                            '==========================
                            'file length
                            Dim LngTmp_FileLength As Long = Cls_File.GetFileSize(StrVal_FileName)
                            ' Existing file: the final layout is an optional mark, then the new
                            ' text, then the old content after any old mark.
                            Try
                                'file read wrtie start pointer
                                Dim LngTmp_ReadWriteStartPos As Long = 0
                                'file read wrtie last pointer
                                Dim LngTmp_ReadWriteLastPos As Long = 0

                                '読み書きモードを開く
                                FileStreamTmp_w = New FileStream( _
                                                                    StrVal_FileName, _
                                                                    FileMode.Open, _
                                                                    FileAccess.ReadWrite, _
                                                                    FileShare.ReadWrite _
                                                                )

                                '==================================================
                                ' The return value is the end of the byte of FirstCode
                                Dim BlnTmp_NewSetEnd As Boolean = False

                                '==================================================
                                'get File Start CODE
                                Dim ByteAryTmp_ByteCode_tmp As Byte() = Nothing
                                ' IntTmp_BOMcount is the length of the encoding's mark as reported
                                ' by GetBOMCode, zero when it has none, and
                                ' ByteAryTmp_ByteCode_tmp holds that mark for writing at the front
                                ' later.
                                Dim IntTmp_BOMcount As Integer = GetBOMCode(ClsVal_Encoding, ByteAryTmp_ByteCode_tmp)

                                'boolean: IsBOM exists Check
                                Dim IntTmp_FilestartByteCount As Integer = 0
                                Dim ByteAryTmp_FileRptr_tmp As Byte() = Nothing
                                ' BlnTmp_Fband_stOK tells whether the file already starts with a
                                ' mark; when it does, the old content to move begins after that
                                ' mark.
                                Dim BlnTmp_Fband_stOK As Boolean = IsBOM(FileStreamTmp_w, _
                                                                        ClsVal_Encoding, _
                                                                        IntTmp_FilestartByteCount, _
                                                                        ByteAryTmp_FileRptr_tmp _
                                )

                                'file new addtext write ALL Length
                                Dim LngTmp_FinishWrite_ALLWriter As Long = 0

                                ' The back-to-front move below needs the old content to land at an
                                ' equal or higher offset. That fails only when the file's mark is
                                ' dropped (NotSet_BOM) and the new text is shorter than the mark,
                                ' since the content then moves down; that case writes the text at
                                ' offset 0 and copies the content forward from the front.
                                If IntTmp_BOMcount Then

                                    If BlnTmp_Fband_stOK AndAlso _
                                            ByteAryTmp_AddText.Length < IntTmp_BOMcount Then
                                        'read write

                                        Select Case IntVal_BOMStyle
                                            Case CYRIBEX_BOM_Style.NotSet_BOM

                                                ' The text overwrites the old mark from offset 0.
                                                FileStreamTmp_w.Position = 0
                                                FileStreamTmp_w.Write(ByteAryTmp_AddText, 0, ByteAryTmp_AddText.Length)
                                                LngTmp_FinishWrite_ALLWriter = LngTmp_FinishWrite_ALLWriter + ByteAryTmp_AddText.Length

                                                '1度の処理 read read container
                                                Dim IntTmp_OneReadSize As Integer = 0
                                                ' This branch uses the buffer size argument as
                                                ' given, capped at the content length after the
                                                ' mark.
                                                IntTmp_OneReadSize = IntVal_OneReadBufferSize
                                                If IntTmp_OneReadSize > LngTmp_FileLength - IntTmp_BOMcount Then
                                                    '0 end
                                                    IntTmp_OneReadSize = LngTmp_FileLength - IntTmp_BOMcount
                                                End If

                                                ' Reading starts after the old mark and writing
                                                ' after the new text; both step by the same amount,
                                                ' so writing stays behind reading by the mark length
                                                ' minus the text length. Example: a 3-byte mark,
                                                ' 2-byte text and 10-byte file copy bytes 3 to 9 to
                                                ' offsets 2 to 8 and set length 9.
                                                LngTmp_ReadWriteStartPos = IntTmp_BOMcount
                                                LngTmp_ReadWriteLastPos = LngTmp_FinishWrite_ALLWriter

                                                Do While LngTmp_ReadWriteStartPos <= LngTmp_FileLength - 1

                                                    FileStreamTmp_w.Position = LngTmp_ReadWriteStartPos

                                                    Dim ByteAryTmp_remake_read_ary As Byte() = Nothing
                                                    ReDim ByteAryTmp_remake_read_ary(IntTmp_OneReadSize - 1)
                                                    ' A read can return fewer bytes near the end of the
                                                    ' file.
                                                    Dim IntTmp_byteCount As Long = FileStreamTmp_w.Read(ByteAryTmp_remake_read_ary, 0, ByteAryTmp_remake_read_ary.Length)

                                                    If IntTmp_byteCount = 0 Then
                                                        'Not Are There
                                                    Else
                                                        ' The buffer is trimmed to the bytes read so only
                                                        ' those are written.
                                                        If IntTmp_byteCount <> ByteAryTmp_remake_read_ary.Length Then
                                                            ReDim Preserve ByteAryTmp_remake_read_ary(IntTmp_byteCount - 1)
                                                        End If

                                                        FileStreamTmp_w.Position = LngTmp_ReadWriteLastPos
                                                        FileStreamTmp_w.Write(ByteAryTmp_remake_read_ary, 0, ByteAryTmp_remake_read_ary.Length)

                                                        LngTmp_FinishWrite_ALLWriter = LngTmp_FinishWrite_ALLWriter + ByteAryTmp_remake_read_ary.Length
                                                    End If
                                                    LngTmp_ReadWriteStartPos = LngTmp_ReadWriteStartPos + IntTmp_OneReadSize
                                                    LngTmp_ReadWriteLastPos = LngTmp_ReadWriteLastPos + IntTmp_OneReadSize

                                                Loop

                                                ' Cuts off the old bytes left beyond the moved
                                                ' content.
                                                FileStreamTmp_w.SetLength(LngTmp_FinishWrite_ALLWriter)

                                                'close write stream
                                                FileStreamTmp_w.Flush()

                                                ' Marks that the front is complete so the general
                                                ' path below is skipped.
                                                BlnTmp_NewSetEnd = True

                                        End Select

                                    End If

                                End If


                                ' General path: the file is grown to its final length, the old
                                ' content is moved toward the end, then the mark and text are
                                ' written at the front.
                                If BlnTmp_NewSetEnd = False Then

                                    'BOM exists file check

                                    Select Case IntVal_BOMStyle
                                        ' Set_BOM: the final length includes the encoding's mark,
                                        ' adding its length when the file lacked one.
                                        Case CYRIBEX_BOM_Style.Set_BOM
                                            If BlnTmp_Fband_stOK = True Then
                                                'pass bytecount
                                                LngTmp_FinishWrite_ALLWriter = LngTmp_FileLength + ByteAryTmp_AddText.Length
                                            Else
                                                'add byte
                                                LngTmp_FinishWrite_ALLWriter = LngTmp_FileLength + ByteAryTmp_AddText.Length + IntTmp_BOMcount
                                            End If
                                        ' NotSet_BOM: an existing mark is subtracted from the
                                        ' final length because it is not written back.
                                        Case CYRIBEX_BOM_Style.NotSet_BOM
                                            If BlnTmp_Fband_stOK = True Then
                                                'cut byte
                                                LngTmp_FinishWrite_ALLWriter = LngTmp_FileLength + ByteAryTmp_AddText.Length - IntTmp_BOMcount
                                            Else
                                                'pass bytecount
                                                LngTmp_FinishWrite_ALLWriter = LngTmp_FileLength + ByteAryTmp_AddText.Length
                                            End If

                                        ' The check styles keep the file's own state: a present
                                        ' mark stays, and none is added.
                                        Case CYRIBEX_BOM_Style.CheckAndSet_BOM, CYRIBEX_BOM_Style.CheckAndNewSet_BOM
                                            'pass pinbyte
                                            LngTmp_FinishWrite_ALLWriter = LngTmp_FileLength + ByteAryTmp_AddText.Length

                                    End Select

                                    ' Growing the file first makes room at the end for the content
                                    ' to move into.
                                    FileStreamTmp_w.SetLength(LngTmp_FinishWrite_ALLWriter)
                                    FileStreamTmp_w.Flush()

                                    '1度の処理 read read container
                                    Dim IntTmp_OneReadSize As Integer = 0
                                    IntTmp_OneReadSize = IntVal_OneReadBufferSize
                                    ' The chunk size is capped at the file length minus the
                                    ' file's own BOM, if it has one.
                                    Dim IntTmp_MoveStartPos As Integer = If(BlnTmp_Fband_stOK, IntTmp_BOMcount, 0)
                                    ' The chunk is capped at the content length after any old
                                    ' mark, so a small file moves in one chunk.
                                    If IntTmp_OneReadSize > LngTmp_FileLength - IntTmp_MoveStartPos Then
                                        '0 end
                                        IntTmp_OneReadSize = LngTmp_FileLength - IntTmp_MoveStartPos
                                    End If

                                    ' The copy starts with the last chunk of the file and works
                                    ' toward the front, each chunk landing the same distance
                                    ' further on; going back to front keeps a chunk from
                                    ' overwriting bytes not yet read while the content moves up.
                                    LngTmp_ReadWriteStartPos = LngTmp_FileLength - IntTmp_OneReadSize
                                    LngTmp_ReadWriteLastPos = LngTmp_FinishWrite_ALLWriter - IntTmp_OneReadSize

                                    ' Example: buffer 4, a 10-byte file without a mark and 3-byte
                                    ' text give new length 13; bytes 6 to 9 move to 9 to 12, bytes
                                    ' 2 to 5 to 5 to 8, then a 2-byte chunk 0 to 1 to 3 to 4.
                                    Do While True

                                        ' The loop must not read before the start of the content,
                                        ' which is after the old mark when one exists.
                                        If BlnTmp_Fband_stOK = True Then
                                            If LngTmp_ReadWriteStartPos < IntTmp_BOMcount Then
                                                Exit Do
                                            End If
                                        Else
                                            If LngTmp_ReadWriteStartPos < 0 Then
                                                Exit Do
                                            End If
                                        End If

                                        FileStreamTmp_w.Position = LngTmp_ReadWriteStartPos

                                        Dim ByteAryTmp_remake_read_ary As Byte() = Nothing
                                        ReDim ByteAryTmp_remake_read_ary(IntTmp_OneReadSize - 1)
                                        ' The whole chunk is read and written back at
                                        ' LngTmp_ReadWriteLastPos.
                                        Dim IntTmp_byteCount As Long = FileStreamTmp_w.Read(ByteAryTmp_remake_read_ary, 0, ByteAryTmp_remake_read_ary.Length)

                                        FileStreamTmp_w.Position = LngTmp_ReadWriteLastPos
                                        FileStreamTmp_w.Write(ByteAryTmp_remake_read_ary, 0, ByteAryTmp_remake_read_ary.Length)

                                        ' The chunk that began at the content's first byte was the
                                        ' last one to move.
                                        If LngTmp_ReadWriteStartPos = 0 OrElse (BlnTmp_Fband_stOK = True AndAlso LngTmp_ReadWriteStartPos = IntTmp_BOMcount) Then
                                            Exit Do
                                        End If

                                        ' The last, shorter chunk: its size becomes the bytes left
                                        ' between any BOM and the current start, and both offsets are
                                        ' recomputed from that.
                                        If LngTmp_ReadWriteStartPos - IntTmp_OneReadSize < IntTmp_MoveStartPos Then
                                            '0 end
                                            IntTmp_OneReadSize = LngTmp_ReadWriteStartPos - IntTmp_MoveStartPos
                                            ' The last, shorter chunk starts at the content's
                                            ' first byte, and its target moves back by the same
                                            ' shortened size.
                                            LngTmp_ReadWriteStartPos = IntTmp_MoveStartPos
                                            LngTmp_ReadWriteLastPos = LngTmp_ReadWriteLastPos - IntTmp_OneReadSize
                                        Else
                                            'set LngTmp_ReadStartPos
                                            LngTmp_ReadWriteStartPos = LngTmp_ReadWriteStartPos - IntTmp_OneReadSize
                                            LngTmp_ReadWriteLastPos = LngTmp_ReadWriteLastPos - IntTmp_OneReadSize
                                        End If

                                    Loop
                                    ' With the content in place, the header is written from offset
                                    ' 0: the encoding's mark for Set_BOM, or for the check styles
                                    ' only when the file already had one, then the text;
                                    ' NotSet_BOM writes no mark.
                                    FileStreamTmp_w.Position = 0
                                    'BOM Write
                                    Select Case IntVal_BOMStyle
                                        Case CYRIBEX_BOM_Style.Set_BOM
                                            FileStreamTmp_w.Write(ByteAryTmp_ByteCode_tmp, 0, ByteAryTmp_ByteCode_tmp.Length)
                                        Case CYRIBEX_BOM_Style.CheckAndSet_BOM, CYRIBEX_BOM_Style.CheckAndNewSet_BOM
                                            If BlnTmp_Fband_stOK = True Then
                                                'set Pending
                                                FileStreamTmp_w.Write(ByteAryTmp_ByteCode_tmp, 0, ByteAryTmp_ByteCode_tmp.Length)
                                            End If
                                    End Select

                                    ' The text ends exactly where the moved content begins, since
                                    ' the final length was computed from the same mark and text
                                    ' lengths.
                                    FileStreamTmp_w.Write(ByteAryTmp_AddText, 0, ByteAryTmp_AddText.Length)

                                End If


                                'close write stream
                                FileStreamTmp_w.Close()

                                ' Result for an existing file, set only after every write and the
                                ' close succeeded.
                                AppendStartNLine = LngTmp_newCnt

                            Catch ex As Exception

                            End Try

                        End If

                    Catch ex As Exception

                    Finally

                        '後処理
                        If FileStreamTmp_w IsNot Nothing Then
                            ' Dispose()メソッドを呼び出す
                            FileStreamTmp_w.Dispose()

                            ' 破棄する
                            FileStreamTmp_w = Nothing
                        End If
                        '後処理終了。

                    End Try

                End If

            Catch ex As Exception

            End Try

        End Function


    End Class

End Class
