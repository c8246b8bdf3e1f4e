' Reports folder-copy progress into Windows Forms controls and supplies IComparer classes that
' order file and folder search results. A copy routine passes a CYRIBEX_CopyFolderInfo holding
' running counts to SetControl_CopyFolder. That method moves onto the UI thread through Invoke so
' SetControl_CopyFolder_Sub can redraw every registered progress bar and text control, and
' SetControlInit_CopyFolder_Sub resets the same controls. The configurable comparer reads
' per-level directions that SetSortType must store before the first Compare, while the two fixed
' comparers sort ascending with nulls first.
Option Explicit On

Imports System.IO

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing
Imports System.Windows.Forms
Partial Public Class CYRIBEXFile
    Implements IDisposable

    Partial Public Class CYRIBEXCopyFolder
        Implements IDisposable

#Region "イベント"

        ''' <summary>
        ''' Event data for one copied file. The constructor fixes the source name, destination name
        ''' and end style as read-only values, while SearchStop and SkipFile stay writable so a
        ''' handler can hand a decision back to the code that raised the event.
        ''' </summary>
        Public Class CYRIBEXCopyFolderEventArgs : Inherits System.EventArgs
            Public Sub New(StrVal_SorceName As String, StrVal_DestinationName As String, IntVal_EndStyle As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle)
                Try
                    StrCls_CopyFile_SourceName = StrVal_SorceName
                    StrCls_CopyFile_DestinationName = StrVal_DestinationName
                    IntCls_EndStyle = IntVal_EndStyle
                Catch ex As Exception
                End Try
            End Sub

            ''' <summary>
            ''' Assigning Nothing to a Boolean yields False, so both flags start cleared until a
            ''' handler sets them.
            ''' </summary>
            Private Bln_Stop As Boolean = Nothing
            Private StrCls_CopyFile_SourceName As String = Nothing
            Private StrCls_CopyFile_DestinationName As String = Nothing
            Private IntCls_EndStyle As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle
            Private BlnCls_SkipFile As Boolean = Nothing

            Public ReadOnly Property SourceName As String
                Get
                    Return StrCls_CopyFile_SourceName
                End Get
            End Property
            Public ReadOnly Property DestinationName As String
                Get
                    Return StrCls_CopyFile_DestinationName
                End Get
            End Property
            Public ReadOnly Property EndStyle As CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle
                Get
                    Return IntCls_EndStyle
                End Get
            End Property
            ''' <summary>
            ''' Backed by Bln_Stop. The code here only stores the value, so any stopping happens in
            ''' the code that raised the event and reads the flag after the handlers return.
            ''' </summary>
            Public Property SearchStop As Boolean
                Get
                    Return Bln_Stop
                End Get
                Set(value As Boolean)
                    Bln_Stop = value
                End Set
            End Property
            ''' <summary>
            ''' Same pattern as SearchStop: a handler sets the flag, and the raising code decides
            ''' what skipping means.
            ''' </summary>
            Public Property SkipFile As Boolean
                Get
                    Return BlnCls_SkipFile
                End Get
                Set(value As Boolean)
                    BlnCls_SkipFile = value
                End Set
            End Property
        End Class
        ''' <summary>
        ''' When several handlers are attached, the delegate passes the same args object to each of
        ''' them, so a later handler sees flags set by an earlier one.
        ''' </summary>
        Public Delegate Sub CopyFolderEventHandler(sender As Object, e As CYRIBEXCopyFolderEventArgs)

#End Region


        Public Enum CYRIBEX_CREATE_FOLDER_STYLE
            CreateAll = 0
            CreateFileFolder = 1
            CopyFolder_NoCheck_CreateFolder = 2
        End Enum

        ''' <summary>
        ''' Snapshot of copy counters passed to the display methods. The drawn progress is FileCount
        ''' + SkipFileCount + CopyErrFileCount measured against Int_AllFileCount. With Int_SetNo = 1
        ''' the total replaces the progress bar's Maximum; with any other value the Maximum can only
        ''' grow.
        ''' </summary>
        Public Class CYRIBEX_CopyFolderInfo
            Public Int_SetNo As Integer = 0
            Public Int_FileCount As Integer = 0
            Public Int_SkipFileCount As Integer = 0
            Public Int_CopyErrFileCount As Integer = 0
            Public Int_AllFileCount As Integer = 0
            Public Int_FolderCount As Integer = 0
            Public Int_AllFolderCount As Integer = 0
        End Class
        ''' <summary>
        ''' Lets SetControl_CopyFolder pass a snapshot to SetControl_CopyFolder_Sub through
        ''' Control.Invoke.
        ''' </summary>
        Public Delegate Sub SetControlCopyFolderHandler(Val_FolderCopyInfo As CYRIBEX_CopyFolderInfo)


        ''' <summary>
        ''' Registry of display entries; each item is cast to CYRIBEX_DispControl, whose
        ''' Int_ControlKind and Int_ControlStyle decide how it is drawn. The methods here touch only
        ''' the ProgressControl and SelectCopyFolder kinds.
        ''' </summary>
        Private Cls_DispControl As CYRIBEXFile.CYRIBEX_Asynchronization_DispControl
        ''' <summary>
        ''' Can be called from a worker thread. It finds the first entry of a matching kind that has
        ''' a control, climbs to that control's form, and Invokes SetControl_CopyFolder_Sub there,
        ''' so every entry is redrawn on the UI thread. Control.Invoke blocks the caller until the
        ''' redraw finishes, and any exception is swallowed.
        ''' </summary>
        Public Sub SetControl_CopyFolder(ClsVal_CF As CYRIBEX_CopyFolderInfo)
            Try
                ' With no registry, or an empty one, the call does nothing.
                If Cls_DispControl IsNot Nothing AndAlso Cls_DispControl.Control IsNot Nothing Then
                    If Cls_DispControl.Control.Count > 0 Then
                        With Cls_DispControl.Control
                            For Int_Loop As Integer = 0 To .Count - 1
                                With DirectCast(.Item(Int_Loop), CYRIBEX_DispControl)
                                    Select Case .Int_ControlKind
                                        Case CYRIBEX_DispControl_ControlKind.ProgressControl, CYRIBEXFile.CYRIBEX_DispControl_ControlKind.SelectCopyFolder
                                            If .Obj_Control IsNot Nothing Then
                                                ' The form is reached through Parent.FindForm(), so
                                                ' the control must already sit inside a container.
                                                ' With no Parent the resulting
                                                ' NullReferenceException lands in the Catch, and no
                                                ' control is updated for this snapshot.
                                                Call DirectCast(DirectCast(.Obj_Control, Control).Parent.FindForm(), Control).Invoke(New SetControlCopyFolderHandler(AddressOf Me.SetControl_CopyFolder_Sub), ClsVal_CF)
                                                ' One Invoke is enough because the invoked method
                                                ' loops over every entry itself; continuing the loop
                                                ' would redraw the controls again.
                                                Exit For
                                            End If
                                    End Select
                                End With
                            Next
                        End With
                    End If
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Must run on the thread that owns the controls, which is why it is reached through
        ''' Invoke. For each matching entry it either sets a ProgressBar or rebuilds the control's
        ''' Text. Any exception ends the whole pass quietly, so later entries keep their previous
        ''' state.
        ''' </summary>
        Public Sub SetControl_CopyFolder_Sub(ClsVal_FolderInfo As CYRIBEX_CopyFolderInfo)
            Try
                With Cls_DispControl.Control
                    For Int_Loop As Integer = 0 To .Count - 1
                        With DirectCast(.Item(Int_Loop), CYRIBEX_DispControl)
                            If .Obj_Control IsNot Nothing Then
                                Select Case .Int_ControlKind
                                    Case CYRIBEX_DispControl_ControlKind.ProgressControl, CYRIBEX_DispControl_ControlKind.SelectCopyFolder
                                        Select Case .Int_ControlStyle
                                            Case CYRIBEXFile.CYRIBEX_DispControl_Style.ProgressBar
                                                ' Int_SetNo = 1 re-bases the bar on the snapshot's
                                                ' total; other snapshots only advance the value.
                                                If ClsVal_FolderInfo.Int_SetNo = 1 Then
                                                    With DirectCast(.Obj_Control, ProgressBar)
                                                        If .Value > ClsVal_FolderInfo.Int_AllFileCount Then
                                                            .Value = .Maximum
                                                        End If
                                                        .Maximum = ClsVal_FolderInfo.Int_AllFileCount
                                                        ' Example: total 10, copied 3, skipped 2, errors 1.
                                                        ' Since 10 > 5, Value becomes 6. With copied 8 and
                                                        ' skipped 2 the condition fails and Value is set to
                                                        ' 10.
                                                        If ClsVal_FolderInfo.Int_AllFileCount > ClsVal_FolderInfo.Int_FileCount + ClsVal_FolderInfo.Int_SkipFileCount Then
                                                            .Value = ClsVal_FolderInfo.Int_FileCount + ClsVal_FolderInfo.Int_SkipFileCount + ClsVal_FolderInfo.Int_CopyErrFileCount
                                                        Else
                                                            .Value = ClsVal_FolderInfo.Int_AllFileCount
                                                        End If
                                                    End With
                                                Else
                                                    With DirectCast(.Obj_Control, ProgressBar)
                                                        ' Once copied plus skipped reaches the total, the
                                                        ' bar is pinned full whatever its Maximum currently
                                                        ' is.
                                                        If ClsVal_FolderInfo.Int_AllFileCount <= ClsVal_FolderInfo.Int_FileCount + ClsVal_FolderInfo.Int_SkipFileCount Then
                                                            .Value = .Maximum
                                                        Else
                                                            ' In this branch the Maximum only grows. Example:
                                                            ' Maximum 5, copied 4, skipped 2, total 20 with no
                                                            ' errors: Maximum becomes 6 and Value becomes 6.
                                                            If .Maximum < ClsVal_FolderInfo.Int_FileCount + ClsVal_FolderInfo.Int_SkipFileCount Then
                                                                .Maximum = ClsVal_FolderInfo.Int_FileCount + ClsVal_FolderInfo.Int_SkipFileCount
                                                            End If
                                                            .Value = ClsVal_FolderInfo.Int_FileCount + ClsVal_FolderInfo.Int_SkipFileCount + ClsVal_FolderInfo.Int_CopyErrFileCount
                                                        End If
                                                    End With
                                                End If
                                            Case CYRIBEX_DispControl_Style.ChangeText
                                                ' GetDisp_Text receives IntLoc_TextKind on each
                                                ' call, and the Select below branches on it
                                                ' afterwards, so the layout used is the value it
                                                ' holds after those calls. If it is still
                                                ' CopyFile_NotText, no case matches and the text is
                                                ' left unchanged.
                                                Dim IntLoc_TextKind As CYRIBEX_DispControl_TextStyle = CYRIBEX_DispControl_TextStyle.CopyFile_NotText
                                                ' Each count is formatted by the entry itself, so
                                                ' the strings inserted below carry that entry's
                                                ' formatting rather than plain digits.
                                                Dim StrLoc_FileCount As String = .GetDisp_Text(ClsVal_FolderInfo.Int_FileCount,
                                                                                         IntLoc_TextKind)
                                                Dim StrLoc_SkipFileCount As String = .GetDisp_Text(ClsVal_FolderInfo.Int_SkipFileCount,
                                                                                         IntLoc_TextKind)
                                                Dim StrLoc_CopyErrCount As String = .GetDisp_Text(ClsVal_FolderInfo.Int_CopyErrFileCount,
                                                                                         IntLoc_TextKind)
                                                Dim StrLoc_AllFileCount As String = .GetDisp_Text(ClsVal_FolderInfo.Int_AllFileCount,
                                                                                         IntLoc_TextKind)
                                                Select Case IntLoc_TextKind
                                                    Case CYRIBEXFile.CYRIBEX_DispControl_TextStyle.CopyFolder_FileCountAndAllFileCount
                                                        ' Text is always rebuilt from Str_SourceText, so
                                                        ' repeated updates replace earlier counts instead of
                                                        ' appending to them. Example: source "Files", before
                                                        ' text " ", empty after text, and formatted counts 3
                                                        ' and 10 give "Files 3/10".
                                                        DirectCast(.Obj_Control, Control).Text = .Str_SourceText & .Str_AddBeforeText & StrLoc_FileCount & "/" & StrLoc_AllFileCount & .Str_AddAfterText
                                                    Case CYRIBEXFile.CYRIBEX_DispControl_TextStyle.CopyFolder_FileCount
                                                        DirectCast(.Obj_Control, Control).Text = .Str_SourceText & .Str_AddBeforeText & StrLoc_FileCount & .Str_AddAfterText
                                                    Case CYRIBEXFile.CYRIBEX_DispControl_TextStyle.CopyFolder_AllFileCount
                                                        DirectCast(.Obj_Control, Control).Text = .Str_SourceText & .Str_AddBeforeText & StrLoc_AllFileCount & .Str_AddAfterText
                                                    ' Shows the percentage of files handled, counting
                                                    ' copied, skipped and failed files. Fix truncates
                                                    ' toward zero, and a total of 0 shows 0 instead of
                                                    ' dividing by zero. Example: 5 copied, 1 skipped and
                                                    ' 1 failed out of 9 gives 700/9 = 77.7..., shown as
                                                    ' 77.
                                                    Case CYRIBEXFile.CYRIBEX_DispControl_TextStyle.CopyFolder_Parsent
                                                        DirectCast(.Obj_Control, Control).Text = .Str_SourceText & .Str_AddBeforeText &
                                                         Fix(If(ClsVal_FolderInfo.Int_AllFileCount = 0, 0, (ClsVal_FolderInfo.Int_FileCount + ClsVal_FolderInfo.Int_SkipFileCount + ClsVal_FolderInfo.Int_CopyErrFileCount) / ClsVal_FolderInfo.Int_AllFileCount * 100)) & .Str_AddAfterText
                                                    ' Builds a label from the entry's Obj_OtherInfo
                                                    ' list. Only FileCountBeforeName groups contribute,
                                                    ' and each of their items adds its DispName followed
                                                    ' by the matching formatted count.
                                                    Case CYRIBEX_DispControl_TextStyle.CopyFolder_SelectFileCount
                                                        Dim StrLoc_Text As String = Nothing
                                                        If .Obj_OtherInfo IsNot Nothing Then
                                                            For Int_Loop_Other As Integer = 0 To .Obj_OtherInfo.Length - 1
                                                                With .Obj_OtherInfo(Int_Loop_Other)
                                                                    Select Case .Int_Style
                                                                        Case CYRIBEX_DISPCONTROL_COUNT_INFO_STYLE.FileCountBeforeName
                                                                            If .Item IsNot Nothing Then
                                                                                For Int_Loop_Other_FileCount As Integer = 0 To .Item.Length - 1
                                                                                    With CType(.Item(Int_Loop_Other_FileCount),
                                                                                         CYRIBEX_DispControl_FileCount)
                                                                                        Select Case .FileCountStyle
                                                                                            Case CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.AllFileCount,
                                                                                                     CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.CopyFileCount,
                                                                                                     CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.ErrFileCount,
                                                                                                     CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.SkipFileCount
                                                                                                ' A slash goes in front of every piece except the
                                                                                                ' first. Example: a CopyFileCount item named "OK:"
                                                                                                ' and an ErrFileCount item named "NG:", with
                                                                                                ' formatted counts 5 and 1, give "OK:5/NG:1".
                                                                                                If Not String.IsNullOrEmpty(StrLoc_Text) Then
                                                                                                    StrLoc_Text = StrLoc_Text & "/"
                                                                                                End If
                                                                                        End Select
                                                                                        ' Items of any other FileCountStyle add neither
                                                                                        ' separator nor text.
                                                                                        Select Case .FileCountStyle
                                                                                            Case CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.CopyFileCount
                                                                                                StrLoc_Text = StrLoc_Text & .DispName & StrLoc_FileCount
                                                                                            Case CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.ErrFileCount
                                                                                                StrLoc_Text = StrLoc_Text & .DispName & StrLoc_CopyErrCount
                                                                                            Case CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.SkipFileCount
                                                                                                StrLoc_Text = StrLoc_Text & .DispName & StrLoc_SkipFileCount
                                                                                            Case CYRIBEX_DISPCONTROL_FILECOUNT_STYLE.AllFileCount
                                                                                                StrLoc_Text = StrLoc_Text & .DispName & StrLoc_AllFileCount
                                                                                        End Select
                                                                                    End With
                                                                                Next
                                                                            End If
                                                                    End Select
                                                                End With
                                                            Next

                                                            ' If no item contributed, StrLoc_Text is still
                                                            ' Nothing, which concatenates as an empty string, so
                                                            ' the control shows only the surrounding texts. When
                                                            ' Obj_OtherInfo is Nothing the control text is not
                                                            ' touched.
                                                            DirectCast(.Obj_Control, Control).Text = .Str_SourceText & .Str_AddBeforeText & StrLoc_Text & .Str_AddAfterText
                                                        End If
                                                End Select
                                        End Select
                                End Select
                            End If
                        End With
                    Next
                End With
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Returns every matching control to its starting state: progress bars to range 0..1 at
        ''' value 0, and text controls to Str_SourceText, the base that the update method extends.
        ''' Unlike SetControl_CopyFolder it does not go through Invoke, so it must be called on the
        ''' thread that owns the controls.
        ''' </summary>
        Public Sub SetControlInit_CopyFolder_Sub(ClsVal_FolderInfo As CYRIBEX_CopyFolderInfo)
            Try
                With Cls_DispControl.Control
                    For Int_Loop As Integer = 0 To .Count - 1
                        With DirectCast(.Item(Int_Loop), CYRIBEX_DispControl)
                            If .Obj_Control IsNot Nothing Then
                                Select Case .Int_ControlKind
                                    Case CYRIBEXFile.CYRIBEX_DispControl_ControlKind.ProgressControl, CYRIBEX_DispControl_ControlKind.SelectCopyFolder
                                        Select Case .Int_ControlStyle
                                            Case CYRIBEXFile.CYRIBEX_DispControl_Style.ProgressBar
                                                ' Obj_Control is used late-bound here, so Minimum,
                                                ' Value and Maximum resolve at run time against
                                                ' whatever control is stored.
                                                With .Obj_Control
                                                    .Minimum = 0
                                                    ' Value is zeroed before Maximum drops to 1, so
                                                    ' Value never lies outside the bar's range while the
                                                    ' range changes.
                                                    .Value = 0
                                                    .Maximum = 1
                                                End With
                                            Case CYRIBEX_DispControl_Style.ChangeText
                                                .Obj_Control.Text = .Str_SourceText
                                        End Select
                                End Select
                            End If
                        End With
                    Next
                End With
            Catch ex As Exception

            End Try
        End Sub
    End Class
    ''' <summary>
    ''' Configurable comparer for sorting file entries with IComparer-based sorts such as
    ''' Array.Sort. SortStyle picks the keys, ComparisonType sets the string rules, and SetSortType
    ''' sets the direction for each key level. Entries are read late-bound through FullName, Name
    ''' and Length, which FileInfo provides.
    ''' </summary>
    Public Class CYRIBEX_FILE_SEARCH_DATA_INFO
        Implements IComparer
#Region "ソート用データまとめ"
        Public Enum CYRIBEX_FILE_SEARCH_SORT_TYPE
            ASC = 0
            DESC = 1
        End Enum
        Public Enum CYRIBEX_FILE_SEARCH_SORT_STYLE
            FullPathName = 0
            FileName = 1
            FileName_FileSize = 2
            FullPathName_FileSize = 3
            FileSize = 4
        End Enum
        ''' <summary>
        ''' Return pair for the IDSortType direction, kept apart from the per-level arrays that
        ''' Compare reads.
        ''' </summary>
        Private Int_X_ID_Small As Integer = -1
        Private Int_Y_ID_Small As Integer = 1
        ''' <summary>
        ''' Per-level results: Int_X_Small(i) is returned when x is the smaller at level i, and
        ''' Int_Y_Small(i) when y is. ASC stores -1 and 1, DESC stores 1 and -1.
        ''' </summary>
        Private Int_X_Small() As Integer
        Private Int_Y_Small() As Integer
        ''' <summary>
        ''' Ordinal by default, so "a.txt" and "A.txt" differ and are ordered by character code;
        ''' OrdinalIgnoreCase makes them tie on name.
        ''' </summary>
        Private Int_ComparisonType As StringComparison = StringComparison.Ordinal
        Private IntPrv_SortType() As CYRIBEX_FILE_SEARCH_SORT_TYPE
        Private Int_IDSortType As CYRIBEX_FILE_SEARCH_SORT_TYPE = CYRIBEX_FILE_SEARCH_SORT_TYPE.ASC
        Private Int_SortStyle As CYRIBEX_FILE_SEARCH_SORT_STYLE = CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
        Public FInfo As FileInfo
        Public Property ComparisonType() As StringComparison
            Get
                Return Int_ComparisonType
            End Get
            Set(value As StringComparison)
                Int_ComparisonType = value
            End Set
        End Property
        Public Property SortStyle() As CYRIBEX_FILE_SEARCH_SORT_STYLE
            Get
                Return Int_SortStyle
            End Get
            Set(value As CYRIBEX_FILE_SEARCH_SORT_STYLE)
                Int_SortStyle = value
            End Set
        End Property
        Public Property IDSortType() As CYRIBEX_FILE_SEARCH_SORT_TYPE
            Get
                Return Int_IDSortType
            End Get
            Set(value As CYRIBEX_FILE_SEARCH_SORT_TYPE)
                Int_IDSortType = value
                ' Any value other than ASC or DESC keeps the previous pair.
                Select Case Int_IDSortType
                    Case CYRIBEX_FILE_SEARCH_SORT_TYPE.ASC
                        Int_X_ID_Small = -1
                        Int_Y_ID_Small = 1
                    Case CYRIBEX_FILE_SEARCH_SORT_TYPE.DESC
                        Int_X_ID_Small = 1
                        Int_Y_ID_Small = -1
                End Select
            End Set
        End Property
        ''' <summary>
        ''' Copies the caller's directions into a private array and derives the two return arrays
        ''' from them. Returns False only for Nothing, and then the earlier settings stay. An empty
        ''' array returns True but leaves zero-length arrays, so the next Compare that reads index 0
        ''' throws. A value that is neither ASC nor DESC leaves 0 in both arrays, so that level
        ''' always compares as equal.
        ''' </summary>
        Public Function SetSortType(ByVal IntVal_SortType() As CYRIBEX_FILE_SEARCH_SORT_TYPE) As Boolean
            Dim BlnLoc_Return As Boolean = False
            Try
                If IntVal_SortType IsNot Nothing Then
                    ' ReDim without Preserve discards the previous arrays, so each call replaces
                    ' the whole configuration.
                    ReDim IntPrv_SortType(IntVal_SortType.Length - 1)
                    ReDim Int_X_Small(IntVal_SortType.Length - 1)
                    ReDim Int_Y_Small(IntVal_SortType.Length - 1)
                    For Int_Loop As Integer = 0 To IntPrv_SortType.Length - 1
                        IntPrv_SortType(Int_Loop) = IntVal_SortType(Int_Loop)
                        Select Case IntPrv_SortType(Int_Loop)
                            Case CYRIBEX_FILE_SEARCH_SORT_TYPE.ASC
                                Int_X_Small(Int_Loop) = -1
                                Int_Y_Small(Int_Loop) = 1
                            Case CYRIBEX_FILE_SEARCH_SORT_TYPE.DESC
                                Int_X_Small(Int_Loop) = 1
                                Int_Y_Small(Int_Loop) = -1
                        End Select
                    Next
                    BlnLoc_Return = True
                End If
            Catch ex As Exception

            End Try
            Return BlnLoc_Return
        End Function
        ''' <summary>
        ''' Returns the stored array itself, because array assignment copies the reference. Editing
        ''' it changes IntPrv_SortType but not the derived X/Y arrays. Before any SetSortType call
        ''' it returns Nothing and still reports True.
        ''' </summary>
        Public Function GetSortType(ByRef IntRef_SortType() As CYRIBEX_FILE_SEARCH_SORT_TYPE) As Boolean
            Dim BlnLoc_Return As Boolean = False
            Try
                IntRef_SortType = IntPrv_SortType
                BlnLoc_Return = True
            Catch ex As Exception

            End Try
            Return BlnLoc_Return
        End Function
#End Region

#Region "比較処理"

        ''' <summary>
        ''' Before the first call, SetSortType must have been given at least one entry, because null
        ''' handling and FileSize read index 0; FileName_FileSize and FullPathName_FileSize also read
        ''' index 1, so they need two entries. With ASC at index 0 a null x returns -1 and nulls sort first; with DESC
        ''' they sort last.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            If x Is Nothing AndAlso y Is Nothing Then
                Return 0
            ElseIf x Is Nothing Then
                Return Int_X_Small(0)
            ElseIf y Is Nothing Then
                Return Int_Y_Small(0)
            Else
                ' If x is not null and y is not null, uses
                ' the SortStyle to sort
                Select Case Int_SortStyle
                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
                        ' x and y are typed Object, so FullName is resolved late-bound at run
                        ' time, and an item without that member makes Compare throw. Paths that
                        ' compare equal fall through to the final Return 0.
                        Dim Int_Comp As Integer = String.Compare(x.FullName, y.FullName, Int_ComparisonType)
                        If Int_Comp <> 0 Then
                            Return Int_Comp
                        End If
                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName
                        ' The SetSortType directions are not applied to string keys: names always
                        ' follow String.Compare's ascending sign, and names that tie return 0 even
                        ' when the files sit in different folders.
                        Dim Int_Comp As Integer = String.Compare(x.Name, y.Name, Int_ComparisonType)
                        If Int_Comp <> 0 Then
                            Return Int_Comp
                        End If
                    ' The size check is reached only when the two file names compare equal, so
                    ' size only orders entries that tie on name.
                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileName_FileSize
                        Dim Int_Comp As Integer = String.Compare(x.Name, y.Name, Int_ComparisonType)
                        If Int_Comp <> 0 Then
                            Return Int_Comp
                        End If
                        If x.Length > y.Length Then
                            ' A larger x returns level 1's y-smaller value, which is 1 for ASC and
                            ' -1 for DESC. Example with ASC: x of 300 bytes and y of 100 bytes
                            ' gives 1, so y sorts first.
                            Return Int_Y_Small(1)
                        ElseIf x.Length < y.Length Then
                            Return Int_X_Small(1)
                        End If
                        ' Files of the same name and size in different folders stay distinct keys.
                        Return String.Compare(x.FullName, y.FullName, Int_ComparisonType)
                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName_FileSize
                        ' Orders paths the same way as FullPathName; size is consulted only when
                        ' the paths are identical.
                        Dim Int_Comp As Integer = String.Compare(x.FullName, y.FullName, Int_ComparisonType)
                        If Int_Comp <> 0 Then
                            Return Int_Comp
                        End If
                        If x.Length > y.Length Then
                            Return Int_Y_Small(1)
                        ElseIf x.Length < y.Length Then
                            Return Int_X_Small(1)
                        End If
                    Case CYRIBEX_FILE_SEARCH_SORT_STYLE.FileSize
                        ' Uses the level 0 direction. Example with DESC at index 0: x of 100 bytes
                        ' and y of 200 bytes reach the ElseIf, which returns Int_X_Small(0) = 1,
                        ' so the larger file comes first. Equal sizes fall through to 0.
                        If x.Length > y.Length Then
                            Return Int_Y_Small(0)
                        ElseIf x.Length < y.Length Then
                            Return Int_X_Small(0)
                        End If
                End Select
            End If

            ' If we reach this point, it means that x and
            ' y are equal.
            Return 0

        End Function
#End Region

    End Class
    ''' <summary>
    ''' Fixed comparer: nulls first, then full paths in String.Compare order under ComparisonType,
    ''' with no setting for direction.
    ''' </summary>
    Public Class CYRIBEX_FILE_SEARCH_DATA_INFO_FullPathName
        Implements IComparer
        Private Int_ComparisonType As StringComparison = StringComparison.Ordinal
        Public Property ComparisonType() As StringComparison
            Get
                Return Int_ComparisonType
            End Get
            Set(value As StringComparison)
                Int_ComparisonType = value
            End Set
        End Property
        ''' <summary>
        ''' FullName is read late-bound from the Object arguments, so any item exposing that member
        ''' can be compared, not only FileInfo.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) _
            As Integer Implements IComparer.Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x is null and y is null, they're
                    ' equal.
                    Return 0
                Else
                    ' If x is null and y is not null, y
                    ' is greater.
                    Return -1
                End If
            Else
                ' If x is not null...
                If y Is Nothing Then
                    ' ...and y is null, x is greater.
                    Return 1
                Else
                    ' ...and y is not null, compare the
                    ' full path names.
                    Return String.Compare(x.FullName, y.FullName, Int_ComparisonType)
                End If
            End If
        End Function

    End Class
    ''' <summary>
    ''' Fixed comparer that sorts ascending on Length with nulls first. Equal sizes return 0 with no
    ''' further key, and Array.Sort is not stable, so the relative order of same-size files can
    ''' change between sorts.
    ''' </summary>
    Public Class CYRIBEX_FILE_SEARCH_DATA_INFO_FileSize
        Implements IComparer

        Public Function Compare(ByVal x As Object, ByVal y As Object) _
            As Integer Implements IComparer.Compare
            If x Is Nothing Then
                If y Is Nothing Then
                    ' If x is null and y is null, they're
                    ' equal.
                    Return 0
                Else
                    ' If x is null and y is not null, y
                    ' is greater.
                    Return -1
                End If
            Else
                ' If x is not null...
                If y Is Nothing Then
                    ' ...and y is null, x is greater.
                    Return 1
                Else
                    ' ...and y is not null, compare the
                    ' file sizes.
                    If x.Length > y.Length Then
                        Return 1
                    ElseIf x.Length < y.Length Then
                        Return -1
                    Else
                        Return 0
                    End If
                End If
            End If
        End Function

    End Class
    Partial Public Class CYRIBEX_FOLDER_SEARCH_DATA_INFO
        Implements IComparer

#Region "ソート用データまとめ"
        ''' <summary>
        ''' Uses the same sign-pair scheme as the file comparer: IDSortType fills this pair, while
        ''' Int_X_Small and Int_Y_Small hold per-level pairs indexed like IntPrv_SortType.
        ''' </summary>
        Private Int_X_ID_Small As Integer = -1
        Private Int_Y_ID_Small As Integer = 1
        Private Int_X_Small() As Integer
        Private Int_Y_Small() As Integer
        Private Int_ComparisonType As StringComparison = StringComparison.Ordinal
        Private IntPrv_SortType() As CYRIBEX_FOLDER_SEARCH_SORT_TYPE
        Private Int_IDSortType As CYRIBEX_FOLDER_SEARCH_SORT_TYPE = CYRIBEX_FOLDER_SEARCH_SORT_TYPE.ASC
        ''' <summary>
        ''' FullName is the key style until it is changed.
        ''' </summary>
        Private Int_SortStyle As CYRIBEX_FOLDER_SEARCH_SORT_STYLE = CYRIBEX_FOLDER_SEARCH_SORT_STYLE.FullName
        Public Property ComparisonType() As StringComparison
            Get
                Return Int_ComparisonType
            End Get
            Set(value As StringComparison)
                Int_ComparisonType = value
            End Set
        End Property
        Public Property IDSortType() As CYRIBEX_FOLDER_SEARCH_SORT_TYPE
            Get
                Return Int_IDSortType
            End Get
            Set(value As CYRIBEX_FOLDER_SEARCH_SORT_TYPE)
                Int_IDSortType = value
                ' ASC gives -1 and 1, DESC gives 1 and -1; any other value keeps the previous
                ' pair.
                Select Case Int_IDSortType
                    Case CYRIBEX_FOLDER_SEARCH_SORT_TYPE.ASC
                        Int_X_ID_Small = -1
                        Int_Y_ID_Small = 1
                    Case CYRIBEX_FOLDER_SEARCH_SORT_TYPE.DESC
                        Int_X_ID_Small = 1
                        Int_Y_ID_Small = -1
                End Select
            End Set
        End Property
#End Region

    End Class
End Class
