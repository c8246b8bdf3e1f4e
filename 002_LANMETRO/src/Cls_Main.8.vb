' Sorts ArrayLists of file entries with a recursive quicksort, keyed first on each entry's
' EqualFileNo and then on a chosen size or timestamp order read from its FInfo. The first nested
' class holds the sort styles, the partitioning routine and a progress hook that each comparison
' step calls. Every hundredth call, the hook refreshes a label and pumps the message loop so the
' form stays responsive during long sorts. The second nested class takes the caller's list by
' reference, works on a copy and hands back a new list. Each routine swallows its own exceptions,
' so a failed sort yields partial or unchanged order rather than an error.
Option Explicit On
Option Strict Off
Imports CsOSIDLibrary.Cls_OS
Imports CsOSIDLibrary.Cls_OS.File
Imports CsOSIDLibrary.Cls_OS.Process
Imports System.IO.File
Imports System.Security.AccessControl
Imports System.Security.Cryptography


Partial Public Class Cls_Main
    '依指定條件比較與排序檔案清單_副程式
    Partial Public Class Main_Comp_FileListSort
        Implements IDisposable

        ''' <summary>
        ''' Tie-break orders used among entries with the same EqualFileNo. NoSort matches no case in
        ''' the comparison, so such entries end up in whatever order partitioning leaves them.
        ''' </summary>
        Public Enum NSD_Comp_File_Sort_Style As Integer
            NoSort = 0
            Size_Large = 1
            Size_Small = 2
            LastWriteDate_New = 3
            LastWriteDate_Old = 4
            CreateDate_New = 5
            CreateDate_Old = 6
        End Enum

        ''' <summary>
        ''' Sorts Cls_FileInfo between two inclusive indices by Hoare-style partitioning around the
        ''' middle entry, then recurses on each side that still holds two or more entries. An entry
        ''' ranks lower when its EqualFileNo is smaller, and on equal numbers the style decides.
        ''' Example with Size_Large on (No,Length) entries (1,50),(1,200),(0,10): the pivot is index
        ''' 1, (1,200). The left scan stops at 0 and the right scan at 2, and they swap to give
        ''' (0,10),(1,200),(1,50). Both scans then stop on the pivot at index 1.
        ''' </summary>
        Private Sub SortFileList_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)
            Try
                ' A range whose bounds sum to zero or less, such as 0..0 from a one-entry list, is
                ' skipped; any other range goes on to partitioning.
                If IntVal_MinIndex + IntVal_MaxIndex > 0 Then
                    '取得基準值(中間值)
                    Dim Cls_FileInfo_Base As CYRIBEXCompListItem = CType(Cls_FileInfo((IntVal_MinIndex + IntVal_MaxIndex) \ 2), CYRIBEXCompListItem)
                    ' i climbs from the low bound and j falls from the high bound. The pivot
                    ' compares as neither lower nor higher, so it acts as a stopping point for
                    ' both scans.
                    Dim i, j As Integer
                    Dim Tmp As CYRIBEXCompListItem
                    i = IntVal_MinIndex : j = IntVal_MaxIndex
                    Do
                        '// 掃描串列〈左車
                        Do
                            ' Each comparison step ticks the progress counter, which may also let
                            ' the UI process messages.
                            SetLableCounter()
                            ' -1 means the entry at i belongs before the pivot, so the scan moves
                            ' on. A 1 stops the scan, and so does the 0 left by an exception or by
                            ' a style with no matching case.
                            Dim Cls_SerachResult As Integer = 0
                            Try
                                If Cls_FileInfo(i).EqualFileNo < Cls_FileInfo_Base.EqualFileNo Then
                                    Cls_SerachResult = -1
                                Else
                                    If Cls_FileInfo(i).EqualFileNo = Cls_FileInfo_Base.EqualFileNo Then
                                        ' For date styles only the sign of DateDiff in seconds
                                        ' between the entry's and the pivot's UTC time matters. A
                                        ' zero difference counts as not lower and stops the scan.
                                        Dim Date_Diff As New CYRIBEXDate.CYRIBEXDateDiff
                                        Select Case IntCls_SortStyle
                                            ' Equal lengths fall to the Else branch, so an entry
                                            ' the same size as the pivot stops the scan. The pivot
                                            ' compared with itself therefore always halts it.
                                            Case NSD_Comp_File_Sort_Style.Size_Large
                                                If Cls_FileInfo(i).FInfo.Length > Cls_FileInfo_Base.FInfo.Length Then
                                                    Cls_SerachResult = -1
                                                Else
                                                    Cls_SerachResult = 1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.Size_Small
                                                If Cls_FileInfo(i).FInfo.Length < Cls_FileInfo_Base.FInfo.Length Then
                                                    Cls_SerachResult = -1
                                                Else
                                                    Cls_SerachResult = 1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.LastWriteDate_New
                                                If Date_Diff.DateDiff(DateInterval.Second, CType(Cls_FileInfo(i).FInfo.LastWriteTimeUtc, Date), Cls_FileInfo_Base.FInfo.LastWriteTimeUtc) < 0 Then
                                                    Cls_SerachResult = -1
                                                Else
                                                    Cls_SerachResult = 1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.LastWriteDate_Old
                                                If Date_Diff.DateDiff(DateInterval.Second, CType(Cls_FileInfo(i).FInfo.LastWriteTimeUtc, Date), Cls_FileInfo_Base.FInfo.LastWriteTimeUtc) > 0 Then
                                                    Cls_SerachResult = -1
                                                Else
                                                    Cls_SerachResult = 1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.CreateDate_New
                                                If Date_Diff.DateDiff(DateInterval.Second, CType(Cls_FileInfo(i).FInfo.CreationTimeUtc, Date), Cls_FileInfo_Base.FInfo.CreationTimeUtc) < 0 Then
                                                    Cls_SerachResult = -1
                                                Else
                                                    Cls_SerachResult = 1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.CreateDate_Old
                                                If Date_Diff.DateDiff(DateInterval.Second, CType(Cls_FileInfo(i).FInfo.CreationTimeUtc, Date), Cls_FileInfo_Base.FInfo.CreationTimeUtc) > 0 Then
                                                    Cls_SerachResult = -1
                                                Else
                                                    Cls_SerachResult = 1
                                                End If
                                        End Select
                                    Else
                                        Cls_SerachResult = 1
                                    End If
                                End If
                            Catch ex As Exception

                            End Try
                            If Cls_SerachResult = -1 Then
                                i += 1
                            Else
                                Exit Do
                            End If
                        Loop

                        '// 掃描串列〈右車
                        Do
                            SetLableCounter()
                            Dim Cls_SerachResult As Integer = 0
                            Try
                                ' A larger EqualFileNo always ranks after the pivot, whatever the
                                ' style.
                                If Cls_FileInfo(j).EqualFileNo > Cls_FileInfo_Base.EqualFileNo Then
                                    Cls_SerachResult = 1
                                Else
                                    If Cls_FileInfo(j).EqualFileNo = Cls_FileInfo_Base.EqualFileNo Then
                                        Dim Date_Diff As New CYRIBEXDate.CYRIBEXDateDiff
                                        Select Case IntCls_SortStyle
                                            Case NSD_Comp_File_Sort_Style.Size_Large
                                                If Cls_FileInfo(j).FInfo.Length < Cls_FileInfo_Base.FInfo.Length Then
                                                    Cls_SerachResult = 1
                                                Else
                                                    Cls_SerachResult = -1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.Size_Small
                                                If Cls_FileInfo(j).FInfo.Length > Cls_FileInfo_Base.FInfo.Length Then
                                                    Cls_SerachResult = 1
                                                Else
                                                    Cls_SerachResult = -1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.LastWriteDate_New
                                                If Date_Diff.DateDiff(DateInterval.Second, CType(Cls_FileInfo(j).FInfo.LastWriteTimeUtc, Date), Cls_FileInfo_Base.FInfo.LastWriteTimeUtc) > 0 Then
                                                    Cls_SerachResult = 1
                                                Else
                                                    Cls_SerachResult = -1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.LastWriteDate_Old
                                                If Date_Diff.DateDiff(DateInterval.Second, CType(Cls_FileInfo(j).FInfo.LastWriteTimeUtc, Date), Cls_FileInfo_Base.FInfo.LastWriteTimeUtc) < 0 Then
                                                    Cls_SerachResult = 1
                                                Else
                                                    Cls_SerachResult = -1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.CreateDate_New
                                                If Date_Diff.DateDiff(DateInterval.Second, CType(Cls_FileInfo(j).FInfo.CreationTimeUtc, Date), Cls_FileInfo_Base.FInfo.CreationTimeUtc) > 0 Then
                                                    Cls_SerachResult = 1
                                                Else
                                                    Cls_SerachResult = -1
                                                End If
                                            Case NSD_Comp_File_Sort_Style.CreateDate_Old
                                                If Date_Diff.DateDiff(DateInterval.Second, CType(Cls_FileInfo(j).FInfo.CreationTimeUtc, Date), Cls_FileInfo_Base.FInfo.CreationTimeUtc) < 0 Then
                                                    Cls_SerachResult = 1
                                                Else
                                                    Cls_SerachResult = -1
                                                End If
                                        End Select
                                    Else
                                        ' A smaller EqualFileNo belongs on the left, so the scan
                                        ' stops here and offers the entry for swapping.
                                        Cls_SerachResult = -1
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                            If Cls_SerachResult = 1 Then
                                j -= 1
                            Else
                                Exit Do
                            End If
                        Loop
                        '====================================================================
                        If i < j Then
                            ' The entries at i and j are both on the wrong side of the pivot, so
                            ' they trade places. Stepping past them keeps the next scans from
                            ' re-examining them.
                            Tmp = CType(Cls_FileInfo(j), CYRIBEXCompListItem)
                            Cls_FileInfo(j) = Cls_FileInfo(i)
                            Cls_FileInfo(i) = Tmp
                            i += 1
                            j -= 1
                        Else
                            ' If i equals j, both scans stopped on the same entry, which ranks
                            ' equal to the pivot. It stays between the two recursive ranges.
                            Exit Do
                        End If
                    Loop
                    ' Recurse only into sides with at least two entries. In the example above
                    ' i=j=1, so neither 0..0 nor 2..2 is sorted again.
                    If IntVal_MinIndex < i - 1 Then SortFileList_Sub(IntVal_MinIndex, i - 1)
                    If IntVal_MaxIndex > j + 1 Then SortFileList_Sub(j + 1, IntVal_MaxIndex)
                End If
            Catch exx As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Progress hook that does nothing without a label. Otherwise, on every hundredth call
        ''' starting with the first, it shows the counter with thousands separators (e.g. 12,300) if
        ''' the form is set and not minimized, then calls Application.DoEvents.
        ''' </summary>
        Private Sub SetLableCounter()
            Try
                If Cls_SortRuningCounterLabel IsNot Nothing Then
                    If LngCls_SortRuningCounter Mod 100 = 0 Then
                        If (Cls_SenderForm IsNot Nothing) AndAlso (Cls_SenderForm.WindowState <> FormWindowState.Minimized) Then
                            Cls_SortRuningCounterLabel.Text = Format(LngCls_SortRuningCounter, "#,0")
                        End If
                        ' DoEvents runs even when the form is missing or minimized, so pending
                        ' window messages are still handled mid-sort.
                        Application.DoEvents()
                    End If
                    ' The counter advances only while a label is attached, so the shown number is
                    ' the count of comparison steps so far.
                    LngCls_SortRuningCounter += 1
                End If
            Catch ex As Exception

            End Try
        End Sub

    End Class

    '依檔案樹訊息排序檔案清單_副程式
    Partial Public Class Main_Comp_FileListSort_FileInfo
        Implements IDisposable

        ''' <summary>
        ''' Working copy of the caller's list, set at the start of SortFileList and cleared at its
        ''' end.
        ''' </summary>
        Private Cls_FileInfo As ArrayList = Nothing
        ''' <summary>
        ''' Holds the style passed to the last SortFileList call that had at least two entries.
        ''' </summary>
        Private IntCls_SortStyle As CYRIBEX_FILE_SEARCH_SORT_STYLE = CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName_FileSize
        Private IntCls_ComparisonType As StringComparison = StringComparison.Ordinal
        Private LngCls_SortRuningCounter As Long = 0
        Private Cls_SortRuningCounterLabel As Label = Nothing
        ''' <summary>
        ''' SortFileList resets this to False at the start of each call; callers can set it through
        ''' SortStop.
        ''' </summary>
        Private BlnCls_SortStop As Boolean = False
        Private Cls_SenderForm As Form = Nothing
        Private BlnCls_Asynchronization As Boolean = False

        ''' <summary>
        ''' Declared for callers to handle; the code shown here does not raise it.
        ''' </summary>
        Public Event FileListSort_End As EventHandler

        ''' <summary>
        ''' Empties and drops the working list and releases the label and form. The caller's list is
        ''' a separate ArrayList and keeps its entries.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                If Cls_FileInfo IsNot Nothing Then
                    Cls_FileInfo.Clear()
                    Cls_FileInfo = Nothing
                End If
                Cls_SortRuningCounterLabel = Nothing
                If Cls_SenderForm IsNot Nothing Then Cls_SenderForm = Nothing
            Catch ex As Exception

            End Try
        End Sub

        Public Property SenderForm As Form
            Get
                Return Cls_SenderForm
            End Get
            Set(value As Form)
                Cls_SenderForm = value
            End Set
        End Property

        Public Property SortStop As Boolean
            Get
                Return BlnCls_SortStop
            End Get
            Set(value As Boolean)
                BlnCls_SortStop = value
            End Set
        End Property

        Public Property Asynchronization As Boolean
            Get
                Return BlnCls_Asynchronization
            End Get
            Set(value As Boolean)
                BlnCls_Asynchronization = value
            End Set
        End Property

        ''' <summary>
        ''' Sorts by replacing the caller's reference. The list is cloned, the copy is sorted, and a
        ''' fresh clone of the result is assigned back to ClsRef_FileInfo. If ClsRef_FileInfo is
        ''' Nothing, the first Clone throws; the exception is swallowed and the caller's variable
        ''' stays untouched. Lists of zero or one entry come back as an unsorted copy.
        ''' </summary>
        Public Sub SortFileList(ByRef ClsRef_FileInfo As ArrayList, ByVal IntVal_SortStyle As CYRIBEX_FILE_SEARCH_SORT_STYLE, ByVal IntVal_ComparisonType As StringComparison, ByRef ClsRef_Lable As Label)
            Try
                BlnCls_SortStop = False
                Dim IntVal_MinIndex As Integer = 0
                Dim IntVal_MaxIndex As Integer = 0
                ' ArrayList.Clone is shallow, so the copy shares its entry objects with the
                ' caller's list; only their order is independent.
                Cls_FileInfo = CType(ClsRef_FileInfo.Clone(), ArrayList)
                LngCls_SortRuningCounter = 0
                Cls_SortRuningCounterLabel = ClsRef_Lable
                ' Shows a starting count of zero before any comparison runs.
                SetLableCounter()
                If Cls_FileInfo Is Nothing Then
                    IntVal_MaxIndex = 0
                Else
                    IntVal_MaxIndex = Cls_FileInfo.Count - 1
                End If
                ' At least two entries are needed. The style and comparison type are stored only
                ' then, so shorter lists leave the previous values in place.
                If IntVal_MaxIndex > 0 Then
                    IntCls_SortStyle = IntVal_SortStyle
                    IntCls_ComparisonType = IntVal_ComparisonType
                    ' The whole range, from 0 to Count - 1, goes to the recursive sort.
                    SortFileList_Sub(IntVal_MinIndex, IntVal_MaxIndex)
                End If
                ' A new clone is handed back rather than the working copy, so clearing the working
                ' copy on the next line does not empty the caller's result.
                ClsRef_FileInfo = CType(Cls_FileInfo.Clone(), ArrayList)
                Cls_FileInfo.Clear()
                Cls_FileInfo = Nothing
            Catch ex As Exception

            End Try
        End Sub

    End Class

End Class
