/*
 * Plain data holders for an image comparison run, with no behavior of their own. CSV_SOURCE_INFO
 * is one row of results for a pair of files, with file, Excel file and sheet names for each side,
 * scores, rankings and a visibility flag. OSID_Info gathers one run's settings, paths, thresholds,
 * progress counters, picture lists and loop ranges in one object, so a single instance can be
 * passed through the run. The two internal classes hold working values: one pairs a dGanmaValue
 * with a count and a shape score, the other holds both sides of a comparison with their read
 * flags, scores and ViewInfo data.
 */
using Microsoft.ML.Data;
using System.Collections.Generic;
using System.ComponentModel;
using System.Text;

namespace CsOSIDLibrary
{
    /// <summary>
    /// One comparison result row; File1, ExcelFile1 and Sheet1 describe the first side and the
    /// matching 2 properties describe the second, all starting as empty strings rather than null.
    /// </summary>
    public class CSV_SOURCE_INFO
    {
        public int iRowNo { get; set; }
        public string File1 { get; set; } = "";
        public string ExcelFile1 { get; set; } = "";
        public string Sheet1 { get; set; } = "";
        public string File2 { get; set; } = "";
        public string ExcelFile2 { get; set; } = "";
        public string Sheet2 { get; set; } = "";

        public bool bFileCompare { get; set; }

        public bool Trimming { get; set; }
        public int AspectRatio { get; set; }
        public double dTemplateCheck { get; set; }
        public double dTemplateCheck_Edge { get; set; }
        public double dHistInfo_Orignal_1 { get; set; }
        public double dHistInfo_Orignal_2 { get; set; }
        public double dHistInfo_Orignal_3 { get; set; }
        public double dHistInfo_Gray { get; set; }
        public double dHistInfo_CreateCLAHE { get; set; }
        public double dHistInfo_BitwiseNot { get; set; }
        /// <summary>
        /// Both shape scores start at Zenvavex_RunStep.dNotComparable rather than 0, so a row whose
        /// shapes were never compared still holds that marker value.
        /// </summary>
        public double dMatchShapes { get; set; } = Zenvavex_RunStep.dNotComparable;
        public double dMatchShapes_Edge { get; set; } = Zenvavex_RunStep.dNotComparable;

        /// <summary>
        /// The correction value and iGanmaCount default to 1, while the other scores and all
        /// rankings start at 0.
        /// </summary>
        public double dGanmaCorrectionValue { get; set; } = 1;
        public int iGanmaCount { get; set; } = 1;

        public int ComprehensiveJudgment { get; set; }
        public int Ranking_TemplateCheck { get; set; }
        public int Ranking_MatchShapes { get; set; }
        public int Ranking_MatchShapes_Edge { get; set; }
        public int Ranking_Total { get; set; }
        public int Ranking_HistInfo { get; set; }

        /// <summary>
        /// Rows start visible, and bVisible is the only flag in this class that defaults to true.
        /// </summary>
        public bool bVisible { get; set; } = true;

        public int iViewDataNo { get; set; }
    }
    /// <summary>
    /// Fields are bound by position: each ML.NET LoadColumn index names the column read into that
    /// field, so changing an index changes which input value lands in which field.
    /// </summary>
    public class OSID_Info
    {
        [LoadColumn(0)]
        public string sFolderPath = "";
        [LoadColumn(1)]
        public bool bCheckSubFolder;
        [LoadColumn(2)]
        public string sTmpPictureFolderPath = "";
        [LoadColumn(3)]
        public string sResultFilePath = "";
        [LoadColumn(4)]
        public string sResultDetailFilePath = "";
        [LoadColumn(5)]
        public string sResultSettingFilePath = "";
        [LoadColumn(6)]
        public bool bColorGRAY = true;
        [LoadColumn(7)]
        public double dGanmaCorrectionValue = 1;
        [LoadColumn(8)]
        public bool bCreateCLAHE;
        /// <summary>
        /// The clip limit defaults to 2 and the size number to 8, both kept as doubles.
        /// </summary>
        [LoadColumn(9)]
        public double dCreateCLAHE_clipLimit = 2;
        [LoadColumn(10)]
        public double dCreateCLAHE_SizeNo = 8;
        [LoadColumn(11)]
        public bool bBitwiseNot;
        [LoadColumn(12)]
        public bool bCheckWrongAspect = true;
        [LoadColumn(13)]
        public bool bTemplate = true;
        [LoadColumn(14)]
        public int iTemplateMatchModes = 5;
        [LoadColumn(15)]
        public double threshold_MatchTemplate = 0.8;
        [LoadColumn(16)]
        public int iShapeMatchModes = 3;
        [LoadColumn(17)]
        public bool bCompareHist = true;
        [LoadColumn(18)]
        public double threshold_Hist = 0.8;
        [LoadColumn(19)]
        public int iHistCompMethods;
        [LoadColumn(20)]
        public bool bEdge;
        /// <summary>
        /// The default edge range runs from 100 to 110, with the minimum below the maximum, and
        /// bEdge_threshold_Hysteresis_Auto starts true.
        /// </summary>
        [LoadColumn(21)]
        public double threshold_Edge_Min = 100;
        [LoadColumn(22)]
        public double threshold_Edge_Max = 110;
        [LoadColumn(23)]
        public bool bEdge_threshold_Hysteresis_Auto = true;
        [LoadColumn(24)]
        public double dMatchShapes = 0.001;
        [LoadColumn(25)]
        public bool bTrimmingCheck;
        [LoadColumn(26)]
        public bool bTrimmingZoomCheck = true;
        [LoadColumn(27)]
        public double dTemplateCheckValue = 0.8;
        [LoadColumn(28)]
        public bool bComprehensiveJudgment_1 = true;
        [LoadColumn(29)]
        public bool bComprehensiveJudgment_2 = true;
        [LoadColumn(30)]
        public double dMatchShapes_2 = 0.0001;
        [LoadColumn(31)]
        public double dHisto = 0.91;
        [LoadColumn(32)]
        public bool bComprehensiveJudgment_3 = true;
        [LoadColumn(33)]
        public double dMatchShapes_3 = 1;
        [LoadColumn(34)]
        public bool bEqualFileCheck;
        [LoadColumn(35)]
        public int iGetPictureStyle;
        [LoadColumn(36)]
        public bool bGetPictureStyle_Width = true;
        /// <summary>
        /// Width and height both default to 24, each with its own flag that starts true.
        /// </summary>
        [LoadColumn(37)]
        public int iGetPictureStyle_Width = 24;
        [LoadColumn(38)]
        public bool bGetPictureStyle_Height = true;
        [LoadColumn(39)]
        public int iGetPictureStyle_Height = 24;

        [LoadColumn(40)]
        public int iFile1Max;
        [LoadColumn(41)]
        public int iFile1Count;
        [LoadColumn(42)]
        public int iFile2Max;
        [LoadColumn(43)]
        public int iFile2Count;


        [LoadColumn(44)]
        public int iStatus;


        [LoadColumn(45)]
        public int iFileCount;
        [LoadColumn(46)]
        public int iFileCount2;


        /// <summary>
        /// fList and folderList have no access modifier, so they are private to OSID_Info, and with
        /// no initializer they start null.
        /// </summary>
        [LoadColumn(47)]
        List<string> fList;

        [LoadColumn(48)]
        List<string> folderList;

        /// <summary>
        /// Encoding.Default depends on the runtime: it is UTF-8 on .NET Core and later but the
        /// system code page on .NET Framework.
        /// </summary>
        [LoadColumn(49)]
        public Encoding encoding_csv = Encoding.Default;


        /// <summary>
        /// Starts null and stays null until a caller assigns the worker arguments, which is why the
        /// type is nullable.
        /// </summary>
        [LoadColumn(50)]
        public DoWorkEventArgs? doWorkEventArgs;

        /// <summary>
        /// Both picture lists and zenvavex_Background have no initializer, so they are null until
        /// assigned.
        /// </summary>
        [LoadColumn(51)]
        public List<Zenvavex_Class.Zenvavex_PictureFileInfo> zenvavex_PictureFilesInfoList;

        [LoadColumn(52)]
        public List<Zenvavex_Class.Zenvavex_PictureFileInfo> zenvavex_SkipPictureFilesInfoList;

        [LoadColumn(53)]
        public Zenvavex_Class.Zenvavex_Background zenvavex_Background;

        [LoadColumn(54)]
        public bool bChangeColorHsv;

        /// <summary>
        /// All ten run numbers default to 1.
        /// </summary>
        [LoadColumn(55)]
        public int iRunNo_001 = 1;
        [LoadColumn(56)]
        public int iRunNo_002 = 1;
        [LoadColumn(57)]
        public int iRunNo_003 = 1;
        [LoadColumn(58)]
        public int iRunNo_004 = 1;
        [LoadColumn(59)]
        public int iRunNo_005 = 1;
        [LoadColumn(60)]
        public int iRunNo_006 = 1;
        [LoadColumn(61)]
        public int iRunNo_007 = 1;
        [LoadColumn(62)]
        public int iRunNo_008 = 1;
        [LoadColumn(63)]
        public int iRunNo_009 = 1;
        [LoadColumn(64)]
        public int iRunNo_010 = 1;

        /// <summary>
        /// Min, max and count all default to 1, so the default range holds only the value 1, the
        /// same as the dGanmaCorrectionValue default.
        /// </summary>
        [LoadColumn(65)]
        public double dGanmaCorrectionValue_Min = 1;
        [LoadColumn(66)]
        public double dGanmaCorrectionValue_Max = 1;
        [LoadColumn(67)]
        public int iGanmaCheck_Count = 1;
        [LoadColumn(68)]
        public int iRunSpecial_001;


        /// <summary>
        /// iRunNo has no initializer, so the array is null and does not hold the ten iRunNo_
        /// values.
        /// </summary>
        [LoadColumn(69)]
        public int[] iRunNo;
        [LoadColumn(70)]
        public int iMainDispCount;
        [LoadColumn(71)]
        public double dMainDisp_CheckValue = 0.001;

        [LoadColumn(72)]
        public int iCountMax_1;
        [LoadColumn(73)]
        public int iCount_1;


        /// <summary>
        /// The LoadColumn indices jump from 73 to 80 here, and the binding follows these numbers,
        /// not the order of the fields.
        /// </summary>
        [LoadColumn(80)]
        public bool bStop;
        [LoadColumn(81)]
        public int iRangeLoopStart;
        /// <summary>
        /// The default loop range starts at 0 and ends at 1.
        /// </summary>
        [LoadColumn(82)]
        public int iRangeLoopEnd = 1;
        [LoadColumn(83)]
        public string sPicFolder1 = "";
        [LoadColumn(84)]
        public string sPicFolder2 = "";

        [LoadColumn(85)]
        public int iColorGrayScaleStyle = 1;

        [LoadColumn(86)]
        public int iResizeStyle = 7;
        [LoadColumn(87)]
        public int iResizeGridCount = 8;
        [LoadColumn(88)]
        public int iHistgramStyle = 1;
        [LoadColumn(89)]
        public int iHistgramLevel = 256;

        [LoadColumn(90)]
        public string sCreateSettingFilePath = "";

        [LoadColumn(91)]
        public int iAnalysisNo;

        [LoadColumn(92)]
        public bool bNoCheckExcelEqualFile;

        [LoadColumn(93)]
        public int iGetFileStyle;
    }
    /// <summary>
    /// Holds one dGanmaValue with a count, and dMatchShapes starts at 99 rather than 0.
    /// </summary>
    class Zenvavex_Ganma_Check_Info
    {
        internal double dGanmaValue;
        internal int iCount;
        internal double dMatchShapes = 99;
    }
    /// <summary>
    /// Working values for one pair: file name, Excel file name, sheet name and a read flag for each
    /// side, then the comparison results. Aspect ratio and template checks are kept as strings,
    /// while both shape scores are doubles that start at 99.
    /// </summary>
    class Zenvavex_CSV_VALUE_Info
    {
        /// <summary>
        /// The retry flag starts false and the retry count starts at 0.
        /// </summary>
        internal bool bRetry;
        internal int iRetry_Count;
        internal string sFileName1 = "";
        internal string sExcelFileName1 = "";
        internal string sSheetName1 = "";
        internal bool bReadFile1;
        internal string sFileName2 = "";
        internal string sExcelFileName2 = "";
        internal string sSheetName2 = "";
        internal bool bReadFile2;
        internal bool bTrimming;
        internal string sAspectRatio = "";
        internal string sTemplateCheck = "";
        internal string sTemplateCheck_Edge = "";
        internal double dMatchShapes = 99;
        internal double dMatchShapes_Edge = 99;
        internal Zenvavex_OpenCv.ViewInfo viewInfo1;
        internal Zenvavex_OpenCv.ViewInfo viewInfo2;
        internal bool bFileCompare;
    }
}
