' Menu handlers on the result view turn each group of ToolStripMenuItems into a radio-style
' choice. The clicked item is checked, its siblings are unchecked, and an integer setting field of
' the form is set according to which item was clicked. A prompt edits the histogram threshold, and
' clicking the View menu refreshes that item's caption so it shows the stored value. Nested helper
' classes hold combo-box entries, picture-list display state and arguments for adding a list item.
' The enums and delegate types give shared names and signatures to the rest of the form.
Imports CsOSIDLibrary

Partial Public Class Frm_ViewResult
    Inherits Form

    ''' <summary>
    ''' Both items of the color/grayscale group share this handler. Looping over the pair and
    ''' comparing each by reference with sender leaves exactly one of them checked.
    ''' Int_ColorGrayScaleStyle becomes 0 for RGBToolStripMenuItem and 1 for
    ''' ITURRecBT601ToolStripMenuItem.
    ''' </summary>
    Private Sub RGBToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RGBToolStripMenuItem.Click, ITURRecBT601ToolStripMenuItem.Click
        If True Then
            Dim TSMI_ As ToolStripMenuItem
            For Each TSMI_ In {RGBToolStripMenuItem, ITURRecBT601ToolStripMenuItem}
                If sender Is TSMI_ Then
                    TSMI_.CheckState = CheckState.Checked
                    If TSMI_.Equals(RGBToolStripMenuItem) Then
                        Int_ColorGrayScaleStyle = 0
                    Else
                        Int_ColorGrayScaleStyle = 1
                    End If
                Else
                    TSMI_.CheckState = CheckState.Unchecked
                End If
            Next
        End If
    End Sub


    Private Sub ZoomToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ZoomToolStripMenuItem.Click
        If True Then
            ' Copies whatever Checked state the item has when Click fires into Bln_ZoomPicture;
            ' this handler does not toggle the check mark itself.
            Bln_ZoomPicture = ZoomToolStripMenuItem.Checked
        End If
    End Sub

    ''' <summary>
    ''' Nine shrink items share this handler, and the check mark moves to the clicked one.
    ''' Int_ResizeStyle takes -1 for the _0_1 item and the suffix digit for the others, so clicking
    ''' ShrinkToolStripMenuItem_3 stores 3.
    ''' </summary>
    Private Sub ShrinkToolStripMenuItem_0_1_Click(sender As Object, e As EventArgs) Handles ShrinkToolStripMenuItem_0_1.Click, ShrinkToolStripMenuItem_0.Click, ShrinkToolStripMenuItem_1.Click, ShrinkToolStripMenuItem_2.Click, ShrinkToolStripMenuItem_3.Click, ShrinkToolStripMenuItem_4.Click, ShrinkToolStripMenuItem_5.Click, ShrinkToolStripMenuItem_6.Click, ShrinkToolStripMenuItem_7.Click
        If True Then
            Dim TSMI_ As ToolStripMenuItem
            For Each TSMI_ In {
                ShrinkToolStripMenuItem_0_1,
                ShrinkToolStripMenuItem_0,
                ShrinkToolStripMenuItem_1,
                ShrinkToolStripMenuItem_2,
                ShrinkToolStripMenuItem_3,
                ShrinkToolStripMenuItem_4,
                ShrinkToolStripMenuItem_5,
                ShrinkToolStripMenuItem_6,
                ShrinkToolStripMenuItem_7
            }
                If sender Is TSMI_ Then
                    TSMI_.CheckState = CheckState.Checked
                    ' The ElseIf chain has to name every item in the array above. An item without
                    ' its own branch would still receive the check mark but would leave
                    ' Int_ResizeStyle at its previous value.
                    If TSMI_.Equals(ShrinkToolStripMenuItem_0_1) Then
                        Int_ResizeStyle = -1
                    ElseIf TSMI_.Equals(ShrinkToolStripMenuItem_0) Then
                        Int_ResizeStyle = 0
                    ElseIf TSMI_.Equals(ShrinkToolStripMenuItem_1) Then
                        Int_ResizeStyle = 1
                    ElseIf TSMI_.Equals(ShrinkToolStripMenuItem_2) Then
                        Int_ResizeStyle = 2
                    ElseIf TSMI_.Equals(ShrinkToolStripMenuItem_3) Then
                        Int_ResizeStyle = 3
                    ElseIf TSMI_.Equals(ShrinkToolStripMenuItem_4) Then
                        Int_ResizeStyle = 4
                    ElseIf TSMI_.Equals(ShrinkToolStripMenuItem_5) Then
                        Int_ResizeStyle = 5
                    ElseIf TSMI_.Equals(ShrinkToolStripMenuItem_6) Then
                        Int_ResizeStyle = 6
                    ElseIf TSMI_.Equals(ShrinkToolStripMenuItem_7) Then
                        Int_ResizeStyle = 7
                    End If
                Else
                    TSMI_.CheckState = CheckState.Unchecked
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fifteen grid-size items share this handler and are kept mutually exclusive by the same loop:
    ''' the sender is checked and every other entry is unchecked.
    ''' </summary>
    Private Sub ResizeGridToolStripMenuItem_8_8_Click(sender As Object, e As EventArgs) Handles ResizeGridToolStripMenuItem_8_8.Click, ResizeGridToolStripMenuItem_9_9.Click, ResizeGridToolStripMenuItem_10_10.Click, ResizeGridToolStripMenuItem_11_11.Click, ResizeGridToolStripMenuItem_12_12.Click, ResizeGridToolStripMenuItem_13_13.Click, ResizeGridToolStripMenuItem_14_14.Click, ResizeGridToolStripMenuItem_15_15.Click, ResizeGridToolStripMenuItem_16_16.Click, ResizeGridToolStripMenuItem_32_32.Click, ResizeGridToolStripMenuItem_48_48.Click, ResizeGridToolStripMenuItem_64_64.Click, ResizeGridToolStripMenuItem_80_80.Click, ResizeGridToolStripMenuItem_96_96.Click, ResizeGridToolStripMenuItem_112_112.Click
        If True Then
            Dim TSMI_ As ToolStripMenuItem
            For Each TSMI_ In {
                ResizeGridToolStripMenuItem_8_8,
                ResizeGridToolStripMenuItem_9_9,
                ResizeGridToolStripMenuItem_10_10,
                ResizeGridToolStripMenuItem_11_11,
                ResizeGridToolStripMenuItem_12_12,
                ResizeGridToolStripMenuItem_13_13,
                ResizeGridToolStripMenuItem_14_14,
                ResizeGridToolStripMenuItem_15_15,
                ResizeGridToolStripMenuItem_16_16,
                ResizeGridToolStripMenuItem_32_32,
                ResizeGridToolStripMenuItem_48_48,
                ResizeGridToolStripMenuItem_64_64,
                ResizeGridToolStripMenuItem_80_80,
                ResizeGridToolStripMenuItem_96_96,
                ResizeGridToolStripMenuItem_112_112
            }
                If sender Is TSMI_ Then
                    TSMI_.CheckState = CheckState.Checked
                    ' Int_ResizeGridCount is set from the item's position in this chain, counting
                    ' from 0: the 8_8 item gives 0, the 10_10 item gives 2 and the 12_12 item
                    ' gives 4.
                    If TSMI_.Equals(ResizeGridToolStripMenuItem_8_8) Then
                        Int_ResizeGridCount = 0
                    ElseIf TSMI_.Equals(ResizeGridToolStripMenuItem_9_9) Then
                        Int_ResizeGridCount = 1
                    ElseIf TSMI_.Equals(ResizeGridToolStripMenuItem_10_10) Then
                        Int_ResizeGridCount = 2
                    ElseIf TSMI_.Equals(ResizeGridToolStripMenuItem_11_11) Then
                        Int_ResizeGridCount = 3
                    ElseIf TSMI_.Equals(ResizeGridToolStripMenuItem_12_12) Then
                        Int_ResizeGridCount = 4
                    End If
                Else
                    TSMI_.CheckState = CheckState.Unchecked
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The prompt shows the range 2-256 and pre-fills the current threshold. Whatever text comes
    ''' back goes to ConvertInt32 unless it is the empty string InputBox returns on Cancel, and
    ''' only a value within 2-256 replaces the stored threshold.
    ''' </summary>
    Private Sub HistgramLevelToolStripMenuItem_2_Click(sender As Object, e As EventArgs) Handles HistgramLevelToolStripMenuItem_2.Click
        If True Then
            Dim StrLoc_Value As String
            ' Passing the current level as the default response means pressing OK without editing
            ' writes the same value back.
            StrLoc_Value = InputBox("2-256", "ヒストグラムの閾値", Int_HistgramLevel.ToString)
            If StrLoc_Value <> "" Then
                Dim IntLoc_Value As Integer = ConvertInt32(StrLoc_Value)
                If IntLoc_Value >= 2 AndAlso IntLoc_Value <= 256 Then
                    Int_HistgramLevel = IntLoc_Value
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Three histogram-style items share this handler; Int_HistgramStyle becomes 0, 1 or 2,
    ''' following the _1_0, _1_1 and _1_2 suffix of the clicked item.
    ''' </summary>
    Private Sub HistgramLevelToolStripMenuItem_1_0_Click(sender As Object, e As EventArgs) Handles HistgramLevelToolStripMenuItem_1_0.Click, HistgramLevelToolStripMenuItem_1_1.Click, HistgramLevelToolStripMenuItem_1_2.Click
        If True Then
            Dim TSMI_ As ToolStripMenuItem
            For Each TSMI_ In {
                HistgramLevelToolStripMenuItem_1_0,
                HistgramLevelToolStripMenuItem_1_1,
                HistgramLevelToolStripMenuItem_1_2
            }
                If sender Is TSMI_ Then
                    TSMI_.CheckState = CheckState.Checked
                    If TSMI_.Equals(HistgramLevelToolStripMenuItem_1_0) Then
                        Int_HistgramStyle = 0
                    ElseIf TSMI_.Equals(HistgramLevelToolStripMenuItem_1_1) Then
                        Int_HistgramStyle = 1
                    ElseIf TSMI_.Equals(HistgramLevelToolStripMenuItem_1_2) Then
                        Int_HistgramStyle = 2
                    End If
                Else
                    TSMI_.CheckState = CheckState.Unchecked
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the threshold item's caption each time the View menu is clicked, so the number in
    ''' parentheses matches Int_HistgramLevel after an edit made through the prompt; for a level of
    ''' 64 the caption ends in (64).
    ''' </summary>
    Private Sub TSMI_View_Click(sender As Object, e As EventArgs) Handles TSMI_View.Click
        If True Then
            HistgramLevelToolStripMenuItem_2.Text = "ヒストグラムの閾値 (" & Int_HistgramLevel.ToString & ")"
        End If
    End Sub

    ''' <summary>
    ''' Combo-box entry whose ToString returns Name, so a ComboBox lists it by that text. A new
    ''' entry starts with an empty Name, a zero page and index range, an empty index list and
    ''' SelectIndex -1.
    ''' </summary>
    Public Class Zenvavex_Cmb_Item
        Public Name As String
        Public PageNo As Integer
        Public ItemStartIndex As Integer
        Public ItemEndIndex As Integer

        Public List_ItemIndex As List(Of Integer)
        Public SelectIndex As Integer

        Public Overrides Function toString() As String
            Return Name
        End Function

        Sub New()

            Name = ""
            PageNo = 0
            ItemStartIndex = 0
            ItemEndIndex = 0
            List_ItemIndex = New List(Of Integer)
            SelectIndex = -1
        End Sub

        ''' <summary>
        ''' Copies the scalar fields and gives List_ItemIndex a new list with the same elements, so
        ''' adding to or removing from the copy's list leaves the source untouched. A Nothing
        ''' argument, or a source whose List_ItemIndex is Nothing, throws.
        ''' </summary>
        Sub New(Item As Zenvavex_Cmb_Item)
            Name = ""
            PageNo = 0
            ItemStartIndex = 0
            ItemEndIndex = 0
            List_ItemIndex = New List(Of Integer)
            SelectIndex = -1

            Name = Item.Name
            PageNo = Item.PageNo
            ItemStartIndex = Item.ItemStartIndex
            ItemEndIndex = Item.ItemEndIndex
            List_ItemIndex = New List(Of Integer)(Item.List_ItemIndex)
            SelectIndex = Item.SelectIndex
        End Sub
    End Class

    ''' <summary>
    ''' Sort-option entry for a combo box; like Zenvavex_Cmb_Item it shows Name through ToString,
    ''' and SortStyle starts at 0.
    ''' </summary>
    Public Class Zenvavex_Cmb_SortItem
        Public Name As String
        Public SortStyle As Integer

        Public Overrides Function toString() As String
            Return Name
        End Function

        Sub New()
            Name = ""
            SortStyle = 0
        End Sub
    End Class

    ''' <summary>
    ''' Holds the selected, before-visible and after-visible indices of a picture list, each paired
    ''' with a CSV_SOURCE_INFO slot; the constructor sets the indices to 0 and the three info fields
    ''' to Nothing.
    ''' </summary>
    Friend Class Zenvavex_PicListDispInfo
        Friend IntCls_PicList_SelectIndex As Integer
        Friend IntCls_PicList_BeforeVisibleIndex As Integer
        Friend IntCls_PicList_AfterVisibleIndex As Integer

        Friend csv_source_info As CSV_SOURCE_INFO
        Friend csv_source_info_Before As CSV_SOURCE_INFO
        Friend csv_source_info_After As CSV_SOURCE_INFO

        Sub New()
            IntCls_PicList_SelectIndex = 0
            IntCls_PicList_BeforeVisibleIndex = 0
            IntCls_PicList_AfterVisibleIndex = 0
            csv_source_info = Nothing
            csv_source_info_Before = Nothing
            csv_source_info_After = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' Argument bundle for adding one list item; with no constructor of its own, Int_SetIndexNo and
    ''' Int_Top start at 0 and both object fields start at Nothing.
    ''' </summary>
    Friend Class AddOneListItem_Arg
        Friend Int_SetIndexNo As Integer
        Friend csv_Source_info As CSV_SOURCE_INFO
        Friend Int_Top As Integer
        Friend ListItem_Start As Zenvavex_Us_ListItem = Nothing
    End Class

    Public Enum CYRIBEX_PICLISTDISPINFO_ARG
        Arg_SetIndex
        Arg_SetCmbPage
    End Enum

    Public Enum CYRIBEX_Item_ChangeColorNo
        ''' <summary>
        ''' Normal is fixed at 0 and the other members follow as 1, 2 and 3, so any code that stores
        ''' or compares the numeric value depends on this order.
        ''' </summary>
        Normal = 0
        FileCompareEqual
        MatchShapes_Zero
        MatchShapes_N
    End Enum

    Public Enum CYRIBEX_Picture_Style
        Left
        Right
        ''' <summary>
        ''' MaxIndex is 2, one past Right, so it equals the number of picture sides and can size an
        ''' array indexed by Left and Right.
        ''' </summary>
        MaxIndex
    End Enum

    ''' <summary>
    ''' Each delegate type fixes a parameter list: none, one Boolean or one String. A method passed
    ''' through one of them must match that list exactly.
    ''' </summary>
    Public Delegate Sub setClick_PicList_Delegate()
    Public Delegate Sub setEnabled_Background_Delegate(BlnVal_Enabled As Boolean)
    Public Delegate Sub setEnabled_BtnScreenShot_Delegate(BlnVal_Enabled As Boolean)
    Public Delegate Sub setEnabled_ToolStripProgressBar1_Delegate(BlnVal_Enabled As Boolean)
    Public Delegate Sub setPageList_Delegate(BlnPara_SelectItem As Boolean)
    Public Delegate Sub setText_ToolStripStatusLabel1_Delegate(StrVal_Text As String)
    Public Delegate Sub setText_TxtCsvFile_Delegate(StrVal_Text As String)
End Class
