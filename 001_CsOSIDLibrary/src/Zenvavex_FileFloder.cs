/*
 * Collects path and file-system helpers: splitting a path into folder, name and extension,
 * replacing characters that are invalid in file or folder names, checking existence, creating and
 * deleting files and folders, and comparing two files byte by byte. Most methods catch every
 * exception and return a neutral value such as false, null or an empty string instead of throwing.
 * Opening, folder creation and deletion retry a few times with short sleeps. Names ending in a
 * full-width space pass through getRunFileName or getRunFolderName, which append a character
 * before the name reaches the file system.
 */
using System;
using System.Reflection;
using System.IO;
using System.Diagnostics;
using System.Threading;

namespace CsOSIDLibrary
{
    /// <summary> A class that handles files and folders </summary>
    internal class Zenvavex_FileFloder
	{
		#region private
		/// <summary>
		/// These limits are checked before touching the disk. isFile gives false for a converted
		/// name longer than 260 characters, and isFolder gives false for a folder name longer than
		/// 248.
		/// </summary>
		internal enum ZENVAVEX_MAX_PATH
		{
			FullPathLength = 260
            , FolderPathLength = 248
		}

        /// <summary> ファイル名取得</summary>
        /// <param name="sPath">ファイルパス</param>
        /// <returns>ファイル名</returns>
        internal string GetFileName(string sPath)
		{
			return Path.GetFileName(sPath);
		}


        /// <summary> 共通アプリケーションデータフォルダー取得</summary>
        /// <param name="bMyVersion">true=メジャーバージョンのフォルダーを付加</param>
        /// <param name="sAddFolder">付加するフォルダー名</param>
        /// <returns>フォルダーパス</returns> 
        internal string GetPgCommonDataFolder(bool bMyVersion, string sAddFolder)
        {
            // Builds the path from CommonApplicationData, then company, product, the optional
            // major version and sAddFolder, adding each name part only when it is non-empty.
            // Example: version 3.1, bMyVersion true and sAddFolder Log give
            // CommonApplicationData\<company>\<product>\3\Log. The folder itself is not created.
            string sCommonAppData;
            Assembly assembly = Assembly.GetExecutingAssembly();

            sCommonAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            // Element 0 is read without a length check, so the executing assembly needs both an
            // AssemblyCompany and an AssemblyProduct attribute. Without either one this throws,
            // and the method has no catch.
            object[] assemblyCompanyAttributes = assembly.GetCustomAttributes(typeof(AssemblyCompanyAttribute), false);
            string CompanyName = ((AssemblyCompanyAttribute)assemblyCompanyAttributes[0]).Company;
            if (!string.IsNullOrEmpty(CompanyName))
            {
                sCommonAppData = sCommonAppData + Path.DirectorySeparatorChar + CompanyName;
            }

            object[] assemblyProductAttributes = assembly.GetCustomAttributes(typeof(AssemblyProductAttribute), false);
            string ProductName = ((AssemblyProductAttribute)assemblyProductAttributes[0]).Product;
            if (!string.IsNullOrEmpty(ProductName))
            {
                sCommonAppData = sCommonAppData + Path.DirectorySeparatorChar + ProductName;
            }


            if (bMyVersion)
            {
                AssemblyName assemblyName = assembly.GetName();
                sCommonAppData = sCommonAppData + Path.DirectorySeparatorChar + assemblyName.Version.Major.ToString();
            }

            if (!string.IsNullOrEmpty(sAddFolder))
            {
                sCommonAppData = sCommonAppData + Path.DirectorySeparatorChar + sAddFolder;
            }

            return sCommonAppData;
        }

        /// <summary> ファイル比較</summary>
        /// <param name="file1">ファイルパス 1</param>
        /// <param name="file2">ファイルパス 2</param>
        /// <returns>true=同一、false=相違</returns> 
        internal bool FileCompare(string file1, string file2)
        {
            // Two identical path strings count as equal without opening anything, even if the file
            // does not exist. Otherwise each file is opened through getOpenFieStream, and a file
            // that cannot be opened, a length difference or an exception gives false.
            bool bret = false;
            int file1byte;
            int file2byte;
            System.IO.FileStream? fs1 = null;
            System.IO.FileStream? fs2 = null;

            try
            {
                if (file1 == file2)
				{
                    bret = true;
                }
                else
                {
                    fs1 = this.getOpenFieStream(file1);
                    if (fs1 != null)
                    {
                        fs2 = this.getOpenFieStream(file2);
                        if (fs2 != null)
                        {
                            if (fs1.Length == fs2.Length)
                            {
                                // 1 バイトずつ比較
                                do
                                {
                                    // Reads both streams in step until the bytes differ or both
                                    // reach the end, where ReadByte returns -1. Because the
                                    // lengths are equal, both streams reach -1 together, so the
                                    // final difference is 0 only when every byte matched.
                                    file1byte = fs1.ReadByte();
                                    file2byte = fs2.ReadByte();
                                }
                                while ((file1byte == file2byte) && (file1byte != -1));
								bret = ((file1byte - file2byte) == 0);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                Debug.Fail(ex.Message);
            }

            // The streams are closed after the try block, so they are released after both success
            // and failure.
            if (fs1 != null)
            {
                fs1.Close();
                fs1 = null;
            }

            if (fs2 != null)
            {
                fs2.Close();
                fs2 = null;
            }
            return bret;
        }

        internal FileStream? getOpenFieStream(string sPath)
        {
            // Tries to open the file for reading up to six times. After each of the first five
            // failures it sleeps 100 ms, and the sixth failure ends the loop and returns null. On
            // success the caller owns the stream and has to close it.
            FileStream? fileStream = null;
            bool bBreak = false;
            int iErrCount = 0;

            do
            {
                try
                {
                    fileStream = new FileStream(sPath, FileMode.Open, FileAccess.Read);
                    bBreak = true;
                }
                catch (Exception)
                {
                    iErrCount++;
                    if (iErrCount > 5)
                    {
                        bBreak = true;
                    }
                    else
                    {
                        Thread.Sleep(100);
                    }
                }
            } while (bBreak == false);
            return fileStream;
        }


        internal string? getFileNameOnly(string sFileName)
        {
            // Takes FileInfo.Name and removes the length of FileInfo.Extension, so C:\a\Book.xlsx
            // gives Book, and a name without an extension comes back whole. For a path FileInfo
            // rejects, the exception goes to Debug.Fail, which acts only in debug builds, and null
            // is returned.
            string? ret = null;
            try
            {
                string sRunFileName = getRunFileName(sFileName);
                FileInfo fi = new FileInfo(sFileName);
                ret = fi.Name.Substring(0, fi.Name.Length - fi.Extension.Length);
                fi = null;
            }
            catch (Exception ex)
            {
                Debug.Fail(ex.Message);
            }
            return ret;
        }

        internal string? getExtension(string sFileName)
        {
            // The extension includes its dot, .png for image1.png. It is an empty string when
            // there is no extension, and null after an exception.
            string? ret = null;
            try
            {
                string sRunFileName = getRunFileName(sFileName);
                FileInfo fi = new FileInfo(sFileName);
                ret = fi.Extension;
            }
            catch (Exception ex)
            {
                Debug.Fail(ex.Message);
            }
            return ret;
        }


        internal string? getFolderPath(string sFullPathName, bool bLastSeparatorChar)
        {
            // An existing folder path is kept whole. Anything else is cut at its last separator,
            // and a string with no separator is also kept whole. At most one trailing separator is
            // then added or removed to match bLastSeparatorChar. Example: C:\root\a\x.xlsx gives
            // C:\root\a with false and C:\root\a\ with true. A null input ends in the catch and
            // returns null.
            string? ret = null;
            try
            {
                string sTmpFullPathName = sFullPathName;
                if (isFolder(sTmpFullPathName) == true)
                {
                    ret = sTmpFullPathName;
                }
                else
                {
                    int iSep = sTmpFullPathName.LastIndexOf(Path.DirectorySeparatorChar);
                    if (iSep != -1)
                    {
                        ret = sTmpFullPathName.Substring(0, iSep);
                    }
                    else
                    {
                        ret = sTmpFullPathName;
                    }
                }

                if (bLastSeparatorChar)
                {
                    if (ret.EndsWith(Path.DirectorySeparatorChar.ToString()) == false)
                    {
                        ret += Path.DirectorySeparatorChar.ToString();
                    }
                }
                else
                {
                    if (ret.EndsWith(Path.DirectorySeparatorChar.ToString()) == true)
                    {
                        ret = ret.Substring(0, ret.Length - 1);
                    }
                }


            }
            catch (Exception)
            {
            }
            return ret;
        }

        /// <summary>拡張子変更</summary>
        /// <param name="sPathName">ファイルパス</param>
        /// <param name="sExtension">新しい拡張子</param>
        /// <returns>拡張子を変更したファイルパス</returns>
        internal string? changeExtension(string sPathName, string sExtension)
        {
            // Uses FileInfo.FullName, so a relative input comes back as an absolute path based on
            // the current directory. The old extension is cut off and sExtension is appended
            // exactly as given, so it has to include the dot: a\b.txt with .csv gives <current
            // folder>\a\b.csv.
            string? ret = null;
            try
            {
                string sRunFileName = getRunFileName(sPathName);
                FileInfo fi = new FileInfo(sPathName);
                ret = fi.FullName.Substring(0, fi.FullName.Length - fi.Extension.Length);
                ret += sExtension;
                fi = null;
            }
            catch (Exception ex)
            {
                Debug.Fail(ex.Message);
            }

            return ret;
        }

        /// <summary> ファイル名に使えない文字を "_" に置換</summary>
        /// <param name="sFileName">ファイル名</param> 
        /// <returns>置換後のファイル名</returns> 
        internal string getUsedFileName(string sFileName)
        {
            // Replaces each character that Path.GetInvalidFileNameChars lists for the platform
            // with _, one for one, so the length never changes. The directory separator is in that
            // list, so the result is always a single name. Null or empty input gives an empty
            // string.
            string ret = "";
            try
            {
                if (string.IsNullOrEmpty(sFileName) == false)
                {
                    string workUnitName = sFileName;
                    for (int i = 0; i < workUnitName.Length; i++)
                    {
                        char c = workUnitName[i];
                        bool bfind = false;
                        foreach (char cInvalid in System.IO.Path.GetInvalidFileNameChars())
                        {
                            if (cInvalid.Equals(c))
                            {
                                bfind = true;
                                break;
                            }
                        }
                        if (bfind == true)
                        {
                            ret += "_";
                        }
                        else
                        {
                            ret += c;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            return ret;
        }

        /// <summary> フォルダーパスに使えない文字を "_" に置換</summary>
        /// <param name="sFolderPath">フォルダーパス</param> 
        /// <returns>置換後のフォルダーパス</returns> 
        internal string getUsedFolderName(string sFolderPath)
        {
            // Does the same replacement using Path.GetInvalidPathChars, which does not list the
            // separators, so the folder structure of the path is kept.
            string ret = "";
            try
            {
                if (string.IsNullOrEmpty(sFolderPath) == false)
                {
                    string workUnitName = sFolderPath;
                    for (int i = 0; i < workUnitName.Length; i++)
                    {
                        char c = workUnitName[i];
                        bool bfind = false;
                        foreach (char cInvalid in System.IO.Path.GetInvalidPathChars())
                        {
                            if (cInvalid.Equals(c))
                            {
                                bfind = true;
                                break;
                            }
                        }
                        if (bfind == true)
                        {
                            ret += "_";
                        }
                        else
                        {
                            ret += c;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            return ret;
        }

        /// <summary> ファイル存在確認</summary>
        /// <param name="sFileName">ファイル名</param> 
        /// <returns>true=存在する、false=存在しない</returns> 
        internal bool isFile(string sFileName)
        {
            // Null or empty names, and converted names longer than 260 characters, give false
            // without a disk check. File.Exists also gives false for a folder.
            bool bret = false;
            try
            {
                if (string.IsNullOrEmpty(sFileName) == false)
                {
                    string sRunFileName = getRunFileName(sFileName);
                    if (sRunFileName.Length <= (int)ZENVAVEX_MAX_PATH.FullPathLength)
					{
						bret = System.IO.File.Exists(sRunFileName);
					}
				}
            }
            catch (Exception)
            {
            }
            return bret;
        }

        /// <summary> フォルダー存在確認</summary>
        /// <param name="sFolderName">フォルダー名</param> 
        /// <returns>true=存在する、false=存在しない</returns> 
        internal bool isFolder(string sFolderName)
        {
            // The 248 limit is checked against the name as given, while Directory.Exists receives
            // the converted name.
            bool bret = false;
            try
            {
                if (string.IsNullOrEmpty(sFolderName) == false)
                {
                    string sRunFolderName = getRunFolderName(sFolderName);
                    if (sFolderName.Length <= (int)ZENVAVEX_MAX_PATH.FolderPathLength)
					{
						bret = System.IO.Directory.Exists(sRunFolderName);
					}
                }
            }
            catch (Exception)
            {
            }
            return bret;
        }

        /// <summary> フォルダー作成</summary>
        /// <param name="sFolderPath">フォルダーパス</param> 
        /// <returns>true=成功、false=失敗</returns> 
        internal bool createFolder(string sFolderPath)
        {
            // Retries CreateDirectory up to seven times with 10 ms sleeps in between. The first
            // six failures raise the counter from 0 to 6, and the seventh failure, with the
            // counter at 6, leaves the loop and gives false. An existing folder counts as success
            // because CreateDirectory does not fail for it. A null or empty path gives false
            // without any attempt.
            bool bret = false;
            int iErrCount = 0;
            try
            {
                string sRunFolderPath = getRunFolderName(sFolderPath);

                bool bBreak = false;
                if (string.IsNullOrEmpty(sRunFolderPath) == false)
                {
                    do
                    {
                        try
                        {
                            Directory.CreateDirectory(sRunFolderPath);
                            bBreak = true;
                        }
                        catch (Exception)
                        {
                            if (iErrCount > 5)
                            {
                                break;
                            }
                            else
                            {
                                iErrCount++;
                                Thread.Sleep(10);
                            }
                        }
                    } while (bBreak == false);
                    bret = bBreak;
                }
            }
            catch (Exception)
            {
            }
            return bret;
        }

        /// <summary> ファイルパスからフォルダーを作成</summary>
        /// <param name="sFilePath">ファイルパス</param> 
        /// <returns>true=成功、false=失敗</returns> 
        internal bool createFolderToFilePath(string sFilePath)
        {
            // Cuts the path at its last separator and creates that folder, so out\a\x.png creates
            // out\a. A path with no separator is passed whole, which creates a folder with that
            // name.
            bool bret = false;
            try
            {
                string sFolderPath = sFilePath;
                int iSep = sFolderPath.LastIndexOf(Path.DirectorySeparatorChar);
                if (iSep != -1)
                {
                    sFolderPath = sFolderPath.Substring(0, iSep);
                }
                bret = createFolder(sFolderPath);
            }
            catch(Exception)
            {
            }
            return bret;
        }

        /// <summary> ファイル削除</summary>
        /// <param name="sFileName">ファイル名</param> 
        /// <returns>true=削除した、false=削除していない</returns> 
        internal bool deleteFile(string sFileName)
        {
            // Makes up to five attempts with 5 ms sleeps. The loop repeats only after an
            // exception, and the fifth exception stops it. Returns true only when a file was found
            // and deleted, so a missing file gives false.
            bool bret = false;
            bool bBreak;
            int iErrCount = 0;

            do
            {
                bBreak = false;
                try
                {
                    System.IO.FileInfo fi = new System.IO.FileInfo(getRunFileName(sFileName));
                    if (fi.Exists)
                    {
                        // The read-only flag is cleared first because deleting a read-only file
                        // fails. XOR clears the flag here because the check has just shown it is
                        // set.
                        if ((fi.Attributes & System.IO.FileAttributes.ReadOnly) != 0)
                        {
                            // 読み取り専用属性を外す
                            fi.Attributes = fi.Attributes ^ System.IO.FileAttributes.ReadOnly;
                        }
                        fi.Delete();
                        bret = true;
                    }
                }
                catch (Exception)
                {
                    iErrCount++;
                    if (iErrCount < 5)
                    {
                        bBreak = true;
                    }
                    Thread.Sleep(5);
                }
            } while (bBreak == true);
            return bret;
        }

        /// <summary> フォルダー内のファイルとサブフォルダーを削除</summary>
        /// <param name="sFolderName">フォルダー名</param> 
        /// <returns>true=成功、false=失敗</returns> 
        internal bool deleteFolder(string sFolderName)
        {
            // Removes every file and subfolder below sFolderName but keeps the folder itself. A
            // folder that does not exist gives true. Otherwise the result is true only when no
            // subfolder and no file remain.
            bool bret = false;
            if (isFolder(sFolderName))
            {
                bool bBreak;
                int iErrCount = 0;
                string sRunFolderName = getRunFolderName(sFolderName);

                do
                {
                    bBreak = false;
                    try
                    {
                        // Both lists are taken before anything is deleted, and both cover all
                        // levels below the folder.
                        string[] dirs = Directory.GetDirectories(sRunFolderName, "*", SearchOption.AllDirectories);
                        string[] files = Directory.GetFiles(sRunFolderName, "*.*", SearchOption.AllDirectories);
                        if (files != null)
                        {
                            foreach (var file in files)
                            {
                                try
                                {
                                    FileInfo fi = new System.IO.FileInfo(getRunFileName(file));
                                    if (fi.Exists)
                                    {
                                        // Setting the attributes to Normal removes read-only and
                                        // other flags so that Delete can succeed. A file that
                                        // still fails is skipped silently and is caught by the
                                        // final check.
                                        fi.Attributes = System.IO.FileAttributes.Normal;
                                        fi.Delete();
                                    }
                                }
                                catch (Exception)
                                {
                                }
                            }
                        }

                        if (dirs != null)
                        {
                            int iLen = dirs.Length;
                            // DirectoryInfo.Delete without recursion fails on a folder that still
                            // has content. The list is therefore walked from the end, so entries
                            // listed after their parent are tried first. Each failure is ignored
                            // and left for the next pass.
                            for (int i = dirs.Length - 1; i >= 0; i--)
                            {
                                DirectoryInfo di = new System.IO.DirectoryInfo(dirs[i]);
                                if (di.Exists)
                                {
                                    try
                                    {
                                        di.Delete();
                                    }
                                    catch (Exception)
                                    {
                                    }
                                }
                            }


                            // When folders remain, another pass runs. If this pass removed at
                            // least one folder, no count is added, so steady progress alone keeps
                            // the loop going. Otherwise the pass counts toward a counter shared
                            // with the exception path, each count is followed by a 5 ms sleep, and
                            // the fifth count stops the loop.
                            dirs = Directory.GetDirectories(sRunFolderName, "*", SearchOption.AllDirectories);
                            if (dirs != null && dirs.Length != 0)
                            {
                                if (iLen > dirs.Length)
                                {
                                    bBreak = true;
                                }
                                else
                                {
                                    iErrCount++;
                                    if (iErrCount < 5)
                                    {
                                        bBreak = true;
                                    }
                                    Thread.Sleep(5);
                                }
                            }
                        }
                        bret = (dirs == null || dirs.Length == 0) && (Directory.GetFiles(sRunFolderName, "*.*", SearchOption.AllDirectories).Length == 0);
                    }
                    catch (Exception)
                    {
                        iErrCount++;
                        if (iErrCount < 5)
                        {
                            bBreak = true;
                        }
                        Thread.Sleep(5);
                    }
                } while (bBreak == true);
            }
            else
            {
                bret = true;
            }

            return bret;
        }

        /// <summary> 末尾が全角スペースのフォルダー名を扱える形に変換</summary>
        /// <param name="sFolderName">フォルダー名</param> 
        /// <returns>変換後のフォルダー名</returns> 
        internal string getRunFolderName(string sFolderName)
        {
            // A name ending in a full-width space gets a trailing separator, so it no longer ends
            // in that character. Other names, and null, come back unchanged.
            string ret = sFolderName;
            try
            {
                if (ret.EndsWith("　"))
                {
                    ret += Path.DirectorySeparatorChar.ToString();
                }
            }
            catch(Exception)
            {
            }
            return ret;
        }

        /// <summary> 末尾が全角スペースのファイル名を扱える形に変換</summary>
        /// <param name="sFileName">ファイル名</param> 
        /// <returns>変換後のファイル名</returns> 
        internal string getRunFileName(string sFileName)
        {
            // Works the same way for files: a name ending in a full-width space gets a period
            // appended before it is passed to the file system. Null or empty names come back
            // unchanged.
            string ret = sFileName;
            try
            {
                if ((string.IsNullOrEmpty(sFileName) == false) && (ret.EndsWith("　")))
                {
                    ret += ".";
                }
            }
            catch (Exception)
            {
            }

            return ret;
        }
        #endregion
    }
}
