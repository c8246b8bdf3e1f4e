' Sorts the CYRIBEXCompListItem entries of Cls_FileInfo in place with a recursive quicksort that
' takes the middle element as its pivot. The key depends on IntCls_SortStyle: the file name or
' full path, compared with IntCls_ComparisonType, with some styles breaking ties by file length,
' or the length alone. Every scan step checks BlnCls_SortStop, so setting SortStop abandons the
' sort and leaves the list only partly ordered. Each comparison also calls SetLableCounter, which
' counts steps, refreshes the progress label every 100 steps and reaches the form's thread through
' Invoke when called from a worker.
Imports LANMETRO.Cls_Main.Main_Comp

Partial Public Class Cls_Main
    Partial Public Class Main_Comp_FileListSort_FileInfo
        Implements IDisposable



        ''' <summary>
        ''' Sorts the inclusive index range from IntVal_MinIndex to IntVal_MaxIndex; any exception,
        ''' such as a non-CYRIBEXCompListItem entry failing DirectCast, ends this call and leaves
        ''' the range partly sorted.
        ''' </summary>
        Private Sub SortFileList_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)
            Try
                ' A range whose index sum is at most 0, such as (0,0) for a one-item list or
                ' (0,-1) for an empty one, returns at once; deeper calls are only made for ranges
                ' with at least two items.
                If 0 >= IntVal_MinIndex + IntVal_MaxIndex Then
                    Exit Sub
                End If
                ' The middle index is the pivot, e.g. range 0..9 gives 4. The pivot object
                ' reference is kept, so swaps that move it do not change the value being compared
                ' against.
                Dim IntX As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                Dim ClsFileList_X As Cls_Main.CYRIBEXCompListItem = DirectCast(Cls_FileInfo.Item(IntX), Cls_Main.CYRIBEXCompListItem)
                Dim IntL As Integer = IntVal_MinIndex
                Dim IntR As Integer = IntVal_MaxIndex
                Dim Cls_NSDCLI As Cls_Main.CYRIBEXCompListItem = Nothing
                Dim IntResult As Integer = 0

                Do

                    If BlnCls_SortStop = True Then
                        Exit Sub
                    End If
                    '基準値より大きなデータを探す
                    Do
                        If BlnCls_SortStop = True Then
                            Exit Do
                        End If
                        SetLableCounter()
                        IntResult = 0

                        ' Math.Sign turns String.Compare into -1, 0 or 1. In the size styles an
                        ' equal name falls back to length, and an equal length gives 1, so the
                        ' scan also stops on items equal to the pivot.
                        Try
                            Select Case IntCls_SortStyle
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName
                                    IntResult = Math.Sign(String.Compare(Cls_FileInfo(IntL).FInfo.Name, ClsFileList_X.FInfo.Name, IntCls_ComparisonType))
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
                                    IntResult = Math.Sign(String.Compare(Cls_FileInfo(IntL).FInfo.FullName, ClsFileList_X.FInfo.FullName, IntCls_ComparisonType))
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName_FileSize
                                    IntResult = Math.Sign(String.Compare(Cls_FileInfo(IntL).FInfo.Name, ClsFileList_X.FInfo.Name, IntCls_ComparisonType))
                                    If IntResult = 0 Then
                                        If Cls_FileInfo(IntL).FInfo.Length < ClsFileList_X.FInfo.Length Then
                                            IntResult = -1
                                        Else
                                            IntResult = 1
                                        End If
                                    End If
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName_FileSize
                                    IntResult = Math.Sign(String.Compare(Cls_FileInfo(IntL).FInfo.FullName, ClsFileList_X.FInfo.FullName, IntCls_ComparisonType))
                                    If IntResult = 0 Then
                                        If Cls_FileInfo(IntL).FInfo.Length < ClsFileList_X.FInfo.Length Then
                                            IntResult = -1
                                        Else
                                            IntResult = 1
                                        End If
                                    End If
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileSize
                                    If Cls_FileInfo(IntL).FInfo.Length < ClsFileList_X.FInfo.Length Then
                                        IntResult = -1
                                    Else
                                        IntResult = 1
                                    End If
                            End Select
                            ' Only an item that sorts before the pivot moves IntL on. For example,
                            ' with equal names, length 10 against a pivot of 20 gives -1 and the
                            ' scan continues, while 0 or 1 leaves IntL on an item to swap.
                            If IntResult = -1 Then
                                IntL += 1
                                Continue Do
                            End If
                            Exit Do
                        Catch ex As Exception
                            ' A comparison that throws, such as an index past the end, ends the
                            ' scan at the current position instead of aborting the partition.
                            Exit Do
                        End Try


                    Loop
                    '基準値より小さなデータを探す
                    Do
                        If BlnCls_SortStop = True Then
                            Exit Do
                        End If
                        SetLableCounter()
                        IntResult = 0

                        ' This mirrors the left scan. An equal name with a length that is not
                        ' larger gives -1, so an equal item also stops IntR here.
                        Try
                            Select Case IntCls_SortStyle
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName
                                    IntResult = Math.Sign(String.Compare(Cls_FileInfo(IntR).FInfo.Name, ClsFileList_X.FInfo.Name, IntCls_ComparisonType))
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
                                    IntResult = Math.Sign(String.Compare(Cls_FileInfo(IntR).FInfo.FullName, ClsFileList_X.FInfo.FullName, IntCls_ComparisonType))
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName_FileSize
                                    IntResult = Math.Sign(String.Compare(Cls_FileInfo(IntR).FInfo.Name, ClsFileList_X.FInfo.Name, IntCls_ComparisonType))
                                    If IntResult = 0 Then
                                        If Cls_FileInfo(IntR).FInfo.Length > ClsFileList_X.FInfo.Length Then
                                            IntResult = 1
                                        Else
                                            IntResult = -1
                                        End If
                                    End If
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName_FileSize
                                    IntResult = Math.Sign(String.Compare(Cls_FileInfo(IntR).FInfo.FullName, ClsFileList_X.FInfo.FullName, IntCls_ComparisonType))
                                    If IntResult = 0 Then
                                        If Cls_FileInfo(IntR).FInfo.Length > ClsFileList_X.FInfo.Length Then
                                            IntResult = 1
                                        Else
                                            IntResult = -1
                                        End If
                                    End If
                                Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileSize
                                    If Cls_FileInfo(IntR).FInfo.Length > ClsFileList_X.FInfo.Length Then
                                        IntResult = 1
                                    Else
                                        IntResult = -1
                                    End If
                            End Select
                            ' Only an item that sorts after the pivot moves IntR back; any other
                            ' result leaves IntR on a candidate for the swap.
                            If IntResult = 1 Then
                                IntR = IntR - 1
                                Continue Do
                            End If
                            Exit Do
                        Catch ex As Exception
                            Exit Do
                        End Try
                    Loop

                    '// 確認,位置が変わっていなければ終了
                    If IntL >= IntR Then
                        ' The two indexes have met or crossed, so everything left of IntL is not
                        ' after the pivot and everything right of IntR is not before it.
                        Exit Do
                    End If


                    '位置を交換する
                    Cls_NSDCLI = DirectCast(Cls_FileInfo.Item(IntR), Cls_Main.CYRIBEXCompListItem)

                    ' Swaps the two out-of-place items, which puts each on the correct side of the
                    ' pivot.
                    Cls_FileInfo(IntR) = Cls_FileInfo.Item(IntL)
                    Cls_FileInfo(IntL) = Cls_NSDCLI

                    ' Both indexes move past the swapped items, so the next scans do not compare
                    ' them again.
                    IntL += 1
                    IntR -= 1
                Loop
                ' A stop raised during the scans ends the sort here, before any recursion starts.
                If BlnCls_SortStop = True Then
                    Exit Sub
                End If

                '左側の整列
                If IntVal_MinIndex < IntL - 1 Then
                    ' Recurses into the left part. For example, partitioning 0..9 that ends with
                    ' IntL=5 and IntR=4 sorts 0..4 next and then 5..9.
                    SortFileList_Sub(IntVal_MinIndex, IntL - 1)
                End If

                '右側の整列
                If IntVal_MaxIndex > IntR + 1 Then
                    ' The right part starts just after IntR, and it is sorted only when it holds
                    ' at least two items.
                    SortFileList_Sub(IntR + 1, IntVal_MaxIndex)
                End If
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Called once for each comparison step, and reaches the label's form through
        ''' Parent.FindForm.
        ''' </summary>
        Private Sub SetLableCounter()
            Try
                If Cls_SortRuningCounterLabel IsNot Nothing Then
                    ' From a worker thread the method re-invokes itself on the form's thread,
                    ' where InvokeRequired is False and the counting branch runs; while the form
                    ' is minimized it only counts and skips the cross-thread call.
                    If Cls_SortRuningCounterLabel.Parent.FindForm.InvokeRequired = True Then
                        If Cls_SortRuningCounterLabel.Parent.FindForm.WindowState <> FormWindowState.Minimized Then
                            '// オーナーフォーム上のコントロールにアクセスする為にInvokeを呼びだす必要がある。
                            '// 多少、処理速度は遅くなる。
                            '// InvokeはBegininvokeで呼び出した所で同じスレッドで動作するので速度向上は
                            '// 望めない。
                            Cls_SortRuningCounterLabel.Parent.FindForm.Invoke(New FileListSort_End_Handler(AddressOf SetLableCounter))
                        Else
                            LngCls_SortRuningCounter += 1
                        End If
                    Else
                        ' The label is refreshed only on every 100th step (counter 0, 100, 200 and
                        ' so on), which limits how often it is redrawn.
                        If LngCls_SortRuningCounter Mod 100 = 0 Then
                            If Cls_SenderForm IsNot Nothing AndAlso Cls_SenderForm.WindowState <> FormWindowState.Minimized Then
                                Cls_SortRuningCounterLabel.Text = Format(LngCls_SortRuningCounter, "#,0")

                            End If

                            ' Pumps messages only when the sort is not asynchronous, that is when
                            ' it is running on the UI thread itself.
                            If BlnCls_Asynchronization = False Then
                                Application.DoEvents()
                            End If

                        End If

                        LngCls_SortRuningCounter += 1

                    End If
                End If

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Has the same parameterless signature as SetLableCounter, so that method can be passed to
        ''' Control.Invoke.
        ''' </summary>
        Public Delegate Sub FileListSort_End_Handler()

        ''' <summary>
        ''' ファイルの検索順をソートの設定をするENUM
        ''' </summary>
        Public Enum CYRIBEX_FILE_SEARCH_SORT_STYLE
            ''' <summary>
            ''' Each member selects one comparison branch in SortFileList_Sub. The _FileSize members
            ''' break equal names by length, and FileSize orders by length alone. FullPathName has
            ''' value 0, the default for a field of this enum type.
            ''' </summary>
            FullPathName
            FileName
            FileName_FileSize
            FullPathName_FileSize
            FileSize
        End Enum

    End Class
End Class
