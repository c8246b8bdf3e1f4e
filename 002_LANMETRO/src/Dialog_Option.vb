' Options dialog that copies the shared client settings into its controls on load and writes them
' back only when OK is pressed. SetControl does both jobs: SetControl(True) fills the controls,
' and SetControl(False) saves them, so the two branches must be kept in step. Handlers for the
' picture-extraction controls re-apply enable rules and show a one-time notice that these settings
' only affect later runs. Bln_Start keeps that notice quiet while Load is filling the controls.
' CallSStyle must be set before the form loads, because Load reads it to decide which tabs stay.
Option Explicit On
Option Strict On

Imports System.Text

Public Class Dialog_Option

#Region "型定義"
    ''' <summary>
    ''' Chooses the tab layout. Style_ViewResult keeps only the list-display tab; Style_Main keeps
    ''' every tab.
    ''' </summary>
    Public Enum CallSourceStyle
        Style_Main = 0
        Style_ViewResult = 1
    End Enum

#If False Then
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
#End If

#End Region
#Region "変数定義"

    ''' <summary>
    ''' Stays False until Load has finished SetControl(True), so change events raised while controls
    ''' are being filled do not show the notice.
    ''' </summary>
    Dim Bln_Start As Boolean = False

    ''' <summary>
    ''' Set after the notice is shown once. Load resets it, so the notice appears at most once each
    ''' time the dialog is loaded.
    ''' </summary>
    Dim Bln_MsgChangeExtractionCondition As Boolean = False

    Dim Int_CallSourceStyle As CallSourceStyle = CallSourceStyle.Style_Main

    ''' <summary>
    ''' Read only inside SetControl(True), so a value assigned after Load has no effect on the tabs.
    ''' </summary>
    Friend Property CallSStyle As CallSourceStyle
        Get
            Return Int_CallSourceStyle
        End Get
        Set(value As CallSourceStyle)
            Int_CallSourceStyle = value
        End Set
    End Property

#End Region

#Region "フォームロード処理"

    ''' <summary>
    ''' The order matters: clear the notice flag, fill the controls, and only then set Bln_Start, so
    ''' that events fired during filling stay silent.
    ''' </summary>
    Private Sub Dialog_Option_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Bln_MsgChangeExtractionCondition = False
            Call SetControl(True)
            Bln_Start = True

        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' True copies settings into the controls and False copies controls into the settings. Any
    ''' exception is caught and dropped, so the steps after the one that fails are skipped.
    ''' </summary>
    Private Sub SetControl(BlnVal_Set As Boolean)

        Try

            Dim CYRIBEXPgCliantCls As ClsSystemMain.CYRIBEXPgSystemCliantInfo = ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo

            If BlnVal_Set = True Then

                ' 0 checks the first radio and any other value checks the second. Saving writes 0
                ' or 1, so a stored 5 comes back as 1 after OK.
                If CYRIBEXPgCliantCls.Int_GetPictureStyle = 0 Then
                    RB_GetPicture_01.Checked = True
                Else
                    RB_GetPicture_02.Checked = True
                End If

                Chk_GetPicture_Width.Checked = CYRIBEXPgCliantCls.Bln_GetPictureStyle_Width
                ' NumericUpDown.Value throws for values outside Minimum–Maximum (0–9999 here), so
                ' each stored value is first brought into the control's range.
                NUD_GetPicture_Width.Value = Dialog_RunOption.ClampToRange(NUD_GetPicture_Width, CDec(CYRIBEXPgCliantCls.Int_GetPictureStyle_Width))

                Chk_GetPicture_Height.Checked = CYRIBEXPgCliantCls.Bln_GetPictureStyle_Height
                NUD_GetPicture_Height.Value = Dialog_RunOption.ClampToRange(NUD_GetPicture_Height, CDec(CYRIBEXPgCliantCls.Int_GetPictureStyle_Height))

                NUD_MainDisp_001.Value = Dialog_RunOption.ClampToRange(NUD_MainDisp_001, CDec(CYRIBEXPgCliantCls.Dbl_MainDisp_CheckValue))

                ' Only 0 and 1 check a radio. A stored 2 leaves both unchecked, and on save the
                ' unchecked RB_ListDisp_01_01 makes it 1.
                Dim IntLp As Integer = CYRIBEXPgCliantCls.Int_ListDisp_DispData

                Select Case IntLp
                    Case 0
                        RB_ListDisp_01_01.Checked = True
                    Case 1
                        RB_ListDisp_01_02.Checked = True
                End Select

                NUD_ListDisp_01_02.Value = Dialog_RunOption.ClampToRange(NUD_ListDisp_01_02, CDec(CYRIBEXPgCliantCls.Dbl_ListDisp_CheckValue))

                Chk_ListDisp_02.Checked = CYRIBEXPgCliantCls.Bln_SelectColorRed_Value0
                NUD_ListDisp_02.Value = Dialog_RunOption.ClampToRange(NUD_ListDisp_02, CDec(CYRIBEXPgCliantCls.Dbl_SelectColorRed_Value0))

                Chk_ListDisp_03.Checked = CYRIBEXPgCliantCls.Bln_SelectColorYellow_Value
                NUD_ListDisp_03.Value = Dialog_RunOption.ClampToRange(NUD_ListDisp_03, CDec(CYRIBEXPgCliantCls.Dbl_SelectColorYellow_Value))

                ' Called directly because setting Checked to a value it already has raises no
                ' CheckedChanged, so the enable state would otherwise not be applied.
                Call setEnabled_ExtractionCondition()

                With Cmb_Encode

                    .Items.Clear()

                    Dim IntLpSelected As Integer = -1
                    Dim IntLpAddIndex As Integer = -1

                    ' Registers the code-page encoding provider so that code pages outside the
                    ' runtime's built-in set can be listed and created by GetEncoding.
                    Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)

                    Dim Ctext_Infos As EncodingInfo() = Encoding.GetEncodings()

                    For Each tmp_Info In Ctext_Infos

                        Dim EncodeVal As Encoding = tmp_Info.GetEncoding()

                        Dim addItem As CYRIBEXClass.CYRIBEX_EncodeInfo = New CYRIBEXClass.CYRIBEX_EncodeInfo(
                            EncodeVal.EncodingName,
                            EncodeVal
                            )

                        ' Items.Add returns the index of the new item, which is kept as the
                        ' candidate selection.
                        IntLpAddIndex = .Items.Add(addItem)

                        ' The first entry whose code page matches wins. Later entries with the
                        ' same code page are ignored.
                        If IntLpSelected = -1 Then
                            If addItem.Encode.CodePage = CYRIBEXPgCliantCls.Int_CsvEncodeing Then
                                IntLpSelected = IntLpAddIndex
                            End If
                        End If

                    Next

                    If IntLpSelected <> -1 Then
                        .SelectedIndex = IntLpSelected
                    End If

                End With

                With Cmb_Special_004

                    .Items.Clear()
                    Dim IntLpSelected As Integer = -1

                    ' Ten fixed choices. The stored value is the index 0–9, and each label is
                    ' (8×(index+1))², so index 3 shows 32² = 1024.
                    For IntLp = 0 To 9

                        Dim StrName As String = ""
                        Dim StrVal As Integer = 0

                        Select Case IntLp
                            Case 0
                                StrVal = 0
                                StrName = "64"
                            Case 1
                                StrVal = 1
                                StrName = "256"
                            Case 2
                                StrVal = 2
                                StrName = "576"
                            Case 3
                                StrVal = 3
                                StrName = "1024"
                            Case 4
                                StrVal = 4
                                StrName = "1600"
                            Case 5
                                StrVal = 5
                                StrName = "2304"
                            Case 6
                                StrVal = 6
                                StrName = "3136"
                            Case 7
                                StrVal = 7
                                StrName = "4096"
                            Case 8
                                StrVal = 8
                                StrName = "5184"
                            Case 9
                                StrVal = 9
                                StrName = "6400"
                        End Select

                        Dim addItem As NSDPG_Main.CYRIBEX_IntInfo = New NSDPG_Main.CYRIBEX_IntInfo(StrName, StrVal)
                        .Items.Add(addItem)

                        If IntLpSelected = -1 Then
                            ' Using IntLp as the selection works because the list was cleared, so
                            ' the item index equals the loop index, which also equals StrVal.
                            If StrVal = CYRIBEXPgCliantCls.Int_ResizeGridCount Then
                                IntLpSelected = IntLp
                            End If
                        End If
                    Next

                    ' An unknown stored value falls back to the first item ("64"), and pressing OK
                    ' then saves 0.
                    If IntLpSelected = -1 Then
                        IntLpSelected = 0
                    End If

                    If IntLpSelected <> -1 Then
                        .SelectedIndex = IntLpSelected
                    End If

                End With

                With Cmb_Special_007

                    .Items.Clear()
                    Dim IntLpSelected As Integer = -1

                    ' Three analysis modes whose stored value equals their index: horizontal and
                    ' vertical, horizontal only, and vertical only. An unknown stored value falls
                    ' back to index 0, as above.
                    For IntLp = 0 To 2

                        Dim StrName As String = ""
                        Dim StrVal As Integer = IntLp

                        Select Case IntLp
                            Case 0
                                StrName = "水平垂直解析"
                            Case 1
                                StrName = "水平解析"
                            Case 2
                                StrName = "垂直解析"
                        End Select

                        Dim addItem As NSDPG_Main.CYRIBEX_IntInfo = New NSDPG_Main.CYRIBEX_IntInfo(StrName, StrVal)
                        .Items.Add(addItem)

                        If IntLpSelected = -1 Then
                            If StrVal = CYRIBEXPgCliantCls.Int_AnalysisNo Then
                                IntLpSelected = IntLp
                            End If
                        End If
                    Next

                    If IntLpSelected = -1 Then
                        IntLpSelected = 0
                    End If

                    If IntLpSelected <> -1 Then
                        .SelectedIndex = IntLpSelected
                    End If

                End With

                ' For the result view, the list tab is selected and every other page is removed.
                ' The loop walks a copy of TabPages, because removing from the collection while
                ' enumerating it directly would break the enumerator.
                Select Case Int_CallSourceStyle
                    Case CallSourceStyle.Style_ViewResult

                        TabControl1.SelectedTab = TP_ListDisp
                        For Each tmp_tabCtl As TabPage In New ArrayList(TabControl1.TabPages)

                            Dim StrName As String = tmp_tabCtl.Name

                            Select Case StrName
                                Case "TP_ListDisp"
                                Case Else
                                    TabControl1.TabPages.Remove(tmp_tabCtl)
                            End Select
                        Next
                End Select


            Else

                ' Save branch: each setting gets the control's current value, mirroring the load
                ' branch above.
                If RB_GetPicture_01.Checked = True Then
                    CYRIBEXPgCliantCls.Int_GetPictureStyle = 0
                Else
                    CYRIBEXPgCliantCls.Int_GetPictureStyle = 1
                End If

                CYRIBEXPgCliantCls.Bln_GetPictureStyle_Width = Chk_GetPicture_Width.Checked
                ' CInt rounds a Decimal to the nearest integer, with halves going to the even
                ' neighbour, so 2.5 is stored as 2 and 3.5 as 4.
                CYRIBEXPgCliantCls.Int_GetPictureStyle_Width = CInt(NUD_GetPicture_Width.Value)

                CYRIBEXPgCliantCls.Bln_GetPictureStyle_Height = Chk_GetPicture_Height.Checked
                CYRIBEXPgCliantCls.Int_GetPictureStyle_Height = CInt(NUD_GetPicture_Height.Value)

                CYRIBEXPgCliantCls.Dbl_MainDisp_CheckValue = CDbl(NUD_MainDisp_001.Value)

                If RB_ListDisp_01_01.Checked = True Then
                    CYRIBEXPgCliantCls.Int_ListDisp_DispData = 0
                Else
                    CYRIBEXPgCliantCls.Int_ListDisp_DispData = 1
                End If

                CYRIBEXPgCliantCls.Dbl_ListDisp_CheckValue = CDbl(NUD_ListDisp_01_02.Value)


                CYRIBEXPgCliantCls.Bln_SelectColorRed_Value0 = Chk_ListDisp_02.Checked
                CYRIBEXPgCliantCls.Dbl_SelectColorRed_Value0 = CDbl(NUD_ListDisp_02.Value)

                CYRIBEXPgCliantCls.Bln_SelectColorYellow_Value = Chk_ListDisp_03.Checked
                CYRIBEXPgCliantCls.Dbl_SelectColorYellow_Value = CDbl(NUD_ListDisp_03.Value)

                With Cmb_Encode
                    ' The Encoding object is stored first and the code page is derived from it, so
                    ' both settings always agree. Loading matches on the code page. With no
                    ' selection (a stored code page that is not listed) both are kept as they are.
                    If .SelectedIndex <> -1 Then
                        CYRIBEXPgCliantCls.Enc_CsvEncodeing = (CType(.Items.Item(.SelectedIndex), CYRIBEXClass.CYRIBEX_EncodeInfo)).Encode
                        CYRIBEXPgCliantCls.Int_CsvEncodeing = CYRIBEXPgCliantCls.Enc_CsvEncodeing.CodePage
                    End If
                End With

                ' Load selects an item in this combo for every stored value, so SelectedIndex
                ' points at a valid item here.
                With Cmb_Special_004
                    CYRIBEXPgCliantCls.Int_ResizeGridCount = (CType(.Items.Item(.SelectedIndex), NSDPG_Main.CYRIBEX_IntInfo)).Value
                End With

                With Cmb_Special_007
                    CYRIBEXPgCliantCls.Int_AnalysisNo = (CType(.Items.Item(.SelectedIndex), NSDPG_Main.CYRIBEX_IntInfo)).Value
                End With

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Switching radios raises CheckedChanged on both buttons, one unchecking and one checking. The
    ''' notice flag keeps the message to a single showing.
    ''' </summary>
    Private Sub RB_GetPicture_CheckedChanged(sender As Object, e As EventArgs) Handles RB_GetPicture_02.CheckedChanged, RB_GetPicture_01.CheckedChanged

        Call setEnabled_ExtractionCondition()
        Call MsgChangeExtractionCondition()

    End Sub

    ''' <summary>
    ''' Toggling a checkbox changes whether its numeric box is enabled, so the enable rules are
    ''' re-applied before the notice.
    ''' </summary>
    Private Sub Chk_GetPicture_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GetPicture_Width.CheckedChanged, Chk_GetPicture_Height.CheckedChanged

        Call setEnabled_ExtractionCondition()
        Call MsgChangeExtractionCondition()

    End Sub

    ''' <summary>
    ''' Changing a value does not affect enabling, so only the notice is triggered.
    ''' </summary>
    Private Sub NUD_GetPicture_ValueChanged(sender As Object, e As EventArgs) Handles NUD_GetPicture_Width.ValueChanged, NUD_GetPicture_Height.ValueChanged

        Call MsgChangeExtractionCondition()

    End Sub

    ''' <summary>
    ''' With the first radio checked, both checkboxes, numeric boxes and labels are disabled.
    ''' Otherwise the checkboxes are enabled, and each numeric box and its label follow their own
    ''' checkbox.
    ''' </summary>
    Private Sub setEnabled_ExtractionCondition()

        Dim BlnWidthActive As Boolean = False
        Dim BlnHeightActive As Boolean = False

        Dim BlnWidthNUDActive As Boolean = False
        Dim BlnHeightNUDActive As Boolean = False


        If RB_GetPicture_01.Checked = True Then

            BlnWidthActive = False
            BlnHeightActive = False

            BlnWidthNUDActive = False
            BlnHeightNUDActive = False
        Else

            BlnWidthActive = True
            BlnHeightActive = True

            BlnWidthNUDActive = Chk_GetPicture_Width.Checked
            BlnHeightNUDActive = Chk_GetPicture_Height.Checked

        End If

        Chk_GetPicture_Width.Enabled = BlnWidthActive
        NUD_GetPicture_Width.Enabled = BlnWidthNUDActive
        Lbl_GetPicture_Width.Enabled = BlnWidthNUDActive

        Chk_GetPicture_Height.Enabled = BlnHeightActive
        NUD_GetPicture_Height.Enabled = BlnHeightNUDActive
        Lbl_GetPicture_Height.Enabled = BlnHeightNUDActive

    End Sub

    ''' <summary>
    ''' Shows the notice only after loading has finished and only the first time a change is made in
    ''' this session. The message says the change applies only to the next run, not to results
    ''' already produced.
    ''' </summary>
    Private Sub MsgChangeExtractionCondition()

        If Bln_Start = True Then

            If Bln_MsgChangeExtractionCondition = False Then

                Bln_MsgChangeExtractionCondition = True

                Dim StrMsg As String = "調査実行時の条件なので、すでに調査した結果には反映されません。" & vbCrLf &
                    "再度調査を実行してください。"

                CYRIBEXMsgBox(StrMsg, MessageBoxButtons.OK, Nothing, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
            End If
        End If

    End Sub

    Private Sub RB_ListDisp_01_CheckedChanged(sender As Object, e As EventArgs) Handles RB_ListDisp_01_02.CheckedChanged, RB_ListDisp_01_01.CheckedChanged

        Call setEnabled_ListDisp()

    End Sub

    ''' <summary>
    ''' The threshold box and its label are enabled only while the second list-display radio is
    ''' checked.
    ''' </summary>
    Private Sub setEnabled_ListDisp()

        Dim BlnNUDActive As Boolean = False

        If RB_ListDisp_01_02.Checked = True Then
            BlnNUDActive = True
        End If

        NUD_ListDisp_01_02.Enabled = BlnNUDActive
        Lbl_ListDisp_01_02.Enabled = BlnNUDActive

    End Sub

    ''' <summary>
    ''' The settings are written back before the dialog closes, so the caller sees the updated
    ''' values as soon as ShowDialog returns OK.
    ''' </summary>
    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK

        Call SetControl(False)

        Me.Close()

    End Sub

    ''' <summary>
    ''' Nothing is written back, so any edits made in the controls are discarded and the settings
    ''' keep their earlier values.
    ''' </summary>
    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

        Me.Close()

    End Sub

End Class
