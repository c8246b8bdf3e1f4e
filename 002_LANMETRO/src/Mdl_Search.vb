''' <summary>
''' Provides lookup helpers of two kinds. The first kind are binary searches over ascending-sorted
''' arrays: plain strings, upper-cased strings, integers, and the Str_FolderName field of two
''' Mdl_FileFolder structures. Each binary search returns the lowest index holding the sought value,
''' or -1. The second kind are two wildcard matchers that find the first span of a source string
''' matching a pattern made of literal text, "*" and "?". The functions keep no shared state and can
''' be called in any order, and each reports only through its return value and, for the matchers,
''' two ByRef positions. Every function catches all exceptions and returns the result it held at
''' that moment, which before any match is -1 or False.
''' </summary>
Module Mdl_Search
   ''' <summary>
   ''' Returns the lowest index whose element equals StrVal_SerachString, or -1. The array must be
   ''' sorted ascending by the same = and &lt; string comparison used here (the Option Compare
   ''' setting in effect), so that equal values sit together. The search range runs from Start
   ''' inclusive to End exclusive.
   ''' </summary>
   Public Function SearchString(ByRef StrRef_Source() As String, ByVal StrVal_SerachString As String) As Integer
      'StrRef_Source()が、オブジェクトを参照していない場合は、検索を行わない。

      Dim LngRtn_Select As Integer = -1      '関数の戻り値(選択)

      Try
         If StrRef_Source Is Nothing Then             'オブジェクトを参照していない場合は、検索を行えないため、ループは行わない

            Exit Try

         End If

         Dim LngLcl_SearchStart As Integer = 0
         ' End starts one past the last index. For an empty array the first probe, index 0, is out
         ' of range, and the Catch returns -1.
         Dim LngLcl_SearchEnd As Integer = StrRef_Source.Length
         Dim LngLcl_ArrayIndex As Integer = 0        '設定した検索位置を保持
         Dim LngLcl_SrchFristIndex As Integer = 0    '検索結果の一番小さい位置
         Dim BlnLcl_FinFlg As Boolean = False
         Dim StrLcl_SourceVal As String = ""         '検索の元になる値

         Do

            '検索範囲を取得する
            LngLcl_ArrayIndex = LngLcl_SearchStart + (LngLcl_SearchEnd - LngLcl_SearchStart) \ 2

            StrLcl_SourceVal = StrVal_SerachString.ToString()

            ' On a match the loop ends after the walk below. Example: {"a","c","c","c"} searching
            ' "c" probes index 2, then walks back to index 1, stops at "a" and returns 1.
            If StrLcl_SourceVal = (StrRef_Source(LngLcl_ArrayIndex).ToString()) Then

               '一致する値を見つけた場合、一旦値を保持する
               LngRtn_Select = LngLcl_ArrayIndex

               '一致する場合、さらに前の値も検索を行う
               LngLcl_SrchFristIndex = LngLcl_ArrayIndex - 1

               While LngLcl_SrchFristIndex >= 0

                  If StrLcl_SourceVal = (StrRef_Source(LngLcl_SrchFristIndex).ToString()) Then

                     '一致する場合、戻り値を設定する
                     LngRtn_Select = LngLcl_SrchFristIndex

                  Else

                     '違う場合、抜ける
                     Exit While

                  End If

                     LngLcl_SrchFristIndex -= 1
               End While

               '抜けた値を保持する
               BlnLcl_FinFlg = True

            Else

               ' Start moves onto the probe rather than past it, so a one-element range probes
               ' Start again; stopping here is what ends a failed search, and without it the loop
               ' would never end. Example: {"a","c","e","g"} searching "f" probes 2 ("e"), then 3
               ' ("g"), then 2 again with Start 2 and End 3, and returns -1.
               If LngLcl_ArrayIndex = LngLcl_SearchStart Then
                  BlnLcl_FinFlg = True
                  Exit Do
               ElseIf StrLcl_SourceVal < (StrRef_Source(LngLcl_ArrayIndex).ToString()) Then
                  LngLcl_SearchEnd = LngLcl_ArrayIndex
               Else
                  LngLcl_SearchStart = LngLcl_ArrayIndex
               End If
            End If

            If BlnLcl_FinFlg Then Exit Do

         Loop

      Catch ex As Exception

      End Try
      Return LngRtn_Select
   End Function

   ''' <summary>
   ''' Same search as SearchString, but the sought value and each probed element are upper-cased
   ''' before = and &lt;. The array must therefore be sorted by its upper-cased values, and the
   ''' index returned is the lowest among entries whose upper-cased form equals the sought value's.
   ''' </summary>
   Public Function SearchStringULCaseEqual(ByRef StrRef_Source() As String, ByVal StrVal_SerachString As String) As Integer
      'StrRef_Source()が、オブジェクトを参照していない場合は、検索を行わない。

      Dim LngRtn_Select As Integer = -1      '関数の戻り値(選択)

      Try
         If StrRef_Source Is Nothing Then             'オブジェクトを参照していない場合は、検索を行えないため、ループは行わない

            Exit Try

         End If

         Dim LngLcl_SearchStart As Integer = 0
         Dim LngLcl_SearchEnd As Integer = StrRef_Source.Length
         Dim LngLcl_ArrayIndex As Integer = 0        '設定した検索位置を保持
         Dim LngLcl_SrchFristIndex As Integer = 0    '検索結果の一番小さい位置
         Dim BlnLcl_FinFlg As Boolean = False
         Dim StrLcl_SourceVal As String = ""         '検索の元になる値

         Do

            '検索範囲を取得する
            LngLcl_ArrayIndex = LngLcl_SearchStart + (LngLcl_SearchEnd - LngLcl_SearchStart) \ 2

            ' ToUpper follows the current culture, so the array's order must hold for the
            ' upper-cased values under that same culture.
            StrLcl_SourceVal = StrVal_SerachString.ToString().ToUpper()

            If StrLcl_SourceVal = (StrRef_Source(LngLcl_ArrayIndex).ToString().ToUpper()) Then

               '一致する値を見つけた場合、一旦値を保持する
               LngRtn_Select = LngLcl_ArrayIndex

               '一致する場合、さらに前の値も検索を行う
               LngLcl_SrchFristIndex = LngLcl_ArrayIndex - 1

               While LngLcl_SrchFristIndex >= 0

                  If StrLcl_SourceVal = (StrRef_Source(LngLcl_SrchFristIndex).ToString().ToUpper()) Then

                     '一致する場合、戻り値を設定する
                     LngRtn_Select = LngLcl_SrchFristIndex

                  Else

                     '違う場合、抜ける
                     Exit While

                  End If

                  LngLcl_SrchFristIndex -= 1
               End While

               '抜けた値を保持する
               BlnLcl_FinFlg = True

            Else

               If LngLcl_ArrayIndex = LngLcl_SearchStart Then
                  BlnLcl_FinFlg = True
                  Exit Do
               ElseIf StrLcl_SourceVal < (StrRef_Source(LngLcl_ArrayIndex).ToString().ToUpper()) Then
                  LngLcl_SearchEnd = LngLcl_ArrayIndex
               Else
                  LngLcl_SearchStart = LngLcl_ArrayIndex
               End If
            End If

            If BlnLcl_FinFlg Then Exit Do

         Loop

      Catch ex As Exception

      End Try
      Return LngRtn_Select
   End Function

   ''' <summary>
   ''' Same search over Integer values, which must be sorted ascending. It returns the lowest index
   ''' of IntVal_SerachNo, or -1 for Nothing, an empty array or no match.
   ''' </summary>
   Public Function SearchInteger(ByRef IntRef_Source() As Integer, ByVal IntVal_SerachNo As Integer) As Integer
      'IntRef_Source()が、オブジェクトを参照していない場合は、検索を行わない。

      Dim LngRtn_Select As Integer = -1      '関数の戻り値(選択)

      Try
         If IntRef_Source Is Nothing Then             'オブジェクトを参照していない場合は、検索を行えないため、ループは行わない

            Exit Try

         End If

         Dim LngLcl_SearchStart As Integer = 0
         Dim LngLcl_SearchEnd As Integer = IntRef_Source.Length
         Dim LngLcl_ArrayIndex As Integer = 0        '設定した検索位置を保持
         Dim LngLcl_SrchFristIndex As Integer = 0    '検索結果の一番小さい位置
         Dim BlnLcl_FinFlg As Boolean = False

         Do

            '検索範囲を取得する
            LngLcl_ArrayIndex = LngLcl_SearchStart + (LngLcl_SearchEnd - LngLcl_SearchStart) \ 2

            If IntVal_SerachNo = IntRef_Source(LngLcl_ArrayIndex) Then

               '一致する値を見つけた場合、一旦値を保持する
               LngRtn_Select = LngLcl_ArrayIndex

               '一致する場合、さらに前の値も検索を行う
               LngLcl_SrchFristIndex = LngLcl_ArrayIndex - 1

               ' Example: {1,3,3,5} searching 3 first probes index 2, then this walk finds 3 at
               ' index 1 and stops at the 1 in index 0, returning 1.
               While LngLcl_SrchFristIndex >= 0

                  If IntVal_SerachNo = IntRef_Source(LngLcl_SrchFristIndex) Then

                     '一致する場合、戻り値を設定する
                     LngRtn_Select = LngLcl_SrchFristIndex

                  Else

                     '違う場合、抜ける
                     Exit While

                  End If

                  LngLcl_SrchFristIndex -= 1
               End While

               '抜けた値を保持する
               BlnLcl_FinFlg = True

            Else

               ' Example: {1,3,5} searching 4 probes index 1 (3, so Start becomes 1), then index 2
               ' (5, so End becomes 2), then index 1 again, which equals Start, so -1 is returned.
               If LngLcl_ArrayIndex = LngLcl_SearchStart Then
                  BlnLcl_FinFlg = True
                  Exit Do
               ElseIf IntVal_SerachNo < IntRef_Source(LngLcl_ArrayIndex) Then
                  LngLcl_SearchEnd = LngLcl_ArrayIndex
               Else
                  LngLcl_SearchStart = LngLcl_ArrayIndex
               End If
            End If

            If BlnLcl_FinFlg Then Exit Do

         Loop

      Catch ex As Exception

      End Try
      Return LngRtn_Select
   End Function

   ''' <summary>
   ''' Finds the first span at or after IntVal_SearchStartPoint that matches a pattern. In the
   ''' pattern, "?" stands for exactly one character, "*" for any run including none, and other text
   ''' is looked up with IndexOf under IntVal_StringComparison. On True, IntRef_StartPoint gets the
   ''' span's first index and IntRef_EndPoint the index one past its end; on False both are left as
   ''' they were.
   ''' </summary>
   Friend Function SearchWcStringComparison(ByVal StrVal_SourceString As String,
                                            ByVal StrVal_SearchString As String,
                                            ByVal IntVal_StringComparison As StringComparison,
                                            ByRef IntRef_StartPoint As Integer,
                                            ByRef IntRef_EndPoint As Integer,
                                            Optional ByVal IntVal_SearchStartPoint As Integer = 0) As Boolean

      Dim BlnRtn_Reslt As Boolean = False

      Try
         ' A Nothing or empty source or pattern returns False at once.
         If StrVal_SourceString Is Nothing Then Exit Try
         If StrVal_SourceString.Length = 0 Then Exit Try
         If StrVal_SearchString Is Nothing Then Exit Try
         If StrVal_SearchString.Length = 0 Then Exit Try

         Dim StrLcl_Source As String = StrVal_SourceString
         Dim IntLcl_Length As Integer = StrLcl_Source.Length

         Dim StrLcl_SruchStr As String = StrVal_SearchString

         Dim StrLcl_SearchArray() As String = Nothing
         Dim IntLcl_ArrayPoint As Integer = 0                    '配列のカウント
         Dim StrLcl_SerachPart As String = ""

         Dim IntLcl_Loop As Integer
         Dim IntLcl_LoopPoint As Integer
         Dim BlnLcl_BrakFlg As Boolean
         Dim IntLcl_LoopStartPoint As Integer 'チェックループの開始位置
         Dim IntLcl_ChkTmp As Integer
         Dim IntLcl_MatchStart As Integer
         ' The last "*" met in this attempt: the index of the part after it (-1 when none) and the
         ' position where that part's match begins.
         Dim IntLcl_StarIndex As Integer
         Dim IntLcl_StarPoint As Integer
         Dim BlnLcl_AfterStar As Boolean
         Dim BlnLcl_Miss As Boolean

         Do
            ' One Replace pass handles only non-overlapping pairs, so it repeats until the length
            ' stops shrinking: "a***b" becomes "a**b", then "a*b".
            IntLcl_ChkTmp = StrLcl_SruchStr.Length
            StrLcl_SruchStr = StrLcl_SruchStr.Replace("**", "*")
         Loop While IntLcl_ChkTmp <> StrLcl_SruchStr.Length

         '検索文字列を分割する
         For IntLcl_Loop = 0 To StrLcl_SruchStr.Length - 1

            ' Each "*" and "?" becomes its own element and literal text between them is kept
            ' whole. For example, "ab?c*d" splits into {"ab","?","c","*","d"}, and two literal
            ' parts are never adjacent.
            Select Case StrLcl_SruchStr.Substring(IntLcl_Loop, 1)
               Case "*", "?"

                  If StrLcl_SerachPart <> "" Then

                     ReDim Preserve StrLcl_SearchArray(IntLcl_ArrayPoint)
                     StrLcl_SearchArray(IntLcl_ArrayPoint) = StrLcl_SerachPart
                     IntLcl_ArrayPoint += 1

                  End If

                  ReDim Preserve StrLcl_SearchArray(IntLcl_ArrayPoint)
                  StrLcl_SearchArray(IntLcl_ArrayPoint) = StrLcl_SruchStr.Substring(IntLcl_Loop, 1)

                  IntLcl_ArrayPoint += 1
                  StrLcl_SerachPart = ""

               Case Else
                  StrLcl_SerachPart &= StrLcl_SruchStr.Substring(IntLcl_Loop, 1)
            End Select

         Next

         ' Flushes the trailing literal; because the pattern is not empty, the array always holds
         ' at least one element.
         If StrLcl_SerachPart <> "" Then

            ReDim Preserve StrLcl_SearchArray(IntLcl_ArrayPoint)
            StrLcl_SearchArray(IntLcl_ArrayPoint) = StrLcl_SerachPart
            IntLcl_ArrayPoint += 1

         End If

         ' Each pass of the loop below is one attempt from LoopStartPoint; it ends on a match, on
         ' BrakFlg, or once the start passes the last character.
         IntLcl_LoopStartPoint = IntVal_SearchStartPoint
         BlnLcl_BrakFlg = False

         '検索
         Do
            Dim BlnLcl_SuccessFlg As Boolean = True
            IntLcl_LoopPoint = IntLcl_LoopStartPoint
            ' The match start defaults to the attempt start, which is what a pattern beginning
            ' with "?" or "*" reports.
            IntLcl_MatchStart = IntLcl_LoopPoint
            IntLcl_StarIndex = -1
            BlnLcl_AfterStar = False

            '最大値の場合、抜ける
            If IntLcl_LoopStartPoint > IntLcl_Length - 1 Then
               ' A start at or beyond the source length, including an IntVal_SearchStartPoint that
               ' large, ends the search with False.
               Exit Do
            End If


            ' The upper bound is fixed on entry; the miss handling below rewinds the loop variable
            ' to retry the parts after a "*".
            For IntLcl_Loop1 As Integer = 0 To StrLcl_SearchArray.Length - 1
               BlnLcl_Miss = False

               Select Case StrLcl_SearchArray(IntLcl_Loop1)

                  Case "?"
                     ' Any single remaining character satisfies "?"; if none remains, the whole
                     ' search stops with False.
                     If IntLcl_Length >= IntLcl_LoopPoint + 1 Then
                        IntLcl_LoopPoint += 1
                        Continue For
                     Else
                        '抜ける
                        BlnLcl_SuccessFlg = False
                        BlnLcl_BrakFlg = True
                        Exit For
                     End If


                  ' A "*" only records where its match begins, so that it can take more
                  ' characters later; the next literal lookup already skips any gap.
                  Case "*"
                     IntLcl_StarIndex = IntLcl_Loop1 + 1
                     IntLcl_StarPoint = IntLcl_LoopPoint
                     BlnLcl_AfterStar = True
                     ' A leading "*" leaves the match start at the attempt start, so "*c" on "abc"
                     ' from 0 reports StartPoint 0 and EndPoint 3.
                     If IntLcl_Loop1 = 0 Then
                        Continue For
                     End If
                  Case Else

                     Dim IntLcl_CompPoint As Integer '比較する位置

                     ' Each literal is searched from the current position onward. For example,
                     ' "a?c" matches "abc" but not "abxc", and the pattern may sit anywhere in the
                     ' source.
                     IntLcl_CompPoint = StrLcl_Source.IndexOf(StrLcl_SearchArray(IntLcl_Loop1), IntLcl_LoopPoint, IntVal_StringComparison)


                     '該当がない、もしくはマイナスの値が返された場合は、検索条件に一致しないとみなし抜ける。
                     If IntLcl_CompPoint = -1 Then
                        ' If the first literal is missing from here on, it is missing from every
                        ' later start too, since those only lie further right, so the search
                        ' stops.
                        If IntLcl_Loop1 = 0 Then
                           BlnLcl_BrakFlg = True 'その場合は、それ以上検索を行わない
                        End If
                        BlnLcl_SuccessFlg = False
                        Exit For
                     End If

                     If IntLcl_Loop1 = 0 Then
                        ' The first literal may be found past the attempt start, and the match
                        ' then begins there.
                        IntLcl_MatchStart = IntLcl_CompPoint
                     End If

                     ' Only the first part and a part after "*" may lie further on; any other part
                     ' must start where the "?" before it ended.
                     If BlnLcl_AfterStar Then
                        ' StarPoint moves by the gap the lookup skipped, keeping it where the part
                        ' after "*" begins. With "*" recorded at 1 and "b" found at 3, it becomes
                        ' 3.
                        IntLcl_StarPoint += IntLcl_CompPoint - IntLcl_LoopPoint
                        BlnLcl_AfterStar = False
                     ElseIf IntLcl_Loop1 > 0 AndAlso IntLcl_CompPoint <> IntLcl_LoopPoint Then
                        BlnLcl_Miss = True
                     End If

                     ' LoopPoint moves past the literal; on success it becomes EndPoint, one past
                     ' the last matched character.
                     IntLcl_LoopPoint = IntLcl_CompPoint + StrLcl_SearchArray(IntLcl_Loop1).Length

               End Select

               ' On a misplaced part the last "*" takes one character more and the parts after it
               ' are checked again. Without one, the next attempt starts one after this one.
               If BlnLcl_Miss Then
                  ' Example: "a*b?d" on "abxbcd". "a" is found at 0, "*" records part 2 at 1, "b"
                  ' at 1, and "?" moves to 3, but "d" is found at 5 instead of 3, so this is a
                  ' miss. StarPoint becomes 2 and the loop resumes at "b", which it finds at 3;
                  ' "?" moves to 5 and "d" is at 5, giving StartPoint 0 and EndPoint 6.
                  IntLcl_StarPoint += 1
                  If IntLcl_StarIndex = -1 OrElse IntLcl_StarPoint > IntLcl_Length Then
                     BlnLcl_SuccessFlg = False
                     ' Example: "a?c" on "abxabc" misses at "c" (found at 5, needed at 2). The
                     ' next attempt starts at 1, finds "a" at 3 and returns StartPoint 3 and
                     ' EndPoint 6.
                     IntLcl_LoopPoint = IntLcl_MatchStart + 1
                     Exit For
                  End If
                  IntLcl_LoopPoint = IntLcl_StarPoint
                  ' Next adds one, so the loop resumes at the part just after the "*", now
                  ' searched from StarPoint.
                  IntLcl_Loop1 = IntLcl_StarIndex - 1
                  BlnLcl_AfterStar = True
               End If

            Next

            If BlnLcl_SuccessFlg = True Then

               ' The ByRef outputs are written only here, on success.
               BlnRtn_Reslt = True
               IntRef_StartPoint = IntLcl_MatchStart
               IntRef_EndPoint = IntLcl_LoopPoint

               Exit Do
            End If

            If BlnLcl_BrakFlg Then Exit Do

            ' If the attempt ended where it began, stepping one forward keeps the outer loop
            ' moving. For example, "*x" on "abc" fails at starts 0, 1 and 2, then the start passes
            ' the end and False is returned.
            If IntLcl_LoopStartPoint = IntLcl_LoopPoint Then
               IntLcl_LoopPoint += 1
            End If

            ' The next attempt begins where the previous one stopped, which after a misplaced
            ' part is one past the previous start.
            IntLcl_LoopStartPoint = IntLcl_LoopPoint


         Loop

      Catch ex As Exception

      End Try

      Return BlnRtn_Reslt
   End Function

   ''' <summary>
   ''' ワイルドカード(*と?)検索を行います
   ''' </summary>
   ''' <param name="StrVal_SourceString">検索をされる文字列を指定します</param>
   ''' <param name="StrVal_SearchString">検索をする文字列を指定します</param>
   ''' <param name="IntRef_StartPoint">一致する文字列の位置を返します(StartPoint)</param>
   ''' <param name="IntRef_EndPoint">一致する文字列の位置を返します(EndPoint)</param>
   ''' <param name="IntVal_SearchStartPoint">検索場所を指定します</param>
   ''' <returns>一致する文字列が見つかった場合Trueを返します。</returns>
   Friend Function SearchWcString(ByVal StrVal_SourceString As String,
                                  ByVal StrVal_SearchString As String,
                                  ByRef IntRef_StartPoint As Integer,
                                  ByRef IntRef_EndPoint As Integer,
                                  Optional ByVal IntVal_SearchStartPoint As Integer = 0,
                                  Optional ByVal BlnVal_LageSmallStringEqual As Boolean = False) As Boolean

      ' Same matcher as SearchWcStringComparison, except that literal parts are looked up with
      ' IndexOf(String, Int32) and case can be ignored by setting BlnVal_LageSmallStringEqual.
      Dim BlnRtn_Reslt As Boolean = False

      Try
         If StrVal_SourceString Is Nothing Then Exit Try
         If StrVal_SourceString.Length = 0 Then Exit Try
         If StrVal_SearchString Is Nothing Then Exit Try
         If StrVal_SearchString.Length = 0 Then Exit Try

         Dim StrLcl_Source As String = StrVal_SourceString
         Dim IntLcl_Length As Integer = StrLcl_Source.Length

         Dim StrLcl_SruchStr As String = StrVal_SearchString

         Dim StrLcl_SearchArray() As String = Nothing
         Dim IntLcl_ArrayPoint As Integer = 0                    '配列のカウント
         Dim StrLcl_SerachPart As String = ""

         Dim IntLcl_Loop As Integer
         Dim IntLcl_LoopPoint As Integer
         Dim BlnLcl_BrakFlg As Boolean
         Dim IntLcl_LoopStartPoint As Integer 'チェックループの開始位置
         Dim IntLcl_ChkTmp As Integer
         Dim IntLcl_MatchStart As Integer
         ' The last "*" met in this attempt: the index of the part after it (-1 when none) and the
         ' position where that part's match begins.
         Dim IntLcl_StarIndex As Integer
         Dim IntLcl_StarPoint As Integer
         Dim BlnLcl_AfterStar As Boolean
         Dim BlnLcl_Miss As Boolean

         'もしかしたら、【aaaaaaa**bbbbbbb】が入ってくる可能性があるためコメント
         Do
            IntLcl_ChkTmp = StrLcl_SruchStr.Length
            StrLcl_SruchStr = StrLcl_SruchStr.Replace("**", "*")
         Loop While IntLcl_ChkTmp <> StrLcl_SruchStr.Length


         ' Both copies are upper-cased before the pattern is split. Every literal part is then
         ' compared in upper case, and the returned positions index the upper-cased copy of the
         ' source.
         If BlnVal_LageSmallStringEqual Then
            StrLcl_Source = StrLcl_Source.ToUpper()
            StrLcl_SruchStr = StrLcl_SruchStr.ToUpper()
         End If

         '検索文字列を分割する
         For IntLcl_Loop = 0 To StrLcl_SruchStr.Length - 1

            Select Case StrLcl_SruchStr.Substring(IntLcl_Loop, 1)
               Case "*", "?"

                  If StrLcl_SerachPart <> "" Then

                     ReDim Preserve StrLcl_SearchArray(IntLcl_ArrayPoint)
                     StrLcl_SearchArray(IntLcl_ArrayPoint) = StrLcl_SerachPart
                     IntLcl_ArrayPoint += 1

                  End If

                  ReDim Preserve StrLcl_SearchArray(IntLcl_ArrayPoint)
                  StrLcl_SearchArray(IntLcl_ArrayPoint) = StrLcl_SruchStr.Substring(IntLcl_Loop, 1)

                  IntLcl_ArrayPoint += 1
                  StrLcl_SerachPart = ""

               Case Else
                  StrLcl_SerachPart &= StrLcl_SruchStr.Substring(IntLcl_Loop, 1)
            End Select

         Next

         If StrLcl_SerachPart <> "" Then

            ReDim Preserve StrLcl_SearchArray(IntLcl_ArrayPoint)
            StrLcl_SearchArray(IntLcl_ArrayPoint) = StrLcl_SerachPart
            IntLcl_ArrayPoint += 1

         End If

         ' A caller can pass a previous EndPoint here to continue with the next match after it.
         IntLcl_LoopStartPoint = IntVal_SearchStartPoint
         BlnLcl_BrakFlg = False

         '検索
         Do
            Dim BlnLcl_SuccessFlg As Boolean = True
            IntLcl_LoopPoint = IntLcl_LoopStartPoint
            IntLcl_MatchStart = IntLcl_LoopPoint
            IntLcl_StarIndex = -1
            BlnLcl_AfterStar = False

            '最大値の場合、抜ける
            If IntLcl_LoopStartPoint > IntLcl_Length - 1 Then
               Exit Do
            End If


            For IntLcl_Loop1 As Integer = 0 To StrLcl_SearchArray.Length - 1
               BlnLcl_Miss = False

               Select Case StrLcl_SearchArray(IntLcl_Loop1)

                  Case "?"
                     ' A trailing "?" needs one more character: "ab?" on "xab" finds "ab" at 1,
                     ' reaches 3, has nothing left and returns False.
                     If IntLcl_Length >= IntLcl_LoopPoint + 1 Then
                        IntLcl_LoopPoint += 1
                        Continue For
                     Else
                        '抜ける
                        BlnLcl_SuccessFlg = False
                        BlnLcl_BrakFlg = True
                        Exit For
                     End If


                  ' A trailing "*" has no part after it and takes no characters, so "ab*" on "abc"
                  ' reports StartPoint 0 and EndPoint 2.
                  Case "*"
                     IntLcl_StarIndex = IntLcl_Loop1 + 1
                     IntLcl_StarPoint = IntLcl_LoopPoint
                     BlnLcl_AfterStar = True
                     If IntLcl_Loop1 = 0 Then
                        Continue For
                     End If
                  Case Else

                     Dim IntLcl_CompPoint As Integer '比較する位置

                     ' With no StringComparison argument this lookup uses a current-culture,
                     ' case-sensitive comparison.
                     IntLcl_CompPoint = StrLcl_Source.IndexOf(StrLcl_SearchArray(IntLcl_Loop1), IntLcl_LoopPoint)


                     '該当がない、もしくはマイナスの値が返された場合は、検索条件に一致しないとみなし抜ける。
                     If IntLcl_CompPoint = -1 Then
                        If IntLcl_Loop1 = 0 Then
                           ' Later starts only lie further right, so a missing first literal can
                           ' never be found by them.
                           BlnLcl_BrakFlg = True 'その場合は、それ以上検索を行わない
                        End If
                        BlnLcl_SuccessFlg = False
                        Exit For
                     End If

                     If IntLcl_Loop1 = 0 Then
                        IntLcl_MatchStart = IntLcl_CompPoint
                     End If

                     ' Only the first part and a part after "*" may lie further on; any other part
                     ' must start where the "?" before it ended.
                     If BlnLcl_AfterStar Then
                        IntLcl_StarPoint += IntLcl_CompPoint - IntLcl_LoopPoint
                        BlnLcl_AfterStar = False
                     ElseIf IntLcl_Loop1 > 0 AndAlso IntLcl_CompPoint <> IntLcl_LoopPoint Then
                        BlnLcl_Miss = True
                     End If

                     IntLcl_LoopPoint = IntLcl_CompPoint + StrLcl_SearchArray(IntLcl_Loop1).Length

               End Select

               ' On a misplaced part the last "*" takes one character more and the parts after it
               ' are checked again. Without one, the next attempt starts one after this one.
               If BlnLcl_Miss Then
                  IntLcl_StarPoint += 1
                  If IntLcl_StarIndex = -1 OrElse IntLcl_StarPoint > IntLcl_Length Then
                     BlnLcl_SuccessFlg = False
                     ' Restarting one past this attempt's start, not past where it failed, keeps
                     ' overlapping matches. For example, "a?c" on "aabc" fails from 0 and then
                     ' matches from 1 to 4.
                     IntLcl_LoopPoint = IntLcl_MatchStart + 1
                     Exit For
                  End If
                  IntLcl_LoopPoint = IntLcl_StarPoint
                  IntLcl_Loop1 = IntLcl_StarIndex - 1
                  BlnLcl_AfterStar = True
               End If

            Next

            If BlnLcl_SuccessFlg = True Then

               BlnRtn_Reslt = True
               IntRef_StartPoint = IntLcl_MatchStart
               IntRef_EndPoint = IntLcl_LoopPoint

               Exit Do
            End If

            If BlnLcl_BrakFlg Then Exit Do

            If IntLcl_LoopStartPoint = IntLcl_LoopPoint Then
               IntLcl_LoopPoint += 1
            End If

            IntLcl_LoopStartPoint = IntLcl_LoopPoint


         Loop

      Catch ex As Exception

      End Try

      Return BlnRtn_Reslt
   End Function


   ''' <summary>
   ''' Binary search over F_Info by Str_FolderName, with the same rules as SearchString. Entries
   ''' must be sorted ascending by that field under the = and &lt; comparison, and the lowest index
   ''' of an exact match is returned. The result is -1 when F_Info is Nothing, empty or holds no
   ''' match, and the ByRef structure is only read.
   ''' </summary>
   Public Function SearchTreeViewFolder(ByRef FRef_SelectFileInfo As Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO,
                                        ByVal StrVal_SerachString As String) As Integer
      'FRef_SelectFileInfo.F_Info()が、オブジェクトを参照していない場合は、検索を行わない。

      Dim LngRtn_Select As Integer = -1      '関数の戻り値(選択)

      Try
         If FRef_SelectFileInfo.F_Info Is Nothing Then             'オブジェクトを参照していない場合は、検索を行えないため、ループは行わない

            Exit Try

         End If

         Dim LngLcl_SearchStart As Integer = 0
         Dim LngLcl_SearchEnd As Integer = FRef_SelectFileInfo.F_Info.Length
         Dim LngLcl_ArrayIndex As Integer = 0        '設定した検索位置を保持
         Dim LngLcl_SrchFristIndex As Integer = 0    '検索結果の一番小さい位置
         Dim BlnLcl_FinFlg As Boolean = False
         Dim StrLcl_SourceVal As String = ""         '検索の元になる値

         Do

            '検索範囲を取得する
            LngLcl_ArrayIndex = LngLcl_SearchStart + (LngLcl_SearchEnd - LngLcl_SearchStart) \ 2

            StrLcl_SourceVal = StrVal_SerachString.ToString()

            If StrLcl_SourceVal = (FRef_SelectFileInfo.F_Info(LngLcl_ArrayIndex).Str_FolderName.ToString()) Then

               '一致する値を見つけた場合、一旦値を保持する
               LngRtn_Select = LngLcl_ArrayIndex

               '一致する場合、さらに前の値も検索を行う
               LngLcl_SrchFristIndex = LngLcl_ArrayIndex - 1

               While LngLcl_SrchFristIndex >= 0

                  If StrLcl_SourceVal = (FRef_SelectFileInfo.F_Info(LngLcl_SrchFristIndex).Str_FolderName.ToString()) Then

                     '一致する場合、戻り値を設定する
                     LngRtn_Select = LngLcl_SrchFristIndex

                  Else

                     '違う場合、抜ける
                     Exit While

                  End If

                  LngLcl_SrchFristIndex -= 1
               End While

               '抜けた値を保持する
               BlnLcl_FinFlg = True

            Else

               ' A one-element range ends the search here, since Start only ever moves onto the
               ' probe.
               If LngLcl_ArrayIndex = LngLcl_SearchStart Then
                  BlnLcl_FinFlg = True
                  Exit Do
               ElseIf StrLcl_SourceVal < (FRef_SelectFileInfo.F_Info(LngLcl_ArrayIndex).Str_FolderName.ToString()) Then
                  LngLcl_SearchEnd = LngLcl_ArrayIndex
               Else
                  LngLcl_SearchStart = LngLcl_ArrayIndex
               End If
            End If

            If BlnLcl_FinFlg Then Exit Do

         Loop

      Catch ex As Exception

      End Try
      Return LngRtn_Select
   End Function

   '指定されたフォルダが存在するか検索
   Friend Function SearchTreeViewApplicationFolder(ByRef FRef_SelectFileInfo As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO,
                                                  ByVal StrVal_SerachString As String) As Integer
      'FRef_SelectFileInfo.Application_Info()が、オブジェクトを参照していない場合は、検索を行わない。

      Dim LngRtn_Select As Integer = -1      '関数の戻り値(選択)

      ' Same binary search over Application_Info by Str_FolderName. Application_Info must be
      ' sorted ascending by that field, and -1 is returned when it is Nothing, empty or has no
      ' match.
      Try
         If FRef_SelectFileInfo.Application_Info Is Nothing Then             'オブジェクトを参照していない場合は、検索を行えないため、ループは行わない

            Exit Try

         End If

         Dim LngLcl_SearchStart As Integer = 0
         Dim LngLcl_SearchEnd As Integer = FRef_SelectFileInfo.Application_Info.Length
         Dim LngLcl_ArrayIndex As Integer = 0        '設定した検索位置を保持
         Dim LngLcl_SrchFristIndex As Integer = 0    '検索結果の一番小さい位置
         Dim BlnLcl_FinFlg As Boolean = False
         Dim StrLcl_SourceVal As String = ""         '検索の元になる値

         ' The search string is replaced by what Mdl_FileFolder.CheckAndSetLastMark returns for it
         ' with "\", and that form is what gets compared. The stored folder names must be in the
         ' same form and sorted that way. Only the local ByVal copy changes, not the caller's
         ' string.
         StrVal_SerachString = Mdl_FileFolder.CheckAndSetLastMark(StrVal_SerachString, "\")

         Do

            '検索範囲を取得する
            LngLcl_ArrayIndex = LngLcl_SearchStart + (LngLcl_SearchEnd - LngLcl_SearchStart) \ 2

            StrLcl_SourceVal = StrVal_SerachString.ToString()

            ' On a match, the walk below moves to the first of any adjacent equal folder names.
            If StrLcl_SourceVal = (FRef_SelectFileInfo.Application_Info(LngLcl_ArrayIndex).Str_FolderName.ToString()) Then

               '一致する値を見つけた場合、一旦値を保持する
               LngRtn_Select = LngLcl_ArrayIndex

               '一致する場合、さらに前の値も検索を行う
               LngLcl_SrchFristIndex = LngLcl_ArrayIndex - 1

               While LngLcl_SrchFristIndex >= 0

                  If StrLcl_SourceVal = (FRef_SelectFileInfo.Application_Info(LngLcl_SrchFristIndex).Str_FolderName.ToString()) Then

                     '一致する場合、戻り値を設定する
                     LngRtn_Select = LngLcl_SrchFristIndex

                  Else

                     '違う場合、抜ける
                     Exit While

                  End If

                  LngLcl_SrchFristIndex -= 1
               End While

               '抜けた値を保持する
               BlnLcl_FinFlg = True

            Else

               ' With two entries sorting before and after the sought name, the search probes
               ' index 1, sets End to 1, then probes 0, which equals Start, and returns -1.
               If LngLcl_ArrayIndex = LngLcl_SearchStart Then
                  BlnLcl_FinFlg = True
                  Exit Do
               ElseIf StrLcl_SourceVal < (FRef_SelectFileInfo.Application_Info(LngLcl_ArrayIndex).Str_FolderName.ToString()) Then
                  LngLcl_SearchEnd = LngLcl_ArrayIndex
               Else
                  LngLcl_SearchStart = LngLcl_ArrayIndex
               End If
            End If

            If BlnLcl_FinFlg Then Exit Do

         Loop

      Catch ex As Exception

      End Try
      Return LngRtn_Select
   End Function

End Module
