''' <summary>
''' Tests for the file, byte and text helpers: CYRIBEXFile (path names, filtered file and folder
''' listing, counting), the CYRIBEXCopyFolder and CYRIBEXTextFile classes, and the conversion,
''' bitmap-saving and wildcard-search routines. Each test works in its own folder, named at random
''' under the temp path, and deletes it at the end. Listing, counting and copying report through
''' callback lambdas. The tests that run in the background wait on a ManualResetEventSlim for at
''' most 10 seconds, so a callback that never fires fails the test instead of hanging it. The byte
''' tests trace one little-endian layout through both directions of conversion.
''' </summary>
Public Class FileAndBytesTests

    <Fact>
    Public Sub ChangeOriginalName_GivesOneNameForTwoPathsToOneFile()
        Dim StrDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(StrDir, "sub"))
        Dim StrFile As String = Path.Combine(StrDir, "book.xlsx")
        File.WriteAllText(StrFile, "x")
        Using ClsFile As New CYRIBEXFile
            ' "sub\..\book.xlsx" resolves to the same file through a different spelling of the
            ' path, so both must give one name, while a different file must give another.
            Dim StrOther As String = Path.Combine(StrDir, "sub", "..", "book.xlsx")
            Assert.Equal(ClsFile.ChangeOriginalName(StrFile), ClsFile.ChangeOriginalName(StrOther))
            Assert.NotEqual(ClsFile.ChangeOriginalName(StrFile), ClsFile.ChangeOriginalName(Path.Combine(StrDir, "other.xlsx")))
        End Using
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub ConvertHelpers_RoundTripInOneByteOrder()
        ' The values are written little-endian in array order: 1 becomes 01 00 00 00 and &H1020304
        ' becomes 04 03 02 01.
        Dim ByteData() As Byte = ConvertBytes(New Int32() {1, &H1020304}, 0)
        Assert.Equal(New Byte() {1, 0, 0, 0, 4, 3, 2, 1}, ByteData)
        ' Bytes 4–7 read back as one Int32, &H1020304.
        Assert.Equal(New Int32() {&H1020304}, ConvertInt32s(ByteData, 1, 4))
        ' The same eight bytes read as four Int16 values: 01 00 → 1, 00 00 → 0, 04 03 → &H304, 02
        ' 01 → &H102.
        Assert.Equal(New Int16() {1, 0, &H304, &H102}, ConvertInt16s(ByteData, 0, 4))
        ' All eight bytes read as one Int64, with the second Int32 forming the high half:
        ' &H0102030400000001.
        Assert.Equal(&H102030400000001L, ConvertInt64(ByteData))

        Dim ByteBuff(7) As Byte
        ' Writing -1 at offset 4 fills bytes 4–7 with FF and leaves bytes 0–3 untouched.
        SetInt32DataToByteBuff(-1, ByteBuff, 4)
        Assert.Equal(New Byte() {0, 0, 0, 0, 255, 255, 255, 255}, ByteBuff)
        ' With 1 as the second argument, only the second element, 1, is converted, giving eight
        ' bytes with the low byte first.
        Assert.Equal(New Byte() {1, 0, 0, 0, 0, 0, 0, 0}, ConvertBytes(New Int64() {9, 1}, 1))
    End Sub

    Private Shared Function NewFolder(ParamArray StrNames() As String) As String
        Dim StrDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(StrDir)
        For Each StrName As String In StrNames
            File.WriteAllText(Path.Combine(StrDir, StrName), "x")
        Next
        Return StrDir
    End Function

    <Fact>
    Public Sub FileList_WithTwoPatterns_TakesOnlyNamesThatMatchWhole()
        ' "|" separates two patterns, and each must match the whole name. "?.xls" takes exactly
        ' one character before ".xls", so "xb.xls" is refused, and the trailing characters of
        ' "a.xlsx.bak" and "b.xls1" refuse those two.
        Dim StrDir As String = NewFolder("a.xlsx", "a.xlsx.bak", "b.xls", "xb.xls", "b.xls1")
        Dim ListNames As New List(Of String)
        Using ClsFile As New CYRIBEXFile
            Assert.True(ClsFile.GetFileList(StrDir, "*.xlsx|?.xls", False, Sub(s, e) ListNames.Add(Path.GetFileName(e.AddPath)), Nothing, Nothing, True))
        End Using
        ' The callbacks' order is not part of the check, so the names are sorted before they are
        ' compared.
        ListNames.Sort(StringComparer.Ordinal)
        Assert.Equal(New String() {"a.xlsx", "b.xls"}, ListNames)
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub FolderList_Sorted_ListsEverySubFolder()
        Dim StrDir As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(StrDir, "b"))
        Directory.CreateDirectory(Path.Combine(StrDir, "a"))
        Dim ListFolders As New List(Of String)
        Using ClsFile As New CYRIBEXFile
            ClsFile.GetFolderList_SortStyle = CYRIBEXFile.CYRIBEX_FolderList_Sort_Style.SortOn
            ClsFile.GetFolderList(StrDir, True, 0, 0, True, Sub(s, e) ListFolders.Add(e.AddPath), Nothing, Nothing, True)
        End Using
        ' Three entries for two subfolders means the start folder itself is reported along with
        ' "a" and "b".
        Assert.Equal(3, ListFolders.Count)
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub FileFolderCount_IsRunningUntilItEnds()
        Dim StrDir As String = NewFolder("a.txt")
        Using Gate As New Threading.ManualResetEventSlim, Ended As New Threading.ManualResetEventSlim
            Using ClsFile As New CYRIBEXFile
                ' The blocking callback waits on Gate, which keeps the count in progress while its
                ' state is checked. The other callback sets Ended when the run finishes.
                Assert.True(ClsFile.GetFileFolderCount(StrDir, Nothing, False, 0, 0, FileAttributes.System, Sub(s, e) Gate.Wait(), Nothing, Sub(s, e) Ended.Set()))
                Assert.Equal(CYRIBEXFile.CYRIBEX_File_Run_Style.Running, ClsFile.IsGetFileFolderCountRunning)
                Gate.Set()
                ' Gate is released only after the state check. The 10-second wait then confirms
                ' that the run finishes instead of staying stuck.
                Assert.True(Ended.Wait(10000))
            End Using
        End Using
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub CopyFolder_WhenAFileCannotBeCopied_EndsWithThatError()
        Dim StrSource As String = NewFolder("a.txt")
        ' A 250-character folder name on top of the temp path and a random folder goes past the
        ' 260-character MAX_PATH limit.
        Dim StrDestination As String = Path.Combine(NewFolder(), New String("d"c, 250))
        Dim ListFileEnds As New List(Of CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle)
        Dim IntEnd As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle
        Using Ended As New Threading.ManualResetEventSlim
            Using ClsCopy As New CYRIBEXFile.CYRIBEXCopyFolder
                ClsCopy.CopyFolder(StrSource, StrDestination, False, Nothing, Nothing, Sub(s, e) ListFileEnds.Add(e.EndStyle), Nothing,
                                   Sub(s, e)
                                       IntEnd = e.EndStyle
                                       Ended.Set()
                                   End Sub, Nothing)
                Assert.True(Ended.Wait(10000))
            End Using
        End Using
        Dim IntOverMaxPath As CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle = CYRIBEXFile.CYRIBEXCopyFile.CYRIBEXFileCopy_EndStyle.DestinationOverMaxPath
        ' The one file must end with the over-length error, and the whole copy must end with the
        ' same style.
        Assert.Equal(IntOverMaxPath, Assert.Single(ListFileEnds))
        Assert.Equal(IntOverMaxPath, IntEnd)
        Directory.Delete(StrSource, True)
    End Sub

    <Fact>
    Public Sub TextFile_OpenedForWriting_HoldsOnlyTheNewText()
        Dim StrDir As String = NewFolder()
        Dim StrFile As String = Path.Combine(StrDir, "a.txt")
        ' The old content is longer than the new, so leftover characters would show if opening
        ' only overwrote from the start instead of replacing the file.
        File.WriteAllText(StrFile, "old text that is longer" & vbLf)
        Using ClsText As New CYRIBEXFile.CYRIBEXTextFile
            Assert.True(ClsText.Open_SWFile(StrFile, New Text.UTF8Encoding(False), vbLf))
            ClsText.AppendSW_Line("new")
        End Using
        ' The file is read only after the Using block has disposed the writer.
        Assert.Equal("new" & vbLf, File.ReadAllText(StrFile))
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub SaveBitmap_AsJpeg_UsesTheQualityGiven()
        Dim StrDir As String = NewFolder()
        ' A fixed seed gives the same noise on every run. Noise compresses poorly, so the JPEG
        ' size depends strongly on quality.
        Dim RndOne As New Random(1)
        Using BmpOne As New Drawing.Bitmap(64, 64)
            For IntX As Integer = 0 To 63
                For IntY As Integer = 0 To 63
                    BmpOne.SetPixel(IntX, IntY, Drawing.Color.FromArgb(RndOne.Next(256), RndOne.Next(256), RndOne.Next(256)))
                Next
            Next
            Assert.True(SaveBitmap(Path.Combine(StrDir, "high"), BmpOne, SavePicturStyle.jpeg, 100))
            Assert.True(SaveBitmap(Path.Combine(StrDir, "low"), BmpOne, SavePicturStyle.jpeg, 10))
        End Using
        ' SaveBitmap adds the ".jpg" extension itself. Quality 100 must give a larger file than
        ' quality 10.
        Assert.True(New FileInfo(Path.Combine(StrDir, "high.jpg")).Length > New FileInfo(Path.Combine(StrDir, "low.jpg")).Length)
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub WildcardSearch_QuestionMarkStandsForOneCharacter()
        Dim IntStart, IntEnd As Integer
        Assert.True(SearchWcStringComparison("xaabc", "a?c", StringComparison.Ordinal, IntStart, IntEnd))
        ' In "xaabc" the match "abc" begins at index 2, and the end is exclusive at 5. The first
        ' "a", at 1, fails because "ab" is followed by "c" only after two characters.
        Assert.Equal({2, 5}, {IntStart, IntEnd})
        ' "?" stands for exactly one character, so the two characters between "a" and "c" in
        ' "abxc" do not match.
        Assert.False(SearchWcString("abxc", "a?c", IntStart, IntEnd))
        ' "*" takes "_a", the literal "_" follows, and "??" takes "01" before ".jpg".
        Assert.True(SearchWcString("IMG_a_01.jpg", "IMG*_??.jpg", IntStart, IntEnd))
    End Sub

End Class
