/*
 * Holds the settings and collected data for one Excel picture run in public fields: paths, a file
 * list, a background holder, picture lists and size-filter options.
 */
using System.Collections.Generic;
using static CsOSIDLibrary.Zenvavex_Class;

namespace CsOSIDLibrary
{
    public class Zenvavex_Excel_Info
    {
        public string sFolderPath = "";
        public string sExcelFilePath = "";
        /// <summary>
        /// These list fields start null, unlike the string fields, which start as empty strings.
        /// </summary>
        public List<string> List_File;
        public Zenvavex_Background zenvavex_Background;
        public List<Zenvavex_PictureFileInfo> zenvavex_PictureFilesInfoList;
        public List<Zenvavex_PictureFileInfo> zenvavex_SkipPictureFilesInfoList;
        public bool bGetPictureSize = false;
        public bool bGetPictureSize_Width = false;
        public int iGetPictureSize_Greater_Size_Width;
        public bool bGetPictureSize_Height = false;
        public int iGetPictureSize_Greater_Size_Height;
        public string sExcelFilePath_Tmp = "";
        public string sSetFolderPath = "";
    }
}
