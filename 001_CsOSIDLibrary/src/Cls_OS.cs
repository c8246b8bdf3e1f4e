namespace CsOSIDLibrary.Cls_OS
{
    // VB (Cls_Main.8.vb) がファイル単位で Imports するので、VB が修飾なしで使う名前
    // (Format、Application、Date、DateInterval、ArrayList、Label、Form、FormWindowState、EventHandler、
    // StringComparison、System.IO.File のメンバー名) はここに宣言しないこと

    /// <summary>ファイル操作</summary>
    public static class File
    {
        /// <summary>ファイル存在確認</summary>
        /// <param name="sFileName">ファイル名</param>
        /// <returns>true=存在する、false=存在しない</returns>
        public static bool isFile(string sFileName)
        {
            return new Zenvavex_FileFloder().isFile(sFileName);
        }
    }

    /// <summary>プロセス操作</summary>
    public static class Process
    {
        /// <summary>実行中のプロセス ID</summary>
        public static int getCurrentProcessId()
        {
            using (System.Diagnostics.Process process = System.Diagnostics.Process.GetCurrentProcess())
            {
                return process.Id;
            }
        }
    }
}
