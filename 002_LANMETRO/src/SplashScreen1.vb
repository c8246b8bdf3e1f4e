''' <summary>
''' 起動時に表示するスプラッシュ画面
''' </summary>
Public Class SplashScreen1

    Private Delegate Sub SetInitMessage_Delegate(ByVal msg As String)

    ''' <summary>
    ''' 起動中のメッセージを表示する。
    ''' "IMAGE OFF" / "IMAGE ON" は画像の非表示/表示、それ以外は状態として表示する。
    ''' </summary>
    ''' <param name="msg">表示するメッセージ</param>
    Public Sub SetInitMessage(ByVal msg As String)
        Try
            ' The framework may show this form on its own thread, so a call from another thread
            ' is passed to the form's thread with Invoke.
            If Me.InvokeRequired Then
                Me.Invoke(New SetInitMessage_Delegate(AddressOf SetInitMessage), New Object() {msg})
                Exit Sub
            End If

            Select Case msg
                Case "IMAGE OFF"
                    Pic_Image.Visible = False
                Case "IMAGE ON"
                    Pic_Image.Visible = True
                Case Else
                    Lbl_Status.Text = msg
            End Select
            ' Repaint now: on the calling thread no messages are pumped until loading ends.
            Me.Refresh()

        Catch ex As Exception

        End Try
    End Sub

End Class
