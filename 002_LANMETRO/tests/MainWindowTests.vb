Imports System.Reflection
Imports System.Windows.Forms

' The tests share the program's module-level settings (Mdl_Common.ClsPub_PgInfo), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class MainWindowTests

    Private Shared Function NewTempFolder() As String
        Dim StrDir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(StrDir)
        Return StrDir
    End Function

    <Fact>
    Public Sub Settings_WrittenAtExit_AreReadBackAtStart()
        Dim StrDir As String = NewTempFolder()
        Dim StrPgInfo As String = Path.Combine(StrDir, "PgInfo.xml")
        ' The settings are written from one object and read into a fresh one, so only values that
        ' survive the file can pass.
        Dim ClsSaved As New ClsSystemMain.CYRIBEXPgInfo
        ClsSaved.Str_SystemClientDataFolder = StrDir
        With ClsSaved.Cls_SystemInfo.Cls_SystemCliantInfo
            .Str_File1 = "/data/book1.xlsx"
            .Int_GetFileStyle = ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_Folder
            .Bln_Folder2_SubFolder = False
        End With
        WriteProgramIni(ClsSaved, StrPgInfo)

        Dim ClsRead As New ClsSystemMain.CYRIBEXPgInfo
        ReadProgramIni(StrPgInfo, StrDir, ClsRead)
        With ClsRead.Cls_SystemInfo.Cls_SystemCliantInfo
            Assert.Equal("/data/book1.xlsx", .Str_File1)
            ' Int_GetFileStyle is stored as an integer, so the enum is converted before the
            ' comparison.
            Assert.Equal(CInt(ClsSystemMain.PG_GETFILE_STYLE.GetFileStyle_Folder), .Int_GetFileStyle)
            Assert.False(.Bln_Folder2_SubFolder)
        End With
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub SavedWindowRightOfTheScreens_StartsOnAScreen()
        Using FrmOne As New Form With {.StartPosition = FormStartPosition.Manual, .Width = 300, .Height = 200}
            ' Left = 50000 lies far to the right of any screen. SetStartPosition must pull the
            ' form back onto the primary screen.
            Dim ClsState As New ClsSystemMain.Zenvavex_WindowState With {.Top = 100, .Left = 50000, .Width = 300, .Height = 200, .WindowState = 0}
            Call New Zenvavex_Form().SetStartPosition(FrmOne, ClsState)
            Assert.InRange(FrmOne.Left, Screen.PrimaryScreen.Bounds.Left, Screen.PrimaryScreen.Bounds.Right - 1)
        End Using
    End Sub

    <Fact>
    Public Sub FolderBox_AcceptsOneDroppedFolder_AndRefusesAFile()
        Dim StrDir As String = NewTempFolder()
        Dim StrFile As String = Path.Combine(StrDir, "a.xlsx")
        File.WriteAllText(StrFile, "x")
        Using TxtBox As New TextBox
            Dim ClsBox As New CYRIBEXTextBox
            ClsBox.SetTextBox = TxtBox
            ClsBox.FileOrFolderDragAndDrop = True
            ClsBox.GetFileOrFolder = CYRIBEXTextBox.CYRIBEXFileOrFolder.Folder
            ' The drop handler is private, so it is called through reflection with a DataObject
            ' holding a file-drop list, since no real drag takes place.
            Dim Drop As MethodInfo = GetType(CYRIBEXTextBox).GetMethod("_TextBox_DragDrop", BindingFlags.Instance Or BindingFlags.NonPublic)
            Dim DoDrop = Sub(StrPath As String)
                             Dim ObjData As New DataObject(DataFormats.FileDrop, New String() {StrPath})
                             ' The arguments are key state 0, position (0,0), allowed effect Copy
                             ' and effect Copy.
                             Drop.Invoke(ClsBox, New Object() {TxtBox, New DragEventArgs(ObjData, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
                         End Sub
            ' With Folder mode set, a dropped file must leave the box empty, and a dropped folder
            ' must then fill it with the folder's path.
            DoDrop(StrFile)
            Assert.Equal("", TxtBox.Text)
            DoDrop(StrDir)
            Assert.Equal(StrDir, TxtBox.Text)
        End Using
        Directory.Delete(StrDir, True)
    End Sub

    <Fact>
    Public Sub ResetStart_LeavesTheSavedSettingsUnread()
        Using FrmMain As New Frm_Main
            Dim Init As MethodInfo = GetType(Frm_Main).GetMethod("Init", BindingFlags.Instance Or BindingFlags.NonPublic)
            ClsPub_PgInfo = New ClsSystemMain.CYRIBEXPgInfo
            BlnPub_RestStarting = True
            ' The first Init only fills in the data folder, so the path of ClientInfo.CYRIBEX is
            ' known.
            Init.Invoke(FrmMain, Nothing)
            Dim StrClientFile As String = Path.Combine(ClsPub_PgInfo.Str_SystemClientDataFolder, "ClientInfo.CYRIBEX")
            ' Nothing records that no file existed, so Finally deletes the file the test wrote
            ' instead of restoring one.
            Dim ByteBackup() As Byte = If(File.Exists(StrClientFile), File.ReadAllBytes(StrClientFile), Nothing)
            Try
                ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Str_File1 = "/saved/book.xlsx"
                WriteProgramIni(ClsPub_PgInfo)

                ClsPub_PgInfo = New ClsSystemMain.CYRIBEXPgInfo
                Init.Invoke(FrmMain, Nothing)
                ' With the reset flag set, Init must not read the saved file, so Str_File1 keeps
                ' its default of Nothing.
                Assert.Null(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Str_File1)

                BlnPub_RestStarting = False
                ClsPub_PgInfo = New ClsSystemMain.CYRIBEXPgInfo
                Init.Invoke(FrmMain, Nothing)
                ' Without the flag, the same file is read back.
                Assert.Equal("/saved/book.xlsx", ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Str_File1)
            Finally
                BlnPub_RestStarting = False
                If ByteBackup Is Nothing Then File.Delete(StrClientFile) Else File.WriteAllBytes(StrClientFile, ByteBackup)
                ' Fresh settings are left behind, so later tests do not start from the saved path.
                ClsPub_PgInfo = New ClsSystemMain.CYRIBEXPgInfo
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub VersionDialog_ShowsTheCopyright_AndTheSystemInformation()
        Dim StrCopyright As String = Nothing
        Dim IntRows As Integer = -1
        Using FrmMain As New Frm_Main, TimerLoc As New Timer With {.Interval = 200}
            AddHandler TimerLoc.Tick,
                Sub()
                    For Each FrmAbout As SFrm_About In Application.OpenForms.OfType(Of SFrm_About).ToArray()
                        StrCopyright = FrmAbout.Label3.Text
                        IntRows = FrmAbout.ListView1.Items.Count
                        FrmAbout.Close()
                    Next
                End Sub
            TimerLoc.Start()
            CallPrivate(FrmMain, "TSMI_Version_Click", FrmMain.TSMI_Version, EventArgs.Empty)      'ヘルプ → バージョン情報
        End Using
        Dim AttrCopyright = GetType(Frm_Main).Assembly.GetCustomAttribute(Of AssemblyCopyrightAttribute)()
        Assert.NotNull(AttrCopyright)
        Assert.Equal(AttrCopyright.Copyright, StrCopyright)
        ' The system-information list is expected to hold nine rows.
        Assert.Equal(9, IntRows)
    End Sub

End Class
