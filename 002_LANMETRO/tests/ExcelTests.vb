Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

''' <summary>
''' Excel の仕事：.xls を .xlsx に変換して画像を取り出せること、結果画面の「開く」がワークブックをそのシートで開き、
''' 画面を閉じると解放すること、読めない .xls にはプログラムのメッセージが出ること。
''' Excel の代わりに stubs/ExcelInterop（CreateObject はテストの出力フォルダーにあるその DLL を見つける）が応える。
''' </summary>
Public Class ExcelTests

    ''' <summary>
    ''' StrSheetNames and ColSheetColors are parallel arrays: index i is sheet i's name and the
    ''' colour of its ellipse. The second name is not ASCII, so the test also checks that a sheet
    ''' name reaches the picture's file name intact.
    ''' </summary>
    Private Shared ReadOnly StrSheetNames() As String = {"Sheet1", "シート2"}
    Private Shared ReadOnly ColSheetColors() As Color = {Color.Red, Color.Blue}

    <Fact>
    Public Sub ExcelXlsToXlsx_PutsEachSheetsPictureWhereTheExtractionFindsIt()
        Dim StrDir As String = MakeTempDir()
        Dim StrXls As String = MakeXls(StrDir)
        Dim StrXlsx As String = Path.Combine(StrDir, "Floder_Xlsx", "pics.xlsx")
        Directory.CreateDirectory(Path.GetDirectoryName(StrXlsx))

        ' 実行の前にプログラムが登録するのと同じ（Frm_Main.4.vb、起動時の設定読み込み）
        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        Assert.True(Mdl_Main.ExcelXlsToXlsx(StrXls, StrXlsx))

        ' 取り出しは Frm_Main.5.vb の getExcelFile_Picture と同じ渡し方
        Dim ListFile As New List(Of String)
        Dim ClsInfo As New CsOSIDLibrary.Zenvavex_Excel_Info With {
            .sExcelFilePath = StrXls,
            .sExcelFilePath_Tmp = StrXlsx,
            .sSetFolderPath = Path.Combine(StrDir, "FILE1"),
            .List_File = ListFile,
            .zenvavex_PictureFilesInfoList = New List(Of CsOSIDLibrary.Zenvavex_Class.Zenvavex_PictureFileInfo),
            .zenvavex_SkipPictureFilesInfoList = New List(Of CsOSIDLibrary.Zenvavex_Class.Zenvavex_PictureFileInfo)}
        Call New CsOSIDLibrary.Zenvavex_Excel_OpenXml().getExcelPicture(ClsInfo)

        ' Two sheets with one picture each must give exactly two files, listed in sheet order, so
        ' index i matches StrSheetNames(i).
        Assert.Equal(2, ListFile.Count)
        For i As Integer = 0 To 1
            ' The expected name is the .xlsx base name, then the sheet name, then an underscore,
            ' so "pics_シート2_…" for the second sheet.
            Assert.StartsWith("pics_" & StrSheetNames(i) & "_", Path.GetFileName(ListFile(i)))
            Using BmpOne As New Bitmap(ListFile(i))
                ' The source bitmap is 120×90 with an ellipse at 5,5 of size 110×80, so the centre
                ' pixel (60,45) lies inside the ellipse. It keeps the sheet colour even if the
                ' extracted image is scaled, while a corner would be white.
                Assert.Equal(ColSheetColors(i).ToArgb(), BmpOne.GetPixel(BmpOne.Width \ 2, BmpOne.Height \ 2).ToArgb())
            End Using
        Next
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub ExcelXlsToXlsx_UnreadableXls_ShowsTheProgramsMessage()
        Dim StrDir As String = MakeTempDir()
        Dim StrXls As String = Path.Combine(StrDir, "broken.xls")
        ' 2048 zero bytes carry the .xls extension but are not a readable workbook, which sends
        ' the conversion down its failure path.
        File.WriteAllBytes(StrXls, New Byte(2047) {})
        Dim StrMessages As List(Of String) = Nothing

        Dim BlnRet As Boolean = WhileClosingMessages(StrMessages, Function() Mdl_Main.ExcelXlsToXlsx(StrXls, Path.Combine(StrDir, "broken.xlsx")))

        Assert.False(BlnRet)
        ' Exactly one message is expected, so a second dialog, such as a follow-up error, fails
        ' the test.
        Assert.Single(StrMessages)
        Assert.Contains("Excelワークブック [" & StrXls & "] を読み込むことができませんでした。", StrMessages(0))
        ' A failed conversion must leave no partial .xlsx behind.
        Assert.False(File.Exists(Path.Combine(StrDir, "broken.xlsx")))
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub ViewerOpen_OpensTheWorkbookAtTheSheet_AndClosingTheViewerReleasesIt()
        Dim StrDir As String = MakeTempDir()
        Dim StrXls As String = MakeXls(StrDir)
        Dim StrMessages As List(Of String) = Nothing

        Using FrmView As New Frm_ViewResult
            Dim TypeView As Type = GetType(Frm_ViewResult)
            Dim BlnRet As Boolean = WhileClosingMessages(StrMessages,
                Function() CBool(TypeView.GetMethod("ExcelWorkBookOpen", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(FrmView, New Object() {StrXls, StrSheetNames(1)})))

            Assert.True(BlnRet)
            Assert.Empty(StrMessages)
            Dim FieldList As FieldInfo = TypeView.GetField("ObjCls_WorkBook_List", BindingFlags.Instance Or BindingFlags.NonPublic)
            ' Single() also checks that exactly one workbook was recorded for the one open.
            Dim ObjBook As Excel.Workbook = DirectCast(FieldList.GetValue(FrmView), List(Of Excel.Workbook)).Single()
            ' 代替の Excel が記録した作業中のシート（画面には何も出さない）
            Dim ObjSheet As Excel.Worksheet = ObjBook.GetType().GetProperty("ActiveSheet", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(ObjBook)
            Assert.Equal(StrSheetNames(1), ObjSheet.Name)

            ' The FormClosed handler is invoked directly, because the form was never shown and so
            ' cannot raise the event by closing.
            TypeView.GetMethod("Frm_ViewResult_FormClosed", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(FrmView, New Object() {FrmView, New FormClosedEventArgs(CloseReason.UserClosing)})

            ' After closing, the handler must have set the list field to Nothing, not just emptied
            ' it.
            Assert.Null(FieldList.GetValue(FrmView))
            ' Any access to a released workbook throws COMException, which shows that the close
            ' really released it.
            Assert.Throws(Of COMException)(Function() ObjBook.Worksheets)
        End Using
        Directory.Delete(StrDir, True)
    End Sub

    ''' <summary>FncVal を実行し、その間にこのスレッドで開いたメッセージボックスの文字列を控えて閉じる</summary>
    Private Shared Function WhileClosingMessages(ByRef StrRef_Messages As List(Of String), ByVal FncVal As Func(Of Boolean)) As Boolean
        Dim StrMessages As New List(Of String)
        ' The caller gets the list before FncVal runs. The lambda uses the local because VB does
        ' not allow a ByRef parameter inside a lambda.
        StrRef_Messages = StrMessages
        ' A Windows Forms timer ticks on this thread's message loop. A modal dialog runs its own
        ' loop, so Tick still fires while FncVal is blocked inside the dialog.
        Using TimerLoc As New Timer With {.Interval = 200}
            AddHandler TimerLoc.Tick,
                Sub()
                    ' ToArray takes a snapshot first, because Close removes forms from OpenForms
                    ' while the loop is running.
                    For Each FrmOne As Form In Application.OpenForms.Cast(Of Form).ToArray()
                        ' Only modal forms created on this thread are read and closed. A form
                        ' owned by another thread cannot be touched from here.
                        If FrmOne.Modal AndAlso Not FrmOne.InvokeRequired Then
                            StrMessages.Add(GetFormStrings(FrmOne))
                            FrmOne.Close()
                        End If
                    Next
                End Sub
            TimerLoc.Start()
            ' Returning inside Using disposes the timer once FncVal ends, so no later tick closes
            ' another test's forms.
            Return FncVal()
        End Using
    End Function

    Private Shared Function MakeTempDir() As String
        ' A random name keeps tests from sharing or clashing over a folder.
        Dim StrDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(StrDir)
        Return StrDir
    End Function

    ''' <summary>シートごとに1枚の画像（白地に色の楕円）を持つ .xls を作る</summary>
    Private Shared Function MakeXls(ByVal StrDir As String) As String
        Dim StrXls As String = Path.Combine(StrDir, "pics.xls")
        Dim ObjBook As New HSSFWorkbook
        For i As Integer = 0 To 1
            Dim ObjSheet As ISheet = ObjBook.CreateSheet(StrSheetNames(i))
            Dim ByteImage() As Byte
            ' The stacked Using disposes the stream, the graphics and the bitmap together.
            ' ByteImage is copied out before that happens.
            Using BmpOne As New Bitmap(120, 90), GraphicsOne As Graphics = Graphics.FromImage(BmpOne), StreamOne As New MemoryStream
                GraphicsOne.Clear(Color.White)
                Using BrushOne As New SolidBrush(ColSheetColors(i))
                    GraphicsOne.FillEllipse(BrushOne, 5, 5, 110, 80)
                End Using
                BmpOne.Save(StreamOne, ImageFormat.Png)
                ByteImage = StreamOne.ToArray()
            End Using
            Dim ObjPatriarch As HSSFPatriarch = ObjSheet.CreateDrawingPatriarch()
            ' The anchor's last four values place the picture from column 1, row 1 to column 4,
            ' row 6 of the sheet. The PNG is first added to the workbook, and AddPicture's index
            ' ties the picture to it.
            ObjPatriarch.CreatePicture(New HSSFClientAnchor(0, 0, 0, 0, 1, 1, 4, 6), ObjBook.AddPicture(ByteImage, PictureType.PNG))
        Next
        ' FileMode.Create overwrites any earlier pics.xls in the folder.
        Using StreamOne As New FileStream(StrXls, FileMode.Create)
            ObjBook.Write(StreamOne)
        End Using
        Return StrXls
    End Function

End Class
