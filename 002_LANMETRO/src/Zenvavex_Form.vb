' Saves and restores a form's window placement through a Zenvavex_WindowState value.
' SetWindowsPosition copies the form's state, position and size into the caller's variable.
' SetStartPosition later applies a saved value after checking it against the rectangle that
' encloses all screens. It centers the form on the primary screen when the saved position is all
' zero or lies outside that rectangle.
Imports LANMETRO.ClsSystemMain

Public Class Zenvavex_Form

#Region "ウィンドウ位置取得"

  ''' <summary>
  ''' ウィンドウ情報を取得する
  ''' </summary>
  ''' <param name="frm"></param>
  ''' <param name="zenvavexWindowState"></param>
  ''' <remarks></remarks>
  Friend Sub SetWindowsPosition(frm As System.Windows.Forms.Form, _
                                ByRef zenvavexWindowState As Zenvavex_WindowState)
    Try
      With zenvavexWindowState
        .WindowState = frm.WindowState
        .Top = frm.Top
        .Left = frm.Left
        .Width = frm.Width
        .Height = frm.Height
      End With

    Catch ex As Exception
    End Try

  End Sub

  ''' <summary>
  ''' スクリーンのカバー範囲を演算する
  ''' </summary>
  ''' <remarks></remarks>
  Friend Sub SetStartPosition(frm As System.Windows.Forms.Form, _
                              zenvavexWindowState As Zenvavex_WindowState)
    Try
      Dim BoolL_center As Boolean = False

      ' These start values are normally replaced by the first screen's bounds. The loop then
      ' widens them into one rectangle that encloses every screen.
      Dim IntL_LimitLEndFT As Integer = 9999999
      Dim IntL_LimitTEndFT As Integer = 9999999

      Dim IntL_LimitLEndRB As Integer = -99999
      Dim IntL_LimitTEndRB As Integer = -99999

      Dim BoolL_OutOfArea As Boolean

      '-------------------------------------------------------
      '処理
      '--- 全てのディスプレイを囲う四角形の２点
      'ウィンドウが四角形内に収まっているかをチェックする
      '-------------------------------------------------------
      For Each s As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens


        If IntL_LimitLEndFT > s.Bounds.Left Then
          IntL_LimitLEndFT = s.Bounds.Left
        End If

        If IntL_LimitTEndFT > s.Bounds.Top Then
          IntL_LimitTEndFT = s.Bounds.Top
        End If

        '--- 右下座標チェック
        If IntL_LimitLEndRB < s.Bounds.Right Then
          IntL_LimitLEndRB = s.Bounds.Right
        End If
        If IntL_LimitTEndRB < s.Bounds.Bottom Then
          IntL_LimitTEndRB = s.Bounds.Bottom
        End If

      Next

      '-----------------------------
      'ウィンドウの左上が座標内に収まっているかをチェックする
      '-----------------------------
      BoolL_OutOfArea = True

      ' When top, left, height and width are all zero, nothing was saved, and the value is treated
      ' as out of area.
      If zenvavexWindowState.Top <> 0 Then BoolL_OutOfArea = False
      If zenvavexWindowState.Left <> 0 Then BoolL_OutOfArea = False

      If zenvavexWindowState.Height <> 0 Then BoolL_OutOfArea = False
      If zenvavexWindowState.Width <> 0 Then BoolL_OutOfArea = False


      If BoolL_OutOfArea = False Then

        '左上端座標チェック
        If IntL_LimitLEndFT > zenvavexWindowState.Left Then
          BoolL_OutOfArea = True
        End If
        If IntL_LimitTEndFT > zenvavexWindowState.Top Then
          BoolL_OutOfArea = True
        End If
        '右下端座標チェック
        If IntL_LimitLEndRB <= zenvavexWindowState.Left Then
          BoolL_OutOfArea = True
        End If
        If IntL_LimitTEndRB <= zenvavexWindowState.Top Then
          BoolL_OutOfArea = True
        End If

      End If

      If BoolL_OutOfArea = False Then

        frm.Top = zenvavexWindowState.Top
        frm.Left = zenvavexWindowState.Left
        ' A zero or negative saved size keeps the form's current size.
        If 0 < zenvavexWindowState.Height Then
          frm.Height = zenvavexWindowState.Height
        End If
        If 0 < zenvavexWindowState.Width Then
          frm.Width = zenvavexWindowState.Width
        End If
      End If

      'ウィンドウの状態チェック
      If zenvavexWindowState.WindowState = FormWindowState.Maximized Then
        frm.WindowState = FormWindowState.Maximized
      ElseIf BoolL_OutOfArea = True Then
        'モニター領域に無い場合中央に。
        BoolL_center = True
      End If

      If BoolL_center = True Then
        If 0 < Screen.PrimaryScreen.WorkingArea.Height - frm.Height Then
          ' Centering uses only the working area's size, placing the form at half of the spare
          ' space. It is skipped on any axis where the form does not fit.
          frm.Top = (Screen.PrimaryScreen.WorkingArea.Height - frm.Height) \ 2
        End If


        If 0 < Screen.PrimaryScreen.WorkingArea.Width - frm.Width Then
          frm.Left = (Screen.PrimaryScreen.WorkingArea.Width - frm.Width) \ 2
        End If

      End If

    Catch ex As Exception
    End Try

  End Sub
#End Region

End Class
