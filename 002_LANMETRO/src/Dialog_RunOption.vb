''' <summary>
''' Dialog for editing run settings held in the shared client info object (ps_Info): ten ordered
''' processing slots, each choosing one of eight operations, plus the CLAHE values, the gamma values
''' and the shape-match mode. Init copies the stored values into the controls, and OK_Button_Click
''' copies them back, using the same slot-to-field mapping. Btn_SettingCheck_Click builds an
''' OSID_Info from the current, unsaved control values and shows it in one FrmSettingCheck window
''' that is reused. While that window is open, any combo or numeric change clicks the button again,
''' so the window follows each edit. FormClosed detaches the row handlers, disposes the rows and
''' closes the check window.
''' </summary>
Public Class Dialog_RunOption
    ''' <summary>
    ''' Holds the ten slot rows built by Init. Position i maps to field Int_RunNo_00(i+1) in Init,
    ''' OK and the check button. It is Nothing before Init and again after FormClosed.
    ''' </summary>
    Private zenvavex_Run_Contents() As Zenvavex_Run_Contents = Nothing
    ''' <summary>
    ''' The single check window. It stays Nothing until the first check click and is reused while
    ''' not disposed. Its being open is what turns on automatic refresh in the change handlers.
    ''' </summary>
    Private fsc As CsOSIDLibrary.FrmSettingCheck = Nothing


    Private Sub Dialog_RunOption_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Init()
        Exit Sub

    End Sub

    Private Sub Init()
        ' Any exception skips the rest of initialisation without a message, so the controls after
        ' the failing step keep their designer values.
        Try

            Dim ps_Info As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            Dim pnl_RunNo As Panel = P_RunNo

            Dim top As Integer = 0

            ' ReDim with upper bound 9 gives ten elements, 0 to 9, matching the ten Case branches
            ' here, in OK_Button_Click and in Btn_SettingCheck_Click. Changing the count means
            ' changing all three Select blocks.
            ReDim zenvavex_Run_Contents(9)

            ' All rows share this one array. An entry's position is the index saved in
            ' Int_RunNo_xxx and passed to OSID_Info, so reordering or inserting names changes what
            ' already saved indices select.
            Dim ary As String() = New String(7) {
                "実行なし",
                "グレースケール",
                "ヒストグラムの平坦化",
                "ヒストグラムの平坦化2",
                "ビット反転",
                "HSVに変換",
                "エッジ処理",
                "ガンマ補正"}

            For i As Integer = 0 To zenvavex_Run_Contents.Length - 1

                zenvavex_Run_Contents(i) = New Zenvavex_Run_Contents()

                Dim title As String = ""
                Dim selectIndex As Integer = 0

                Select Case i
                    Case 0

                        title = "①"
                        selectIndex = ps_Info.Int_RunNo_001

                    Case 1

                        title = "②"
                        selectIndex = ps_Info.Int_RunNo_002

                    Case 2
                        title = "③"
                        selectIndex = ps_Info.Int_RunNo_003

                    Case 3
                        title = "④"
                        selectIndex = ps_Info.Int_RunNo_004

                    Case 4
                        title = "⑤"
                        selectIndex = ps_Info.Int_RunNo_005

                    Case 5
                        title = "⑥"
                        selectIndex = ps_Info.Int_RunNo_006

                    Case 6
                        title = "⑦"
                        selectIndex = ps_Info.Int_RunNo_007

                    Case 7
                        title = "⑧"
                        selectIndex = ps_Info.Int_RunNo_008

                    Case 8
                        title = "⑨"
                        selectIndex = ps_Info.Int_RunNo_009

                    Case 9
                        title = "⑩"
                        selectIndex = ps_Info.Int_RunNo_010

                End Select

                zenvavex_Run_Contents(i).Title = title
                zenvavex_Run_Contents(i).ContentsName = ary
                zenvavex_Run_Contents(i).ContentsIndex = selectIndex

                pnl_RunNo.Controls.Add(zenvavex_Run_Contents(i))

                zenvavex_Run_Contents(i).Left = 0
                ' Rows are stacked with no gap. Each Top is the total height of the rows above it,
                ' so with 30-pixel rows the third row sits at 60.
                zenvavex_Run_Contents(i).Top = top

                zenvavex_Run_Contents(i).SetInitValue()

                ' Lets a slot change refresh an open check window. The handler is removed again in
                ' FormClosed.
                AddHandler zenvavex_Run_Contents(i).Cmb.SelectionChangeCommitted, AddressOf ComboBox_SelectionChangeCommitted

                top += zenvavex_Run_Contents(i).Height

            Next

            ' Clears only the local reference; the panel still holds the rows.
            pnl_RunNo = Nothing

            ' NumericUpDown.Value throws if the stored value is outside Minimum..Maximum, so each
            ' stored value is first brought into the control's range. For example, a saved count
            ' of 0 is shown as NUD_Ganma_002's minimum of 1. These assignments run while fsc is
            ' Nothing, so the ValueChanged handlers do not open a preview.
            NUD_CreateCLAHE_001.Value = ClampToRange(NUD_CreateCLAHE_001, CDec(ps_Info.Dbl_CreateCLAHE_clipLimit))
            NUD_CreateCLAHE_002.Value = ClampToRange(NUD_CreateCLAHE_002, CDec(ps_Info.Dbl_CreateCLAHE_SizeNo))

            NUD_Ganma001.Value = ClampToRange(NUD_Ganma001, CDec(ps_Info.Dbl_GanmaCorrectionValue))
            NUD_Ganma_Min.Value = ClampToRange(NUD_Ganma_Min, CDec(ps_Info.Dbl_GanmaCorrectionValue_Min))
            NUD_Ganma_Max.Value = ClampToRange(NUD_Ganma_Max, CDec(ps_Info.Dbl_GanmaCorrectionValue_Max))
            NUD_Ganma_002.Value = ClampToRange(NUD_Ganma_002, CDec(ps_Info.Int_GanmaCheck_Count))

            ' Items are added in mode order 1, 2, 3, so SelectedIndex is mode minus 1. A saved
            ' mode of 2 selects "I2", and mode 0 gives -1, which leaves nothing selected.
            With Cmb_CheckContents_MatchShapes
                .Items.Add(New Zenvavex_Cmb_Item(1, "I1"))
                .Items.Add(New Zenvavex_Cmb_Item(2, "I2"))
                .Items.Add(New Zenvavex_Cmb_Item(3, "I3"))
                .SelectedIndex = ps_Info.Int_ShapeMatchModes - 1
            End With

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Math.Max raises a value below Minimum, then Math.Min caps it at Maximum. With a range of 1
    ''' to 10, 0 becomes 1, 12 becomes 10 and 5 stays 5. It is Shared, so other code in the assembly
    ''' can call it without a dialog instance.
    ''' </summary>
    Friend Shared Function ClampToRange(nud As NumericUpDown, value As Decimal) As Decimal
        Return Math.Min(Math.Max(value, nud.Minimum), nud.Maximum)
    End Function

    Private Sub ComboBox_SelectionChangeCommitted(sender As Object, e As EventArgs)
        ' Only refreshes a check window that is already open. Before the first check click, or
        ' after the user closes that window, a selection change does nothing here.
        If fsc IsNot Nothing AndAlso fsc.IsDisposed = False Then
            Call Btn_SettingCheck.PerformClick
        End If
    End Sub

    'フォームが閉じたときに発生する
    Private Sub Dialog_RunOption_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Controls.Clear only detaches the rows from the panel, so each row is disposed
            ' explicitly below.
            P_RunNo.Controls.Clear()

            If zenvavex_Run_Contents Is Nothing = False Then

                For i As Integer = 0 To zenvavex_Run_Contents.Length - 1

                    If zenvavex_Run_Contents(i) Is Nothing = False Then
                        Try
                            ' The inner Try keeps a failing RemoveHandler from skipping the
                            ' Dispose of that row.
                            RemoveHandler zenvavex_Run_Contents(i).Cmb.SelectionChangeCommitted, AddressOf ComboBox_SelectionChangeCommitted
                        Catch ex As Exception
                        End Try
                        zenvavex_Run_Contents(i).Dispose()
                        zenvavex_Run_Contents(i) = Nothing
                    End If

                Next

                zenvavex_Run_Contents = Nothing
            End If

            ' The check window is shown without an owner, so it is closed here explicitly rather
            ' than left open after the dialog.
            If fsc Is Nothing = False Then
                fsc.Close()
                fsc.Dispose()
                fsc = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            Dim ps_Info As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            ' The inverse of Init's mapping: slot i is written back to Int_RunNo_00(i+1).
            For i As Integer = 0 To zenvavex_Run_Contents.Length - 1
                Dim selectIndex As Integer = zenvavex_Run_Contents(i).ContentsIndex
                Select Case i

                    Case 0
                        ps_Info.Int_RunNo_001 = selectIndex
                    Case 1
                        ps_Info.Int_RunNo_002 = selectIndex
                    Case 2
                        ps_Info.Int_RunNo_003 = selectIndex
                    Case 3
                        ps_Info.Int_RunNo_004 = selectIndex
                    Case 4
                        ps_Info.Int_RunNo_005 = selectIndex
                    Case 5
                        ps_Info.Int_RunNo_006 = selectIndex
                    Case 6
                        ps_Info.Int_RunNo_007 = selectIndex
                    Case 7
                        ps_Info.Int_RunNo_008 = selectIndex
                    Case 8
                        ps_Info.Int_RunNo_009 = selectIndex
                    Case 9
                        ps_Info.Int_RunNo_010 = selectIndex
                End Select
            Next

            ps_Info.Dbl_CreateCLAHE_clipLimit = CDbl(NUD_CreateCLAHE_001.Value)
            ps_Info.Dbl_CreateCLAHE_SizeNo = CDbl(NUD_CreateCLAHE_002.Value)

            ps_Info.Dbl_GanmaCorrectionValue = CDbl(NUD_Ganma001.Value)
            ps_Info.Dbl_GanmaCorrectionValue_Min = CDbl(NUD_Ganma_Min.Value)
            ps_Info.Dbl_GanmaCorrectionValue_Max = CDbl(NUD_Ganma_Max.Value)
            ps_Info.Int_GanmaCheck_Count = CDbl(NUD_Ganma_002.Value)

            ' Adds 1 to reverse Init's minus 1, so the second item stores mode 2.
            ps_Info.Int_ShapeMatchModes = Cmb_CheckContents_MatchShapes.SelectedIndex + 1

            ' DialogResult is set before Close so a ShowDialog caller sees OK. If any step above
            ' throws, the Catch skips this and the dialog stays open with ps_Info partly updated.
            DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' ps_Info is left unchanged, because only OK_Button_Click writes to it.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ' 設定内容の確認ボタン
    Private Sub Btn_SettingCheck_Click(sender As Object, e As EventArgs) Handles Btn_SettingCheck.Click
        ' A new OSID_Info is filled from the controls, not from ps_Info, so the check window shows
        ' unsaved edits.
        Dim osid_info As New CsOSIDLibrary.OSID_Info

        For i As Integer = 0 To zenvavex_Run_Contents.Length - 1
            Dim selectIndex As Integer = zenvavex_Run_Contents(i).ContentsIndex
            Select Case i

                Case 0
                    osid_info.iRunNo_001 = selectIndex
                Case 1
                    osid_info.iRunNo_002 = selectIndex
                Case 2
                    osid_info.iRunNo_003 = selectIndex
                Case 3
                    osid_info.iRunNo_004 = selectIndex
                Case 4
                    osid_info.iRunNo_005 = selectIndex
                Case 5
                    osid_info.iRunNo_006 = selectIndex
                Case 6
                    osid_info.iRunNo_007 = selectIndex
                Case 7
                    osid_info.iRunNo_008 = selectIndex
                Case 8
                    osid_info.iRunNo_009 = selectIndex
                Case 9
                    osid_info.iRunNo_010 = selectIndex
            End Select
        Next

        osid_info.dCreateCLAHE_clipLimit = CDbl(NUD_CreateCLAHE_001.Value)
        osid_info.dCreateCLAHE_SizeNo = CDbl(NUD_CreateCLAHE_002.Value)

        osid_info.dGanmaCorrectionValue = CDbl(NUD_Ganma001.Value)
        osid_info.dGanmaCorrectionValue_Min = CDbl(NUD_Ganma_Min.Value)
        osid_info.dGanmaCorrectionValue_Max = CDbl(NUD_Ganma_Max.Value)
        osid_info.iGanmaCheck_Count = CInt(NUD_Ganma_002.Value)

        ' A window the user has closed is disposed and can't be shown again, so it is dropped and
        ' a new one is created below.
        If fsc IsNot Nothing Then
            If fsc.IsDisposed = True Then
                fsc = Nothing
            End If
        End If

        If fsc Is Nothing Then
            fsc = New CsOSIDLibrary.FrmSettingCheck
        End If

        ' Assigned before Show, so the window has the current values whether it is new or reused.
        fsc.osid_info = osid_info
        fsc.Show()
    End Sub

    ' ヒストグラムの平坦化のオプションの値が変更が行われた時
    Private Sub NUD_CreateCLAHE_001_ValueChanged(sender As Object, e As EventArgs) Handles NUD_CreateCLAHE_001.ValueChanged
        ' Same rule as the combo handler: refresh only an open check window. Init's assignments
        ' run while fsc is Nothing, so they never open it.
        If fsc IsNot Nothing AndAlso fsc.IsDisposed = False Then
            Call Btn_SettingCheck.PerformClick
        End If
    End Sub

    ' ヒストグラムの平坦化のオプションの値が変更が行われた時
    Private Sub NUD_CreateCLAHE_002_ValueChanged(sender As Object, e As EventArgs) Handles NUD_CreateCLAHE_002.ValueChanged
        ' Changing the second CLAHE value also refreshes only an open window, the same as the
        ' first.
        If fsc IsNot Nothing AndAlso fsc.IsDisposed = False Then
            Call Btn_SettingCheck.PerformClick
        End If
    End Sub

    Private Sub NUD_Ganma001_ValueChanged(sender As Object, e As EventArgs) Handles NUD_Ganma001.ValueChanged
        ' The gamma value follows the same rule: no window is opened, but an open one is
        ' refreshed.
        If fsc IsNot Nothing AndAlso fsc.IsDisposed = False Then
            Call Btn_SettingCheck.PerformClick
        End If
    End Sub

    ''' <summary>
    ''' One handler covers all three remaining gamma controls, with the same rule as the other
    ''' handlers.
    ''' </summary>
    Private Sub NUD_ValueChanged(sender As Object, e As EventArgs) Handles NUD_Ganma_Min.ValueChanged, NUD_Ganma_Max.ValueChanged, NUD_Ganma_002.ValueChanged
        If fsc IsNot Nothing AndAlso fsc.IsDisposed = False Then
            Call Btn_SettingCheck.PerformClick
        End If
    End Sub

    ''' <summary>
    ''' An item for the shape-match combo box. ToString returns _Text, which the ComboBox uses as
    ''' each item's display text. Selection is stored by SelectedIndex, not by _Value.
    ''' </summary>
    Public Class Zenvavex_Cmb_Item
        Public _Text As String
        Public _Value As Integer

        Public Sub New(value As Integer, text As String)
            _Value = value
            _Text = text
        End Sub

        Public Overrides Function ToString() As String
            Return _Text
        End Function
    End Class

End Class
