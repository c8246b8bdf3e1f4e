namespace CsOSIDLibrary.CsCommon
{
    /// <summary>共通定義</summary>
    /// <remarks>VB (Frm_Main.4.vb) がファイル単位で Imports するので、VB が修飾なしで使う名前 (Image、IO、Windows、Exception など) はここに宣言しないこと</remarks>
    public static class Instlib
    {
        /// <summary>調査の進み具合 (OSID_Info.iStatus)。各段階で出るエラーコードと同じ値</summary>
        public enum PG_STATUS
        {
            WAIT = 0,
            FOLDERCHK1_START = 10001,
            FOLDERCHK2_START = 10002,
            FILECHK1_START = 10003,
            FILECHK2_START = 10004,
            RESULTFILECHK_START = 10005,
            RESULTFILECREATE_START = 10007
        }
    }
}
