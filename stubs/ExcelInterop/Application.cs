// A stand-in for Microsoft Excel's interop assembly (Microsoft.Office.Interop.Excel) for running on
// Linux/Mono. It is not Excel and starts no Excel: it holds only the members that LANMETRO's VB code
// (Mdl_Excel) calls. Workbooks are read with NPOI; showing Excel only records the state and shows nothing.
// Mono's CreateObject("Excel.Application") finds this class through its ProgId when this DLL sits
// beside the exe.

using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using NPOI.SS.UserModel;

namespace Microsoft.Office.Interop.Excel
{
    [ProgId("Excel.Application")]
    public class Application
    {
        private readonly Workbooks _workbooks;

        public Application()
        {
            SystemCodePageProvider.PutFirst();
            _workbooks = new Workbooks(this);
        }

        /// <summary>The version of Excel whose default file format (.xlsx) SaveAs writes.</summary>
        public string Version => "16.0";

        /// <summary>Recorded only: nothing is shown.</summary>
        public bool Visible { get; set; }

        /// <summary>Recorded only: the stand-in never asks anything.</summary>
        public bool DisplayAlerts { get; set; } = true;

        public Workbooks Workbooks => _workbooks;

        /// <summary>Recorded ribbon state (SHOW.TOOLBAR("Ribbon", …)); nothing is shown.</summary>
        internal bool RibbonVisible { get; private set; } = true;

        /// <summary>The workbook last activated (recorded only).</summary>
        internal Workbook ActiveWorkbook { get; set; }

        /// <summary>
        /// Understands only SHOW.TOOLBAR("Ribbon",TRUE|FALSE), which it records; any other macro is
        /// not supported.
        /// </summary>
        public object ExecuteExcel4Macro(string String)
        {
            Match m = Regex.Match(String ?? "", @"^\s*SHOW\.TOOLBAR\(\s*""Ribbon""\s*,\s*(TRUE|FALSE)\s*\)\s*$", RegexOptions.IgnoreCase);
            if (!m.Success)
            {
                throw new NotSupportedException("The Excel stand-in does not run the macro: " + String);
            }
            RibbonVisible = string.Equals(m.Groups[1].Value, "TRUE", StringComparison.OrdinalIgnoreCase);
            return true;
        }

        /// <summary>Closes every open workbook without saving.</summary>
        public void Quit()
        {
            _workbooks.CloseAll();
            ActiveWorkbook = null;
            Visible = false;
        }
    }

    public class Workbooks
    {
        private readonly Application _app;
        private readonly List<Workbook> _open = new List<Workbook>();

        internal Workbooks(Application app)
        {
            _app = app;
        }

        /// <summary>
        /// Reads the workbook (.xls, .xlsx, .xlsm) with NPOI. A file that cannot be read throws, as
        /// Excel's Open does. Call it with named arguments: the stand-in keeps only these parameters.
        /// AddToMru is accepted and has no effect (the stand-in keeps no list of recent files).
        /// </summary>
        public Workbook Open(string Filename, object ReadOnly = null, object AddToMru = null)
        {
            string path;
            IWorkbook book;
            try
            {
                path = Path.GetFullPath(Filename);
                using (var stream = new MemoryStream(File.ReadAllBytes(path)))
                {
                    book = WorkbookFactory.Create(stream);
                }
            }
            catch (Exception ex)
            {
                throw new COMException("The Excel stand-in cannot open '" + Filename + "': " + ex.Message, ex);
            }
            var workbook = new Workbook(_app, book, path, ReadOnly != null && Convert.ToBoolean(ReadOnly));
            _open.Add(workbook);
            return workbook;
        }

        internal void Remove(Workbook workbook)
        {
            _open.Remove(workbook);
            if (_app.ActiveWorkbook == workbook)
            {
                _app.ActiveWorkbook = null;
            }
        }

        internal void CloseAll()
        {
            foreach (Workbook workbook in _open.ToArray())
            {
                workbook.Close(false);
            }
        }
    }

    /// <summary>
    /// NPOI's zip code (SharpZipLib) asks Encoding.GetEncoding(0) for every zip stream it reads or writes. The host
    /// program registers System.Text.Encoding.CodePages' provider, whose answer for code page 0 calls kernel32
    /// (GetCPInfoExW) and throws on Mono, and the runtime asks the providers in the order they were registered.
    /// This provider, put first, answers code page 0 as the runtime does without providers (Encoding.Default) and
    /// leaves every other code page to the others. Real Excel runs in a process of its own and never meets this.
    /// </summary>
    internal sealed class SystemCodePageProvider : EncodingProvider
    {
        private static readonly SystemCodePageProvider Instance = new SystemCodePageProvider();

        /// <summary>Puts this provider ahead of those already registered (Mono's private list).</summary>
        internal static void PutFirst()
        {
            FieldInfo providers = typeof(EncodingProvider).GetField("s_providers", BindingFlags.NonPublic | BindingFlags.Static);
            FieldInfo sync = typeof(EncodingProvider).GetField("s_InternalSyncObject", BindingFlags.NonPublic | BindingFlags.Static);
            if (providers == null || sync == null)
            {
                return;
            }
            lock (sync.GetValue(null))
            {
                var list = new List<EncodingProvider> { Instance };
                if (providers.GetValue(null) is EncodingProvider[] registered)
                {
                    list.AddRange(Array.FindAll(registered, p => p != Instance));
                }
                providers.SetValue(null, list.ToArray());
            }
        }

        public override Encoding GetEncoding(int codepage)
        {
            return codepage == 0 ? Encoding.Default : null;
        }

        public override Encoding GetEncoding(string name)
        {
            return null;
        }
    }
}
