' Runs the picture investigation on a BackgroundWorker thread and wires the menu bar to the form's
' own controls. Run_Sub extracts the pictures from Excel workbooks into result subfolders, using
' either two single files or two folders. Between steps it reports a step code through
' setBackgroundWorkerReportProgress and polls IsCheckExit, then passes the filled Osid_info to
' checkOSIDFile, and resultMessage turns the returned integer into a message box. State is shared
' through the global client settings in Mdl_Common, the Cs_osid_info paths, and the Osid_info
' object passed ByRef between the methods. The menu handlers copy checkbox states into the menu
' items and forward clicks to the matching form buttons.
Imports System.ComponentModel
Imports System.IO
Imports CsOSIDLibrary
Imports CsOSIDLibrary.Zenvavex_Class
Imports CsOSIDLibrary.Zenvavex_Excel_OpenXml
Imports LANMETRO.ClsSystemMain

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

#Region "Private Sub メニュー"

    'デバック用:初期設定検証用開始'
    Private Sub CreateCheckContentsFile()
        ' Writes the current analysis settings as text lines to sResultSettingFilePath, in the CSV
        ' encoding from the client settings. Every exception is swallowed, so a failure can leave
        ' the file partly written or missing without any message.
        Dim ClsPgInfo As CYRIBEXPgSystemCliantInfo = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        Dim File As New CYRIBEXFile

        Dim sw As FileStream = Nothing
        Dim file_write As StreamWriter = Nothing

        Try
            Dim sOutPut As String

            'エンコーディングを設定'
            Try
                'パイプライン追加'
                System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                ' RegisterProvider makes the code-page encodings available to GetEncoding on .NET
                ' Core and later. If the lookup still fails, the empty Catch keeps the previous
                ' Enc_CsvEncodeing, which the StreamWriter below then uses.
                ClsPgInfo.Enc_CsvEncodeing = System.Text.Encoding.GetEncoding(ClsPgInfo.Int_CsvEncodeing)
            Catch ex As Exception

            End Try
            ' CreateNew is used when the file is absent and Create, which truncates, when it
            ' exists, so each call starts the file from empty.
            If CBool(File.IsFile(Cs_osid_info.sResultSettingFilePath) = False) Then
                sw = New FileStream(Cs_osid_info.sResultSettingFilePath, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.ReadWrite, &H1000, FileOptions.Asynchronous)
            Else
                sw = New FileStream(Cs_osid_info.sResultSettingFilePath, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite, &H1000, FileOptions.Asynchronous)
            End If

            file_write = New StreamWriter(sw, ClsPgInfo.Enc_CsvEncodeing)

            sOutPut = "○解析設定"
            file_write.WriteLine(sOutPut)
            sOutPut = "　・最大解析解像度"
            file_write.WriteLine(sOutPut)
            sOutPut = "　　"
            ' Each index n from 0 to 9 gives the square of 8(n+1). For example, 3 gives 32 × 32 =
            ' 1024. Any other value writes only the indent.
            Select Case ClsPgInfo.Int_ResizeGridCount
                Case 0
                    sOutPut = sOutPut & "64"
                Case 1
                    sOutPut = sOutPut & "256"
                Case 2
                    sOutPut = sOutPut & "576"
                Case 3
                    sOutPut = sOutPut & "1024"
                Case 4
                    sOutPut = sOutPut & "1600"
                Case 5
                    sOutPut = sOutPut & "2304"
                Case 6
                    sOutPut = sOutPut & "3136"
                Case 7
                    sOutPut = sOutPut & "4096"
                Case 8
                    sOutPut = sOutPut & "5184"
                Case 9
                    sOutPut = sOutPut & "6400"

            End Select

            file_write.WriteLine(sOutPut)

            sOutPut = "　・解析"
            file_write.WriteLine(sOutPut)
            sOutPut = "　　"
            ' Values outside 0–2 leave the line as just the indent, matching the resolution block
            ' above.
            Select Case ClsPgInfo.Int_AnalysisNo
                Case 0
                    sOutPut = sOutPut & "水平垂直解析"
                Case 1
                    sOutPut = sOutPut & "水平解析"
                Case 2
                    sOutPut = sOutPut & "垂直解析"

            End Select
            file_write.WriteLine(sOutPut)
        Catch ex As Exception

        Finally
            ' Closing the StreamWriter also closes the FileStream it wraps. The later sw.Dispose
            ' covers the case where the writer was never created because the stream constructor or
            ' the encoding failed.
            If file_write IsNot Nothing Then
                file_write.Close()
                file_write.Dispose()
                file_write = Nothing
            End If

            If sw IsNot Nothing Then
                sw.Dispose()
                sw = Nothing
            End If

            If File IsNot Nothing Then
                File.Dispose()
                File = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Maps a processing index from 0 to 7 to its display name. Any other value returns the empty
    ''' string.
    ''' </summary>
    Private Function getRunContentsName(ByVal Int_Value As Integer) As String
        Dim Str_Result As String = ""

        Try
            Select Case Int_Value
                Case 0
                    Str_Result = "実行なし"
                Case 1
                    Str_Result = "グレースケール"
                Case 2
                    Str_Result = "ヒストグラムの平坦化"
                Case 3
                    Str_Result = "ヒストグラムの平坦化2"
                Case 4
                    Str_Result = "ビット反転"
                Case 5
                    Str_Result = "HSVに変換"
                Case 6
                    Str_Result = "エッジ処理"
                Case 7
                    Str_Result = "ガンマ補正"
            End Select

        Catch ex As Exception

        End Try

        Return Str_Result

    End Function

#End Region

#Region "Private Sub"

    ''' <summary>
    ''' 戻り値のメッセージをMsgBoxで表示
    ''' </summary>
    ''' <param name="iResult"></param>
    ''' <remarks></remarks>
    Private Sub resultMessage(ByVal iResult As Integer)
        ' Unknown codes leave sMsg empty, and an empty box is still shown. Codes 200xx are the
        ' trial-mode limits, 80001 is a caught exception, and 90001 is a stop.
        Try
            Dim sMsg As String = ""

            Select Case iResult
                Case 0  '終了'
                    sMsg = "調査終了しました。"
                Case 10000
                    sMsg = "調査するフォルダーが見つかりません。"
                Case 10001
                    sMsg = "調査するフォルダー①が見つかりません。"
                Case 10002
                    sMsg = "調査するフォルダー②が見つかりません。"
                Case 10003
                    sMsg = "ファイル①が見つかりません。"
                Case 10004
                    sMsg = "ファイル②が見つかりません。"
                Case 10005
                    sMsg = "調査結果フォルダーを作成していません。"
                Case 10006
                    sMsg = "調査結果フォルダーの作成に、失敗しました。(1)"
                Case 10007
                    sMsg = "調査結果フォルダーの作成に、失敗しました。(2)"
                Case 10008
                    sMsg = "調査結果フォルダーの作成に、失敗しました。(3)"
                Case 10009
                    sMsg = "調査するファイルが見つかりません。"
                Case 10010
                    sMsg = "フォルダー①に調査するファイルが見つかりません。"
                Case 10011
                    sMsg = "フォルダー②に調査するファイルが見つかりません。"
                Case 10012
                    sMsg = "ファイル①をExcelで開いているときは閉じてください。" & vbNewLine & "もしくは画像が見つかりません。"
                Case 10013
                    sMsg = "ファイル②をExcelで開いているときは閉じてください。" & vbNewLine & "もしくは画像が見つかりません。"
                Case 10014
                    sMsg = "画像ファイルの比較でエラーが発生または中止しました。"
                Case 10015
                    sMsg = "CSVファイルの作成に失敗しました。"
                Case 20001
                    sMsg = "試用状態では1ファイル内の画像だけを調査することができます。" & vbNewLine _
                    & "ファイル①とファイル②に同じファイルを指定してください。" & vbNewLine _
                    & "ライセンスをご購入いただくと2つのファイルを比較して調査できるようになります。"
                Case 20002
                    sMsg = "試用状態ではフォルダー調査はできません。" & vbNewLine _
                    & "ライセンスをご購入いただくとフォルダー調査ができるようになります。"
                Case 80001
                    sMsg = "調査中にエラーが発生しました。"

                Case 90001       '中止'
                    sMsg = "中止しました。"

            End Select
            CYRIBEXMsgBox(sMsg, MessageBoxButtons.OK, CstClsStr_SystemName, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Me)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' 調査実行
    ''' </summary>
    ''' <remarks></remarks>
    Private Function Run_Sub(ByVal sender As Object, ByRef e As DoWorkEventArgs, ByRef Osid_info As OSID_Info) As Integer
        ' Returns 0 on completion, a 100xx code when a file or folder check fails, 80001 on an
        ' error, and otherwise the value from checkOSIDFile.
        Dim iResult As Integer = 0
        ' Both the ByRef Osid_info and the returned code are outputs. When a cancel is detected,
        ' iResult stays 0 and the stop is signalled only through e.Cancel and
        ' zenvavex_Background.bStop.
        Try
            Dim File As New CYRIBEXFile
            Dim hBackgroundWorker As Object = Nothing

            Dim w As BackgroundWorker = CType(sender, BackgroundWorker)

            '【例外調査】'
            Dim cls_Zenvavex_Excel_OpenXml As CsOSIDLibrary.Zenvavex_Excel_OpenXml = Nothing
            cls_Zenvavex_Excel_OpenXml = New Zenvavex_Excel_OpenXml


            '変数の受渡'
            Osid_info.doWorkEventArgs = e
            Osid_info.zenvavex_Background.backgroundWorker = w

            ' The lists are created on first use and then cleared, so every run starts empty.
            ' getExcelFile_Picture passes these same list objects to the library, so entries from
            ' all workbooks in one run pile up here.
            If Osid_info.zenvavex_PictureFilesInfoList Is Nothing Then
                Osid_info.zenvavex_PictureFilesInfoList = New List(Of Zenvavex_PictureFileInfo)
            End If

            If Osid_info.zenvavex_SkipPictureFilesInfoList Is Nothing Then
                Osid_info.zenvavex_SkipPictureFilesInfoList = New List(Of Zenvavex_PictureFileInfo)
            End If
            Osid_info.zenvavex_PictureFilesInfoList.Clear()
            Osid_info.zenvavex_SkipPictureFilesInfoList.Clear()

            Try

                Dim CliantInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

                '▼実行前にチェック【必須】▼
                Dim bExitFlag As Boolean = False

                ' Checked before any work. If it is true, Exit Try jumps straight to Finally, so
                ' no folders are made and checkOSIDFile is not called.
                bExitFlag = IsCheckExit(w, e, Osid_info)
                If bExitFlag Then
                    Exit Try
                End If
                '▲実行前にチェック【必須】▲

                '調査結果一覧開始。
                setBackgroundWorkerReportProgress(0, Osid_info)

                ' Int_GetFileStyle follows the selected tab index (see
                ' Tab_Main_SelectedIndexChanged): 0 compares two files and 1 compares two folders.
                ' Any other value skips extraction and goes straight to cleanup and checkOSIDFile.
                Select Case CliantInfo.Int_GetFileStyle
                    Case 0  'ファイル調査'
                        ' iFileCount2 counts the pictures extracted over both files, and step 4 is
                        ' reported after each file so a listener can show the running total.
                        Osid_info.iFileCount2 = 0
                        Osid_info.sPicFolder1 = "FILE1"
                        Osid_info.sPicFolder2 = "FILE2"
                        setBackgroundWorkerReportProgress(3, Osid_info)

                        ' iStatus is set to a code before each phase, so Osid_info records which
                        ' phase was running when progress was reported or an error stopped the
                        ' run.
                        Osid_info.iStatus = 10013
                        ' Pictures from file ① go to a fixed FILE1 subfolder under the result
                        ' folder, and those from file ② go to FILE2 below.
                        Dim sPicFolder As String = File.AddFolder(CliantInfo.Str_RunResultFolder, Osid_info.sPicFolder1)
                        File.CreateFolder(sPicFolder)
                        Dim List_File1 As New List(Of String)
                        ' The folder root is Nothing because single-file mode has no source tree
                        ' to mirror. List_File1 is filled through the reference handed to the
                        ' library.
                        getExcelFile_Picture(Nothing, CliantInfo.Str_File1, sPicFolder, List_File1, Osid_info)
                        If IsCheckExit(w, e, Osid_info) Then
                            Exit Try
                        End If
                        ' An empty list covers both a workbook with no pictures and a failed read
                        ' or .xls conversion, because getExcelFile_Picture swallows its errors.
                        ' The message for 10012 therefore names both causes.
                        If List_File1.Count = 0 Then
                            iResult = 10012
                            Exit Try
                        End If
                        Osid_info.iFileCount2 += List_File1.Count
                        setBackgroundWorkerReportProgress(4, Osid_info)

                        Osid_info.iStatus = 10014
                        sPicFolder = File.AddFolder(CliantInfo.Str_RunResultFolder, Osid_info.sPicFolder2)
                        File.CreateFolder(sPicFolder)
                        Dim List_File2 As New List(Of String)
                        getExcelFile_Picture(Nothing, CliantInfo.Str_File2, sPicFolder, List_File2, Osid_info)
                        If IsCheckExit(w, e, Osid_info) Then
                            Exit Try
                        End If
                        If List_File2.Count = 0 Then
                            iResult = 10013
                            Exit Try
                        End If
                        Osid_info.iFileCount2 += List_File2.Count
                        setBackgroundWorkerReportProgress(4, Osid_info)

                    Case 1  'フォルダー調査'
                        ' iFileCount counts the workbooks found in both folders and iFileCount2
                        ' counts the pictures extracted from them. Both are reset here and not
                        ' inside the loop, so they total across the two passes.
                        Osid_info.iFileCount = 0
                        Osid_info.iFileCount2 = 0
                        Osid_info.sPicFolder1 = "FOLDER1"
                        Osid_info.sPicFolder2 = "FOLDER2"

                        ' Pass 0 handles folder ① into FOLDER1 and pass 1 handles folder ② into
                        ' FOLDER2. Pass 1 is reached only if pass 0 found workbooks, because an
                        ' empty folder exits the Try.
                        For iFolderCount As Integer = 0 To 1
                            Dim AryFilePath() As String
                            Dim AryExt() As String = {".xls", ".xlsx", ".xlsm"}
                            Dim iSearchOption As Integer
                            Dim sGetFolderPath As String = ""
                            Dim sPicFolderPath As String = ""

                            ' The one subfolder option applies to both folders. It is cast to
                            ' SearchOption, where 0 is TopDirectoryOnly and 1 is AllDirectories.
                            If CliantInfo.Bln_Folder2_SubFolder Then
                                iSearchOption = 1
                            Else
                                iSearchOption = 0
                            End If

                            If iFolderCount = 0 Then
                                Osid_info.iStatus = 10009
                                sGetFolderPath = CliantInfo.Str_Folder2_1
                                sPicFolderPath = File.AddFolder(CliantInfo.Str_RunResultFolder, Osid_info.sPicFolder1)
                            Else
                                Osid_info.iStatus = 10011
                                sGetFolderPath = CliantInfo.Str_Folder2_2
                                sPicFolderPath = File.AddFolder(CliantInfo.Str_RunResultFolder, Osid_info.sPicFolder2)
                            End If
                            File.CreateFolder(sPicFolderPath)

                            ' All files are listed and then filtered by extension below. A missing
                            ' or inaccessible folder throws here, which the inner Catch turns into
                            ' 80001.
                            AryFilePath = Directory.GetFiles(sGetFolderPath, "*.*", CType(iSearchOption, SearchOption))
                            setBackgroundWorkerReportProgress(1, Osid_info)

                            Dim AryFolderInfo As New ArrayList
                            For iFile As Integer = 0 To AryFilePath.Length - 1
                                If IsCheckExit(w, e, Osid_info) Then
                                    Exit Try
                                End If
                                For iExt As Integer = 0 To AryExt.Length - 1
                                    If IsCheckExit(w, e, Osid_info) Then
                                        Exit Try
                                    End If
                                    ' The lower-cased name is tested against each extension, and
                                    ' the first match ends the inner loop so a file is added only
                                    ' once. For example, "Book.XLSX" matches ".xlsx", while ".xls"
                                    ' does not match it because the name ends in "x".
                                    If AryFilePath(iFile).ToLower().EndsWith(AryExt(iExt)) Then
                                        Dim FolderInfo As New DataFolderInfo
                                        FolderInfo.Str_SourcePath = AryFilePath(iFile)
                                        ' The path relative to the searched folder is passed
                                        ' through CutExName and placed under the picture folder.
                                        ' For a root C:\A and a file C:\A\sub\b.xlsx, the
                                        ' Substring is "\sub\b.xlsx". This keeps the mirrored
                                        ' subfolders of different workbooks apart.
                                        FolderInfo.Str_PictureFolder = File.CutExName(FolderInfo.Str_SourcePath.Substring(sGetFolderPath.Length))
                                        FolderInfo.Str_PictureFolder = File.AddFolder(sPicFolderPath, FolderInfo.Str_PictureFolder)
                                        AryFolderInfo.Add(FolderInfo)
                                        Osid_info.iFileCount += 1
                                        setBackgroundWorkerReportProgress(2, Osid_info)
                                        Exit For
                                    End If
                                Next
                            Next

                            ' No workbook in folder ① gives 10010, and none in folder ② gives
                            ' 10011.
                            If AryFolderInfo.Count = 0 Then
                                If iFolderCount = 0 Then
                                    iResult = 10010
                                    Exit Try
                                End If
                                iResult = 10011
                                Exit Try
                            End If

                            Osid_info.iStatus = 10008
                            setBackgroundWorkerReportProgress(3, Osid_info)
                            For iList As Integer = 0 To AryFolderInfo.Count - 1
                                If IsCheckExit(w, e, Osid_info) Then
                                    Exit Try
                                End If
                                Dim FolderInfo As DataFolderInfo = CType(AryFolderInfo(iList), DataFolderInfo)
                                File.CreateFolder(FolderInfo.Str_PictureFolder)
                                Dim List_File As New List(Of String)
                                ' The source root is passed here, unlike file mode, so the library
                                ' gets the folder the relative paths were taken from.
                                getExcelFile_Picture(sGetFolderPath, FolderInfo.Str_SourcePath, FolderInfo.Str_PictureFolder, List_File, Osid_info)
                                Osid_info.iFileCount2 += List_File.Count
                                setBackgroundWorkerReportProgress(4, Osid_info)
                            Next
                        Next

                End Select

                ' Called once the extraction is done and again in Finally, so it also runs when an
                ' early Exit Try skips this line.
                Mdl_Excel.ExcelEnd(True, False)

                ' The library records pictures to skip during extraction, and their extracted
                ' files are deleted before the comparison so checkOSIDFile works only on the kept
                ' ones.
                For Each SkipInfo As Zenvavex_PictureFileInfo In Osid_info.zenvavex_SkipPictureFilesInfoList
                    File.DeleteFile(SkipInfo.sFilePath)
                Next

                Call Mdl_FileFolder.DeleteFolder(Cs_osid_info.sTmpPictureFolderPath)

                Osid_info.iStatus = 10015
                '調査結果一覧終了。
                setBackgroundWorkerReportProgress(5, Osid_info)

                ' The comparison's own return code becomes the result of the whole run, for
                ' resultMessage to map.
                iResult = New CsOSIDLibrary.OSIDmain().checkOSIDFile(Osid_info)

            Catch ex As Exception
                iResult = 80001
            Finally
                If cls_Zenvavex_Excel_OpenXml IsNot Nothing Then
                    cls_Zenvavex_Excel_OpenXml = Nothing
                End If

                If hBackgroundWorker IsNot Nothing Then
                    hBackgroundWorker.Dispose()
                    hBackgroundWorker = Nothing
                End If

                If File IsNot Nothing Then
                    File.Dispose()
                    File = Nothing
                End If

                ' Runs on every exit path, including cancel, empty input and exceptions.
                Mdl_Excel.ExcelEnd(True, False)
            End Try

        Catch ex As Exception
            ' The inner Catch sets 80001 for errors from the run itself, and this one sets it for
            ' code outside the inner Try, such as the sender cast or the Finally block.
            iResult = 80001
        End Try
        Return iResult
    End Function


#End Region

    ''' <summary>
    ''' 調査実行結果をCSVファイルへ出力
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub saveCreateInfo(ByRef Osid_info As OSID_Info)
        ' Copies the run's analysis settings and the data version into a ZenvavexResultViewInfo
        ' and saves it to sCreateSettingFilePath. Errors are swallowed, so a failed save is
        ' silent.
        Try
            Dim Writer As New Cls_Main.ZenvavexResultViewInfo
            ' The data count is the product of the two counts. For example, 3 and 4 give 12
            ' records.
            Writer.Int_DataCount = Osid_info.iFile1Count * Osid_info.iFileCount
            Writer.Str_ViewInfo = ""

            Dim OutData As New System.Text.StringBuilder

            Writer.Int_DataVersion_Major = IntPub64_DataVersion_Major
            Writer.Int_DataVersion_Minor = IntPub64_DataVersion_Minor
            Writer.Int_DataVersion_Build = IntPub64_DataVersion_Build

            Writer.Int_ColorGrayScaleStyle = Osid_info.iColorGrayScaleStyle
            Writer.Int_ResizeStyle = Osid_info.iResizeStyle
            Writer.Int_ResizeGridCount = Osid_info.iResizeGridCount
            Writer.Int_HistgramStyle = Osid_info.iHistgramStyle
            Writer.Int_HistgramLevel = Osid_info.iHistgramLevel
            Writer.Int_AnalysisNo = Osid_info.iAnalysisNo
            Writer.Bln_NoCheckExcelEqualFile = Osid_info.bNoCheckExcelEqualFile

            '        ▼書き込み編集ファイルパス▼
            Writer.WriteViewInfo(Osid_info.sCreateSettingFilePath, Writer)    '   20210813_保存機能追加 
            '        ▲書き込み編集ファイルパス▲
        Catch ex As Exception

        End Try
    End Sub

#Region "調査実行共通Function"

    ''' <summary>
    ''' 状況確認送信ウィンドウへ受渡(起動元でイベントを受け取る事)
    ''' </summary>
    ''' <param name="percentProgress"></param>
    ''' <param name="Osid_info"></param>
    ''' <remarks></remarks>
    Private Sub setBackgroundWorkerReportProgress(ByVal percentProgress As Integer, ByRef Osid_info As OSID_Info)
        ' percentProgress carries a step code, not a percentage. Run_Sub sends 0 at the start, 1
        ' after a folder listing, 2 per workbook found, 3 when extraction begins, 4 after each
        ' extracted file and 5 at the end. Osid_info is the UserState the ProgressChanged handler
        ' reads. Reports are skipped until Run_Sub has stored the worker.
        If Osid_info.zenvavex_Background.backgroundWorker IsNot Nothing Then
            Osid_info.zenvavex_Background.backgroundWorker.ReportProgress(percentProgress, Osid_info)
        End If
    End Sub

    ''' <summary>
    ''' キャンセルチェック
    ''' </summary>
    ''' <param name="bgWorker"></param>
    ''' <param name="e"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsCheckExit(ByRef bgWorker As BackgroundWorker, ByRef e As DoWorkEventArgs, ByRef Osid_info As OSID_Info) As Boolean
        ' The stop sticks: once it fires it sets bStop, so every later call in the same run also
        ' returns True. A stop can come from CancelAsync or from code that sets bStop directly.
        Dim bCheckExit As Boolean = False

        ' With no worker or no event args, the result is always False, even if bStop is set.
        If bgWorker IsNot Nothing AndAlso e IsNot Nothing Then

            If bgWorker.CancellationPending = True OrElse Osid_info.zenvavex_Background.bStop = True Then
                e.Cancel = True
                Osid_info.zenvavex_Background.bStop = True
                bCheckExit = True
            End If
        End If
        Return bCheckExit
    End Function

#End Region

#Region "その他"

    Private Function getExcelFile_Picture(ByVal sFolderPath As String _
                                          , ByVal sFilePath As String _
                                          , ByVal sSetFolder As String _
                                          , ByRef List_File As List(Of String) _
                                          , ByRef Osid_info As OSID_Info _
                                          ) As Boolean
        ' Puts the pictures of one workbook into sSetFolder and adds their paths to List_File and
        ' the shared lists in Osid_info. Errors are swallowed, so the caller learns of a failure
        ' only from an empty List_File.
        Dim bTorF As Boolean = False
        Dim File As CYRIBEXFile = Nothing
        Dim CliantInfo As CYRIBEXPgSystemCliantInfo = Nothing

        '【例外調査】'
        Dim cls_Zenvavex_Excel_OpenXml As CsOSIDLibrary.Zenvavex_Excel_OpenXml = Nothing

        Try

            File = New CYRIBEXFile
            CliantInfo = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            Dim sFilePath_Tmp As String = sFilePath

            Dim bStatus As Boolean = True
            'xlsのエクセルファイルパスの場合は、xlsxフォルダーへ変換
            If String.Compare(File.GetExtension(sFilePath).ToUpper(), ".XLS") = 0 Then
                ' The conversion folder is emptied and recreated for each .xls file, so at most
                ' one converted copy exists at a time, and a file kept open there makes the next
                ' conversion fail.
                Call Mdl_FileFolder.RemoveFolder(CliantInfo.Str_XlsxFolder)
                Call File.CreateFolder(CliantInfo.Str_XlsxFolder)


                ' The copy is named from GetFileNameOnly with ".xlsx" appended and placed in
                ' Str_XlsxFolder. For example, a.xls becomes <Str_XlsxFolder>\a.xlsx.
                sFilePath_Tmp = CliantInfo.Str_XlsxFolder & System.IO.Path.DirectorySeparatorChar & File.GetFileNameOnly(sFilePath_Tmp) & ".xlsx"

                ' If the conversion fails, bStatus is False and no extraction happens, which
                ' leaves List_File empty.
                bStatus = Mdl_Main.ExcelXlsToXlsx(sFilePath, sFilePath_Tmp)

            End If

            If bStatus Then
                '【例外調査】'
                cls_Zenvavex_Excel_OpenXml = New Zenvavex_Excel_OpenXml
                Dim cls_Zenvavex_Excel_Info As New Zenvavex_Excel_Info

                ' The original path and the readable (possibly converted) copy are both passed, as
                ' sExcelFilePath and sExcelFilePath_Tmp.
                cls_Zenvavex_Excel_Info.sExcelFilePath = sFilePath
                cls_Zenvavex_Excel_Info.sExcelFilePath_Tmp = sFilePath_Tmp
                cls_Zenvavex_Excel_Info.sFolderPath = sFolderPath
                cls_Zenvavex_Excel_Info.sSetFolderPath = sSetFolder
                ' The list objects are passed by reference, so what the library adds to them is
                ' what Run_Sub later counts and deletes.
                cls_Zenvavex_Excel_Info.List_File = List_File
                cls_Zenvavex_Excel_Info.zenvavex_Background = Osid_info.zenvavex_Background
                cls_Zenvavex_Excel_Info.zenvavex_PictureFilesInfoList = Osid_info.zenvavex_PictureFilesInfoList
                cls_Zenvavex_Excel_Info.zenvavex_SkipPictureFilesInfoList = Osid_info.zenvavex_SkipPictureFilesInfoList
                ' Size filtering is on only when iGetPictureStyle is 1. The width and height flags
                ' and thresholds are passed through unchanged.
                cls_Zenvavex_Excel_Info.bGetPictureSize = If(Osid_info.iGetPictureStyle = 1, True, False)
                cls_Zenvavex_Excel_Info.bGetPictureSize_Width = Osid_info.bGetPictureStyle_Width
                cls_Zenvavex_Excel_Info.bGetPictureSize_Height = Osid_info.bGetPictureStyle_Height
                cls_Zenvavex_Excel_Info.iGetPictureSize_Greater_Size_Width = Osid_info.iGetPictureStyle_Width
                cls_Zenvavex_Excel_Info.iGetPictureSize_Greater_Size_Height = Osid_info.iGetPictureStyle_Height
                cls_Zenvavex_Excel_OpenXml.getExcelPicture(cls_Zenvavex_Excel_Info)

            End If

        Catch ex As Exception

        Finally

            If cls_Zenvavex_Excel_OpenXml IsNot Nothing Then
                cls_Zenvavex_Excel_OpenXml = Nothing
            End If

            If File IsNot Nothing Then
                File.Dispose()
                File = Nothing
            End If
        End Try

        Return bTorF
    End Function

#End Region

#Region "イベント"

    Private Sub Btn_RunOption_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_RunOption.Click
        Try
            Using dlg As New Dialog_RunOption
                dlg.ShowDialog()
            End Using
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Tab_Main_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Tab_Main.SelectedIndexChanged
        ' The tab index is the investigation mode, so the tab order must stay 0 = files and 1 =
        ' folders to match Run_Sub and the menus below.
        Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Int_GetFileStyle = CType(sender, TabControl).SelectedIndex
    End Sub

    Private Sub FileToolStripMenuItem_DropDownOpened(ByVal sender As Object, ByVal e As EventArgs) Handles FileToolStripMenuItem.DropDownOpened
        Dim CliantInfo As CYRIBEXPgSystemCliantInfo = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        ' The array has three elements, indexes 0 to 2. Only the current mode's research menu is
        ' enabled, and an Int_GetFileStyle above 2 would throw here.
        Dim bEnabled(2) As Boolean

        For i As Integer = 0 To bEnabled.Length - 1
            bEnabled(i) = False
        Next
        bEnabled(CliantInfo.Int_GetFileStyle) = True

        ' While a run is in progress everything is disabled and the Run item becomes a stop item
        ' with the second image. It still forwards to Btn_Run.
        If Mdl_Main.IsMainDisposition() Then
            bEnabled(CliantInfo.Int_GetFileStyle) = False
            TSMI_Investigation.Enabled = False
            TSMI_Result.Enabled = False
            TSMI_Result_ShowForm.Enabled = False
            TSMI_Run.Text = "中止(&R)"
            TSMI_Run.Image = ImageList1.Images(1)
        Else
            TSMI_Investigation.Enabled = True
            TSMI_Result.Enabled = True
            TSMI_Result_ShowForm.Enabled = True
            TSMI_Run.Text = "調査実行(&R)"
            TSMI_Run.Image = ImageList1.Images(0)
        End If

        TSMI_Research_File.Enabled = bEnabled(0)
        TSMI_Research_TwoFolder.Enabled = bEnabled(1)
    End Sub

    Private Sub TSMI_Investigation_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Investigation.DropDownOpening
        Dim CliantInfo As CYRIBEXPgSystemCliantInfo = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        Dim ChkState(2) As CheckState

        For i As Integer = 0 To ChkState.Length - 1
            ChkState(i) = Nothing
            ChkState(i) = CheckState.Unchecked
        Next
        ' The current mode is marked Indeterminate rather than Checked, and the other items are
        ' Unchecked.
        ChkState(CliantInfo.Int_GetFileStyle) = CheckState.Indeterminate

        TSMI_Investigation_File.CheckState = ChkState(0)
        TSMI_Investigation_TwoFolder.CheckState = ChkState(1)

        ' This re-syncs the tab with the stored mode each time the menu opens.
        Tab_Main.SelectedIndex = CliantInfo.Int_GetFileStyle
    End Sub

    Private Sub TSMI_File_Folder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Investigation_File.Click, TSMI_Investigation_TwoFolder.Click
        If sender.Equals(TSMI_Investigation_File) Then
            ' Changing the tab raises SelectedIndexChanged, which stores the new mode, so the menu
            ' never writes Int_GetFileStyle itself.
            Tab_Main.SelectedIndex = 0
        ElseIf sender.Equals(TSMI_Investigation_TwoFolder) Then
            Tab_Main.SelectedIndex = 1
        End If
    End Sub

    Private Sub TSMI_Research_TwoFolder_DropDownOpened(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Research_TwoFolder.DropDownOpened
        ' The form checkboxes hold the state, and the menu only copies them on opening and toggles
        ' them on click.
        TSMI_Research_TwoFolder_SubFolder.Checked = Chk_SubFolder2.Checked
        NotCheckExcelEqualFile_ToolStripMenuItem.Checked = Chk_NotCheckExcelEqualFile.Checked
    End Sub

    Private Sub TSMI_Research_TwoFolder_SubFolder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Research_TwoFolder_SubFolder.Click
        Chk_SubFolder2.Checked = Not Chk_SubFolder2.Checked
    End Sub

    Private Sub NotCheckExcelEqualFile_ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NotCheckExcelEqualFile_ToolStripMenuItem.Click
        Chk_NotCheckExcelEqualFile.Checked = Not Chk_NotCheckExcelEqualFile.Checked
    End Sub

    Private Sub TSMI_Result_DropDownOpened(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Result.DropDownOpened
        TSMI_Result_Folder_CreateYMD.Checked = Chk_Resutl_TimeFolder.Checked
    End Sub

    Private Sub TSMI_Result_Folder_CreateYMD_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Result_Folder_CreateYMD.Click
        Chk_Resutl_TimeFolder.Checked = Not Chk_Resutl_TimeFolder.Checked
    End Sub

    Private Sub TSMI_Research_DropDownOpened(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Research_File_File1.DropDownOpened, TSMI_Research_File_File2.DropDownOpened, TSMI_Research_TwoFolder_Folder1.DropDownOpened, TSMI_Research_TwoFolder_Folder2.DropDownOpened, TSMI_Result_Folder.DropDownOpened
        If sender.Equals(TSMI_Research_File_File1) Then
            ' Cls_TextInfo maps 0 and 1 to folders ① and ②, 2 and 3 to files ① and ②, and 4 to the
            ' result folder. Each Open item mirrors its title button's Enabled state.
            TSMI_Research_File_File1_Open.Enabled = Cls_TextInfo(2).Btn_Title.Enabled
        ElseIf sender.Equals(TSMI_Research_File_File2) Then
            TSMI_Research_File_File2_Open.Enabled = Cls_TextInfo(3).Btn_Title.Enabled
        ElseIf sender.Equals(TSMI_Research_TwoFolder_Folder1) Then
            TSMI_Research_TwoFolder_Folder1_Open.Enabled = Cls_TextInfo(0).Btn_Title.Enabled
        ElseIf sender.Equals(TSMI_Research_TwoFolder_Folder2) Then
            TSMI_Research_TwoFolder_Folder2_Open.Enabled = Cls_TextInfo(1).Btn_Title.Enabled
        ElseIf sender.Equals(TSMI_Result_Folder) Then
            TSMI_Result_Folder_Open.Enabled = Cls_TextInfo(4).Btn_Title.Enabled
        End If
    End Sub

    Private Sub TSMI_Research_Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Research_File_File1_Open.Click, TSMI_Research_File_File2_Open.Click, TSMI_Research_TwoFolder_Folder1_Open.Click, TSMI_Research_TwoFolder_Folder2_Open.Click, TSMI_Result_Folder_Open.Click
        Dim Btn As Button = Nothing

        ' The same index mapping as the DropDownOpened handler picks the title button to click, so
        ' the menu runs the same code as the form.
        If sender.Equals(TSMI_Research_File_File1_Open) Then
            Btn = Cls_TextInfo(2).Btn_Title
        ElseIf sender.Equals(TSMI_Research_File_File2_Open) Then
            Btn = Cls_TextInfo(3).Btn_Title
        ElseIf sender.Equals(TSMI_Research_TwoFolder_Folder1_Open) Then
            Btn = Cls_TextInfo(0).Btn_Title
        ElseIf sender.Equals(TSMI_Research_TwoFolder_Folder2_Open) Then
            Btn = Cls_TextInfo(1).Btn_Title
        ElseIf sender.Equals(TSMI_Result_Folder_Open) Then
            Btn = Cls_TextInfo(4).Btn_Title
        End If

        If Btn IsNot Nothing Then
            Btn.PerformClick()
        End If
    End Sub

    Private Sub TSMI_Research_Reference_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Research_File_File1_Reference.Click, TSMI_Research_File_File2_Reference.Click, TSMI_Research_TwoFolder_Folder1_Reference.Click, TSMI_Research_TwoFolder_Folder2_Reference.Click, TSMI_Result_Folder_Reference.Click
        Dim Btn As Button = Nothing

        ' Reference items forward to each entry's Btn_Reference, using the same index mapping as
        ' the Open items.
        If sender.Equals(TSMI_Research_File_File1_Reference) Then
            Btn = Cls_TextInfo(2).Btn_Reference
        ElseIf sender.Equals(TSMI_Research_File_File2_Reference) Then
            Btn = Cls_TextInfo(3).Btn_Reference
        ElseIf sender.Equals(TSMI_Research_TwoFolder_Folder1_Reference) Then
            Btn = Cls_TextInfo(0).Btn_Reference
        ElseIf sender.Equals(TSMI_Research_TwoFolder_Folder2_Reference) Then
            Btn = Cls_TextInfo(1).Btn_Reference
        ElseIf sender.Equals(TSMI_Result_Folder_Reference) Then
            Btn = Cls_TextInfo(4).Btn_Reference
        End If

        If Btn IsNot Nothing Then
            Btn.PerformClick()
        End If
    End Sub

    Private Sub TSMI_Run_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Run.Click
        ' The menu and the button share one handler, which either starts or stops a run.
        Btn_Run.PerformClick()
    End Sub

    Private Sub TSMI_Result_ShowForm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSMI_Result_ShowForm.Click
        Dim File As CYRIBEXFile = Nothing

        Try
            Dim CliantInfo As CYRIBEXPgSystemCliantInfo = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
            Dim sFilter As String = "CSV ファイル (*.csv)|*.csv"
            File = New CYRIBEXFile

            Using ofd As New OpenFileDialog
                With ofd
                    .Filter = sFilter
                    ' If the last result CSV exists, the dialog opens in its folder with just its
                    ' name filled in. Otherwise the whole stored value is used as the file name.
                    If File.IsFile(CliantInfo.Str_Result_CsvFile) Then
                        .InitialDirectory = File.GetFolderPath(CliantInfo.Str_Result_CsvFile, True)
                        .FileName = File.GetFileName(CliantInfo.Str_Result_CsvFile)
                    Else
                        .FileName = CliantInfo.Str_Result_CsvFile
                    End If

                    If .ShowDialog(Me) = DialogResult.OK Then
                        ' The chosen path is stored in Cs_osid_info before showResult is called.
                        Cs_osid_info.sResultFilePath = .FileName
                        showResult()
                    End If
                End With
            End Using
        Catch ex As Exception

        Finally
            If File IsNot Nothing Then
                File.Dispose()
                File = Nothing
            End If
        End Try
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ToolsToolStripMenuItem_DropDownOpened(ByVal sender As Object, ByVal e As EventArgs) Handles ToolsToolStripMenuItem.DropDownOpened
        Try
            ' Options are blocked while a run is active, the same condition the File menu uses.
            If Mdl_Main.IsMainDisposition() Then
                OptionsToolStripMenuItem.Enabled = False
            Else
                OptionsToolStripMenuItem.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsToolStripMenuItem.Click
        Using dlg As New Dialog_Option
            ' The caller style is set before ShowDialog so the dialog knows it was opened from the
            ' main form.
            dlg.CallSStyle = Dialog_Option.CallSourceStyle.Style_Main
            dlg.ShowDialog()
        End Using
    End Sub

#End Region

End Class
