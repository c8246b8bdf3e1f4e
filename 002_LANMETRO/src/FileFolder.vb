' Lists the files or subfolders of one directory and exposes each entry's name, path, size, times
' and attributes through index-based properties. It also wraps shell calls for file type names,
' special folder paths and shortcut files. For File and Folder, assigning Path is the one step
' that does real work: it takes a snapshot of the directory into an array and sets Count. Every
' indexed getter then reads that snapshot, so a caller sets Path first and loops from 0 to Count -
' 1. FileFolderIcon keeps the names from its last successful GetIconInfo call, and ShortCut keeps
' the shortcut loaded by File for later Name and FullPath calls.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.IO

''' <summary>
''' Holds no members of its own; the helper classes are nested inside it and declared Friend, so
''' other code in the same assembly reaches them as FileFolder.File, FileFolder.Folder,
''' FileFolder.FileFolderIcon and FileFolder.ShortCut.
''' </summary>
Public Class FileFolder

#Region "「ファイル操作」クラス"

    '---------------------------------------------------------------------------
    ' クラス：ファイル操作
    '---------------------------------------------------------------------------
    Friend Class File
        Implements IDisposable

        ''' <summary>
        ''' The path last assigned through Path, kept as given even when the directory does not
        ''' exist or listing it fails.
        ''' </summary>
        Private StrCls_FullPath As String   '現在の表示
        ''' <summary>
        ''' Number of entries in FileList, or 0 when no listing was made; apart from Dispose only
        ''' the Path setter changes it.
        ''' </summary>
        Private IntCls_FileCount As Integer ' カウント数

        ''' <summary>
        ''' Snapshot of the directory's top-level files taken when Path is set; it does not follow
        ''' later changes on disk until Path is assigned again.
        ''' </summary>
        Private FileList() As FileInfo

        '---------------------------------------------------------------------------
        ' クラス初期化処理
        '---------------------------------------------------------------------------
        Public Sub New()

        End Sub

        '---------------------------------------------------------------------------
        ' クラス終了処理
        '---------------------------------------------------------------------------
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' After this the indexed getters find no list and return their fallbacks, and Count
            ' reads 0, so the object can be reused by assigning Path again.
            FileList = Nothing
            StrCls_FullPath = Nothing
            IntCls_FileCount = 0
        End Sub

        '---------------------------------------------------------------------------
        ' フォルダの設定と取得
        '---------------------------------------------------------------------------
        Friend Property [Path]() As String
            Get
                ' Returns the stored string as it was assigned, not a normalized path.
                Path = StrCls_FullPath
            End Get

            Set(ByVal StrVal_FullPath As String)
                ' The path is stored before the existence check, so Path reads back whatever was
                ' assigned even when no listing is made.
                StrCls_FullPath = StrVal_FullPath
                ' Resetting the count first means any exit below without a successful GetFiles
                ' leaves Count at 0, matching a list of Nothing.
                IntCls_FileCount = 0

                ' Any exception from the existence check or the listing, such as access denial, is
                ' swallowed and leaves an empty state instead of reaching the caller.
                Try
                    ' フォルダの存在をチェックする
                    If System.IO.Directory.Exists(StrCls_FullPath) Then
                        ' すでにフルパス格納変数が利用されている場合
                        If FileList IsNot Nothing Then
                            ' 解放
                            FileList = Nothing
                        End If

                        ' 全てのファイルを検索する
                        Dim DirInfo As New DirectoryInfo(StrCls_FullPath)
                        ' Only files directly inside the folder are returned, with "*" matching
                        ' every name; subfolders are not listed here, Folder handles those.
                        FileList = DirInfo.GetFiles("*", SearchOption.TopDirectoryOnly)
                        ' Count is set only after GetFiles returns, so a failure inside GetFiles
                        ' leaves the 0 set above.
                        IntCls_FileCount = FileList.Length
                    Else
                        ' フルパス格納変数が利用されている場合
                        FileList = Nothing
                    End If
                Catch
                    ' The count needs no reset here because it is assigned only after a successful
                    ' listing.
                    FileList = Nothing
                End Try
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' フォルダ数の設定と取得
        '---------------------------------------------------------------------------
        Friend Property Count() As Integer
            Get
                ' Callers loop from 0 to Count - 1; Count is 0 when the path is missing or could
                ' not be listed.
                Count = IntCls_FileCount
            End Get

            Set(ByVal Value As Integer)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' ファイル名の設定と取得
        '---------------------------------------------------------------------------
        Default Friend Property Name(ByVal IntVal_Index As Integer) As String
            Get
                ' The Try turns an index outside 0 to Count - 1, or a list of Nothing, into a
                ' Nothing result instead of an exception.
                Try
                    ' Name is the file name with its extension and without the folder, for example
                    ' "report.txt".
                    Name = FileList(IntVal_Index).Name
                Catch
                    Name = Nothing
                End Try
            End Get

            Set(ByVal Str_FullPath As String)
            End Set
        End Property
        '---------------------------------------------------------------------------
        ' ファイル拡張子の設定と取得
        '---------------------------------------------------------------------------
        Friend Property Extension(ByVal IntVal_Index As Integer) As String
            Get
                Try
                    Dim StrWk_Extension As String

                    StrWk_Extension = ""
                    ' FileInfo.Extension includes the leading dot and holds only the text after
                    ' the last dot, so "archive.tar.gz" gives ".gz", and a name without a dot
                    ' gives an empty string.
                    StrWk_Extension = FileList(IntVal_Index).Extension
                    ' The checks below strip a leading dot: ".gz" becomes "gz", a lone "." becomes
                    ' "", and "" stays "".
                    If 1 <= StrWk_Extension.Length Then
                        ' Substring(0, 1) cannot fail here because the length test above
                        ' guarantees at least one character.
                        If "." = StrWk_Extension.Substring(0, 1) Then
                            If 2 <= StrWk_Extension.Length Then
                                StrWk_Extension = StrWk_Extension.Substring(1)
                            Else
                                StrWk_Extension = ""
                            End If
                        End If
                    End If

                    ' The result has no dot, unlike FileInfo.Extension, so code comparing it
                    ' against values such as ".txt" must leave the dot off.
                    Extension = StrWk_Extension
                Catch
                    ' A bad index or missing list gives an empty string here, unlike Name and
                    ' FullPath, which give Nothing.
                    Extension = ""
                End Try
            End Get

            Set(ByVal Str_FullPath As String)
            End Set
        End Property
        '---------------------------------------------------------------------------
        ' ファイルフルパスの設定と取得
        '---------------------------------------------------------------------------
        Friend Property [FullPath](ByVal IntVal_Index As Integer) As String
            Get
                Try
                    ' FullName is the absolute path including the file name.
                    FullPath = FileList(IntVal_Index).FullName
                Catch
                    ' Nothing for a bad index or a missing list.
                    FullPath = Nothing
                End Try
            End Get

            Set(ByVal Str_FullPath As String)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' ファイルサイズの設定と取得
        '---------------------------------------------------------------------------
        Friend Property [Size](ByVal IntVal_Index As Integer) As Long
            Get
                Try
                    ' Length is the file size in bytes.
                    [Size] = FileList(IntVal_Index).Length
                Catch
                    ' On failure 0 is returned, which by value alone cannot be told apart from an
                    ' empty file.
                    [Size] = 0
                End Try
            End Get

            Set(ByVal LongVal_Size As Long)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' ファイル作成時間の設定と取得
        '---------------------------------------------------------------------------
        Friend Property MakeTime(ByVal IntVal_Index As Integer) As DateTime
            Get
                Try
                    ' Creation time as FileInfo reports it, in local time.
                    MakeTime = FileList(IntVal_Index).CreationTime
                Catch
                    ' Assigning Nothing to a DateTime gives DateTime.MinValue, so callers can test
                    ' for that value to detect a failed lookup.
                    MakeTime = Nothing
                End Try
            End Get

            Set(ByVal DtmVal_CreationTime As DateTime)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' ファイル最終時間の設定と取得
        '---------------------------------------------------------------------------
        Friend Property LastTime(ByVal IntVal_Index As Integer) As DateTime
            Get
                Try
                    ' Last write time, not last access time.
                    LastTime = FileList(IntVal_Index).LastWriteTime
                Catch
                    ' Same DateTime.MinValue fallback as MakeTime.
                    LastTime = Nothing
                End Try
            End Get

            Set(ByVal DtmVal_CreationTime As DateTime)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' ファイル属性の設定と参照
        '---------------------------------------------------------------------------
        Friend Property [Attributes](ByVal IntVal_Index As Integer) As System.IO.FileAttributes
            Get
                Try
                    ' Returns the raw flag set, which may combine several values.
                    Attributes = FileList(IntVal_Index).Attributes
                Catch
                    ' 0 means no flags, so a failure reads as an entry with no attributes.
                    Attributes = 0
                End Try
            End Get

            Set(ByVal AtrVal_Attributes As System.IO.FileAttributes)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' ファイル属性の設定と参照
        '---------------------------------------------------------------------------
        Friend Property [AttributesString](ByVal IntVal_Index As Integer) As String
            Get
                ' Declared outside the Try so that the Catch can return whatever letters were
                ' appended before a failure.
                Dim WorkStr As String = ""
                ' Letters are appended in the fixed order D, R, H, S, A, C, E, one for each flag
                ' that is set; for example a read-only file with the archive bit gives "RA", and a
                ' hidden system file with the archive bit gives "HSA".
                Try
                    '次に属性を反映します。
                    If CBool(FileList(IntVal_Index).Attributes And System.IO.FileAttributes.Directory) Then
                        ' Entries from GetFiles normally have this flag clear, so file strings
                        ' usually start with one of the later letters.
                        WorkStr &= "D"
                    End If
                    '読み取り専用：1
                    If CBool(FileList(IntVal_Index).Attributes And System.IO.FileAttributes.ReadOnly) Then
                        WorkStr &= "R"
                    End If
                    '隠しファイル：2
                    If CBool(FileList(IntVal_Index).Attributes And System.IO.FileAttributes.Hidden) Then
                        WorkStr &= "H"
                    End If
                    'システム：4
                    If CBool(FileList(IntVal_Index).Attributes And System.IO.FileAttributes.System) Then
                        WorkStr &= "S"
                    End If
                    ' Archive flag, letter A.
                    If CBool(FileList(IntVal_Index).Attributes And System.IO.FileAttributes.Archive) Then
                        WorkStr &= "A"
                    End If
                    ' Compressed flag, letter C.
                    If CBool(FileList(IntVal_Index).Attributes And System.IO.FileAttributes.Compressed) Then
                        WorkStr &= "C"
                    End If
                    ' Encrypted flag, letter E.
                    If CBool(FileList(IntVal_Index).Attributes And System.IO.FileAttributes.Encrypted) Then
                        WorkStr &= "E"
                    End If
                    AttributesString = WorkStr

                Catch
                    ' For a bad index the first attribute read throws before any letter is added,
                    ' so the result is an empty string.
                    AttributesString = WorkStr
                End Try
            End Get

            Set(ByVal StrVal_AttributesString As String)
            End Set
        End Property
    End Class
#End Region

#Region "「フォルダ操作」クラス"

    '---------------------------------------------------------------------------
    ' クラス：フォルダ操作
    '---------------------------------------------------------------------------
    Friend Class Folder
        Implements IDisposable

        ''' <summary>
        ''' Path last assigned, kept even when the folder does not exist.
        ''' </summary>
        Private StrCls_FullPath As String   '現在の表示フォルダのフルパス
        ''' <summary>
        ''' Number of entries in FolderList after any filtering.
        ''' </summary>
        Private IntCls_FolderCount As Integer ' カウント数

        ''' <summary>
        ''' Snapshot of subfolders taken when Path is set, possibly reduced by the shortcut-folder
        ''' test in the Path setter.
        ''' </summary>
        Private FolderList() As DirectoryInfo
        ''' <summary>
        ''' When False, the Path setter drops folders that pass the shortcut-folder test; the flag
        ''' affects only listings made after it changes.
        ''' </summary>
        Private BlnCls_ShortCutView As Boolean

        '---------------------------------------------------------------------------
        ' クラス初期化処理
        '---------------------------------------------------------------------------
        Public Sub New()
            ' ショートカットフォルダを表示する。
            BlnCls_ShortCutView = True
        End Sub

        '---------------------------------------------------------------------------
        ' クラス終了処理
        '---------------------------------------------------------------------------
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' Clears the snapshot; ViewShortcutFolder keeps its current value.
            FolderList = Nothing
            StrCls_FullPath = Nothing
            IntCls_FolderCount = 0
        End Sub

        '-----------------------------------------------------------------------
        ' ショートカットフォルダ表示するかしないかの属性
        '-----------------------------------------------------------------------
        Friend Property ViewShortcutFolder() As Boolean
            Get
                ' Defaults to True from the constructor, so no filtering happens unless a caller
                ' turns it off before assigning Path.
                ViewShortcutFolder = BlnCls_ShortCutView
            End Get
            Set(ByVal BlnVal_ShortCutView As Boolean)
                ' Changing this does not refilter the current list; Path must be assigned again
                ' for the new setting to apply.
                BlnCls_ShortCutView = BlnVal_ShortCutView
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' フォルダの設定と取得
        '---------------------------------------------------------------------------
        Friend Property [Path](Optional ByVal IntVal_SearchOption As SearchOption = SearchOption.TopDirectoryOnly) As String
            Get
                ' The search option argument is ignored on read; only the stored path string is
                ' returned.
                Path = StrCls_FullPath
            End Get

            Set(ByVal StrVal_FullPath As String)
                ' Stored before the existence check, so the getter echoes the assigned value
                ' whatever the outcome.
                StrCls_FullPath = StrVal_FullPath
                ' Reset first so that a failed listing leaves Count at 0.
                IntCls_FolderCount = 0

                ' Errors while listing or testing folders are caught and leave FolderList as
                ' Nothing.
                Try
                    ' フォルダの存在をチェックする
                    If System.IO.Directory.Exists(StrCls_FullPath) Then
                        ' すでにフルパス格納変数が利用されている場合
                        If FolderList IsNot Nothing Then
                            ' 解放
                            FolderList = Nothing
                        End If

                        ' 全てのフォルダを検索する
                        Dim DirInfo As New DirectoryInfo(StrCls_FullPath)
                        ' This is where the property's optional argument is used: assigning
                        ' through Path(SearchOption.AllDirectories) lists every nested folder,
                        ' while the default lists only direct children.
                        FolderList = DirInfo.GetDirectories("*", IntVal_SearchOption)
                        If FolderList IsNot Nothing Then
                            ' フォルダ数を取得する
                            IntCls_FolderCount = FolderList.Length
                            ' ショートカットフォルダを表示しない場合
                            If False = BlnCls_ShortCutView Then
                                ' フォルダ数が「0」でない場合
                                If 0 <> IntCls_FolderCount Then
                                    ' Collects the folders that are kept, grown by one slot at a
                                    ' time with ReDim Preserve.
                                    Dim DIFolderList() As DirectoryInfo = Nothing
                                    Dim IntLoop As Integer
                                    ' Next free slot in DIFolderList; after the loop it is the
                                    ' number of folders kept.
                                    Dim IntIndex As Integer = 0
                                    ' A folder is dropped only when it holds target.lnk and also a
                                    ' Desktop.ini carrying the System attribute; every other
                                    ' folder is copied into DIFolderList in its original order.
                                    For IntLoop = 0 To IntCls_FolderCount - 1
                                        Dim StrFilePath As String = ""
                                        ' The paths below come from FullPath, which reads the
                                        ' FolderList just filled, with the separator appended, so
                                        ' "C:\Data\Sub" becomes "C:\Data\Sub\target.lnk"; BlnRet
                                        ' then holds whether that file exists.
                                        Dim BlnRet As Boolean = True
                                        ' ショートカットファイルの有無を確認
                                        StrFilePath = FullPath(IntLoop, System.IO.Path.DirectorySeparatorChar) & "target.lnk"
                                        BlnRet = System.IO.File.Exists(StrFilePath)
                                        ' ショートカットファイルがあった場合
                                        If True = BlnRet Then
                                            ' ファイル属性を取得
                                            Dim FIFiletarget As New FileInfo(StrFilePath)
                                            Dim FAttributestarget As FileAttributes = FIFiletarget.Attributes
                                        End If
                                        ' 設定ファイル(Desktop.ini)の有無を確認
                                        StrFilePath = FullPath(IntLoop, System.IO.Path.DirectorySeparatorChar) & "Desktop.ini"
                                        ' A missing Desktop.ini sets BlnRet to False, so the
                                        ' folder is kept whatever the target.lnk test gave.
                                        If False = System.IO.File.Exists(StrFilePath) Then
                                            BlnRet = False
                                        Else
                                            Dim FIFileDesktopini As New FileInfo(StrFilePath)
                                            ' 設定ファイルのシステムの有無を確認
                                            If System.IO.FileAttributes.System <> (FIFileDesktopini.Attributes And System.IO.FileAttributes.System) Then
                                                ' A Desktop.ini without the System attribute also
                                                ' keeps the folder; only when the attribute is
                                                ' present does BlnRet keep the target.lnk result.
                                                BlnRet = False
                                            End If
                                        End If
                                        ' ファイルがない場合
                                        If False = BlnRet Then
                                            ' 配列を拡張する。
                                            ReDim Preserve DIFolderList(IntIndex)
                                            ' フォルダ情報を設定
                                            DIFolderList(IntIndex) = FolderList(IntLoop)
                                            ' インデックスを加算する。
                                            IntIndex += 1
                                        End If
                                    Next
                                    '  フォルダ数が変わっている場合
                                    If IntIndex <> IntCls_FolderCount Then
                                        ' Reached only when at least one folder was dropped; if
                                        ' all were dropped the list becomes Nothing with a count
                                        ' of 0, the same state as a missing folder.
                                        If 0 = IntIndex Then
                                            ' フォルダリストの数が0の場合
                                            FolderList = Nothing
                                            IntCls_FolderCount = 0
                                        Else
                                            ' 配列のスイズを再設定する
                                            ReDim FolderList(IntIndex - 1)
                                            ' Copies the kept folders back in order; for example 5
                                            ' subfolders with 2 dropped leave IntIndex at 3 and
                                            ' FolderList resized to indices 0 to 2.
                                            For IntLoop = 0 To IntIndex - 1
                                                FolderList(IntLoop) = DIFolderList(IntLoop)
                                            Next
                                            ' フォルダ数を取得する
                                            IntCls_FolderCount = FolderList.Length
                                        End If
                                    End If
                                    ' When nothing was dropped, IntIndex equals the count and the
                                    ' original array is left as it was.
                                    DIFolderList = Nothing
                                End If
                            End If
                        End If
                    Else
                        ' フルパス格納変数が利用されている場合
                        FolderList = Nothing
                    End If
                Catch ex As Exception
                    ' On failure FolderList becomes Nothing, so the indexed getters return their
                    ' fallbacks.
                    FolderList = Nothing
                End Try
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' フォルダ数の設定と取得
        '---------------------------------------------------------------------------
        Friend Property Count() As Integer
            Get
                ' Reflects the filtered count when ViewShortcutFolder is False.
                Count = IntCls_FolderCount
            End Get

            Set(ByVal value As Integer)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' フォルダ名の設定と取得
        '---------------------------------------------------------------------------
        Friend Property Name(ByVal IntVal_Index As Integer) As String
            Get
                Try
                    ' Only the last path segment, for example "Sub" for "C:\Data\Sub".
                    Name = FolderList(IntVal_Index).Name
                Catch
                    Name = Nothing
                End Try
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' フォルダのフルパスを設定と取得
        '---------------------------------------------------------------------------
        Friend Property [FullPath](ByVal IntVal_Index As Integer, Optional ByVal StrVal_AddLastMark As String = "") As String
            Get
                Try
                    ' The optional suffix is appended as given, so passing the directory separator
                    ' gives a path that a file name can follow directly, as the Path setter does.
                    FullPath = FolderList(IntVal_Index).FullName & StrVal_AddLastMark
                Catch
                    ' Nothing for a bad index or a missing list; the suffix is not returned on its
                    ' own.
                    FullPath = Nothing
                End Try
            End Get
            Set(ByVal value As String)
            End Set
        End Property

        '-----------------------------------------------------------------------
        ' フォルダ作成日時を取得
        '-----------------------------------------------------------------------
        Friend Property MakeTime(ByVal IntVal_Index As Integer) As DateTime
            Get
                Try
                    ' Creation time in local time.
                    MakeTime = FolderList(IntVal_Index).CreationTime
                Catch
                    ' DateTime.MinValue when the lookup fails.
                    MakeTime = Nothing
                End Try
            End Get

            Set(ByVal value As Date)
            End Set
        End Property

        '-----------------------------------------------------------------------
        ' フォルダ最終日時を取得
        '-----------------------------------------------------------------------
        Friend Property LastTime(ByVal IntVal_Index As Integer) As DateTime
            Get
                Try
                    ' Last write time of the folder entry.
                    LastTime = FolderList(IntVal_Index).LastWriteTime
                Catch
                    LastTime = Nothing
                End Try
            End Get

            Set(ByVal value As Date)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' フォルダの属性を設定と取得
        '---------------------------------------------------------------------------
        Friend Property [Attributes](ByVal IntVal_Index As Integer) As System.IO.FileAttributes
            Get
                Try
                    ' Raw flag set of the folder.
                    Attributes = FolderList(IntVal_Index).Attributes
                Catch
                    ' 0 means no flags are set.
                    Attributes = 0
                End Try
            End Get
            Set(ByVal value As System.IO.FileAttributes)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' フォルダの属性を設定と取得
        '---------------------------------------------------------------------------
        Friend Property [AttributesString](ByVal IntVal_Index As Integer) As String
            Get
                ' Declared before the Try so that letters appended before a failure are still
                ' returned.
                Dim WorkStr As String = ""
                ' Same letter order as the file version; a directory has the Directory flag set,
                ' so a hidden system folder reads "DHS".
                Try
                    '次に属性を反映します。
                    If CBool(FolderList(IntVal_Index).Attributes And System.IO.FileAttributes.Directory) Then
                        WorkStr &= "D"
                    End If
                    '読み取り専用：1
                    If CBool(FolderList(IntVal_Index).Attributes And System.IO.FileAttributes.ReadOnly) Then
                        WorkStr &= "R"
                    End If
                    '隠しファイル：2
                    If CBool(FolderList(IntVal_Index).Attributes And System.IO.FileAttributes.Hidden) Then
                        WorkStr &= "H"
                    End If
                    'システム：4
                    If CBool(FolderList(IntVal_Index).Attributes And System.IO.FileAttributes.System) Then
                        WorkStr &= "S"
                    End If
                    If CBool(FolderList(IntVal_Index).Attributes And System.IO.FileAttributes.Archive) Then
                        WorkStr &= "A"
                    End If
                    If CBool(FolderList(IntVal_Index).Attributes And System.IO.FileAttributes.Compressed) Then
                        WorkStr &= "C"
                    End If
                    If CBool(FolderList(IntVal_Index).Attributes And System.IO.FileAttributes.Encrypted) Then
                        WorkStr &= "E"
                    End If
                    AttributesString = WorkStr
                Catch
                    ' Empty for a bad index, because the first attribute read throws.
                    AttributesString = WorkStr
                End Try
            End Get
            Set(ByVal value As String)
            End Set
        End Property

    End Class
#End Region

#Region "「アイコン操作」クラス"

    '---------------------------------------------------------------------------
    ' クラス：アイコン操作
    '---------------------------------------------------------------------------
    Friend Class FileFolderIcon
        Implements IDisposable

#Region "Windowsアイコン取得 API 定義"
        '---------------------------------------------------------------------------
        ' Windowsアイコン取得 API 定義
        '---------------------------------------------------------------------------
        Private Const MAX_PATH As Integer = 260
        ''' <summary>
        ''' The field order and fixed string sizes have to match the native structure, because
        ''' SHGetFileInfo writes into it directly and receives its size from Marshal.SizeOf.
        ''' </summary>
        Private Structure SHFILEINFO
            Dim hIcon As IntPtr                    ' : シェル オブジェクトのハンドル。
            Dim iIcon As Integer                ' : アイコンのインデックス。
            Dim dwAttributes As Integer        ' : オブジェクトの属性。
            ''' <summary>
            ''' Marshaled as an inline buffer of MAX_PATH characters; longer names are cut off at
            ''' that length.
            ''' </summary>
            <MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, _
              SizeConst:=MAX_PATH)> Public szDisplayName As String   ' : ディスプレイ名(またはパス名)。
            ''' <summary>
            ''' Inline buffer of 80 characters for the file type description.
            ''' </summary>
            <MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, _
              SizeConst:=80)> Public szTypeName As String            ' : ファイルの種類を記述した文字列。
        End Structure

        ''' <summary>
        ''' A Declare without a charset keyword marshals strings as ANSI, so the path and the
        ''' structure's string buffers use the ANSI form.
        ''' </summary>
        Private Declare Function SHGetFileInfo Lib "shell32.dll" _
                                            Alias "SHGetFileInfo" _
                                            (ByVal pszPath As String _
                                            , ByVal dwFileAttributes As Integer _
                                            , ByRef psfi As SHFILEINFO _
                                            , ByVal cbFileInfo As Integer _
                                            , ByVal uFlags As Integer _
                                            ) As IntPtr
        ''' <summary>
        ''' These flags are combined with Or into uFlags; GetIconInfo always adds SHGFI_TYPENAME to
        ''' whatever the caller passes.
        ''' </summary>
        Friend Const SHGFI_ICON As Integer = &H100
        Friend Const SHGFI_LARGEICON As Integer = &H0                ' : 大きいサイズのアイコン
        Friend Const SHGFI_SMALLICON As Integer = &H1                ' : 小さいサイズのアイコン
        Friend Const SHGFI_OPENICON As Integer = &H2                 ' : 開いたフォルダのアイコンを取得
        Friend Const SHGFI_DISPLAYNAME As Integer = &H200            'pszDisplayNameが要求される
        Friend Const SHGFI_TYPENAME As Integer = &H400               'pszTypeNameが要求される
        Friend Const SHGFI_ATTRIBUTES As Integer = &H800
        Friend Const SHGFI_ICONLOCATION As Integer = &H1000         'iIconが要求される
        Friend Const SHGFI_EXETYPE As Integer = &H2000               '戻り値が要求される
        Friend Const SHGFI_SYSICONINDEX As Integer = &H4000          'システムイメージリスト・インデックスが要求される
        Friend Const SHGFI_LINKOVERLAY As Integer = &H8000          'オーバーレイされる
        Friend Const SHGFI_SELECTED As Integer = &H10000             'アイコンが選択される
        Friend Const SHGFI_SHELLICONSIZE As Integer = &H4
        Friend Const SHGFI_PIDL As Integer = &H8                     'pszPathがPIDLを指定する
        Friend Const SHGFI_USEFILEATTRIBUTES As Integer = &H10       'ファイルがアクセスされない

        ''' <summary>
        ''' Drawing flags for extracting icons from an image list, as taken by ImageList_GetIcon.
        ''' </summary>
        Friend Const ILD_NORMAL As Integer = &H0               ' : 通常のアイコンを描画する
        Friend Const ILD_TRANSPARENT As Integer = &H1          ' : 背景色を透明にして描画する
        Friend Const ILD_BLEND25 As Integer = &H2
        Friend Const ILD_SELECTED As Integer = &H4
        ''' <summary>
        ''' Has the same value as ILD_SELECTED, so once combined the two cannot be told apart.
        ''' </summary>
        Friend Const ILD_FOCUS As Integer = &H4
        Friend Const ILD_MASK As Integer = &H10
        Friend Const ILD_IMAGE As Integer = &H20
        Friend Const ILD_ROP As Integer = &H40
        Friend Const ILD_OVERLAYMASK As Integer = &HF00

        ''' <summary>
        ''' Releases an icon handle such as one returned when SHGFI_ICON is requested; the garbage
        ''' collector does not free such handles.
        ''' </summary>
        Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Integer

        '---------------------------------------------------------------------------
        '	アイコンを取得する
        '---------------------------------------------------------------------------
        Private myIcon As Icon = Nothing
        ''' <summary>
        ''' Type name from the last successful GetIconInfo call; it stays Nothing until a call
        ''' succeeds.
        ''' </summary>
        Private myTypeName As String = Nothing
        ''' <summary>
        ''' Display name from the last successful GetIconInfo call; the API fills it only when the
        ''' caller's flags include SHGFI_DISPLAYNAME.
        ''' </summary>
        Private myDisplayName As String = Nothing
        ''' <summary>
        ''' Handle that GethIcon returns; it starts at zero.
        ''' </summary>
        Private MyhIcon As IntPtr = 0

        '---------------------------------------------------------------------------
        ' アイコンを任意の大きさにする
        '---------------------------------------------------------------------------
        Private Declare Function SHGetFileInfoIntPath Lib "shell32.dll" Alias "SHGetFileInfo" _
            (ByVal pszPath As IntPtr, _
             ByVal dwFileAttributes As Integer, _
             ByRef psfi As SHFILEINFO, _
             ByVal cbFileInfo As Integer, _
             ByVal uFlags As Integer) As IntPtr

        ''' <summary>
        ''' Extracts an icon handle from an image list by index; the caller owns the returned
        ''' handle.
        ''' </summary>
        Private Declare Function ImageList_GetIcon Lib "comctl32.dll" (ByVal himl As IntPtr, ByVal i As Integer, ByVal flags As Integer) As IntPtr

        Private Declare Function GetDesktopWindow Lib "user32" () As Integer

#End Region

        Friend Sub New()

        End Sub
        '---------------------------------------------------------------------------
        ' クラス終了処理
        '---------------------------------------------------------------------------
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' An Icon wraps an unmanaged handle, so it is disposed here rather than left for
            ' finalization.
            If myIcon IsNot Nothing Then
                myIcon.Dispose()
                myIcon = Nothing
            End If
            ' With these cleared, GetDisplayName and GetTypeName return Nothing until GetIconInfo
            ' succeeds again.
            myDisplayName = Nothing
            myTypeName = Nothing
        End Sub

        Friend ReadOnly Property GethIcon() As IntPtr
            Get
                GethIcon = MyhIcon
            End Get
        End Property

        '---------------------------------------------------------------------------
        ' パスからアイコンを取得
        '---------------------------------------------------------------------------
        Default Friend Property [GetIcon](ByVal StrVal_FullPath As String, Optional ByVal IntVal_GetIconInfo As Integer = 0) As Icon
            Get
            End Get
            Set(ByVal value As Icon)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' パスからアイコンを取得
        '---------------------------------------------------------------------------
        Friend WriteOnly Property GetSmallIcon(ByVal StrVal_FullPath As String, Optional ByVal IntVal_GetIconInfo As Integer = 0) As Icon
            Set(ByVal value As Icon)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' 特殊フォルダ内容をテキストで取得
        '---------------------------------------------------------------------------
        Friend WriteOnly Property GetSpecialFolderInfo(ByVal CSIDLVal_SpecialFolderNo As CSIDL, Optional ByVal IntVal_GetIconInfo As Integer = 0) As String
            Set(ByVal value As String)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' 特殊フォルダのアイコンを取得(小さいアイコン)
        '---------------------------------------------------------------------------
        Friend WriteOnly Property GetSpecialFolderIcon(ByVal CSIDLVal_SpecialFolderNo As CSIDL, Optional ByVal IntVal_GetIconInfo As Integer = 0) As Icon
            Set(ByVal value As Icon)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' 特殊フォルダのアイコンを取得(大きいアイコン)
        '---------------------------------------------------------------------------
        Friend WriteOnly Property GetSpecialFolderLargeIcon(ByVal CSIDLVal_SpecialFolderNo As CSIDL, Optional ByVal IntVal_GetIconInfo As Integer = 0) As Icon
            Set(ByVal value As Icon)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' ドライブのアイコンを取得
        '---------------------------------------------------------------------------
        Friend WriteOnly Property GetDriveIcon(ByVal StrVal_FullPath As String, Optional ByVal IntVal_GetIconInfo As Integer = 0) As Icon
            Set(ByVal value As Icon)
            End Set
        End Property

        '---------------------------------------------------------------------------
        ' 取得した名前
        '---------------------------------------------------------------------------
        Friend Property GetDisplayName() As String
            Get
                ' Value from the most recent successful GetIconInfo; a failed call leaves the
                ' previous name in place.
                GetDisplayName = myDisplayName
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        Friend Property GetTypeName() As String
            Get
                ' Type name from the most recent successful GetIconInfo, under the same rule as
                ' the display name.
                GetTypeName = myTypeName
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        '---------------------------------------------------------------------------
        ' アイコンを取得する
        '---------------------------------------------------------------------------
        Friend Sub GetIconInfo(ByVal StrVal_FullPath As String, _
                              Optional ByVal IntVal_GetIconInfo As Integer = 0)
            ' Every exception, including marshaling errors, is swallowed, so callers can detect a
            ' failure only because the stored names stay unchanged.
            Try
                Dim BlnRet As Boolean = False
                BlnRet = False
                ' The path must name an existing file or directory; anything else, including
                ' Nothing or an empty string, leaves the stored names untouched.
                If IO.File.Exists(StrVal_FullPath) Then
                    BlnRet = True
                ElseIf IO.Directory.Exists(StrVal_FullPath) Then
                    BlnRet = True
                End If
                If True = BlnRet Then
                    Dim htmpIcon As IntPtr = Nothing
                    Dim uFlags As Integer
                    Dim sfi As New SHFILEINFO
                    ' SHGFI_TYPENAME is always requested; for example a caller passing
                    ' SHGFI_DISPLAYNAME (&H200) gives uFlags = &H600, which asks for both names.
                    uFlags = SHGFI_TYPENAME Or IntVal_GetIconInfo
                    ' Marshal.SizeOf gives the native size of the structure, which the API
                    ' requires as cbFileInfo.
                    htmpIcon = SHGetFileInfo(StrVal_FullPath, 0, sfi, System.Runtime.InteropServices.Marshal.SizeOf(sfi), uFlags)
                    ' Unless SHGFI_EXETYPE or SHGFI_SYSICONINDEX is requested, a nonzero return
                    ' means success, so a zero result leaves the stored names as they were.
                    If Not htmpIcon.Equals(IntPtr.Zero) Then
                        ' Both fields are overwritten together, even when the flags asked only for
                        ' the type name.
                        myDisplayName = sfi.szDisplayName
                        myTypeName = sfi.szTypeName
                    End If
                End If

            Catch ex As Exception

            End Try
        End Sub

        '---------------------------------------------------------------------------
        '特殊フォルダの内容をテキストで取得する
        '---------------------------------------------------------------------------
        Friend Enum CSIDL
            ''' <summary>
            ''' Each unassigned member is one more than the one before it, so INTERNET is 1 and
            ''' MYVIDEO is 14; these numbers are passed unchanged to the native folder lookup.
            ''' </summary>
            DESKTOP = 0
            INTERNET
            PROGRAMS
            CONTROLS
            PRINTERS
            PERSONAL
            FAVORITES
            STARTUP
            RECENT
            SENDTO
            BITBUCKET
            STARTMENU
            MYDOCUMENTS
            MYMUSIC
            MYVIDEO
            ''' <summary>
            ''' The explicit 16 skips 15; counting on from it gives DRIVES 17 through HISTORY 34.
            ''' </summary>
            DESKTOPDIRECTORY = 16
            DRIVES
            NETWORK
            NETHOOD
            FONTS
            TEMPLATES
            COMMON_STARTMENU
            COMMON_PROGRAMS
            COMMON_STARTUP
            COMMON_DESKTOPDIRECTORY
            APPDATA
            PRINTHOOD
            LOCAL_APPDATA
            ALTSTARTUP
            COMMON_ALTSTARTUP
            COMMON_FAVORITES
            INTERNET_CACHE
            COOKIES
            HISTORY
            ''' <summary>
            ''' The explicit 36 skips 35, so SYSTEM is 37 and PROFILE is 40.
            ''' </summary>
            WINDOWS = 36
            SYSTEM
            PROGRAM_FILES
            MYPICTURES
            PROFILE
            ''' <summary>
            ''' Jumps to 48, so CONNECTIONS is 49.
            ''' </summary>
            ADMINTOOLS = 48
            CONNECTIONS
        End Enum

        ''' <summary>
        ''' One fixed buffer of MAX_PATH characters that the native call fills with a folder path.
        ''' </summary>
        Private Structure SPFOLDERNAME
            <MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, _
              SizeConst:=MAX_PATH)> Public szFolderName As String
        End Structure

        ''' <summary>
        ''' Returns a PIDL through ppidl, which the caller must free with CoTaskMemFree.
        ''' </summary>
        Private Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal hwndOwner As Integer, _
                                                                                      ByVal nFolder As Integer, _
                                                                                      ByRef ppidl As IntPtr) As Integer

        ''' <summary>
        ''' Frees memory from the shell's task allocator, such as a PIDL returned by
        ''' SHGetSpecialFolderLocation.
        ''' </summary>
        Private Declare Function CoTaskMemFree Lib "ole32.dll" (ByVal pv As IntPtr) As Integer

        ''' <summary>
        ''' Fills the structure's buffer with the folder path for the given number;
        ''' GetSpecialFolderPath does not examine the integer it returns.
        ''' </summary>
        Private Declare Function GetShellFolderPath Lib "NSDFFG.dll" (ByVal lFolder As Integer, _
                                                                                   ByRef sFolder As SPFOLDERNAME) As Integer


        ''' <summary>
        ''' The enum value is passed to the native call as its underlying integer.
        ''' </summary>
        Friend Function GetSpecialFolderPath(ByVal CSIDLVal_SpecialFolderNo As CSIDL) As String
            ' The default result is MAX_PATH null characters, so if the call throws, the caller
            ' receives that string rather than an empty one.
            Dim strPath As String = New String(vbNullChar, MAX_PATH)
            Try
                Dim udtSF As SPFOLDERNAME
                ' Fills the buffer with spaces beforehand so that the structure carries a full
                ' MAX_PATH string into the call.
                udtSF.szFolderName = Space(MAX_PATH)
                ' The result comes back through the ByRef structure, not through the return value.
                GetShellFolderPath(CSIDLVal_SpecialFolderNo, udtSF)
                ' Whatever the buffer holds after the call becomes the result.
                strPath = udtSF.szFolderName
            Catch ex As Exception

            End Try
            Return strPath
        End Function
    End Class

#End Region

#Region "「ショートカットファイル操作」クラス"
    '---------------------------------------------------------------------------
    ' クラス：ショートカットファイル操作
    '---------------------------------------------------------------------------
    Friend Class ShortCut
        Implements IDisposable

        ''' <summary>
        ''' Path of the shortcut file loaded through File, or an empty string when the last assigned
        ''' file did not exist.
        ''' </summary>
        Private Str_File As String
        ''' <summary>
        ''' Late-bound shell automation object created from the "Wscript.Shell" ProgID; calls on
        ''' these Object fields are resolved at run time, which requires Option Strict Off.
        ''' </summary>
        Private ObjCls_Shell As Object
        ''' <summary>
        ''' Shortcut object that the Create setter uses to write a new shortcut.
        ''' </summary>
        Private ObjCls_ShortCut As Object
        ''' <summary>
        ''' Shortcut object loaded by the File setter and read by FullPath.
        ''' </summary>
        Private ObjCls_Link As Object

        '---------------------------------------------------------------------------
        ' 初期処理
        '---------------------------------------------------------------------------
        Friend Sub New()
            ' With all three references empty, Name and FullPath return "" until File or Create
            ' assigns them.
            ObjCls_Shell = Nothing
            ObjCls_Link = Nothing
            ObjCls_ShortCut = Nothing
        End Sub

        '---------------------------------------------------------------------------
        ' 終了処理
        '---------------------------------------------------------------------------
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            ' Dropping the references leaves the COM objects to be released when their wrappers
            ' are collected.
            ObjCls_Shell = Nothing
            ObjCls_Link = Nothing
            ObjCls_ShortCut = Nothing
        End Sub

        '---------------------------------------------------------------------------
        '	ショートカットを作成する
        '---------------------------------------------------------------------------
        Friend Property [Create](Optional ByVal StrVal_TargetPath As String = "", Optional ByVal StrVal_Description As String = "") As String
            Get
                ' ファイル名を返す
                Create = Str_File
            End Get
            Set(ByVal Value As String)
                ' Each assignment creates a fresh shell object that replaces any previous one.
                ObjCls_Shell = CreateObject("Wscript.Shell")

                ' Value is the path of the .lnk file to write; the properties set below take
                ' effect on disk only when save runs.
                ObjCls_ShortCut = ObjCls_Shell.createShortcut(Value)
                ObjCls_ShortCut.Description = StrVal_Description
                ObjCls_ShortCut.TargetPath = StrVal_TargetPath
                ' This setter has no Try, so failures from the late-bound calls, such as an
                ' invalid path, reach the caller.
                ObjCls_ShortCut.save()
            End Set

        End Property
        '--------------------------------------------------------------------
        ' ショートカットファイル
        '--------------------------------------------------------------------
        Friend Property File() As String
            Get
                ' ファイル名を返す
                File = Str_File
            End Get
            Set(ByVal StrVal_File As String)
                ' Stored first, then reset to "" below when the file does not exist.
                Str_File = StrVal_File
                ' Only an existing file is loaded; calling CreateShortcut on an existing .lnk path
                ' reads its current settings.
                If True = System.IO.File.Exists(Str_File) Then
                    ObjCls_Shell = CreateObject("Wscript.Shell")
                    ' FullPath reads ObjCls_Link, while Name needs only ObjCls_Shell.
                    ObjCls_Link = ObjCls_Shell.CreateShortcut(Str_File)
                    ' Return skips the reset below, so the assigned path is kept.
                    Return
                End If
                ' A missing file leaves Str_File empty, so File reads back an empty string.
                Str_File = ""
            End Set
        End Property

        '-----------------------------------------------------------------------------
        ' 名前
        '-----------------------------------------------------------------------------
        Friend Function Name() As String
            ' Defaults to "" so that a missing shell object or any error gives an empty result.
            Name = ""
            Try
                ' Returns the file part of Str_File, for example "Tool.lnk" for
                ' "C:\Links\Tool.lnk".
                If Not (ObjCls_Shell Is Nothing) Then
                    ' ファイル名を返す
                    Name = System.IO.Path.GetFileName(Str_File)
                End If
            Catch ex As Exception

            End Try
        End Function

        '-----------------------------------------------------------------------------
        ' フルパス
        '-----------------------------------------------------------------------------
        Friend Function FullPath() As String
            ' Defaults to "" when no shortcut is loaded or the late-bound call fails.
            FullPath = ""
            Try
                ' TargetPath is the path the shortcut points to, not the path of the .lnk file
                ' itself.
                If Not (ObjCls_Link Is Nothing) Then
                    ' ファイル名を返す
                    FullPath = ObjCls_Link.TargetPath
                End If
            Catch ex As Exception

            End Try
        End Function

    End Class
#End Region

End Class
