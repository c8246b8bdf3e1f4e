' Drives one image-comparison survey run from the main form: the Run button checks the chosen
' inputs, prepares the result folder and files, and copies the form's settings into the shared
' Cs_osid_info object. The run then goes through Run_Sub, either inline for the refresh style or
' on BackgroundWorker1. While the worker runs, ProgressChanged turns stage codes into marquee,
' progress-bar and status-bar updates. Every run ends in RunCheckEnd, which resets the UI, reports
' the result code and can open the result viewer. The same button also stops a run: it sets the
' shared bStop flag and requests cancellation.
Option Explicit On
Imports System.ComponentModel
Imports CsOSIDLibrary.CsCommon
Imports CsOSIDLibrary.CsCommon.Instlib

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works as a toggle. While a run is active it asks the user to confirm a stop; otherwise it
    ''' starts a run. Set-up failures are kept in iRes as numeric codes (1000x for input and folder
    ''' errors, 2000x for name and style rules, 80001 for exceptions), and RunCheckEnd turns them
    ''' into messages.
    ''' </summary>
    Private Sub Btn_Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Run.Click
        Dim iRes As Integer = 0
        Try
            ' IsMainDisposition reports whether a run is in progress, because
            ' setMainDisposition(True) is called at start and setMainDisposition(False) at the end
            ' in RunCheckEnd.
            If IsMainDisposition() Then
                If CYRIBEXMsgBox("調査を中止します。" & vbCrLf & "よろしいですか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Me) = Windows.Forms.DialogResult.Yes Then
                    Try
                        ' bStop is set first so code that polls the shared flag can stop even if
                        ' CancelAsync is not reached. Any exception in this block is swallowed, so
                        ' the form stays usable.
                        Cs_osid_info.zenvavex_Background.bStop = True
                        ' The CancellationPending check stops a second click from requesting
                        ' cancellation twice.
                        If BackgroundWorker1.IsBusy AndAlso Not BackgroundWorker1.CancellationPending Then
                            ' Cancel the asynchronous operation.
                            BackgroundWorker1.CancelAsync()
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Else
                'ダイアログは閉じずに実行
                setMainDisposition(True)

                ' SetRunStatus runs after the running flag is set, so the controls reflect the
                ' running state.
                SetRunStatus()
                Dim bBackGroundRun As Boolean = False
                ' iStatus is advanced before each check below. An early exit leaves it at the
                ' stage that failed.
                Cs_osid_info.iStatus = PG_STATUS.WAIT
                Cs_osid_info.zenvavex_Background.bStop = False

                'Frm_Main画面にある設定をClsPub_PgInfoにセットする
                setControlValueToPgInfo()

                'Panel_Runを表示
                Panel_Run.Visible = True
                Panel_Run.Enabled = True

                'プログレスバー表示初期化
                Lbl_PBar_Marquee.Text = ""
                Lbl_PBar_Marquee.Visible = False
                PBar_Marquee.Enabled = False
                PBar_Marquee.Visible = False

                PBar1.Enabled = False
                PBar1.Visible = False
                Lbl_Pbar1.Text = ""
                Lbl_Pbar1.Visible = False
                PBar2.Enabled = False
                PBar2.Visible = False
                Lbl_PBar2.Text = ""
                Lbl_PBar2.Visible = False

                ToolStripStatusLabel1.Text = "Excelファイルの検索中..."

                ' Each Exit Try below jumps past this inner Try with iRes set. The Finally then
                ' disposes nsdchk, and RunCheckEnd reports the code because no background run was
                ' started.
                Dim nsdchk As New CYRIBEXFile
                Dim nsdd As Object = Nothing
                Try
                    '******************************************************************************
                    'メニュー選択チェック
                    '******************************************************************************
                    Dim st_Pg_Info As ClsSystemMain.CYRIBEXPgSystemCliantInfo
                    st_Pg_Info = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

                    ' The selected tab index is used directly as a PG_GETFILE_STYLE value, so the
                    ' tab order must match that enum.
                    st_Pg_Info.Int_GetFileStyle = Me.Tab_Main.SelectedIndex()
                    Cs_osid_info.iGetFileStyle = st_Pg_Info.Int_GetFileStyle
                    Select Case st_Pg_Info.Int_GetFileStyle
                        Case ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_1File
                            Cs_osid_info.bEqualFileCheck = False
                            Cs_osid_info.iStatus = PG_STATUS.FILECHK1_START
                            ' Cls_TextInfo slots are fixed by role: 0 and 1 are the two folders, 2
                            ' and 3 are the two files, and 4 is the result folder.
                            st_Pg_Info.Str_File1 = Cls_TextInfo(2).TxtBox.SetTextBox.Text
                            If nsdchk.IsFile(st_Pg_Info.Str_File1) = False Then
                                iRes = 10003
                                Exit Try
                            End If
                            Cs_osid_info.iStatus = PG_STATUS.FILECHK2_START
                            st_Pg_Info.Str_File2 = Cls_TextInfo(3).TxtBox.SetTextBox.Text
                            If nsdchk.IsFile(st_Pg_Info.Str_File2) = False Then
                                iRes = 10004
                                Exit Try
                            End If
                            ' Outside sample mode, the two files must give the same string from
                            ' ChangeOriginalName. Otherwise set-up stops with 20001.
                            If Not BlnPub_SampleProgram Then
                                Dim str1 As String = nsdchk.ChangeOriginalName(st_Pg_Info.Str_File1)
                                Dim str2 As String = nsdchk.ChangeOriginalName(st_Pg_Info.Str_File2)
                                If str1 <> str2 Then
                                    iRes = 20001
                                    Exit Try
                                End If
                            End If
                        Case ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_Folder
                            Cs_osid_info.bEqualFileCheck = False
                            Cs_osid_info.iStatus = PG_STATUS.FOLDERCHK1_START
                            st_Pg_Info.Str_Folder2_1 = Cls_TextInfo(0).TxtBox.SetTextBox.Text
                            If nsdchk.IsFolder(st_Pg_Info.Str_Folder2_1) = False Then
                                iRes = 10001
                                Exit Try
                            End If
                            Cs_osid_info.iStatus = PG_STATUS.FOLDERCHK2_START
                            st_Pg_Info.Str_Folder2_2 = Cls_TextInfo(1).TxtBox.SetTextBox.Text
                            If nsdchk.IsFolder(st_Pg_Info.Str_Folder2_2) = False Then
                                iRes = 10002
                                Exit Try
                            End If
                            ' Outside sample mode, folder comparison always ends set-up with 20002
                            ' after both folders have been checked.
                            If Not BlnPub_SampleProgram Then
                                iRes = 20002
                                Exit Try
                            End If
                        ' The refresh style skips all input checks and goes straight to the
                        ' result-folder handling.
                        Case ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_Reresh
                    End Select

                    '調査結果を出力するフォルダーが存在するか否かを調べる
                    Cs_osid_info.iStatus = PG_STATUS.RESULTFILECHK_START
                    st_Pg_Info.Str_ResultFolder = Cls_TextInfo(4).TxtBox.SetTextBox.Text
                    ' A missing result folder is created only after the user agrees. Answering No
                    ' gives 10005, and a failed creation gives 10006.
                    If nsdchk.IsFolder(st_Pg_Info.Str_ResultFolder) = False Then
                        If CYRIBEXMsgBox("調査結果を出力するフォルダーが見つかりません。" & vbCrLf & "フォルダーを作成します。よろしいですか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Me) = Windows.Forms.DialogResult.No Then
                            iRes = 10005
                            Exit Try
                        End If
                        '調査結果を出力するフォルダーが存在しない場合はフォルダーを作成
                        If nsdchk.CreateFolder(st_Pg_Info.Str_ResultFolder) = False Then
                            iRes = 10006
                            Exit Try
                        End If
                    End If

                    '今回、専用フォルダを作成して内容を書き込むか確認
                    Cs_osid_info.iStatus = PG_STATUS.RESULTFILECREATE_START
                    st_Pg_Info.Bln_ResultYMDCleateFolder = Chk_Resutl_TimeFolder.Checked
                    ' With the checkbox on and any style except refresh, output goes to a
                    ' subfolder built by AddFolder_yMdHHMMSS under the result folder. Otherwise
                    ' output goes to the result folder itself.
                    If (st_Pg_Info.Bln_ResultYMDCleateFolder) AndAlso (st_Pg_Info.Int_GetFileStyle <> ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_Reresh) Then
                        st_Pg_Info.Str_RunResultFolder = nsdchk.AddFolder_yMdHHMMSS(st_Pg_Info.Str_ResultFolder, True)
                        If nsdchk.CreateFolder(st_Pg_Info.Str_ResultFolder) = False Then
                            iRes = 10007
                            Exit Try
                        End If
                    Else
                        st_Pg_Info.Str_RunResultFolder = st_Pg_Info.Str_ResultFolder
                    End If

                    ' The run folder is created here for every style except refresh. A failure
                    ' sets 10008 without Exit Try, so the iRes check below skips the run.
                    If st_Pg_Info.Int_GetFileStyle <> ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_Reresh Then
                        'フォルダ作成（現在の日時をファイルに付加するか否かの判断はしているので、ここではフォルダが生成できたかのチェックのみ）
                        If nsdchk.CreateFolder(st_Pg_Info.Str_RunResultFolder) = False Then
                            'フォルダー作成が失敗した場合はエラー
                            iRes = 10008
                        End If
                    End If

                    ' Only a clean set-up (iRes = 0) reaches initialization. Every earlier failure
                    ' falls through to RunCheckEnd with its code.
                    If iRes = 0 Then
                        '初期化開始
                        PBar1.Enabled = False
                        PBar1.Visible = False
                        Lbl_Pbar1.Text = ""
                        Lbl_Pbar1.Visible = False
                        PBar2.Enabled = False
                        PBar2.Visible = False
                        Lbl_PBar2.Text = ""
                        Lbl_PBar2.Visible = False

                        'システムの初期化
                        Cs_osid_info.sFolderPath = st_Pg_Info.Str_RunResultFolder
                        Cs_osid_info.bCheckSubFolder = True
                        'Csvファイルへの書き込み
                        Cs_osid_info.sResultFilePath = st_Pg_Info.Str_RunResultFolder & System.IO.Path.DirectorySeparatorChar & "調査結果.csv"
                        'テキストファイルへの書き込み
                        Cs_osid_info.sResultSettingFilePath = st_Pg_Info.Str_RunResultFolder & System.IO.Path.DirectorySeparatorChar & "調査内容.txt"
                        'XMLファイルへの書き込み
                        Cs_osid_info.sCreateSettingFilePath = st_Pg_Info.Str_RunResultFolder & System.IO.Path.DirectorySeparatorChar & "作成内容.xml"
                        '「調査結果.csv」を作成するために一旦ファイルをクリエイトする
                        Dim sw As IO.FileStream = Nothing
                        Try

                            ' FileMode.CreateNew makes an empty CSV only when none exists, so an
                            ' existing result file is never truncated. Any error during creation
                            ' is ignored, and the Finally still disposes the stream.
                            If nsdchk.IsFile(Cs_osid_info.sResultFilePath) = False Then
                                sw = New IO.FileStream(Cs_osid_info.sResultFilePath, IO.FileMode.CreateNew, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite _
                                                       , 4096, IO.FileOptions.Asynchronous)
                                sw.Close()
                            End If
                        Catch ex As Exception
                        Finally
                            If sw IsNot Nothing Then
                                sw.Dispose()
                                sw = Nothing
                            End If
                        End Try
                        Cs_osid_info.sTmpPictureFolderPath = st_Pg_Info.Str_PictureFolder


                        ' File counters are reset so the progress stages start from zero for this
                        ' run.
                        Cs_osid_info.iFile1Max = 0
                        Cs_osid_info.iFile1Count = 0
                        Cs_osid_info.iFile2Max = 0
                        Cs_osid_info.iFile2Count = 0


                        Cs_osid_info.zenvavex_Background.backgroundWorker = Nothing
                        ' The form's worker is stored in the shared object that is later passed to
                        ' Run_Sub, which lets the run code reach it.
                        Cs_osid_info.zenvavex_Background.backgroundWorker = BackgroundWorker1

                        'レタッチ値の設定
                        Cs_osid_info.bColorGRAY = st_Pg_Info.Bln_ColorGRAY
                        Cs_osid_info.iColorGrayScaleStyle = st_Pg_Info.Int_ColorGrayScaleStyle

                        'CreateCLAHE値の設定
                        Cs_osid_info.bCreateCLAHE = st_Pg_Info.Bln_CreateCLAHE

                        'bitwise_not値の設定
                        Cs_osid_info.bBitwiseNot = st_Pg_Info.Bln_BitwiseNot

                        '(縦横)反対向きをチェックする
                        Cs_osid_info.bCheckWrongAspect = st_Pg_Info.Bln_CheckWrongAspect

                        'OpenCVテンプレートマッチング
                        Cs_osid_info.bTemplate = st_Pg_Info.Bln_Template
                        Cs_osid_info.iTemplateMatchModes = st_Pg_Info.Int_TemplateMatchModes
                        Cs_osid_info.threshold_MatchTemplate = st_Pg_Info.Dbl_threshold_MatchTemplate

                        'OpenCV形状マッチング
                        Cs_osid_info.iShapeMatchModes = st_Pg_Info.Int_ShapeMatchModes

                        ' OpenCV ヒストグラム比較
                        Cs_osid_info.bCompareHist = st_Pg_Info.Bln_CompareHist
                        Cs_osid_info.threshold_Hist = st_Pg_Info.Dbl_threshold_Hist
                        Cs_osid_info.iHistCompMethods = st_Pg_Info.Int_HistCompMethods

                        'OpenCVエッジ
                        Cs_osid_info.bEdge = st_Pg_Info.Bln_Edge
                        Cs_osid_info.threshold_Edge_Min = st_Pg_Info.Dbl_threshold_Hysteresis_min
                        Cs_osid_info.threshold_Edge_Max = st_Pg_Info.Dbl_threshold_Hysteresis_max
                        Cs_osid_info.bEdge_threshold_Hysteresis_Auto = st_Pg_Info.Bln_Edge_threshold_Hysteresis_Auto

                        ' クロッピングを検査する
                        Cs_osid_info.bTrimmingCheck = st_Pg_Info.Bln_TrimmingCheck
                        Cs_osid_info.bTrimmingZoomCheck = st_Pg_Info.Bln_TrimmingZoomCheck
                        Cs_osid_info.iResizeStyle = st_Pg_Info.Int_ResizeStyle
                        Cs_osid_info.iResizeGridCount = st_Pg_Info.Int_ResizeGridCount

                        ' ヒストグラム
                        Select Case st_Pg_Info.Int_HistgramStyle
                            Case 0 To 2
                            Case Else
                                st_Pg_Info.Int_HistgramStyle = 0
                        End Select
                        Cs_osid_info.iHistgramStyle = st_Pg_Info.Int_HistgramStyle
                        ' Histogram level must be within 2–256. For example, 1 or 300 becomes 256,
                        ' and 128 is kept.
                        If 2 > st_Pg_Info.Int_HistgramLevel OrElse 256 < st_Pg_Info.Int_HistgramLevel Then
                            st_Pg_Info.Int_HistgramLevel = 256
                        End If
                        Cs_osid_info.iHistgramLevel = st_Pg_Info.Int_HistgramLevel

                        Cs_osid_info.iAnalysisNo = st_Pg_Info.Int_AnalysisNo
                        Cs_osid_info.bNoCheckExcelEqualFile = st_Pg_Info.Bln_NoCheckExcelEqualFile
                        Cs_osid_info.bChangeColorHsv = st_Pg_Info.Bln_ChangeColorHsv

                        Cs_osid_info.iGetPictureStyle = st_Pg_Info.Int_GetPictureStyle
                        Cs_osid_info.bGetPictureStyle_Width = st_Pg_Info.Bln_GetPictureStyle_Width
                        Cs_osid_info.iGetPictureStyle_Width = st_Pg_Info.Int_GetPictureStyle_Width
                        Cs_osid_info.bGetPictureStyle_Height = st_Pg_Info.Bln_GetPictureStyle_Height
                        Cs_osid_info.iGetPictureStyle_Height = st_Pg_Info.Int_GetPictureStyle_Height

                        Try
                            ' Registering the code-pages provider makes Windows code pages
                            ' available to GetEncoding by number. If the lookup throws,
                            ' Enc_CsvEncodeing keeps its previous value, and the Finally still
                            ' copies it into the shared info.
                            System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                            st_Pg_Info.Enc_CsvEncodeing = System.Text.Encoding.GetEncoding(st_Pg_Info.Int_CsvEncodeing)
                        Catch ex As Exception
                        Finally
                            Cs_osid_info.encoding_csv = st_Pg_Info.Enc_CsvEncodeing
                        End Try

                        ' All ten run slots are reset on every run. Slot 1 is always grayscale,
                        ' and the others are cleared before the special mode may fill slot 2.
                        st_Pg_Info.Int_RunNo_001 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_GLAY_SCALE
                        st_Pg_Info.Int_RunNo_002 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        st_Pg_Info.Int_RunNo_003 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        st_Pg_Info.Int_RunNo_004 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        st_Pg_Info.Int_RunNo_005 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        st_Pg_Info.Int_RunNo_006 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        st_Pg_Info.Int_RunNo_007 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        st_Pg_Info.Int_RunNo_008 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        st_Pg_Info.Int_RunNo_009 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        st_Pg_Info.Int_RunNo_010 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING
                        Dim iDataCnt As Integer = 1
                        ' Each special mode adds a gamma step as the second run with its own range
                        ' and count. For example, RUN_SPECIAL_002 gives iRunNo = {RUN_GLAY_SCALE,
                        ' RUN_Ganma} with gamma 0.8–1.5 and count 2. RUNOK and any other value
                        ' keep a single grayscale run.
                        Select Case st_Pg_Info.Int_RunSpecial_001
                            Case ClsSystemMain.PG_RUN_SPECIAL_NO.RUN_SPECIAL_001
                                st_Pg_Info.Int_RunNo_002 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_Ganma
                                st_Pg_Info.Dbl_GanmaCorrectionValue_Min = 0.8
                                st_Pg_Info.Dbl_GanmaCorrectionValue_Max = 1.2
                                st_Pg_Info.Int_GanmaCheck_Count = 1
                                iDataCnt = 2
                            Case ClsSystemMain.PG_RUN_SPECIAL_NO.RUN_SPECIAL_002
                                st_Pg_Info.Int_RunNo_002 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_Ganma
                                st_Pg_Info.Dbl_GanmaCorrectionValue_Min = 0.8
                                st_Pg_Info.Dbl_GanmaCorrectionValue_Max = 1.5
                                st_Pg_Info.Int_GanmaCheck_Count = 2
                                iDataCnt = 2
                            Case ClsSystemMain.PG_RUN_SPECIAL_NO.RUN_SPECIAL_003
                                st_Pg_Info.Int_RunNo_002 = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_Ganma
                                st_Pg_Info.Dbl_GanmaCorrectionValue_Min = 0.5
                                st_Pg_Info.Dbl_GanmaCorrectionValue_Max = 2
                                st_Pg_Info.Int_GanmaCheck_Count = 3
                                iDataCnt = 2
                            Case ClsSystemMain.PG_RUN_SPECIAL_NO.RUNOK
                        End Select
                        ' iRunNo is sized from iDataCnt, so it has one or two elements. The loop
                        ' copies slots in order up to that length.
                        ReDim Cs_osid_info.iRunNo(iDataCnt - 1)
                        For iCnt As Integer = 0 To Cs_osid_info.iRunNo.Length - 1
                            Select Case iCnt
                                Case 0
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_001)
                                Case 1
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_002)
                                Case 2
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_003)
                                Case 3
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_004)
                                Case 4
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_005)
                                Case 5
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_006)
                                Case 6
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_007)
                                Case 7
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_008)
                                Case 8
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_009)
                                Case 9
                                    Cs_osid_info.iRunNo(iCnt) = CInt(st_Pg_Info.Int_RunNo_010)
                            End Select
                        Next
                        Cs_osid_info.dCreateCLAHE_clipLimit = st_Pg_Info.Dbl_CreateCLAHE_clipLimit
                        Cs_osid_info.dCreateCLAHE_SizeNo = st_Pg_Info.Dbl_CreateCLAHE_SizeNo
                        Cs_osid_info.dGanmaCorrectionValue = st_Pg_Info.Dbl_GanmaCorrectionValue
                        Cs_osid_info.dGanmaCorrectionValue_Min = st_Pg_Info.Dbl_GanmaCorrectionValue_Min
                        Cs_osid_info.dGanmaCorrectionValue_Max = st_Pg_Info.Dbl_GanmaCorrectionValue_Max
                        Cs_osid_info.iGanmaCheck_Count = CInt(st_Pg_Info.Int_GanmaCheck_Count)
                        Cs_osid_info.dMainDisp_CheckValue = st_Pg_Info.Dbl_MainDisp_CheckValue
                        ' The extracted-image count starts at zero, because ProgressChanged shows
                        ' it as the running total.
                        Cs_osid_info.iMainDispCount = 0
                        '調査する項目の選択をファイルに書き込み
                        CreateCheckContentsFile()

                        '調査する内容をファイルに書き込み
                        saveCreateInfo(Cs_osid_info)

                        ' The refresh style runs Run_Sub on the UI thread with no worker
                        ' arguments. The other styles hand the shared info to the worker as its
                        ' argument.
                        If st_Pg_Info.Int_GetFileStyle = ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_Reresh Then
                            iRes = Run_Sub(Nothing, Nothing, Cs_osid_info)
                        Else
                            'バックグラウンドで実行する
                            bBackGroundRun = True
                            'プログレスを表示
                            BackgroundWorker1.WorkerReportsProgress = True
                            '###############################################################################
                            ' BACKグラウンドバージョン
                            BackgroundWorker1.RunWorkerAsync(Cs_osid_info)
                        End If
                    End If

                Catch ex As Exception
                    ' An error while setting up the run is reported, not shown as a finished run.
                    iRes = 80001
                Finally
                    If nsdd IsNot Nothing Then
                        nsdd.Dispose()
                        nsdd = Nothing
                    End If
                    ' Disposal sits in Finally, so nsdchk is released on every exit path,
                    ' including Exit Try and exceptions.
                    If nsdchk IsNot Nothing Then
                        nsdchk.Dispose()
                        nsdchk = Nothing
                    End If
                End Try
                ' RunCheckEnd runs here only when no worker was started. A worker run reaches it
                ' through RunWorkerCompleted instead, so each run ends exactly once.
                If bBackGroundRun = False Then
                    '###############################################################################
                    ' ノンバックグラウンド
                    RunCheckEnd(iRes)
                End If
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. The return code of Run_Sub goes into e.Result, and
    ''' RunWorkerCompleted reads it. An exception gives 80001, the same code the Run button uses for
    ''' a failed set-up.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim iRes As Integer = 0
        Dim st_OSID_info As CsOSIDLibrary.OSID_Info
        Try

            st_OSID_info = DirectCast(e.Argument, CsOSIDLibrary.OSID_Info)

            iRes = Run_Sub(sender, e, st_OSID_info)
            e.Result = iRes

        Catch ex As Exception
            e.Result = 80001
        End Try
    End Sub

    ''' <summary>
    ''' ProgressPercentage is used as a stage code from 0 to 7, not as a percentage. UserState
    ''' carries the shared info object, whose counters drive the labels. Unknown codes are ignored.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        Dim st_Main As CsOSIDLibrary.OSID_Info

        Try
            Dim st_Pg_Info As ClsSystemMain.CYRIBEXPgSystemCliantInfo
            st_Pg_Info = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            st_Main = CType(e.UserState, CsOSIDLibrary.OSID_Info)

            Select Case e.ProgressPercentage
                ' Stage 0 starts the indeterminate marquee while the file list is gathered.
                Case 0
                    PBar_Marquee.Enabled = True
                    PBar_Marquee.Visible = True
                    PBar_Marquee.StartMarquee()
                    Lbl_PBar_Marquee.Text = ""
                    Lbl_PBar_Marquee.Visible = True
                    ToolStripStatusLabel1.Text = "調査するファイル一覧の取得..."

                Case 1
                    Lbl_PBar_Marquee.Text = "(" & st_Main.iFileCount.ToString() & ")"

                Case 2

                    Lbl_PBar_Marquee.Text = "(" & st_Main.iFileCount.ToString() & ")"
                ' Stages 3 and 4 show iFileCount2, while stages 1 and 2 show iFileCount.
                Case 3
                    ToolStripStatusLabel1.Text = "画像の抽出..."

                    Lbl_PBar_Marquee.Text = "(" & st_Main.iFileCount2.ToString() & ")"
                Case 4

                    Lbl_PBar_Marquee.Text = "(" & st_Main.iFileCount2.ToString() & ")"

                ' Stage 5 swaps the marquee for the two determinate bars, which stages 6 and 7
                ' fill.
                Case 5
                    '上記の処理が終わったらMarqueeを終了してPBARに置き換える
                    PBar_Marquee.Enabled = False
                    PBar_Marquee.Visible = False
                    Lbl_PBar_Marquee.Enabled = False
                    Lbl_PBar_Marquee.Visible = False

                    PBar1.Enabled = True
                    PBar1.Visible = True
                    Lbl_Pbar1.Text = ""
                    Lbl_Pbar1.Visible = True
                    PBar2.Enabled = True
                    PBar2.Visible = True
                    Lbl_PBar2.Text = ""
                    Lbl_PBar2.Visible = True

                    ToolStripStatusLabel1.Text = "画像の調査..."

                ' Stage 6 resets both bars and sets their maxima. PBar1 follows the second file
                ' set and PBar2 the first.
                Case 6
                    PBar1.Value = PBar1.Minimum
                    PBar1.Maximum = st_Main.iFile2Max
                    Lbl_Pbar1.Text = "(" & st_Main.iFile2Count.ToString() & "/" & st_Main.iFile2Max.ToString() & ")"

                    PBar2.Value = PBar2.Minimum
                    PBar2.Maximum = st_Main.iFile1Max
                    Lbl_PBar2.Text = "(" & st_Main.iFile1Count.ToString() & "/" & st_Main.iFile1Max.ToString() & ")"
                    Me.Text = "Image comparison [" & st_Main.iFile2Count.ToString() & "/" & st_Main.iFile2Max.ToString() & "]"

                    ToolStripStatusLabel1.Text = "調査の進捗状況    画像比較値 "
                    ' The "##0.##" format shows at most two decimals. For example, 0.856 is shown
                    ' as 0.86 and 12 as 12.
                    ToolStripStatusLabel2.Text = st_Main.dMainDisp_CheckValue.ToString("##0.##")
                    ToolStripStatusLabel3.Text = " 以下の画像　現在 "
                    ToolStripStatusLabel4.Text = st_Main.iMainDispCount.ToString()
                    ToolStripStatusLabel5.Text = " 枚抽出"

                ' Stage 7 updates the counts and moves both bars through SetPBarValue, so the bars
                ' jump straight to the new value.
                Case 7
                    Lbl_Pbar1.Text = "(" & st_Main.iFile2Count.ToString() & "/" & st_Main.iFile2Max.ToString() & ")"
                    SetPBarValue(PBar1, st_Main.iFile2Count)
                    Lbl_PBar2.Text = "(" & st_Main.iFile1Count.ToString() & "/" & st_Main.iFile1Max.ToString() & ")"
                    SetPBarValue(PBar2, st_Main.iFile1Count)
                    Me.Text = "Image comparison [" & st_Main.iFile1Count.ToString() & "/" & st_Main.iFile1Max.ToString() & ":" & st_Main.iMainDispCount.ToString() & "]"
                    ToolStripStatusLabel4.Text = st_Main.iMainDispCount.ToString()
            End Select

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' A progress bar animates only when its value rises, so it is set one past the target and then
    ''' back, and the decrease shows at once. When the target equals Maximum, Maximum is raised by 1
    ''' for the overshoot and then restored. For example, with Maximum 10 and value 10, the steps
    ''' are Maximum 11, Value 11, Value 10, Maximum 10.
    ''' </summary>
    Private Sub SetPBarValue(ByVal PBar As ProgressBar, ByVal iValue As Integer)
        Try
            'プログレスバーがアニメーションで動くのを防ぐ
            If PBar.Maximum <= iValue Then
                PBar.Maximum += 1
                PBar.Value = iValue + 1
                PBar.Value = iValue
                PBar.Maximum -= 1
            Else
                PBar.Value = iValue + 1
                PBar.Value = iValue
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Dim iRes As Integer
        Try
            ' e.Result is read only when the run was not cancelled, because reading it after a
            ' cancellation throws. A cancellation becomes 90001.
            If (e.Cancelled = True) Then
                RunCheckEnd(90001)
            Else
                iRes = DirectCast(e.Result, Integer)
                RunCheckEnd(iRes)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Common end of every run, whether inline, background, failed or cancelled. It hides the run
    ''' panel, clears the five status labels and marks the form idle before SetRunStatus updates the
    ''' controls.
    ''' </summary>
    Private Sub RunCheckEnd(ByVal iResult As Integer)
        Try

            Panel_Run.Visible = False
            Panel_Run.Enabled = False

            ToolStripStatusLabel1.Text = ""
            ToolStripStatusLabel2.Text = ""
            ToolStripStatusLabel3.Text = ""
            ToolStripStatusLabel4.Text = ""
            ToolStripStatusLabel5.Text = ""

            'ダイアログは閉じずに実行
            setMainDisposition(False)
            ' Codes 0 (success) and 90001 (cancelled) show no error message. Every other code goes
            ' to resultMessage.
            Select Case iResult
                Case 0

                Case 90001

                Case Else
                    resultMessage(iResult)
            End Select
            SetRunStatus()
            Select Case iResult
                ' After success or cancellation, the user may open the results sorted by
                ' similarity, so even a stopped run can show partial output.
                Case 0
                    '表示メッセージは、なるべく「処理が終わった」ということを表示(エラーを上記で行っているため)
                    If CYRIBEXMsgBox("調査結果が終了しました。" & vbCrLf &
                                 "似ている順番に調査結果を表示します。" & vbCrLf &
                                 "よろしいですか？",
                                 MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Me) = Windows.Forms.DialogResult.Yes Then
                        showResult()
                    End If
                Case 90001
                    If CYRIBEXMsgBox("調査を中止しました。" & vbCrLf &
                                 "似ている順番に調査結果を表示します。" & vbCrLf &
                                 "よろしいですか？",
                                 MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Me) = Windows.Forms.DialogResult.Yes Then
                        showResult()
                    End If
            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Passes the run's CSV path through the client info and the full shared info to the viewer.
    ''' The viewer opens as a modal dialog, and Using disposes it when it closes.
    ''' </summary>
    Private Sub showResult()
        Using frm As New Frm_ViewResult
            With frm
                ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Str_Result_CsvFile = Cs_osid_info.sResultFilePath
                .CsOsidInfo = Cs_osid_info
                .ShowDialog()
            End With
        End Using
    End Sub
End Class
