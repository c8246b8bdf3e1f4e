' Exports the pictures embedded in Excel workbooks to JPEG files and saves workbooks in the
' default xlsx format, driving Excel through COM. Both the export and the conversion go through
' ExcelWorkBookOpen, which hands the shared ObjCls_WorkBook field to Mdl_Excel.Close, starts Excel
' and opens the file with up to three attempts. Each caller then closes that workbook and ends
' Excel in its own Finally block. The export walks each sheet listed by GetUsedSheetList and each
' picture shape on it, copies the picture to the clipboard and reads it back through
' GetClipboardImageOnSta. That reader falls back from a plain image to bitmap data to an enhanced
' metafile, on an STA thread. The background worker in the OSID_Info argument is checked for a
' cancel before the work starts, before each sheet and before each shape.
Option Strict Off
Option Explicit On

Imports CsOSIDLibrary
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Public Module Mdl_Main

    Public Enum CYRIBEXTextBoxStyle
        Select_File = 0 'ファイルのみ選択
        Select_Folder = 1 'フォルダのみ選択
    End Enum
    ''' <summary>
    ''' Members are numbered from 0 in declaration order, so inserting one renumbers every member
    ''' after it: File1 is 1, File2 is 4 and Ranking_Total is 10.
    ''' </summary>
    Public Enum ZENVAVEX_CSV_COL_INFO
        CsvDataRowNo ' CSVデータのコラムNo
        File1           ' ファイル1
        ExcelFile1
        Sheet1
        File2           ' ファイル2
        ExcelFile2
        Sheet2
        FileCompare     'ファイル比較
        MatchShapes
        SpecialRun
        Ranking_Total     '合計ランキング
    End Enum
    ''' <summary>
    ''' Flag read by IsMainDisposition and written by setMainDisposition; because it is Public,
    ''' other code can also set it directly without going through CBool.
    ''' </summary>
    Public BlnPub_StartMainDisposition As Boolean
    ''' <summary>
    ''' One workbook shared by the open, export and convert routines: ExcelWorkBookOpen opens into
    ''' it, and getExcelFilePicture and ExcelXlsToXlsx close it in their Finally blocks.
    ''' </summary>
    Private ObjCls_WorkBook As Excel.Workbook
    Function IsMainDisposition() As Boolean
        Return BlnPub_StartMainDisposition
    End Function
    ''' <summary>
    ''' BlnVal_Set has no declared type, so it arrives as Object under Option Strict Off; CBool
    ''' accepts Booleans, numbers (0 is False, any other value True) and strings such as "True", and
    ''' throws InvalidCastException for text it cannot parse.
    ''' </summary>
    Sub setMainDisposition(ByVal BlnVal_Set)
        BlnPub_StartMainDisposition = CBool(BlnVal_Set)
    End Sub

    ' ************************************************************************************************
    '   機能      : Excelの画像をファイルに出力する
    '
    '   返り値    : 終了ステータス(Boolean) True=正常終了、False=異常終了
    '
    '   機能説明  : Excelの画像をファイルに出力する
    '
    '   備考      : 
    ' ************************************************************************************************
    Friend Function getExcelFilePicture(sFolderPath As String, _
                                        sFilePath As String, _
                                        sSetFolder As String, _
                                        ByRef List_File As List(Of String), _
                                        ByRef Osid_info As CsOSIDLibrary.OSID_Info) As Boolean
        ' 戻り値
        getExcelFilePicture = False

        ' Returns True whenever the outer block finishes. That includes when the workbook cannot
        ' be opened, the run is cancelled or an inner step fails. It returns False only when an
        ' exception reaches the outer handler. Exported pictures are reported through List_File
        ' and zenvavex_PictureFilesInfoList, not through the result.
        Dim cyribex_file As CYRIBEXFile = Nothing
        ' Subfolder of the file below sFolderPath, with each backslash turned into #, so that the
        ' subfolder becomes part of the flat output file name.
        Dim sRelativeFolder As String
        Dim sFileNameOnly As String
        Dim sSheetNames() As String
        Dim IntSheetCount As Integer
        Dim sOldSheeName As String
        Dim sOutFilePath As String
        Dim ObjSheet As Excel.Worksheet

        ' The outer Try only decides the result: an exception that reaches its catch leaves False,
        ' and its Finally disposes the file helper on every path.
        Try
            'Excel起動
            If ExcelWorkBookOpen(sFilePath, True) Then
                Try

                    ' Checked before any work is done; Exit Try jumps to the Finally below, so a
                    ' cancelled run still closes the workbook and calls ExcelEnd.
                    If Osid_info.zenvavex_Background.backgroundWorker.CancellationPending Then
                        Osid_info.doWorkEventArgs.Cancel = True
                        Osid_info.zenvavex_Background.bStop = True
                        Exit Try
                    End If

                    cyribex_file = New CYRIBEXFile

                    sRelativeFolder = ""
                    ' Computed only when a root folder is given. Example: if GetFolderPath yields
                    ' "C:\Data\A\B" for the file and "C:\Data" for the root, the tail "\A\B" loses
                    ' its leading backslash and becomes "A#B#". A file directly in the root yields
                    ' "" and adds nothing to the name.
                    If sFolderPath IsNot Nothing Then
                        Dim file_folder = cyribex_file.GetFolderPath(sFilePath, False)
                        Dim target_folder = cyribex_file.GetFolderPath(sFolderPath, False)
                        ' Substring keeps whatever follows the root folder's length in the file's
                        ' folder, so the file's folder is expected to begin with the root folder's
                        ' text.
                        If sFilePath.Length >= sFolderPath.Length Then
                            sRelativeFolder = file_folder.Substring(target_folder.Length)
                        End If
                        If sRelativeFolder.StartsWith("\") Then
                            sRelativeFolder = sRelativeFolder.Substring(1)
                        End If
                        If sRelativeFolder.Length > 0 Then
                            sRelativeFolder = sRelativeFolder.Replace("\", "#")
                            If Not sRelativeFolder.EndsWith("#") Then
                                sRelativeFolder &= "#"
                            End If
                        End If
                    End If
                    ' This name becomes the middle part of every exported picture's file name.
                    sFileNameOnly = cyribex_file.GetFileNameOnly(sFilePath)

                    ' シート名リスト取得
                    sSheetNames = Nothing
                    sOldSheeName = Nothing

                    ' Mid with a start of 4 drops the first three characters of each list entry
                    ' (Mid is 1-based), and the rest is passed to GetSheet as the sheet name.
                    If (GetUsedSheetList(ObjCls_WorkBook, "", sSheetNames, IntSheetCount, True, True)) Then
                        For i1 As Integer = 0 To IntSheetCount - 1

                            ' A cancel between sheets ends the sheet loop; the Finally after the
                            ' loop still closes the workbook.
                            If Osid_info.zenvavex_Background.backgroundWorker.CancellationPending Then
                                Osid_info.doWorkEventArgs.Cancel = True
                                Osid_info.zenvavex_Background.bStop = True
                                Exit For
                            End If

                            ObjSheet = Nothing
                            ' Per-sheet Try: a failure on one sheet is swallowed and the loop
                            ' moves on to the next sheet. Its Finally releases the sheet's COM
                            ' reference on every pass, including after Continue For.
                            Try
                                'シート取得
                                GetSheet(ObjCls_WorkBook, ObjSheet, Mid(sSheetNames(i1), 4), -1)
                                ' The sheet's actual Name, not the list entry, is what goes into
                                ' the output file names and the picture records.
                                sOldSheeName = ObjSheet.Name

                                ' シートをアクティブにする
                                If (SetActiveSheet(ObjSheet) = False) Then
                                    ' A sheet that cannot be activated is skipped and none of its
                                    ' pictures are exported; the Finally below still releases it.
                                    Continue For
                                End If

                                Dim objShapes As Excel.Shapes = Nothing
                                Try
                                    Dim IntLoopCount As Integer
                                    Dim IntShapesLoopCount As Integer
                                    Dim sPictureName As String
                                    Dim objShape As Excel.Shape = Nothing
                                    Dim fshape_width As Single
                                    Dim fshape_height As Single
                                    Dim shape_output As Boolean
                                    Dim bRetry As Boolean
                                    Dim iRetryCount As Integer
                                    Dim Img As System.Drawing.Image
                                    Dim bmp As System.Drawing.Bitmap
                                    Dim WitchFilePath As String
                                    Dim wknsdev_PictureFilesInfo As CsOSIDLibrary.Zenvavex_Class.Zenvavex_PictureFileInfo

                                    ' The Shapes collection is kept in its own variable so that
                                    ' its Finally can release it separately from each Shape taken
                                    ' from it.
                                    objShapes = ObjSheet.Shapes

                                    ' 取得データ数カウント
                                    IntLoopCount = objShapes.Count

                                    ' Excel collections are 1-based, so indexes run from 1 to
                                    ' Count. The same index is stored as shapesNo, e.g. the third
                                    ' shape on a sheet is recorded as 3 whether or not the first
                                    ' two were pictures.
                                    For IntShapesLoopCount = 1 To IntLoopCount

                                        ' A cancel here ends this sheet's shape loop, and the
                                        ' sheet loop's own check then stops the remaining sheets.
                                        If Osid_info.zenvavex_Background.backgroundWorker.CancellationPending Then
                                            Osid_info.doWorkEventArgs.Cancel = True
                                            Osid_info.zenvavex_Background.bStop = True
                                            Exit For
                                        End If

                                        sPictureName = Nothing
                                        objShape = Nothing
                                        ' Per-shape Try: any failure for one shape is swallowed so
                                        ' the next shape is still tried, and the Finally releases
                                        ' this shape's COM reference on each pass.
                                        Try
                                            objShape = objShapes.Item(IntShapesLoopCount)
                                            ' Only shapes of type msoPicture are exported; all
                                            ' other shape types fall through to the Finally and
                                            ' are released.
                                            If (CType(Microsoft.Office.Core.MsoShapeType.msoPicture, Microsoft.Office.Core.MsoShapeType) = objShape.Type) Then
                                                'ファイル名、サイズを取得
                                                sPictureName = objShape.Name
                                                fshape_width = objShape.Width
                                                fshape_height = objShape.Height

                                                ' 出力対象画像かどうか
                                                shape_output = True
                                                ' The size filter applies only when iGetPictureStyle
                                                ' is 1. A picture is dropped if its width is at most
                                                ' the width limit (when that check is on), or else
                                                ' if its height is at most the height limit (when
                                                ' that check is on). Example: with both limits at 50
                                                ' and both checks on, a 40 x 200 picture and a 200 x
                                                ' 30 picture are dropped and a 60 x 60 picture is
                                                ' kept. Sizes are in points.
                                                If Osid_info.iGetPictureStyle = 1 Then
                                                    If Osid_info.bGetPictureStyle_Width AndAlso fshape_width <= Osid_info.iGetPictureStyle_Width Then
                                                        shape_output = False
                                                    ElseIf Osid_info.bGetPictureStyle_Height AndAlso fshape_height <= Osid_info.iGetPictureStyle_Height Then
                                                        shape_output = False
                                                    End If
                                                End If
                                                If shape_output Then
                                                    iRetryCount = 0
                                                    ' The loop retries only when an exception is thrown.
                                                    ' The first attempt copies with printer appearance
                                                    ' and later attempts with screen appearance. With
                                                    ' IntPub_FileReadWriteRetryCount at 2, failures
                                                    ' raise iRetryCount to 1, 2 and then 3, which
                                                    ' exceeds 2, so there are at most three attempts:
                                                    ' one printer copy and two screen copies.
                                                    Do
                                                        '初期化
                                                        bRetry = False
                                                        Try
                                                            If iRetryCount = 0 Then
                                                                objShape.CopyPicture(XlPictureAppearance.xlPrinter, XlCopyPictureFormat.xlPicture)
                                                            Else
                                                                objShape.CopyPicture(XlPictureAppearance.xlScreen, XlCopyPictureFormat.xlPicture)
                                                            End If

                                                            ' Reads back what CopyPicture placed on the
                                                            ' clipboard, on a separate STA thread when the
                                                            ' current thread is not STA; an exception from that
                                                            ' thread is rethrown here and counts as a failed
                                                            ' attempt.
                                                            Img = GetClipboardImageOnSta()
                                                            If Img IsNot Nothing Then
                                                                ' Redraws the image at the shape's size, with points
                                                                ' used as pixels. Size takes Integers, so the Single
                                                                ' sizes are converted with banker's rounding; e.g. a
                                                                ' 100.5 x 40.25 shape gives a 100 x 40 bitmap.
                                                                bmp = New System.Drawing.Bitmap(Img, New System.Drawing.Size(fshape_width, fshape_height))

                                                                WitchFilePath = sSetFolder & System.IO.Path.DirectorySeparatorChar
                                                                ' The path is sSetFolder, then the flattened
                                                                ' relative folder, the file name, the sheet name and
                                                                ' the shape name joined by underscores, then .JPG;
                                                                ' e.g. with "A#B#", "Book", "Sheet1" and "Picture 3"
                                                                ' it is Out\A#B#Book_Sheet1_Picture 3.JPG.
                                                                WitchFilePath = WitchFilePath & sRelativeFolder & sFileNameOnly & "_" & sOldSheeName & "_" & sPictureName & ".JPG"
                                                                bmp.Save(WitchFilePath, System.Drawing.Imaging.ImageFormat.Jpeg)
                                                                bmp.Dispose()
                                                                bmp = Nothing

                                                                ' Records are added only after the JPEG was saved
                                                                ' without an exception, so both lists name only
                                                                ' files that were written.
                                                                wknsdev_PictureFilesInfo = New Zenvavex_Class.Zenvavex_PictureFileInfo
                                                                wknsdev_PictureFilesInfo.sFilePath = WitchFilePath
                                                                wknsdev_PictureFilesInfo.sExcelFilePath = sFilePath
                                                                wknsdev_PictureFilesInfo.sheetName = sOldSheeName
                                                                wknsdev_PictureFilesInfo.shapesNo = IntShapesLoopCount
                                                                wknsdev_PictureFilesInfo.sPictureName = sPictureName
                                                                Osid_info.zenvavex_PictureFilesInfoList.Add(wknsdev_PictureFilesInfo)
                                                                List_File.Add(WitchFilePath)
                                                            Else
                                                                ' An empty clipboard read is not retried: bRetry is
                                                                ' already False, so the loop ends and this picture
                                                                ' is skipped without a record.
                                                                bRetry = False
                                                            End If
                                                            If Img IsNot Nothing Then Img.Dispose()
                                                            Img = Nothing

                                                        Catch ex As Exception
                                                            ' リトライ
                                                            bRetry = True
                                                            iRetryCount = iRetryCount + 1
                                                            ' リトライ回数チェック
                                                            If iRetryCount > IntPub_FileReadWriteRetryCount Then
                                                                bRetry = False
                                                            End If
                                                        Finally
                                                            ' Runs on success and on failure alike, so the GDI+
                                                            ' objects from a failed attempt are freed before the
                                                            ' next attempt creates new ones.
                                                            If bmp IsNot Nothing Then
                                                                bmp.Dispose()
                                                                bmp = Nothing
                                                            End If
                                                            If Img IsNot Nothing Then
                                                                Img.Dispose()
                                                                Img = Nothing
                                                            End If
                                                        End Try
                                                    Loop While bRetry
                                                End If
                                            End If

                                        Catch ex As Exception
                                        Finally
                                            '後処理
                                            ReleaseComObject(objShape)
                                            objShape = Nothing
                                        End Try
                                    Next IntShapesLoopCount
                                Catch ex As Exception

                                Finally
                                    '後処理
                                    ReleaseComObject(objShapes)
                                    objShapes = Nothing
                                End Try
                            Catch ex As Exception

                            Finally
                                '後処理
                                ReleaseComObject(ObjSheet)
                                ObjSheet = Nothing
                            End Try
                        Next i1

                    End If

                Catch ex As Exception

                Finally

                    ' Closes the workbook and ends Excel whether the sheets finished, were
                    ' cancelled or threw, before control returns to the outer block.
                    If ObjCls_WorkBook IsNot Nothing Then
                        CloseWorkBook(ObjCls_WorkBook)
                    End If
                    ExcelEnd(True, False)
                End Try
            End If

            ' 戻り値
            getExcelFilePicture = True

        Catch ex As Exception

        Finally

            '後処理
            If cyribex_file IsNot Nothing Then
                ' Runs even when the open failed or an exception reached the outer catch; the
                ' helper is still Nothing if the run was cancelled before it was created, hence
                ' the check.
                cyribex_file.Dispose()
                cyribex_file = Nothing
            End If
        End Try
    End Function

    ' ************************************************************************************************
    '   機能      : Excelワークブックを開く
    '
    '   返り値    : 終了ステータス(Boolean) True=正常終了、False=異常終了
    '
    '   機能説明  : Excelを起動してワークブックを開く(失敗時はリトライする)
    '
    '   備考      : 
    ' ************************************************************************************************
    Private Function ExcelWorkBookOpen(StrVal_FileName As String, _
                                       BlnVal_Msg As Boolean) As Boolean

        ' The result stays False on every path except a successful OpenWorkBook; an exception from
        ' LoadExcel or from closing the previous workbook also leaves False and shows no message.
        ExcelWorkBookOpen = False

        Dim SngExcelVersion As Single

        ' The shared field is first passed to Mdl_Excel.Close, so whatever an earlier call left in
        ' it is closed before a new workbook is opened into it.
        Try
            Dim bRetry As Boolean
            Dim iRetryCount As Integer = 0

            ' 前回のワークブックを閉じる
            Mdl_Excel.Close(ObjCls_WorkBook, Nothing)

            ' Up to three open attempts, each one starting with LoadExcel. After the first failure
            ' Excel is ended; after the second it is ended and a garbage collection is forced. The
            ' third failure shows the message when BlnVal_Msg is True and stops. Example: fail,
            ' fail, succeed returns True on the third pass.
            Do
                '初期化
                bRetry = False

                'Excel起動
                LoadExcel(SngExcelVersion, False, MenuBarDispStyle.NotChange)

                If Not OpenWorkBook(StrVal_FileName, ObjCls_WorkBook, True, False) Then
                    bRetry = True
                    Select Case iRetryCount
                        Case 0
                            ExcelEnd(False, False)
                        Case 1
                            ExcelEnd(False, False)
                            System.GC.Collect()
                        Case Else
                            If BlnVal_Msg Then
                                CYRIBEXMsgBox("Excelワークブック [" & StrVal_FileName & "] を読み込むことができませんでした。" & vbCrLf & _
                                          "ワークブックが正常か確認してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                            End If
                            bRetry = False
                    End Select
                Else
                    ' bRetry is still False here, so a success ends the loop at once.
                    ExcelWorkBookOpen = True
                End If

                iRetryCount = iRetryCount + 1
            Loop While bRetry

        Catch ex As Exception

        End Try
    End Function

#Region "エクセル形式の変換"
    ' ************************************************************************************************
    '   機能      : Excelファイルを標準のブック形式で保存する
    '
    '   返り値    : 終了ステータス(Boolean) True=正常終了、False=異常終了
    '
    '   機能説明  : xls形式のExcelファイルをxlsx形式で保存する
    '
    '   備考      : 
    ' ************************************************************************************************
    Friend Function ExcelXlsToXlsx(sXlsFilePath As String, _
                                   sXlsxFilePath As String) As Boolean

        ' Returns True only when the open succeeds and SaveAs returns without throwing. The
        ' Finally closes the workbook and ends Excel on every path, including a failed open.
        ExcelXlsToXlsx = False

        Try

            'Excel起動
            If ExcelWorkBookOpen(sXlsFilePath, True) Then
                ' xlWorkbookDefault selects Excel's default .xlsx workbook format; the extension
                ' in sXlsxFilePath is used as given.
                SaveAs(ObjCls_WorkBook, sXlsxFilePath, XlFileFormat.xlWorkbookDefault, False)
                ExcelXlsToXlsx = True
            End If

        Catch ex As Exception

        Finally

            If ObjCls_WorkBook IsNot Nothing Then
                CloseWorkBook(ObjCls_WorkBook)
            End If
            ExcelEnd(True, False)

        End Try
    End Function
#End Region
#Region "クリップボードから画像を取得"
    ''' <summary>
    ''' Win32 clipboard and GDI calls, used here to read enhanced metafiles, which
    ''' Clipboard.GetImage does not return.
    ''' </summary>
    Private Declare Function OpenClipboard Lib "user32" (ByVal hWndNewOwner As IntPtr) As Boolean
    Private Declare Function IsClipboardFormatAvailable Lib "user32" (ByVal wFormat As Int32) As Int32
    Private Declare Function GetClipboardData Lib "user32" (ByVal wFormat As Int32) As IntPtr
    Private Declare Function CloseClipboard Lib "user32" () As Int32
    Private Declare Function CopyEnhMetaFile Lib "gdi32" (ByVal hemfSrc As IntPtr, ByVal lpszFile As String) As IntPtr

    ''' <summary>
    ''' Standard Win32 clipboard format identifiers passed to IsClipboardFormatAvailable and
    ''' GetClipboardData.
    ''' </summary>
    Private Const CF_BITMAP = 2
    Private Const CF_METAFILEPICT = 3
    Private Const CF_DIB = 8
    Private Const CF_ENHMETAFILE = 14


    ''' <summary>
    ''' Managed Clipboard calls throw ThreadStateException unless the calling thread is STA, which
    ''' is why this reader is reached only through GetClipboardImageOnSta.
    ''' </summary>
    Private Function GetGenericClipboardImage() As System.Drawing.Image

        GetGenericClipboardImage = Nothing

        '呼び出し側のForm(Control)でもできるが、ここでやっている関数があった
        If (System.Windows.Forms.Clipboard.ContainsImage()) Then

            'イメージを取得
            GetGenericClipboardImage = System.Windows.Forms.Clipboard.GetImage()
        End If
    End Function

    ' 拡張メタファイル形式のデータを取得する
    Private Function GetClipboardMetafile() As System.Drawing.Image

        ' Returns Nothing when the clipboard cannot be opened, has no enhanced metafile or gives a
        ' null handle; CloseClipboard runs in the Finally whenever the open succeeded.
        GetClipboardMetafile = Nothing

        If OpenClipboard(IntPtr.Zero) Then
            Try
                If IsClipboardFormatAvailable(CF_ENHMETAFILE) <> 0 Then
                    Dim hEMF As IntPtr = GetClipboardData(CF_ENHMETAFILE)

                    If hEMF.Equals(IntPtr.Zero) = False Then
                        ' deleteEmf False leaves the handle with the clipboard, which owns it, so
                        ' disposing the Metafile does not delete it. The EMF is rendered to JPEG
                        ' in a memory stream that is not disposed, because an Image made by
                        ' FromStream keeps reading its stream for the Image's lifetime.
                        Using EMF As New System.Drawing.Imaging.Metafile(hEMF, False)
                        Dim s As New System.IO.MemoryStream
                        EMF.Save(s, System.Drawing.Imaging.ImageFormat.Jpeg)
                        'MemoryStream から Bitmap を作成する
                        GetClipboardMetafile = System.Drawing.Image.FromStream(s)
                        End Using
                    End If
                End If
            Finally
                '後処理
                CloseClipboard()
            End Try
        End If

    End Function

    ''' <summary>
    ''' Tries three readers in turn and returns the first image that is not Nothing:
    ''' Clipboard.GetImage, then the Bitmap data format through IDataObject, then the enhanced
    ''' metafile through Win32. It returns Nothing only when all three find nothing.
    ''' </summary>
    Private Function GetClipboardImage() As System.Drawing.Image
        GetClipboardImage = Nothing
        GetClipboardImage = GetGenericClipboardImage()
        If (GetClipboardImage Is Nothing) Then
            GetClipboardImage = GetClipboardBitmap()
            If (GetClipboardImage Is Nothing) Then
                GetClipboardImage = GetClipboardMetafile()
            End If
        End If
    End Function

    ' STAスレッド上でクリップボードから画像を取得する
    Private Function GetClipboardImageOnSta() As System.Drawing.Image
        ' On an STA thread, such as the UI thread, the readers are called directly. Otherwise, for
        ' example from a BackgroundWorker's pool thread, a new STA thread runs them and Join
        ' blocks until it ends.
        If System.Threading.Thread.CurrentThread.GetApartmentState() = System.Threading.ApartmentState.STA Then
            Return GetClipboardImage()
        End If
        Dim result As System.Drawing.Image = Nothing
        Dim err As Exception = Nothing
        Dim t As New System.Threading.Thread(Sub()
                                                 Try
                                                     result = GetClipboardImage()
                                                 Catch ex As Exception
                                                     err = ex
                                                 End Try
                                             End Sub)
        t.SetApartmentState(System.Threading.ApartmentState.STA)
        t.Start()
        t.Join()
        ' An exception captured on the helper thread is rethrown on the caller's thread, so the
        ' caller's retry logic sees it as if the read had failed locally.
        If err IsNot Nothing Then Throw err
        Return result
    End Function
    ' DIB形式のデータを取得する
    Private Function GetClipboardBitmap() As System.Drawing.Image

        Dim img As System.Drawing.Bitmap = Nothing

        Dim iData As System.Windows.Forms.IDataObject
        ' When the clipboard holds nothing in the Bitmap format, Nothing is returned; autoConvert
        ' True lets data in a convertible image format come back as a Bitmap.
        iData = System.Windows.Forms.Clipboard.GetDataObject()

        '取得したデータをBitmap型にキャストできるか調べ、
        'できればキャストする
        If Not (iData Is Nothing) Then
            If iData.GetDataPresent(System.Windows.Forms.DataFormats.Bitmap) Then
                img = CType(iData.GetData(System.Windows.Forms.DataFormats.Bitmap, True),
                            System.Drawing.Bitmap)
            End If
        End If

        Return img

    End Function


    ' 拡張メタファイル形式のデータを取得する
    Public Function GetEnhMetafileOnClipboard(hWnd As IntPtr) As System.Drawing.Imaging.Metafile

        GetEnhMetafileOnClipboard = Nothing

        ' hWnd becomes the clipboard owner while it is open. A null file name makes
        ' CopyEnhMetaFile create an in-memory copy, and the returned Metafile owns that copy
        ' (deleteEmf True), deleting it when disposed, so the caller is responsible for disposing
        ' it.
        If OpenClipboard(hWnd) Then
            Try
                If IsClipboardFormatAvailable(CF_ENHMETAFILE) <> 0 Then
                    Dim hEMF As IntPtr = GetClipboardData(CF_ENHMETAFILE)
                    ' The clipboard owns hEMF, so the metafile is made from a copy that it may delete.
                    GetEnhMetafileOnClipboard = New System.Drawing.Imaging.Metafile(CopyEnhMetaFile(hEMF, Nothing), True)
                End If
            Finally
                '後処理
                CloseClipboard()
            End Try
        End If

    End Function

    ' DIB形式のデータを取得する
    Public Function GetDIBOnClipboard(hWnd As IntPtr) As System.Drawing.Imaging.Metafile

        GetDIBOnClipboard = Nothing

        If OpenClipboard(hWnd) Then
            Try
                If IsClipboardFormatAvailable(CF_ENHMETAFILE) <> 0 Then
                    Dim hData As IntPtr = GetClipboardData(CF_DIB)

                End If
            Finally
                '後処理
                CloseClipboard()
            End Try
        End If

    End Function

    ' METAFILEPICT形式のデータを取得する
    Public Function GetMETAFILEPICTOnClipboard(hWnd As IntPtr) As System.Drawing.Imaging.Metafile

        GetMETAFILEPICTOnClipboard = Nothing

        If OpenClipboard(hWnd) Then
            Try
                If IsClipboardFormatAvailable(CF_METAFILEPICT) <> 0 Then
                    Dim hData As IntPtr = GetClipboardData(CF_METAFILEPICT)

                End If
            Finally
                '後処理
                CloseClipboard()
            End Try
        End If

    End Function

#End Region

    ''' <summary>
    ''' Application-wide instances are created when the module is first used; the two file-name
    ''' strings start as Nothing.
    ''' </summary>
    Public ClsPub_Main As New Cls_Main
    Public StrPub_PgInfoFileName As String = Nothing
    Public ClsPub_LockControl As New Cls_Main.CYRIBEXLockControl
    Public StrPub_LockInfoFileName As String = Nothing
    Public ClsPub_CYRIBEXDateCheck As New CYRIBEXDate.CYRIBEXDateCheck
    Public BlnPub_RestStarting As Boolean = False

    Private SngCls_ExcelVersion As Single = 0
    Private StrCls_ExcelExtension As String = ""
    Private IntCls_ExcelNameListCount As Integer = 0
    Private StrCls_ExcelNameList() As String = Nothing
    Private StrCls_ExcelNameAddressList() As String = Nothing
    Private BlnCls_ExcelFound As Boolean = False
    Private IntCls_ExcelCount As Integer = 0
    Private StrCls_ExcelFileName() As String = Nothing
    Private StrCls_ExcelSheetName() As String = Nothing
    Private IntCls_ExcelNameStartNo() As Integer = Nothing
    Private IntCls_ExcelNameEndNo() As Integer = Nothing
    Private StrCls_ExcelArea() As String = Nothing
    Private StrCls_ExcelArea2() As String = Nothing
    ''' <summary>調査処理の種別</summary>
    Public Enum CYRIBEX_Run_Kind As Integer
        ''' <summary>フォルダーの内容一致検査</summary>
        Run_EqualFolder = 0
        ''' <summary>ファイルのチェック</summary>
        Run_FileCheck = 1
        ''' <summary>ファイルの一致検査</summary>
        Run_EqualFile = 2
        ''' <summary>Excelリソース調査</summary>
        Run_ResourcesCheck = 3
        ''' <summary>フォルダファイル一覧作成</summary>
        Run_FolderFileList = 4
        ''' <summary>値の最大値</summary>
        MaxIndex = Run_FolderFileList
    End Enum
    ''' <summary>リストの表示種別</summary>
    Public Enum CYRIBEX_LIST_DISP_STYLE As Integer
        ''' <summary>全て表示</summary>
        DISP_ALL = 0
        ''' <summary>一致データのみ表示</summary>
        DISP_CHECK_VALUE = 1
    End Enum
End Module
