// A stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel) for running on
// Linux/Mono. It is not Excel: it holds only the members that LANMETRO's VB code calls. This file: the
// workbook read by NPOI, its worksheets and their shapes. Activating or selecting only records the state.

using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    public class Workbook
    {
        private readonly Application _app;
        private readonly IWorkbook _book;
        private readonly string _path;
        private readonly bool _readOnly;
        private readonly Sheets _sheets;
        private bool _closed;

        internal Workbook(Application app, IWorkbook book, string path, bool readOnly)
        {
            _app = app;
            _book = book;
            _path = path;
            _readOnly = readOnly;
            _sheets = new Sheets(this);
        }

        internal IWorkbook Book => _book;

        /// <summary>The sheet last activated or selected (recorded only).</summary>
        internal Worksheet ActiveSheet { get; set; }

        /// <summary>The sheets last selected (recorded only).</summary>
        internal List<Worksheet> SelectedSheets { get; } = new List<Worksheet>();

        public Sheets Worksheets
        {
            get
            {
                CheckOpen();
                return _sheets;
            }
        }

        /// <summary>Records this workbook as the active one; nothing is shown.</summary>
        public void Activate()
        {
            CheckOpen();
            _app.ActiveWorkbook = this;
        }

        /// <summary>
        /// Writes the workbook as a real .xlsx. An .xls is converted with NPOI (sheets, cell values and
        /// the pictures at their anchors); an .xlsx/.xlsm is copied. Call it with named arguments.
        /// AddToMru is accepted and has no effect (the stand-in keeps no list of recent files).
        /// </summary>
        public void SaveAs(string Filename, XlFileFormat FileFormat = XlFileFormat.xlWorkbookDefault, object AddToMru = null)
        {
            CheckOpen();
            if (FileFormat != XlFileFormat.xlWorkbookDefault)
            {
                throw new NotSupportedException("The Excel stand-in saves only xlWorkbookDefault (.xlsx).");
            }
            string target = Path.GetFullPath(Filename);
            bool samePath = string.Equals(target, _path, StringComparison.Ordinal);
            if (samePath && _readOnly)
            {
                throw new COMException("'" + Filename + "' is open read-only and cannot be saved over.");
            }
            if (_book is HSSFWorkbook hssf)
            {
                XlsToXlsx.Write(hssf, target);
            }
            else if (!samePath)
            {
                File.Copy(_path, target, true);
            }
        }

        /// <summary>Closes the workbook. The stand-in never changes a workbook, so there is nothing to save.</summary>
        public void Close(object SaveChanges = null)
        {
            CheckOpen();
            if (SaveChanges != null && Convert.ToBoolean(SaveChanges))
            {
                throw new NotSupportedException("The Excel stand-in does not save a workbook on Close.");
            }
            _closed = true;
            _book.Close();
            _app.Workbooks.Remove(this);
        }

        private void CheckOpen()
        {
            if (_closed)
            {
                throw new COMException("The workbook is closed.");
            }
        }
    }

    public class Sheets
    {
        private readonly Workbook _workbook;
        private readonly List<Worksheet> _sheets = new List<Worksheet>();

        internal Sheets(Workbook workbook)
        {
            _workbook = workbook;
            for (int i = 0; i < workbook.Book.NumberOfSheets; i++)
            {
                _sheets.Add(new Worksheet(workbook, i));
            }
        }

        public int Count => _sheets.Count;

        /// <summary>By 1-based position or by name (case-insensitive, as Excel).</summary>
        public Worksheet this[object Index]
        {
            get
            {
                if (Index is string name)
                {
                    foreach (Worksheet sheet in _sheets)
                    {
                        if (string.Equals(sheet.Name, name, StringComparison.OrdinalIgnoreCase))
                        {
                            return sheet;
                        }
                    }
                }
                else
                {
                    int i = Convert.ToInt32(Index);
                    if (i >= 1 && i <= _sheets.Count)
                    {
                        return _sheets[i - 1];
                    }
                }
                throw new COMException("Invalid index.", unchecked((int)0x8002000B));
            }
        }
    }

    public class Worksheet
    {
        private readonly Workbook _workbook;
        private readonly int _index;

        internal Worksheet(Workbook workbook, int index)
        {
            _workbook = workbook;
            _index = index;
        }

        internal ISheet Sheet => _workbook.Book.GetSheetAt(_index);

        public string Name => _workbook.Book.GetSheetName(_index);

        public XlSheetVisibility Visible
        {
            get
            {
                if (_workbook.Book.IsSheetVeryHidden(_index))
                {
                    return XlSheetVisibility.xlSheetVeryHidden;
                }
                return _workbook.Book.IsSheetHidden(_index) ? XlSheetVisibility.xlSheetHidden : XlSheetVisibility.xlSheetVisible;
            }
        }

        public Shapes Shapes => new Shapes(this);

        /// <summary>Records this sheet as the active and only selected one; nothing is shown.</summary>
        public void Activate()
        {
            _workbook.ActiveSheet = this;
            _workbook.SelectedSheets.Clear();
            _workbook.SelectedSheets.Add(this);
        }

        /// <summary>Records the selection (Replace False adds to it); nothing is shown.</summary>
        public void Select(object Replace = null)
        {
            bool replace = Replace == null || Convert.ToBoolean(Replace);
            if (replace)
            {
                _workbook.SelectedSheets.Clear();
                _workbook.ActiveSheet = this;
            }
            if (!_workbook.SelectedSheets.Contains(this))
            {
                _workbook.SelectedSheets.Add(this);
            }
        }
    }

    public class Shapes
    {
        private readonly List<Shape> _shapes = new List<Shape>();

        internal Shapes(Worksheet worksheet)
        {
            ISheet sheet = worksheet.Sheet;
            IList<IShape> found = new List<IShape>();
            if (sheet is HSSFSheet hssf && hssf.DrawingPatriarch is HSSFPatriarch patriarch)
            {
                foreach (HSSFShape s in patriarch.Children)
                {
                    found.Add(s);
                }
            }
            else if (sheet is XSSFSheet xssf && xssf.GetDrawingPatriarch() is XSSFDrawing drawing)
            {
                foreach (XSSFShape s in drawing.GetShapes())
                {
                    found.Add(s);
                }
            }
            for (int i = 0; i < found.Count; i++)
            {
                _shapes.Add(new Shape(sheet, found[i], i + 1));
            }
        }

        public int Count => _shapes.Count;

        /// <summary>By 1-based position.</summary>
        public Shape this[object Index]
        {
            get
            {
                int i = Convert.ToInt32(Index);
                if (i < 1 || i > _shapes.Count)
                {
                    throw new COMException("Invalid index.", unchecked((int)0x8002000B));
                }
                return _shapes[i - 1];
            }
        }
    }

    public class Shape
    {
        private readonly Core.MsoShapeType _type;
        private readonly string _name;
        private readonly float _width;
        private readonly float _height;

        internal Shape(ISheet sheet, IShape shape, int position)
        {
            _type = XlsToXlsx.ShapeType(shape);
            _name = XlsToXlsx.ShapeName(shape, position);
            if (shape is IPicture picture && picture.ClientAnchor != null)
            {
                XlsToXlsx.AnchorSizeInPoints(sheet, picture.ClientAnchor, out _width, out _height);
            }
            else if (shape.Anchor is IClientAnchor anchor)
            {
                XlsToXlsx.AnchorSizeInPoints(sheet, anchor, out _width, out _height);
            }
        }

        public Core.MsoShapeType Type => _type;

        public string Name => _name;

        /// <summary>Width in points, from the shape's cell anchor.</summary>
        public float Width => _width;

        /// <summary>Height in points, from the shape's cell anchor.</summary>
        public float Height => _height;

        /// <summary>The stand-in has no clipboard rendering of shapes.</summary>
        public void CopyPicture(XlPictureAppearance Appearance = XlPictureAppearance.xlScreen, XlCopyPictureFormat Format = XlCopyPictureFormat.xlPicture)
        {
            throw new NotSupportedException("The Excel stand-in cannot copy a shape to the clipboard.");
        }
    }
}
