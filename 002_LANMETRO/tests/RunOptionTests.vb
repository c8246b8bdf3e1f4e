Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 実行処理オプション（Dialog_RunOption）：OK が設定に書く値と、「設定内容の確認」のプレビュー（FrmSettingCheck）が
''' 画面の値の処理を順に示し、値を変えると追従すること。設定は試験の間だけ新しいものに替える。
''' </summary>
Public Class RunOptionTests

    <Fact>
    Public Sub OK_WritesTheStepsAndOptionsToTheSettings()
        ' The shared settings are swapped for a fresh object so the dialog writes into ClsInfo.
        ' Finally puts the original back even when an assert fails.
        Dim ClsSaved As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        Dim ClsInfo As New ClsSystemMain.CYRIBEXPgSystemCliantInfo
        ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = ClsInfo
        Try
            Using DlgRun As New Dialog_RunOption
                ' Show runs the dialog's Load, which fills the controls from the settings before
                ' the test changes them.
                DlgRun.Show()
                ' Row index i is stored in Int_RunNo_(i+1). Row 0 is left as loaded, which is
                ' expected to be grey scale, and row 9 is expected to be RUN_NOTHING.
                Row(DlgRun, 1).Cmb.SelectedIndex = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_CreateCLAHE
                Row(DlgRun, 2).Cmb.SelectedIndex = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_Ganma
                DlgRun.NUD_CreateCLAHE_001.Value = 10
                DlgRun.NUD_CreateCLAHE_002.Value = 4
                DlgRun.NUD_Ganma_Min.Value = 0.5D
                DlgRun.NUD_Ganma_Max.Value = 1.5D
                DlgRun.NUD_Ganma_002.Value = 3
                ' The match-mode combo index is stored plus one, so index 2 is written as 3.
                DlgRun.Cmb_CheckContents_MatchShapes.SelectedIndex = 2

                DlgRun.OK_Button.PerformClick()

                Assert.Equal(DialogResult.OK, DlgRun.DialogResult)
            End Using
            Assert.Equal(ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_GLAY_SCALE, ClsInfo.Int_RunNo_001)
            Assert.Equal(ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_CreateCLAHE, ClsInfo.Int_RunNo_002)
            Assert.Equal(ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_Ganma, ClsInfo.Int_RunNo_003)
            Assert.Equal(ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_NOTHING, ClsInfo.Int_RunNo_010)
            Assert.Equal(10.0, ClsInfo.Dbl_CreateCLAHE_clipLimit)
            Assert.Equal(4.0, ClsInfo.Dbl_CreateCLAHE_SizeNo)
            Assert.Equal(0.5, ClsInfo.Dbl_GanmaCorrectionValue_Min)
            Assert.Equal(1.5, ClsInfo.Dbl_GanmaCorrectionValue_Max)
            Assert.Equal(3.0, ClsInfo.Int_GanmaCheck_Count)
            Assert.Equal(3, ClsInfo.Int_ShapeMatchModes)
        Finally
            ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = ClsSaved
        End Try
    End Sub

    <Fact>
    Public Sub OK_AfterAStoredValueOutOfRange_KeepsTheOtherSettings()
        Dim ClsSaved As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        ' The stored mode 2 shows as combo index 1 and must be written back as 2. The count of 0
        ' is below the control's minimum.
        Dim ClsInfo As New ClsSystemMain.CYRIBEXPgSystemCliantInfo With {.Int_GanmaCheck_Count = 0, .Int_ShapeMatchModes = 2}
        ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = ClsInfo
        Try
            Using DlgRun As New Dialog_RunOption
                DlgRun.Show()
                DlgRun.OK_Button.PerformClick()
            End Using
            ' 0 は回数の最小値 1 になり、その後の照合モードも読まれて書き戻される
            Assert.Equal(1.0, ClsInfo.Int_GanmaCheck_Count)
            Assert.Equal(2, ClsInfo.Int_ShapeMatchModes)
        Finally
            ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = ClsSaved
        End Try
    End Sub

    <Fact>
    Public Sub Options_WithAStoredCodePageNotListed_StillSaveTheGridAndAnalysis()
        Dim ClsSaved As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        ' Code page 1 is not in the encoding list, so the combo shows nothing selected (-1). OK
        ' must still save the other values and keep 1.
        Dim ClsInfo As New ClsSystemMain.CYRIBEXPgSystemCliantInfo With {.Int_CsvEncodeing = 1}
        ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = ClsInfo
        Try
            Using DlgOption As New Dialog_Option
                DlgOption.CallSStyle = Dialog_Option.CallSourceStyle.Style_Main
                DlgOption.Show()
                Assert.Equal(-1, DlgOption.Cmb_Encode.SelectedIndex)
                ' These two combos are stored without an offset, unlike the match modes: index 3
                ' is stored as 3 and index 2 as 2.
                DlgOption.Cmb_Special_004.SelectedIndex = 3
                DlgOption.Cmb_Special_007.SelectedIndex = 2
                DlgOption.OK_Button.PerformClick()
            End Using
            Assert.Equal(3, ClsInfo.Int_ResizeGridCount)
            Assert.Equal(2, ClsInfo.Int_AnalysisNo)
            Assert.Equal(1, ClsInfo.Int_CsvEncodeing)
        Finally
            ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = ClsSaved
        End Try
    End Sub

    <Fact>
    Public Sub SettingCheck_ShowsTheDialogsSteps_AndFollowsAChangedValue()
        Dim ClsSaved As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = New ClsSystemMain.CYRIBEXPgSystemCliantInfo
        Try
            Using DlgRun As New Dialog_RunOption
                DlgRun.Show()
                ' Only rows 2 and 4 are set, so the preview lists row 0's default, then ③ and ⑤.
                ' The circled number is the row position plus one, and the rows left empty (1 and
                ' 3) are skipped.
                Row(DlgRun, 2).Cmb.SelectedIndex = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_BitwiseNot
                Row(DlgRun, 4).Cmb.SelectedIndex = ClsSystemMain.PG_CHECK_CONTENTS_RUN_NO.RUN_Ganma
                DlgRun.NUD_Ganma_Max.Value = 1.5D

                DlgRun.Btn_SettingCheck.PerformClick()

                ' The preview form is held in the dialog's private field "fsc".
                Dim FrmCheck As CsOSIDLibrary.FrmSettingCheck = GetType(Dialog_RunOption).GetField("fsc", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(DlgRun)
                Assert.True(FrmCheck.Visible, "preview visible")
                Assert.Equal(New String() {"サンプル画像", "①グレースケール", "③ビット反転", "⑤ガンマ補正 (1.5)"}, StepTitles(FrmCheck))

                ' 開いている間は値を変えるとプレビューが作り直される
                DlgRun.NUD_Ganma_Max.Value = 2.5D
                ' The gamma title shows the maximum value, so the change from 1.5 to 2.5 must
                ' appear in the rebuilt preview.
                Assert.Equal("⑤ガンマ補正 (2.5)", StepTitles(FrmCheck).Last())

                DlgRun.Close()
                ' Closing the dialog must dispose the preview it opened.
                Assert.True(FrmCheck.IsDisposed, "preview disposed")
            End Using
        Finally
            ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo = ClsSaved
        End Try
    End Sub

    ''' <summary>①～⑩の行（P_RunNo に並べた順）</summary>
    Private Shared Function Row(ByVal DlgVal As Dialog_RunOption, ByVal IntVal_Index As Integer) As Zenvavex_Run_Contents
        ' P_RunNo's controls are in row order, so index 0 is ①.
        Return DirectCast(DlgVal.P_RunNo.Controls(IntVal_Index), Zenvavex_Run_Contents)
    End Function

    ''' <summary>プレビューの画像ごとの見出し（表示順）</summary>
    Private Shared Function StepTitles(ByVal FrmVal As Form) As String()
        ' This is a breadth-first walk over the control tree. Any control holding a PictureBox
        ' supplies its one Label as a title, and Single() fails if that control has no label or
        ' more than one.
        Dim StrTitles As New List(Of String)
        Dim ListPanels As New List(Of Control)
        ListPanels.Add(FrmVal)
        Do While ListPanels.Count > 0
            Dim CtlOne As Control = ListPanels(0)
            ListPanels.RemoveAt(0)
            If CtlOne.Controls.OfType(Of PictureBox)().Any() Then
                StrTitles.Add(CtlOne.Controls.OfType(Of Label)().Single().Text)
            End If
            ListPanels.AddRange(CtlOne.Controls.Cast(Of Control)())
        Loop
        Return StrTitles.ToArray()
    End Function

End Class
