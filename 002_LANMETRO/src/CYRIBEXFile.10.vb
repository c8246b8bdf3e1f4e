' Defines the types that describe a single file copy and the routines that show its progress on
' registered display controls. CYRIBEXFileCopy_EndStyle codes how a copy ended,
' CYRIBEXFileCopyEventArgs carries the sizes, that code and a stop flag to FileCopyEventHandler
' subscribers, and CYRIBEX_CopyFileInfo holds the streams, buffer, offset and control set of one
' copy. SetControlInit_CopyFile prepares the progress bar and text for a file, SetControl_CopyFile
' advances them as Offset grows, and SetControlMax_CopyFile shows a finished state. All three scan
' the same control list and touch only entries whose kind is CopyFolderChack or SelectCopyFolder
' and whose Obj_Control is set. The first two share the BlnCls_SetControlCopyFileFlag guard.
Imports System.Windows.Forms
Imports System.IO

Partial Public Class CYRIBEXFile
#Region "Classes"
    Partial Public Class CYRIBEXCopyFile
        Implements IDisposable

#Region "Events delegate"
        ''' <summary>File copy イベントハンドラ用デリゲートクラス</summary>
        ''' <param name="sender">イベント発生元オブジェクト</param>
        ''' <param name="e">イベント引数</param>
        Public Delegate Sub FileCopyEventHandler(ByVal sender As Object, ByVal e As CYRIBEXFileCopyEventArgs)
        ''' <summary>Copy process defines.</summary>
        Public Enum CYRIBEXFileCopy_EndStyle
            ''' <summary>No Err.</summary>
            NoErr = 0
            ''' <summary>running.</summary>
            Running = 1
            ''' <summary>Stop Error.</summary>
            ErrStop = 2
            ''' <summary>Stop User.</summary>
            UserStop = 3
            ''' <summary>not free space.</summary>
            NotFreeSpace = 4
            ''' <summary>not source file.</summary>
            NotSourceFile = 5
            ''' <summary>not source folder.</summary>
            NotSourceFolder = 6
            ''' <summary>Destination folder path more from over.</summary>
            DestinationOverMaxPath = 7
        End Enum
        ''' <summary>File copy イベント引数クラス</summary>
        Public Class CYRIBEXFileCopyEventArgs
            Inherits EventArgs
            ''' <summary>Stopキーフラグ</summary>
            ''' <remarks>
            ''' Stopキーフラグ(Trueの時はStopキーフラグが設定された)
            ''' </remarks>
            Private BlnCls_Stop As Boolean = False
            ''' <summary>
            ''' Backing fields for the read-only size, end style and skip properties; only the
            ''' constructors set them, so an instance keeps the values it was built with.
            ''' </summary>
            Private LngCls_FileSize As Long = 0
            Private LngCls_CopySize As Long = 0
            ''' <summary>
            ''' Kept as Integer and cast back to CYRIBEXFileCopy_EndStyle by EndStyle, so the
            ''' property returns exactly the value passed in.
            ''' </summary>
            Private IntCls_EndStyle As Integer = 0
            Private ObjCls_Callback As Object = Nothing
            ''' <summary>
            ''' Stays False unless the five-argument constructor is used.
            ''' </summary>
            Private BlnCls_SkipData As Boolean = False
            ''' <summary>
            ''' Set by neither constructor; stays Nothing until a caller assigns CopyInfo.
            ''' </summary>
            Private ObjCls_CopyInfo As Object = Nothing
            ''' <summary>
            ''' 標準コンストラクタ
            ''' </summary>
            ''' <param name="LngVal_FileSize">コピーする容量(バイト)</param>
            ''' <param name="Val_Object">コールバックオブジェクト</param>
            Public Sub New(ByVal LngVal_FileSize As Long, ByVal LngVal_CopySize As Long, ByVal IntVal_EndStyle As CYRIBEXFileCopy_EndStyle, ByVal Val_Object As Object)
                ' Four-argument form: SkipData stays False and CopyInfo stays Nothing.
                MyBase.New()
                Try
                    LngCls_FileSize = LngVal_FileSize
                    LngCls_CopySize = LngVal_CopySize
                    IntCls_EndStyle = IntVal_EndStyle
                    ObjCls_Callback = Val_Object
                Catch ex As Exception

                End Try
            End Sub
            ''' <summary>
            ''' 標準コンストラクタ
            ''' </summary>
            ''' <param name="LngVal_FileSize">コピーする容量(バイト)</param>
            ''' <param name="Val_Object">コールバックオブジェクト</param>
            Public Sub New(ByVal LngVal_FileSize As Long, ByVal LngVal_CopySize As Long, ByVal IntVal_EndStyle As CYRIBEXFileCopy_EndStyle, ByVal BlnVal_SkipData As Boolean, ByVal Val_Object As Object)
                ' Five-argument form, identical except that it also records SkipData.
                MyBase.New()
                Try
                    LngCls_FileSize = LngVal_FileSize
                    LngCls_CopySize = LngVal_CopySize
                    IntCls_EndStyle = IntVal_EndStyle
                    BlnCls_SkipData = BlnVal_SkipData
                    ObjCls_Callback = Val_Object
                Catch ex As Exception

                End Try
            End Sub
            ''' <summary>SourceFileSize</summary>
            ''' <returns>SourceFileSize</returns>
            Public ReadOnly Property SourceFileSize() As Long
                Get
                    Return LngCls_FileSize
                End Get
            End Property
            ''' <summary>CopySize</summary>
            ''' <returns>CopySize</returns>
            Public ReadOnly Property CopySize() As Long
                Get
                    Return LngCls_CopySize
                End Get
            End Property
            ''' <summary>EndStyle</summary>
            ''' <returns>EndStyle</returns>
            Public ReadOnly Property EndStyle() As CYRIBEXFileCopy_EndStyle
                Get
                    Return CType(IntCls_EndStyle, CYRIBEXFileCopy_EndStyle)
                End Get
            End Property
            ''' <summary>SkipData</summary>
            ''' <returns>SkipData</returns>
            Public ReadOnly Property SkipData() As Boolean
                Get
                    Return BlnCls_SkipData
                End Get
            End Property
            ''' <summary>CallbackObj</summary>
            ''' <returns>CallbackObj</returns>
            ''' <value>CallbackObj</value>
            Public Property CallbackObj() As Object
                Get
                    Return ObjCls_Callback
                End Get
                Set(value As Object)
                    ObjCls_Callback = value
                End Set
            End Property
            ''' <summary>Does stop key flag</summary>
            ''' <value>Stop key flag</value>
            ''' <returns>stop flag</returns>
            ''' <remarks>
            '''値 
            '''Trueの時はStopキーフラグが設定された
            '''</remarks>
            Public Property SearchStop() As Boolean
                Get
                    ' Starts False; a handler can set it, and since the same args object is
                    ' shared, the code that raised the event can read it once the handlers return.
                    Return BlnCls_Stop
                End Get
                Set(ByVal Value As Boolean)
                    BlnCls_Stop = Value
                End Set
            End Property
            ''' <summary>CopyFolderList</summary>
            ''' <value>CopyFolderList</value>
            ''' <returns>CopyFolderList</returns>
            Public Property CopyInfo() As Object
                Get
                    Return ObjCls_CopyInfo
                End Get
                Set(ByVal Value As Object)
                    ObjCls_CopyInfo = Value
                End Set
            End Property
        End Class
        ''' <summary>Copy処理表示制御で使用するイベン トデリゲートを定義します。</summary>
        ''' <param name="Val_FileCopyInfo">処理の状態を用いて表示処理を行う為の構造体です。</param>
        Public Delegate Sub SetControlCopyFileHandler(
                ByVal Val_FileCopyInfo As CYRIBEX_CopyFileInfo)
        ''' <summary>Copy処理情報を定義します。 
        ''' </summary>
        Public Class CYRIBEX_CopyFileInfo
            ''' <summary>A status string variable for a copy source file.</summary>
            Public SourceFile As String = Nothing
            ''' <summary>Copy destination file status string variable.</summary>
            Public DestinationFile As String = Nothing
            ''' <summary>Copy destination file status string variable.</summary>
            Public DestinationFiles() As String = Nothing
            ''' <summary>File stream write status variable to copy source file.</summary>
            Public FS_Source As FileStream = Nothing
            ''' <summary>File stream write status variable to copy destination file.</summary>
            Public FS_Destination As FileStream = Nothing
            ''' <summary>
            ''' Read-side counterparts of FS_Destination and FS_Destinations, both starting as
            ''' Nothing.
            ''' </summary>
            Public FS_DestinationRead As FileStream = Nothing
            ''' <summary>File stream write status array variable to copy destination file.</summary>
            Public FS_Destinations() As FileStream = Nothing
            Public FS_DestinationReads() As FileStream = Nothing
            ''' <summary>Copy Error Style</summary>
            Public CopyErrorStyle() As CYRIBEX_FILECOPY_ERROR_STYLE = Nothing
            ''' <summary>Copy Compare</summary>
            Public CopyCompare As Boolean = False
            ''' <summary>複数コピー時の コピー元ファイルを読込一時格納する為のデータバッファー配列</summary>
            Public DataBuff() As Byte = Nothing
            ''' <summary>コピー元ファイルを書き込む為のデータバッファのサイズ格納する為long配列</summary>
            Public Lng_ReadSize As Long = -1
            ''' <summary>
            ''' Bytes handled so far; the display routines compare it with SourceFileSize, so the
            ''' bar fills at once and the percentage reaches 100 only when the two are exactly
            ''' equal.
            ''' </summary>
            Public Offset As Long = 0
            ''' <summary>A status variable of maximum value of amount of data handled at one time at copy.</summary>
            Public MaxReadSize As Integer = 64
            ''' <summary>ファイルサイズ</summary>
            Public SourceFileSize As Long = 0
            ''' <summary>コントロール情報</summary>
            Public Control As CYRIBEX_Asynchronization_DispControl = Nothing
            ''' <summary>他処理を行う為にコピー元ファイル情報を保存するテンポラリエリア</summary>
            Public Obj_Source As Object = Nothing
        End Class
        ''' <summary>
        ''' Groups one FileCopyEventHandler with a source and a destination name; all three fields
        ''' start as Nothing.
        ''' </summary>
        Public Class CYRIBEXCopyFileEvents_Private
            ''' <summary>File copy event handler</summary>
            Public IntCls_Instance_Event_Handler As FileCopyEventHandler = Nothing 'ファイルコピーイベントハンドラ
            Public Str_SourceName As String = Nothing                              '複数選択でコピー時使用するコピー元ファイル名
            Public Str_Destinaton As String = Nothing                              '複数選択でコピー時使用するコピー先ファイル名
        End Class
#End Region
#Region "SetControlcopyFolder処理"
        ''' <summary>
        ''' Updates the display for one progress step: each matching progress bar moves one step and
        ''' each matching text control is rebuilt from Offset and SourceFileSize.
        ''' </summary>
        Public Sub SetControl_CopyFile(ByVal ClsVal_CopyInfo As CYRIBEX_CopyFileInfo)
            Dim NDsp As CYRIBEX_DispControl = Nothing
            Dim PBar As ProgressBar = Nothing
            Dim I As Integer
            Try
                ' Re-entry guard: while an update runs, a further call returns without doing
                ' anything, so that step is dropped rather than queued; SetControlInit_CopyFile
                ' clears the flag.
                If BlnCls_SetControlCopyFileFlag = False Then
                    Try
                        BlnCls_SetControlCopyFileFlag = True
                        ' ClsVal_CopyInfo.Control must be set; a Nothing value throws here, the
                        ' inner Catch swallows it and the Finally clears the guard.
                        With ClsVal_CopyInfo.Control.Control
                            For I = 0 To .Count - 1
                                ' Each entry is cast to CYRIBEX_DispControl; entries with no
                                ' Obj_Control are skipped.
                                NDsp = CType(.Item(I), CYRIBEX_DispControl)
                                If NDsp.Obj_Control IsNot Nothing Then
                                    Select Case NDsp.Int_ControlKind
                                        Case CYRIBEX_DispControl_ControlKind.CopyFolderChack, _
                                                CYRIBEX_DispControl_ControlKind.SelectCopyFolder
                                            Select Case NDsp.Int_ControlStyle
                                                Case CYRIBEX_DispControl_Style.ProgressBar
                                                    ' A ProgressBar-style entry must hold a ProgressBar,
                                                    ' otherwise the cast throws and the remaining
                                                    ' entries are skipped.
                                                    PBar = CType(NDsp.Obj_Control, ProgressBar)
                                                    ' Exact equality fills the bar; otherwise it moves
                                                    ' one step, capped at Maximum. E.g. with Maximum 3
                                                    ' (10,000-byte file, 4,096-byte buffer), calls at
                                                    ' Offset 4,096 and 8,192 give 1 and 2, and the call
                                                    ' at 10,000 gives 3.
                                                    If ClsVal_CopyInfo.Offset = ClsVal_CopyInfo.SourceFileSize Then
                                                        PBar.Value = PBar.Maximum

                                                    Else
                                                        If PBar.Value < PBar.Maximum Then
                                                            PBar.Value += 1
                                                        End If
                                                    End If
                                                    PBar = Nothing

                                                Case CYRIBEX_DispControl_Style.ChangeText
                                                    Dim StrText As String
                                                    Dim StrSourceText As String

                                                    ' StlTextStyle starts as CopyFile_NotText, which no
                                                    ' case below handles; the text changes only if the
                                                    ' GetDisp_Text calls leave another style in it.
                                                    Dim StlTextStyle As CYRIBEX_DispControl_TextStyle = CYRIBEX_DispControl_TextStyle.CopyFile_NotText

                                                    ' Both sizes are formatted by the same entry's
                                                    ' GetDisp_Text, so copied and total amounts share
                                                    ' one format.
                                                    StrText = NDsp.GetDisp_Text(ClsVal_CopyInfo.Offset, StlTextStyle)
                                                    StrSourceText = NDsp.GetDisp_Text(ClsVal_CopyInfo.SourceFileSize, StlTextStyle)

                                                    ' Every layout is Str_SourceText, then
                                                    ' Str_AddBeforeText, then the value, then
                                                    ' Str_AddAfterText; the styles differ only in the
                                                    ' value: copied/total, total, copied, or percent.
                                                    Select Case StlTextStyle
                                                        Case CYRIBEX_DispControl_TextStyle.CopyFile_SourceSizeAndCopySize
                                                            CType(NDsp.Obj_Control, Control).Text = _
                                                                    NDsp.Str_SourceText & _
                                                                    NDsp.Str_AddBeforeText & _
                                                                    StrText & "/" & StrSourceText & _
                                                                    NDsp.Str_AddAfterText
                                                        Case CYRIBEX_DispControl_TextStyle.CopyFile_SourceSize
                                                            CType(NDsp.Obj_Control, Control).Text = _
                                                                    NDsp.Str_SourceText & _
                                                                    NDsp.Str_AddBeforeText & _
                                                                    StrSourceText & _
                                                                    NDsp.Str_AddAfterText
                                                        Case CYRIBEX_DispControl_TextStyle.CopyFile_CopySize
                                                            CType(NDsp.Obj_Control, Control).Text = _
                                                                    NDsp.Str_SourceText & _
                                                                    NDsp.Str_AddBeforeText & _
                                                                    StrText & _
                                                                    NDsp.Str_AddAfterText
                                                        ' The percentage is Offset / SourceFileSize * 100
                                                        ' truncated by Fix, e.g. 2,500 of 10,000 gives 25
                                                        ' and 9,999 of 10,000 gives 99, so 100 appears only
                                                        ' at the end; a zero-size file shows 100 directly
                                                        ' instead of dividing by zero.
                                                        Case CYRIBEX_DispControl_TextStyle.CopyFile_Parsent
                                                            CType(NDsp.Obj_Control, Control).Text = _
                                                                    NDsp.Str_SourceText & _
                                                                    NDsp.Str_AddBeforeText & _
                                                                    If(ClsVal_CopyInfo.SourceFileSize = 0, 100.0, Fix(CDbl(ClsVal_CopyInfo.Offset) / CDbl(ClsVal_CopyInfo.SourceFileSize) * 100)) & _
                                                                    NDsp.Str_AddAfterText
                                                    End Select
                                            End Select
                                    End Select
                                End If
                                NDsp = Nothing
                            Next
                        End With
                    Catch ex As Exception
                    Finally
                        ' Cleared in Finally so an exception in one update does not block every
                        ' later call.
                        BlnCls_SetControlCopyFileFlag = False
                    End Try
                End If
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Prepares the display for a new file: resets each matching bar to 0 with one step per
        ''' DataBuff-sized chunk, and sets each matching text control back to its Str_SourceText.
        ''' </summary>
        Public Sub SetControlInit_CopyFile(ByVal ClsVal_CopyInfo As CYRIBEX_CopyFileInfo)
            Dim NDsp As CYRIBEX_DispControl = Nothing
            Dim PBar As ProgressBar = Nothing
            Dim I As Integer
            Try
                ' Cleared unconditionally, so after initialisation SetControl_CopyFile is able to
                ' update again even if an earlier call left the flag set.
                BlnCls_SetControlCopyFileFlag = False
                With ClsVal_CopyInfo.Control.Control
                    For I = 0 To .Count - 1
                        NDsp = CType(.Item(I), CYRIBEX_DispControl)
                        If NDsp.Obj_Control IsNot Nothing Then
                            Select Case NDsp.Int_ControlKind
                                Case CYRIBEX_DispControl_ControlKind.CopyFolderChack, _
                                        CYRIBEX_DispControl_ControlKind.SelectCopyFolder
                                    Select Case NDsp.Int_ControlStyle
                                        Case CYRIBEX_DispControl_Style.ProgressBar
                                            PBar = CType(NDsp.Obj_Control, ProgressBar)
                                            ' Value is zeroed before Maximum changes, keeping it
                                            ' inside Minimum..Maximum while the new range is
                                            ' applied.
                                            PBar.Minimum = 0
                                            PBar.Value = 0
                                            ' SourceFileSize / DataBuff.Length is rounded by CInt
                                            ' (to nearest, ties to even), then 1 is added: 10,000
                                            ' / 4,096 ≈ 2.44 gives 3, and 12,000 / 4,096 ≈ 2.93
                                            ' gives 4. DataBuff must be set first; a missing or
                                            ' empty buffer throws, and the Catch leaves the
                                            ' remaining entries untouched.
                                            PBar.Maximum = Fix(CInt(CDbl(ClsVal_CopyInfo.SourceFileSize) / _
                                                        CDbl(ClsVal_CopyInfo.DataBuff.Length))) + 1

                                        Case CYRIBEX_DispControl_Style.ChangeText
                                            CType(NDsp.Obj_Control, Control).Text = _
                                                    NDsp.Str_SourceText
                                    End Select
                            End Select
                        End If
                        NDsp = Nothing
                    Next
                End With
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Shows a finished state without reading any size: each matching bar becomes 1 of 1, which
        ''' is full, and each text control returns to Str_SourceText. It does not touch the re-entry
        ''' guard.
        ''' </summary>
        Public Sub SetControlMax_CopyFile(ByVal ClsVal_CopyInfo As CYRIBEX_CopyFileInfo)
            Dim NDsp As CYRIBEX_DispControl = Nothing
            Dim PBar As ProgressBar = Nothing
            Dim I As Integer
            Try
                With ClsVal_CopyInfo.Control.Control
                    For I = 0 To .Count - 1
                        NDsp = CType(.Item(I), CYRIBEX_DispControl)
                        If NDsp.Obj_Control IsNot Nothing Then
                            Select Case NDsp.Int_ControlKind
                                Case CYRIBEX_DispControl_ControlKind.CopyFolderChack, _
                                        CYRIBEX_DispControl_ControlKind.SelectCopyFolder
                                    Select Case NDsp.Int_ControlStyle
                                        Case CYRIBEX_DispControl_Style.ProgressBar
                                            PBar = CType(NDsp.Obj_Control, ProgressBar)
                                            PBar.Minimum = 0
                                            PBar.Value = 0
                                            ' Value is reset to 0 before Maximum drops to 1, so an
                                            ' earlier Value above 1 is never outside the range
                                            ' when the new Maximum is applied.
                                            PBar.Maximum = 1
                                            PBar.Value = 1

                                        Case CYRIBEX_DispControl_Style.ChangeText
                                            CType(NDsp.Obj_Control, Control).Text = _
                                                    NDsp.Str_SourceText
                                    End Select
                            End Select
                        End If
                        NDsp = Nothing
                    Next
                End With
            Catch ex As Exception
            End Try
        End Sub
#End Region
    End Class
#End Region
End Class
