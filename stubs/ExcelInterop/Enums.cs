// A stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel and the
// MsoShapeType of Microsoft.Office.Core) for running on Linux/Mono. It is not Excel: it holds only
// the types and members that LANMETRO's VB code calls. This file: the enumerations they use.

namespace Microsoft.Office.Interop.Excel
{
    /// <summary>File formats for Workbook.SaveAs. The stand-in writes only the default workbook (.xlsx).</summary>
    public enum XlFileFormat
    {
        xlWorkbookDefault = 51,
    }

    /// <summary>Appearance argument of Shape.CopyPicture.</summary>
    public enum XlPictureAppearance
    {
        xlScreen = 1,
        xlPrinter = 2,
    }

    /// <summary>Format argument of Shape.CopyPicture.</summary>
    public enum XlCopyPictureFormat
    {
        xlBitmap = 2,
        xlPicture = -4147,
    }

    /// <summary>Worksheet.Visible.</summary>
    public enum XlSheetVisibility
    {
        xlSheetVisible = -1,
        xlSheetHidden = 0,
        xlSheetVeryHidden = 2,
    }
}

namespace Microsoft.Office.Core
{
    /// <summary>Shape.Type. Only the kinds that the stand-in tells apart.</summary>
    public enum MsoShapeType
    {
        msoAutoShape = 1,
        msoChart = 3,
        msoComment = 4,
        msoGroup = 6,
        msoPicture = 13,
        msoTextBox = 17,
    }
}
