' Holds the system name and the data-folder flags shared across the program, and builds a per-user
' data folder path from the system name.
Option Strict Off
Option Explicit On 

Module Mdl_CYRIBEXSystemCommon
    ' *************************************************************************************************
    '   共通使用関数/変数の宣言
    '
    '   (注意)変更される場合には事前にSE部の承認が必要。
    '
    ' *************************************************************************************************

    ' ===================================================================================
    '   システム共通変数定義
    '
    ' ===================================================================================
    '
    ' ----------------------------------------------------------------------
    '   システム一般定数定義
    ' ----------------------------------------------------------------------
    '
    ' システム名
    Friend CstClsStr_SystemName As String = "EXCELファイル同一画像調査ツール"
    '
    ' データサーバ上のデータファイル保存フォルダ
    Friend BlnCls_SystemServerDataFolderMyData As Boolean = True        ' データフォルダ使用フラグ
    '
    ' データフォルダ共通のフラグセット
    Friend BlnCls_DataFolder_SelectDirect As Boolean = True

    ''' <summary>
    ''' Joins ApplicationData, a fixed folder, the system name and StrVal_AddFolder with the path
    ''' separator and ends the result in a separator; e.g. "Log" gives ...\&lt;system name&gt;\Log\.
    ''' The folder is only named, never created here, and Nothing is returned if the base folder
    ''' lookup throws.
    ''' </summary>
    Friend Function Get_MyDataFolder(Optional StrVal_AddFolder As String = Nothing) As String
        Get_MyDataFolder = Nothing

        Try
            ' ベースフォルダ
            Get_MyDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)

            '会社名、自順部所名
            Get_MyDataFolder &= System.IO.Path.DirectorySeparatorChar & "ZENVAVEX"

            ' システム名
            Get_MyDataFolder &= System.IO.Path.DirectorySeparatorChar & CstClsStr_SystemName
            ' An omitted StrVal_AddFolder concatenates as an empty string, so the path already
            ' ends in the separator and the check below adds none.
            Get_MyDataFolder &= System.IO.Path.DirectorySeparatorChar & StrVal_AddFolder

            ' 最後に\が無ければ追加
            If Get_MyDataFolder.EndsWith(System.IO.Path.DirectorySeparatorChar) = False Then
                Get_MyDataFolder &= System.IO.Path.DirectorySeparatorChar
            End If

        Catch ex As Exception

        End Try

    End Function

End Module
