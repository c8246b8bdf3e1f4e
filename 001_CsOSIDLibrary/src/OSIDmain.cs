/*
 * Compares every image in folder ① with every image in folder ② and writes a ranked 調査結果.csv. It
 * also scales images for display. checkOSIDFile drives one run: getSidePictures builds the two
 * lists, getNoPictureResult rejects an empty side, and comparePictures walks the pairs that isPair
 * accepts. Each image is loaded and preprocessed at most once through loadPicture. writeResultFile
 * then sorts rows by MatchShapes and writes the file. Progress and cancellation go through the
 * BackgroundWorker held in osid_info. osid_info's counters and iStatus are updated as the run
 * goes, so the caller can read the current stage.
 */
using OpenCvSharp;

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using static CsOSIDLibrary.Zenvavex_Class;

namespace CsOSIDLibrary
{
    /// <summary>特殊実行の種類 (調査結果.csv の SpecialRun 列に書く名前)</summary>
    public enum ZENVAVEX_SPECIAL_RUN_TYPE
    {
        /// <summary>
        /// ToString of this member produces the prefix written in the SpecialRun column, for
        /// example "Gamma_Correction_No1:1.2:3".
        /// </summary>
        Gamma_Correction_No1 = 1
    }

    /// <summary>同一画像調査 (画像の比較と調査結果.csv の作成、表示用画像の取得)</summary>
    public class OSIDmain : IDisposable
    {
        #region 定義
        /// <summary>checkOSIDFile() 戻り値</summary>
        private enum RET_checkOSIDFile
        {
            /// <summary>
            /// These values are returned as int by checkOSIDFile, and several are also stored in
            /// osid_info.iStatus to mark the stage in progress.
            /// </summary>
            Success = 0,
            ///<summary>調査するファイルが見つかりません</summary>
            Err_NoPicture = 10009,
            ///<summary>フォルダー①に調査するファイルが見つかりません</summary>
            Err_NoPicture_Folder1 = 10010,
            ///<summary>フォルダー②に調査するファイルが見つかりません</summary>
            Err_NoPicture_Folder2 = 10011,
            ///<summary>ファイル①の画像が見つかりません</summary>
            Err_NoPicture_File1 = 10012,
            ///<summary>ファイル②の画像が見つかりません</summary>
            Err_NoPicture_File2 = 10013,
            ///<summary>画像ファイルの比較でエラー</summary>
            Err_Compare = 10014,
            ///<summary>CSVファイルの作成に失敗</summary>
            Err_CsvWrite = 10015,
            ///<summary>調査中にエラー</summary>
            Err_Exception = 80001,
            ///<summary>中止</summary>
            Stop = 90001
        }

        /// <summary>進捗の段階 (ProgressPercentage)</summary>
        private enum PROGRESS_STAGE
        {
            /// <summary>画像①の比較開始</summary>
            File1Start = 6,
            /// <summary>比較の途中</summary>
            Compare = 7
        }

        /// <summary>進捗 7 を送る最短間隔 (ミリ秒)</summary>
        private const long lProgressInterval = 100;

        /// <summary>調査結果.csv のヘッダー</summary>
        private static readonly string[] sCsvHeader = { "File1", "ExcelFile1", "Sheet1", "File2", "ExcelFile2", "Sheet2", "FileCompare", "MatchShapes", "SpecialRun", "Ranking_Total" };

        /// <summary>一覧がないときに探す画像の拡張子</summary>
        private static readonly string[] sPictureExtensions = { ".png", ".jpg", ".jpeg", ".gif", ".tif", ".tiff", ".bmp" };

        /// <summary>表示情報ファイル (調査結果.csv と同じフォルダー)</summary>
        private const string sViewInfoFileName = "調査結果表示.xml";

        /// <summary>比較する画像 1 枚分</summary>
        private class SidePicture : IDisposable
        {
            /// <summary>画像情報</summary>
            internal Zenvavex_PictureFileInfo info = new Zenvavex_PictureFileInfo();
            /// <summary>同じ Excel ファイルの画像の中での順番</summary>
            internal int iBookIndex;
            /// <summary>ファイルサイズ</summary>
            internal long lLength;
            /// <summary>true=読み込み済み</summary>
            internal bool bLoaded;
            /// <summary>前処理後の画像 (ガンマ補正値ごと)、読めないときは null</summary>
            internal Mat[]? aryMat;

            /// <summary>
            /// Releases every preprocessed Mat. Setting aryMat to null makes a second call do
            /// nothing.
            /// </summary>
            public void Dispose()
            {
                if (aryMat != null)
                {
                    foreach (Mat mat in aryMat)
                    {
                        mat.Dispose();
                    }
                    aryMat = null;
                }
            }
        }
        #endregion


        #region コンストラクタ
        /// <summary>
        /// Runs once before the type is first used, so the GDI+ initialization precedes any bitmap
        /// loading here.
        /// </summary>
        static OSIDmain()
        {
            Zenvavex_RunStep.initGdiPlus();
        }

        public OSIDmain()
        {
        }
        #endregion


        #region 調査
        /// <summary>
        /// 画像①×画像②を比較して調査結果.csv を作成
        /// </summary>
        /// <param name="osid_info">調査情報</param>
        /// <returns>0=終了、90001=中止、10009～10015=エラー、80001=例外</returns>
        public int checkOSIDFile(OSID_Info osid_info)
        {
            // Success is the starting value, so a run that passes every stage returns 0 without
            // another assignment.
            int iRet = (int)RET_checkOSIDFile.Success;
            List<SidePicture> listSide1 = new List<SidePicture>();
            List<SidePicture> listSide2 = new List<SidePicture>();
            List<CSV_SOURCE_INFO> listRow = new List<CSV_SOURCE_INFO>();

            try
            {
                getSidePictures(osid_info, listSide1, listSide2);
                // If either side is empty, the run ends here with 10009–10013 and no CSV is
                // written.
                iRet = getNoPictureResult(osid_info, listSide1.Count, listSide2.Count);

                if (iRet == (int)RET_checkOSIDFile.Success)
                {
                    iRet = comparePictures(osid_info, listSide1, listSide2, listRow);

                    // 中止したときも比較済みの行を書き込む
                    if (iRet == (int)RET_checkOSIDFile.Success || iRet == (int)RET_checkOSIDFile.Stop)
                    {
                        // iStatus is moved to the CSV-write code before writing, so a failure that
                        // follows is reported under the right stage.
                        osid_info.iStatus = (int)RET_checkOSIDFile.Err_CsvWrite;
                        if (writeResultFile(osid_info, listRow) == false)
                        {
                            iRet = (int)RET_checkOSIDFile.Err_CsvWrite;
                        }
                    }
                }
            }
            catch (Exception)
            {
                iRet = (int)RET_checkOSIDFile.Err_Exception;
            }
            finally
            {
                // Runs on success, stop and exception alike. It frees the Mats of every image
                // still loaded in both lists.
                foreach (SidePicture sidePicture in listSide1.Concat(listSide2))
                {
                    sidePicture.Dispose();
                }
            }
            return iRet;
        }

        /// <summary>画像①・画像②の一覧作成</summary>
        private void getSidePictures(OSID_Info osid_info, List<SidePicture> listSide1, List<SidePicture> listSide2)
        {
            // Paths are compared with '/' separators and a trailing '/' on the prefix. So with
            // folder "C:\w" and picture folder "p1", the prefix is "C:/w/p1/", which matches
            // "C:/w/p1/a.png" but not "C:/w/p10/a.png".
            string sFolder = normalizePath(osid_info.sFolderPath ?? "");
            string sPrefix1 = sFolder + "/" + normalizePath(osid_info.sPicFolder1 ?? "") + "/";
            string sPrefix2 = sFolder + "/" + normalizePath(osid_info.sPicFolder2 ?? "") + "/";

            List<Zenvavex_PictureFileInfo> listInfo = new List<Zenvavex_PictureFileInfo>();
            // A supplied list is used as is; the folder search below runs only when the list is
            // null or empty.
            if (osid_info.zenvavex_PictureFilesInfoList != null && osid_info.zenvavex_PictureFilesInfoList.Count > 0)
            {
                listInfo.AddRange(osid_info.zenvavex_PictureFilesInfoList);
            }
            else
            {
                // 一覧がないとき (再表示) はフォルダーから探す
                listInfo.AddRange(findPictureFiles(osid_info.sFolderPath ?? "", osid_info.sPicFolder1 ?? ""));
                listInfo.AddRange(findPictureFiles(osid_info.sFolderPath ?? "", osid_info.sPicFolder2 ?? ""));
            }

            // One set covers both sides and compares case-insensitively, so a path listed twice is
            // kept only at its first appearance.
            HashSet<string> hashPath = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            Dictionary<string, int>[] aryBookCount = { new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase), new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase) };
            foreach (Zenvavex_PictureFileInfo info in listInfo)
            {
                if (info == null || string.IsNullOrEmpty(info.sFilePath))
                {
                    continue;
                }
                string sPath = normalizePath(info.sFilePath);
                int iSide;
                // Side ① is checked first, so a path matching both prefixes goes to side ①. A path
                // under neither is dropped.
                if (sPath.StartsWith(sPrefix1, StringComparison.OrdinalIgnoreCase))
                {
                    iSide = 0;
                }
                else if (sPath.StartsWith(sPrefix2, StringComparison.OrdinalIgnoreCase))
                {
                    iSide = 1;
                }
                else
                {
                    continue;
                }

                // 削除された画像 (スキップ一覧) と重複を除く
                FileInfo fi = new FileInfo(info.sFilePath);
                // Files that no longer exist are skipped. Because of the ||, the set records a
                // path only after its file is confirmed to exist.
                if (fi.Exists == false || hashPath.Add(sPath) == false)
                {
                    continue;
                }

                SidePicture sidePicture = new SidePicture();
                sidePicture.info.sFilePath = info.sFilePath;
                sidePicture.info.sExcelFilePath = info.sExcelFilePath ?? "";
                sidePicture.info.sheetName = info.sheetName ?? "";
                sidePicture.info.shapesNo = info.shapesNo;
                sidePicture.info.sPictureName = info.sPictureName ?? "";
                sidePicture.lLength = fi.Length;

                // Counts images per Excel path and side in list order. Three images from the same
                // book on side ① get iBookIndex 0, 1 and 2. Images found by folder search all
                // share the empty path and are numbered the same way.
                aryBookCount[iSide].TryGetValue(sidePicture.info.sExcelFilePath, out int iCount);
                sidePicture.iBookIndex = iCount;
                aryBookCount[iSide][sidePicture.info.sExcelFilePath] = iCount + 1;

                (iSide == 0 ? listSide1 : listSide2).Add(sidePicture);
            }
        }

        /// <summary>フォルダー内の画像ファイル一覧 (サブフォルダーを含む)</summary>
        private List<Zenvavex_PictureFileInfo> findPictureFiles(string sFolderPath, string sPicFolder)
        {
            List<Zenvavex_PictureFileInfo> listInfo = new List<Zenvavex_PictureFileInfo>();
            string sPath = Path.Combine(sFolderPath, sPicFolder);
            // Nothing is searched when the picture folder name is empty or the combined path is
            // not a folder.
            if (string.IsNullOrEmpty(sPicFolder) == false && new Zenvavex_FileFloder().isFolder(sPath))
            {
                // Ordinal sorting gives the same order on every run, whatever order the file
                // system returns.
                foreach (string sFile in Directory.GetFiles(sPath, "*", SearchOption.AllDirectories).OrderBy(s => s, StringComparer.Ordinal))
                {
                    // The extension is lowercased, so ".PNG" matches ".png".
                    if (sPictureExtensions.Contains(Path.GetExtension(sFile).ToLowerInvariant()))
                    {
                        listInfo.Add(new Zenvavex_PictureFileInfo { sFilePath = sFile, sExcelFilePath = "", sheetName = "", sPictureName = "" });
                    }
                }
            }
            return listInfo;
        }

        /// <summary>画像がない側の戻り値</summary>
        private int getNoPictureResult(OSID_Info osid_info, int iCount1, int iCount2)
        {
            RET_checkOSIDFile ret = RET_checkOSIDFile.Success;
            if (iCount1 == 0 && iCount2 == 0)
            {
                ret = RET_checkOSIDFile.Err_NoPicture;
            }
            else if (iCount1 == 0)
            {
                // iGetFileStyle 0 reports the file-level code and 1 the folder-level code; any
                // other value falls back to the general 10009.
                ret = (osid_info.iGetFileStyle == 0) ? RET_checkOSIDFile.Err_NoPicture_File1
                    : (osid_info.iGetFileStyle == 1) ? RET_checkOSIDFile.Err_NoPicture_Folder1 : RET_checkOSIDFile.Err_NoPicture;
            }
            else if (iCount2 == 0)
            {
                ret = (osid_info.iGetFileStyle == 0) ? RET_checkOSIDFile.Err_NoPicture_File2
                    : (osid_info.iGetFileStyle == 1) ? RET_checkOSIDFile.Err_NoPicture_Folder2 : RET_checkOSIDFile.Err_NoPicture;
            }
            return (int)ret;
        }

        /// <summary>比較する組か</summary>
        /// <remarks>同じ Excel ファイルの画像同士は、自分自身と逆向きの組を除く (②側の順番が①側より後の組だけ)。
        /// フォルダー調査で bNoCheckExcelEqualFile のときは同じ Excel ファイルの組をすべて除く</remarks>
        private bool isPair(OSID_Info osid_info, SidePicture side1, SidePicture side2)
        {
            bool bret = true;
            // The book rule applies only when side ① has a non-empty Excel path that equals side
            // ②'s, ignoring case. Pairs from different books, or without books, are always
            // compared.
            if (side1.info.sExcelFilePath.Length > 0 && string.Equals(side1.info.sExcelFilePath, side2.info.sExcelFilePath, StringComparison.OrdinalIgnoreCase))
            {
                if (osid_info.bNoCheckExcelEqualFile && osid_info.iGetFileStyle == 1)
                {
                    bret = false;
                }
                else
                {
                    // With indexes 0 and 1 in the same book, pair (0,1) is kept, while (0,0) and
                    // (1,0) are skipped. Each unordered pair is compared once and no image is
                    // compared with itself.
                    bret = side2.iBookIndex > side1.iBookIndex;
                }
            }
            return bret;
        }

        /// <summary>ガンマ補正値の候補 (先頭は補正なし)</summary>
        private List<Zenvavex_Ganma_Check_Info> getGanmaList(OSID_Info osid_info, bool bGanma)
        {
            List<Zenvavex_Ganma_Check_Info> listGanma = new List<Zenvavex_Ganma_Check_Info>();
            listGanma.Add(new Zenvavex_Ganma_Check_Info { dGanmaValue = 1, iCount = 0 });
            if (bGanma)
            {
                // A negative count is treated as 0.
                int iCount = Math.Max(0, osid_info.iGanmaCheck_Count);
                for (int k = 0; k <= iCount; k++)
                {
                    // The values are spread evenly from Min to Max. With Min 0.8, Max 1.2 and
                    // Count 2, the list gets 0.8, 1.0 and 1.2 with iCount 1 to 3, after the
                    // uncorrected entry 1 with iCount 0. A count of 0 adds only Min.
                    double dValue = (iCount == 0) ? osid_info.dGanmaCorrectionValue_Min
                        : osid_info.dGanmaCorrectionValue_Min + k * (osid_info.dGanmaCorrectionValue_Max - osid_info.dGanmaCorrectionValue_Min) / iCount;
                    // 0.8 + 0.4 が 1.2000000000000002 にならないように丸める
                    listGanma.Add(new Zenvavex_Ganma_Check_Info { dGanmaValue = Math.Round(dValue, 10), iCount = k + 1 });
                }
            }
            return listGanma;
        }

        /// <summary>全組の比較</summary>
        /// <returns>0=終了、90001=中止、10014=比較エラー</returns>
        private int comparePictures(OSID_Info osid_info, List<SidePicture> listSide1, List<SidePicture> listSide2, List<CSV_SOURCE_INFO> listRow)
        {
            // Without any step list no step runs, and the gamma candidates shrink to the single
            // uncorrected entry.
            int[] aryRunNo = osid_info.iRunNo ?? new int[0];
            bool bGanma = aryRunNo.Contains((int)Zenvavex_RunStep.RUN_NO.RUN_Ganma);
            List<Zenvavex_Ganma_Check_Info> listGanma = getGanmaList(osid_info, bGanma);
            Zenvavex_FileFloder zenvavex_FileFloder = new Zenvavex_FileFloder();

            // From here on iStatus marks the comparison stage, whose code is also the comparison
            // error.
            osid_info.iStatus = (int)RET_checkOSIDFile.Err_Compare;
            osid_info.iFile1Max = listSide1.Count;
            osid_info.iFile2Max = listSide2.Count;
            osid_info.iFile1Count = 0;
            osid_info.iFile2Count = 0;
            osid_info.iMainDispCount = 0;
            osid_info.iCount_1 = 0;
            // The total counts only pairs that isPair accepts, so iCount_1 reaches exactly this
            // value when the run completes.
            osid_info.iCountMax_1 = listSide1.Sum(side1 => listSide2.Count(side2 => isPair(osid_info, side1, side2)));

            Stopwatch stopwatch = Stopwatch.StartNew();
            long lLastProgress = 0;
            try
            {
                for (int i = 0; i < listSide1.Count; i++)
                {
                    // Stopping is checked once per image ① and again before each accepted pair.
                    // Rows already in listRow are kept for writing.
                    if (isStop(osid_info))
                    {
                        return (int)RET_checkOSIDFile.Stop;
                    }
                    SidePicture side1 = listSide1[i];
                    osid_info.iFile1Count = i + 1;
                    osid_info.iFile2Count = 0;
                    reportProgress(osid_info, PROGRESS_STAGE.File1Start);

                    for (int j = 0; j < listSide2.Count; j++)
                    {
                        SidePicture side2 = listSide2[j];
                        osid_info.iFile2Count = j + 1;
                        if (isPair(osid_info, side1, side2))
                        {
                            if (isStop(osid_info))
                            {
                                return (int)RET_checkOSIDFile.Stop;
                            }

                            CSV_SOURCE_INFO? row = comparePair(osid_info, zenvavex_FileFloder, side1, side2, aryRunNo, listGanma);
                            if (row != null)
                            {
                                listRow.Add(row);
                                // Counts rows at or below the display threshold; identical files,
                                // with value 0, count whenever the threshold is 0 or more.
                                if (row.dMatchShapes <= osid_info.dMainDisp_CheckValue)
                                {
                                    osid_info.iMainDispCount++;
                                }
                            }
                            osid_info.iCount_1++;
                        }

                        // Stage 7 is sent at most once every 100 ms, plus always after the last
                        // image ② of a row, so each row's final counts are reported.
                        if (stopwatch.ElapsedMilliseconds - lLastProgress >= lProgressInterval || j == listSide2.Count - 1)
                        {
                            lLastProgress = stopwatch.ElapsedMilliseconds;
                            reportProgress(osid_info, PROGRESS_STAGE.Compare);
                        }
                    }
                    // 画像①は次の行で使わない
                    side1.Dispose();
                }
            }
            catch (Exception)
            {
                // An exception in any pair ends the whole comparison. Rows gathered so far are not
                // written, because checkOSIDFile writes only on success or stop.
                return (int)RET_checkOSIDFile.Err_Compare;
            }
            return (int)RET_checkOSIDFile.Success;
        }

        /// <summary>1 組の比較</summary>
        /// <returns>調査結果の行、書かない組は null</returns>
        private CSV_SOURCE_INFO? comparePair(OSID_Info osid_info, Zenvavex_FileFloder zenvavex_FileFloder, SidePicture side1, SidePicture side2, int[] aryRunNo, List<Zenvavex_Ganma_Check_Info> listGanma)
        {
            // Byte comparison runs only when both lengths match; different lengths mean not
            // identical without reading the files.
            CSV_SOURCE_INFO row = new CSV_SOURCE_INFO
            {
                File1 = side1.info.sFilePath,
                ExcelFile1 = side1.info.sExcelFilePath,
                Sheet1 = side1.info.sheetName,
                File2 = side2.info.sFilePath,
                ExcelFile2 = side2.info.sExcelFilePath,
                Sheet2 = side2.info.sheetName,
                bFileCompare = (side1.lLength == side2.lLength) && zenvavex_FileFloder.FileCompare(side1.info.sFilePath, side2.info.sFilePath),
                iGanmaCount = 0
            };

            // Identical files get MatchShapes 0 without loading the images, so they sort to the
            // top of the ranking.
            if (row.bFileCompare)
            {
                row.dMatchShapes = 0;
                return row;
            }
            // In this mode, pairs that differ produce no row but still count toward iCount_1.
            if (osid_info.bEqualFileCheck)
            {
                // 比較（爆速）: 同じファイルだけ書く
                return null;
            }

            // 画像①は補正なし、画像②はガンマ補正値ごと
            loadPicture(osid_info, side1, aryRunNo, listGanma.Take(1).ToList());
            // Each side keeps the Mats from its first load. Side ① always holds only the
            // uncorrected entry, and side ② holds one Mat per gamma candidate, in the order of
            // listGanma.
            loadPicture(osid_info, side2, aryRunNo, listGanma);
            // An unreadable image yields no row for any of its pairs, because bLoaded stops
            // further load attempts.
            if (side1.aryMat == null || side2.aryMat == null)
            {
                return null;
            }

            // The lowest value across all gamma candidates wins. Because the comparison is strict,
            // a tie keeps the earlier candidate, so the uncorrected entry wins ties.
            Zenvavex_Ganma_Check_Info best = new Zenvavex_Ganma_Check_Info { dMatchShapes = double.MaxValue };
            for (int k = 0; k < listGanma.Count; k++)
            {
                // Image ① is always compared in its uncorrected form (index 0) against each
                // corrected form of image ②.
                double dValue = Zenvavex_RunStep.getMatchShapes(side1.aryMat[0], side2.aryMat[k], osid_info.iShapeMatchModes);
                if (dValue < best.dMatchShapes)
                {
                    best.dMatchShapes = dValue;
                    best.dGanmaValue = listGanma[k].dGanmaValue;
                    best.iCount = listGanma[k].iCount;
                }
            }
            row.dMatchShapes = best.dMatchShapes;
            row.dGanmaCorrectionValue = best.dGanmaValue;
            row.iGanmaCount = best.iCount;
            return row;
        }

        /// <summary>画像を読み込み、解析サイズで前処理 (1 回だけ)</summary>
        private void loadPicture(OSID_Info osid_info, SidePicture sidePicture, int[] aryRunNo, List<Zenvavex_Ganma_Check_Info> listGanma)
        {
            if (sidePicture.bLoaded)
            {
                return;
            }
            // The flag is set before loading, so a file that fails to load is not tried again and
            // keeps aryMat null.
            sidePicture.bLoaded = true;

            using (Bitmap? bmp = Zenvavex_RunStep.loadBitmap(sidePicture.info.sFilePath))
            {
                if (bmp != null)
                {
                    // Both images are resized to the same square side, derived from
                    // iResizeGridCount, so their Mats have matching sizes.
                    int iSide = Zenvavex_RunStep.getAnalysisSide(osid_info.iResizeGridCount);
                    using (Mat mat = Zenvavex_RunStep.bitmapToMat(bmp, iSide, iSide, Zenvavex_RunStep.getInterpolationMode(osid_info.iResizeStyle)))
                    {
                        // The step sequence runs once per gamma candidate on the same resized Mat,
                        // which is disposed once all results exist.
                        sidePicture.aryMat = listGanma.Select(ganma => Zenvavex_RunStep.runSteps(mat, aryRunNo, osid_info, ganma.dGanmaValue)).ToArray();
                    }
                }
            }
        }

        /// <summary>中止の確認 (中止のときは中止フラグと DoWorkEventArgs.Cancel を設定)</summary>
        private bool isStop(OSID_Info osid_info)
        {
            Zenvavex_Background? background = osid_info.zenvavex_Background;
            bool bStop = false;
            if (background != null)
            {
                // A stop is taken from either the shared flag or the worker's cancellation
                // request. Either one sets both flags, so later checks stop at once.
                bStop = background.bStop || (background.backgroundWorker?.CancellationPending ?? false);
                if (bStop)
                {
                    background.bStop = true;
                    osid_info.bStop = true;
                    if (osid_info.doWorkEventArgs != null)
                    {
                        osid_info.doWorkEventArgs.Cancel = true;
                    }
                }
            }
            return bStop;
        }

        /// <summary>進捗の送信 (ProgressPercentage=段階、UserState=osid_info)</summary>
        private void reportProgress(OSID_Info osid_info, PROGRESS_STAGE stage)
        {
            try
            {
                BackgroundWorker? backgroundWorker = osid_info.zenvavex_Background?.backgroundWorker;
                // Progress is sent only when the worker allows reports. Any error in sending is
                // ignored, so reporting never ends the comparison.
                if (backgroundWorker != null && backgroundWorker.WorkerReportsProgress)
                {
                    backgroundWorker.ReportProgress((int)stage, osid_info);
                }
            }
            catch (Exception)
            {
            }
        }
        #endregion


        #region 調査結果.csv
        /// <summary>調査結果.csv の書き込み (Ranking_Total の順)</summary>
        /// <returns>true=成功、false=失敗</returns>
        private bool writeResultFile(OSID_Info osid_info, List<CSV_SOURCE_INFO> listRow)
        {
            bool bret = false;
            try
            {
                int[] aryRunNo = osid_info.iRunNo ?? new int[0];
                bool bGanma = aryRunNo.Contains((int)Zenvavex_RunStep.RUN_NO.RUN_Ganma);

                // 順位 (同じ値は同じ順位、次の順位は飛ばす)
                List<CSV_SOURCE_INFO> listSort = listRow.OrderBy(row => row.dMatchShapes).ToList();
                // Ties share a rank and the next rank is skipped. The values 0, 0 and 0.5 get
                // ranks 1, 1 and 3.
                for (int i = 0; i < listSort.Count; i++)
                {
                    listSort[i].Ranking_Total = (i > 0 && listSort[i].dMatchShapes == listSort[i - 1].dMatchShapes) ? listSort[i - 1].Ranking_Total : i + 1;
                }

                // 表示情報 (行ごとの非表示) は行の位置で持つので古いものは削除
                string? sFolder = Path.GetDirectoryName(osid_info.sResultFilePath);
                if (string.IsNullOrEmpty(sFolder) == false)
                {
                    // The display file keeps hidden rows by position, so it would point at the
                    // wrong rows once the CSV is rewritten.
                    new Zenvavex_FileFloder().deleteFile(Path.Combine(sFolder, sViewInfoFileName));
                }

                // FileMode.Create replaces any existing file. FileShare.Read lets other readers
                // open it during the write.
                using (FileStream fs = new FileStream(osid_info.sResultFilePath, FileMode.Create, FileAccess.Write, FileShare.Read))
                using (StreamWriter sw = new StreamWriter(fs, osid_info.encoding_csv ?? Encoding.Default))
                {
                    // Line ends are fixed to CRLF whatever the platform default is.
                    sw.NewLine = "\r\n";
                    sw.WriteLine(getCsvLine(sCsvHeader));
                    foreach (CSV_SOURCE_INFO row in listSort)
                    {
                        // Identical files, and runs without a gamma step, leave the column empty.
                        // Otherwise it holds name, value and index, for example
                        // "Gamma_Correction_No1:1:0" when no correction matched best.
                        string sSpecialRun = (bGanma && row.bFileCompare == false)
                            ? ZENVAVEX_SPECIAL_RUN_TYPE.Gamma_Correction_No1.ToString() + ":" + row.dGanmaCorrectionValue.ToString("R", CultureInfo.InvariantCulture) + ":" + row.iGanmaCount.ToString(CultureInfo.InvariantCulture)
                            : "";
                        sw.WriteLine(getCsvLine(new string[]
                        {
                            row.File1,
                            row.ExcelFile1,
                            row.Sheet1,
                            row.File2,
                            row.ExcelFile2,
                            row.Sheet2,
                            row.bFileCompare.ToString(),
                            row.dMatchShapes.ToString("R", CultureInfo.InvariantCulture),
                            sSpecialRun,
                            row.Ranking_Total.ToString(CultureInfo.InvariantCulture)
                        }));
                    }
                }
                bret = true;
            }
            catch (Exception)
            {
            }
            return bret;
        }

        /// <summary>CSV の 1 行</summary>
        private static string getCsvLine(string[] aryField)
        {
            // Each field is escaped separately before joining, so commas inside paths do not split
            // columns.
            return string.Join(",", aryField.Select(getCsvField));
        }

        /// <summary>CSV の 1 項目 (", カンマ, 改行を含むか、前後が空白のときは "" で囲む)</summary>
        private static string getCsvField(string sField)
        {
            string s = sField ?? "";
            // Quotes, commas, line breaks, or a space or tab at either end trigger quoting. Inner
            // quotes are doubled, so a"b becomes "a""b".
            bool bQuote = s.IndexOfAny(new char[] { '"', ',', '\r', '\n' }) >= 0
                || (s.Length > 0 && (s[0] == ' ' || s[0] == '\t' || s[s.Length - 1] == ' ' || s[s.Length - 1] == '\t'));
            return bQuote ? "\"" + s.Replace("\"", "\"\"") + "\"" : s;
        }

        /// <summary>区切りを / にして末尾の / を除く</summary>
        private static string normalizePath(string sPath)
        {
            // "C:\w\p1\" becomes "C:/w/p1".
            return sPath.Replace('\\', '/').TrimEnd('/');
        }
        #endregion


        #region 表示用画像
        /// <summary>
        /// 表示用画像の取得 (縦横比を保って width×height に収まるように縮小、拡大はしない)
        /// </summary>
        /// <param name="path">画像ファイルパス</param>
        /// <param name="width">表示幅 (0 以下は縮小しない)</param>
        /// <param name="height">表示高さ (0 以下は縮小しない)</param>
        /// <param name="mag">倍率 (縮小しないときは 1)</param>
        /// <param name="imgWidth">元画像の幅</param>
        /// <param name="imgHeight">元画像の高さ</param>
        /// <returns>新しい Bitmap、読めないときは null</returns>
        public Bitmap? GetImage(string path, double width, double height, out float mag, out int imgWidth, out int imgHeight)
        {
            // Outputs start as "no image", so a file that cannot be read returns null with mag 1
            // and size 0×0.
            Bitmap? ret = null;
            mag = 1;
            imgWidth = 0;
            imgHeight = 0;
            try
            {
                using (Bitmap? bmp = Zenvavex_RunStep.loadBitmap(path))
                {
                    if (bmp != null)
                    {
                        ret = GetImage(bmp, width, height, out mag, out imgWidth, out imgHeight);
                    }
                }
            }
            catch (Exception)
            {
                ret = null;
            }
            return ret;
        }

        /// <summary>
        /// 表示用画像の取得 (bmp は破棄しない)
        /// </summary>
        /// <param name="bmp">元画像</param>
        /// <param name="width">表示幅 (0 以下は縮小しない)</param>
        /// <param name="height">表示高さ (0 以下は縮小しない)</param>
        /// <param name="mag">倍率 (縮小しないときは 1)</param>
        /// <param name="imgWidth">元画像の幅</param>
        /// <param name="imgHeight">元画像の高さ</param>
        /// <returns>新しい Bitmap、失敗したときは null</returns>
        public Bitmap? GetImage(Bitmap bmp, double width, double height, out float mag, out int imgWidth, out int imgHeight)
        {
            Bitmap? ret = null;
            mag = 1;
            imgWidth = 0;
            imgHeight = 0;
            try
            {
                imgWidth = bmp.Width;
                imgHeight = bmp.Height;

                double dMag = 1;
                if (width > 0 && height > 0)
                {
                    // This only shrinks. An 800×600 image into 400×400 gives min(1, 0.5, 0.667) =
                    // 0.5, which becomes 400×300. A non-positive width or height leaves the scale
                    // at 1.
                    dMag = Math.Min(1, Math.Min(width / imgWidth, height / imgHeight));
                }
                // Rounding to the nearest pixel, with a minimum of 1, keeps very thin images
                // drawable.
                int iWidth = Math.Max(1, (int)Math.Round(imgWidth * dMag));
                int iHeight = Math.Max(1, (int)Math.Round(imgHeight * dMag));

                ret = new Bitmap(iWidth, iHeight);
                using (Graphics g = Graphics.FromImage(ret))
                {
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    g.DrawImage(bmp, new Rectangle(0, 0, iWidth, iHeight));
                }
                // mag is set only after drawing succeeds, so a failure reports 1 with a null
                // result.
                mag = (float)dMag;
            }
            catch (Exception)
            {
                // A partly built result is released so no Bitmap is leaked on failure.
                ret?.Dispose();
                ret = null;
            }
            return ret;
        }
        #endregion


        #region 破棄
        private bool _disposed;

        /// <summary>リソースを解放します</summary>
        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>リソースを解放します</summary>
        /// <param name="disposing">true=マネージ リソースを解放する</param>
        protected virtual void Dispose(bool disposing)
        {
            // Only the flag is kept. Images are released inside checkOSIDFile, so there is nothing
            // else to free here.
            if (!this._disposed)
            {
                this._disposed = true;
            }
        }
        #endregion
    }
}
