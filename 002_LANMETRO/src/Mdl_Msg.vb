Module Mdl_Msg
    ''' <summary>
    ''' Uses StrPub_MsgAppTitleName when it is not blank after trimming, and otherwise the
    ''' assembly's AssemblyTitle. Returns Nothing if that attribute is missing, since the failure is
    ''' caught.
    ''' </summary>
    Function GetMyAppTitle() As String

        GetMyAppTitle = Nothing

        Try

            If Mdl_String.IsNullOrEmpty_Trim(StrPub_MsgAppTitleName) = False Then

                GetMyAppTitle = StrPub_MsgAppTitleName

            Else

                GetMyAppTitle = CType(System.Attribute.GetCustomAttribute(System.Reflection.Assembly.GetExecutingAssembly(), GetType(System.Reflection.AssemblyTitleAttribute)), System.Reflection.AssemblyTitleAttribute).Title

            End If

            Return GetMyAppTitle

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' When every line of Prompt is shorter than the title, the last line is padded with full-width
    ''' spaces up to the title length, five fewer when an icon is shown. Example: with a
    ''' 20-character title, an 8-character last line and an icon, 7 spaces are added. Lengths count
    ''' characters, not display width.
    ''' </summary>
    Public Function CYRIBEXMsgBox(Prompt As Object, _
                              Optional Buttons As MessageBoxButtons = MessageBoxButtons.OK, _
                              Optional Title As Object = Nothing, _
                              Optional IconNo As MessageBoxIcon = MessageBoxIcon.None, _
                              Optional DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, _
                              Optional W_onwer As System.Windows.Forms.IWin32Window = Nothing) As DialogResult

        ' Any failure, such as a Nothing prompt or no title available, is swallowed and
        ' DialogResult.None is returned.
        CYRIBEXMsgBox = Nothing

        Try

            Dim WsTitle As String

            WsTitle = Nothing
            If Title IsNot Nothing Then

                WsTitle = CType(Title, String)

            End If

            ' Without Title, GetMyAppTitle supplies both the padding length and the caption.
            If WsTitle Is Nothing Then
                Dim Rstr As String = CType(Prompt, String)
                Dim lines As String() = Rstr.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(vbLf)
                '高さディフォルト
                Dim b As Boolean = False
                For Each line As String In lines
                    If line.Length >= GetMyAppTitle().Length Then
                        b = True
                        Exit For
                    End If
                Next
                If Not b Then
                    Dim j As Integer = 0
                    j = GetMyAppTitle.Length - lines(lines.Length - 1).Length
                    If IconNo <> MessageBoxIcon.None Then
                        j = j - 5
                    End If
                    If j > 0 Then
                        For i As Integer = 0 To j - 1
                            Rstr &= "　"
                        Next
                    End If
                End If
                If W_onwer Is Nothing Then
                    CYRIBEXMsgBox = MessageBox.Show(Rstr, GetMyAppTitle, Buttons, IconNo, DefaultButton)
                Else
                    CYRIBEXMsgBox = MessageBox.Show(W_onwer, Rstr, GetMyAppTitle, Buttons, IconNo, DefaultButton)
                End If
            Else
                Dim Rstr As String = CType(Prompt, String)
                Dim lines As String() = CType(Prompt, String).Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(vbLf)
                '高さディフォルト
                Dim b As Boolean = False
                For Each line As String In lines
                    If line.Length >= WsTitle.Length Then
                        b = True
                        Exit For
                    End If
                Next
                If Not b Then
                    Dim j As Integer = 0
                    j = WsTitle.Length - lines(lines.Length - 1).Length
                    If IconNo <> MessageBoxIcon.None Then
                        j = j - 5
                    End If
                    If j > 0 Then
                        For i As Integer = 0 To j - 1
                            Rstr &= "　"
                        Next
                    End If
                End If
                If W_onwer Is Nothing Then
                    CYRIBEXMsgBox = MessageBox.Show(Rstr, WsTitle, Buttons, IconNo, DefaultButton)
                Else
                    CYRIBEXMsgBox = MessageBox.Show(W_onwer, Rstr, WsTitle, Buttons, IconNo, DefaultButton)
                End If
            End If

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' メッセージボックスの表示処理を行う関数(スレッドセーフ)
    ''' </summary>
    ''' <param name="Val_Ctrl">表示するフォームのコントロール</param>
    ''' <param name="Prompt">The message to be displayed in the message box.</param>
    ''' <param name="Buttons">One of the  constants that specifies which buttons to display in the message box.This argument must be one of  constants; it cannot be simply an integer type.</param>
    ''' <param name="Title">The title for the message box.</param>
    ''' <param name="IconNo">One of the  constants that specifies which icon to display in the message box.This argument must be one of  constants; it cannot be simply an integer type.</param>
    ''' <param name="DefaultButton">One of the  constants that specifies which is the default button of the message box.This argument must be one of  constants; it cannot be simply an integer type.</param>
    ''' <param name="W_onwer"> The owner window of the message box being displayed. Default is .</param>
    ''' <returns>One of the  constants.</returns>
    Public Function CYRIBEXMsgBox(Val_Ctrl As System.Windows.Forms.Control, _
                             Prompt As Object, _
                       Optional Buttons As MessageBoxButtons = MessageBoxButtons.OK, _
                       Optional Title As Object = Nothing, _
                       Optional IconNo As MessageBoxIcon = MessageBoxIcon.None, _
                       Optional DefaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1, _
                       Optional W_onwer As System.Windows.Forms.IWin32Window = Nothing) As System.Windows.Forms.DialogResult

        ' A Nothing Val_Ctrl throws here and DialogResult.None is returned.
        Try
            CYRIBEXMsgBox = Nothing
            ' From another thread, the call is passed to Val_Ctrl's thread with Invoke, which
            ' blocks until the box is closed. Prompt and Title are turned into strings first.
            If (Val_Ctrl.InvokeRequired) Then
                Dim WsPrompt As String
                Dim WsTitle As String

                WsPrompt = Nothing
                If Prompt IsNot Nothing Then

                    WsPrompt = CType(Prompt, String)

                End If

                WsTitle = Nothing
                If Title IsNot Nothing Then

                    WsTitle = CType(Title, String)

                End If

                CYRIBEXMsgBox = CType(Val_Ctrl.Invoke(New SetMsgBox_Invoke(AddressOf CYRIBEXMsgBox), WsPrompt, Buttons, WsTitle, IconNo, DefaultButton, W_onwer), System.Windows.Forms.DialogResult)

            Else
                ' コントロールのスレッドから操作している場合

                CYRIBEXMsgBox = CYRIBEXMsgBox(Prompt, Buttons, Title, IconNo, DefaultButton, W_onwer)

            End If
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Parameters match the first CYRIBEXMsgBox overload in order, without Val_Ctrl, and must stay
    ''' in step with it.
    ''' </summary>
    Delegate Function SetMsgBox_Invoke(Prompt As Object, _
                                  Buttons As MessageBoxButtons, _
                                  Title As Object, _
                                  IconNo As MessageBoxIcon, _
                                  DefaultButton As MessageBoxDefaultButton, _
                                  W_onwer As System.Windows.Forms.IWin32Window) As DialogResult

End Module
