/*
 * Groups plain data types as public classes nested in Zenvavex_Class. Each is made only of public
 * fields with no logic, so callers fill and read them directly.
 */
using System.ComponentModel;

namespace CsOSIDLibrary
{
    public class Zenvavex_Class
    {
        public Zenvavex_Class()
        {
        }

        public class Zenvavex_Background
        {
            public bool bStop;
            public BackgroundWorker backgroundWorker;
        }

        public class Zenvavex_PictureFileInfo
        {
            public string sFilePath;
            public string sExcelFilePath;
            public string sheetName;
            public int shapesNo;
            public string sPictureName;
        }

        public class Zenvavex_HashInfo
        {
            /// <summary>
            /// Hash_H and Hash_V are separate Zenvavex_HashValueInfo objects, each null until
            /// assigned.
            /// </summary>
            public Zenvavex_HashValueInfo Hash_H;
            public Zenvavex_HashValueInfo Hash_V;
        }
        public class Zenvavex_HashValueInfo
        {
            public string[] sHash;
        }
    }
}
