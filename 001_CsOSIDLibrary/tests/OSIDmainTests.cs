/*
 * Runs the full comparison on small generated images in a temporary run folder with FILE1 and
 * FILE2 subfolders, then reads back the result CSV. NewOsidInfo builds a grayscale-only run over
 * the given pictures, and each test changes only the settings it needs. The tests cover ranking
 * and CSV quoting in Shift_JIS, the gamma column, stopping from a progress callback, the return
 * code for iGetFileStyle 2 with no pictures, and GetImage scaling. Each test gets its own folder,
 * which Dispose deletes.
 */
using Microsoft.VisualBasic.FileIO;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using Xunit;
using static CsOSIDLibrary.Zenvavex_Class;

namespace CsOSIDLibrary.Tests
{
    public class OSIDmainTests : IDisposable
    {
        private readonly string sRunFolder;

        public OSIDmainTests()
        {
            // Init must run before anything reaches OpenCV, so that System.Drawing and WinForms
            // load first.
            TestEnvironment.Init();
            sRunFolder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
            Directory.CreateDirectory(Path.Combine(sRunFolder, "FILE1"));
            Directory.CreateDirectory(Path.Combine(sRunFolder, "FILE2"));
        }

        public void Dispose()
        {
            Directory.Delete(sRunFolder, true);
        }

        /// <summary>白地に黒い図形 (0=楕円、1=三角、2 以上=大きさの違う四角) の画像を保存</summary>
        internal static string SaveShape(string sPath, ImageFormat format, int iShape)
        {
            // For iShape 2 and up the rectangle is 10n × 8n, for example 20×16 for 2 and 70×56 for
            // 7, so no two test images are the same.
            using (Bitmap bmp = new Bitmap(120, 90))
            using (Graphics g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                if (iShape == 0)
                {
                    g.FillEllipse(Brushes.Black, 20, 15, 80, 60);
                }
                else if (iShape == 1)
                {
                    g.FillPolygon(Brushes.Black, new[] { new Point(10, 80), new Point(60, 10), new Point(110, 80) });
                }
                else
                {
                    g.FillRectangle(Brushes.Black, 5, 5, 10 * iShape, 8 * iShape);
                }
                bmp.Save(sPath, format);
            }
            return sPath;
        }

        private string PicturePath(string sSide, string sName)
        {
            return Path.Combine(sRunFolder, sSide, sName);
        }

        private OSID_Info NewOsidInfo(params Zenvavex_PictureFileInfo[] pictures)
        {
            // iResizeGridCount 8 matches a 72-pixel side under getAnalysisSide, and
            // iShapeMatchModes 2 selects I2.
            return new OSID_Info
            {
                sFolderPath = sRunFolder,
                sResultFilePath = Path.Combine(sRunFolder, "調査結果.csv"),
                sPicFolder1 = "FILE1",
                sPicFolder2 = "FILE2",
                iGetFileStyle = 0,
                iRunNo = new[] { 1 },
                iResizeGridCount = 8,
                iShapeMatchModes = 2,
                encoding_csv = Encoding.UTF8,
                zenvavex_PictureFilesInfoList = pictures.ToList(),
                zenvavex_SkipPictureFilesInfoList = new List<Zenvavex_PictureFileInfo>(),
                zenvavex_Background = new Zenvavex_Background()
            };
        }

        private static Zenvavex_PictureFileInfo Picture(string sPath, string sExcel, string sSheet, int iShapeNo)
        {
            // The picture name is only the file name; book, sheet and shape number are passed
            // through as they are.
            return new Zenvavex_PictureFileInfo { sFilePath = sPath, sExcelFilePath = sExcel, sheetName = sSheet, shapesNo = iShapeNo, sPictureName = Path.GetFileName(sPath) };
        }

        private static List<string[]> ReadCsv(string sPath, Encoding encoding)
        {
            List<string[]> records = new List<string[]>();
            using (TextFieldParser parser = new TextFieldParser(sPath, encoding))
            {
                // TextFieldParser understands quoted fields, so a comma or doubled quotes inside a
                // book or sheet name come back as a single field.
                parser.TextFieldType = FieldType.Delimited;
                parser.SetDelimiters(",");
                while (!parser.EndOfData)
                {
                    records.Add(parser.ReadFields());
                }
            }
            return records;
        }

        private static double Value(string[] row)
        {
            // Column 7 holds the MatchShapes score, which is parsed with the invariant culture.
            return double.Parse(row[7], CultureInfo.InvariantCulture);
        }

        [Fact]
        public void checkOSIDFile_WritesRankedResultCsvTheViewerCanRead()
        {
            Encoding sjis = Encoding.GetEncoding(932);
            // The comma in this book name, together with the quotes in the sheet name on side 2,
            // checks that the CSV fields are quoted and escaped.
            string sBook1 = Path.Combine(sRunFolder, "本, 1.xlsx");
            string sBook2 = Path.Combine(sRunFolder, "book2.xlsx");
            string a1 = SaveShape(PicturePath("FILE1", "a.png"), ImageFormat.Png, 0);
            string b1 = SaveShape(PicturePath("FILE1", "b.jpg"), ImageFormat.Jpeg, 0);
            string a2 = PicturePath("FILE2", "a.png");
            // a2 is a byte-for-byte copy of a1, so this pair must show FileCompare True and a
            // score of 0.
            File.Copy(a1, a2);
            string c2 = SaveShape(PicturePath("FILE2", "c.png"), ImageFormat.Png, 1);
            string sViewInfo = Path.Combine(sRunFolder, "調査結果表示.xml");
            // A leftover view file; the run must delete it, as checked after the call.
            File.WriteAllText(sViewInfo, "<old/>");

            OSID_Info info = NewOsidInfo(
                Picture(a1, sBook1, "シート1", 1), Picture(b1, sBook1, "シート1", 2),
                Picture(a2, sBook2, "表\"2\"", 1), Picture(c2, sBook2, "表\"2\"", 2));
            info.encoding_csv = sjis;

            int iRet;
            using (OSIDmain osid = new OSIDmain())
            {
                iRet = osid.checkOSIDFile(info);
            }

            Assert.Equal(0, iRet);
            Assert.False(File.Exists(sViewInfo));

            byte[] bytes = File.ReadAllBytes(info.sResultFilePath);
            string sText = sjis.GetString(bytes);
            Assert.Contains("シート1", sText);
            // Removing every CRLF must leave no bare LF behind, so all line breaks are CRLF.
            Assert.DoesNotContain("\n", sText.Replace("\r\n", ""));

            List<string[]> records = ReadCsv(info.sResultFilePath, sjis);
            Assert.Equal(new[] { "File1", "ExcelFile1", "Sheet1", "File2", "ExcelFile2", "Sheet2", "FileCompare", "MatchShapes", "SpecialRun", "Ranking_Total" }, records[0]);
            List<string[]> rows = records.Skip(1).ToList();
            Assert.Equal(4, rows.Count);
            Assert.All(rows, row => Assert.Equal(10, row.Length));

            string[] same = rows.Single(row => row[0] == a1 && row[3] == a2);
            // The identical pair has an empty SpecialRun column, because no special step was
            // configured, and rank 1.
            Assert.Equal(new[] { a1, sBook1, "シート1", a2, sBook2, "表\"2\"", "True", "0", "", "1" }, same);

            string[] different = rows.Single(row => row[0] == a1 && row[3] == c2);
            Assert.Equal("False", different[6]);
            Assert.True(Value(different) > 0);

            // JPEG も System.Drawing で読めて、同じ図形は違う図形より近い
            string[] jpeg = rows.Single(row => row[0] == b1 && row[3] == a2);
            // b1 is the same ellipse saved as JPEG, so despite compression it must score closer
            // than the triangle.
            Assert.True(Value(jpeg) < Value(different));

            // 似ている順に並び、順位は同じ値なら同じ順位
            for (int i = 0; i < rows.Count; i++)
            {
                // Rows with the same score share the previous rank; otherwise the rank is the
                // position plus 1, so scores 0, 0, 0.3 give ranks 1, 1, 3.
                int iRank = (i > 0 && Value(rows[i]) == Value(rows[i - 1])) ? int.Parse(rows[i - 1][9]) : i + 1;
                Assert.Equal(iRank.ToString(), rows[i][9]);
                Assert.True(i == 0 || Value(rows[i]) >= Value(rows[i - 1]));
            }
        }

        [Fact]
        public void checkOSIDFile_GammaRunKeepsTheBestGammaOfSide2()
        {
            string s1 = PicturePath("FILE1", "g.png");
            string s2 = PicturePath("FILE2", "g.png");
            using (Bitmap bmp1 = new Bitmap(72, 72))
            using (Bitmap bmp2 = new Bitmap(72, 72))
            {
                for (int y = 0; y < 72; y++)
                {
                    for (int x = 0; x < 72; x++)
                    {
                        // A horizontal ramp from 0 to 255, with rows 21 to 49 shifted by 128
                        // modulo 256; for example x = 71 gives 255 outside the band and 127 inside
                        // it.
                        int v = (x * 255 / 71 + (y > 20 && y < 50 ? 128 : 0)) % 256;
                        // Side 2 is side 1 squared in normalised terms; for example v = 128 gives
                        // 255·(0.502)² ≈ 64.
                        int v2 = (int)Math.Round(255 * Math.Pow(v / 255.0, 2));
                        bmp1.SetPixel(x, y, Color.FromArgb(v, v, v));
                        bmp2.SetPixel(x, y, Color.FromArgb(v2, v2, v2));
                    }
                }
                bmp1.Save(s1, ImageFormat.Png);
                bmp2.Save(s2, ImageFormat.Png);
            }
            OSID_Info info = NewOsidInfo(Picture(s1, "book1.xlsx", "S", 1), Picture(s2, "book2.xlsx", "S", 1));
            // Grayscale runs first and gamma second, and the gamma values tried come from the min,
            // max and count set below.
            info.iRunNo = new[] { 1, 7 };
            info.dGanmaCorrectionValue_Min = 0.5;
            info.dGanmaCorrectionValue_Max = 2;
            info.iGanmaCheck_Count = 3;

            Assert.Equal(0, new OSIDmain().checkOSIDFile(info));

            string[] row = ReadCsv(info.sResultFilePath, Encoding.UTF8)[1];
            // In runStep's table a gamma of 2 takes a square root, which undoes the squaring
            // applied to side 2; this row checks the text the run records for its chosen gamma.
            Assert.Equal("Gamma_Correction_No1:2:4", row[8]);
        }

        [Fact]
        public void checkOSIDFile_StopFromProgressWritesTheRowsDone()
        {
            string[] side1 = Enumerable.Range(0, 3).Select(i => SaveShape(PicturePath("FILE1", i + ".png"), ImageFormat.Png, 2 + i)).ToArray();
            string[] side2 = Enumerable.Range(0, 2).Select(i => SaveShape(PicturePath("FILE2", i + ".png"), ImageFormat.Png, 6 + i)).ToArray();
            OSID_Info info = NewOsidInfo(side1.Select(s => Picture(s, "book1.xlsx", "S", 1)).Concat(side2.Select(s => Picture(s, "book2.xlsx", "S", 1))).ToArray());
            BackgroundWorker worker = new BackgroundWorker { WorkerReportsProgress = true };
            List<int> stages = new List<int>();
            worker.ProgressChanged += (sender, e) =>
            {
                stages.Add(e.ProgressPercentage);
                OSID_Info state = (OSID_Info)e.UserState;
                // 画像①の 2 枚目を始めたところで中止ボタン
                if (e.ProgressPercentage == 6 && state.iFile1Count == 2)
                {
                    // The handler receives the same OSID_Info the run is using, so setting bStop
                    // here is how the run sees the stop request.
                    state.zenvavex_Background.bStop = true;
                }
            };
            info.zenvavex_Background.backgroundWorker = worker;
            info.doWorkEventArgs = new DoWorkEventArgs(info);

            int iRet = new OSIDmain().checkOSIDFile(info);

            // 90001 is the stop result. Only the first side-1 image finished before the stop, so
            // one row per side-2 picture (2 rows) is written.
            Assert.Equal(90001, iRet);
            Assert.True(info.doWorkEventArgs.Cancel);
            Assert.Equal(6, stages[0]);
            Assert.Contains(7, stages);
            List<string[]> rows = ReadCsv(info.sResultFilePath, Encoding.UTF8).Skip(1).ToList();
            Assert.Equal(2, rows.Count);
            Assert.All(rows, row => Assert.Equal(side1[0], row[0]));
        }

        [Fact]
        public void checkOSIDFile_RereshWithoutPictures_Returns10009()
        {
            OSID_Info info = NewOsidInfo();
            info.iGetFileStyle = 2;

            // With iGetFileStyle 2 and an empty picture list, the run returns 10009.
            Assert.Equal(10009, new OSIDmain().checkOSIDFile(info));
        }

        [Fact]
        public void GetImage_FromFile_ShrinksToFitAndReportsTheOriginalSize()
        {
            string sLarge = Path.Combine(sRunFolder, "large.png");
            string sSmall = Path.Combine(sRunFolder, "small.jpg");
            using (Bitmap bmp = new Bitmap(400, 200))
            {
                bmp.Save(sLarge, ImageFormat.Png);
            }
            using (Bitmap bmp = new Bitmap(50, 30))
            {
                bmp.Save(sSmall, ImageFormat.Jpeg);
            }

            using (OSIDmain osid = new OSIDmain())
            {
                using (Bitmap? large = osid.GetImage(sLarge, 100.0, 100.0, out float fLargeMag, out int iLargeW, out int iLargeH))
                {
                    // 400×200 scaled to fit 100×100 keeps its aspect ratio, giving magnification
                    // 0.25 and 100×50; the out values report the original size.
                    Assert.Equal(new Size(100, 50), large!.Size);
                    Assert.Equal(0.25f, fLargeMag);
                    Assert.Equal((400, 200), (iLargeW, iLargeH));
                }
                using (Bitmap? small = osid.GetImage(sSmall, 100.0, 100.0, out float fSmallMag, out int iSmallW, out int iSmallH))
                {
                    Assert.Equal(new Size(50, 30), small!.Size);
                    // An image already smaller than the box is not enlarged, so magnification is
                    // 1.
                    Assert.Equal(1f, fSmallMag);
                    Assert.Equal((50, 30), (iSmallW, iSmallH));
                }
                // A file that does not exist gives null rather than an exception.
                Assert.Null(osid.GetImage(Path.Combine(sRunFolder, "none.png"), 100.0, 100.0, out _, out _, out _));
            }
        }

        [Fact]
        public void GetImage_FromBitmap_LeavesTheSourceUsable()
        {
            using (Bitmap source = new Bitmap(300, 300))
            using (OSIDmain osid = new OSIDmain())
            using (Bitmap? result = osid.GetImage(source, 150.0, 100.0, out float fMag, out int iW, out int iH))
            {
                // 300×300 in a 150×100 box is limited by the height, so the result is 100×100.
                Assert.Equal(new Size(100, 100), result!.Size);
                Assert.NotSame(source, result);
                Assert.Equal(300, source.Width);
                // Writing a pixel after the call shows the source bitmap is still usable.
                source.SetPixel(0, 0, Color.Red);
            }
        }
    }
}
