/*
 * Extracts the PNG, GIF, TIFF and JPEG images embedded in every worksheet of a workbook into files
 * on disk, and records each written file on the Zenvavex_Excel_Info object passed in.
 * getExcelPicture reads the package twice. The first pass uses the Open XML SDK to walk sheets,
 * drawing relationships and two-cell anchors, which gives each image its shape name or title. The
 * second pass reads the same file as a plain zip archive, so that getPictureFileZipArchive can
 * copy the image entry bytes straight to a file. getChildElementsIndex does every child lookup by
 * exact element type, and Zenvavex_FileFloder handles file naming, folder creation and existence
 * checks.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using static CsOSIDLibrary.Zenvavex_Class;

using DocumentFormat.OpenXml.Packaging;

namespace CsOSIDLibrary
{
    /// <summary> Excel OpenXml </summary>
    public class Zenvavex_Excel_OpenXml
    {
        /// <summary> ZipArchiveEntry.ExtractToFile() Overwite 引数 </summary>
        private enum ARG_savePictureFile_Overwite { Overwite_nothing, Overwite_true, Overwite_false };

        /// <summary> savePictureFile() 戻り値</summary>
        private enum RET_savePictureFile
        {
            /// <summary>
            /// Zero is the only success code. Each other value names the exception caught by
            /// getPictureFileZipArchive, and getExcelPicture tests only for Success and
            /// Err_UnauthorizedAccessException.
            /// </summary>
            Success = 0,
            ///<summary>ArgumentNullException: destinationFileName は null です。</summary>
            Err_ArgumentNullException = 9000,
            ///<summary>ArgumentException: destinationFileName が空の文字列 ("") またはホワイトスペースのみで構成されます。 または、destinationFileName には、少なくとも 1 つの無効な文字が含まれます。</summary>
            Err_ArgumentException = 9001,
            ///<summary>PathTooLongException: 指定したパス、ファイル名、またはその両方がシステム定義の最大長を超えています。</summary>
            Err_PathTooLongException = 9002,
            ///<summary>DirectoryNotFoundException : 指定したパスで 1 つ以上のディレクトリが見つからなかった場合。</summary>
            Err_DirectoryNotFoundException = 9003,
            ///<summary>IOException : 同じ名前のファイルが既に存在し上書きが指定されていないか、ファイルが別の操作で使用されています。</summary>
            Err_IOException = 9004,
            ///<summary>UnauthorizedAccessException : 抽出先への書き込みアクセス許可がありません。</summary>
            Err_UnauthorizedAccessException = 9005,
            ///<summary>InvalidDataException : エントリが壊れている可能性があります。</summary>
            Err_InvalidDataException = 9006,
            ///<summary>ObjectDisposedException : アーカイブが破棄されています。</summary>
            Err_ObjectDisposedException = 9007,
            ///<summary>NotSupportedException : アーカイブのモードではエントリを読み取れません。</summary>
            Err_NotSupportedException = 9008,
            /// <summary>
            /// Returned for any exception that no more specific catch clause matches.
            /// </summary>
            Err_Exception = 99999

        }

        /// <summary>
        /// 画像取り出し
        /// </summary>
        /// <param name="zenvavex_Excel_Info">Zenvavex_Excel_Info クラス値</param>
        /// <returns>false</returns>
        public bool getExcelPicture(Zenvavex_Excel_Info zenvavex_Excel_Info)
        {
            // This method never changes the return value from false. Results are delivered through
            // zenvavex_PictureFilesInfoList, zenvavex_SkipPictureFilesInfoList and List_File on
            // the argument, and those lists keep whatever was added even when an exception ends
            // the run early.
            bool rc = false;
            Zenvavex_FileFloder zenvavex_FileFloder = new Zenvavex_FileFloder();

            // One catch surrounds the whole body, so any failure, such as an unreadable workbook,
            // silently stops the remaining sheets and images.
            try
            {
                // Becomes a prefix for every output file name and encodes where the workbook sits
                // below sFolderPath. It stays empty when sFolderPath is null or empty, and the
                // files then go straight into sSetFolderPath.
                string sFolderPath = "";
                if (zenvavex_Excel_Info.sFolderPath != null && zenvavex_Excel_Info.sFolderPath.Length > 0)
                {
                    // Both values are folder paths without a trailing separator. For the workbook
                    // this is the part before its last separator, unless the full path is itself
                    // an existing folder.
                    string sExcelFilePath_Folder = zenvavex_FileFloder.getFolderPath(zenvavex_Excel_Info.sExcelFilePath, false);
                    string sFolderPath_Folder = zenvavex_FileFloder.getFolderPath(zenvavex_Excel_Info.sFolderPath, false);
                    // Example: sFolderPath C:\root and workbook C:\root\a\b\x.xlsx give the
                    // folders C:\root and C:\root\a\b, and removing the first 7 characters leaves
                    // \a\b.
                    if (zenvavex_Excel_Info.sExcelFilePath.Length >= zenvavex_Excel_Info.sFolderPath.Length)
                    {
                        sFolderPath = sExcelFilePath_Folder.Substring(sFolderPath_Folder.Length);
                    }
                    // Continuing the example, \a\b becomes a\b here.
                    if (sFolderPath.StartsWith(Path.DirectorySeparatorChar.ToString()))
                    {
                        sFolderPath = sFolderPath.Substring(1);
                    }
                    if (sFolderPath.Length > 0)
                    {
                        // Separators become # so that the relative location turns into one flat
                        // name part: a\b gives a#b#. The trailing # keeps the prefix apart from
                        // the workbook name that follows it.
                        sFolderPath = sFolderPath.Replace(Path.DirectorySeparatorChar.ToString(), "#");
                        if (sFolderPath.EndsWith("#") == false)
                        {
                            sFolderPath += "#";
                        }
                    }
                }
                // The workbook name without folder or extension, x for x.xlsx. Every output file
                // name starts with it.
                string sExcelFilePath_ONLY = zenvavex_FileFloder.getFileNameOnly(zenvavex_Excel_Info.sExcelFilePath);

                // The package is opened read-only from sExcelFilePath_Tmp, while the names and the
                // recorded source path come from sExcelFilePath.
                using (var document = SpreadsheetDocument.Open(zenvavex_Excel_Info.sExcelFilePath_Tmp, false))
                {
                    // Sheets are taken in workbook order, and the sheet name goes into every file
                    // name from that sheet.
                    foreach (DocumentFormat.OpenXml.Spreadsheet.Sheet sheet in document.WorkbookPart.Workbook.Sheets.Elements<DocumentFormat.OpenXml.Spreadsheet.Sheet>())
                    {
                        string sheetname = sheet.Name;
                        // Looks up the sheet's worksheet part by its relationship id. DrawingsPart
                        // is null for a sheet with no drawings, and such a sheet yields no files.
                        var drawingsPart = ((WorksheetPart)document.WorkbookPart.GetPartById(sheet.Id)).DrawingsPart;

                        // idx is reused as the result of every child lookup. detailChildIndex is
                        // where the next search for an anchor starts. Both start again at 0 for
                        // each sheet.
                        int idx = 0;
                        int detailChildIndex = 0;
                        string sPictureName = "";
                        if (drawingsPart != null)
                        {
                            // Holds one entry per relationship of the drawings part, with its
                            // relationship id and target part. The anchor walk below sets picture
                            // on the entries whose id a picture's blip refers to.
                            List<Zenvavex_Excel_Picture_Info> List_Zenvavex_Excel_Picture_Info = new List<Zenvavex_Excel_Picture_Info>();
                            foreach (IdPartPair part in drawingsPart.Parts)
                            {
                                Zenvavex_Excel_Picture_Info zenvavex_Excel_Picture_Info = new Zenvavex_Excel_Picture_Info();
                                zenvavex_Excel_Picture_Info.IdPartPair = part;
                                List_Zenvavex_Excel_Picture_Info.Add(zenvavex_Excel_Picture_Info);
                            }

                            DocumentFormat.OpenXml.Drawing.Spreadsheet.WorksheetDrawing workSheetdrawing;
                            if (null != (workSheetdrawing = drawingsPart.WorksheetDrawing))
                            {
                                bool bret;
                                // Steps through the drawing's children one TwoCellAnchor at a
                                // time, starting each search just after the previous anchor, and
                                // stops when no further TwoCellAnchor exists. Pictures held in
                                // other anchor types are not linked here and so keep the default
                                // name.
                                do
                                {
                                    bret = false;
                                    bool bAnchor = false;
                                    if (-1 != (idx = getChildElementsIndex(workSheetdrawing.ChildElements, typeof(DocumentFormat.OpenXml.Drawing.Spreadsheet.TwoCellAnchor), detailChildIndex)))
                                    {
                                        DocumentFormat.OpenXml.Drawing.Spreadsheet.TwoCellAnchor twoCellAnchor = (DocumentFormat.OpenXml.Drawing.Spreadsheet.TwoCellAnchor)workSheetdrawing.ChildElements[idx];
                                        detailChildIndex = idx + 1;
                                        bAnchor = true;

                                        // Only the first Picture in the anchor, its first BlipFill
                                        // and that fill's first Blip are examined. If any level is
                                        // missing, the anchor is passed over, but the loop still
                                        // moves on to the next anchor.
                                        if (-1 != (idx = getChildElementsIndex(twoCellAnchor.ChildElements, typeof(DocumentFormat.OpenXml.Drawing.Spreadsheet.Picture), 0)))
                                        {
                                            DocumentFormat.OpenXml.Drawing.Spreadsheet.Picture pic = (DocumentFormat.OpenXml.Drawing.Spreadsheet.Picture)twoCellAnchor.ChildElements[idx];

                                            if (-1 != (idx = getChildElementsIndex(pic.ChildElements, typeof(DocumentFormat.OpenXml.Drawing.Spreadsheet.BlipFill), 0)))
                                            {
                                                DocumentFormat.OpenXml.Drawing.Spreadsheet.BlipFill blipFill = (DocumentFormat.OpenXml.Drawing.Spreadsheet.BlipFill)pic.ChildElements[idx];
                                                if (-1 != (idx = getChildElementsIndex(blipFill.ChildElements, typeof(DocumentFormat.OpenXml.Drawing.Blip), 0)))
                                                {
                                                    DocumentFormat.OpenXml.Drawing.Blip abBlip = (DocumentFormat.OpenXml.Drawing.Blip)blipFill.ChildElements[idx];
                                                    foreach (Zenvavex_Excel_Picture_Info zenvavex_Excel_Picture_Info in List_Zenvavex_Excel_Picture_Info)
                                                    {
                                                        // Blip.Embed holds the relationship id of the image,
                                                        // and the first entry with the same id receives the
                                                        // picture element.
                                                        if (string.Compare(zenvavex_Excel_Picture_Info.IdPartPair.RelationshipId, abBlip.Embed) == 0)
                                                        {
                                                            zenvavex_Excel_Picture_Info.picture = pic;
                                                            break;
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                        // Reached only after an anchor was found, so another pass
                                        // is made.
                                        if (bAnchor)
                                        {
                                            bret = true;
                                        }
                                    }
                                } while (bret);
                            }

                            // A second, zip-level reader on the same temporary file supplies the
                            // raw bytes of each image part, so the image is written out as stored,
                            // without re-encoding.
                            using (System.IO.Compression.ZipArchive archive = ZipFile.OpenRead(zenvavex_Excel_Info.sExcelFilePath_Tmp))
                            {
                                // Numbers every image part of the sheet's drawing in order,
                                // including parts of other content types that are then skipped.
                                // The default names therefore follow the image part order: the
                                // first is Picture 1, the second Picture 2.
                                int shapesNo = 1;
                                foreach (ImagePart imagePart in drawingsPart.ImageParts)
                                {
                                    sPictureName = "Picture " + shapesNo.ToString();
                                    // The counter is incremented before the value is stored below,
                                    // so the shapesNo recorded for Picture 1 is 2.
                                    shapesNo++;
                                    string sContentType = imagePart.ContentType;
                                    // Only these four content types are written out. Any other
                                    // image part uses up a number but produces no file.
                                    if (string.Compare(sContentType, "image/png") == 0 ||
                                        string.Compare(sContentType, "image/gif") == 0 ||
                                        string.Compare(sContentType, "image/tiff") == 0 ||
                                        string.Compare(sContentType, "image/jpeg") == 0)
                                    {
                                        string sOriginalString = imagePart.Uri.OriginalString;
                                        // Finds the relationship entry that targets this same
                                        // image part and was linked to a picture, then takes the
                                        // name from that picture's non-visual drawing properties.
                                        // Each break leaves this search after the first matching
                                        // entry, and the default name stays whenever an element or
                                        // attribute on the way is missing.
                                        foreach (Zenvavex_Excel_Picture_Info zenvavex_Excel_Picture_Info in List_Zenvavex_Excel_Picture_Info)
                                        {
                                            if (zenvavex_Excel_Picture_Info.IdPartPair != null &&
                                                zenvavex_Excel_Picture_Info.IdPartPair.OpenXmlPart != null &&
                                                zenvavex_Excel_Picture_Info.IdPartPair.OpenXmlPart.Uri != null &&
                                                zenvavex_Excel_Picture_Info.picture != null)
                                            {
                                                Uri uri = zenvavex_Excel_Picture_Info.IdPartPair.OpenXmlPart.Uri;
                                                if (string.Compare(sOriginalString, uri.OriginalString) == 0)
                                                {
                                                    if (-1 == (idx = getChildElementsIndex(zenvavex_Excel_Picture_Info.picture.ChildElements, typeof(DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualPictureProperties), 0)))
                                                    {
                                                        break;
                                                    }
                                                    DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualPictureProperties nonVisualPictureProperties = (DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualPictureProperties)zenvavex_Excel_Picture_Info.picture.ChildElements[idx];

                                                    if (-1 == (idx = getChildElementsIndex(nonVisualPictureProperties.ChildElements, typeof(DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualDrawingProperties), 0)))
                                                    {
                                                        break;
                                                    }
                                                    DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualDrawingProperties nonVisualDrawingProperties = (DocumentFormat.OpenXml.Drawing.Spreadsheet.NonVisualDrawingProperties)nonVisualPictureProperties.ChildElements[idx];


                                                    if (!nonVisualDrawingProperties.HasAttributes)
                                                    {
                                                        break;
                                                    }
                                                    // A title attribute, when present, wins over name:
                                                    // name only sets a value that title then replaces,
                                                    // and finding title ends the scan.
                                                    foreach (DocumentFormat.OpenXml.OpenXmlAttribute openXmlAttribute in nonVisualDrawingProperties.GetAttributes())
                                                    {
                                                        if (string.Compare(openXmlAttribute.LocalName, "name") == 0)
                                                        {
                                                            sPictureName = openXmlAttribute.Value;
                                                        }
                                                        if (string.Compare(openXmlAttribute.LocalName, "title") == 0)
                                                        {
                                                            sPictureName = openXmlAttribute.Value;
                                                            break;
                                                        }
                                                    }
                                                    break;
                                                }
                                            }
                                        }



                                        {
                                            // The extension with its dot, such as .png, taken from
                                            // the part URI.
                                            string sExtension = zenvavex_FileFloder.getExtension(sOriginalString);
                                            string sFolder = "";
                                            // The prefix is appended after a separator, and the
                                            // file name below is appended without another one.
                                            // With sSetFolderPath out and prefix a#b#, this gives
                                            // out\a#b#, and the final path is
                                            // out\a#b#x_Sheet1_Picture 1.png. Characters invalid
                                            // in a path are replaced by _.
                                            sFolder = zenvavex_Excel_Info.sSetFolderPath + System.IO.Path.DirectorySeparatorChar.ToString() + sFolderPath;
                                            sFolder = zenvavex_FileFloder.getUsedFolderName(sFolder);

                                            string sPath = "";
                                            // The name part is cleaned with the file-name rules,
                                            // so a separator or other invalid character in the
                                            // sheet or picture name becomes _ and cannot add a
                                            // folder level.
                                            sPath += sExcelFilePath_ONLY + "_" + sheetname + "_" + sPictureName + sExtension;
                                            sPath = zenvavex_FileFloder.getUsedFileName(sPath);
                                            sPath = sFolder + sPath;
                                            // Creates the folder part of the final path. The
                                            // result is not checked, so a failure shows up later
                                            // as an extraction error or a missing file.
                                            zenvavex_FileFloder.createFolderToFilePath(sPath);

                                            // Zip entry names have no leading slash, but the part
                                            // URI starts with one, so the slash is dropped before
                                            // GetEntry.
                                            string sName = sOriginalString;
                                            if (sName.StartsWith("/"))
                                            {
                                                sName = sName.Substring(1);
                                            }

                                            ZipArchiveEntry? zipArchiveEntry = archive.GetEntry(sName);
                                            if (zipArchiveEntry != null)
                                            {
                                                // The first attempt overwrites an existing file.
                                                // Only on an access-denied result is the
                                                // one-argument form tried once more, and every other
                                                // error code is ignored.
                                                int iret = getPictureFileZipArchive(zipArchiveEntry, sPath, (int)ARG_savePictureFile_Overwite.Overwite_true);
                                                if (iret != (int)RET_savePictureFile.Success && iret == (int)RET_savePictureFile.Err_UnauthorizedAccessException)
                                                {
                                                    iret = getPictureFileZipArchive(zipArchiveEntry, sPath, (int)ARG_savePictureFile_Overwite.Overwite_nothing);
                                                }

                                                // Recording depends only on a file existing at sPath
                                                // after the attempts, so a file already left there
                                                // earlier counts as well.
                                                if (zenvavex_FileFloder.isFile(sPath))
                                                {
                                                    bool bSkip = false;

                                                    // When a check is enabled, a picture whose width is
                                                    // at or below iGetPictureSize_Greater_Size_Width, or
                                                    // whose height is at or below the height limit, is
                                                    // marked to skip. With a width limit of 100, a
                                                    // 100-pixel-wide image is skipped and a 101-pixel
                                                    // one is kept. A file that cannot be loaded as a
                                                    // Bitmap is not skipped.
                                                    if (zenvavex_Excel_Info.bGetPictureSize)
                                                    {
                                                        System.Drawing.Bitmap? bmp = null;
                                                        try
                                                        {
                                                            bmp = new System.Drawing.Bitmap(sPath);
                                                            if (zenvavex_Excel_Info.bGetPictureSize_Width == true)
                                                            {
                                                                if (bmp.Width <= zenvavex_Excel_Info.iGetPictureSize_Greater_Size_Width)
                                                                {
                                                                    bSkip = true;
                                                                }
                                                            }
                                                            if (zenvavex_Excel_Info.bGetPictureSize_Height == true)
                                                            {
                                                                if (bmp.Height <= zenvavex_Excel_Info.iGetPictureSize_Greater_Size_Height)
                                                                {
                                                                    bSkip = true;
                                                                }
                                                            }
                                                        }
                                                        catch (Exception)
                                                        {
                                                        }
                                                        finally
                                                        {
                                                            // A Bitmap loaded from a file keeps that file open
                                                            // until it is disposed, so it is released here
                                                            // whether or not the size checks ran.
                                                            if (bmp != null)
                                                            {
                                                                bmp.Dispose();
                                                                bmp = null;
                                                            }
                                                        }
                                                    }

                                                    // Every picture is recorded in the main list and in
                                                    // List_File. Skipped pictures are recorded there
                                                    // too, and also in the skip list, so callers can
                                                    // tell them apart.
                                                    Zenvavex_Class.Zenvavex_PictureFileInfo zenvavex_PictureFileInfo = new Zenvavex_Class.Zenvavex_PictureFileInfo();
                                                    zenvavex_PictureFileInfo.sFilePath = sPath;
                                                    zenvavex_PictureFileInfo.sExcelFilePath = zenvavex_Excel_Info.sExcelFilePath;
                                                    zenvavex_PictureFileInfo.sheetName = sheetname;
                                                    zenvavex_PictureFileInfo.shapesNo = shapesNo;
                                                    zenvavex_PictureFileInfo.sPictureName = sPictureName;
                                                    zenvavex_Excel_Info.zenvavex_PictureFilesInfoList.Add(zenvavex_PictureFileInfo);

                                                    zenvavex_Excel_Info.List_File.Add(sPath);

                                                    if (bSkip)
                                                    {
                                                        zenvavex_Excel_Info.zenvavex_SkipPictureFilesInfoList.Add(zenvavex_PictureFileInfo);
                                                    }

                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            finally
            {
                zenvavex_FileFloder = null;
            }
            return rc;
        }

        /// <summary>
        /// 画像出力
        /// </summary>
        /// <param name="zipArchiveEntry">画像の ZIP エントリ</param>
        /// <param name="sPath">出力先</param>
        /// <param name="iOverwite">上書き指定</param>
        /// <returns>0-成功、それ以外-エラーコード</returns>
        private int getPictureFileZipArchive(ZipArchiveEntry zipArchiveEntry, string sPath, Int32 iOverwite)
        {
            // Returns 0 on success, or the RET_savePictureFile code of the caught exception. An
            // iOverwite value that matches none of the three cases writes nothing and still
            // returns 0.
            int rc = 0;
            try
            {
                switch (iOverwite)
                {
                    // The one-argument overload behaves like Overwite_false: it throws IOException
                    // when the file already exists.
                    case (int)ARG_savePictureFile_Overwite.Overwite_nothing:
                        zipArchiveEntry.ExtractToFile(sPath);
                        break;
                    case (int)ARG_savePictureFile_Overwite.Overwite_true:
                        zipArchiveEntry.ExtractToFile(sPath, true);
                        break;
                    case (int)ARG_savePictureFile_Overwite.Overwite_false:
                        zipArchiveEntry.ExtractToFile(sPath, false);
                        break;
                }
            }
            catch (System.ArgumentNullException)
            {
                // Derived exceptions must be caught before their base types, which the compiler
                // enforces. That is why ArgumentNullException comes before ArgumentException, and
                // PathTooLongException and DirectoryNotFoundException come before IOException.
                rc = (int)RET_savePictureFile.Err_ArgumentNullException;
            }
            catch (System.ArgumentException)
            {
                rc = (int)RET_savePictureFile.Err_ArgumentException;
            }
            catch (System.IO.PathTooLongException)
            {
                rc = (int)RET_savePictureFile.Err_PathTooLongException;
            }
            catch (System.IO.DirectoryNotFoundException)
            {
                rc = (int)RET_savePictureFile.Err_DirectoryNotFoundException;
            }
            catch (System.IO.IOException)
            {
                rc = (int)RET_savePictureFile.Err_IOException;
            }
            catch (System.UnauthorizedAccessException)
            {
                rc = (int)RET_savePictureFile.Err_UnauthorizedAccessException;
            }
            catch (System.IO.InvalidDataException)
            {
                rc = (int)RET_savePictureFile.Err_InvalidDataException;
            }
            catch (System.ObjectDisposedException)
            {
                rc = (int)RET_savePictureFile.Err_ObjectDisposedException;
            }
            catch (System.NotSupportedException)
            {
                rc = (int)RET_savePictureFile.Err_NotSupportedException;
            }
            catch (Exception)
            {
                rc = (int)RET_savePictureFile.Err_Exception;
            }
            finally
            {
            }
            return rc;
        }

        /// <summary>指定した型の子要素の位置を検索</summary>
        /// <param name="openXmlElements">子要素一覧</param>
        /// <param name="type">検索する型</param>
        /// <param name="iStartIndex">検索開始位置</param>
        /// <returns>見つかった位置、見つからない場合は -1</returns>
        private int getChildElementsIndex(DocumentFormat.OpenXml.OpenXmlElementList openXmlElements, Type type, int iStartIndex)
        {
            // A linear scan from iStartIndex to the end that compares the exact runtime type, so a
            // subclass of the requested type does not match. Example: children [A, B, A] searched
            // for A from 1 returns 2. The result is -1 for a null list, for iStartIndex at or past
            // Count, or when nothing matches. An exception, such as one from a negative start, is
            // swallowed and also gives -1.
            int iret = -1;
            try
            {
                if (openXmlElements != null)
                {
                    for (int i = iStartIndex; i < openXmlElements.Count; i++)
                    {
                        if (type == openXmlElements[i].GetType())
                        {
                            iret = i;
                            break;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            finally
            {
            }
            return iret;
        }
    }

}
