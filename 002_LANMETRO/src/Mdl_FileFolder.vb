Option Strict On
Option Explicit On

Imports System.IO
Imports System.Reflection

''' <summary>
''' ファイル・フォルダー共通処理（モジュール版）
''' CYRIBEXFile のインスタンスを作らずに呼ぶための関数と、TreeView/ListView 選択情報の構造体。
''' </summary>
Public Module Mdl_FileFolder

#Region "構造体"
    ''' <summary>アプリケーションの変更区分</summary>
    Public Enum CHANGE_APPLICATION_KIND
        NotChange = 0       '変更しない
        Change = 1          '変更する
    End Enum

    ''' <summary>TreeView で選択されたフォルダー 1 件</summary>
    Public Structure TREEVIEW_SELECT_FILE_INFO
        Public Str_FolderName As String             'フォルダー名
    End Structure

    ''' <summary>TreeView で選択されたフォルダー一覧（Str_FolderName 順）</summary>
    Public Structure TREEVIEW_SELECT_FOLDER_INFO
        ''' <summary>
        ''' A new structure value holds Nothing here, so the array must be created (for example with
        ''' ReDim) before any element is stored.
        ''' </summary>
        Public F_Info() As TREEVIEW_SELECT_FILE_INFO
    End Structure

    ''' <summary>ListView で選択されたアプリケーションのフォルダーとファイル</summary>
    Public Structure LISTVIEW_SELECT_APPLICATION_FILE_INFO
        Public Str_FolderName As String                             'フォルダー名
        Public Str_FileName() As String                             'ファイル名
        Public Int_ChangeApplication() As CHANGE_APPLICATION_KIND   '変更区分
        Public Int_DefaultApplication() As CHANGE_APPLICATION_KIND  '既定区分
    End Structure

    ''' <summary>ListView で選択されたアプリケーションフォルダー一覧（Str_FolderName 順）</summary>
    Public Structure LISTVIEW_SELECT_APPLICATION_FOLDE_INFO
        Public Application_Info() As LISTVIEW_SELECT_APPLICATION_FILE_INFO
    End Structure
#End Region

#Region "プログラム情報"
    ''' <summary>実行ファイルのフォルダー（最後の区切り文字なし）</summary>
    Public Function GetAppPath() As String
        ' GetDirectoryName drops the file name and leaves no trailing separator; pass the result
        ' through CheckAndSetLastMark when one is needed.
        Return Path.GetDirectoryName(Assembly.GetEntryAssembly().Location)
    End Function

    ''' <summary>実行ファイル名（拡張子なし）</summary>
    Public Function GetAppName() As String
        Return Path.GetFileNameWithoutExtension(Assembly.GetEntryAssembly().Location)
    End Function

    ''' <summary>
    ''' 共通アプリケーションデータフォルダー取得
    ''' CommonApplicationData\会社名\(プログラム名 または 製品名)\[メジャーバージョン]\[付加フォルダー]
    ''' </summary>
    ''' <param name="BlnVal_MyVersion">True=メジャーバージョンのフォルダーを付加</param>
    ''' <param name="StrVal_AddFolder">付加するフォルダー名</param>
    ''' <param name="StrVal_ProgramName">製品名の代わりに使うプログラム名（Nothing=製品名）</param>
    ''' <param name="BlnVal_CreateFolder">True=フォルダーを作成する</param>
    ''' <param name="ObjRef_Err">エラー時の例外</param>
    Public Function GetPgCommonDataFolder(ByVal BlnVal_MyVersion As Boolean, ByVal StrVal_AddFolder As String, ByVal StrVal_ProgramName As String,
                                          ByVal BlnVal_CreateFolder As Boolean, ByRef ObjRef_Err As Object) As String
        ' Starts as Nothing so that, if the first Path.Combine throws, the caller gets Nothing
        ' together with the exception; a later failure returns the path built up to that step.
        Dim StrRet_Data As String = Nothing
        Try
            Dim StrLoc_Name As String = StrVal_ProgramName
            ' An empty string is treated like Nothing and falls back to the product name.
            If String.IsNullOrEmpty(StrLoc_Name) Then
                StrLoc_Name = My.Application.Info.ProductName
            End If

            ' With no program name, major version 3 and StrVal_AddFolder "Log", the result is
            ' CommonApplicationData\CompanyName\ProductName\3\Log.
            StrRet_Data = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), My.Application.Info.CompanyName, StrLoc_Name)
            If BlnVal_MyVersion Then
                StrRet_Data = Path.Combine(StrRet_Data, My.Application.Info.Version.Major.ToString)
            End If
            If Not String.IsNullOrEmpty(StrVal_AddFolder) Then
                ' A rooted StrVal_AddFolder makes Path.Combine discard everything before it, so
                ' the result would no longer sit under the common data folder.
                StrRet_Data = Path.Combine(StrRet_Data, StrVal_AddFolder)
            End If

            If BlnVal_CreateFolder Then
                ' The Boolean that CreateFolder returns is not looked at; only an exception is
                ' reported through ObjRef_Err.
                CreateFolder(StrRet_Data)
            End If
        Catch ex As Exception
            ' ObjRef_Err is written only here, so callers must clear it before the call to tell
            ' success from an earlier error.
            ObjRef_Err = ex
        End Try
        Return StrRet_Data
    End Function
#End Region

#Region "パス文字列"
    ''' <summary>文字列の最後が指定文字でなければ付加する（"\" はこの環境の区切り文字として扱う）</summary>
    Public Function CheckAndSetLastMark(ByVal StrVal_Data As String, ByVal StrVal_Mark As String) As String
        ' Only the exact string "\" is mapped, so on Unix "\" becomes "/"; any other mark is
        ' appended as given.
        Dim StrLoc_Mark As String = If(StrVal_Mark = "\", Path.DirectorySeparatorChar.ToString, StrVal_Mark)
        If StrVal_Data Is Nothing Then StrVal_Data = ""
        ' An empty mark is never appended, because every string ends with "". Nothing as data
        ' becomes just the mark, so (Nothing, "\") gives "\".
        If Not StrVal_Data.EndsWith(StrLoc_Mark) Then StrVal_Data &= StrLoc_Mark
        Return StrVal_Data
    End Function

    ''' <summary>ファイルのフルパスからフォルダーのパスを返す</summary>
    Public Function GetFullPathFolder(ByVal StrVal_FullPathName As String) As String
        ' GetFullPath first resolves a relative name against the current directory, so "a\b.txt"
        ' run from C:\w gives C:\w\a; a root such as C:\ yields Nothing.
        Return Path.GetDirectoryName(Path.GetFullPath(StrVal_FullPathName))
    End Function

    ''' <summary>拡張子を除いたパスを返す</summary>
    Public Function GetCutExtensionName(ByVal StrVal_FileName As String) As String
        ' Only the last extension is removed, so C:\d\f.tar.gz gives C:\d\f.tar. For a bare name
        ' like f.txt, GetDirectoryName returns "" and the result is just f.
        Return Path.Combine(Path.GetDirectoryName(StrVal_FileName), Path.GetFileNameWithoutExtension(StrVal_FileName))
    End Function
#End Region

#Region "ファイル・フォルダー操作"
    ' DeleteFolder 以外は CYRIBEXFile の同名メソッドをインスタンスなしで呼ぶためのもの。

    ''' <summary>ファイルが存在するか</summary>
    Public Function IsFile(ByVal StrVal_FileName As String) As Boolean
        ' A new CYRIBEXFile is created and disposed on every call. Using disposes it even when the
        ' wrapped method throws, and that exception reaches the caller because there is no Try
        ' here.
        Using ClsLoc_File As New CYRIBEXFile
            Return ClsLoc_File.IsFile(StrVal_FileName)
        End Using
    End Function

    ''' <summary>ファイル削除（読み取り専用も削除）</summary>
    Public Function DeleteFile(ByVal StrVal_FileName As String) As Boolean
        Using ClsLoc_File As New CYRIBEXFile
            Return ClsLoc_File.DeleteFile(StrVal_FileName)
        End Using
    End Function

    ''' <summary>フォルダー作成（途中のフォルダーも作成）</summary>
    Public Function CreateFolder(ByVal StrVal_FolderName As String) As Boolean
        Using ClsLoc_File As New CYRIBEXFile
            Return ClsLoc_File.CreateFolder(StrVal_FolderName)
        End Using
    End Function

    ''' <summary>フォルダーを中身ごと削除</summary>
    Public Function DeleteFolder(ByVal StrVal_FolderName As String) As Boolean
        Try
            ' Nothing, "" and a missing folder all count as success, since there is nothing to
            ' delete.
            If Not String.IsNullOrEmpty(StrVal_FolderName) AndAlso Directory.Exists(StrVal_FolderName) Then
                ' True deletes files and subfolders recursively. When this fails, part of the
                ' contents may already be gone while False is returned.
                Directory.Delete(StrVal_FolderName, True)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>フォルダーをごみ箱へ移す</summary>
    Public Function RemoveFolder(ByVal StrVal_FolderName As String) As Boolean
        Using ClsLoc_File As New CYRIBEXFile
            Return ClsLoc_File.RemoveFolder(StrVal_FolderName)
        End Using
    End Function
#End Region

End Module
