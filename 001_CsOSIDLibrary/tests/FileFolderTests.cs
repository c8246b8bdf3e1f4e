/*
 * Writes three 4-byte files into a new temporary folder, two identical and one differing only in
 * its last byte, and checks that FileCompare returns true for the equal pair and false for the
 * other pair. The folder is deleted only when both asserts pass.
 */
using System.IO;
using Xunit;

namespace CsOSIDLibrary.Tests
{
    public class FileFolderTests
    {
        [Fact]
        public void FileCompare_TellsEqualFromDifferentBytes()
        {
            string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(dir);
            string a = Path.Combine(dir, "a.bin"), b = Path.Combine(dir, "b.bin"), c = Path.Combine(dir, "c.bin");
            File.WriteAllBytes(a, new byte[] { 1, 2, 3, 4 });
            File.WriteAllBytes(b, new byte[] { 1, 2, 3, 4 });
            File.WriteAllBytes(c, new byte[] { 1, 2, 3, 5 });
            Assert.True(new Zenvavex_FileFloder().FileCompare(a, b));
            Assert.False(new Zenvavex_FileFloder().FileCompare(a, c));
            Directory.Delete(dir, true);
        }
    }
}
