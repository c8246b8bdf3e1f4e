' Gathers file-system helpers in one disposable class: existence checks with path-length limits,
' loading an image into a copy detached from its stream, reading and changing attributes,
' splitting and rebuilding path and file names, locating the assembly that holds this code, and
' joining folder names or time stamps onto paths. It also holds the fields and events shared by
' the background file-list, folder-list and file/folder-count runs, and Dispose uses them to ask a
' run to stop and to detach its handlers. Most helpers pass the name through GetRunFileName or
' GetRunFolderName before touching the disk. Each helper catches and discards its own exceptions
' and reports failure through its return value: False, Nothing, Normal or the input unchanged.
Imports System.IO
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Partial Public Class CYRIBEXFile
    Implements IDisposable

    ''' <summary>
    ''' Search-pattern separator, a single vertical bar; the file/folder-count region keeps its own
    ''' field with the same value, so the two can be changed apart.
    ''' </summary>
    Private StrCls_SearchPatterndelimiter As String = "|"

#Region "メモリ開放　IDisposable Support"

    ''' <summary>
    ''' Tears down both background listings and swallows any exception so disposal itself never
    ''' throws.
    ''' </summary>
    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        Try
            ' Passing -1 makes each helper's For loop run zero times (0 To -1), so Dispose neither
            ' polls nor sleeps; it goes straight to detaching the event handlers.
            Me.GetFileList_Dispose(-1)
            Me.GetFolderList_Dispose(-1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Polls the file-list run state up to IntVal_CheckCount + 1 times, setting the stop flag and
    ''' sleeping 100 ms on each poll that finds it Running; a count of 2 waits at most 300 ms.
    ''' </summary>
    Private Sub GetFileList_Dispose(ByVal IntVal_CheckCount As Integer)
        Try
            For I As Integer = 0 To IntVal_CheckCount
                ' Once the run state is seen as anything other than Running, the async result is
                ' dropped and the method ends.
                If Me.IsGetFileRunning <> CYRIBEX_File_Run_Style.Running Then
                    Me.Cls_GetFileListAr = Nothing
                    ' Exit Try leaves the whole Try block, so the handler removals below run only
                    ' when the loop ends without finding the run idle: every poll saw Running, or
                    ' the count was negative.
                    Exit Try
                Else
                    '   中断指示
                    Me.StopGetFileList = True
                    ' The pause gives the worker time to see StopGetFileList before the state is
                    ' read again.
                    Threading.Thread.Sleep(100)
                End If
            Next
            '   イベント開放
            Me.RemoveHandler_Event_GetFileListOneAdd()
            Me.RemoveHandler_Event_GetFileListOneFolderEnd()
            Me.RemoveHandler_Event_GetFileListOneAllFolderEnd()
            Me.RemoveHandler_Event_GetFileListEnd()
            ' Drops the async result so no stale run handle outlives this step.
            Me.Cls_GetFileListAr = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same polling as the file-list helper, against the folder-list run state and stop flag, but
    ''' it keeps no async result to clear.
    ''' </summary>
    Private Sub GetFolderList_Dispose(ByVal IntVal_CheckCount As Integer)
        Try
            For I As Integer = 0 To IntVal_CheckCount
                If Me.IsGetFolderRunning <> CYRIBEX_File_Run_Style.Running Then
                    ' As in the file-list helper, Exit Try skips the handler removals whenever the
                    ' run is found idle.
                    Exit Try
                Else
                    '   中断指示
                    Me.StopGetFolderList = True
                    Threading.Thread.Sleep(100)
                End If
            Next
            '   イベント開放
            Me.RemoveHandler_Event_GetFolderListOneAdd()
            Me.RemoveHandler_Event_GetFolderListEnd()
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "ドライブ情報取得"
    ''' <summary>
    ''' Drive information is stored and returned as given; nothing here fills it in.
    ''' </summary>
    Dim Cls_DriveInfo As CYRIBEXDriveInfo = Nothing
    Property DriveInfo() As CYRIBEXDriveInfo
        Get
            Return Me.Cls_DriveInfo
        End Get
        Set(value As CYRIBEXDriveInfo)
            Me.Cls_DriveInfo = value
        End Set
    End Property
#End Region

#Region "ファイル一覧"
    Public Cls_FileInfo As ArrayList
    Public Cls_SFileInfo As SortedList
    ''' <summary>
    ''' Async handle of the file-list run; GetFileList_Dispose sets it to Nothing when the run is
    ''' seen idle or after the handlers are detached.
    ''' </summary>
    Public Cls_GetFileListAr As IAsyncResult = Nothing
    ''' <summary>
    ''' Defaults to Ordinal, so name comparisons are exact and case-sensitive unless a caller
    ''' changes it.
    ''' </summary>
    Public IntCls_StringComparison As StringComparison = StringComparison.Ordinal
    ''' <summary>
    ''' The size and date filters are both off by default, with style and kind values of 0, a size
    ''' of 1024, and start and end dates set to the day the instance is created, because field
    ''' initializers run at construction.
    ''' </summary>
    Public BlnCls_GetFileList_SelectFileSize As Boolean = False
    Public IntCls_GetFileList_SelectFileSize_Style As Integer = 0
    Public IntCls_GetFileList_SelectFileSize_Size As Integer = 1024
    Public BlnCls_GetFileList_GetDate As Boolean = False
    Public IntCls_GetFileList_GetDate_Kind As Integer = 0
    Public IntCls_GetFileList_GetDate_Style As Integer = 0
    Public IntCls_GetFileList_GetDate_Style_Month As Integer = 1
    Public IntCls_GetFileList_GetDate_Style_Day As Integer = 1
    Public DateCls_GetFileList_GetDate_Style_StartYMD As Date = Date.Today
    Public DateCls_GetFileList_GetDate_Style_EndYMD As Date = Date.Today
    Public ObjCls_Sender As Object = Nothing
    ''' <summary>
    ''' Begins as NotRunning; Dispose reads the run state through IsGetFileRunning to decide whether
    ''' to keep waiting.
    ''' </summary>
    Private IntCls_GetFileListRun As CYRIBEX_File_Run_Style = CYRIBEX_File_Run_Style.NotRunning
    Private IntCls_GetFileList_SortStyle As CYRIBEX_FileList_Sort_Style = CYRIBEX_FileList_Sort_Style.UnKnown
    Private IntCls_GetFileList_SortType As CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE = CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
    ''' <summary>
    ''' Stop request for the file-list run; GetFileList_Dispose sets it through the StopGetFileList
    ''' property.
    ''' </summary>
    Private BlnCls_StopGetFileList As Boolean = False
    Public Event Event_GetFileListOneAdd As FileListEventHandler
    Public Event Event_GetFileListOneFolderEnd As FileListEventHandler
    Public Event Event_GetFileListOneAllFolderEnd As FileListEventHandler
    Public Event Event_GetFileListEnd As FileListEventHandler
    Private IntCls_Instance_Event_GetFileListOneAdd As FileListEventHandler = Nothing
    Private IntCls_Instance_Event_GetFileListOneFolderEnd As FileListEventHandler = Nothing
    Private IntCls_Instance_Event_GetFileListOneAllFolderEnd As FileListEventHandler = Nothing
    Private IntCls_Instance_Event_GetFileListEnd As FileListEventHandler = Nothing
#End Region

#Region "フォルダ一覧"
    Public Cls_FolderInfo As ArrayList
    Public Cls_SFolderInfo As SortedList
    Private IntCls_GetFolderList_SortStyle As CYRIBEX_FolderList_Sort_Style = CYRIBEX_FolderList_Sort_Style.UnKnown
    Private IntCls_GetFolderList_SortType As CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE = CYRIBEX_FILE_SEARCH_DATA_INFO.CYRIBEX_FILE_SEARCH_SORT_STYLE.FullPathName
    Private BlnCls_GetFolderList_SubFolderClassNoCheck As Boolean = False
    Private IntCls_GetFolderList_SubFolderClassNo As Integer = 0
    ''' <summary>
    ''' Stored as a plain Integer starting at 0, while the file-list and count runs use the
    ''' run-style enum.
    ''' </summary>
    Private IntCls_GetFolderListRun As Integer = 0
    ''' <summary>
    ''' Stop request for the folder-list run; GetFolderList_Dispose sets it through the
    ''' StopGetFolderList property.
    ''' </summary>
    Private BlnCls_StopGetFolderList As Boolean = False
    Public Event Event_GetFolderListOneAdd As FileListEventHandler
    Public Event Event_GetFolderListEnd As FileListEventHandler
    Private IntCls_Instance_Event_GetFolderListOneAdd As FileListEventHandler = Nothing
    Private IntCls_Instance_Event_GetFolderListEnd As FileListEventHandler = Nothing
#End Region

#Region "ファイル・フォルダ数"
    ''' <summary>
    ''' File/folder-count run state, separate from the list runs so a count can run on its own.
    ''' </summary>
    Private IntCls_GetFileFolderCountRun As CYRIBEX_File_Run_Style = CYRIBEX_File_Run_Style.NotRunning
    Private BlnCls_StopGetFileFolderCount As Boolean = False
    Private StrCls_SearchPatterndelimiter_FileFolderCount As String = "|"
    ''' <summary>
    ''' Public totals of files and folders for the count run.
    ''' </summary>
    Public IntCls_GetFileFolderCount_FileCount As Integer
    Public IntCls_GetFileFolderCount_FolderCount As Integer
    Public Event Event_GetFileFolderCountOneAdd As FileFolderCountEventHandler
    Public Event Event_GetFileFolderCountOneFolderEnd As FileFolderCountEventHandler
    Public Event Event_GetFileFolderCountEnd As FileFolderCountEventHandler
    Private IntCls_Instance_Event_GetFileFolderCountOneAdd As FileFolderCountEventHandler = Nothing
    Private IntCls_Instance_Event_GetFileFolderCountOneFolderEnd As FileFolderCountEventHandler = Nothing
    Private IntCls_Instance_Event_GetFileFolderCountEnd As FileFolderCountEventHandler = Nothing
#End Region

#Region "ファイル比較"
    Public Event Event_FileComparerOneCheck As FileComparerEventHandler
#End Region

#Region "API"
    ''' <summary>
    ''' C runtime memcmp on two byte arrays; it returns 0 when the first count bytes match and a
    ''' negative or positive value otherwise. Cdecl matches that library's calling convention, and
    ''' both arrays must hold at least count bytes.
    ''' </summary>
    <DllImport("msvcrt.dll", EntryPoint:="memcmp", CallingConvention:=CallingConvention.Cdecl)>
    Private Shared Function memcmp(ByVal b1 As Byte(), ByVal b2 As Byte(), ByVal count As UIntPtr) As Integer
    End Function

    ''' <summary>
    ''' Closes a search handle opened by the Win32 FindFirstFile family; it returns False on
    ''' failure, and SetLastError lets Marshal.GetLastWin32Error read the reason.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="FindClose", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function FindClose(ByVal hFindFile As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Returns the low 32 bits of the on-disk size and puts the high bits in lpFileSizeHigh, so
    ''' size = high × 4294967296 + low read as unsigned; for example high 1 and low 0 give
    ''' 4294967296. A low part of 2^31 or more comes back negative as Integer.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="GetCompressedFileSizeW", ExactSpelling:=True, CharSet:=CharSet.Unicode, SetLastError:=True)>
    Private Shared Function GetCompressedFileSizeW(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpFileName As String, ByRef lpFileSizeHigh As Integer) As Integer
    End Function

    ''' <summary>
    ''' Reads one INI key into the string passed as lpReturnedString, so the caller must pre-size
    ''' that string and pass an nSize no larger than its length; the result is the number of
    ''' characters copied.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GetPrivateProfileString", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GetPrivateProfileString(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpDefault As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As String, ByVal nSize As UInteger, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As UInteger
    End Function

    ''' <summary>
    ''' Reads a whole INI section as key=value entries, each ending in a null character, with an
    ''' extra null after the last one.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="GetPrivateProfileSection", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GetPrivateProfileSection(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpReturnedString As String, ByVal nSize As UInteger, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As UInteger
    End Function

    ''' <summary>
    ''' Replaces the whole INI section with the null-separated key=value entries given; a nonzero
    ''' result means success.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="WritePrivateProfileSection", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function WritePrivateProfileSection(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpAppName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As UInteger
    End Function

    ''' <summary>
    ''' Writes one INI key; per the Win32 contract, a Nothing key name deletes the section and a
    ''' Nothing value deletes the key.
    ''' </summary>
    <DllImport("kernel32", EntryPoint:="WritePrivateProfileString", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function WritePrivateProfileString(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpKeyName As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String, <MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String) As UInteger
    End Function
#End Region

#Region "ファイル・フォルダの存在しているか確認するコード"
    ''' <summary>
    ''' Returns True only for an existing file: null or empty names, names over the length limit,
    ''' directories and any exception all give False.
    ''' </summary>
    Public Function IsFile(ByVal StrVal_FileName As String) As Boolean
        Dim BlnRet_Code As Boolean = False
        Try
            If Not String.IsNullOrEmpty(StrVal_FileName) Then
                '   ファイルがあるか調べる
                Dim StrWork_RunFileName As String = Me.GetRunFileName(StrVal_FileName)
                ' 260 is the classic Windows MAX_PATH; a 261-character name returns False without
                ' touching the disk, even if the file exists.
                If StrWork_RunFileName.Length <= 260 Then
                    BlnRet_Code = File.Exists(StrWork_RunFileName)
                End If
            End If
        Catch ex As Exception
        End Try
        Return BlnRet_Code
    End Function

    ''' <summary>
    ''' Folder counterpart of IsFile, with the same False results for empty, too-long or failing
    ''' input.
    ''' </summary>
    Public Function IsFolder(ByVal StrVal_FolderName As String) As Boolean
        Dim BlnRet_Code As Boolean = False
        Try
            If Not String.IsNullOrEmpty(StrVal_FolderName) Then
                '   フォルダがあるか調べる
                Dim StrWork_RunFolderName As String = Me.GetRunFolderName(StrVal_FolderName)
                ' 248 is the directory-name limit that older .NET path checks enforced, so a
                ' longer folder name gives False without a disk check.
                If StrWork_RunFolderName.Length <= 248 Then
                    BlnRet_Code = Directory.Exists(StrWork_RunFolderName)
                End If
            End If
        Catch ex As Exception
        End Try
        Return BlnRet_Code
    End Function '   Public Function IsFolder(ByVal StrVal_FolderName As String) As Boolean
#End Region
#Region "画像読込"
    ''' <summary>
    ''' Returns True and sets ClsRef_Img only when loading succeeds; on any failure ClsRef_Img is
    ''' left as it was. The caller owns the returned image.
    ''' </summary>
    Public Function ReadImageFile(ByVal StrVal_FileName As String, ByRef ClsRef_Img As Image) As Boolean
        Dim BlnRet_Code As Boolean = False
        Try
            If Me.IsFile(StrVal_FileName) Then
                ' The existence check uses the GetRunFileName form, but the stream opens the name
                ' exactly as given.
                Using fs = New FileStream(StrVal_FileName, FileMode.Open, FileAccess.Read)
                    ' An image built from a stream needs that stream for its whole life, so a
                    ' clone is taken and the original is disposed while the stream is still open.
                    Using ClsWork_Img As Image = Image.FromStream(fs)
                        ClsRef_Img = CType(ClsWork_Img.Clone(), Image)
                    End Using
                    '   閉じる
                    fs.Close()
                End Using
                BlnRet_Code = True
            End If
        Catch ex As Exception
        End Try
        Return BlnRet_Code
    End Function
#End Region
#Region "属性取得"
    ''' <summary>
    ''' Any failure returns FileAttribute.Normal, so a caller cannot tell an error from a file that
    ''' carries no attribute bits.
    ''' </summary>
    Public Function GetAttributes(ByVal StrVal_FileName As String) As FileAttribute
        Dim Rnt_Code As FileAttribute = FileAttribute.Normal
        Try
            Dim StrWork_RunFileName As String = Me.GetRunFileName(StrVal_FileName)
            Dim FileAttrib As New FileInfo(StrWork_RunFileName)
            ' The bits are copied as numbers: ReadOnly 1, Hidden 2, System 4, Directory 16 and
            ' Archive 32 mean the same in both enums, while the IO Normal flag (128) has no named
            ' VB member and the VB Normal used as the fallback is 0.
            Rnt_Code = CType(FileAttrib.Attributes, FileAttribute)
        Catch ex As Exception
        End Try
        Return Rnt_Code
    End Function

    ''' <summary>
    ''' True means the attribute write did not throw; the whole attribute set is replaced by Val_FA.
    ''' </summary>
    Public Function SetAttributes(ByVal StrVal_FileName As String, ByVal Val_FA As FileAttribute) As Boolean
        Dim BlnRet_Code As Boolean = False
        Try
            Dim StrWork_RunFileName As String = Me.GetRunFileName(StrVal_FileName)
            Dim FileAttrib As New FileInfo(StrWork_RunFileName)
            FileAttrib.Attributes = CType(Val_FA, FileAttributes)
            BlnRet_Code = True
        Catch ex As Exception
        End Try
        Return BlnRet_Code
    End Function

    ''' <summary>
    ''' Clears only the ReadOnly bit and leaves the rest. For example 33 (ReadOnly + Archive)
    ''' becomes 32; if GetAttributes fails it returns 0, the test below fails and nothing is
    ''' written.
    ''' </summary>
    Public Sub RemovedReadOnlyAttributes(ByVal StrVal_FileName As String)
        Try
            Dim Val_FA As FileAttribute = Me.GetAttributes(StrVal_FileName)
            If (Val_FA And FileAttribute.ReadOnly) <> 0 Then
                ' Xor is applied only after the bit is known to be set, so here it clears the bit
                ' and never sets it.
                Val_FA = Val_FA Xor FileAttribute.ReadOnly
                Me.SetAttributes(StrVal_FileName, Val_FA)
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "解体"
    ''' <summary>
    ''' ファイルをパス、フォルダ名、拡張子名に分解する
    ''' </summary>
    ''' <param name="StrRef_Path"></param>
    ''' <param name="StrRef_FileName"></param>
    ''' <param name="StrRef_ExeName"></param>
    ''' <remarks></remarks>    
    Public Function DecompositionFileName(ByVal StrVal_FullPath As String, ByRef StrRef_Path As String, ByRef StrRef_FileName As String, ByRef StrRef_ExeName As String) As Boolean
        Dim BlnRet_Code As Boolean = False
        Try
            ' A null or empty path sets all three outputs to Nothing and still returns True.
            If String.IsNullOrEmpty(StrVal_FullPath) = True Then
                '   フルパス未設定
                StrRef_Path = Nothing
                StrRef_FileName = Nothing
                StrRef_ExeName = Nothing
            Else
                '   フルパス設定あり
                Dim ClsWork_FileInfo As New FileInfo(StrVal_FullPath)
                ' Example: "C:\a\b.tar.gz" gives Path "C:\a", FileName "b.tar" and ExeName "gz".
                StrRef_Path = ClsWork_FileInfo.DirectoryName
                StrRef_FileName = ClsWork_FileInfo.Name
                '   拡張子名を削除
                If Not String.IsNullOrEmpty(StrRef_FileName) Then
                    ' Only the last dot counts, so just the final extension is removed; a name
                    ' like ".config" leaves an empty FileName.
                    Dim IntWork_Point As Integer = StrRef_FileName.LastIndexOf("."c)
                    If IntWork_Point <> -1 Then
                        StrRef_FileName = StrRef_FileName.Substring(0, IntWork_Point)
                    End If
                End If
                '   拡張子名取得
                StrRef_ExeName = ClsWork_FileInfo.Extension
                If Not String.IsNullOrEmpty(StrRef_ExeName) Then
                    ' FileInfo.Extension includes the dot, which is dropped here so ExeName is the
                    ' bare extension.
                    If StrRef_ExeName.Substring(0, 1) = "." Then
                        StrRef_ExeName = StrRef_ExeName.Substring(1)
                    End If
                End If
                '   
                ClsWork_FileInfo = Nothing
            End If
            BlnRet_Code = True
        Catch ex As Exception
        End Try
        Return BlnRet_Code
    End Function
#End Region
#Region "使用できるファイル名なのか調べるコード"
    ''' <summary>
    ''' Returns True only when the name is non-empty and holds none of the platform's invalid
    ''' file-name characters; in search mode "*" and "?" are allowed so wildcard patterns pass.
    ''' </summary>
    Public Function IsUseOkFileName(ByVal StrVal_FileName As String, ByVal BlnVal_SearchString As Boolean) As Boolean
        Dim BlnRet_Code As Boolean = False
        Try
            If Not String.IsNullOrEmpty(StrVal_FileName) Then
                If BlnVal_SearchString Then
                    For Each ChrItem As Char In Path.GetInvalidFileNameChars
                        If ChrItem = "*"c Then Continue For
                        If ChrItem = "?"c Then Continue For
                        ' Exit Try skips the True assignment below, so the first bad character
                        ' decides the result.
                        If StrVal_FileName.IndexOf(ChrItem) <> -1 Then Exit Try '   ignore
                    Next
                Else
                    For Each ChrItem As Char In Path.GetInvalidFileNameChars
                        If StrVal_FileName.IndexOf(ChrItem) <> -1 Then Exit Try '   ignore
                    Next
                End If
                BlnRet_Code = True
            End If
        Catch ex As Exception
        End Try
        Return BlnRet_Code
    End Function
#End Region
#Region "使用できるパス名なのか調べるコード"
    ''' <summary>
    ''' Path version of IsUseOkFileName using the platform's invalid path characters; "*" and "?"
    ''' are skipped in search mode when that list contains them.
    ''' </summary>
    Public Function IsUseOkPathName(ByVal StrVal_Path As String, ByVal BlnVal_SearchString As Boolean) As Boolean
        Dim BlnRet_Code As Boolean = False
        Try
            If Not String.IsNullOrEmpty(StrVal_Path) Then
                If BlnVal_SearchString Then
                    For Each ChrItem As Char In Path.GetInvalidPathChars
                        If ChrItem = "*"c Then Continue For
                        If ChrItem = "?"c Then Continue For
                        If StrVal_Path.IndexOf(ChrItem) <> -1 Then Exit Try '   ignore
                    Next
                Else
                    For Each ChrItem As Char In Path.GetInvalidPathChars
                        If StrVal_Path.IndexOf(ChrItem) <> -1 Then Exit Try '   ignore
                    Next
                End If
                BlnRet_Code = True
            End If
        Catch ex As Exception
        End Try
        Return BlnRet_Code
    End Function
#End Region
#Region "自分の情報"
    ''' <summary>
    ''' Builds the path of the assembly holding this code with its extension swapped:
    ''' "C:\app\tool.exe" with "ini" gives "C:\app\tool.ini", and an empty extension gives
    ''' "C:\app\tool" with no dot.
    ''' </summary>
    Public Function GetMyFullPathAndChengeExtension(ByVal StrVal_ExtensionName As String) As String
        Dim StrRet_Name As String = Nothing
        Try
            Dim ClsWork_FileInfo As New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            StrRet_Name = ClsWork_FileInfo.DirectoryName & Path.DirectorySeparatorChar & Left(ClsWork_FileInfo.Name, ClsWork_FileInfo.Name.Length - ClsWork_FileInfo.Extension.Length)
            If Not String.IsNullOrEmpty(StrVal_ExtensionName) Then
                StrRet_Name &= "." & StrVal_ExtensionName
            End If
        Catch ex As Exception
        End Try
        Return StrRet_Name
    End Function

    ''' <summary>
    ''' Name of the assembly holding this code without its extension, for example "tool" for
    ''' "tool.exe"; Nothing on failure.
    ''' </summary>
    Public Function GetMyExeName() As String
        Dim BytRet_Code As String = Nothing
        Try
            Dim ClsWork_FileInfo As New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            BytRet_Code = Left(ClsWork_FileInfo.Name, ClsWork_FileInfo.Name.Length - ClsWork_FileInfo.Extension.Length)
        Catch ex As Exception
        End Try
        Return BytRet_Code
    End Function

    ''' <summary>
    ''' Directory holding that assembly, with no trailing separator; Nothing on failure.
    ''' </summary>
    Public Function GetMyPath() As String
        Dim StrRet_Path As String = Nothing
        Try
            Dim ClsWork_FileInfo As New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            StrRet_Path = ClsWork_FileInfo.DirectoryName
        Catch ex As Exception
        End Try
        Return StrRet_Path
    End Function
#End Region
#Region "パス及びフォルダー名を連結するコード"
    ''' <summary>
    ''' パス及びフォルダー名を連結するコード（引数の名前_yMdHHMMSS形式）
    ''' </summary>
    ''' <param name="StrVal_Path"></param>
    ''' <returns></returns>
    Public Function AddFolder_yMdHHMMSS(ByVal StrVal_Path As String) As String
        ' The one-argument form uses the 24-hour stamp that the name gives.
        Return Me.AddFolder_yMdHHMMSS(StrVal_Path, True)
    End Function
    ''' <summary>
    ''' Appends a time stamp folder to the path. True gives 24-hour "HH" and False 12-hour "hh" with
    ''' no AM/PM, so 2:05:09 PM yields ...140509 or ...020509, and morning and afternoon can
    ''' collide.
    ''' </summary>
    Public Function AddFolder_yMdHHMMSS(ByVal StrVal_Path As String, ByVal BlnVal_24 As Boolean) As String
        Dim StrRet_PathFolder As String = StrVal_Path
        ' The thread culture is saved first so the Finally block can restore it even when
        ' formatting throws.
        Dim Cls_CultureInfo As System.Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture '   
        Try
            '   ｶﾚﾝﾄﾁｬｰを変更して、月を英語（標準）変換を防ぐ
            Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
            '   
            '   お尻にファイル区切り文字が無ければ追加
            If Not StrRet_PathFolder.EndsWith(Path.DirectorySeparatorChar) Then
                ' A path of Nothing throws at EndsWith, so Nothing is returned; an empty path
                ' gives the separator followed by the stamp.
                StrRet_PathFolder &= Path.DirectorySeparatorChar
            End If
            If BlnVal_24 Then
                ' The stamp is formatted under the invariant culture, so its digits follow the
                ' Gregorian calendar whatever the user's culture is.
                StrRet_PathFolder &= Format(Now, "yyyyMMddHHmmss")
            Else
                StrRet_PathFolder &= Format(Now, "yyyyMMddhhmmss")
            End If
        Catch ex As Exception
        Finally
            '   元に戻す
            Threading.Thread.CurrentThread.CurrentCulture = Cls_CultureInfo
        End Try
        Return StrRet_PathFolder
    End Function
    ''' <summary>
    ''' パス及びフォルダー名を連結するコード
    ''' </summary>
    ''' <param name="StrVal_Path"></param>
    ''' <param name="StrVal_FolderName"></param>
    ''' <returns></returns>
    Public Function AddFolder(ByVal StrVal_Path As String, ByVal StrVal_FolderName As String) As String
        ' Adds a separator only when neither side has one: "C:\a" + "b" gives "C:\a\b", while
        ' "C:\a\" + "\b" keeps both and gives "C:\a\\b". A Nothing folder name with a path that
        ' has no trailing separator throws at StartsWith and returns the path unchanged.
        Dim StrRet_PathFolder As String = StrVal_Path
        Dim Cls_CultureInfo As System.Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture '   
        Try
            '   ｶﾚﾝﾄﾁｬｰを変更して、月を英語（標準）変換を防ぐ
            Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.InvariantCulture
            '   
            '   お尻にファイル区切り文字が無ければ追加
            If Not StrRet_PathFolder.EndsWith(Path.DirectorySeparatorChar) Then
                If Not StrVal_FolderName.StartsWith(Path.DirectorySeparatorChar) Then
                    StrRet_PathFolder &= Path.DirectorySeparatorChar
                End If
            End If
            StrRet_PathFolder &= StrVal_FolderName
        Catch ex As Exception
        Finally
            '   元に戻す
            Threading.Thread.CurrentThread.CurrentCulture = Cls_CultureInfo
        End Try
        Return StrRet_PathFolder
    End Function
#End Region
#Region "取得"
    ''' <summary>
    ''' フルパス名のフォルダー（計算するとフォルダーになる）のパス名を取得する
    ''' </summary>
    ''' <param name="StrVal_FullPathName">フルパス</param>
    ''' <param name="BlnVal_LastSeparatorChar">最後のパスディメンタを追加？</param>
    ''' <returns>戻り値はパスのみ</returns>
    ''' <remarks></remarks>
    Public Function GetFolderPathName(ByVal StrVal_FullPathName As String, ByVal BlnVal_LastSeparatorChar As Boolean) As String
        ' Resolves a name to an existing folder: a file gives its parent, a folder gives itself,
        ' otherwise the parent is used only if that folder exists. When none is found, the result
        ' stays Nothing, the separator step throws, and Nothing is returned.
        Dim StrRet_Path As String = Nothing
        Try
            '   調べ物
            Dim StrWork_FilePath As String = StrVal_FullPathName
            If Me.IsFile(StrWork_FilePath) Then
                '   ファイルがあった場合の処理
                Dim IntWork_Pos As Integer = StrWork_FilePath.LastIndexOf(Path.DirectorySeparatorChar)
                ' Cuts at the last separator of the name as given; "C:\a\b.txt" gives "C:\a".
                StrRet_Path = StrWork_FilePath.Substring(0, IntWork_Pos)
            ElseIf Me.IsFolder(StrWork_FilePath) Then
                '   フォルダーがあった場合の処理
                StrRet_Path = StrWork_FilePath
            Else
                '   ない場合（一番後ろがパス区切り文字ならまだいるかもしれない）
                Dim IntWork_Pos As Integer = StrWork_FilePath.LastIndexOf(Path.DirectorySeparatorChar)
                ' A name with no separator gives LastIndexOf -1, and Substring(0, -1) throws, so
                ' the method returns Nothing.
                Dim StrWork_Path As String = StrWork_FilePath.Substring(0, IntWork_Pos)
                If Me.IsFolder(StrWork_Path) Then
                    '   フォルダーは存在している
                    StrRet_Path = StrWork_Path
                End If
            End If
            '   
            If BlnVal_LastSeparatorChar Then
                ' Normalises the trailing separator; with False, a drive root "C:\" becomes "C:".
                If Not StrRet_Path.EndsWith(Path.DirectorySeparatorChar) Then
                    StrRet_Path &= Path.DirectorySeparatorChar
                End If
            Else
                If StrRet_Path.EndsWith(Path.DirectorySeparatorChar) Then
                    StrRet_Path = StrRet_Path.Substring(0, StrRet_Path.Length - 1)
                End If
            End If
        Catch ex As Exception
        End Try
        Return StrRet_Path
    End Function

    ''' <summary>
    ''' ファイル名からベース名のみ取得する
    ''' </summary>
    ''' <param name="StrVal_FileName">ファイル名</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function GetFileNameOnly(ByVal StrVal_FileName As String) As String
        ' File name without its final extension: "b.tar.gz" gives "b.tar".
        Dim StrRet_Name As String = Nothing
        Try
            Dim StrWork_RunFileName As String = Me.GetRunFileName(StrVal_FileName)
            Dim ClsWork_FileInfo As New FileInfo(StrWork_RunFileName)
            StrRet_Name = ClsWork_FileInfo.Name.Substring(0, ClsWork_FileInfo.Name.Length - ClsWork_FileInfo.Extension.Length)
            '   
            ClsWork_FileInfo = Nothing
        Catch ex As Exception
        End Try
        Return StrRet_Name
    End Function

    ''' <summary>
    ''' File name including its extension, taken from the GetRunFileName form of the input.
    ''' </summary>
    Friend Function GetFileName(ByVal StrVal_FileName As String) As String
        Dim StrRet_Name As String = Nothing
        Try
            Dim StrWork_RunFileName As String = Me.GetRunFileName(StrVal_FileName)
            Dim ClsWork_FileInfo As New FileInfo(StrWork_RunFileName)
            StrRet_Name = ClsWork_FileInfo.Name
        Catch ex As Exception
        End Try
        Return StrRet_Name
    End Function

    ''' <summary>
    ''' The extension keeps its leading dot (".gz"), unlike the ExeName output of
    ''' DecompositionFileName.
    ''' </summary>
    Friend Function GetExtension(ByVal StrVal_FileName As String) As String
        Dim StrRet_Name As String = Nothing
        Try
            Dim StrWork_RunFileName As String = Me.GetRunFileName(StrVal_FileName)
            Dim ClsWork_FileInfo As New FileInfo(StrWork_RunFileName)
            StrRet_Name = ClsWork_FileInfo.Extension
        Catch ex As Exception
        End Try
        Return StrRet_Name
    End Function

    ''' <summary>
    ''' Swaps or removes the final extension, working on the GetRunFileName form; only an exception
    ''' returns the input as given. "C:\a\b.txt" with "csv" gives "C:\a\b.csv", and with "" gives
    ''' "C:\a\b".
    ''' </summary>
    Friend Function ChangeExName(ByVal StrVal_FileName As String, ByVal StrVal_ExName As String) As String
        Dim StrRet_Name As String = StrVal_FileName
        Try
            Dim StrWork_RunFileName As String = Me.GetRunFileName(StrVal_FileName)
            Dim IntWork_Pos As Integer = StrWork_RunFileName.LastIndexOf("."c)
            If IntWork_Pos <> -1 Then
                ' A separator after the last dot means the dot belongs to a folder name, so the
                ' extension is appended instead: "C:\v1.2\readme" with "txt" gives
                ' "C:\v1.2\readme.txt".
                If StrWork_RunFileName.IndexOf(Path.DirectorySeparatorChar, IntWork_Pos) <> -1 Then
                    '   パスに拡張子があった場合
                    StrRet_Name = StrWork_RunFileName & "." & StrVal_ExName
                Else
                    StrRet_Name = StrWork_RunFileName.Substring(0, IntWork_Pos)
                    If Not String.IsNullOrEmpty(StrVal_ExName) Then
                        StrRet_Name &= "." & StrVal_ExName
                    End If
                End If
            Else
                ' No dot at all: the extension is appended, and with an empty one the name is
                ' returned as is.
                StrRet_Name = StrWork_RunFileName
                If Not String.IsNullOrEmpty(StrVal_ExName) Then
                    StrRet_Name &= "." & StrVal_ExName
                End If
            End If
        Catch ex As Exception
        End Try
        Return StrRet_Name
    End Function
    ''' <summary>
    ''' フルパス名のフォルダー名（ファイル名）部分を除いたフォルダ―名を取得する（ファイルも対応やフォルダーの存在は不問とする）
    ''' </summary>
    ''' <param name="StrVal_FullPathName">調べるパス</param>
    ''' <param name="BlnVal_LastSeparatorChar">True:最後が半角の\、False:最後には半角の\は付与しない</param>
    ''' <returns>パス部分のみ</returns>
    ''' <remarks></remarks>
    Public Function GetFolderPath(ByVal StrVal_FullPathName As String, Optional ByVal BlnVal_LastSeparatorChar As Boolean = False) As String
        ' Unlike GetFolderPathName, this checks only for a folder and otherwise trims text.
        ' "C:\a\b.txt" gives "C:\a", a bare "b.txt" comes back unchanged, and Nothing input throws
        ' at LastIndexOf so Nothing is returned.
        Dim StrRet_Path As String = Nothing
        Try
            '   調べ物
            Dim StrWork_FilePath As String = StrVal_FullPathName
            '   まず、フォルダーがあるか調べる（取り掛かりでフォルダー方探しに来ている場合も考えられるため）
            If Me.IsFolder(StrWork_FilePath) Then
                '   フォルダーはあった
                StrRet_Path = StrWork_FilePath
            Else
                Dim IntWork_Pos As Integer = StrWork_FilePath.LastIndexOf(Path.DirectorySeparatorChar)
                ' No separator at all means no parent can be cut, so the whole input is kept.
                If IntWork_Pos <> -1 Then
                    StrRet_Path = StrWork_FilePath.Substring(0, IntWork_Pos)
                Else
                    '   フルパスではない可能性（ファイルの引き渡しの可能性が高)
                    StrRet_Path = StrWork_FilePath
                End If
            End If
            '   
            If BlnVal_LastSeparatorChar Then
                ' Adds or removes one trailing separator to match the flag.
                If Not StrRet_Path.EndsWith(Path.DirectorySeparatorChar) Then
                    StrRet_Path &= Path.DirectorySeparatorChar
                End If
            Else
                If StrRet_Path.EndsWith(Path.DirectorySeparatorChar) Then
                    StrRet_Path = StrRet_Path.Substring(0, StrRet_Path.Length - 1)
                End If
            End If
        Catch ex As Exception
        End Try
        Return StrRet_Path
    End Function

    ''' <summary>
    ''' フルパス名の最後のパス名を削除する
    ''' </summary>
    ''' <param name="StrVal_FullPathName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CutLastPath(ByVal StrVal_FullPathName As String) As String
        ' Drops the last segment, ignoring one trailing separator: "C:\a\b\" gives "C:\a", and
        ' "C:\" becomes "C:" and then has no separator left, so "C:" is returned.
        Dim StrRet_Path As String = Nothing
        Try
            '   調べ物
            Dim StrWork_Path As String = StrVal_FullPathName
            '   対処　\が最後なら削除
            If StrWork_Path.EndsWith(Path.DirectorySeparatorChar) Then
                '   最後が\なので削除
                StrWork_Path = StrWork_Path.Substring(0, StrWork_Path.Length - 1)
            End If
            '   
            Dim IntWork_Pos As Integer = StrWork_Path.LastIndexOf(Path.DirectorySeparatorChar)
            ' Only the last separator is used, so exactly one level is removed per call.
            If IntWork_Pos <> -1 Then
                StrRet_Path = StrWork_Path.Substring(0, IntWork_Pos)
            Else
                '   フルパスではない可能性（ファイルの引き渡しの可能性が高)
                StrRet_Path = StrWork_Path
            End If
        Catch ex As Exception
        End Try
        Return StrRet_Path
    End Function
#End Region

End Class
