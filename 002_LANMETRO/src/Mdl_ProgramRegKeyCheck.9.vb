Option Explicit On

Imports System.IO

Partial Module Mdl_ProgramRegKeyCheck

#Region "変換テーブル・マスク"
    ' 表はすべて Cls_Main.CYRIBEX_ChangeCodeTable の 10 個の置き換え表（番号 Mod 10 で選ぶ）から作る。
    ' 失敗時（負の番号など）は表を Nothing にして False を返す。呼び出し側の Try がそれを受ける。

    '''<summary>
    '''置き換えテーブル（書き込み側）：番号の表をそのまま返す
    '''</summary>
    Public Function Fnc_GetChangeTableNo(ByVal IntVal_TableNo As Integer, ByRef ByteRef_Table() As Byte) As Boolean
        ' The result starts as False and turns True only after the table is stored, so an
        ' exception from CUInt, GetCode or Clone leaves False.
        Fnc_GetChangeTableNo = False
        Try
            ' Clone gives the caller its own array, so writing into ByteRef_Table cannot alter the
            ' array that GetCode returned.
            ByteRef_Table = CType(New Cls_Main.CYRIBEX_ChangeCodeTable().GetCode(CUInt(IntVal_TableNo)).Clone(), Byte())
            Fnc_GetChangeTableNo = True
        Catch ex As Exception
            ByteRef_Table = Nothing
        End Try
    End Function

    '''<summary>
    '''置き換えテーブル（読み込み側）：Fnc_GetChangeTableNo の同じ番号の表の逆表
    '''</summary>
    Public Function Fnc_SetChangeTableNo(ByVal IntVal_TableNo As Integer, ByRef ByteRef_Table() As Byte) As Boolean
        Fnc_SetChangeTableNo = False
        Try
            Dim ByteLoc_Code() As Byte = New Cls_Main.CYRIBEX_ChangeCodeTable().GetCode(CUInt(IntVal_TableNo))
            Dim ByteLoc_Table(255) As Byte
            For IntLoc_Cn As Integer = 0 To 255
                ' Each slot receives its own index: if code(5)=200, the inverse holds 5 at 200, so
                ' reading undoes writing. This needs a 256-entry table holding each byte value
                ' once; a shorter table throws IndexOutOfRange, which the Catch handles.
                ByteLoc_Table(ByteLoc_Code(IntLoc_Cn)) = CByte(IntLoc_Cn)
            Next
            ByteRef_Table = ByteLoc_Table
            Fnc_SetChangeTableNo = True
        Catch ex As Exception
            ByteRef_Table = Nothing
        End Try
    End Function

    '''<summary>
    '''254 個の添え字（0～253）の並び：番号の置き換え表から 254 未満の値を順に取り出す
    '''</summary>
    Public Function Fnc_GetChangeTableNo254(ByVal IntVal_TableNo As Integer, ByRef ByteRef_Table() As Byte) As Boolean
        Fnc_GetChangeTableNo254 = GetPartTable(IntVal_TableNo, 254, ByteRef_Table)
    End Function

    '''<summary>
    '''マスク（0～63 の添え字 64 個の並び）：番号の置き換え表から 64 未満の値を順に取り出す
    '''</summary>
    Public Function Fnc_GetMaskNo(ByVal IntVal_MaskNo As Integer, ByRef ByteRef_Table() As Byte) As Boolean
        Fnc_GetMaskNo = GetPartTable(IntVal_MaskNo, 64, ByteRef_Table)
    End Function

    ''' <summary>
    ''' Shared by the 254 and 64 variants. IntVal_Count is the exclusive upper bound of the kept
    ''' values and, when the table holds each byte 0–255 once, also the length of the result.
    ''' </summary>
    Private Function GetPartTable(ByVal IntVal_TableNo As Integer, ByVal IntVal_Count As Integer, ByRef ByteRef_Table() As Byte) As Boolean
        GetPartTable = False
        Try
            Dim ByteLoc_Code() As Byte = New Cls_Main.CYRIBEX_ChangeCodeTable().GetCode(CUInt(IntVal_TableNo))
            ' Where keeps the table's order and only removes the larger values, so a table
            ' starting 70, 3, 200, 10 gives a mask starting 3, 10.
            ByteRef_Table = ByteLoc_Code.Where(Function(ByteVal_One) ByteVal_One < IntVal_Count).ToArray()
            GetPartTable = True
        Catch ex As Exception
            ByteRef_Table = Nothing
        End Try
    End Function

#End Region

    '''<summary>
    '''英字の列を番号にする（A=1 … Z=26, AA=27 …）。英大文字以外は例外
    '''</summary>
    Public Function AlphabetToNumber(ByVal StrVal_Alphabet As String) As Integer
        ' Nothing and "" are rejected before the loop, so 0 is never returned.
        If String.IsNullOrEmpty(StrVal_Alphabet) Then
            Throw New ArgumentException(NameOf(StrVal_Alphabet))
        End If
        Dim IntLoc_No As Integer = 0
        For Each ChrLoc_One As Char In StrVal_Alphabet
            ' Lower-case letters and digits fall outside A–Z and throw, because there is no case
            ' folding.
            If ChrLoc_One < "A"c OrElse "Z"c < ChrLoc_One Then
                Throw New ArgumentException(NameOf(StrVal_Alphabet))
            End If
            ' This is base 26 without a zero digit: "AB" gives 1*26+2 = 28, and "ZZ" gives
            ' 26*26+26 = 702, just before "AAA" = 703.
            IntLoc_No = IntLoc_No * 26 + (AscW(ChrLoc_One) - AscW("A"c) + 1)
        Next
        Return IntLoc_No
    End Function

    '''<summary>
    '''フォルダー内のファイル名の一覧（フォルダーからの相対パス、並びは名前順）
    '''</summary>
    '''<param name="StrVal_Path">フォルダー</param>
    '''<param name="IntVal_Attribute">Normal(0) は通常のファイル。Hidden / System / Directory を足すとそれも含める</param>
    '''<param name="BlnVal_SubFolder">サブフォルダーも調べる</param>
    '''<param name="StrVal_SearchPattern">検索パターン（"" はすべて）</param>
    '''<param name="BlnVal_FullPath">True ならフルパスで返す</param>
    '''<param name="BlnRef_Exist">1 件以上あったか</param>
    '''<returns>ファイル名の配列（見つからない・失敗時は空の配列）</returns>
    Public Function GetFileList(ByVal StrVal_Path As String, ByVal IntVal_Attribute As FileAttribute, ByVal BlnVal_SubFolder As Boolean,
                                ByVal StrVal_SearchPattern As String, ByVal BlnVal_FullPath As Boolean, ByRef BlnRef_Exist As Boolean) As String()
        Dim ClsLoc_List As New List(Of String)
        BlnRef_Exist = False
        Try
            Dim StrLoc_Pattern As String = If(String.IsNullOrEmpty(StrVal_SearchPattern), "*", StrVal_SearchPattern)
            Dim IntLoc_Option As SearchOption = If(BlnVal_SubFolder, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly)
            ' The root is made full, its trailing separators are trimmed and exactly one is added,
            ' so the Substring below strips the root and its separator. Root C:\data\ with entry
            ' C:\data\sub\a.txt gives sub\a.txt.
            Dim StrLoc_Root As String = Path.GetFullPath(StrVal_Path).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim IntLoc_Skip As FileAttributes = FileAttributes.Hidden Or FileAttributes.System
            ' Requested bits are cleared from the skip mask. Passing Hidden keeps hidden entries
            ' but still skips System ones; Normal (0) skips both. FileAttribute and FileAttributes
            ' share these bit values, so the CType keeps their meaning.
            IntLoc_Skip = IntLoc_Skip And Not CType(IntVal_Attribute, FileAttributes)

            Dim StrLoc_Entries As IEnumerable(Of String)
            ' With the Directory bit, the folders themselves are listed as well and pass through
            ' the same skip test.
            If (IntVal_Attribute And FileAttribute.Directory) <> 0 Then
                StrLoc_Entries = Directory.EnumerateFileSystemEntries(StrLoc_Root, StrLoc_Pattern, IntLoc_Option)
            Else
                StrLoc_Entries = Directory.EnumerateFiles(StrLoc_Root, StrLoc_Pattern, IntLoc_Option)
            End If
            For Each StrLoc_Entry As String In StrLoc_Entries
                ' Only each entry's own attributes are tested, so with sub folders a normal file
                ' inside a hidden folder is still listed.
                If (File.GetAttributes(StrLoc_Entry) And IntLoc_Skip) <> 0 Then
                    Continue For
                End If
                ClsLoc_List.Add(If(BlnVal_FullPath, StrLoc_Entry, StrLoc_Entry.Substring(StrLoc_Root.Length)))
            Next
            ' Ordinal comparison sorts by character code, so upper-case names come before
            ' lower-case ones.
            ClsLoc_List.Sort(StringComparer.Ordinal)
        Catch ex As Exception
            ' Enumeration is lazy, so an error can surface in the middle of the loop. Any such
            ' error discards the partial list, and the caller gets an empty array with
            ' BlnRef_Exist False.
            ClsLoc_List.Clear()
        End Try
        BlnRef_Exist = (ClsLoc_List.Count > 0)
        Return ClsLoc_List.ToArray()
    End Function

End Module
