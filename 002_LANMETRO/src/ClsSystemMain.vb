' Holds the program's persisted settings as types nested in ClsSystemMain: enums for run modes and
' output choices, and a tree of settings classes that XmlSerializer writes and reads. The tree
' runs from CYRIBEXPgInfo (root PI) through CYRIBEXPgSystemInfo (element PI002) to
' CYRIBEXPgSystemCliantInfo (element SI900), which owns the display size object and two window
' state objects. Every element gets a short coded name such as CI2004 rather than its field name,
' so the codes, not the field names, must stay the same for existing files to load. Defaults come
' from constructors and field initializers, which run when XmlSerializer creates each object and
' before it fills in the elements a file contains, so a setting missing from an older file keeps
' its default. Fields marked XmlIgnore hold values that never reach the file, some of them paired
' with a serializable field of another type.
Option Explicit On

Public Class ClsSystemMain
    ''' <summary>
    ''' Numeric values are fixed explicitly, and PG_GETFILE_STYLE below takes its values from these
    ''' members, so the two enums agree only while these numbers stay as they are.
    ''' </summary>
    Public Enum PG_GET_FILE_STYLE
        SelectTwoFiles = 0
        TwoFolders = 1
        PictureFolder = 2
    End Enum
    ''' <summary>取得方法（Int_GetFileStyle の値。PG_GET_FILE_STYLE と同じ数値）</summary>
    Public Enum PG_GETFILE_STYLE
        ''' <summary>
        ''' Each member copies its value from PG_GET_FILE_STYLE, so GetFileStyle_Folder = TwoFolders
        ''' = 1. An Int_GetFileStyle of 1 therefore maps to the matching member whichever enum it is
        ''' cast to.
        ''' </summary>
        GetFileStyle_1File = PG_GET_FILE_STYLE.SelectTwoFiles
        GetFileStyle_Folder = PG_GET_FILE_STYLE.TwoFolders
        GetFileStyle_Reresh = PG_GET_FILE_STYLE.PictureFolder
    End Enum
    ''' <summary>
    ''' Int_RunSpecial_001 is declared as Integer and starts at Style_Nothing, so the file holds a
    ''' plain number from 0 to 3 rather than a member name.
    ''' </summary>
    Public Enum CYRIBEX_SPECIAL_001_STYLE
        Style_Nothing = 0
        Style_Level1 = 1
        Style_Level2 = 2
        Style_Level3 = 3
    End Enum
    ''' <summary>特別実行番号（Int_RunSpecial_001 の値。CYRIBEX_SPECIAL_001_STYLE と同じ数値）</summary>
    Public Enum PG_RUN_SPECIAL_NO
        ''' <summary>
        ''' Aliases CYRIBEX_SPECIAL_001_STYLE by value. For example, RUN_SPECIAL_002 is 2, the same
        ''' as Style_Level2, so either enum can test the stored integer.
        ''' </summary>
        RUNOK = CYRIBEX_SPECIAL_001_STYLE.Style_Nothing
        RUN_SPECIAL_001 = CYRIBEX_SPECIAL_001_STYLE.Style_Level1
        RUN_SPECIAL_002 = CYRIBEX_SPECIAL_001_STYLE.Style_Level2
        RUN_SPECIAL_003 = CYRIBEX_SPECIAL_001_STYLE.Style_Level3
    End Enum
    ''' <summary>
    ''' None of these members has an XmlEnum attribute, so XmlSerializer writes the member name,
    ''' e.g. Sort_MatchShapes, the default of Int_DataView_Sort. Renaming a member would stop files
    ''' holding the old name from loading.
    ''' </summary>
    Public Enum CYRIBEX_DATA_VIEW_SORT
        Sort_Total = 0
        Sort_MatchShapes = 1
        Sort_TemplateCheck = 2
        Sort_HistInfo = 3
    End Enum
    ''' <summary>
    ''' Values 0 to 7 are the choices for the ten Int_RunNo_001 to Int_RunNo_010 slots. With no
    ''' XmlEnum attributes, each slot is stored by member name, such as RUN_GLAY_SCALE for slot
    ''' one's default.
    ''' </summary>
    Public Enum PG_CHECK_CONTENTS_RUN_NO
        RUN_NOTHING = 0
        RUN_GLAY_SCALE = 1
        RUN_EqualizeHist = 2
        RUN_CreateCLAHE = 3
        RUN_BitwiseNot = 4
        RUN_ChangeColorHsv = 5
        RUN_Edge = 6
        RUN_Ganma = 7
    End Enum
    ''' <summary>
    ''' The values are implicit: STYLE_LEAVE is 0 and STYLE_PACK is 1. CI4007 stores the member
    ''' name, so the names matter for files more than the numbers.
    ''' </summary>
    Public Enum CYRIBEX_EXCLUSION_STYLE
        STYLE_LEAVE
        STYLE_PACK
    End Enum
    ''' <summary>
    ''' The values are implicit, 0 and 1. This Style_Nothing is separate from the Style_Nothing in
    ''' CYRIBEX_SPECIAL_001_STYLE, so references name the enum as well. CI4003 stores the member
    ''' name.
    ''' </summary>
    Public Enum CYRIBEX_EXCEL_ORNAMENT_STYLE
        Style_Nothing
        Style_Print
    End Enum
    ''' <summary>
    ''' The members are numbered 0 to 9 in declaration order. Each XmlEnum text is the same digit,
    ''' so the stored text and the integer value match. Reordering the members would change the
    ''' integers but not the text.
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PG_KI")>
    Public Enum CYRIBEX_PG_KeyInfo
        <System.Xml.Serialization.XmlEnum("0")> Key_Delete
        <System.Xml.Serialization.XmlEnum("1")> Key_HELPList
        <System.Xml.Serialization.XmlEnum("2")> Key_Print
        <System.Xml.Serialization.XmlEnum("3")> Key_NEWData
        <System.Xml.Serialization.XmlEnum("4")> Key_Write
        <System.Xml.Serialization.XmlEnum("5")> Key_LookFolder
        <System.Xml.Serialization.XmlEnum("6")> Key_BeforeData
        <System.Xml.Serialization.XmlEnum("7")> Key_AfterData
        <System.Xml.Serialization.XmlEnum("8")> Key_INSERT
        <System.Xml.Serialization.XmlEnum("9")> Key_END
    End Enum
    ''' <summary>
    ''' 外形ファイル ファイル形式を指定する定数
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PG_XFF")>
    Public Enum XlFileFormat
        ''' <summary>
        ''' The values are explicit and each XmlEnum text spells out the same number, so the file
        ''' holds the numeric code itself, and the order of members has no effect on the stored
        ''' text.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("18")> xlAddIn = 18
        <System.Xml.Serialization.XmlEnum("6")> xlCSV = 6
        <System.Xml.Serialization.XmlEnum("22")> xlCSVMac = 22
        <System.Xml.Serialization.XmlEnum("24")> xlCSVMSDOS = 24
        <System.Xml.Serialization.XmlEnum("23")> xlCSVWindows = 23
        ''' <summary>
        ''' A negative code round-trips because the XmlEnum text carries the sign: this member is
        ''' written and read as the string -4158.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("-4158")> xlCurrentPlatformText = -4158
        <System.Xml.Serialization.XmlEnum("7")> xlDBF2 = 7
        <System.Xml.Serialization.XmlEnum("8")> xlDBF3 = 8
        <System.Xml.Serialization.XmlEnum("11")> xlDBF4 = 11
        <System.Xml.Serialization.XmlEnum("9")> xlDIF = 9
        <System.Xml.Serialization.XmlEnum("16")> xlExcel2 = 16
        <System.Xml.Serialization.XmlEnum("27")> xlExcel2FarEast = 27
        <System.Xml.Serialization.XmlEnum("29")> xlExcel3 = 29
        <System.Xml.Serialization.XmlEnum("33")> xlExcel4 = 33
        <System.Xml.Serialization.XmlEnum("35")> xlExcel4Workbook = 35
        <System.Xml.Serialization.XmlEnum("39")> xlExcel5 = 39
        ''' <summary>
        ''' Shares the underlying value 39 with xlExcel5, so at run time the two are one value and
        ''' compare equal. Because their XmlEnum texts differ, a file may hold either 39 or 39-1,
        ''' and both read back as the value 39.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("39-1")> xlExcel7 = 39
        <System.Xml.Serialization.XmlEnum("56")> xlExcel8 = 56
        <System.Xml.Serialization.XmlEnum("43")> xlExcel9795 = 43
        <System.Xml.Serialization.XmlEnum("44")> xlHtml = 44
        <System.Xml.Serialization.XmlEnum("26")> xlIntlAddIn = 26
        <System.Xml.Serialization.XmlEnum("25")> xlIntlMacro = 25
        <System.Xml.Serialization.XmlEnum("2")> xlSYLK = 2
        <System.Xml.Serialization.XmlEnum("17")> xlTemplate = 17
        <System.Xml.Serialization.XmlEnum("19")> xlTextMac = 19
        <System.Xml.Serialization.XmlEnum("21")> xlTextMSDOS = 21
        <System.Xml.Serialization.XmlEnum("36")> xlTextPrinter = 36
        <System.Xml.Serialization.XmlEnum("20")> xlTextWindows = 20
        <System.Xml.Serialization.XmlEnum("42")> xlUnicodeText = 42
        <System.Xml.Serialization.XmlEnum("45")> xlWebArchive = 45
        <System.Xml.Serialization.XmlEnum("14")> xlWJ2WD1 = 14
        <System.Xml.Serialization.XmlEnum("40")> xlWJ3 = 40
        <System.Xml.Serialization.XmlEnum("41")> xlWJ3FJ3 = 41
        <System.Xml.Serialization.XmlEnum("5")> xlWK1 = 5
        <System.Xml.Serialization.XmlEnum("31")> xlWK1ALL = 31
        <System.Xml.Serialization.XmlEnum("30")> xlWK1FMT = 30
        <System.Xml.Serialization.XmlEnum("15")> xlWK3 = 15
        <System.Xml.Serialization.XmlEnum("32")> xlWK3FM3 = 32
        <System.Xml.Serialization.XmlEnum("38")> xlWK4 = 38
        <System.Xml.Serialization.XmlEnum("4")> xlWKS = 4
        <System.Xml.Serialization.XmlEnum("51")> xlWorkbookDefault = 51
        ''' <summary>
        ''' Default of Int_OutExcelStyle (CI4002), written as the text -4143 through its XmlEnum.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("-4143")> xlWorkbookNormal = -4143
        <System.Xml.Serialization.XmlEnum("28")> xlWorks2FarEast = 28
        <System.Xml.Serialization.XmlEnum("34")> xlWQ1 = 34
        <System.Xml.Serialization.XmlEnum("47")> xlXMLData = 47
        <System.Xml.Serialization.XmlEnum("46")> xlXMLSpreadsheet = 46
    End Enum
    ''' <summary>
    ''' Stored in CI4001 as 0 or 1. Out_Display (0) is the default there.
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PG_OS")>
    Public Enum CYRIBEX_PG_OutStyle
        <System.Xml.Serialization.XmlEnum("0")> Out_Display
        <System.Xml.Serialization.XmlEnum("1")> Out_Excel
    End Enum
    ''' <summary>
    ''' Root element of the settings file. It wraps the folder strings, the CSV output settings and
    ''' the PI002 subtree, which holds all nested settings.
    ''' </summary>
    <System.Xml.Serialization.XmlRoot("PI")>
    Public Class CYRIBEXPgInfo
        Implements ICloneable
        ''' <summary>
        ''' The folder strings start as Nothing, and XmlSerializer writes no element for a Nothing
        ''' string. An unset folder therefore leaves no PI000, PI001 or PI001-1 element, and it
        ''' reads back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("PI000")>
        Public Str_SystemDataFolder As String
        <System.Xml.Serialization.XmlElement("PI001")>
        Public Str_SystemClientDataFolder As String
        <System.Xml.Serialization.XmlElement("PI001-1")>
        Public Str_SystemPrinterInfoFolder As String
        <System.Xml.Serialization.XmlElement("PI002")>
        Public Cls_SystemInfo As CYRIBEXPgSystemInfo

        ''' <summary>
        ''' Excluded from the XML, so a load never assigns it. After deserialization it holds
        ''' Desktop, the constructor's value. Only the three OCSV11 strings below reach the file.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Int_CreateCsvFolder As Cls_Main.CYRIBEXCreateCsvFolder
        ''' <summary>
        ''' Kept as a plain string; this class does not convert between it and Int_CreateCsvFolder.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("OCSV11_05")>
        Public Str_Int_CreateCsvFolder As String
        <System.Xml.Serialization.XmlElement("OCSV11_06")>
        Public Str_CreateCsvFolder As String
        <System.Xml.Serialization.XmlElement("OCSV11_07")>
        Public Str_CreateCsvFileName As String

        ''' <summary>
        ''' Sets every field explicitly. XmlSerializer calls this constructor before reading, so any
        ''' element absent from a file keeps the value given here.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            Me.Str_SystemDataFolder = Nothing
            Me.Str_SystemClientDataFolder = Nothing
            Me.Str_SystemPrinterInfoFolder = Nothing
            ' Always creates the nested settings, so Cls_SystemInfo is non-Nothing after
            ' construction even when a file has no PI002 element.
            Me.Cls_SystemInfo = New CYRIBEXPgSystemInfo

            Me.Int_CreateCsvFolder = Cls_Main.CYRIBEXCreateCsvFolder.Desktop
            Me.Str_Int_CreateCsvFolder = Nothing
            Me.Str_CreateCsvFolder = Nothing
            ' The only string here with a non-Nothing default. A file without OCSV11_07 loads with
            ' this name.
            Me.Str_CreateCsvFileName = "OtherEqualFile"
        End Sub
        ''' <summary>
        ''' MemberwiseClone is shallow: the copy shares the same CYRIBEXPgSystemInfo object,
        ''' and through it the same client settings. Editing nested settings on the clone also
        ''' changes the original; only the top-level strings and enum are independent.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
    End Class
    ''' <summary>
    ''' As the PI002 field of CYRIBEXPgInfo, this class is written as element PI002. The root
    ''' name SI applies only when it is serialized on its own.
    ''' </summary>
    <System.Xml.Serialization.XmlRoot("SI")>
    Public Class CYRIBEXPgSystemInfo
        ''' <summary>
        ''' Five behaviour switches, each set to True by the constructor. They are written as true
        ''' or false under SI100 to SI104.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("SI100")>
        Public Bln_WriteAfterNewData As Boolean
        <System.Xml.Serialization.XmlElement("SI101")>
        Public Bln_LastDataInputWrite As Boolean
        <System.Xml.Serialization.XmlElement("SI102")>
        Public Bln_BeforeWriteMsg As Boolean
        <System.Xml.Serialization.XmlElement("SI103")>
        Public Bln_SetAutoNo As Boolean
        <System.Xml.Serialization.XmlElement("SI104")>
        Public Bln_CheckNewDataUseReadData As Boolean

        ''' <summary>
        ''' XmlElement on an array writes one SI300 element per item with no wrapping element, so
        ''' the number of SI300 elements gives the array's length. While the field is Nothing, as
        ''' the constructor leaves it, no SI300 element is written.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("SI300")>
        Public Int_MasterTable_MasterCountNo() As Integer
        ''' <summary>
        ''' Uses the same flat layout as SI300: one SI301 element per Boolean item, and none while
        ''' the field is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("SI301")>
        Public Bln_MasterTable_MasterCountNo() As Boolean

        ''' <summary>
        ''' Starts True from the constructor, like the SI100 to SI104 switches.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("SI600")>
        Public Bln_PgEndMsg As Boolean

        ''' <summary>
        ''' The constructor fills this field, so the client settings and the objects they create
        ''' exist even if a file omits SI900.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("SI900")>
        Public Cls_SystemCliantInfo As CYRIBEXPgSystemCliantInfo

        Public Sub New()
            Me.Bln_WriteAfterNewData = True
            Me.Bln_LastDataInputWrite = True
            Me.Bln_BeforeWriteMsg = True
            Me.Bln_SetAutoNo = True
            Me.Bln_CheckNewDataUseReadData = True

            Me.Int_MasterTable_MasterCountNo = Nothing
            Me.Bln_MasterTable_MasterCountNo = Nothing

            Me.Bln_PgEndMsg = True

            Me.Cls_SystemCliantInfo = New CYRIBEXPgSystemCliantInfo
        End Sub
    End Class
    ''' <summary>
    ''' Nested as SI900, so the root name SCLI applies only when this class is serialized on its
    ''' own. Every default here comes from a field initializer, which runs when the object is
    ''' constructed, so elements missing from a file keep these values.
    ''' </summary>
    <System.Xml.Serialization.XmlRoot("SCLI")>
    Public Class CYRIBEXPgSystemCliantInfo
        ''' <summary>エクセルファィルが格納されているフォルダー</summary>
        <System.Xml.Serialization.XmlElement("CI0003")>
        Public Str_XlsxFolder As String
        ''' <summary>写真ファイルが格納されているフォルダー</summary>
        <System.Xml.Serialization.XmlElement("CI0004")>
        Public Str_PictureFolder As String
        ''' <summary>ファイル指定種別</summary>
        <System.Xml.Serialization.XmlElement("CI1001")>
        Public Int_GetFileStyle As Integer = PG_GET_FILE_STYLE.SelectTwoFiles
        ''' <summary>取得ファイル名１</summary>
        <System.Xml.Serialization.XmlElement("CI1002")>
        Public Str_File1 As String
        ''' <summary>取得ファイル名２</summary>
        <System.Xml.Serialization.XmlElement("CI1003")>
        Public Str_File2 As String
        ''' <summary>1フォルダー内のファイルパス</summary>
        <System.Xml.Serialization.XmlElement("CI1004")>
        Public Str_OneFolder As String
        ''' <summary>1フォルダー内に含まれているサブフォルダー含めて読み込む[True]</summary>
        <System.Xml.Serialization.XmlElement("CI1005")>
        Public Bln_OneFolder_SubFolder As Boolean = False
        ''' <summary>結果出力先ファイル格納フォルダー</summary>
        <System.Xml.Serialization.XmlElement("CI1006")>
        Public Str_ResultFolder As String
        ''' <summary>今回のメイン結果出力先格納フォルダー</summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Str_RunResultFolder As String
        ''' <summary>結果出力のフォルダー確認はカレントの年月日に基づく[True]</summary>
        <System.Xml.Serialization.XmlElement("CI1007")>
        Public Bln_ResultYMDCleateFolder As Boolean = True
        ''' <summary>結果を含まないもの フォルダー用１</summary>
        <System.Xml.Serialization.XmlElement("CI1008")>
        Public Str_Folder2_1 As String
        ''' <summary>結果を含まないもの フォルダー用２</summary>
        <System.Xml.Serialization.XmlElement("CI1009")>
        Public Str_Folder2_2 As String
        ''' <summary>結果を含まないもの フォルダー用１、２ サブフォルダーを含む[True]</summary>
        <System.Xml.Serialization.XmlElement("CI1010")>
        Public Bln_Folder2_SubFolder As Boolean = True
        ''' <summary>結果をCSVにする ファィル名（フォルダーを含まない）</summary>
        <System.Xml.Serialization.XmlElement("CI1011")>
        Public Str_Result_CsvFile As String = ""
        ''' <summary>エクセルの構成内容同一ファィル 発生の場合 異常処理停止[True]</summary>
        <System.Xml.Serialization.XmlElement("CI1012")>
        Public Bln_NoCheckExcelEqualFile As Boolean = True

        ''' <summary>CLAHE []</summary>
        <System.Xml.Serialization.XmlElement("CI2001")>
        Public Bln_CreateCLAHE As Boolean = False
        ''' <summary>ビット反転[]</summary>
        <System.Xml.Serialization.XmlElement("CI2002")>
        Public Bln_BitwiseNot As Boolean = False
        ''' <summary>形状 変な歪み[]</summary>
        <System.Xml.Serialization.XmlElement("CI2003")>
        Public Bln_CheckWrongAspect As Boolean = False
        ''' <summary>しきい値ｓｈａｐｅmatch []</summary>
        <System.Xml.Serialization.XmlElement("CI2004")>
        Public Dbl_threshold_MatchTemplate As Double = 0.8
        ''' <summary>形状按分 []</summary>
        <System.Xml.Serialization.XmlElement("CI2005")>
        Public Int_ShapeMatchModes As Integer = 2
        ''' <summary>Hist 画像比較[]</summary>
        <System.Xml.Serialization.XmlElement("CI2006")>
        Public Bln_CompareHist As Boolean = False
        ''' <summary>Hist しきい値[]</summary>
        <System.Xml.Serialization.XmlElement("CI2007")>
        Public Dbl_threshold_Hist As Double = 0.8
        ''' <summary>Hist  比較方法[]</summary>
        <System.Xml.Serialization.XmlElement("CI2008")>
        Public Int_HistCompMethods As Integer = 0
        ''' <summary>比較（爆速）[]</summary>
        <System.Xml.Serialization.XmlElement("CI2009")>
        Public Bln_EqualFileCheck As Boolean = False
        ''' <summary>テンプレート[]</summary>
        <System.Xml.Serialization.XmlElement("CI2010")>
        Public Bln_Template As Boolean = False
        '''<summary>エッジ設定[]</summary>
        <System.Xml.Serialization.XmlElement("CI2011")>
        Public Bln_Edge As Boolean = False
        ''' <summary>エッジ しきい値（最小）[]</summary>
        <System.Xml.Serialization.XmlElement("CI2012")>
        Public Dbl_threshold_Hysteresis_min As Double = 120
        ''' <summary>エッジ しきい値（最大）[]</summary>
        <System.Xml.Serialization.XmlElement("CI2013")>
        Public Dbl_threshold_Hysteresis_max As Double = 255
        ''' <summary>エッジ しきい値 自動</summary>
        <System.Xml.Serialization.XmlElement("CI2014")>
        Public Bln_Edge_threshold_Hysteresis_Auto As Boolean = True
        ''' <summary>トリミング[]</summary>
        <System.Xml.Serialization.XmlElement("CI2016")>
        Public Bln_TrimmingCheck As Boolean = False
        ''' <summary>トリミング 拡大[]</summary>
        <System.Xml.Serialization.XmlElement("CI2017")>
        Public Bln_TrimmingZoomCheck As Boolean = True
        ''' <summary>テンプレートマッチング</summary>
        <System.Xml.Serialization.XmlElement("CI2025")>
        Public Int_TemplateMatchModes As Integer = 5
        ''' <summary>変換色 HSV</summary>
        <System.Xml.Serialization.XmlElement("CI2026")>
        Public Bln_ChangeColorHsv As Boolean = False
        ''' <summary>変換色 GRAY</summary>
        <System.Xml.Serialization.XmlElement("CI2027")>
        Public Bln_ColorGRAY As Boolean = True
        ''' <summary>変換色 Gray スケール</summary>
        <System.Xml.Serialization.XmlElement("CI2028")>
        Public Int_ColorGrayScaleStyle As Integer = 1
        ''' <summary>サイジングスタイル</summary>
        <System.Xml.Serialization.XmlElement("CI2029")>
        Public Int_ResizeStyle As Integer = 7
        ''' <summary>サイジング分割数　縦横</summary>
        <System.Xml.Serialization.XmlElement("CI2030")>
        Public Int_ResizeGridCount As Integer = 2
        ''' <summary>ヒストグラムスタイル</summary>
        <System.Xml.Serialization.XmlElement("CI2031")>
        Public Int_HistgramStyle As Integer = 1
        ''' <summary>ヒストグラムレベル　Gray_Scale レベル[8～256]</summary>
        <System.Xml.Serialization.XmlElement("CI2032")>
        Public Int_HistgramLevel As Integer = 256
        ''' <summary>比較分析番号　０：HSV-H,1：HSV-S,2：HSV-V </summary>
        <System.Xml.Serialization.XmlElement("CI2033")>
        Public Int_AnalysisNo As Integer = 0

        ''' <summary>
        ''' Created by its initializer, so a file without CI3001 still yields a display size object
        ''' with its own defaults.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("CI3001")>
        Public Cls_DispSize As CYRIBEXPgSystemDispSizeInfo = New CYRIBEXPgSystemDispSizeInfo
        ''' <summary>結果表示 設定状況　左上位置（論理座標）および大きさ　Cm</summary>
        <System.Xml.Serialization.XmlElement("CI3002")>
        Public RectF_ViewResult As RectangleF = New RectangleF
        ''' <summary>設定時刻 表示設定 Display：論理座標 CSV出力 印刷 設定時　最小表示単位　mm</summary>
        <System.Xml.Serialization.XmlElement("CI3003")>
        Public RectF_DialogCsvData As RectangleF = New RectangleF

        ''' <summary>出力先指定</summary>
        <System.Xml.Serialization.XmlElement("CI4001")>
        Public Int_OutStyle As CYRIBEX_PG_OutStyle = CYRIBEX_PG_OutStyle.Out_Display
        ''' <summary>出力エクセルスタイル</summary>
        <System.Xml.Serialization.XmlElement("CI4002")>
        Public Int_OutExcelStyle As XlFileFormat = XlFileFormat.xlWorkbookNormal
        ''' <summary>エクセル　装飾方法</summary>
        <System.Xml.Serialization.XmlElement("CI4003")>
        Public Int_OutExcel_Ornament As CYRIBEX_EXCEL_ORNAMENT_STYLE = CYRIBEX_EXCEL_ORNAMENT_STYLE.Style_Nothing

        ''' <summary>
        ''' Excluded from the XML; the file keeps only the code page number in CI4004. The field
        ''' starts as Encoding.Default, which need not match code page 932, and this class does not
        ''' convert between the two fields.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnore()>
        Public Enc_CsvEncodeing As System.Text.Encoding = System.Text.Encoding.Default
        ''' <summary>
        ''' Code page number. 932 is the Windows Shift_JIS code page.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("CI4004")>
        Public Int_CsvEncodeing As Integer = 932
        ''' <summary>
        ''' Stored only as a number, with 200 as the default limit.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("CI4005")>
        Public Int_ViewResult_ListMaxCount As Integer = 200
        ''' <summary>
        ''' Written by member name, since CYRIBEX_DATA_VIEW_SORT has no XmlEnum attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("CI4006")>
        Public Int_DataView_Sort As CYRIBEX_DATA_VIEW_SORT = CYRIBEX_DATA_VIEW_SORT.Sort_MatchShapes
        ''' <summary>処理後 処理を残す スタイル</summary>
        <System.Xml.Serialization.XmlElement("CI4007")>
        Public Int_ExclusionStyle As CYRIBEX_EXCLUSION_STYLE = CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE

        ''' <summary>写真の大きさ 設定　スタイル</summary>
        <System.Xml.Serialization.XmlElement("CI5001")>
        Public Int_GetPictureStyle As Integer = 0
        ''' <summary>写真 幅を指定する[True]</summary>
        <System.Xml.Serialization.XmlElement("CI5002")>
        Public Bln_GetPictureStyle_Width As Boolean = True
        ''' <summary>写真 幅　幅Cm</summary>
        <System.Xml.Serialization.XmlElement("CI5003")>
        Public Int_GetPictureStyle_Width As Integer = 24
        ''' <summary>写真 高さを指定する[True]</summary>
        <System.Xml.Serialization.XmlElement("CI5004")>
        Public Bln_GetPictureStyle_Height As Boolean = True
        ''' <summary>写真 高さ　高さCm</summary>
        <System.Xml.Serialization.XmlElement("CI5005")>
        Public Int_GetPictureStyle_Height As Integer = 24

        ''' <summary>同一ファイル発見 : 設定背景色</summary>
        <System.Xml.Serialization.XmlIgnore>
        Public Int_Equal_FileCompare_FileColor As Color = Color.Red
        ''' <summary>
        ''' Computed once, at construction, from the Color field above. ToWin32 packs a color as
        ''' 0x00BBGGRR, so Red (R 255, G 0, B 0) gives 255. Field initializers run in declaration
        ''' order, so each Color field must be declared before its integer. Only the integer is
        ''' written and read: a Color changed later reaches the file only if this value is also
        ''' updated, and loading this value leaves the Color at Red.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("CI6001")>
        Public Int_Equal_FileCompare_FileColor_Value As Integer = ColorTranslator.ToWin32(Me.Int_Equal_FileCompare_FileColor)
        ''' <summary>スクリプト処理->テンプレートを利用する場合:False 　テンプレートを利用して 同一ファイル発見: 設定背景色</summary>
        <System.Xml.Serialization.XmlIgnore>
        Public Int_TemplateCheck_1_MatchShapes_0_FileColor As Color = Color.Red
        ''' <summary>
        ''' Pairs with the Color field above in the same way as CI6001. Red again packs to 255.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("CI6002")>
        Public Int_TemplateCheck_1_MatchShapes_0_FileColor_Value As Integer = ColorTranslator.ToWin32(Me.Int_TemplateCheck_1_MatchShapes_0_FileColor)
        ''' <summary>Shapes同一ファイル発見:設定背景色</summary>
        <System.Xml.Serialization.XmlIgnore>
        Public Int_MatchShapes_0_FileColor As Color = Color.Red
        ''' <summary>
        ''' Pairs with Int_MatchShapes_0_FileColor in the same way as CI6001, so it defaults to 255.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("CI6003")>
        Public Int_MatchShapes_0_FileColor_Value As Integer = ColorTranslator.ToWin32(Me.Int_MatchShapes_0_FileColor)
        ''' <summary>同一ファイル検索 :  Shapes同一ファイル検索の判定: 設定背景色</summary>
        <System.Xml.Serialization.XmlIgnore>
        Public Int_MatchShapes_n_FileColor As Color = Color.Yellow
        ''' <summary>
        ''' Yellow (R 255, G 255, B 0) packs as 0x0000FFFF, so this field defaults to 65535. Like
        ''' the other color integers, it is the only form of the color stored.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("CI6004")>
        Public Int_MatchShapes_n_FileColor_Value As Integer = ColorTranslator.ToWin32(Me.Int_MatchShapes_n_FileColor)

        ''' <summary>メインページ 指定　表示データースタイル</summary>
        <System.Xml.Serialization.XmlElement("CI7001")>
        Public Int_ListDisp_DispData As Integer = 0
        ''' <summary>メインページ 指定 CheckBox:Checked 検査値指定</summary>
        <System.Xml.Serialization.XmlElement("CI7002")>
        Public Dbl_ListDisp_CheckValue As Double = 35
        ''' <summary>メインページ 指定 赤色が含まれている場合:True </summary>
        <System.Xml.Serialization.XmlElement("CI7003")>
        Public Bln_SelectColorRed_Value0 As Boolean = True
        ''' <summary>メインページ 指定 赤色が含まれている場合:True 検査値指定</summary>
        <System.Xml.Serialization.XmlElement("CI7004")>
        Public Dbl_SelectColorRed_Value0 As Double = 0
        ''' <summary>メインページ 指定 黄色が含まれている場合:True  </summary>
        <System.Xml.Serialization.XmlElement("CI7005")>
        Public Bln_SelectColorYellow_Value As Boolean = True
        ''' <summary>メインページ 指定 黄色が含まれている場合:True 検査値指定</summary>
        <System.Xml.Serialization.XmlElement("CI7006")>
        Public Dbl_SelectColorYellow_Value As Double = 35

        ''' <summary>メインWindow状況 Left Top Width Hight WindoeStyle Normal等</summary>
        <System.Xml.Serialization.XmlElement("CI8001")>
        Public Cls_MainWindowState As Zenvavex_WindowState = New Zenvavex_WindowState
        ''' <summary>結果WindowState row</summary>
        <System.Xml.Serialization.XmlElement("CI8002")>
        Public Cls_ViewResultWindowState As Zenvavex_WindowState = New Zenvavex_WindowState

        ''' <summary>検出内容　処理１番号</summary>
        <System.Xml.Serialization.XmlElement("CI9001")>
        Public Int_RunNo_001 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_GLAY_SCALE
        ''' <summary>検出内容　処理２番号</summary>
        <System.Xml.Serialization.XmlElement("CI9002")>
        Public Int_RunNo_002 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
        ''' <summary>検出内容　処理３番号</summary>
        <System.Xml.Serialization.XmlElement("CI9003")>
        Public Int_RunNo_003 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
        ''' <summary>検出内容　処理４番号</summary>
        <System.Xml.Serialization.XmlElement("CI9004")>
        Public Int_RunNo_004 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
        ''' <summary>検出内容　処理５番号</summary>
        <System.Xml.Serialization.XmlElement("CI9005")>
        Public Int_RunNo_005 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
        ''' <summary>検出内容　処理６番号</summary>
        <System.Xml.Serialization.XmlElement("CI9006")>
        Public Int_RunNo_006 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
        ''' <summary>検出内容　処理７番号</summary>
        <System.Xml.Serialization.XmlElement("CI9007")>
        Public Int_RunNo_007 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
        ''' <summary>検出内容　処理８番号</summary>
        <System.Xml.Serialization.XmlElement("CI9008")>
        Public Int_RunNo_008 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
        ''' <summary>検出内容　処理９番号</summary>
        <System.Xml.Serialization.XmlElement("CI9009")>
        Public Int_RunNo_009 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
        ''' <summary>検出内容　処理１０番号</summary>
        <System.Xml.Serialization.XmlElement("CI9010")>
        Public Int_RunNo_010 As PG_CHECK_CONTENTS_RUN_NO = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING

        ''' <summary>検出内容　CreateCLAHE  contrastにおける閾値: clipLimit=2 There is no need to specify tileGridSize!</summary>
        <System.Xml.Serialization.XmlElement("CI9011")>
        Public Dbl_CreateCLAHE_clipLimit As Double = 2
        ''' <summary>検出内容　CreateCLAHE  サイズ、正方形に配列するピクセル数 Default:tileGridSize=Size(8, 8)) There is no need to specify tileGridSize!</summary>
        <System.Xml.Serialization.XmlElement("CI9012")>
        Public Dbl_CreateCLAHE_SizeNo As Double = 8
        ''' <summary>検出内容　ガンマ補正</summary>
        <System.Xml.Serialization.XmlElement("CI9013")>
        Public Dbl_GanmaCorrectionValue As Double = 1
        ''' <summary>検査内容　ガンマ補正値 最小</summary>
        <System.Xml.Serialization.XmlElement("CI9014")>
        Public Dbl_GanmaCorrectionValue_Min As Double = 1
        ''' <summary>検査内容　ガンマ補正値 最大</summary>
        <System.Xml.Serialization.XmlElement("CI9015")>
        Public Dbl_GanmaCorrectionValue_Max As Double = 1
        ''' <summary>検査内容　ガンマ検査　値の検査範囲数</summary>
        <System.Xml.Serialization.XmlElement("CI9016")>
        Public Int_GanmaCheck_Count As Double = 1
        ''' <summary>特殊な使用[0-3 ]</summary>
        <System.Xml.Serialization.XmlElement("CI9017")>
        Public Int_RunSpecial_001 As Integer = CYRIBEX_SPECIAL_001_STYLE.Style_Nothing
        ''' <summary>表示データ クラス内の出力条件判定値（各項目）</summary>
        <System.Xml.Serialization.XmlElement("CI9018")>
        Public Dbl_MainDisp_CheckValue As Double = 35
    End Class
    ''' <summary>
    ''' Plain record of a window's state, position and size. It has no constructor, so all five
    ''' integers start at 0, and a file lacking any of these elements leaves the field at 0. With no
    ''' XmlRoot in use here, instances appear in the file as CI8001 and CI8002.
    ''' </summary>
    Public Class Zenvavex_WindowState
        ''' <summary>
        ''' Declared as Integer, so the file holds a number, not an enum name.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("WS001")>
        Public WindowState As Integer
        <System.Xml.Serialization.XmlElement("WS002")>
        Public Top As Integer
        <System.Xml.Serialization.XmlElement("WS003")>
        Public Left As Integer
        <System.Xml.Serialization.XmlElement("WS004")>
        Public Height As Integer
        <System.Xml.Serialization.XmlElement("WS005")>
        Public Width As Integer
    End Class
    ''' <summary>
    ''' Nested in the client settings as CI3001, so the root name SDSI applies only when this class
    ''' is serialized on its own.
    ''' </summary>
    <System.Xml.Serialization.XmlRoot("SDSI")>
    Public Class CYRIBEXPgSystemDispSizeInfo
        ''' <summary>
        ''' Starts at STATE_NORMAL from the initializer. The enum type is declared in CYRIBEXClass,
        ''' so whether the file holds a name or a number depends on how that enum is declared.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("SDSI01")>
        Public Int_DispSize As CYRIBEXClass.CYRIBEX_ControlStateInfo.CYRIBEX_CONTROL_STATE_STYLE = CYRIBEXClass.CYRIBEX_ControlStateInfo.CYRIBEX_CONTROL_STATE_STYLE.STATE_NORMAL
        ''' <summary>
        ''' Also written by member name; renames in CYRIBEXTextBox affect existing settings
        ''' files.
        ''' </summary>
        <System.Xml.Serialization.XmlElement("SDSI02")>
        Public Int_InputTextSize As CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE = CYRIBEXTextBox.CYRIBEX_TEXT_INPUT_TEXT_SIZE.SIZE_NORMAL
    End Class
End Class
