' General path helpers: stripping an extension, creating a unique empty temporary file, adding a
' trailing separator, removing a root folder prefix, and extracting the drive or UNC share from a
' path. CreateTmpFile relies on IsFolder, CreateFolder and IsFile to prepare the folder and pick a
' free name. GetRunOkFileName forwards to GetRunFileName. Most methods catch and discard
' exceptions, so a Nothing argument makes CutExName and GetDriveName return Nothing rather than
' throw.
Imports System.IO
Partial Public Class CYRIBEXFile

#Region "共有メソッド "
    ''' <summary>
    ''' フルパス名から拡張子を取り除く
    ''' </summary>
    ''' <param name="StrVal_FullPathName">フルパス名</param>
    ''' <returns>拡張子を取り除いたパス名</returns>
    ''' <remarks></remarks>
    Public Function CutExName(ByVal StrVal_FullPathName As String) As String
        CutExName = Nothing

        Try
            Dim StrLoc_WK As String = StrVal_FullPathName
            ' The last dot in the whole string is used, so 'C:\dir\a.tar.gz' becomes
            ' 'C:\dir\a.tar'. A string with no dot is returned as is.
            Dim IntLoc_At As Integer = StrLoc_WK.LastIndexOf("."c)
            If IntLoc_At <> -1 Then
                CutExName = StrLoc_WK.Substring(0, IntLoc_At)
            Else
                CutExName = StrLoc_WK
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' 実行可能なファイル名を返す
    ''' </summary>
    ''' <param name="StrVal_FileName">対象のファイル名</param>
    ''' <returns>実行可能なファイル名</returns>
    ''' <remarks></remarks>
    Public Function GetRunOkFileName(ByVal StrVal_FileName As String) As String
        Return GetRunFileName(StrVal_FileName)
    End Function

    ''' <summary>
    ''' 指定フォルダに一時ファイルを作成する
    ''' </summary>
    ''' <param name="StrVal_CreateFolder">作成するフォルダ名</param>
    ''' <param name="StrVal_PrefixName">ファイル名の先頭文字列</param>
    ''' <param name="StrVal_ExName">拡張子</param>
    ''' <returns>作成したファイルのパス名</returns>
    ''' <remarks></remarks>
    Public Function CreateTmpFile(ByVal StrVal_CreateFolder As String, ByVal StrVal_PrefixName As String, ByVal StrVal_ExName As String) As String
        CreateTmpFile = Nothing
        Try
            ' An empty or Nothing folder skips all the work and returns Nothing.
            If Not String.IsNullOrEmpty(StrVal_CreateFolder) Then
                Dim StrLoc_Folder As String = StrVal_CreateFolder
                If Not StrLoc_Folder.EndsWith(Path.DirectorySeparatorChar) Then
                    StrLoc_Folder &= Path.DirectorySeparatorChar
                End If
                If Not IsFolder(StrLoc_Folder) Then
                    CreateFolder(StrLoc_Folder)
                End If
                Dim IntLoc_Tick As Integer
                Dim StrLoc_FileName As String
                Do
                    ' Masking with Integer.MaxValue clears the sign bit, so the tick is never
                    ' negative. For example, tick 255 with prefix 'tmp' and extension 'dat' gives
                    ' 'tmp00000000000000ff.dat'.
                    IntLoc_Tick = Environment.TickCount And Integer.MaxValue
                    StrLoc_FileName = StrVal_PrefixName & Convert.ToString(IntLoc_Tick, 16).PadLeft(16, "0"c)
                    If Not String.IsNullOrEmpty(StrVal_ExName) Then
                        StrLoc_FileName = StrLoc_FileName & "." & StrVal_ExName
                    End If
                    StrLoc_FileName = StrLoc_Folder & StrLoc_FileName
                Loop While IsFile(StrLoc_FileName)
                ' FileMode.CreateNew throws if the file appeared after the IsFile check. That
                ' exception is caught, and the method returns Nothing.
                Using FsLoc_Stream As New FileStream(StrLoc_FileName, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.ReadWrite)
                    FsLoc_Stream.SetLength(0)
                    FsLoc_Stream.Close()
                End Using
                CreateTmpFile = StrLoc_FileName
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' パス名の最後にディレクトリ区切り文字を追加する
    ''' </summary>
    ''' <param name="StrVal_Path">対象のパス名</param>
    ''' <returns>区切り文字で終わるパス名</returns>
    ''' <remarks></remarks>
    Public Function AddLastDirectorySeparatorChar(ByVal StrVal_Path As String) As String
        Dim StrLoc_Path As String = StrVal_Path
        Try
            ' Nothing or an empty string is returned unchanged rather than becoming a lone
            ' separator.
            If Not String.IsNullOrEmpty(StrLoc_Path) AndAlso Not StrLoc_Path.EndsWith(Path.DirectorySeparatorChar) Then
                StrLoc_Path &= Path.DirectorySeparatorChar
            End If
        Catch ex As Exception

        End Try
        Return StrLoc_Path
    End Function

    ''' <summary>
    ''' パス名の先頭がルートフォルダの場合にルートフォルダ部分を取り除く
    ''' </summary>
    ''' <param name="StrVal_SourcePath">対象のパス名</param>
    ''' <param name="StrVal_RootPath">ルートフォルダ名</param>
    ''' <returns>ルートフォルダを取り除いたパス名</returns>
    ''' <remarks></remarks>
    Public Function CheckAndCutRootFolder(ByVal StrVal_SourcePath As String, ByVal StrVal_RootPath As String) As String
        Dim StrLoc_Path As String = StrVal_SourcePath
        Try
            ' The prefix match ignores case by comparing ToUpper results, and it only cuts at a
            ' folder boundary. With root 'C:\data', 'C:\data\x' becomes '\x' and 'C:\data' becomes
            ' an empty string, but 'C:\database' is kept. The length-equality test runs before the
            ' character index, so the index never reads past the end.
            If Not String.IsNullOrEmpty(StrVal_RootPath) AndAlso Not String.IsNullOrEmpty(StrLoc_Path) AndAlso StrLoc_Path.ToUpper().StartsWith(StrVal_RootPath.ToUpper()) AndAlso (StrVal_RootPath.EndsWith(Path.DirectorySeparatorChar) OrElse StrLoc_Path.Length = StrVal_RootPath.Length OrElse StrLoc_Path(StrVal_RootPath.Length) = Path.DirectorySeparatorChar) Then
                StrLoc_Path = StrLoc_Path.Substring(StrVal_RootPath.Length)
            End If
        Catch ex As Exception

        End Try
        Return StrLoc_Path
    End Function

    ''' <summary>
    ''' パス名からドライブ名を返す
    ''' </summary>
    ''' <param name="StrVal_Path">対象のパス名</param>
    ''' <returns>ドライブ名(ネットワークパスの場合はサーバ名と共有名)</returns>
    ''' <remarks></remarks>
    Public Function GetDriveName(ByVal StrVal_Path As String) As String
        GetDriveName = Nothing
        Try
            ' For a UNC path, the search starts at index 3, after the leading double separator.
            ' The result stops before the separator that follows the share, so '\\srv\share\dir'
            ' gives '\\srv\share'. A path with fewer parts is returned whole.
            If StrVal_Path.StartsWith(Path.DirectorySeparatorChar & Path.DirectorySeparatorChar) Then
                Dim IntLoc_At As Integer = StrVal_Path.IndexOf(Path.DirectorySeparatorChar, 3)
                If IntLoc_At = -1 Then
                    GetDriveName = StrVal_Path
                Else
                    IntLoc_At = StrVal_Path.IndexOf(Path.DirectorySeparatorChar, IntLoc_At + 1)
                    If IntLoc_At = -1 Then
                        GetDriveName = StrVal_Path
                    Else
                        GetDriveName = StrVal_Path.Substring(0, IntLoc_At)
                    End If
                End If
            Else
                ' Otherwise, the text up to and including the first volume separator is
                ' upper-cased, so 'c:\x' gives 'C:'. A path with no volume separator is returned
                ' as is.
                Dim IntLoc_VolumeAt As Integer = StrVal_Path.IndexOf(Path.VolumeSeparatorChar)
                If IntLoc_VolumeAt <> -1 Then
                    GetDriveName = StrVal_Path.Substring(0, IntLoc_VolumeAt + 1).ToUpper()
                Else
                    GetDriveName = StrVal_Path
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
#End Region

End Class
