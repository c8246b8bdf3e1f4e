Public Class FileAndBytesTests

    <Fact>
    Public Sub ChangeOriginalName_GivesOneNameForTwoPathsToOneFile()
        Dim StrDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(StrDir, "sub"))
        Dim StrFile As String = Path.Combine(StrDir, "book.xlsx")
        File.WriteAllText(StrFile, "x")
        Using ClsFile As New CYRIBEXFile
            Dim StrOther As String = Path.Combine(StrDir, "sub", "..", "book.xlsx")
            Assert.Equal(ClsFile.ChangeOriginalName(StrFile), ClsFile.ChangeOriginalName(StrOther))
            Assert.NotEqual(ClsFile.ChangeOriginalName(StrFile), ClsFile.ChangeOriginalName(Path.Combine(StrDir, "other.xlsx")))
        End Using
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub ConvertHelpers_RoundTripInOneByteOrder()
        Dim ByteData() As Byte = ConvertBytes(New Int32() {1, &H1020304}, 0)
        Assert.Equal(New Byte() {1, 0, 0, 0, 4, 3, 2, 1}, ByteData)
        Assert.Equal(New Int32() {&H1020304}, ConvertInt32s(ByteData, 1, 4))
        Assert.Equal(New Int16() {1, 0, &H304, &H102}, ConvertInt16s(ByteData, 0, 4))
        Assert.Equal(&H102030400000001L, ConvertInt64(ByteData))

        Dim ByteBuff(7) As Byte
        SetInt32DataToByteBuff(-1, ByteBuff, 4)
        Assert.Equal(New Byte() {0, 0, 0, 0, 255, 255, 255, 255}, ByteBuff)
        Assert.Equal(New Byte() {1, 0, 0, 0, 0, 0, 0, 0}, ConvertBytes(New Int64() {9, 1}, 1))
    End Sub

End Class
