' Path utilities for CYRIBEXFile: replacing characters that cannot appear in a name, resolving a
' path to its full form and through a .lnk shortcut, and reading a file's logical size or its
' on-disk compressed size. ChangeOriginalName passes the result of Path.GetFullPath into
' GetTargetPath. GetTargetPath, GetFileSize and GetCompressedFileSize each pass their input
' through GetRunFileName before touching the file system. Every method catches and discards
' exceptions, so a failure shows up only as a default return value: the input path, Nothing, or
' -1.
Imports System.IO
Partial Public Class CYRIBEXFile

#Region "ユーティリティメソッド "
    ''' <summary>
    ''' ファイル名に使用できない文字を変更えるメソッド
    ''' </summary>
    ''' <param name="StrVal_Path">対象のパス名</param>
    ''' <param name="CharVal_Chage">使用する変更されるキャラクター</param>
    ''' <returns>使用できない文字を変換されたパス名</returns>
    ''' <remarks>ドライブを含む全体を指定可能</remarks>
    Public Function ChangeUsedFileName(ByVal StrVal_Path As String, ByVal CharVal_Chage As Char) As String
        ChangeUsedFileName = Nothing
        Try
            ChangeUsedFileName = StrVal_Path
            ' The path is split at the last separator. The tail is checked against invalid
            ' file-name characters and the head against invalid path characters, because the two
            ' sets differ. With no separator, the whole string is treated as the directory part.
            Dim IntLoc_At As Integer = ChangeUsedFileName.LastIndexOf(Path.DirectorySeparatorChar)
            Dim StrLoc_PathName As String = Nothing
            Dim StrLoc_FileName As String = Nothing
            If IntLoc_At <> -1 Then
                StrLoc_PathName = ChangeUsedFileName.Substring(0, IntLoc_At)
                StrLoc_FileName = ChangeUsedFileName.Substring(IntLoc_At + 1)
            Else
                StrLoc_PathName = ChangeUsedFileName
            End If
            ' Example with '_': 'C:\dir\a?b' gives the file part 'a?b', which becomes 'a_b', and
            ' the result 'C:\dir\a_b'. A path ending in a separator has an empty file part, so the
            ' rejoined result has no trailing separator.
            If Not String.IsNullOrEmpty(StrLoc_FileName) Then
                For Each CharLoc_NotUsed As Char In Path.GetInvalidFileNameChars
                    StrLoc_FileName = StrLoc_FileName.Replace(CharLoc_NotUsed, CharVal_Chage)
                Next
            End If

            If Not String.IsNullOrEmpty(StrLoc_PathName) Then
                For Each CharLoc_NotUsed As Char In Path.GetInvalidPathChars
                    StrLoc_PathName = StrLoc_PathName.Replace(CharLoc_NotUsed, CharVal_Chage)
                Next
            End If

            ChangeUsedFileName = StrLoc_PathName
            If Not String.IsNullOrEmpty(StrLoc_FileName) Then
                ChangeUsedFileName &= Path.DirectorySeparatorChar & StrLoc_FileName
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' 同じファイルを指すパスが同じ文字列になるよう、フルパスにしてショートカットをリンク先にしたパス名を返す
    ''' </summary>
    ''' <param name="StrVal_Path">対象のパス名</param>
    ''' <returns>元のパス名（エラー時は引数のまま）</returns>
    Public Function ChangeOriginalName(ByVal StrVal_Path As String) As String
        ChangeOriginalName = StrVal_Path
        Try
            ' If GetFullPath throws, the result stays the unmodified input assigned above.
            ChangeOriginalName = GetTargetPath(Path.GetFullPath(StrVal_Path))
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' リンクされているパス名を返す
    ''' </summary>
    ''' <param name="StrVal_FilePath">対象のパス名</param>
    ''' <returns>ショートカットの場合リンク先のパス名</returns>
    ''' <remarks></remarks>
    Public Function GetTargetPath(ByVal StrVal_FilePath As String) As String
        Dim StrLoc_Work As String = StrVal_FilePath
        GetTargetPath = StrLoc_Work
        Try
            ' Only the extension of the GetRunFileName result is examined. When that file is not a
            ' shortcut, the original argument is returned, not the GetRunFileName result.
            Dim StrLoc_FullFolderName As String = GetRunFileName(StrVal_FilePath)
            Dim FLoc_FileInfo As New FileInfo(StrLoc_FullFolderName)
            If Not String.IsNullOrEmpty(FLoc_FileInfo.Extension) Then
                Select Case FLoc_FileInfo.Extension.ToUpper
                    Case ".LNK", "LNK"
                        ' Using disposes the shortcut object right after its target path is read.
                        Using LnkLoc_ShortCut As New CYRIBEXShortCut
                            LnkLoc_ShortCut.File = FLoc_FileInfo.FullName
                            GetTargetPath = LnkLoc_ShortCut.TargetFullPath
                        End Using
                End Select
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' ファイルのサイズを返す
    ''' </summary>
    ''' <param name="StrVal_FileName">対象のパス名</param>
    ''' <returns>ファイルのバイトサイズ -1はエラー</returns>
    ''' <remarks></remarks>
    Public Function GetFileSize(ByVal StrVal_FileName As String) As Long
        GetFileSize = -1
        Try
            Dim StrLoc_FullFolderName As String = GetRunFileName(StrVal_FileName)
            ' Paths longer than 260 characters return -1 without querying the file system, and so
            ' does a file that does not exist.
            If StrLoc_FullFolderName.Length <= 260 Then
                Dim FLoc_FileInfo As New FileInfo(StrLoc_FullFolderName)
                If Not FLoc_FileInfo.Exists Then
                Else
                    GetFileSize = FLoc_FileInfo.Length
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' ファイルのディスク上の圧縮後サイズを返す
    ''' </summary>
    ''' <param name="StrVal_FileName">対象のパス名</param>
    ''' <returns>ファイルのバイトサイズ -1はエラー</returns>
    ''' <remarks></remarks>
    Public Function GetCompressedFileSize(ByVal StrVal_FileName As String) As Long
        '********************************************
        '** 共通項目の設定
        '********************************************
        GetCompressedFileSize = -1

        Try
            Dim StrLoc_FullFolderName As String = GetRunFileName(StrVal_FileName)

            Dim IntLoc_WK As Integer = 0
            ' GetCompressedFileSizeW returns the low 32 bits of the size and writes the high 32
            ' bits into IntLoc_WK.
            Dim IntLoc_Low As Integer = GetCompressedFileSizeW(StrLoc_FullFolderName, IntLoc_WK)
            ' INVALID_FILE_SIZE (-1 here) with an error code set means the call failed.
            If IntLoc_Low = -1 AndAlso System.Runtime.InteropServices.Marshal.GetLastWin32Error() <> 0 Then Return -1


            Try

                ' The low half goes into bytes 0–3 and the high half into bytes 4–7, then
                ' ConvertInt64 reads all eight bytes. For a 5 GiB file (0x140000000), low is
                ' 0x40000000 and high is 1.
                Dim BinLoc_Int64_8byte(7) As Byte

                SetInt32DataToByteBuff(IntLoc_Low, BinLoc_Int64_8byte, 0)

                SetInt32DataToByteBuff(IntLoc_WK, BinLoc_Int64_8byte, 4)
                GetCompressedFileSize = ConvertInt64(BinLoc_Int64_8byte)
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        Return GetCompressedFileSize
    End Function
#End Region

End Class
