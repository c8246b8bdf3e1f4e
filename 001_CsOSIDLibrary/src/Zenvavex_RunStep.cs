/*
 * Loads images with System.Drawing, copies them into OpenCV Mats at a chosen size, runs a numbered
 * chain of preprocessing steps on them, and scores how alike two results are in shape. loadBitmap
 * returns a Bitmap that is independent of the file. bitmapToMat scales it onto a white 24-bit
 * canvas and copies it row by row into a BGR Mat. runSteps feeds each step's output into the next
 * step and disposes the intermediate Mats. getMatchShapes reduces both images to one channel and
 * caps the score at dNotComparable, while matToBitmap converts results back to Bitmaps for
 * display.
 */
using OpenCvSharp;

using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;

namespace CsOSIDLibrary
{
    /// <summary>画像の読み込みと前処理 (iRunNo の処理)。checkOSIDFile と FrmSettingCheck で共用</summary>
    /// <remarks>画像のデコードは System.Drawing だけで行う (OpenCV のコーデックは使わない)。
    /// Mono では libgdiplus と OpenCV の libjpeg が衝突するため、OpenCV を使う前に initGdiPlus() を呼ぶこと</remarks>
    internal static class Zenvavex_RunStep
    {
        #region 定義
        /// <summary>処理番号 (Dialog_RunOption の一覧と同じ並び)</summary>
        internal enum RUN_NO
        {
            /// <summary>
            /// runStep casts the int straight to this enum, so 0 and any number outside 1 to 7 take
            /// the default branch and pass the image through unchanged.
            /// </summary>
            RUN_NOTHING = 0,
            RUN_GLAY_SCALE = 1,
            RUN_EqualizeHist = 2,
            RUN_CreateCLAHE = 3,
            RUN_BitwiseNot = 4,
            RUN_ChangeColorHsv = 5,
            RUN_Edge = 6,
            /// <summary>
            /// This is the only step that reads the dGanma argument of runStep.
            /// </summary>
            RUN_Ganma = 7
        }

        /// <summary>処理名 (RUN_NO の順)</summary>
        private static readonly string[] sRunNames =
        {
            "実行なし",
            "グレースケール",
            "ヒストグラムの平坦化",
            "ヒストグラムの平坦化2",
            "ビット反転",
            "HSVに変換",
            "エッジ処理",
            "ガンマ補正"
        };

        /// <summary>比較できない値 (CSV_SOURCE_INFO.dMatchShapes の既定値)</summary>
        internal const double dNotComparable = 99999999;
        #endregion


        #region 初期化
        /// <summary>System.Drawing (GDI+) を OpenCV より先に読み込む</summary>
        internal static void initGdiPlus()
        {
            // Creating and disposing a 1×1 bitmap is enough to load the GDI+ native library; the
            // bitmap itself is not kept.
            using (new Bitmap(1, 1))
            {
            }
        }
        #endregion


        #region 画像の読み込み・変換
        /// <summary>画像ファイル読み込み (ファイルをロックしない)</summary>
        /// <param name="sPath">画像ファイルパス</param>
        /// <returns>画像のコピー、読めないときは null</returns>
        internal static Bitmap? loadBitmap(string sPath)
        {
            // bmp stays null until the copy exists, so a missing, locked or undecodable file ends
            // in the catch and returns null.
            Bitmap? bmp = null;
            try
            {
                // Reading all bytes first and decoding from memory leaves no handle open on the
                // file; new Bitmap(img) then copies the pixels, because an Image from FromStream
                // needs its stream for as long as it lives.
                using (MemoryStream ms = new MemoryStream(File.ReadAllBytes(sPath)))
                using (Image img = Image.FromStream(ms))
                {
                    bmp = new Bitmap(img);
                }
            }
            catch (Exception)
            {
                bmp?.Dispose();
                bmp = null;
            }
            return bmp;
        }

        /// <summary>iResizeStyle を InterpolationMode に変換 (範囲外は Default)</summary>
        internal static InterpolationMode getInterpolationMode(int iResizeStyle)
        {
            // Numbers 0 to 7 map directly onto InterpolationMode values, so 7 gives
            // HighQualityBicubic; -1 or 8 gives Default.
            return (iResizeStyle >= 0 && iResizeStyle <= (int)InterpolationMode.HighQualityBicubic) ? (InterpolationMode)iResizeStyle : InterpolationMode.Default;
        }

        /// <summary>解析サイズの一辺 (iResizeGridCount n → 8・(n+1))</summary>
        internal static int getAnalysisSide(int iResizeGridCount)
        {
            // The count is clamped to 0–9, so the side is always between 8 and 80; for example 8
            // gives 72, 12 gives 80 and -3 gives 8.
            return 8 * (Math.Max(0, Math.Min(9, iResizeGridCount)) + 1);
        }

        /// <summary>画像を指定サイズに縮小して Mat (CV_8UC3, BGR) にコピー</summary>
        /// <param name="bmp">元画像</param>
        /// <param name="iWidth">幅</param>
        /// <param name="iHeight">高さ</param>
        /// <param name="interpolationMode">縮小の補間方法</param>
        internal static Mat bitmapToMat(Bitmap bmp, int iWidth, int iHeight, InterpolationMode interpolationMode)
        {
            // Drawing onto a new 24bpp canvas converts any source pixel format and size in a
            // single pass, so the copy loop below only ever sees 3 bytes per pixel.
            using (Bitmap bmp24 = new Bitmap(iWidth, iHeight, PixelFormat.Format24bppRgb))
            {
                using (Graphics g = Graphics.FromImage(bmp24))
                {
                    // 透過部分は白
                    g.Clear(Color.White);
                    g.InterpolationMode = interpolationMode;
                    // The whole source is stretched into the target rectangle, so the aspect ratio
                    // is not kept.
                    g.DrawImage(bmp, new Rectangle(0, 0, iWidth, iHeight));
                }

                Mat mat = new Mat(iHeight, iWidth, MatType.CV_8UC3);
                BitmapData bd = bmp24.LockBits(new Rectangle(0, 0, iWidth, iHeight), ImageLockMode.ReadOnly, PixelFormat.Format24bppRgb);
                try
                {
                    // Rows are copied one at a time because Bitmap strides are padded to a
                    // multiple of 4 bytes; a width of 75 has 225 data bytes but a stride of 228.
                    // Format24bppRgb stores bytes as B, G, R, which matches OpenCV's BGR order, so
                    // no channel swap is needed.
                    byte[] bRow = new byte[iWidth * 3];
                    IntPtr pData = mat.Data;
                    long lStep = mat.Step();
                    for (int y = 0; y < iHeight; y++)
                    {
                        Marshal.Copy(bd.Scan0 + y * bd.Stride, bRow, 0, bRow.Length);
                        Marshal.Copy(bRow, 0, pData + (int)(y * lStep), bRow.Length);
                    }
                }
                finally
                {
                    // Unlocking in finally releases the bitmap even if a copy throws; the returned
                    // Mat belongs to the caller, who must dispose it.
                    bmp24.UnlockBits(bd);
                }
                return mat;
            }
        }

        /// <summary>Mat (CV_8UC1 / CV_8UC3) を Bitmap (24bpp) にコピー</summary>
        internal static Bitmap matToBitmap(Mat mat)
        {
            using (Mat bgr = new Mat())
            {
                // One-channel results such as grayscale, the HSV V channel or Canny edges are
                // widened to three equal channels so that the same 3-byte row copy works.
                if (mat.Channels() == 1)
                {
                    Cv2.CvtColor(mat, bgr, ColorConversionCodes.GRAY2BGR);
                }
                else
                {
                    mat.CopyTo(bgr);
                }

                int iWidth = bgr.Cols;
                int iHeight = bgr.Rows;
                IntPtr pData = bgr.Data;
                long lStep = bgr.Step();
                Bitmap bmp = new Bitmap(iWidth, iHeight, PixelFormat.Format24bppRgb);
                // WriteOnly is enough because every data byte of each row is overwritten by the
                // loop.
                BitmapData bd = bmp.LockBits(new Rectangle(0, 0, iWidth, iHeight), ImageLockMode.WriteOnly, PixelFormat.Format24bppRgb);
                try
                {
                    byte[] bRow = new byte[iWidth * 3];
                    for (int y = 0; y < iHeight; y++)
                    {
                        Marshal.Copy(pData + (int)(y * lStep), bRow, 0, bRow.Length);
                        // This is the reverse of bitmapToMat's copy: Mat rows are read at their
                        // step and written at the bitmap's padded stride.
                        Marshal.Copy(bRow, 0, bd.Scan0 + y * bd.Stride, bRow.Length);
                    }
                }
                finally
                {
                    bmp.UnlockBits(bd);
                }
                return bmp;
            }
        }
        #endregion


        #region 前処理
        /// <summary>処理名取得</summary>
        internal static string getStepName(int iRunNo)
        {
            // Numbers outside the table return "" rather than throwing; for example 4 gives ビット反転
            // and 8 gives "".
            return (iRunNo >= 0 && iRunNo < sRunNames.Length) ? sRunNames[iRunNo] : "";
        }

        /// <summary>処理を順番に実行</summary>
        /// <param name="src">元画像 (変更しない)</param>
        /// <param name="aryRunNo">処理番号の並び</param>
        /// <param name="osid_info">処理の設定値</param>
        /// <param name="dGanma">ガンマ補正値</param>
        /// <returns>処理後の画像 (新しい Mat)</returns>
        internal static Mat runSteps(Mat src, int[] aryRunNo, OSID_Info osid_info, double dGanma)
        {
            // Cloning keeps the caller's src untouched. Each pass disposes the previous Mat, so
            // only the final one survives, and an empty list returns just the clone.
            Mat mat = src.Clone();
            foreach (int iRunNo in aryRunNo)
            {
                Mat next = runStep(mat, iRunNo, osid_info, dGanma);
                mat.Dispose();
                mat = next;
            }
            return mat;
        }

        /// <summary>処理を 1 つ実行</summary>
        /// <param name="src">元画像 (変更しない)</param>
        /// <param name="iRunNo">処理番号</param>
        /// <param name="osid_info">処理の設定値</param>
        /// <param name="dGanma">ガンマ補正値</param>
        /// <returns>処理後の画像 (新しい Mat)</returns>
        internal static Mat runStep(Mat src, int iRunNo, OSID_Info osid_info, double dGanma)
        {
            // Every branch writes into this new Mat, so the caller always gets its own Mat even
            // when the step leaves the image unchanged.
            Mat dst = new Mat();
            switch ((RUN_NO)iRunNo)
            {
                case RUN_NO.RUN_GLAY_SCALE:
                    if (src.Channels() == 1)
                    {
                        src.CopyTo(dst);
                    }
                    else if (osid_info.iColorGrayScaleStyle == 0)
                    {
                        // RGB平均
                        using (Mat m = new Mat(1, 3, MatType.CV_32FC1, new Scalar(1.0 / 3)))
                        {
                            // Transform with a 1×3 matrix of 1/3 weights gives one channel equal
                            // to (B+G+R)/3; for example (50,100,200) becomes 350/3 ≈ 116.7, which
                            // is stored as 117.
                            Cv2.Transform(src, dst, m);
                        }
                    }
                    else
                    {
                        // Any nonzero style uses OpenCV's weighted conversion (0.299R + 0.587G +
                        // 0.114B) instead of the plain average.
                        Cv2.CvtColor(src, dst, ColorConversionCodes.BGR2GRAY);
                    }
                    break;

                case RUN_NO.RUN_EqualizeHist:
                    // On a colour image each channel is equalised on its own histogram.
                    runPerChannel(src, dst, (s, d) => Cv2.EqualizeHist(s, d));
                    break;

                case RUN_NO.RUN_CreateCLAHE:
                    // The tile grid side is the setting truncated to an int with a minimum of 1;
                    // for example 8.7 gives 8×8 tiles and 0 gives 1×1.
                    int iSize = Math.Max(1, (int)osid_info.dCreateCLAHE_SizeNo);
                    using (CLAHE clahe = Cv2.CreateCLAHE(osid_info.dCreateCLAHE_clipLimit, new OpenCvSharp.Size(iSize, iSize)))
                    {
                        // The lambda runs inside the using block, so clahe is still alive when
                        // each channel is processed.
                        runPerChannel(src, dst, (s, d) => clahe.Apply(s, d));
                    }
                    break;

                case RUN_NO.RUN_BitwiseNot:
                    // Each byte becomes 255 − v, on every channel.
                    Cv2.BitwiseNot(src, dst);
                    break;

                case RUN_NO.RUN_ChangeColorHsv:
                    if (src.Channels() == 1)
                    {
                        // グレー画像の V はそのまま
                        src.CopyTo(dst);
                    }
                    else
                    {
                        using (Mat hsv = new Mat())
                        {
                            // Channel 2 of HSV is V, which equals max(B,G,R) for each pixel, so
                            // the result is a one-channel brightness image.
                            Cv2.CvtColor(src, hsv, ColorConversionCodes.BGR2HSV);
                            Cv2.ExtractChannel(hsv, dst, 2);
                        }
                    }
                    break;

                case RUN_NO.RUN_Edge:
                    // The output is a one-channel edge map holding only 0 and 255; the two
                    // thresholds come straight from the settings.
                    Cv2.Canny(src, dst, osid_info.threshold_Edge_Min, osid_info.threshold_Edge_Max);
                    break;

                case RUN_NO.RUN_Ganma:
                    // A zero or negative gamma falls back to 1, which gives an identity table and
                    // avoids dividing by zero in 1/g.
                    double g = (dGanma > 0) ? dGanma : 1;
                    byte[] bLut = new byte[256];
                    for (int i = 0; i < 256; i++)
                    {
                        // Each entry is 255·(i/255)^(1/g); for example g = 2 and i = 64 gives
                        // 255·√0.251 ≈ 127.7, stored as 128. Math.Min keeps the result within a
                        // byte.
                        bLut[i] = (byte)Math.Min(255, Math.Round(255 * Math.Pow(i / 255.0, 1 / g)));
                    }
                    // The same 256-entry table is applied to every channel.
                    Cv2.LUT(src, bLut, dst);
                    break;

                default:
                    src.CopyTo(dst);
                    break;
            }
            return dst;
        }

        /// <summary>チャンネルごとに処理 (グレー画像はそのまま)</summary>
        private static void runPerChannel(Mat src, Mat dst, Action<Mat, Mat> action)
        {
            // A one-channel image needs no split, so the action writes straight into dst.
            if (src.Channels() == 1)
            {
                action(src, dst);
            }
            else
            {
                // Split returns new Mats that must be disposed; each channel is processed in
                // place, with s and d being the same Mat.
                Mat[] aryChannel = Cv2.Split(src);
                try
                {
                    foreach (Mat channel in aryChannel)
                    {
                        action(channel, channel);
                    }
                    // The processed channels are merged back in their original order, so dst keeps
                    // src's channel count.
                    Cv2.Merge(aryChannel, dst);
                }
                finally
                {
                    foreach (Mat channel in aryChannel)
                    {
                        // The split channels are released in finally even when the action or Merge
                        // throws.
                        channel.Dispose();
                    }
                }
            }
        }
        #endregion


        #region 比較
        /// <summary>形状マッチング値 (Cv2.MatchShapes)。有限でない値や 99999999 を超える値は 99999999</summary>
        /// <param name="mat1">画像 1</param>
        /// <param name="mat2">画像 2</param>
        /// <param name="iShapeMatchModes">1=I1、2=I2、3=I3</param>
        internal static double getMatchShapes(Mat mat1, Mat mat2, int iShapeMatchModes)
        {
            using (Mat gray1 = toGray(mat1))
            using (Mat gray2 = toGray(mat2))
            {
                // The int is cast directly to ShapeMatchModes, so 1, 2 and 3 select I1, I2 and I3;
                // identical images score 0, and larger values mean less alike.
                double dRet = Cv2.MatchShapes(gray1, gray2, (ShapeMatchModes)iShapeMatchModes);
                // NaN, infinity and huge scores all become dNotComparable, so callers can sort and
                // compare the scores without special cases.
                if (double.IsNaN(dRet) || double.IsInfinity(dRet) || dRet > dNotComparable)
                {
                    dRet = dNotComparable;
                }
                return dRet;
            }
        }

        /// <summary>1 チャンネルの画像を返す (カラーは BGR2GRAY)</summary>
        private static Mat toGray(Mat mat)
        {
            // A new Mat is returned even for one-channel input, so getMatchShapes can always
            // dispose what it gets.
            Mat gray = new Mat();
            if (mat.Channels() == 1)
            {
                mat.CopyTo(gray);
            }
            else
            {
                Cv2.CvtColor(mat, gray, ColorConversionCodes.BGR2GRAY);
            }
            return gray;
        }
        #endregion
    }
}
