' Shows a list of address strings and reports which one the user picked. The caller assigns
' AddressList before showing the dialog, and Load copies that array into the list box. The user
' confirms with the OK button, the Enter key or a double-click, and each of these ends in
' OK_Button_Click_Sub, which stores the selected index and closes with OK. After the dialog
' closes, the caller reads SelectIndex, which stays -1 or at whatever the caller set if the user
' cancels.
Imports LANMETRO.CYRIBEXClass

Public Class Dialog_SelectAddress
    ''' <summary>
    ''' Array supplied by the caller through AddressList; list box item i corresponds to element i,
    ''' so the returned index addresses this array directly.
    ''' </summary>
    Private StrCls_Address() As String = Nothing
    Private IntCls_SelectIndex As Integer = -1

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Try
            OK_Button_Click_Sub()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub OK_Button_Click_Sub()
        Try
            ' Captured before Close so SelectIndex is still valid after the form is gone;
            ' double-click and Enter both guard against -1, but the OK button itself relies on its
            ' enabled state.
            IntCls_SelectIndex = Me.LB_Address.SelectedIndex
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' 住所データ配列の取得・設定
    ''' </summary>
    ''' <value>住所データ配列</value>
    Public Property AddressList() As String()
        Get
            Return StrCls_Address
        End Get
        Set(ByVal value As String())
            StrCls_Address = value
        End Set
    End Property
    ''' <summary>
    ''' 選択された住所データインデックス取得
    ''' </summary>
    ''' <value>選択住所データインデックス</value>
    ''' <remarks>初期状態：-1</remarks>
    Public Property SelectIndex() As Integer
        Get
            Return IntCls_SelectIndex
        End Get
        Set(ByVal value As Integer)
            IntCls_SelectIndex = value
        End Set
    End Property

    Private Sub Dialog_SelectAddress_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Runs before the scaling below so the items exist when the form is resized.
            SetControl(True)
            '========================================================================================
            'フォームロードサブルーチン
            '   引数　：なし
            '   戻り値：なし()
            '========================================================================================

            '----------------------------------------------------------------------------------------
            '初期表示
            '----------------------------------------------------------------------------------------
            Using FormState As New CYRIBEX_ControlStateInfo
                FormState.GetInitState(Me)
                FormState.SetStateStyle(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize)
                ' Stores the scale factor for the current display size in a shared variable so
                ' other code can size things to match.
                SngPub_DispSizeRate = FormState.GetStateRate(ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo.Cls_DispSize.Int_DispSize)
            End Using

            '----------------------------------------------------------------------------------------
            'フォームスタートポジション
            '----------------------------------------------------------------------------------------
            Using OBJ_FrmStartPos As New CYRIBEX_WindowsStartPosition
                ' Centers the form after scaling, so the centering uses the final size.
                OBJ_FrmStartPos.SetPosition(Me, CYRIBEX_WindowsStartPosition.CYRIBEX_FORM_START_POSITION.POSITION_CENTER)
            End Using

        Catch ex As Exception
        End Try
    End Sub
    Private Sub SetControl(BlnVal_Set As Boolean)
        Dim Val_Def As Boolean = True

        Try

            Select Case BlnVal_Set
                ' Val_Def is True, so the list is rebuilt only when True is passed, as Load does.
                Case Val_Def
                    With Me.LB_Address
                        .Items.Clear()
                        ' If AddressList was never set, Length throws, the Catch below swallows
                        ' it, and the list stays empty.
                        For i As Integer = 0 To StrCls_Address.Length - 1
                            .Items.Add(StrCls_Address(i))
                        Next
                    End With
            End Select

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 選択住所決定
    ''' </summary>
    Private Sub LB_Address_KeyDown(sender As Object, e As KeyEventArgs) Handles LB_Address.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    If DirectCast(sender, ListBox).SelectedIndex <> -1 Then
                        ' PerformClick raises Click only when the button is enabled, so this route
                        ' follows the same selection rule as a mouse click on OK.
                        OK_Button.PerformClick()
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 選択住所決定
    ''' </summary>
    Private Sub LB_Address_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LB_Address.MouseDoubleClick
        Try
            If Me.LB_Address.SelectedIndex <> -1 Then
                ' Calls the worker directly, skipping the button's enabled check, so the -1 test
                ' here is the only guard.
                OK_Button_Click_Sub()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LB_Address_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LB_Address.SelectedIndexChanged
        Try
            ' Keeps OK usable only while an item is selected, for example disabled again if the
            ' selection is cleared to -1.
            Me.OK_Button.Enabled = DirectCast(sender, ListBox).SelectedIndex <> -1
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Try
            Cancel_Button_Click_Sub()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Cancel_Button_Click_Sub()
        ' SelectIndex is not touched here, so the caller sees its previous value, -1 by default.
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub Dialog_SelectAddress_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

    End Sub
    Private Sub Dialog_SelectAddress_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown

    End Sub
End Class
