' The form loads its CSV only after it is first activated. The Activated handler starts
' Timer_Start once, and that timer's tick turns itself off and calls ReadCsvFile_Background.
' Timer_PicRefresh copies images from the item held in zenvavex_Us_ListItem_Refresh into list
' items that still lack a picture, with a busy flag guarding each pass. Load places the window
' from saved client settings and sets up the controls, and ResizeEnd recentres the splitter.
Partial Public Class Frm_ViewResult
    Inherits System.Windows.Forms.Form

    Public Property CsvFilePath As String
        Get
            Return sCSvFilePath
        End Get
        Set(value As String)
            sCSvFilePath = value
        End Set
    End Property

    Public Property CsOsidInfo As CsOSIDLibrary.OSID_Info
        Get
            Return Me.Cs_osid_info
        End Get
        Set(value As CsOSIDLibrary.OSID_Info)
            Cs_osid_info = value
        End Set
    End Property


#Region "イベント"

    Private Sub Frm_ViewResult_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Bln_MyActivated is never cleared here, so coming back to the window later does not
        ' restart the CSV read.
        If Me.Bln_MyActivated = False Then
            Me.Bln_MyActivated = True
            Me.Timer_Start.Enabled = True
        End If
    End Sub

    Private Sub Timer_Start_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_Start.Tick

        Try

            '再入防止
            Me.Timer_Start.Enabled = False

            ' Running the read from a timer tick means it starts only after the form has been
            ' activated.
            ReadCsvFile_Background()

            Return

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Timer_PicRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer_PicRefresh.Tick

        Try

            '再入防止
            Me.Timer_PicRefresh.Enabled = False

            ' The Finally below always clears this busy flag, even when a pass throws. This
            ' handler turns the timer off and never turns it back on.
            If Me.BlnCls_Timer_PicRefresh = False Then
                Me.BlnCls_Timer_PicRefresh = True

                Try

                    Dim I As Integer
                    Dim j As Integer

                    With Me.P_ListAll.Controls

                        For I = 0 To .Count - 1

                            ' With no source item there is nothing to copy from, so the scan
                            ' stops.
                            If Me.zenvavex_Us_ListItem_Refresh Is Nothing Then
                                Exit For
                            End If

                            ' Every control in P_ListAll must be an Zenvavex_Us_ListItem. Any other
                            ' control throws here, and the Catch below ends this pass.
                            Dim Zenvavex_Us_ListItem_IMG As Zenvavex_Us_ListItem = .Item(I)

                            If Zenvavex_Us_ListItem_IMG.IsPictureNull = True Then
                                ' Each item has two picture slots. A slot gets an image only when
                                ' its path matches the source's, it is empty, and the source slot
                                ' has an image.
                                For j = 0 To 1

                                    If Me.zenvavex_Us_ListItem_Refresh.PicturePath(j) = Zenvavex_Us_ListItem_IMG.PicturePath(j) Then
                                        If Zenvavex_Us_ListItem_IMG.PicBox(j).Image Is Nothing Then
                                            If Me.zenvavex_Us_ListItem_Refresh.PicBox(j).Image IsNot Nothing Then
                                                ' Clone gives the target its own copy of the image
                                                ' rather than sharing the source's Image object.
                                                Zenvavex_Us_ListItem_IMG.PicBox(j).Image = DirectCast(Me.zenvavex_Us_ListItem_Refresh.PicBox(j).Image.Clone, Image)
                                            End If
                                        End If
                                    End If

                                Next
                            End If

                        Next

                    End With

                Catch ex As Exception

                Finally

                    Me.BlnCls_Timer_PicRefresh = False

                End Try

            End If

            Return

        Catch ex As Exception

        End Try

    End Sub

    Private Sub Frm_ViewResult_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim CliantInfo As ClsSystemMain.CYRIBEXPgSystemCliantInfo = Mdl_Common.ClsPub_PgInfo.Cls_SystemInfo.Cls_SystemCliantInfo
        Dim Zenvavex_Form As New Zenvavex_Form

        Zenvavex_Form.SetStartPosition(Me, CliantInfo.Cls_ViewResultWindowState)

        Me.Init_Control()

    End Sub

    Private Sub Frm_ViewResult_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd

        With Me.SC_OneItem
            ' Dividing with / yields a Double that is rounded when stored. A width of 801 gives
            ' 400.5, which becomes 400.
            .SplitterDistance = .Width / 2
        End With

    End Sub

#End Region


End Class
