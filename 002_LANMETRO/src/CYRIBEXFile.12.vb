' Sorts file and folder search results, carries search event data, and deletes a folder tree
' through a file-listing object that reports back through callbacks. A folder comparer picks its
' order from sort-type arrays built by SetSortType, and CYRIBEXFileListSort sorts a copy of an
' ArrayList of FileInfo objects with a recursive quicksort and hands the sorted copy back. The two
' EventArgs classes carry lists, paths or counts to handlers, along with a SearchStop flag that
' handlers can set. CYRIBEXDeleteFolder tracks run state, end style and attached handlers across
' its two DeleteFolder overloads, and the synchronous overload blocks until the end event has been
' raised.
Imports System.IO
Imports System.Threading

Partial Public Class CYRIBEXFile
    Implements IDisposable

    Partial Public Class CYRIBEX_FOLDER_SEARCH_DATA_INFO
        Implements System.Collections.IComparer

        ''' <summary>
        ''' SetSortType turns each entry into a pair of values: ASC gives X -1 and Y 1, DESC gives X
        ''' 1 and Y -1.
        ''' </summary>
        Public Enum CYRIBEX_FOLDER_SEARCH_SORT_TYPE As Integer
            ASC
            DESC
        End Enum
        ''' <summary>
        ''' Compare branches on this value to decide whether FullName or Name is compared.
        ''' </summary>
        Public Enum CYRIBEX_FOLDER_SEARCH_SORT_STYLE As Integer
            FullName
            FolderName
        End Enum

        'CYRIBEX_FOLDER_SEARCH_DATA_INFO オブジェクトを比較する場合の参照用
        Public Function SetSortType(IntVal_SortType() As CYRIBEX_FOLDER_SEARCH_SORT_TYPE) As Boolean
            ' Returns False when the array is Nothing or an exception is raised, and True once
            ' every entry has been copied and mapped.
            Dim BlnPrv_Ret As Boolean = False

            Try
                If IntVal_SortType IsNot Nothing Then
                    ' All three arrays are resized to the input length so that the same index
                    ' lines up the sort type with its X and Y values; a zero-length input gives
                    ' empty arrays.
                    ReDim IntPrv_SortType(0 To IntVal_SortType.Length - 1)
                    ReDim Int_X_Small(0 To IntVal_SortType.Length - 1)
                    ReDim Int_Y_Small(0 To IntVal_SortType.Length - 1)

                    For i As Integer = 0 To IntPrv_SortType.Length - 1
                        IntPrv_SortType(i) = IntVal_SortType(i)
                        ' For example, the input {DESC, ASC} gives X = {1, -1} and Y = {-1, 1};
                        ' any value other than ASC or DESC leaves 0 in both arrays at that index.
                        Select Case IntPrv_SortType(i)
                            Case CYRIBEX_FOLDER_SEARCH_SORT_TYPE.ASC
                                Int_X_Small(i) = -1
                                Int_Y_Small(i) = 1
                            Case CYRIBEX_FOLDER_SEARCH_SORT_TYPE.DESC
                                Int_X_Small(i) = 1
                                Int_Y_Small(i) = -1
                        End Select
                    Next

                    BlnPrv_Ret = True
                End If
            Catch ex As Exception
                '戻り値エラー
            End Try

            Return BlnPrv_Ret
        End Function
        ''' <summary>
        ''' Always returns True unless the assignment throws, and it hands back whatever array
        ''' SetSortType last built, which may be Nothing.
        ''' </summary>
        Public Function GetSortType(ByRef IntRef_SortType() As CYRIBEX_FOLDER_SEARCH_SORT_TYPE) As Boolean
            Dim BlnPrv_Ret As Boolean = False

            Try
                ' Arrays are reference types, so the caller receives the same array object that
                ' Compare reads, not a copy.
                IntRef_SortType = IntPrv_SortType
                BlnPrv_Ret = True
            Catch ex As Exception
                '戻り値エラー
            End Try

            Return BlnPrv_Ret
        End Function
        ''' <summary>
        ''' Places Nothing items by the first sort-type entry only and orders other items by a
        ''' late-bound FullName or Name string comparison that uses the stored comparison type.
        ''' </summary>
        Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim Int_Info_Result As Integer = 0

            ' If x is Nothing the result is X(0), even when y is also Nothing; for ASC that is -1,
            ' so a Nothing item sorts before the others.
            If x Is Nothing Then
                Return CInt(Int_X_Small(0))
            ElseIf y Is Nothing Then
                Return CInt(Int_Y_Small(0))
            Else
                ' The string result is returned as String.Compare produces it, so its magnitude
                ' may be other than 1; a style outside the two cases falls through and returns 0.
                Select Case Int_SortStyle
                    Case CYRIBEX_FOLDER_SEARCH_SORT_STYLE.FullName
                        Int_Info_Result = String.Compare(CStr(x.FullName), CStr(y.FullName), Int_ComparisonType)
                        If Int_Info_Result <> 0 Then
                            Return Int_Info_Result
                        End If
                    Case CYRIBEX_FOLDER_SEARCH_SORT_STYLE.FolderName
                        Int_Info_Result = String.Compare(CStr(x.Name), CStr(y.Name), Int_ComparisonType)
                        If Int_Info_Result <> 0 Then
                            Return Int_Info_Result
                        End If
                End Select

                ' Reached when the compared names are equal or no case matched, so the two items
                ' count as equal.
                Return 0
            End If
        End Function

    End Class

    'CYRIBEX File & Folder 検索処理結果オブジェクト
    Public Class CYRIBEXFileListSort
        Implements IDisposable

        ''' <summary>
        ''' Working copy that is sorted in place; it exists only during a SortFileList call and is
        ''' cleared and released at the end of that call.
        ''' </summary>
        Private Cls_FileInfo As System.Collections.ArrayList = Nothing

        ''' <summary>
        ''' The FileSize variants break ties on equal names by FileInfo.Length, and FileSize alone
        ''' compares only the length.
        ''' </summary>
        Public Enum CYRIBEX_FILE_SEARCH_SORT_STYLE As Integer
            FullPathName
            FileName
            FileName_FileSize
            FullPathName_FileSize
            FileSize
        End Enum
        ''' <summary>
        ''' Defaults used until a sort with at least two items replaces them; SortFileList_Sub reads
        ''' these fields instead of taking parameters.
        ''' </summary>
        Private IntCls_SortStyle As CYRIBEX_FILE_SEARCH_SORT_STYLE = CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName_FileSize
        Private IntCls_ComparisonType As StringComparison = StringComparison.Ordinal

        ''' <summary>
        ''' Clears and drops the working list if a sort left it behind; errors are swallowed.
        ''' </summary>
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                If Cls_FileInfo IsNot Nothing Then
                    Cls_FileInfo.Clear()
                    Cls_FileInfo = Nothing
                End If
            Catch ex As Exception
                '破棄エラー
            End Try
        End Sub

        ''' <summary>
        ''' The caller's list object is never sorted itself: a clone is sorted, and a second clone
        ''' replaces the caller's variable through ByRef, so the caller ends up holding a new
        ''' ArrayList.
        ''' </summary>
        Friend Sub SortFileList(ByRef ClsRef_FileInfo As ArrayList, ByVal IntVal_SortStyle As CYRIBEX_FILE_SEARCH_SORT_STYLE, ByVal IntVal_ComparisonType As StringComparison)
            Dim ValPrv_MinIndex As Integer = 0
            Dim ValPrv_MaxIndex As Integer = 0

            Try
                ' A Nothing argument throws here, the exception is swallowed, and the caller's
                ' variable is left unchanged.
                Cls_FileInfo = CType(ClsRef_FileInfo.Clone(), ArrayList)
                '要素数を取得
                If Cls_FileInfo Is Nothing Then
                    ValPrv_MaxIndex = 0
                Else
                    ValPrv_MaxIndex = Cls_FileInfo.Count - 1
                End If
                'ソート実行
                If 0 < ValPrv_MaxIndex Then
                    ' Style and comparison type are stored only when there are at least two items,
                    ' because a list of zero or one items is returned unsorted.
                    IntCls_SortStyle = IntVal_SortStyle
                    IntCls_ComparisonType = IntVal_ComparisonType
                    SortFileList_Sub(ValPrv_MinIndex, ValPrv_MaxIndex)
                End If

                ' The result is cloned before the working list is cleared, so clearing it does not
                ' empty what the caller receives.
                ClsRef_FileInfo = CType(Cls_FileInfo.Clone(), ArrayList)
                Cls_FileInfo.Clear()
                Cls_FileInfo = Nothing
            Catch ex As Exception
                'ソートエラー
            End Try
        End Sub
        'クイックソート再帰呼出処理
        Private Sub SortFileList_Sub(ByVal IntVal_MinIndex As Integer, ByVal IntVal_MaxIndex As Integer)
            ' Hoare-style partition around the middle element of the range, followed by recursion
            ' on each side that still holds at least two items.
            Dim Int_CenterIndex As Integer
            Dim Int_LeftSearchIndex As Integer
            Dim Int_RightSearchIndex As Integer
            Dim Cls_CenterFileInfo As System.IO.FileInfo
            Dim Cls_ChangeFileInfo As System.IO.FileInfo

            Try
                ' Skips the range only when both bounds are 0; the range (0, 1) has sum 1 and is
                ' still partitioned.
                If 0 < IntVal_MinIndex + IntVal_MaxIndex Then
                    ' Integer division picks the middle index, for example (0 + 4) \ 2 = 2 and (3
                    ' + 4) \ 2 = 3.
                    Int_CenterIndex = (IntVal_MinIndex + IntVal_MaxIndex) \ 2
                    ' The pivot is held as an object reference, so when later swaps move it within
                    ' the list the value that is compared against stays the same.
                    Cls_CenterFileInfo = CType(Cls_FileInfo(Int_CenterIndex), System.IO.FileInfo)
                    Int_LeftSearchIndex = IntVal_MinIndex
                    Int_RightSearchIndex = IntVal_MaxIndex
                    ' Each pass scans from the left for an item not smaller than the pivot and
                    ' from the right for one not larger, then swaps the two; the pass ends when
                    ' the indexes meet or cross.
                    Do
                        Do
                            Dim ComparexResultLeft As Integer = 0

                            Try
                                '左インデックスを、中央の値以上になるまでインクリメント
                                Select Case IntCls_SortStyle
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName
                                        ComparexResultLeft = Math.Sign(String.Compare(CStr(Cls_FileInfo(Int_LeftSearchIndex).Name), Cls_CenterFileInfo.Name, IntCls_ComparisonType))
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
                                        ComparexResultLeft = Math.Sign(String.Compare(CStr(Cls_FileInfo(Int_LeftSearchIndex).FullName), Cls_CenterFileInfo.FullName, IntCls_ComparisonType))
                                    ' FileName_FileSize and FullPathName_FileSize: an equal name
                                    ' counts as smaller only if the size is also smaller; otherwise
                                    ' the result becomes +1. Other cases keep the sign of the
                                    ' string result.
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName_FileSize
                                        ComparexResultLeft = Math.Sign(String.Compare(CStr(Cls_FileInfo(Int_LeftSearchIndex).Name), Cls_CenterFileInfo.Name, IntCls_ComparisonType))
                                        If ComparexResultLeft = 0 Then
                                            If (Cls_FileInfo(Int_LeftSearchIndex).Length < Cls_CenterFileInfo.Length) Then
                                                ComparexResultLeft = -1
                                            Else
                                                ComparexResultLeft = +1
                                            End If
                                        End If
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName_FileSize
                                        ComparexResultLeft = Math.Sign(String.Compare(CStr(Cls_FileInfo(Int_LeftSearchIndex).FullName), Cls_CenterFileInfo.FullName, IntCls_ComparisonType))
                                        If ComparexResultLeft = 0 Then
                                            If (Cls_FileInfo(Int_LeftSearchIndex).Length < Cls_CenterFileInfo.Length) Then
                                                ComparexResultLeft = -1
                                            Else
                                                ComparexResultLeft = +1
                                            End If
                                        End If
                                    ' For FileSize an item of equal length gives +1, so the left
                                    ' scan stops on it and does not pass over it.
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileSize
                                        If (Cls_FileInfo(Int_LeftSearchIndex).Length < Cls_CenterFileInfo.Length) Then
                                            ComparexResultLeft = -1
                                        Else
                                            ComparexResultLeft = +1
                                        End If
                                End Select

                                ' Only -1 advances the index, and any other result ends the scan;
                                ' an exception, such as an index past the end or an item without
                                ' Name or Length, also ends it through the Catch.
                                If ComparexResultLeft = -1 Then
                                    Int_LeftSearchIndex += 1
                                Else
                                    Exit Do
                                End If
                            Catch ex As Exception
                                'なぜかエラー
                                Exit Do
                            End Try
                        Loop

                        Do
                            Dim ComparexResultRight As Integer = 0

                            Try
                                '右インデックスを、中央の値以下になるまでデクリメント
                                Select Case IntCls_SortStyle
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName
                                        ComparexResultRight = Math.Sign(String.Compare(CStr(Cls_FileInfo(Int_RightSearchIndex).Name), Cls_CenterFileInfo.Name, IntCls_ComparisonType))
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
                                        ComparexResultRight = Math.Sign(String.Compare(CStr(Cls_FileInfo(Int_RightSearchIndex).FullName), Cls_CenterFileInfo.FullName, IntCls_ComparisonType))
                                    ' Mirrors the left-side tie rule: with equal names only a
                                    ' larger length counts as greater and moves the right index
                                    ' down, while an equal or smaller length stops the scan.
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName_FileSize
                                        ComparexResultRight = Math.Sign(String.Compare(CStr(Cls_FileInfo(Int_RightSearchIndex).Name), Cls_CenterFileInfo.Name, IntCls_ComparisonType))
                                        If ComparexResultRight = 0 Then
                                            If (Cls_FileInfo(Int_RightSearchIndex).Length > Cls_CenterFileInfo.Length) Then
                                                ComparexResultRight = +1
                                            Else
                                                ComparexResultRight = -1
                                            End If
                                        End If
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName_FileSize
                                        ComparexResultRight = Math.Sign(String.Compare(CStr(Cls_FileInfo(Int_RightSearchIndex).FullName), Cls_CenterFileInfo.FullName, IntCls_ComparisonType))
                                        If ComparexResultRight = 0 Then
                                            If (Cls_FileInfo(Int_RightSearchIndex).Length > Cls_CenterFileInfo.Length) Then
                                                ComparexResultRight = +1
                                            Else
                                                ComparexResultRight = -1
                                            End If
                                        End If
                                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileSize
                                        ' An item of equal length gives -1, so the right scan also
                                        ' stops on items equal to the pivot.
                                        If (Cls_FileInfo(Int_RightSearchIndex).Length > Cls_CenterFileInfo.Length) Then
                                            ComparexResultRight = +1
                                        Else
                                            ComparexResultRight = -1
                                        End If
                                End Select

                                ' Only +1 moves the index down; -1 and 0 stop the scan.
                                If ComparexResultRight = 1 Then
                                    Int_RightSearchIndex -= 1
                                Else
                                    Exit Do
                                End If
                            Catch ex As Exception
                                'なぜかエラー
                                Exit Do
                            End Try
                        Loop

                        ' Meeting or crossing indexes mean the range is split, so no further swap
                        ' is made.
                        If Int_LeftSearchIndex >= Int_RightSearchIndex Then
                            Exit Do
                        End If

                        '今見ている値を入れ替える
                        Cls_ChangeFileInfo = CType(Cls_FileInfo(Int_RightSearchIndex), System.IO.FileInfo)
                        ' The items at the two scan positions are swapped through the temporary
                        ' variable, after which each sits on the side that matches its comparison
                        ' with the pivot.
                        Cls_FileInfo(Int_RightSearchIndex) = Cls_FileInfo(Int_LeftSearchIndex)
                        Cls_FileInfo(Int_LeftSearchIndex) = Cls_ChangeFileInfo

                        'インデックスをずらす
                        Int_LeftSearchIndex += 1
                        ' Both indexes step past the swapped pair so the next scans start on
                        ' unexamined items. For sizes {5,1,3,9,2} the pivot is 3: 5 and 2 are
                        ' swapped, the scans then meet at index 2, and the list is {2,1,3,9,5}.
                        Int_RightSearchIndex -= 1
                    Loop

                    '左側を再帰処理
                    If IntVal_MinIndex < Int_LeftSearchIndex - 1 Then
                        ' In that example the left index is 2, so the range (0, 1) is sorted next;
                        ' a side is only sorted again when it holds at least two items.
                        SortFileList_Sub(IntVal_MinIndex, Int_LeftSearchIndex - 1)
                    End If

                    '右側を再帰処理
                    If IntVal_MaxIndex > Int_RightSearchIndex + 1 Then
                        ' In the same example the right index is 2, so the range (3, 4) is sorted
                        ' next.
                        SortFileList_Sub(Int_RightSearchIndex + 1, IntVal_MaxIndex)
                    End If
                End If
            Catch ex As Exception
                'なぜかエラー
            End Try
        End Sub

    End Class

    'CYRIBEX File & Folder リスト取得イベント情報
    Public Class CYRIBEXFileFolderListEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Starts False; SearchStop is one of only two settable properties, so a handler can change
        ''' it on the object it receives.
        ''' </summary>
        Private Bln_Stop As Boolean = False
        ''' <summary>
        ''' Only the ArrayList constructor sets this; after the SortedList constructors it stays
        ''' Nothing.
        ''' </summary>
        Private Cls_FileFolderList As System.Collections.ArrayList = Nothing
        ''' <summary>
        ''' Only the SortedList constructors set this, so at most one of List and SList returns a
        ''' list.
        ''' </summary>
        Private Cls_SFileFolderList As System.Collections.SortedList = Nothing
        Private Cls_AddPathName As String = Nothing
        Private Obj_Object As Object = Nothing

        ''' <summary>
        ''' Stores the given list reference and path as they are, without copying; SList and
        ''' SenderObject stay Nothing.
        ''' </summary>
        Public Sub New(ByVal Val_ArrayList As System.Collections.ArrayList, ByVal StrVal_AddPathName As String)
            Try
                Cls_FileFolderList = Val_ArrayList
                Cls_AddPathName = StrVal_AddPathName
            Catch ex As Exception
                'インスタンスエラー
            End Try
        End Sub
        ''' <summary>
        ''' Stores a SortedList and the path; List stays Nothing.
        ''' </summary>
        Public Sub New(ByVal Val_ArrayList As System.Collections.SortedList, ByVal StrVal_AddPathName As String)
            Try
                Cls_SFileFolderList = Val_ArrayList
                Cls_AddPathName = StrVal_AddPathName
            Catch ex As Exception
                'インスタンスエラー
            End Try
        End Sub
        ''' <summary>
        ''' Like the previous constructor but also stores an object for SenderObject; the ByRef
        ''' parameter is only read, so the caller's variable is not changed.
        ''' </summary>
        Public Sub New(ByVal Val_ArrayList As System.Collections.SortedList, ByVal StrVal_AddPathName As String, ByRef ObjRef_Object As Object)
            Try
                Cls_SFileFolderList = Val_ArrayList
                Cls_AddPathName = StrVal_AddPathName
                Obj_Object = ObjRef_Object
            Catch ex As Exception
                'インスタンスエラー
            End Try
        End Sub

        'ファイル・フォルダーリスト取得
        Public ReadOnly Property List() As System.Collections.ArrayList
            Get
                ' Returns the same ArrayList that was passed in, so changes made by a handler are
                ' visible to whoever kept that list.
                Return (Cls_FileFolderList)
            End Get
        End Property
        'ファイル・フォルダーリスト取得
        Public ReadOnly Property SList() As System.Collections.SortedList
            Get
                Return (Cls_SFileFolderList)
            End Get
        End Property
        '追加フォルダーのパス取得
        Public ReadOnly Property AddPath() As String
            Get
                ' Returns the path string that was passed to the constructor, including Nothing.
                Return (Cls_AddPathName)
            End Get
        End Property
        'ファイル・フォルダー検索中止フラグ
        Public Property SearchStop() As Boolean
            Get
                ' The stop request a handler set on this instance, or False if none was set.
                Return (Bln_Stop)
            End Get
            Set(ByVal Value As Boolean)
                Bln_Stop = Value
            End Set
        End Property
        '送信元オブジェクトプロパティ
        Public Property SenderObject() As Object
            Get
                ' Nothing unless the three-argument constructor or the setter supplied an object.
                Return (Obj_Object)
            End Get
            Set(ByVal Value As Object)
                Obj_Object = Value
            End Set
        End Property

    End Class
    'CYRIBEX_File & Folder 検索 進行状況イベント情報
    Public Class CYRIBEXFileFolderCountEventArgs
        Inherits EventArgs

        ''' <summary>
        ''' Stop flag set by handlers, starting False like the one in the list event arguments.
        ''' </summary>
        Private Bln_Stop As Boolean = False
        Private Int_FileCount As Integer
        Private Int_FolderCount As Integer

        ''' <summary>
        ''' The counts are fixed at construction and exposed read-only, so handlers can change only
        ''' SearchStop.
        ''' </summary>
        Public Sub New(ByVal IntVal_FileCount As Integer, ByVal IntVal_FolderCount As Integer)
            Try
                Int_FileCount = IntVal_FileCount
                Int_FolderCount = IntVal_FolderCount
            Catch ex As Exception
                'インスタンスエラー
            End Try
        End Sub

        'ファイル数取得プロパティ
        Public ReadOnly Property FileCount() As Integer
            Get
                Return (Int_FileCount)
            End Get
        End Property
        'フォルダー数取得プロパティ
        Public ReadOnly Property FolderCount() As Integer
            Get
                Return (Int_FolderCount)
            End Get
        End Property
        'ファイル・フォルダー検索中止フラグ
        Public Property SearchStop() As Boolean
            Get
                Return (Bln_Stop)
            End Get
            Set(ByVal Value As Boolean)
                Bln_Stop = Value
            End Set
        End Property

    End Class

    'CYRIBEX_DeleteFolder Class
    Partial Public Class CYRIBEXDeleteFolder
        Implements IDisposable

        '実行判定をNSDFileクラスと統合
        Private Cls_File As CYRIBEXFile = New CYRIBEXFile()
        ''' <summary>
        ''' Listing object that drives the deletion through callbacks; each DeleteFolder call
        ''' disposes the previous one and creates a new one.
        ''' </summary>
        Private Cls_FileAndFolder_GetList As CYRIBEXFile = Nothing
        ''' <summary>
        ''' Set to Running at the start of each main DeleteFolder call and back to NotRunning only
        ''' on its failure path.
        ''' </summary>
        Private IntCls_DeleteFolderRun As CYRIBEXFile.CYRIBEX_File_Run_Style = CYRIBEX_File_Run_Style.NotRunning
        Private BlnCls_StopDeleteFolder As Boolean = False
        ''' <summary>
        ''' Set by Event_DeleteFolderEnd_S and polled by the synchronous DeleteFolder to know when
        ''' the end event has been raised.
        ''' </summary>
        Private BlnCls_DeleteFolderEnd_Events As Boolean = False
        ''' <summary>
        ''' Reset to NoErr on each run, then set to NotDeleteFolder or ErrStop, and passed to the
        ''' end event arguments.
        ''' </summary>
        Private IntCls_EndStyle As CYRIBEXDeleteFolder_EndStyle = CYRIBEXDeleteFolder_EndStyle.NoErr
        'ルートフォルダーの削除
        Private BlnCls_RootDelete As Boolean = True
        Private StrCls_RootFolder As String = Nothing
        Private IntCls_Instance_Event_DeleteFolderOneFile As DeleteFolderEventHandler = Nothing
        Private IntCls_Instance_Event_DeleteFolderOneFolder As DeleteFolderEventHandler = Nothing
        Private IntCls_Instance_Event_DeleteFolderEnd As DeleteFolderEventHandler = Nothing
        ''' <summary>
        ''' Detaches all three instance handlers before disposing both CYRIBEXFile objects, so none
        ''' of the handlers stays attached after disposal; errors are swallowed.
        ''' </summary>
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                'インスタンスイベント破棄
                RemoveHandler_Event_DeleteFolderOneFile()
                RemoveHandler_Event_DeleteFolderOneFolder()
                RemoveHandler_Event_DeleteFolderEnd()

                If Cls_FileAndFolder_GetList IsNot Nothing Then
                    Cls_FileAndFolder_GetList.Dispose()
                    Cls_FileAndFolder_GetList = Nothing
                End If
                If Cls_File IsNot Nothing Then
                    Cls_File.Dispose()
                    Cls_File = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Reports the value of IntCls_DeleteFolderRun; a successful main call leaves it at
        ''' Running.
        ''' </summary>
        Public ReadOnly Property IsDeleteFolderRunning() As CYRIBEXFile.CYRIBEX_File_Run_Style
            Get
                Return (IntCls_DeleteFolderRun)
            End Get
        End Property
        ''' <summary>
        ''' Cleared by every main DeleteFolder call, so a stop request must be set after the call
        ''' begins.
        ''' </summary>
        Public Property StopDeleteFolder() As Boolean
            Get
                Return (BlnCls_StopDeleteFolder)
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_StopDeleteFolder = Value
            End Set
        End Property
        ''' <summary>
        ''' Defaults to True; it is stored here and not read anywhere in this class.
        ''' </summary>
        Public Property RootFolderDelete() As Boolean
            Get
                Return (BlnCls_RootDelete)
            End Get
            Set(ByVal Value As Boolean)
                BlnCls_RootDelete = Value
            End Set
        End Property
        Public Function GetEndStyleMsg(ByVal IntVal_EndStyle As CYRIBEXDeleteFolder_EndStyle) As String
            ' The default message covers any value that no case matches; each listed end style has
            ' its own fixed message.
            Dim StrPrv_Ret As String = "不明なエラーで終了しました。"

            Try
                Select Case IntVal_EndStyle
                    Case CYRIBEXDeleteFolder_EndStyle.NoErr
                        StrPrv_Ret = "削除が終了しました。"
                    Case CYRIBEXDeleteFolder_EndStyle.Running
                        StrPrv_Ret = "削除中です。"
                    Case CYRIBEXDeleteFolder_EndStyle.ErrStop
                        StrPrv_Ret = "削除中にエラーが発生しました。"
                    Case CYRIBEXDeleteFolder_EndStyle.UserStop
                        StrPrv_Ret = "削除を中止しました。"
                    Case CYRIBEXDeleteFolder_EndStyle.NotDeleteFolder
                        StrPrv_Ret = "削除フォルダーがありません。"
                End Select

            Catch ex As Exception

            End Try

            Return StrPrv_Ret

        End Function

        'フォルダー削除同期処理用
        Public Function DeleteFolder(ByVal StrVal_FolderPath As String) As Boolean
            ' Blocking wrapper: it registers only an internal end handler, waits for the end
            ' event, then judges success by whether the folder still exists.
            Dim BlnPrv_Ret As Boolean = False

            Try
                ' The flag is cleared before the call because the failure path of the main
                ' overload raises the end event inside that call.
                BlnCls_DeleteFolderEnd_Events = False
                ' Per-file and per-folder handlers are Nothing here, so only
                ' Event_DeleteFolderEnd_S is attached.
                BlnPrv_Ret = DeleteFolder(StrVal_FolderPath, Nothing, Nothing, AddressOf Event_DeleteFolderEnd_S)

                While BlnCls_DeleteFolderEnd_Events = False
                    '1mS待機
                    Threading.Thread.Sleep(1)
                End While

                ' Once the wait ends, a folder that no longer exists turns the result into True
                ' even if the main overload returned False; a folder that still exists keeps the
                ' main result.
                With New System.IO.DirectoryInfo(StrVal_FolderPath)
                    If .Exists = False Then
                        '正常終了とする
                        BlnPrv_Ret = True
                    End If
                End With
            Catch ex As Exception
                '戻り値エラー
            End Try

            Return BlnPrv_Ret
        End Function
        ''' <summary>
        ''' Only sets the completion flag; the event arguments are ignored.
        ''' </summary>
        Private Sub Event_DeleteFolderEnd_S(ByVal sender As Object, ByVal e As CYRIBEXDeleteFolderEventArgs)
            Try
                BlnCls_DeleteFolderEnd_Events = True
            Catch ex As Exception
                'イベントエラー
            End Try
        End Sub

        'フォルダー削除メイン
        Public Function DeleteFolder(ByVal StrVal_FolderPath As String, ByVal EventVal_DeleteFolderOneFile As DeleteFolderEventHandler, ByVal EventVal_DeleteFolderOneFolder As DeleteFolderEventHandler, ByVal EventVal_DeleteFolderEnd As DeleteFolderEventHandler) As Boolean
            ' BlnListCreated records whether this call created a listing object, which decides in
            ' Finally whether the end event must be raised here.
            Dim BlnPrv_Ret As Boolean = False
            Dim BlnListCreated As Boolean = False

            ' These three fields are reset before the Try, so a new run starts as Running with no
            ' stop request and a NoErr end style, even if the path check later fails.
            IntCls_DeleteFolderRun = CYRIBEX_File_Run_Style.Running
            BlnCls_StopDeleteFolder = False
            IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.NoErr

            Try
                '削除フォルダー設定
                StrCls_RootFolder = StrVal_FolderPath
                ' Cls_File is used only for this check; a path that is not a folder skips handler
                ' setup and sets NotDeleteFolder.
                If Cls_File.IsFolder(StrVal_FolderPath) Then
                    'イベントの設定
                    AddHandler_Event_DeleteFolderOneFile(EventVal_DeleteFolderOneFile)
                    AddHandler_Event_DeleteFolderOneFolder(EventVal_DeleteFolderOneFolder)
                    AddHandler_Event_DeleteFolderEnd(EventVal_DeleteFolderEnd)
                    'フォルダーのサブフォルダーとファイルを取得する
                    If Cls_FileAndFolder_GetList IsNot Nothing Then
                        ' The listing object from an earlier run is disposed before being
                        ' replaced, so only one exists at a time.
                        Cls_FileAndFolder_GetList.Dispose()
                        Cls_FileAndFolder_GetList = Nothing
                    End If
                    Cls_FileAndFolder_GetList = New CYRIBEXFile()
                    BlnListCreated = True
                    ' Passes three callback methods of this class together with the path and
                    ' options; the Boolean result of the listing call becomes this method's
                    ' result.
                    BlnPrv_Ret = Cls_FileAndFolder_GetList.GetFileList(StrVal_FolderPath, Nothing, True, 0, 0, System.IO.FileAttributes.System, AddressOf DeleteFolder_OneFileCallBack, Nothing, AddressOf DeleteFolder_OneAllFolderCallBack, AddressOf DeleteFolder_EndCallBack, False)
                Else
                    '削除フォルダーがない
                    IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.NotDeleteFolder
                End If
            Catch ex As Exception
                ' Any exception ends the run as ErrStop; the Finally block then handles the end
                ' notification and cleanup.
                IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.ErrStop
            Finally
                ' The cleanup below runs only on failure; on success the run state stays Running
                ' and the handlers stay attached.
                If BlnPrv_Ret = False Then
                    ' A False result never reports NoErr: for example, a listing call that returns
                    ' False without an exception ends as ErrStop.
                    If IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.NoErr Then
                        IntCls_EndStyle = CYRIBEXDeleteFolder_EndStyle.ErrStop
                    End If
                    '正常終了しなかった場合End通知
                    If BlnListCreated = False Then
                        '1つもAddHanderされていないケースの場合(フォルダーなし)
                        '代表でAddHandler_Event_DeleteFolderEndは、セットする
                        AddHandler_Event_DeleteFolderEnd(EventVal_DeleteFolderEnd)
                        ' The end event is raised here only when this call created no listing object,
                        ' that is when the folder was missing or an error came before its
                        ' creation; only the end handler is attached on this path, and the sender
                        ' is Nothing. When a listing object exists, this block raises no end
                        ' event.
                        Dim ClsPrv_EndEventArgs As New CYRIBEXDeleteFolderEventArgs(Nothing, IntCls_EndStyle)
                        RaiseEvent Event_DeleteFolderEnd(Nothing, ClsPrv_EndEventArgs)
                        ClsPrv_EndEventArgs = Nothing
                    End If
                    'すべてのEventsは中断 or 削除したため、ここでインスタンスイベントを破棄
                    RemoveHandler_Event_DeleteFolderOneFile()
                    RemoveHandler_Event_DeleteFolderOneFolder()
                    RemoveHandler_Event_DeleteFolderEnd()
                    ' Detaching every handler before leaving the Running state means a later run
                    ' starts with no handlers left over from this one.
                    IntCls_DeleteFolderRun = CYRIBEXFile.CYRIBEX_File_Run_Style.NotRunning
                End If
            End Try

            Return BlnPrv_Ret
        End Function

        'フォルダー内の全てのファイルを削除する時のコールバック
        Public Event Event_DeleteFolderOneFile As DeleteFolderEventHandler


    End Class

End Class
