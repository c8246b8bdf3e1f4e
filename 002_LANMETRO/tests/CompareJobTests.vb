Imports System.Linq
Imports System.Reflection
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms
Imports CsOSIDLibrary

''' <summary>
''' 比較ジョブ：メイン画面の「調査実行」から、2ファイル調査・2フォルダー調査・中止・調査できない場合まで。
''' 画面の設定（ClientInfo）を入れてから画面を作り、ボタンの処理をそのまま動かす。
''' 表示されるメッセージボックスにはタイマーで答える（中止の確認には「はい」、ほかは「いいえ」）。
''' </summary>
Public Class CompareJobTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, and GetRandomFileName gives each instance its own
    ''' temporary tree, so tests do not see each other's books or results.
    ''' </summary>
    Private ReadOnly StrCls_Root As String
    Private ReadOnly StrCls_Result As String
    ''' <summary>
    ''' Filled by AnswerMessageBoxes with the text of every dialog seen during a run; the tests
    ''' assert on it afterwards.
    ''' </summary>
    Private ReadOnly StrCls_Messages As New List(Of String)
    ''' <summary>
    ''' Field initializers run before the constructor body replaces ClsPub_PgInfo, so this holds the
    ''' program's own settings, which Dispose puts back.
    ''' </summary>
    Private ReadOnly ClsCls_PgInfoOld As ClsSystemMain.CYRIBEXPgInfo = ClsPub_PgInfo

    Public Sub New()
        ' OpenCV（GTK+ 3）より先に WinForms（GTK+ 2）を起こす：プログラムは画面を出してから比較する
        Using New Control()
        End Using
        StrCls_Root = Path.Combine(Path.GetTempPath(), "CompareJobTests_" & Path.GetRandomFileName())
        StrCls_Result = Path.Combine(StrCls_Root, "result")
        Directory.CreateDirectory(StrCls_Result)

        ' These are the same shared flags that Dispose resets, so a test does not inherit them
        ' from the one before. False gives the trial state the 2000x Theory cases expect.
        BlnPub_SampleProgram = False
        setMainDisposition(False)
        ClsPub_PgInfo = New ClsSystemMain.CYRIBEXPgInfo
        With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
            ' Init が共通データフォルダーの下に作るフォルダー
            .Str_XlsxFolder = Path.Combine(StrCls_Root, "Floder_Xlsx")
            .Str_PictureFolder = Path.Combine(StrCls_Root, "Floder_Picture")
            .Str_ResultFolder = StrCls_Result
        End With

        ' 円（大きさ違いで似ている）・四角・三角
        MakeBook(BookPath("pics.xlsx"), {"Sheet1", "Sheet2"}, New Byte()()() {
                 New Byte()() {MakePicture(0, 200, 200), MakePicture(1, 200, 200)},
                 New Byte()() {MakePicture(0, 260, 260), MakePicture(2, 200, 200)}})
        ' A Nothing entry makes a sheet with no pictures, used for the "no pictures" and
        ' trial-limit cases.
        MakeBook(BookPath("nopics.xlsx"), {"Sheet1"}, New Byte()()() {Nothing})
        ' fa holds 4 pictures with sub folders (a 2, a2 1, sub/b 1) and fb holds 2 (c,
        ' sub/deep/d); the folder tests count pairs from these.
        MakeBook(BookPath("fa/a.xlsx"), {"Sheet1"}, New Byte()()() {New Byte()() {MakePicture(0, 200, 200), MakePicture(1, 200, 200)}})
        MakeBook(BookPath("fa/a2.xlsx"), {"Sheet1"}, New Byte()()() {New Byte()() {MakePicture(1, 220, 220)}})
        MakeBook(BookPath("fa/sub/b.xlsx"), {"Sheet1"}, New Byte()()() {New Byte()() {MakePicture(2, 200, 200)}})
        MakeBook(BookPath("fb/c.xlsx"), {"Sheet1"}, New Byte()()() {New Byte()() {MakePicture(0, 240, 240)}})
        MakeBook(BookPath("fb/sub/deep/d.xlsx"), {"Sheet1"}, New Byte()()() {New Byte()() {MakePicture(2, 180, 180)}})
        Directory.CreateDirectory(BookPath("empty"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ClsPub_PgInfo = ClsCls_PgInfoOld
        BlnPub_SampleProgram = False
        setMainDisposition(False)
        Try
            Directory.Delete(StrCls_Root, True)
        Catch ex As Exception
        End Try
    End Sub

    <Fact>
    Public Sub FileCompare_OfOneBookWithItself_WritesTheAlikePairFirst()
        SetFiles(BookPath("pics.xlsx"), BookPath("pics.xlsx"))

        Dim StrRun As String = RunFromButton(False)

        Assert.Contains(StrCls_Messages, Function(StrOne) StrOne.Contains("調査結果が終了しました"))
        ' The same book is extracted on both sides, so each side gets all 4 pictures.
        Assert.Equal(4, Directory.GetFiles(Path.Combine(StrRun, "FILE1")).Length)
        Assert.Equal(4, Directory.GetFiles(Path.Combine(StrRun, "FILE2")).Length)
        Assert.True(File.Exists(Path.Combine(StrRun, "調査内容.txt")))
        Assert.True(File.Exists(Path.Combine(StrRun, "作成内容.xml")))
        Dim StrRows As List(Of String()) = ReadResultCsv(StrRun)
        ' 4 枚から自分自身と鏡の組を除いた 6 組。一番似ているのは大きさ違いの円の組
        Assert.Equal(6, StrRows.Count)
        Assert.EndsWith("pics_Sheet1_Picture 1.png", StrRows(0)(0))
        Assert.EndsWith("pics_Sheet2_Picture 1.png", StrRows(0)(3))
        Assert.Equal("1", StrRows(0)(9))
    End Sub

    <Fact>
    Public Sub FolderCompare_WithSubFolders_NamesPicturesBySubFolder()
        BlnPub_SampleProgram = True
        SetFolders(BookPath("fa"), BookPath("fb"), True, True)

        Dim StrRun As String = RunFromButton(False)

        Assert.Contains(StrCls_Messages, Function(StrOne) StrOne.Contains("調査結果が終了しました"))
        ' 絵の置き場は FOLDERn/<ブックの相対パス（拡張子なし）>、絵の名前にはサブフォルダーを # でつないで付ける
        Dim StrSep As String = Path.DirectorySeparatorChar
        ' Each subfolder level becomes a folder and a # joined prefix, so fb\sub\deep\d.xlsx ends
        ' up under FOLDER2\sub\deep\d.
        Assert.True(File.Exists(Path.Combine(StrRun, "FOLDER1", "sub", "b", "sub#b_Sheet1_Picture 1.png")))
        Assert.True(File.Exists(Path.Combine(StrRun, "FOLDER2", "sub", "deep", "d", "sub#deep#d_Sheet1_Picture 1.png")))
        Dim StrRows As List(Of String()) = ReadResultCsv(StrRun)
        ' フォルダー①の 4 枚 × フォルダー②の 2 枚
        Assert.Equal(8, StrRows.Count)
        ' Joining the root and relative parts must not double a separator anywhere in the picture
        ' paths.
        Assert.All(StrRows, Sub(StrRow) Assert.DoesNotContain(StrSep & StrSep, StrRow(0) & StrRow(3)))
        Assert.Contains(StrRows, Function(StrRow) StrRow(4).EndsWith("d.xlsx"))
    End Sub

    <Fact>
    Public Sub FolderCompare_OfOneFolderWithoutSubFolders_SkipsPairsOfOneBook()
        BlnPub_SampleProgram = True
        SetFolders(BookPath("fa"), BookPath("fa"), False, True)

        Dim StrRun As String = RunFromButton(False)

        Dim StrRows As List(Of String()) = ReadResultCsv(StrRun)
        ' サブフォルダーの b.xlsx は調べず、同じブックどうしの組（a と a、a2 と a2）は除く
        Assert.Equal(4, StrRows.Count)
        ' Columns 1 and 4 hold the two books, so equal values would mean a pair from one book.
        Assert.All(StrRows, Sub(StrRow) Assert.NotEqual(StrRow(1), StrRow(4)))
        Assert.DoesNotContain(StrRows, Function(StrRow) StrRow(1).EndsWith("b.xlsx") OrElse StrRow(4).EndsWith("b.xlsx"))
    End Sub

    <Fact>
    Public Sub Stop_WhileComparing_WritesTheRowsDone()
        Dim ListPictures As New List(Of Byte())
        ' 160 pictures of three shapes with varied sizes, so the comparison runs long enough to be
        ' stopped.
        For IntNo As Integer = 0 To 159
            ListPictures.Add(MakePicture(IntNo Mod 3, 60 + IntNo, 60 + (IntNo Mod 7) * 9))
        Next
        MakeBook(BookPath("many.xlsx"), {"Sheet1"}, New Byte()()() {ListPictures.ToArray()})
        SetFiles(BookPath("many.xlsx"), BookPath("many.xlsx"))

        Dim StrRun As String = RunFromButton(True)

        Assert.Contains(StrCls_Messages, Function(StrOne) StrOne.Contains("調査を中止します"))
        Assert.Contains(StrCls_Messages, Function(StrOne) StrOne.Contains("調査を中止しました"))
        Dim IntRows As Integer = ReadResultCsv(StrRun).Count
        ' The full run would give 160×159/2 = 12720 pairs. The upper bound 12719 proves the stop
        ' cut the run short; the lower bound 1 proves the rows done were written.
        Assert.InRange(IntRows, 1, 160 * 159 \ 2 - 1)
    End Sub

    <Theory>
    <InlineData(10003, False, "nothere.xlsx", "pics.xlsx", "ファイル①が見つかりません")>
    <InlineData(10004, False, "pics.xlsx", "nothere.xlsx", "ファイル②が見つかりません")>
    <InlineData(20001, False, "pics.xlsx", "nopics.xlsx", "試用状態では1ファイル内の画像だけ")>
    <InlineData(10012, False, "nopics.xlsx", "nopics.xlsx", "ファイル①をExcelで開いているときは閉じてください")>
    <InlineData(10013, True, "pics.xlsx", "nopics.xlsx", "ファイル②をExcelで開いているときは閉じてください")>
    <InlineData(10001, False, "nothere", "fb", "調査するフォルダー①が見つかりません")>
    <InlineData(20002, False, "fa", "fb", "試用状態ではフォルダー調査はできません")>
    <InlineData(10010, True, "empty", "fb", "フォルダー①に調査するファイルが見つかりません")>
    <InlineData(10011, True, "fa", "empty", "フォルダー②に調査するファイルが見つかりません")>
    Public Sub Run_ThatCannotCompare_EndsWithItsMessage(ByVal IntCode As Integer, ByVal BlnLicensed As Boolean, ByVal StrName1 As String, ByVal StrName2 As String, ByVal StrMessage As String)
        BlnPub_SampleProgram = BlnLicensed
        ' The extension in the case data chooses file mode or folder mode; folder mode always
        ' turns on sub folders and the same-file option.
        If StrName1.EndsWith(".xlsx") Then
            SetFiles(BookPath(StrName1), BookPath(StrName2))
        Else
            SetFolders(BookPath(StrName1), BookPath(StrName2), True, True)
        End If

        RunFromButton(False)

        ' A case that cannot compare must show exactly one dialog. IntCode appears only as the
        ' assertion message, to tell failing cases apart.
        Assert.Equal(1, StrCls_Messages.Count)
        Assert.Contains(StrMessage, StrCls_Messages(0))
        Assert.False(IsMainDisposition(), IntCode.ToString())
        ' A result file may exist, but it must be empty.
        Assert.Empty(Directory.GetFiles(StrCls_Result, "調査結果.csv", SearchOption.AllDirectories).Where(Function(StrOne) New FileInfo(StrOne).Length > 0))
    End Sub

    <Fact>
    Public Sub RunSub_WhenAFolderCannotBeListed_EndsWithTheErrorCode()
        ' 調査前の確認のあとでフォルダーが消えた場合：正常終了（0）ではなくエラー（80001）
        BlnPub_SampleProgram = True
        SetFolders(BookPath("nothere"), BookPath("fb"), True, True)
        Using FrmMain As New Frm_Main
            Dim OsidInfo As New OSID_Info With {.zenvavex_Background = New Zenvavex_Class.Zenvavex_Background}
            ' Run_Sub is called directly with a fresh OSID_Info, skipping the checks made before
            ' the run, so the missing folder is first met inside it.
            Assert.Equal(80001, CInt(CallPrivate(FrmMain, "Run_Sub", Nothing, Nothing, OsidInfo)))
        End Using
    End Sub

#Region "ヘルパー"

    Private Function BookPath(ByVal StrName As String) As String
        ' Case names use "/" so the same data works with either separator.
        Return Path.Combine(StrCls_Root, "books", StrName.Replace("/"c, Path.DirectorySeparatorChar))
    End Function

    Private Sub SetFiles(ByVal StrFile1 As String, ByVal StrFile2 As String)
        With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
            ' The 1File style is the one used when comparing two named files.
            .Int_GetFileStyle = ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_1File
            .Str_File1 = StrFile1
            .Str_File2 = StrFile2
        End With
    End Sub

    Private Sub SetFolders(ByVal StrFolder1 As String, ByVal StrFolder2 As String, ByVal BlnSubFolder As Boolean, ByVal BlnNoCheckEqualFile As Boolean)
        With ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
            .Int_GetFileStyle = ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_Folder
            .Str_Folder2_1 = StrFolder1
            .Str_Folder2_2 = StrFolder2
            .Bln_Folder2_SubFolder = BlnSubFolder
            .Bln_NoCheckExcelEqualFile = BlnNoCheckEqualFile
        End With
    End Sub

    ''' <summary>
    ''' 設定から画面を作り（Frm_Main_Load の Init / Init_Control の分）、「調査実行」を押して、
    ''' 調査の終わりのメッセージに答えるまで待つ。BlnStop なら比較が始まったところで、もう一度押して中止する。
    ''' 戻り値は今回の結果フォルダー（作られなかったときは Nothing）。
    ''' </summary>
    Private Function RunFromButton(ByVal BlnStop As Boolean) As String
        Dim CtxOld As SynchronizationContext = SynchronizationContext.Current
        ' BackgroundWorker の進捗と終了を、このスレッドのメッセージループへ戻す
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Try
            Using FrmMain As New Frm_Main
                ' The form's private OSID_Info field is fetched by reflection so the test can
                ' supply its background object and later read iFile1Count.
                Dim OsidInfo As OSID_Info = CType(GetType(Frm_Main).GetField("Cs_osid_info", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(FrmMain), OSID_Info)
                OsidInfo.zenvavex_Background = New Zenvavex_Class.Zenvavex_Background
                CallPrivate(FrmMain, "Init_Control")

                ' A WinForms timer ticks on this thread, including inside a modal dialog's loop,
                ' so it can answer a dialog that Btn_Run_Click is blocked on.
                Using TimerLoc As New System.Windows.Forms.Timer With {.Interval = 100}
                    AddHandler TimerLoc.Tick, AddressOf AnswerMessageBoxes
                    TimerLoc.Start()
                    CallPrivate(FrmMain, "Btn_Run_Click", FrmMain.Btn_Run, EventArgs.Empty)
                    Dim SwLoc As Stopwatch = Stopwatch.StartNew()
                    ' The 120-second cap ends a hung run instead of blocking the test suite.
                    Do While IsMainDisposition() AndAlso SwLoc.Elapsed.TotalSeconds < 120
                        ' A second press on the same button is sent once the first file count is
                        ' above zero, that is, once comparison is under way. BlnStop is cleared so
                        ' it is sent only once.
                        If BlnStop AndAlso OsidInfo.iFile1Count > 0 Then
                            BlnStop = False
                            CallPrivate(FrmMain, "Btn_Run_Click", FrmMain.Btn_Run, EventArgs.Empty)
                        End If
                        Application.DoEvents()
                        ' The short sleep keeps the loop from spinning at full speed between
                        ' DoEvents calls.
                        Thread.Sleep(5)
                    Loop
                    TimerLoc.Stop()
                End Using
            End Using
        Finally
            SynchronizationContext.SetSynchronizationContext(CtxOld)
        End Try
        ' The result folder is new for each test, so its only subfolder is this run's; if the run
        ' made none, Nothing is returned.
        Return Directory.GetDirectories(StrCls_Result).FirstOrDefault()
    End Function

    ''' <summary>開いているメッセージボックスの文言を控えて答える</summary>
    Private Sub AnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        ' A snapshot is taken because setting DialogResult closes forms, which would change
        ' OpenForms during the loop.
        For Each FrmOne As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If TypeOf FrmOne Is Frm_Main Then
                Continue For
            End If
            Dim StrText As String = GetFormStrings(FrmOne)
            StrCls_Messages.Add(StrText)
            ' Setting DialogResult closes a modal form. Only the stop confirmation is answered
            ' Yes; every other dialog gets No.
            FrmOne.DialogResult = If(StrText.Contains("調査を中止します"), DialogResult.Yes, DialogResult.No)
        Next
    End Sub

    ''' <summary>調査結果.csv（既定の Shift-JIS）の見出しを除いた行</summary>
    Private Shared Function ReadResultCsv(ByVal StrRun As String) As List(Of String())
        Dim ListRows As New List(Of String())
        Using Parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(Path.Combine(StrRun, "調査結果.csv"), Encoding.GetEncoding(932))
            Parser.SetDelimiters(",")
            ' The first call reads and discards the header row.
            Parser.ReadFields()
            Do Until Parser.EndOfData
                ListRows.Add(Parser.ReadFields())
            Loop
        End Using
        Return ListRows
    End Function

#End Region

End Class
