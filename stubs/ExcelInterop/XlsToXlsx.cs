// A stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel) for running on
// Linux/Mono. It is not Excel. This file: the .xls → .xlsx conversion behind Workbook.SaveAs, done with
// NPOI (every sheet with its cell values, column widths and row heights, and its pictures placed at their
// anchors), and the shape facts (kind, name, size) read from NPOI's shapes.

using System;
using System.Collections.Generic;
using System.IO;
using NPOI.HSSF.Record;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;
using MsoShapeType = Microsoft.Office.Core.MsoShapeType;

namespace Microsoft.Office.Interop.Excel
{
    internal static class XlsToXlsx
    {
        private const double PointsPerPixel = 72.0 / 96.0;
        private const int EmuPerPixel = 9525;
        private const int EmuPerPoint = 12700;

        internal static void Write(HSSFWorkbook source, string target)
        {
            var book = new XSSFWorkbook();
            var styles = new Dictionary<string, ICellStyle>();

            // Sheets first, so that formulas naming another sheet can be parsed.
            for (int i = 0; i < source.NumberOfSheets; i++)
            {
                book.CreateSheet(source.GetSheetName(i));
            }
            for (int i = 0; i < source.NumberOfSheets; i++)
            {
                var from = (HSSFSheet)source.GetSheetAt(i);
                var to = (XSSFSheet)book.GetSheetAt(i);
                CopyCells(from, to, book, styles);
                CopyColumns(from, to);
                var patriarch = from.DrawingPatriarch as HSSFPatriarch;
                if (patriarch != null)
                {
                    // Only pictures that sit directly on the sheet are copied. Charts, comments,
                    // text boxes, grouped pictures and other shapes, which Excel would keep, are
                    // dropped.
                    CopyPictures(from, patriarch, to, book);
                }
                if (source.IsSheetVeryHidden(i))
                {
                    book.SetSheetHidden(i, SheetState.VeryHidden);
                }
                else if (source.IsSheetHidden(i))
                {
                    book.SetSheetHidden(i, SheetState.Hidden);
                }
            }
            if (source.NumberOfSheets > 0)
            {
                book.SetActiveSheet(source.ActiveSheetIndex);
                book.FirstVisibleTab = source.FirstVisibleTab;
            }

            using (var stream = new FileStream(target, FileMode.Create, FileAccess.Write))
            {
                book.Write(stream, true);
            }
            book.Close();
        }

        /// <summary>
        /// Copies the widths the .xls sets column by column (its COLINFO widths are in the unit of the .xlsx
        /// &lt;col&gt; width), the default width (characters without padding: the .xlsx baseColWidth) and the
        /// default row height.
        /// </summary>
        private static void CopyColumns(HSSFSheet from, XSSFSheet to)
        {
            foreach (ColumnInfoRecord info in from.Sheet.ColumnInfos)
            {
                for (int c = info.FirstColumn; c <= info.LastColumn; c++)
                {
                    to.SetColumnWidth(c, Math.Min(info.ColumnWidth, 255 * 256));
                    to.SetColumnHidden(c, info.IsHidden);
                }
            }
            var format = to.GetCTWorksheet().sheetFormatPr;
            if (format != null && from.DefaultColumnWidth != 8)
            {
                format.baseColWidth = (uint)from.DefaultColumnWidth;
            }
            to.DefaultRowHeight = from.DefaultRowHeight;
        }

        /// <summary>Copies rows (height) and cell values (with their number format).</summary>
        private static void CopyCells(HSSFSheet from, XSSFSheet to, XSSFWorkbook book, Dictionary<string, ICellStyle> styles)
        {
            for (int r = from.FirstRowNum; r <= from.LastRowNum; r++)
            {
                IRow row = from.GetRow(r);
                if (row == null)
                {
                    continue;
                }
                IRow newRow = to.CreateRow(r);
                newRow.Height = row.Height;
                newRow.ZeroHeight = row.ZeroHeight;
                foreach (ICell cell in row.Cells)
                {
                    ICell newCell = newRow.CreateCell(cell.ColumnIndex);
                    CellType type = cell.CellType;
                    if (type == CellType.Formula)
                    {
                        try
                        {
                            newCell.SetCellFormula(cell.CellFormula);
                        }
                        catch (Exception)
                        {
                            // A formula NPOI cannot carry over (an external or defined name) keeps its last value.
                        }
                        type = cell.CachedFormulaResultType;
                    }
                    switch (type)
                    {
                        case CellType.Numeric:
                            newCell.SetCellValue(cell.NumericCellValue);
                            break;
                        case CellType.String:
                            newCell.SetCellValue(cell.StringCellValue);
                            break;
                        case CellType.Boolean:
                            newCell.SetCellValue(cell.BooleanCellValue);
                            break;
                        case CellType.Error:
                            newCell.SetCellErrorValue(cell.ErrorCellValue);
                            break;
                    }
                    if (cell.CellStyle != null && cell.CellStyle.DataFormat != 0)
                    {
                        string format = cell.CellStyle.GetDataFormatString();
                        if (!styles.TryGetValue(format, out ICellStyle style))
                        {
                            style = book.CreateCellStyle();
                            // The new style carries only the number format. The source cell's
                            // font, alignment, borders and fill are not copied, unlike in Excel.
                            style.DataFormat = book.CreateDataFormat().GetFormat(format);
                            styles.Add(format, style);
                        }
                        newCell.CellStyle = style;
                    }
                }
            }
        }

        /// <summary>Places each top-level picture of the sheet at the same cells and offsets.</summary>
        private static void CopyPictures(HSSFSheet from, HSSFPatriarch patriarch, XSSFSheet to, XSSFWorkbook book)
        {
            XSSFDrawing drawing = null;
            int position = 0;
            foreach (HSSFShape shape in patriarch.Children)
            {
                position++;
                if (!(shape is HSSFPicture picture) || picture.PictureData == null || picture.ClientAnchor == null)
                {
                    continue;
                }
                IClientAnchor a = picture.ClientAnchor;
                var anchor = new XSSFClientAnchor(
                    (int)Math.Round(a.Dx1 / 1024.0 * from.GetColumnWidthInPixels(a.Col1) * EmuPerPixel),
                    (int)Math.Round(a.Dy1 / 256.0 * RowHeightInPoints(from, a.Row1) * EmuPerPoint),
                    (int)Math.Round(a.Dx2 / 1024.0 * from.GetColumnWidthInPixels(a.Col2) * EmuPerPixel),
                    (int)Math.Round(a.Dy2 / 256.0 * RowHeightInPoints(from, a.Row2) * EmuPerPoint),
                    a.Col1, a.Row1, a.Col2, a.Row2);
                anchor.AnchorType = a.AnchorType;
                if (drawing == null)
                {
                    drawing = (XSSFDrawing)to.CreateDrawingPatriarch();
                }
                int index = book.AddPicture(picture.PictureData.Data, picture.PictureData.PictureType);
                var created = (XSSFPicture)drawing.CreatePicture(anchor, index);
                created.Name = ShapeName(picture, position);
            }
        }

        internal static MsoShapeType ShapeType(IShape shape)
        {
            if (shape is IPicture)
            {
                return MsoShapeType.msoPicture;
            }
            if (shape is HSSFShapeGroup || shape is XSSFShapeGroup)
            {
                return MsoShapeType.msoGroup;
            }
            if (shape is HSSFComment)
            {
                return MsoShapeType.msoComment;
            }
            if (shape is HSSFTextbox || shape is XSSFTextBox)
            {
                return MsoShapeType.msoTextBox;
            }
            if (shape is XSSFGraphicFrame)
            {
                return MsoShapeType.msoChart;
            }
            // Any kind not matched above falls through to msoAutoShape here. This includes lines
            // and form controls, which Excel reports with their own MsoShapeType values.
            return MsoShapeType.msoAutoShape;
        }

        /// <summary>
        /// The name stored with the shape (an .xls keeps it NUL-terminated), else "Picture n" / "Shape n" by
        /// its position on the sheet.
        /// </summary>
        internal static string ShapeName(IShape shape, int position)
        {
            string name = shape.ShapeName?.TrimEnd('\0');
            if (!string.IsNullOrEmpty(name))
            {
                return name;
            }
            return (shape is IPicture ? "Picture " : "Shape ") + position;
        }

        internal static void AnchorSizeInPoints(ISheet sheet, IClientAnchor anchor, out float width, out float height)
        {
            bool hssf = anchor is HSSFClientAnchor;
            double x1 = ColumnStart(sheet, anchor.Col1) + (hssf ? anchor.Dx1 / 1024.0 * ColumnWidthInPoints(sheet, anchor.Col1) : anchor.Dx1 / (double)EmuPerPoint);
            double x2 = ColumnStart(sheet, anchor.Col2) + (hssf ? anchor.Dx2 / 1024.0 * ColumnWidthInPoints(sheet, anchor.Col2) : anchor.Dx2 / (double)EmuPerPoint);
            double y1 = RowStart(sheet, anchor.Row1) + (hssf ? anchor.Dy1 / 256.0 * RowHeightInPoints(sheet, anchor.Row1) : anchor.Dy1 / (double)EmuPerPoint);
            double y2 = RowStart(sheet, anchor.Row2) + (hssf ? anchor.Dy2 / 256.0 * RowHeightInPoints(sheet, anchor.Row2) : anchor.Dy2 / (double)EmuPerPoint);
            width = (float)Math.Abs(x2 - x1);
            height = (float)Math.Abs(y2 - y1);
        }

        private static double ColumnWidthInPoints(ISheet sheet, int column)
        {
            return sheet.IsColumnHidden(column) ? 0 : sheet.GetColumnWidthInPixels(column) * PointsPerPixel;
        }

        private static double ColumnStart(ISheet sheet, int column)
        {
            double x = 0;
            for (int c = 0; c < column; c++)
            {
                x += ColumnWidthInPoints(sheet, c);
            }
            return x;
        }

        private static double RowHeightInPoints(ISheet sheet, int row)
        {
            IRow r = sheet.GetRow(row);
            if (r == null)
            {
                return sheet.DefaultRowHeightInPoints;
            }
            return r.ZeroHeight ? 0 : r.HeightInPoints;
        }

        private static double RowStart(ISheet sheet, int row)
        {
            double y = 0;
            for (int r = 0; r < row; r++)
            {
                y += RowHeightInPoints(sheet, r);
            }
            return y;
        }
    }
}
