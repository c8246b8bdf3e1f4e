' Runs the main form's start-up: the Load handler sets the program name and system state, offers a
' reset start when Shift is held, stores the command-line arguments, and shows splash messages. It
' then calls Init and Init_Control while layout is suspended. Init finds the data folders, builds
' the PgInfo.xml path, and reads it into ClsPub_PgInfo unless a reset start was chosen. It then
' creates the Xlsx and Picture subfolders. BlnPub_RestStarting is set in Load before Init runs,
' and it decides whether stored settings are read.
Imports System.IO
Imports CsOSIDLibrary.Zenvavex_Class
Imports System.Runtime

Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Any error during loading is reported, and the form still opens with whatever state was
        ' set up before the failure.
        Try
            Application.EnableVisualStyles()
            '-----項目追加-----2020/04/17
            SetSystemLProgramName(CstClsStr_SystemName)
            System_Initialize(CstClsStr_SystemName, True)
            '------------------
            '-----項目追加-----2020/09/03
            SetMsgAppTitleName(CstClsStr_SystemName)
            '------------------

            '-----関数追加-----2021/09/08
            '旧モジュール「Mdl_Main.vb」
            If ((Control.ModifierKeys And Keys.Shift) = Keys.Shift) Then
                'Shiftキーが押されています
                BlnPub_RestStarting = True
                ' Answering No clears the reset flag again, so Init reads saved settings as usual.
                If CYRIBEXMsgBox("全ての設定を初期状態に戻して起動します。" & vbCrLf & "よろしいですか？", MessageBoxButtons.YesNo, CstClsStr_SystemName, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing) = DialogResult.No Then
                    BlnPub_RestStarting = False
                End If
            Else
                BlnPub_RestStarting = False
            End If
            '----------------------------------

            StrPub_PgCommandLineValue = Environment.GetCommandLineArgs
            ' GetCommandLineArgs includes the executable path as its first element, so a run with
            ' no extra arguments gives a count of 1.
            IntPub_PgCommandLineValueCount = StrPub_PgCommandLineValue.GetUpperBound(0) + 1
            IntPub_PgLoaderCheckValue_Minus1 = -1
            IntPub_PgLoaderSetNoValue_01 = 1
            IntPub_PgLoaderSetNoValue_02 = 2
            IntPub_PgLoaderSetNoValue_03 = 3
            IntPub_PgLoaderSetNoValue_04 = 5

            ' End stops the whole application at once, before the splash messages and any
            ' initialization.
            If Fnc_IsRunDebug() = True Then
                End
            End If
            SplashScreen1.SetInitMessage("IMAGE OFF")
            SplashScreen1.SetInitMessage("プログラムの初期データを読み込み中。")
            Fnc_RegInputShow(Now, IntPub_ProgramSerialNo, IntPub_ProgramSerialNoDummy, False, False)
            SplashScreen1.SetInitMessage("IMAGE ON")
            Try
                ' The Finally resumes layout even when Init or Init_Control throws. The rethrow
                ' hands the error to the outer handler's message box.
                Me.SuspendLayout()
                Dim ClsNsdPgSystemClientInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
                Dim SplashScreen_Form As New Zenvavex_Form
                SplashScreen_Form.SetStartPosition(Me, ClsNsdPgSystemClientInfo.Cls_MainWindowState)


                Init()
                Init_Control()
            Catch ex As Exception
                Throw
            Finally
                Me.ResumeLayout()
            End Try
        Catch ex As Exception
            CYRIBEXMsgBox(ex.Message, MessageBoxButtons.OK, CstClsStr_SystemName, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        End Try
    End Sub

    Private Sub Init()
        Try
            ' The background object is created only when none exists, so a repeated Init keeps the
            ' existing instance.
            If Cs_osid_info.zenvavex_Background Is Nothing Then
                Cs_osid_info.zenvavex_Background = New CsOSIDLibrary.Zenvavex_Class.Zenvavex_Background
            End If

            GetSystemClientDataFolder()
            setMainDisposition(False)
            ClsPub_PgInfo.Str_SystemClientDataFolder = GetPgCommonDataFolder(True, Nothing, Nothing, False, Nothing)

            Using Rec_File As New CYRIBEXFile

                'PgInfoファイル名をセットする
                StrPub_PgInfoFileName = Rec_File.AddLastDirectorySeparatorChar(GetPgCommonDataFolder(True, Nothing, Nothing, False, Nothing))
                ' The file name is appended straight onto the folder string returned above.
                StrPub_PgInfoFileName = StrPub_PgInfoFileName & "PgInfo.xml"

            End Using
            'プログラムコンフィグファイル名を復元する
            StrPub_ProgramIniFileName = StrPub_PgInfoFileName
            ' A reset start skips reading PgInfo.xml, so ClsPub_PgInfo keeps the values it already
            ' held.
            If BlnPub_RestStarting = False Then
                '-----項目追加-----2023/10/01
                ReadProgramIni(StrPub_PgInfoFileName, ClsPub_PgInfo.Str_SystemClientDataFolder, ClsPub_PgInfo)
                '------------------
            End If
            '各種フォルダ作成 2019/06/26 start
            '作成したフォルダの参照を追加 2019/07/31
            Using Rec_File As New CYRIBEXFile
                ' Folder-creation errors are caught and discarded here without a message, so a
                ' path field can name a folder that was not created.
                Try
                    Rec_File.CreateFolder(ClsPub_PgInfo.Str_SystemClientDataFolder)
                    Dim Cls_PgInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
                    'Xlsxフォルダ
                    Cls_PgInfo.Str_XlsxFolder = ClsPub_PgInfo.Str_SystemClientDataFolder & System.IO.Path.DirectorySeparatorChar & "Floder_Xlsx"
                    Rec_File.CreateFolder(Cls_PgInfo.Str_XlsxFolder)
                    'Pictureフォルダ
                    Cls_PgInfo.Str_PictureFolder = ClsPub_PgInfo.Str_SystemClientDataFolder & System.IO.Path.DirectorySeparatorChar & "Floder_Picture"
                    Rec_File.CreateFolder(Cls_PgInfo.Str_PictureFolder)

                Catch ex As Exception
                End Try
            End Using
            '各種フォルダ作成 2019/06/26 End

        Catch ex As Exception
            ' Errors are shown and not rethrown, so Load still goes on to Init_Control.
            CYRIBEXMsgBox(ex.Message, MessageBoxButtons.OK, CstClsStr_SystemName, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
        End Try
    End Sub

End Class
