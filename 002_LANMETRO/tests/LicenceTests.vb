Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' 登録（ライセンス）チェック：誤ったキーは拒否され、キャンセルすると試用状態のまま続く。
''' ネイティブのライセンス DLL がない環境で、プログラム自身のコードを通して確かめる。
''' </summary>
Public Class LicenceTests

    <Fact>
    Public Sub WrongKey_IsRefusedByTheCheck()
        ' The shared flag is cleared first, so the final assert shows that the check itself did
        ' not set it.
        BlnPub_SampleProgram = False
        Dim DateNow As Date = Now
        ' 8 文字以上、Base64 にして 163 バイトを超える長さなので、照合の本体まで進む
        Dim DateRet As Date = Fnc_InputRegKeyCheck(IntPub_ProgramSerialNo, New String("a"c, 100), "", "", DateNow, False, New ArrayList)
        ' A refused key returns a date other than the one passed in.
        Assert.NotEqual(DateNow, DateRet)
        Assert.False(BlnPub_SampleProgram)
    End Sub

    <Fact>
    Public Sub StartDialog_RefusesWrongKey_AndCancelLeavesTrial()
        Dim StrMessages As New List(Of String)
        Dim BlnDialogSeen As Boolean = False
        Dim BlnRefusedStayOnFirstPage As Boolean = False
        Dim BlnClosedByTest As Boolean = False
        ' IntStep: 0 is waiting for the dialog, 1 is the key entered with "next" queued, 2 is
        ' refused and ready to cancel, 3 is cancel queued.
        Dim IntStep As Integer = 0
        Dim IntTicks As Integer = 0

        BlnPub_SampleProgram = False
        IntPub_RegKeyRetryCount = 0
        ' With the count reset to 0 and the limit at 5, one wrong key raises the count to 1
        ' without reaching the limit.
        IntPub_RegKeyRetryMaxCount = 5

        ' Fnc_RegInputShow blocks in a modal loop, so the timer's ticks drive the dialog from
        ' inside that loop.
        Using TimerLoc As New Timer With {.Interval = 200}
            AddHandler TimerLoc.Tick,
                Sub()
                    IntTicks += 1
                    For Each FrmOne As Form In Application.OpenForms.Cast(Of Form).ToArray()
                        Dim FrmReg As SFrm_RegKeyInput = TryCast(FrmOne, SFrm_RegKeyInput)
                        If FrmReg Is Nothing Then
                            ' プログラムのメッセージボックス：文言を控えて閉じる
                            StrMessages.Add(GetFormStrings(FrmOne))
                            FrmOne.Close()
                        ElseIf IntStep = 0 Then
                            BlnDialogSeen = True
                            IntStep = 1
                            FrmReg.Text1.Text = New String("a"c, 100)
                            ' 次へ：Tick の外で押す（メッセージボックスが閉じるまで戻らないため）
                            FrmReg.BeginInvoke(Sub()
                                                   FrmReg._Command1_0.PerformClick()
                                                   ' A refused key leaves the first page showing and
                                                   ' the second hidden.
                                                   BlnRefusedStayOnFirstPage = FrmReg.Frm0.Visible AndAlso Not FrmReg.Frm1.Visible
                                                   IntStep = 2
                                               End Sub)
                        ElseIf IntStep = 2 Then
                            IntStep = 3
                            FrmReg.BeginInvoke(Sub() FrmReg._Command1_1.PerformClick())      'キャンセル
                        ElseIf IntTicks > 50 Then
                            ' 手順どおりに閉じなかったとき（テストは失敗にする）
                            BlnClosedByTest = True
                            ' After about 50 ticks (roughly 10 s) the dialog is closed so the test
                            ' cannot hang. BlnClosedByTest then fails the test.
                            FrmReg.Close()
                        End If
                    Next
                End Sub
            TimerLoc.Start()
            ' Cancelling still returns True and leaves the program in its trial state.
            Assert.True(Fnc_RegInputShow(Now, IntPub_ProgramSerialNo, IntPub_ProgramSerialNoDummy, False, False))
            TimerLoc.Stop()
        End Using

        Assert.True(BlnDialogSeen)
        Assert.False(BlnClosedByTest)
        Assert.True(BlnRefusedStayOnFirstPage)
        Assert.Contains(StrMessages, Function(StrOne) StrOne.Contains("レジストリキーが違います"))
        ' Exactly one refusal is counted, the one wrong key.
        Assert.Equal(1, IntPub_RegKeyRetryCount)
        Assert.False(BlnPub_SampleProgram)
    End Sub

End Class
