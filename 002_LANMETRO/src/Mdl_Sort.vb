''' <summary>
''' Sorts string arrays, groups of parallel string arrays, folder and file record arrays, and an
''' ArrayList of IO.FileInfo objects into ascending order, each with a recursive quicksort that
''' partitions around the value of the middle element. Each entry routine stores its argument in a
''' module-level field and then calls a private recursive helper. That helper takes only index
''' bounds and reads and swaps through the field, so the field must be set before the call. When the
''' helper returns, the entry routine writes the field back to the ByRef argument and clears it.
''' Inputs that are Nothing or have fewer than two entries never reach a helper and come back with
''' their contents unchanged. Every routine wraps its work in a Try with an empty Catch, so an
''' exception silently stops the sort and leaves the data partly ordered.
''' </summary>
Module Mdl_Sort


    '昇順選択変数宣言
    Dim StrMdl_String() As String = Nothing
    ''' <summary>
    ''' Working slots for SortStringDim2 (1 and 2) and SortStringDim5 (1 to 5). StrMdl_String1 is
    ''' always the key column, and the others receive the same swaps so that each index stays one
    ''' row. They hold the caller's arrays only while a sort runs and are reset to Nothing
    ''' afterwards.
    ''' </summary>
    Dim StrMdl_String1() As String = Nothing
    Dim StrMdl_String2() As String = Nothing
    Dim StrMdl_String3() As String = Nothing
    Dim StrMdl_String4() As String = Nothing
    Dim StrMdl_String5() As String = Nothing

    ''' <summary>
    ''' Working copies for the three record sorts. Each is set by its entry routine, reordered by
    ''' the matching recursive helper, and set to Nothing when the entry routine finishes.
    ''' </summary>
    Dim FMdl_SelectFileInfo As Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO = New Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO
    Dim FMdl_SelectApplicationFileInfo As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO = New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO
    Dim FLVMdl_SelectApplicationFileInfo As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO = New Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO

    ''' <summary>
    ''' Working list for SortFileList: a clone of the caller's ArrayList that SortFileList_Sub
    ''' reorders in place.
    ''' </summary>
    Dim ClsMdl_FileInfo As ArrayList = Nothing
    ''' <summary>
    ''' Read by SortFileList_Sub. SortFileList overwrites this field and IntMdl_ComparisonType
    ''' before it calls the helper, so these initial values are replaced before the helper reads
    ''' them.
    ''' </summary>
    Dim IntMdl_SortStyle As NSD_FILE_SEARCH_SORT_STYLE = NSD_FILE_SEARCH_SORT_STYLE.FileName_FileSize
    Dim IntMdl_ComparisonType As StringComparison = StringComparison.Ordinal

    ''' <summary>
    ''' FileName and FullPathName compare text only. The _FileSize styles bring in the length only
    ''' when the text compares equal. FileSize compares length
    ''' alone.
    ''' </summary>
    Enum NSD_FILE_SEARCH_SORT_STYLE
        ''' <summary>
        ''' These values reach SortFileList_Sub through IntMdl_SortStyle. A value outside this list
        ''' matches no Case there, so the result stays 0 and both scans stop at once.
        ''' </summary>
        FullPathName = 0
        FileName = 1
        FileName_FileSize = 2
        FullPathName_FileSize = 3
        FileSize = 4
    End Enum


    ''' <summary>
    ''' 文字列をソートする
    ''' </summary>
    Friend Sub SortString(ByRef StrRef_String() As String,
                          Optional ByVal BlnVal_ULCaseEqual As Boolean = False)
        '事前に文字列をすべて小文字もしくは大文字にするなど、適切な加工を行った上で使用する場合はTrueにすること。
        '大文字小文字の区別を行わずに比較するため、IFの回数が1つ減る
        Try
            Dim IntL_MinIndex As Integer = 0
            Dim IntL_MaxIndex As Integer = 0


            ' Arrays are reference types, so the helper sorts the caller's array object itself
            ' through this field.
            StrMdl_String = StrRef_String
            ' MinIndex stays 0 and MaxIndex becomes Length - 1. Nothing (0), an empty array (-1)
            ' and a one-element array (0) all fail the Min < Max test and are returned untouched.
            If StrMdl_String Is Nothing Then
                IntL_MaxIndex = 0
            Else
                IntL_MaxIndex = StrMdl_String.Length - 1
            End If

            If (IntL_MinIndex < IntL_MaxIndex) Then

                ' False compares the strings as stored with the VB operators, whose case rules
                ' follow the project's Option Compare setting. True routes to a helper that
                ' upper-cases both sides of every comparison, so case is ignored.
                If (BlnVal_ULCaseEqual = False) Then
                    '大文字小文字の区別を行う場合
                    SortString_Sub(IntL_MinIndex, IntL_MaxIndex)
                Else
                    '大文字小文字の区別を行わない場合
                    SortString_ULCaseNoCheck_Sub(IntL_MinIndex, IntL_MaxIndex)
                End If
            End If
            ' Hands the sorted array back and drops the module's reference, so the field does not
            ' keep the caller's data alive between calls.
            StrRef_String = StrMdl_String
            StrMdl_String = Nothing

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 文字列をソートする
    ''' </summary>
    Private Sub SortString_Sub(ByVal IntVal_MinIndex As Integer,
                               ByVal IntVal_MaxIndex As Integer)
        '大文字、小文字の区別する
        Dim StrL_Temp As String = ""

        ' An element that is Nothing throws on ToString. The empty Catch then ends only this call,
        ' leaving this range and its unstarted sub-ranges as they are while the caller's recursion
        ' continues.
        Try
            ' The sum test only rejects the range 0..0 or negative bounds. The entry routine
            ' passes Min < Max, and the recursive calls below need two or more elements, so every
            ' range that reaches here has at least two.
            If (IntVal_MinIndex + IntVal_MaxIndex) > 0 Then

                ' The pivot is the value at the middle index, copied into StrL_Key before any
                ' swap, so moving that element later does not change the key. For example, bounds
                ' 0..2 give P = 1.
                Dim IntL_P As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                Dim StrL_Key As String = StrMdl_String(IntL_P).ToString
                Dim IntL_L As Integer = IntVal_MinIndex
                Dim IntL_R As Integer = IntVal_MaxIndex

                Do
                    ' Left scan: stops at the first element not less than the key. The key's own
                    ' value lies in the range, so the first pass stops at or before it.
                    Do While StrMdl_String(IntL_L).ToString < StrL_Key.ToString
                        IntL_L += 1
                    Loop

                    ' Right scan: stops at the first element from the right that is not greater
                    ' than the key. Elements equal to the key stop both scans, so runs of equal
                    ' strings are swapped and split rather than scanned past.
                    Do While StrMdl_String(IntL_R).ToString > StrL_Key.ToString
                        IntL_R -= 1
                    Loop

                    ' If the scans have not crossed, the left item (>= key) and the right item (<=
                    ' key) are out of place, so they swap and both indices step inward. Example:
                    ' for {"c","a","b"} with key "a", L stops at 0 and R at 1. The swap gives
                    ' {"a","c","b"}; then L = 1 and R = 0 cross and the loop ends.
                    If IntL_L < IntL_R Then
                        StrL_Temp = StrMdl_String(IntL_R).ToString
                        StrMdl_String(IntL_R) = StrMdl_String(IntL_L).ToString
                        StrMdl_String(IntL_L) = StrL_Temp
                        IntL_L += 1
                        IntL_R -= 1
                    Else
                        Exit Do
                    End If
                Loop

                ' After crossing, Min..L-1 holds items <= key and R+1..Max holds items >= key.
                ' Each side is sorted only if it has two or more elements. In the example, 0..0 is
                ' skipped and 1..2 is sorted into {"a","b","c"}.
                If IntVal_MinIndex < IntL_L - 1 Then
                    SortString_Sub(IntVal_MinIndex, IntL_L - 1)
                End If

                If IntVal_MaxIndex > IntL_R + 1 Then
                    SortString_Sub(IntL_R + 1, IntVal_MaxIndex)
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 文字列をソートする
    ''' </summary>
    Private Sub SortString_ULCaseNoCheck_Sub(ByVal IntVal_MinIndex As Integer,
                                             ByVal IntVal_MaxIndex As Integer)
        '大文字、小文字の区別しない
        '事前に文字列をすべて小文字もしくは大文字にするなど、適切な加工を行った上で使用すること。
        '大文字小文字の区別を行わずに比較するため、IFの回数が1つ減る
        Dim StrL_Temp As String = ""

        Try
            ' Same partitioning and recursion as SortString_Sub; only the comparisons differ.
            If (IntVal_MinIndex + IntVal_MaxIndex) > 0 Then

                Dim IntL_P As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                Dim StrL_Key As String = StrMdl_String(IntL_P).ToString
                Dim IntL_L As Integer = IntVal_MinIndex
                Dim IntL_R As Integer = IntVal_MaxIndex

                Do
                    ' Both sides are upper-cased in the current culture for each comparison, so
                    ' "abc" and "ABC" compare equal and stop both scans. The stored strings keep
                    ' their original case, because only the swap writes to the array.
                    Do While StrMdl_String(IntL_L).ToUpper.ToString < StrL_Key.ToUpper.ToString
                        IntL_L += 1
                    Loop

                    Do While StrMdl_String(IntL_R).ToUpper.ToString > StrL_Key.ToUpper.ToString
                        IntL_R -= 1
                    Loop

                    If IntL_L < IntL_R Then
                        StrL_Temp = StrMdl_String(IntL_R).ToString
                        StrMdl_String(IntL_R) = StrMdl_String(IntL_L).ToString
                        StrMdl_String(IntL_L) = StrL_Temp
                        IntL_L += 1
                        IntL_R -= 1
                    Else
                        Exit Do
                    End If
                Loop

                If IntVal_MinIndex < IntL_L - 1 Then
                    SortString_ULCaseNoCheck_Sub(IntVal_MinIndex, IntL_L - 1)
                End If

                If IntVal_MaxIndex > IntL_R + 1 Then
                    SortString_ULCaseNoCheck_Sub(IntL_R + 1, IntVal_MaxIndex)
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' 構造体（TreeView）をソートする
    ''' </summary>
    Friend Sub SortTreeViewSelectFolder(ByRef FRef_SelectFileInfo As Mdl_FileFolder.TREEVIEW_SELECT_FOLDER_INFO)

        Try
            Dim IntL_MinIndex As Integer = 0
            Dim IntL_MaxIndex As Integer = 0

            ' The helper reaches F_Info only through this module field, so the field must be set
            ' before the call below.
            FMdl_SelectFileInfo = FRef_SelectFileInfo

            ' Only F_Info is sorted. If it is Nothing, MaxIndex stays 0 and the value is returned
            ' unchanged.
            If FMdl_SelectFileInfo.F_Info IsNot Nothing Then
                IntL_MaxIndex = FMdl_SelectFileInfo.F_Info.Length - 1
            End If

            If (IntL_MinIndex < IntL_MaxIndex) Then
                SortTreeViewSelectFolder_Sub(IntL_MinIndex, IntL_MaxIndex)
            End If

            ' The reordered value goes back through the ByRef argument before the field is reset.
            FRef_SelectFileInfo = FMdl_SelectFileInfo
            FMdl_SelectFileInfo = Nothing

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' 構造体（TreeView）をソートする
    ''' </summary>
    Private Sub SortTreeViewSelectFolder_Sub(ByVal IntVal_MinIndex As Integer,
                                             ByVal IntVal_MaxIndex As Integer)

        '名前(Str_FolderName)項目を昇順に並び替え
        Try
            If (IntVal_MinIndex + IntVal_MaxIndex) > 0 Then

                Dim F_Temp As Mdl_FileFolder.TREEVIEW_SELECT_FILE_INFO
                Dim IntL_P As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                ' Only Str_FolderName is compared, but whole F_Info elements are swapped, so every
                ' other member stays with its folder name. The key string is copied first, so
                ' swapping the pivot element does not alter it.
                Dim StrL_Key As String = FMdl_SelectFileInfo.F_Info(IntL_P).Str_FolderName.ToString
                Dim IntL_L As Integer = IntVal_MinIndex
                Dim IntL_R As Integer = IntVal_MaxIndex

                Do
                    ' A Str_FolderName that is Nothing throws on ToString, and the Catch leaves
                    ' this range as it stands.
                    Do While FMdl_SelectFileInfo.F_Info(IntL_L).Str_FolderName.ToString < StrL_Key.ToString
                        IntL_L += 1
                    Loop

                    Do While FMdl_SelectFileInfo.F_Info(IntL_R).Str_FolderName.ToString > StrL_Key.ToString
                        IntL_R -= 1
                    Loop

                    If IntL_L < IntL_R Then
                        F_Temp = FMdl_SelectFileInfo.F_Info(IntL_R)
                        FMdl_SelectFileInfo.F_Info(IntL_R) = FMdl_SelectFileInfo.F_Info(IntL_L)
                        FMdl_SelectFileInfo.F_Info(IntL_L) = F_Temp
                        IntL_L += 1
                        IntL_R -= 1
                    Else
                        Exit Do
                    End If
                Loop

                If IntVal_MinIndex < IntL_L - 1 Then
                    SortTreeViewSelectFolder_Sub(IntVal_MinIndex, IntL_L - 1)
                End If

                If IntVal_MaxIndex > IntL_R + 1 Then
                    SortTreeViewSelectFolder_Sub(IntL_R + 1, IntVal_MaxIndex)
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub



    ''' <summary>
    ''' Removes Nothing entries and keeps the rest in order; for example, {"a", Nothing, "b"}
    ''' becomes {"a", "b"}. If no entry is kept, StrL_NewData stays Nothing, so the caller gets
    ''' Nothing rather than an empty array. A Nothing argument is left as it is.
    ''' </summary>
    Public Sub DeleteArraryNothing(ByRef StrRef_Data() As String)
        Dim StrL_NewData() As String = Nothing
        ' Starts at -1 so that the first kept entry lands at index 0. Each kept entry grows the
        ' array by one with ReDim Preserve.
        Dim IntL_Counter As Integer = -1

        Try
            If StrRef_Data IsNot Nothing Then
                For IntL_Roop As Integer = 0 To StrRef_Data.Length - 1
                    If StrRef_Data(IntL_Roop) IsNot Nothing Then
                        IntL_Counter += 1
                        ReDim Preserve StrL_NewData(IntL_Counter)
                        StrL_NewData(IntL_Counter) = StrRef_Data(IntL_Roop)
                    End If
                Next
                ' Replaces the caller's reference with the new array; the original array object is
                ' not modified.
                StrRef_Data = StrL_NewData
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sorts StrRef_String1 ascending and applies every swap to StrRef_String2 as well, so the pair
    ''' at each index stays together. StrRef_String2 needs an element at every index that gets
    ''' swapped; otherwise the swap throws and the sort stops there.
    ''' </summary>
    Friend Sub SortStringDim2(ByRef StrRef_String1() As String,
                              ByRef StrRef_String2() As String,
                              ByVal Bln_ULCaseEqual As Boolean)
        '事前に文字列をすべて小文字もしくは大文字にするなど、適切な加工を行った上で使用すること。
        '大文字小文字の区別を行わずに比較するため、IFの回数が1つ減る
        Try
            Dim IntL_MinIndex As Integer = 0
            Dim IntL_MaxIndex As Integer = 0

            StrMdl_String1 = StrRef_String1
            StrMdl_String2 = StrRef_String2

            ' Only StrRef_String1's length sets the range. Nothing, empty or single-element inputs
            ' skip the helper, and both arrays come back as given.
            If StrMdl_String1 Is Nothing Then
                IntL_MaxIndex = 0
            Else
                IntL_MaxIndex = StrMdl_String1.Length - 1
            End If

            If (IntL_MinIndex < IntL_MaxIndex) Then
                SortStringDim2_Sub(IntL_MinIndex, IntL_MaxIndex, Bln_ULCaseEqual)
            End If

            StrRef_String1 = StrMdl_String1
            StrRef_String2 = StrMdl_String2
            StrMdl_String1 = Nothing
            StrMdl_String2 = Nothing

        Catch ex As Exception

        End Try

    End Sub

    Private Sub SortStringDim2_Sub(ByVal IntVal_MinIndex As Integer,
                                   ByVal IntVal_MaxIndex As Integer,
                                   ByVal Bln_ULCaseEqual As Boolean)

        Dim StrL_Temp As String = ""

        Try
            If (IntVal_MinIndex + IntVal_MaxIndex) > 0 Then

                Dim IntL_P As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                ' The key comes from StrMdl_String1 only; StrMdl_String2 never takes part in a
                ' comparison.
                Dim StrL_Key As String = StrMdl_String1(IntL_P).ToString
                Dim IntL_L As Integer = IntVal_MinIndex
                Dim IntL_R As Integer = IntVal_MaxIndex

                Do
                    ' Bln_ULCaseEqual is checked on each pass. True compares upper-cased copies,
                    ' so case is ignored; False compares the strings as stored.
                    If Bln_ULCaseEqual = True Then
                        Do While StrMdl_String1(IntL_L).ToString.ToUpper < StrL_Key.ToString.ToUpper
                            IntL_L += 1
                        Loop
                    Else
                        Do While StrMdl_String1(IntL_L).ToString < StrL_Key.ToString
                            IntL_L += 1
                        Loop
                    End If

                    If Bln_ULCaseEqual = True Then
                        Do While StrMdl_String1(IntL_R).ToString.ToUpper > StrL_Key.ToString.ToUpper
                            IntL_R -= 1
                        Loop
                    Else
                        Do While StrMdl_String1(IntL_R).ToString > StrL_Key.ToString
                            IntL_R -= 1
                        Loop
                    End If

                    If IntL_L < IntL_R Then
                        ' The key column is swapped first. Its items go through ToString, so a
                        ' Nothing in StrMdl_String1 throws here or in the scans.
                        StrL_Temp = StrMdl_String1(IntL_R).ToString
                        StrMdl_String1(IntL_R) = StrMdl_String1(IntL_L).ToString
                        StrMdl_String1(IntL_L) = StrL_Temp

                        ' String2 is swapped as stored, so a Nothing there moves with its row.
                        StrL_Temp = StrMdl_String2(IntL_R)
                        StrMdl_String2(IntL_R) = StrMdl_String2(IntL_L)
                        StrMdl_String2(IntL_L) = StrL_Temp

                        IntL_L += 1
                        IntL_R -= 1
                    Else
                        Exit Do
                    End If
                Loop

                If IntVal_MinIndex < IntL_L - 1 Then
                    SortStringDim2_Sub(IntVal_MinIndex, IntL_L - 1, Bln_ULCaseEqual)
                End If

                If IntVal_MaxIndex > IntL_R + 1 Then
                    SortStringDim2_Sub(IntL_R + 1, IntVal_MaxIndex, Bln_ULCaseEqual)
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Five-column version of SortStringDim2 without the case option. StrRef_String1 is the key,
    ''' and columns 2 to 5 follow its swaps, so each needs an element at every index that gets
    ''' swapped.
    ''' </summary>
    Friend Sub SortStringDim5(ByRef StrRef_String1() As String,
                              ByRef StrRef_String2() As String,
                              ByRef StrRef_String3() As String,
                              ByRef StrRef_String4() As String,
                              ByRef StrRef_String5() As String)
        '事前に文字列をすべて小文字もしくは大文字にするなど、適切な加工を行った上で使用すること。
        '大文字小文字の区別を行わずに比較するため、IFの回数が1つ減る
        Try
            Dim IntL_MinIndex As Integer = 0
            Dim IntL_MaxIndex As Integer = 0

            StrMdl_String1 = StrRef_String1
            StrMdl_String2 = StrRef_String2
            StrMdl_String3 = StrRef_String3
            StrMdl_String4 = StrRef_String4
            StrMdl_String5 = StrRef_String5

            ' Only column 1's length sets the range; columns 2 to 5 are not checked here.
            If StrMdl_String1 Is Nothing Then
                IntL_MaxIndex = 0
            Else
                IntL_MaxIndex = StrMdl_String1.Length - 1
            End If

            If (IntL_MinIndex < IntL_MaxIndex) Then
                SortStringDim5_Sub(IntL_MinIndex, IntL_MaxIndex)
            End If

            ' Writes all five references back, then clears the fields so the module keeps none of
            ' the caller's arrays.
            StrRef_String1 = StrMdl_String1
            StrRef_String2 = StrMdl_String2
            StrRef_String3 = StrMdl_String3
            StrRef_String4 = StrMdl_String4
            StrRef_String5 = StrMdl_String5
            StrMdl_String1 = Nothing
            StrMdl_String2 = Nothing
            StrMdl_String3 = Nothing
            StrMdl_String4 = Nothing
            StrMdl_String5 = Nothing

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' 文字列をソートする
    ''' </summary>
    Private Sub SortStringDim5_Sub(ByVal IntVal_MinIndex As Integer,
                                   ByVal IntVal_MaxIndex As Integer)

        Dim StrL_Temp As String = ""

        Try
            If (IntVal_MinIndex + IntVal_MaxIndex) > 0 Then

                Dim IntL_P As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                Dim StrL_Key As String = StrMdl_String1(IntL_P).ToString
                Dim IntL_L As Integer = IntVal_MinIndex
                Dim IntL_R As Integer = IntVal_MaxIndex

                Do
                    ' Comparisons are always on column 1 and use the string operators as they are,
                    ' so case handling follows Option Compare.
                    Do While StrMdl_String1(IntL_L).ToString < StrL_Key.ToString
                        IntL_L += 1
                    Loop

                    Do While StrMdl_String1(IntL_R).ToString > StrL_Key.ToString
                        IntL_R -= 1
                    Loop

                    If IntL_L < IntL_R Then
                        StrL_Temp = StrMdl_String1(IntL_R).ToString
                        StrMdl_String1(IntL_R) = StrMdl_String1(IntL_L).ToString
                        StrMdl_String1(IntL_L) = StrL_Temp

                        ' Columns 2 to 5 are swapped with plain assignments, so a Nothing in them
                        ' moves with its row like any other value.
                        StrL_Temp = StrMdl_String2(IntL_R)
                        StrMdl_String2(IntL_R) = StrMdl_String2(IntL_L)
                        StrMdl_String2(IntL_L) = StrL_Temp

                        StrL_Temp = StrMdl_String3(IntL_R)
                        StrMdl_String3(IntL_R) = StrMdl_String3(IntL_L)
                        StrMdl_String3(IntL_L) = StrL_Temp

                        StrL_Temp = StrMdl_String4(IntL_R)
                        StrMdl_String4(IntL_R) = StrMdl_String4(IntL_L)
                        StrMdl_String4(IntL_L) = StrL_Temp

                        StrL_Temp = StrMdl_String5(IntL_R)
                        StrMdl_String5(IntL_R) = StrMdl_String5(IntL_L)
                        StrMdl_String5(IntL_L) = StrL_Temp
                        IntL_L += 1
                        IntL_R -= 1
                    Else
                        Exit Do
                    End If
                Loop

                If IntVal_MinIndex < IntL_L - 1 Then
                    SortStringDim5_Sub(IntVal_MinIndex, IntL_L - 1)
                End If

                If IntVal_MaxIndex > IntL_R + 1 Then
                    SortStringDim5_Sub(IntL_R + 1, IntVal_MaxIndex)
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' 構造体をソートする
    ''' </summary>
    Friend Sub SortTreeViewApplicationSelectFolder(ByRef FRef_SelectFileInfo As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FOLDE_INFO)

        Try
            Dim IntL_MinIndex As Integer = 0
            Dim IntL_MaxIndex As Integer = 0

            FMdl_SelectApplicationFileInfo = FRef_SelectFileInfo

            ' Same pattern as SortTreeViewSelectFolder, applied to Application_Info. If
            ' Application_Info is Nothing, the argument is returned unchanged.
            If FMdl_SelectApplicationFileInfo.Application_Info IsNot Nothing Then
                IntL_MaxIndex = FMdl_SelectApplicationFileInfo.Application_Info.Length - 1
            End If

            If (IntL_MinIndex < IntL_MaxIndex) Then
                SortTreeViewApplicationSelectFolder_Sub(IntL_MinIndex, IntL_MaxIndex)
            End If

            FRef_SelectFileInfo = FMdl_SelectApplicationFileInfo
            FMdl_SelectApplicationFileInfo = Nothing

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' 構造体をソートする
    ''' </summary>
    Private Sub SortTreeViewApplicationSelectFolder_Sub(ByVal IntVal_MinIndex As Integer,
                                                        ByVal IntVal_MaxIndex As Integer)

        '名前(Str_FolderName)項目を昇順に並び替え
        Try
            If (IntVal_MinIndex + IntVal_MaxIndex) > 0 Then

                Dim F_Temp As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO
                Dim IntL_P As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                ' Elements are ordered by their Str_FolderName. Whole elements are swapped through
                ' the typed temporary, so all their members move together.
                Dim StrL_Key As String = FMdl_SelectApplicationFileInfo.Application_Info(IntL_P).Str_FolderName.ToString
                Dim IntL_L As Integer = IntVal_MinIndex
                Dim IntL_R As Integer = IntVal_MaxIndex

                Do
                    Do While FMdl_SelectApplicationFileInfo.Application_Info(IntL_L).Str_FolderName.ToString < StrL_Key.ToString
                        IntL_L += 1
                    Loop

                    Do While FMdl_SelectApplicationFileInfo.Application_Info(IntL_R).Str_FolderName.ToString > StrL_Key.ToString
                        IntL_R -= 1
                    Loop

                    If IntL_L < IntL_R Then
                        F_Temp = FMdl_SelectApplicationFileInfo.Application_Info(IntL_R)
                        FMdl_SelectApplicationFileInfo.Application_Info(IntL_R) = FMdl_SelectApplicationFileInfo.Application_Info(IntL_L)
                        FMdl_SelectApplicationFileInfo.Application_Info(IntL_L) = F_Temp
                        IntL_L += 1
                        IntL_R -= 1
                    Else
                        Exit Do
                    End If
                Loop

                If IntVal_MinIndex < IntL_L - 1 Then
                    SortTreeViewApplicationSelectFolder_Sub(IntVal_MinIndex, IntL_L - 1)
                End If

                If IntVal_MaxIndex > IntL_R + 1 Then
                    SortTreeViewApplicationSelectFolder_Sub(IntL_R + 1, IntVal_MaxIndex)
                End If

            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' 構造体(ListView)をソートする
    ''' </summary>
    Friend Sub SortTreeViewApplicationSelectFile(ByRef FLVRef_SelectFileInfo As Mdl_FileFolder.LISTVIEW_SELECT_APPLICATION_FILE_INFO)

        Try
            Dim IntL_MinIndex As Integer = 0
            Dim IntL_MaxIndex As Integer = 0

            FLVMdl_SelectApplicationFileInfo = FLVRef_SelectFileInfo

            ' The range comes from Str_FileName alone. Int_ChangeApplication and
            ' Int_DefaultApplication are indexed the same way and must have an entry at every
            ' swapped index.
            If FLVMdl_SelectApplicationFileInfo.Str_FileName IsNot Nothing Then
                IntL_MaxIndex = FLVMdl_SelectApplicationFileInfo.Str_FileName.Length - 1
            End If

            If (IntL_MinIndex < IntL_MaxIndex) Then
                SortTreeViewApplicationSelectFile_Sub(IntL_MinIndex, IntL_MaxIndex)
            End If

            FLVRef_SelectFileInfo = FLVMdl_SelectApplicationFileInfo
            FLVMdl_SelectApplicationFileInfo = Nothing

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' 構造体(ListView)をソートする
    ''' </summary>
    Private Sub SortTreeViewApplicationSelectFile_Sub(ByVal IntVal_MinIndex As Integer,
                                                      ByVal IntVal_MaxIndex As Integer)

        Try
            If (IntVal_MinIndex + IntVal_MaxIndex) > 0 Then

                Dim IntL_P As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                ' The key is the middle Str_FileName. The two application arrays play no part in
                ' the comparison and only follow the swaps.
                Dim StrL_Key As String = FLVMdl_SelectApplicationFileInfo.Str_FileName(IntL_P).ToString
                Dim IntL_L As Integer = IntVal_MinIndex
                Dim IntL_R As Integer = IntVal_MaxIndex

                Do
                    Do While FLVMdl_SelectApplicationFileInfo.Str_FileName(IntL_L).ToString < StrL_Key.ToString
                        IntL_L += 1
                    Loop

                    Do While FLVMdl_SelectApplicationFileInfo.Str_FileName(IntL_R).ToString > StrL_Key.ToString
                        IntL_R -= 1
                    Loop

                    If IntL_L < IntL_R Then

                        ' Swaps one row across the three parallel arrays. The right row is saved
                        ' into locals, the left row is copied right, and the saved values are
                        ' written left, converted back to Mdl_FileFolder.CHANGE_APPLICATION_KIND.
                        Dim StrL_FileName As String = FLVMdl_SelectApplicationFileInfo.Str_FileName(IntL_R)
                        Dim IntL_ChangeApplication As Integer = FLVMdl_SelectApplicationFileInfo.Int_ChangeApplication(IntL_R)
                        Dim IntL_DefaultApplication As Integer = FLVMdl_SelectApplicationFileInfo.Int_DefaultApplication(IntL_R)

                        FLVMdl_SelectApplicationFileInfo.Str_FileName(IntL_R) = FLVMdl_SelectApplicationFileInfo.Str_FileName(IntL_L)
                        FLVMdl_SelectApplicationFileInfo.Int_ChangeApplication(IntL_R) = FLVMdl_SelectApplicationFileInfo.Int_ChangeApplication(IntL_L)
                        FLVMdl_SelectApplicationFileInfo.Int_DefaultApplication(IntL_R) = FLVMdl_SelectApplicationFileInfo.Int_DefaultApplication(IntL_L)

                        FLVMdl_SelectApplicationFileInfo.Str_FileName(IntL_L) = StrL_FileName
                        FLVMdl_SelectApplicationFileInfo.Int_ChangeApplication(IntL_L) = CType(IntL_ChangeApplication, Mdl_FileFolder.CHANGE_APPLICATION_KIND)
                        FLVMdl_SelectApplicationFileInfo.Int_DefaultApplication(IntL_L) = CType(IntL_DefaultApplication, Mdl_FileFolder.CHANGE_APPLICATION_KIND)

                        IntL_L += 1
                        IntL_R -= 1

                    Else
                        Exit Do
                    End If
                Loop

                If IntVal_MinIndex < IntL_L - 1 Then
                    SortTreeViewApplicationSelectFile_Sub(IntVal_MinIndex, IntL_L - 1)
                End If

                If IntVal_MaxIndex > IntL_R + 1 Then
                    SortTreeViewApplicationSelectFile_Sub(IntL_R + 1, IntVal_MaxIndex)
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Sorts an ArrayList of IO.FileInfo objects by the chosen style and StringComparison. Both
    ''' Clone calls copy only the list, so the lists share the same FileInfo objects. The caller's
    ''' variable receives a new list at the end, and the list object originally passed in keeps its
    ''' order.
    ''' </summary>
    Friend Sub SortFileList(ByRef Cls_FileInfo As ArrayList,
                            ByVal IntVal_SortStyle As NSD_FILE_SEARCH_SORT_STYLE,
                            ByVal IntVal_ComparisonType As StringComparison)
        Try
            Dim IntL_MinIndex As Integer = 0
            Dim IntL_MaxIndex As Integer = 0

            ' A Nothing list makes Clone throw. The Catch then returns with Cls_FileInfo still
            ' Nothing.
            ClsMdl_FileInfo = CType(Cls_FileInfo.Clone, ArrayList)

            If ClsMdl_FileInfo Is Nothing Then
                IntL_MaxIndex = 0
            Else
                IntL_MaxIndex = ClsMdl_FileInfo.Count - 1
            End If

            ' Style and comparison are stored in module fields because the recursive helper takes
            ' only index bounds. With fewer than two entries, the fields are not updated and no
            ' sort runs.
            If (IntL_MinIndex < IntL_MaxIndex) Then
                IntMdl_SortStyle = IntVal_SortStyle
                IntMdl_ComparisonType = IntVal_ComparisonType
                SortFileList_Sub(IntL_MinIndex, IntL_MaxIndex)
            End If

            ' The caller gets a fresh clone of the sorted list, so clearing and dropping the
            ' working copy next does not empty the returned list.
            Cls_FileInfo = CType(ClsMdl_FileInfo.Clone, ArrayList)
            ClsMdl_FileInfo.Clear()
            ClsMdl_FileInfo = Nothing

        Catch ex As Exception
        End Try
    End Sub


    Private Sub SortFileList_Sub(ByVal IntVal_MinIndex As Integer,
                                 ByVal IntVal_MaxIndex As Integer)

        Try
            ' Same quicksort as SortString_Sub, except that each scan asks a Select Case for a
            ' sign instead of using < and >.
            If (IntVal_MinIndex + IntVal_MaxIndex) > 0 Then

                Dim IntL_P As Integer = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                ' Items are held as Object. The key is cast to IO.FileInfo, while the scans read
                ' Name, FullName and Length from the items through late binding.
                Dim F_KeyFileInfo As IO.FileInfo = CType(ClsMdl_FileInfo(IntL_P), IO.FileInfo)
                Dim IntL_L As Integer = IntVal_MinIndex
                Dim IntL_R As Integer = IntVal_MaxIndex


                Do
                    ' Declared inside the outer Do, so each partition pass starts with 0.
                    Dim IntL_Sort As Integer = 0
                    Dim F_Wk As IO.FileInfo

                    Do
                        Try
                            '-1の場合シフト
                            Select Case IntMdl_SortStyle
                                Case NSD_FILE_SEARCH_SORT_STYLE.FileName
                                    ' Math.Sign folds String.Compare's result to -1, 0 or 1 so it
                                    ' can be matched against -1 below. The caller's
                                    ' StringComparison, such as Ordinal or OrdinalIgnoreCase,
                                    ' decides how case is treated.
                                    IntL_Sort = Math.Sign(String.Compare(ClsMdl_FileInfo(IntL_L).Name, F_KeyFileInfo.Name, IntMdl_ComparisonType))

                                Case NSD_FILE_SEARCH_SORT_STYLE.FullPathName
                                    IntL_Sort = Math.Sign(String.Compare(ClsMdl_FileInfo(IntL_L).FullName, F_KeyFileInfo.FullName, IntMdl_ComparisonType))

                                Case NSD_FILE_SEARCH_SORT_STYLE.FileName_FileSize
                                    IntL_Sort = Math.Sign(String.Compare(ClsMdl_FileInfo(IntL_L).Name, F_KeyFileInfo.Name, IntMdl_ComparisonType))

                                    ' The length is consulted only when the names are equal.
                                    ' A smaller length gives -1 and the scan moves on; otherwise
                                    ' it gives 1 and the left scan stops.
                                    If IntL_Sort = 0 Then
                                        ' Example: the key is a.txt with 10 bytes. An item a.txt
                                        ' of 5 bytes gives -1 and L moves on; an item a.txt of 10
                                        ' or 20 bytes gives 1 and L stops there.
                                        If ClsMdl_FileInfo(IntL_L).Length < F_KeyFileInfo.Length Then
                                            IntL_Sort = -1
                                        Else
                                            IntL_Sort = 1
                                        End If
                                    End If

                                Case NSD_FILE_SEARCH_SORT_STYLE.FullPathName_FileSize
                                    IntL_Sort = Math.Sign(String.Compare(ClsMdl_FileInfo(IntL_L).FullName, F_KeyFileInfo.FullName, IntMdl_ComparisonType))

                                    If IntL_Sort = 0 Then
                                        If ClsMdl_FileInfo(IntL_L).Length < F_KeyFileInfo.Length Then
                                            IntL_Sort = -1
                                        Else
                                            IntL_Sort = 1
                                        End If
                                    End If

                                Case NSD_FILE_SEARCH_SORT_STYLE.FileSize
                                    ' Names are ignored here. Only a strictly smaller Length moves
                                    ' L, so an item as long as the key stops the scan.
                                    If ClsMdl_FileInfo(IntL_L).Length < F_KeyFileInfo.Length Then
                                        IntL_Sort = -1
                                    Else
                                        IntL_Sort = 1
                                    End If

                            End Select

                            ' Only -1 moves L. A result of 0 or 1 stops the scan and leaves L on
                            ' an item that belongs at or after the key.
                            If IntL_Sort = -1 Then
                                IntL_L += 1
                            Else
                                Exit Do
                            End If

                        Catch ex As Exception
                            ' An exception while reading an item ends only this scan, not the
                            ' whole range; FileInfo.Length, for example, throws when the file no
                            ' longer exists.
                            Exit Do
                        End Try

                    Loop

                    ' Mirrors the left scan: R moves left only while the item orders after the key
                    ' (1).
                    Do
                        Dim IntL_SortR As Integer = 0
                        Try
                            '1の場合シフト
                            Select Case IntMdl_SortStyle
                                Case NSD_FILE_SEARCH_SORT_STYLE.FileName
                                    IntL_SortR = Math.Sign(String.Compare(ClsMdl_FileInfo(IntL_R).Name, F_KeyFileInfo.Name, IntMdl_ComparisonType))

                                Case NSD_FILE_SEARCH_SORT_STYLE.FullPathName
                                    IntL_SortR = Math.Sign(String.Compare(ClsMdl_FileInfo(IntL_R).FullName, F_KeyFileInfo.FullName, IntMdl_ComparisonType))

                                Case NSD_FILE_SEARCH_SORT_STYLE.FileName_FileSize
                                    IntL_SortR = Math.Sign(String.Compare(ClsMdl_FileInfo(IntL_R).Name, F_KeyFileInfo.Name, IntMdl_ComparisonType))

                                    ' Mirror of the left scan. When the names are equal, the right
                                    ' index moves down only when the length is larger.
                                    ' Otherwise the scan stops.
                                    If IntL_SortR = 0 Then
                                        ' Example: the key is a.txt with 10 bytes. A right-side
                                        ' a.txt of 20 bytes gives 1 and R moves down; one of 10 or
                                        ' 5 bytes gives -1 and R stops.
                                        If ClsMdl_FileInfo(IntL_R).Length > F_KeyFileInfo.Length Then
                                            IntL_SortR = 1
                                        Else
                                            IntL_SortR = -1
                                        End If
                                    End If

                                Case NSD_FILE_SEARCH_SORT_STYLE.FullPathName_FileSize
                                    IntL_SortR = Math.Sign(String.Compare(ClsMdl_FileInfo(IntL_R).FullName, F_KeyFileInfo.FullName, IntMdl_ComparisonType))

                                    If IntL_SortR = 0 Then
                                        If ClsMdl_FileInfo(IntL_R).Length > F_KeyFileInfo.Length Then
                                            IntL_SortR = 1
                                        Else
                                            IntL_SortR = -1
                                        End If
                                    End If

                                Case NSD_FILE_SEARCH_SORT_STYLE.FileSize
                                    ' Only a strictly larger Length moves R, so equal sizes stop
                                    ' both scans and get swapped.
                                    If ClsMdl_FileInfo(IntL_R).Length > F_KeyFileInfo.Length Then
                                        IntL_SortR = 1
                                    Else
                                        IntL_SortR = -1
                                    End If

                            End Select

                            ' Any result other than 1 stops the scan, including 0 from the
                            ' name-only styles when the names match.
                            If IntL_SortR = 1 Then
                                IntL_R -= 1
                            Else
                                Exit Do
                            End If

                        Catch ex As Exception
                            Exit Do
                        End Try
                    Loop

                    ' Swaps the two list entries, then both indices step inward as in
                    ' SortString_Sub.
                    If IntL_L < IntL_R Then
                        F_Wk = CType(ClsMdl_FileInfo(IntL_R), IO.FileInfo)
                        ClsMdl_FileInfo(IntL_R) = ClsMdl_FileInfo(IntL_L)
                        ClsMdl_FileInfo(IntL_L) = F_Wk
                        IntL_L += 1
                        IntL_R -= 1
                    Else
                        Exit Do
                    End If
                Loop

                ' Recurses on each side that still has at least two items; the style and
                ' comparison fields stay the same throughout.
                If IntVal_MinIndex < IntL_L - 1 Then
                    SortFileList_Sub(IntVal_MinIndex, IntL_L - 1)
                End If

                If IntVal_MaxIndex > IntL_R + 1 Then
                    SortFileList_Sub(IntL_R + 1, IntVal_MaxIndex)
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

End Module
