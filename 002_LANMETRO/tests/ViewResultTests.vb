Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms

''' <summary>
''' 調査結果表示（Frm_ViewResult）：調査結果.csv の読込、前・次とキーでの選択、除外と再表示、移動したフォルダーの読み替え、
''' リスト表示のオプション。画面はモードレスで表示し、プログラムのメッセージボックスはタイマーで答える。
''' フォーム（最初のコントロール）を作ってから画像を読むので、GTK の読込順の決まりも守られる。
''' </summary>
Public Class ViewResultTests

    ''' <summary>
    ''' The viewer is given this file as its result path. The rebase test also uses the name to find
    ''' the file in the moved folder.
    ''' </summary>
    Private Const StrCsvName As String = "調査結果.csv"

    ''' <summary>調査結果フォルダー：FILE1/a.png, b.png と FILE2/a.png, b.png, c.png</summary>
    Private Shared Function NewResultFolder(ByVal StrParent As String) As String
        ' Builds the result folder under StrParent. FILE1/a.png and FILE2/a.png are both red 20 x
        ' 10, and every other picture differs in colour or size, so the assertions can tell which
        ' file is shown.
        Dim StrDir As String = Path.Combine(StrParent, "20260101000000")
        Directory.CreateDirectory(Path.Combine(StrDir, "FILE1"))
        Directory.CreateDirectory(Path.Combine(StrDir, "FILE2"))
        SavePicture(Path.Combine(StrDir, "FILE1", "a.png"), Color.Red, 20, 10)
        SavePicture(Path.Combine(StrDir, "FILE1", "b.png"), Color.Blue, 12, 12)
        SavePicture(Path.Combine(StrDir, "FILE2", "a.png"), Color.Red, 20, 10)
        SavePicture(Path.Combine(StrDir, "FILE2", "b.png"), Color.Green, 14, 8)
        SavePicture(Path.Combine(StrDir, "FILE2", "c.png"), Color.Yellow, 8, 16)
        Return StrDir
    End Function

    ''' <summary>
    ''' Writes a plain single-colour PNG of the given size, with no shape on it.
    ''' </summary>
    Private Shared Sub SavePicture(ByVal StrPath As String, ByVal ColorVal As Color, ByVal IntW As Integer, ByVal IntH As Integer)
        Using BmpOne As New Bitmap(IntW, IntH)
            Using GrOne As Graphics = Graphics.FromImage(BmpOne)
                GrOne.Clear(ColorVal)
            End Using
            BmpOne.Save(StrPath, ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>調査結果.csv（CP932、CRLF）。行は "File1 名,File2 名,MatchShapes"</summary>
    Private Shared Function WriteCsv(ByVal StrDir As String, ByVal StrRows() As String) As String
        ' The book path is only written into the ExcelFile columns. No book file is created at
        ' that path.
        Dim StrBook As String = Path.Combine(StrDir, "..", "book.xlsx")
        ' The header names the ten columns. Each data row below fills them in the same order.
        Dim Builder As New StringBuilder("File1,ExcelFile1,Sheet1,File2,ExcelFile2,Sheet2,FileCompare,MatchShapes,SpecialRun,Ranking_Total" & vbCrLf)
        Dim IntRank As Integer = 1
        For Each StrRow As String In StrRows
            ' Each input row is "FILE1 name,FILE2 name,MatchShapes text". A row with fewer than
            ' three parts throws IndexOutOfRangeException.
            Dim StrCols() As String = StrRow.Split(","c)
            ' FileCompare is True only when the MatchShapes text is exactly "0", and SpecialRun is
            ' left empty. Ranking_Total follows input order, so "a.png,c.png,0.5" gets rank 1 even
            ' though the viewer sorts it third.
            Builder.Append(Path.Combine(StrDir, "FILE1", StrCols(0)) & "," & StrBook & ",シート1," &
                           Path.Combine(StrDir, "FILE2", StrCols(1)) & "," & StrBook & ",シート2," &
                           (StrCols(2) = "0").ToString & "," & StrCols(2) & ",," & IntRank & vbCrLf)
            IntRank += 1
        Next
        Dim StrCsv As String = Path.Combine(StrDir, StrCsvName)
        ' The file is written in code page 932 to match the CSV format described in the summary
        ' above.
        File.WriteAllText(StrCsv, Builder.ToString, Encoding.GetEncoding(932))
        Return StrCsv
    End Function

    ''' <summary>四組：a-a 0, b-b 0.2, a-c 0.5, a-b 3（類似順）</summary>
    Private Shared ReadOnly StrFourRows() As String = {"a.png,c.png,0.5", "a.png,a.png,0", "b.png,b.png,0.2", "a.png,b.png,3"}

    ''' <summary>設定を既定に戻し、1 ページの件数と除外のスタイルを決める</summary>
    Private Shared Function NewSettings(ByVal IntPageSize As Integer, ByVal StyleVal As ClsSystemMain.CYRIBEX_EXCLUSION_STYLE) As ClsSystemMain.CYRIBEXPgSystemCliantInfo
        ' Replaces the global program info with a fresh instance, so no setting from an earlier
        ' test carries over. The returned client info object lets a test set more fields, or read
        ' what the option dialog wrote.
        ClsPub_PgInfo = New ClsSystemMain.CYRIBEXPgInfo
        With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
            .Int_ViewResult_ListMaxCount = IntPageSize
            .Int_ExclusionStyle = StyleVal
        End With
        Return ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
    End Function

    ''' <summary>
    ''' 画面をモードレスで表示し（Load で詳細パネルができる）、読込の BackgroundWorker と同じ順に
    ''' CSV を読み込んで完了処理（先頭の行を選ぶ）を呼ぶ。完了処理の前に一覧の画像が読み終わるのを待つ。
    ''' </summary>
    Private Shared Function OpenViewer(ByVal StrCsv As String) As Frm_ViewResult
        Dim FrmView As New Frm_ViewResult
        FrmView.CsOsidInfo = New CsOSIDLibrary.OSID_Info With {.sResultFilePath = StrCsv}
        ' Show runs Load, which builds the detail panel. DoEvents then handles any messages still
        ' pending before the CSV is read.
        FrmView.Show()
        Application.DoEvents()
        ' ReadCsvFile is called directly on the test thread rather than through the worker, so its
        ' results are in place when the call returns.
        CallPrivate(FrmView, "ReadCsvFile")
        WaitListPictures(FrmView)
        ' The completion handler receives the worker as sender and Nothing as event args. This is
        ' the step that selects the first row.
        CallPrivate(FrmView, "BackgroundWorker1_RunWorkerCompleted", FrmView.BackgroundWorker1, Nothing)
        Return FrmView
    End Function

    ''' <summary>一覧の各行が画像を読み終えるまで待つ（行の BackgroundWorker）</summary>
    Private Shared Sub WaitListPictures(ByVal FrmView As Frm_ViewResult)
        ' Waiting is capped at 10 seconds. When time runs out the loop simply ends, and the
        ' assertions see whatever has loaded by then.
        Dim DateEnd As Date = Now.AddSeconds(10)
        ' The test thread owns the forms, so each row worker's completion runs only when DoEvents
        ' pumps messages here.
        Do While PicList(FrmView).Any(Function(p) p.BackgroundWorker1.IsBusy) AndAlso Now < DateEnd
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Function GetPrivate(Of T)(ByVal ObjVal As Object, ByVal StrName As String) As T
        ' Reads a non-public instance field from the runtime type. A wrong name gives Nothing from
        ' GetField, and the call fails. A value of another type makes CType throw.
        Return CType(ObjVal.GetType().GetField(StrName, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ObjVal), T)
    End Function

    Private Shared Function ListCsv(ByVal FrmView As Frm_ViewResult) As List(Of CsOSIDLibrary.CSV_SOURCE_INFO)
        Return GetPrivate(Of List(Of CsOSIDLibrary.CSV_SOURCE_INFO))(FrmView, "List_Csv")
    End Function

    Private Shared Function PicList(ByVal FrmView As Frm_ViewResult) As List(Of Zenvavex_Us_ListItem)
        Return GetPrivate(Of List(Of Zenvavex_Us_ListItem))(FrmView, "PicList")
    End Function

    ''' <summary>
    ''' ActionVal の間、開いたメッセージボックスに ResultVal で答える（答えた数を返す）。
    ''' オプション画面が開いたときは OptionVal に渡す。
    ''' </summary>
    Private Shared Function WithAnswers(ByVal ResultVal As DialogResult, ByVal ActionVal As Action, Optional ByVal OptionVal As Action(Of Dialog_Option) = Nothing) As Integer
        Dim IntAnswered As Integer = 0
        ' A Windows Forms timer ticks on this thread and only while messages are pumped. That
        ' happens inside the modal loop of any message box or dialog that ActionVal opens.
        Using TimerLoc As New Timer With {.Interval = 100}
            AddHandler TimerLoc.Tick,
                Sub()
                    ' The forms are copied to an array first, because setting DialogResult closes
                    ' a form and changes OpenForms during the loop.
                    For Each FrmOne As Form In Application.OpenForms.Cast(Of Form).ToArray()
                        ' The viewer itself and hidden forms are never answered. Every other
                        ' visible form counts either as the option dialog or as a message to
                        ' answer.
                        If TypeOf FrmOne Is Frm_ViewResult OrElse Not FrmOne.Visible Then
                            Continue For
                        End If
                        Dim DlgOption As Dialog_Option = TryCast(FrmOne, Dialog_Option)
                        If DlgOption IsNot Nothing Then
                            ' The callback is taken once and cleared, so a later tick while the
                            ' dialog is still open does not run it again.
                            Dim OptionOnce As Action(Of Dialog_Option) = OptionVal
                            OptionVal = Nothing
                            If OptionOnce IsNot Nothing Then
                                ' BeginInvoke runs the callback after the Tick handler returns.
                                ' Its OK click, which closes the modal dialog, therefore runs
                                ' outside the timer event.
                                DlgOption.BeginInvoke(Sub() OptionOnce(DlgOption))
                            End If
                        Else
                            ' Setting DialogResult on a modal form closes it and ends its
                            ' ShowDialog with that result. The count lets tests check how many
                            ' prompts appeared.
                            IntAnswered += 1
                            FrmOne.DialogResult = ResultVal
                        End If
                    Next
                End Sub
            ' The timer runs only while ActionVal runs, so prompts shown by later steps are not
            ' answered.
            TimerLoc.Start()
            ActionVal()
            TimerLoc.Stop()
        End Using
        Return IntAnswered
    End Function

    Private Shared Sub CloseViewer(ByVal FrmView As Frm_ViewResult, ByVal StrDir As String)
        ' FrmView may be Nothing when OpenViewer failed inside WithAnswers.
        If FrmView IsNot Nothing Then
            FrmView.Close()
            FrmView.Dispose()
        End If
        ' Resets the global settings so the next test starts from the defaults.
        ClsPub_PgInfo = New ClsSystemMain.CYRIBEXPgInfo
        Try
            ' Deletes the whole temporary root. An IOException is swallowed, which can leave files
            ' behind.
            Directory.Delete(StrDir, True)
        Catch ex As IOException
            ' 一覧の画像を読む BackgroundWorker がまだ開いていることがある
        End Try
    End Sub

    <Fact>
    Public Sub OpenResults_ListsMostSimilarFirst_FiltersAndRestoresExcludedRows()
        Dim StrTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim StrDir As String = NewResultFolder(StrTemp)
        ' A fifth row, b-c at 40, is added so that the list filter has something to drop.
        Dim StrCsv As String = WriteCsv(StrDir, StrFourRows.Concat({"b.png,c.png,40"}).ToArray())
        ' 類似順の 2 番目（b-b 0.2）を前回除外した
        Dim ClsSaved As New Cls_Main.ZenvavexResultViewInfo With {.Str_ViewInfo = "0100", .Int_DataCount = 4}
        ClsSaved.WriteViewInfo(Path.Combine(StrDir, "調査結果表示.xml"), ClsSaved)
        ' Two rows per page, with excluded rows left in place. The filter with check value 35
        ' drops the b-c row at 40.
        With NewSettings(2, ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE)
            .Int_ListDisp_DispData = 1
            .Dbl_ListDisp_CheckValue = 35
        End With

        Dim FrmView As Frm_ViewResult = OpenViewer(StrCsv)
        Try
            Dim ListRows = ListCsv(FrmView)
            ' The rows come back sorted by MatchShapes in ascending order, whatever their order in
            ' the CSV.
            Assert.Equal(New Double() {0, 0.2, 0.5, 3}, ListRows.Select(Function(c) c.dMatchShapes).ToArray())
            Assert.Equal(New Boolean() {True, False, True, True}, ListRows.Select(Function(c) c.bVisible).ToArray())
            Assert.Equal("シート2", ListRows(0).Sheet2)
            ' 2 件ずつ 2 ページ。1 ページ目は除外した行を除く 1 行で、その行の組を詳細に表示
            Assert.Equal(2, FrmView.Cmb_List.Items.Count)
            Assert.Equal(1, PicList(FrmView).Count)
            ' The counter shows the position among all rows, not among the visible ones.
            Assert.Equal("1 / 4", FrmView.Lbl_DataCount.Text)
            Dim UcPictures() As Zenvavex_Uc_ExcelPicture = GetPrivate(Of Zenvavex_Uc_ExcelPicture())(FrmView, "zenvavexUcExcelPicture")
            ' The detail panel shows the first pair, whose FILE1 picture is red 20 x 10.
            Assert.Equal("W20 x H10", UcPictures(0).Txt_Item_Excel_Size.Text)
            Assert.NotNull(UcPictures(1).PB_Item.Image)
            Assert.Equal(Color.Red.ToArgb, PicList(FrmView)(0).P_Item.BackColor.ToArgb)
        Finally
            CloseViewer(FrmView, StrTemp)
        End Try
    End Sub

    <Fact>
    Public Sub Navigate_NextAndKeysCrossIntoTheNextPage()
        Dim StrTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim StrCsv As String = WriteCsv(NewResultFolder(StrTemp), StrFourRows)
        NewSettings(2, ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE)

        Dim FrmView As Frm_ViewResult = OpenViewer(StrCsv)
        Try
            ' Four rows at two per page. The first row of page 1 is selected when the viewer
            ' opens.
            Assert.Equal("1 / 4", FrmView.Lbl_DataCount.Text)
            FrmView.Btn_Right.PerformClick()
            Assert.Equal("2 / 4", FrmView.Lbl_DataCount.Text)
            ' 次：ページの最後からは次のページの先頭へ
            FrmView.Btn_Right.PerformClick()
            ' Moving past the end of page 1 selects page 2 in the combo and puts the list
            ' selection on its first item.
            Assert.Equal(1, FrmView.Cmb_List.SelectedIndex)
            Assert.Equal(0, GetPrivate(Of Integer)(FrmView, "IntCls_PicList_SelectIndex"))
            ' Changing page reloads the list pictures, so the next key waits for their workers
            ' first.
            WaitListPictures(FrmView)
            ' ↑：ページの先頭からは前のページの最後へ
            CallPrivate(FrmView, "Txt_Key_KeyDown", FrmView.Txt_Key, New KeyEventArgs(Keys.Up))
            Assert.Equal(0, FrmView.Cmb_List.SelectedIndex)
            Assert.Equal(1, GetPrivate(Of Integer)(FrmView, "IntCls_PicList_SelectIndex"))
            WaitListPictures(FrmView)
            ' Home and End stay within the current page: from "2 / 4" on page 1, Home gives "1 /
            ' 4" and End gives "2 / 4" again.
            CallPrivate(FrmView, "Txt_Key_KeyDown", FrmView.Txt_Key, New KeyEventArgs(Keys.Home))
            Assert.Equal("1 / 4", FrmView.Lbl_DataCount.Text)
            CallPrivate(FrmView, "Txt_Key_KeyDown", FrmView.Txt_Key, New KeyEventArgs(Keys.End))
            Assert.Equal("2 / 4", FrmView.Lbl_DataCount.Text)
        Finally
            CloseViewer(FrmView, StrTemp)
        End Try
    End Sub

    <Fact>
    Public Sub Keys_OnAnEmptyList_DoNothing()
        Dim StrTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' The CSV holds only the header row.
        Dim StrCsv As String = WriteCsv(NewResultFolder(StrTemp), New String() {})
        NewSettings(2, ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE)

        Dim FrmView As Frm_ViewResult = OpenViewer(StrCsv)
        Try
            Assert.Empty(PicList(FrmView))
            ' The test passes as long as no key throws while no row exists.
            For Each KeyOne As Keys In {Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown, Keys.Delete}
                CallPrivate(FrmView, "Txt_Key_KeyDown", FrmView.Txt_Key, New KeyEventArgs(KeyOne))
            Next
        Finally
            CloseViewer(FrmView, StrTemp)
        End Try
    End Sub

    <Fact>
    Public Sub ExcludePair_LeaveStyle_HidesTheRowInPlace()
        Dim StrTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim StrDir As String = NewResultFolder(StrTemp)
        Dim StrCsv As String = WriteCsv(StrDir, StrFourRows)
        NewSettings(2, ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE)

        Dim FrmView As Frm_ViewResult = OpenViewer(StrCsv)
        Try
            Dim ItemFirst As Zenvavex_Us_ListItem = PicList(FrmView)(0)
            ' Exactly one confirmation box appears, and it is answered Yes.
            Assert.Equal(1, WithAnswers(DialogResult.Yes, Sub() CallPrivate(FrmView, "CloseButton_Click", ItemFirst.CloseButton, EventArgs.Empty)))
            ' 詰めない：行はページに残って見えなくなり、番号は全体の中の位置のまま
            Assert.Equal(2, PicList(FrmView).Count)
            ' With the leave style, the excluded item stays on the page but is hidden, and the
            ' selection moves to the next pair.
            Assert.False(ItemFirst.Visible)
            Assert.Equal(New Boolean() {False, True, True, True}, ListCsv(FrmView).Select(Function(c) c.bVisible).ToArray())
            Assert.Equal("2 / 4", FrmView.Lbl_DataCount.Text)
        Finally
            CloseViewer(FrmView, StrTemp)
        End Try
    End Sub

    <Fact>
    Public Sub ExcludePair_PackStyle_PullsTheNextPageForward()
        Dim StrTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim StrCsv As String = WriteCsv(NewResultFolder(StrTemp), StrFourRows)
        NewSettings(2, ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_PACK)

        Dim FrmView As Frm_ViewResult = OpenViewer(StrCsv)
        Try
            Assert.Equal(2, FrmView.Cmb_List.Items.Count)
            ' With the pack style, removing the first row of page 1 pulls the first row of page 2
            ' forward.
            WithAnswers(DialogResult.Yes, Sub() CallPrivate(FrmView, "CloseButton_Click", PicList(FrmView)(0).CloseButton, EventArgs.Empty))
            ' 詰める：1 ページ目は 2 ページ目の先頭で埋まり、番号は見えている組の中で数える
            Assert.Equal(New Double() {0.2, 0.5}, PicList(FrmView).Select(Function(p) p.Value).ToArray())
            ' The remaining items are laid out with no gap between them.
            Assert.Equal(PicList(FrmView)(0).Bottom, PicList(FrmView)(1).Top)
            ' The combo pages now hold visible row indexes 1, 2 and 3. Excluded row 0 belongs to
            ' no page.
            Assert.Equal(New Integer() {1, 2}, CType(FrmView.Cmb_List.Items(0), Frm_ViewResult.Zenvavex_Cmb_Item).List_ItemIndex.ToArray())
            Assert.Equal(New Integer() {3}, CType(FrmView.Cmb_List.Items(1), Frm_ViewResult.Zenvavex_Cmb_Item).List_ItemIndex.ToArray())
            Assert.Equal("1 / 3", FrmView.Lbl_DataCount.Text)
        Finally
            CloseViewer(FrmView, StrTemp)
        End Try
    End Sub

    <Fact>
    Public Sub ExcludePicture_HidesEveryPairOfIt_AndShowAgainBringsThemBack()
        Dim StrTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim StrDir As String = NewResultFolder(StrTemp)
        Dim StrCsv As String = WriteCsv(StrDir, StrFourRows)
        NewSettings(2, ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE)

        Dim FrmView As Frm_ViewResult = OpenViewer(StrCsv)
        Try
            ' 詳細の左（FILE1/a.png）を「画像を除外する」
            Dim UcLeft As Zenvavex_Uc_ExcelPicture = GetPrivate(Of Zenvavex_Uc_ExcelPicture())(FrmView, "zenvavexUcExcelPicture")(0)
            ' Excluding FILE1/a.png hides every row whose File1 is that picture. In similarity
            ' order these are a-a, a-c and a-b, so only b-b stays visible.
            WithAnswers(DialogResult.Yes, Sub() CallPrivate(FrmView, "Btn_Item_Hidden_Click", UcLeft.Btn_Item_Hidden, EventArgs.Empty))
            Assert.Equal(New Boolean() {False, True, False, False}, ListCsv(FrmView).Select(Function(c) c.bVisible).ToArray())

            ' 閉じると 調査結果表示.xml に残る
            FrmView.Close()
            Dim ClsRead As New Cls_Main.ZenvavexResultViewInfo
            ClsRead.ReadViewInfo(Path.Combine(StrDir, "調査結果表示.xml"), ClsRead)
            Assert.Equal("1011", ClsRead.Str_ViewInfo)

            FrmView.Dispose()
            ' On reopening, the saved exclusions apply again, and the first visible row is the
            ' second one.
            FrmView = OpenViewer(StrCsv)
            Assert.Equal("2 / 4", FrmView.Lbl_DataCount.Text)
            ' The show-all command asks for confirmation. After a Yes, every row is visible again
            ' and page 1 shows both of its items.
            WithAnswers(DialogResult.Yes, Sub() FrmView.TSMI_View_ItemAllVisible.PerformClick())
            Assert.True(ListCsv(FrmView).All(Function(c) c.bVisible))
            Assert.Equal(2, PicList(FrmView).Count)
        Finally
            CloseViewer(FrmView, StrTemp)
        End Try
    End Sub

    <Fact>
    Public Sub MovedResultFolder_PathsAreRebasedOnYes()
        Dim StrTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim StrOld As String = NewResultFolder(Path.Combine(StrTemp, "old"))
        WriteCsv(StrOld, StrFourRows)
        Dim StrNew As String = Path.Combine(StrTemp, "new")
        Directory.CreateDirectory(StrNew)
        ' The folder is moved after the CSV is written, so the paths inside the CSV still point to
        ' the old location.
        Directory.Move(StrOld, Path.Combine(StrNew, "20260101000000"))
        Dim StrNewDir As String = Path.Combine(StrNew, "20260101000000")
        ' A page size of 200 keeps all four rows on a single page.
        NewSettings(200, ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE)

        Dim FrmView As Frm_ViewResult = Nothing
        Try
            ' Opening the CSV raises one question about the moved folder. Answering Yes makes the
            ' viewer rebase the paths, and FrmView is assigned inside the action.
            Assert.Equal(1, WithAnswers(DialogResult.Yes, Sub() FrmView = OpenViewer(Path.Combine(StrNewDir, StrCsvName))))
            Dim ListRows = ListCsv(FrmView)
            ' Each path is rebased onto the folder the CSV is now in.
            Assert.Equal(Path.Combine(StrNewDir, "FILE1", "a.png"), ListRows(0).File1)
            Assert.Equal(Path.Combine(StrNewDir, "FILE2", "a.png"), ListRows(0).File2)
            Assert.Equal(Path.Combine(StrNewDir, "FILE2", "b.png"), ListRows(3).File2)
            Assert.Equal(4, PicList(FrmView).Count)
        Finally
            CloseViewer(FrmView, StrTemp)
        End Try
    End Sub

    <Fact>
    Public Sub ListOptions_OnlyTheListTab_AndAChangedFilterReadsTheListAgain()
        Dim StrTemp As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim StrCsv As String = WriteCsv(NewResultFolder(StrTemp), StrFourRows)
        ' The client info reference is kept so the test can read back what the option dialog
        ' saved.
        Dim ClsClient As ClsSystemMain.CYRIBEXPgSystemCliantInfo = NewSettings(200, ClsSystemMain.CYRIBEX_EXCLUSION_STYLE.STYLE_LEAVE)

        Dim FrmView As Frm_ViewResult = OpenViewer(StrCsv)
        Try
            Dim StrTabs As String = ""
            Dim BlnListTabShown As Boolean = False
            ' When the options dialog opens, the callback records its tabs, picks the filter
            ' option with a value of 0.3 and clicks OK.
            WithAnswers(DialogResult.Yes,
                        Sub() FrmView.TSMI_Option.PerformClick(),
                        Sub(DlgOption)
                            StrTabs = String.Join(",", DlgOption.TabControl1.TabPages.Cast(Of TabPage).Select(Function(t) t.Name))
                            BlnListTabShown = DlgOption.TP_ListDisp.Visible
                            DlgOption.RB_ListDisp_01_02.Checked = True
                            DlgOption.NUD_ListDisp_01_02.Value = 0.3D
                            DlgOption.OK_Button.PerformClick()
                        End Sub)
            ' Only the list tab page is present in the dialog opened from the viewer.
            Assert.Equal("TP_ListDisp", StrTabs)
            Assert.True(BlnListTabShown)
            Assert.Equal(1, ClsClient.Int_ListDisp_DispData)
            Assert.Equal(0.3, ClsClient.Dbl_ListDisp_CheckValue)
            ' The changed filter makes the viewer read the list again. Only the pairs at 0 and 0.2
            ' are within 0.3.
            Assert.Equal(New Double() {0, 0.2}, ListCsv(FrmView).Select(Function(c) c.dMatchShapes).ToArray())
        Finally
            CloseViewer(FrmView, StrTemp)
        End Try
    End Sub

End Class
