''' <summary>
''' A list item control that shows two pictures and a formatted number, and loads its pictures in
''' the background. RefreshCtrl starts BackgroundWorker1, whose DoWork runs setImage. setImage fills
''' each of the two slots from its file path first and falls back to its stored bitmap, then hands
''' the result to setPicImage on the UI thread. Slot 0 always maps to Pic1 and slot 1 to Pic2.
''' Clicks on the child controls are re-raised as this control's own Click, and Dispose releases
''' both displayed images.
''' </summary>
Public Class Zenvavex_Us_ListItem
    Implements IDisposable

    ''' <summary>
    ''' Slot 0 feeds Pic1 and slot 1 feeds Pic2. A usable path in a slot wins over the bitmap stored
    ''' in the same slot.
    ''' </summary>
    Private sPic_path(1) As String

    ''' <summary>
    ''' Fallback images, used for a slot only when its path was empty, failed File.IsFile, or an
    ''' exception skipped it in setImage.
    ''' </summary>
    Private Pic_Bmp(1) As Drawing.Bitmap

    Private Dbl_Value As Double

    Private Int_ChangeColorNo As Integer = 0

    Private Bln_Sample As Boolean = True

    Public Property Sample() As Boolean
        Set(ByVal value As Boolean)
            Bln_Sample = value
        End Set
        Get
            Return Bln_Sample
        End Get
    End Property

    ''' <summary>
    ''' Default property, so item(0) = path works. Only indexes 0 and 1 exist; any other index
    ''' throws IndexOutOfRangeException.
    ''' </summary>
    Default Public Property PicturePath(ByVal index As Integer) As String
        Set(ByVal value As String)
            sPic_path(index) = value
        End Set
        Get
            Return sPic_path(index)
        End Get
    End Property

    Public Property PictureBitmap(ByVal index As Integer) As Drawing.Bitmap
        Set(ByVal bmp As Drawing.Bitmap)
            Pic_Bmp(index) = bmp
        End Set
        Get
            Return Pic_Bmp(index)
        End Get
    End Property

    Public Property Value() As Double
        Set(ByVal value As Double)
            Dbl_Value = value
            ' The format keeps at least one integer digit and up to 17 decimals, dropping trailing
            ' zeros: 3.50 shows "3.5", 2 shows "2", 0.25 shows "0.25".
            Lbl_Value.Text = Dbl_Value.ToString("#0.#################")
        End Set
        Get
            Return Dbl_Value
        End Get
    End Property

    Public Property ChangeColorNo() As Integer
        Set(ByVal value As Integer)
            Int_ChangeColorNo = value
        End Set
        Get
            Return Int_ChangeColorNo
        End Get
    End Property


    Public Class Zenvavex_DataInfo

        Public Dbl_GanmaValue As Double

        Public Int_GanmaCount As Integer


    End Class

    Private _DataInfo As New Zenvavex_DataInfo
    Public Property DataInfo() As Zenvavex_DataInfo
        Get
            Return _DataInfo
        End Get
        Set(ByVal value As Zenvavex_DataInfo)
            _DataInfo = value
        End Set
    End Property


    Public ReadOnly Property CloseButton() As Button
        Get
            Return Btn_Close
        End Get
    End Property

    ''' <summary>
    ''' Any index other than 0 returns Pic2, so -1 or 7 also give Pic2, unlike PicturePath, which
    ''' throws.
    ''' </summary>
    Public ReadOnly Property PicBox(ByVal index As Integer) As PictureBox
        Get
            Dim pic As PictureBox
            If index = 0 Then
                pic = Pic1
            Else
                pic = Pic2
            End If
            Return pic
        End Get
    End Property

    ''' <summary>
    ''' Read only by the path overload of setImage, as the number of load attempts and the
    ''' milliseconds slept between them.
    ''' </summary>
    Private Int_FileReadWriteRetryCount As Integer = 5
    Private Int_FileReadWriteRetryTime As Integer = 10

    Public Property FileReadWriteRetryCount() As Integer
        Get
            Return Int_FileReadWriteRetryCount
        End Get
        Set(ByVal value As Integer)
            Int_FileReadWriteRetryCount = value
        End Set
    End Property

    Public Property FileReadWriteRetryTime() As Integer
        Get
            Return Int_FileReadWriteRetryTime
        End Get
        Set(ByVal value As Integer)
            Int_FileReadWriteRetryTime = value
        End Set
    End Property

    '**********************
    '* 終了処理
    '**********************
    Public Overloads Sub Dispose() Implements IDisposable.Dispose

        ' Each image is disposed before the reference is cleared, so its bitmap resources are
        ' released now rather than left to finalization.
        If Not Pic1 Is Nothing Then
            If Not Pic1.Image Is Nothing Then
                Pic1.Image.Dispose()
                Pic1.Image = Nothing

            End If
        End If

        If Not Pic2 Is Nothing Then
            If Not Pic2.Image Is Nothing Then
                Pic2.Image.Dispose()
                Pic2.Image = Nothing
            End If
        End If
        sPic_path = Nothing
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True when either box has no image. If a box itself is Nothing, the exception is
    ''' swallowed and the result stays False.
    ''' </summary>
    Public Function IsPictureNull() As Boolean
        Dim bln As Boolean = False
        Try
            If Pic1.Image Is Nothing OrElse _
            Pic2.Image Is Nothing Then
                bln = True
            End If
        Catch ex As Exception
        End Try
        Return bln
    End Function

    Public Sub RefreshCtrl()
        ' RunWorkerAsync throws InvalidOperationException if the previous load is still running.
        BackgroundWorker1.RunWorkerAsync()
    End Sub

    '******************************************************************************************************
    '* 名称      ：setImage メソッド
    '* 機能      ：コントロールに渡されたファイルパスでの画像のセットする
    '******************************************************************************************************
    Private Sub setImage()
        ' Created before the Try so the Finally can dispose it even when loading throws.
        Dim File As CYRIBEXFile = Nothing
        Try
            File = New CYRIBEXFile
            ' bln(i) becomes True once slot i was passed to the path overload, which keeps the
            ' loop below from overwriting it with the fallback bitmap.
            Dim bln(1) As Boolean

            bln(0) = False
            bln(1) = False

            If Not sPic_path Is Nothing Then
                Try
                    If Not sPic_path Is Nothing AndAlso _
                    Not String.IsNullOrEmpty(sPic_path(0)) AndAlso _
                    File.IsFile(sPic_path(0)) Then
                        setImage(sPic_path(0), Pic1)
                        bln(0) = True
                    End If
                    If Not sPic_path Is Nothing AndAlso _
                    Not String.IsNullOrEmpty(sPic_path(1)) AndAlso _
                    File.IsFile(sPic_path(1)) Then
                        setImage(sPic_path(1), Pic2)
                        bln(1) = True
                    End If
                Catch ex As System.NullReferenceException
                Catch ex As Exception
                End Try
            End If

            ' Second pass: any slot not filled from a path is filled from Pic_Bmp when a bitmap is
            ' stored there; otherwise its box keeps whatever it showed.
            For i As Integer = 0 To 1
                If bln(i) = False Then
                    If Not Pic_Bmp(i) Is Nothing Then
                        If i = 0 Then
                            setImage(Pic_Bmp(i), Pic1)
                        Else
                            setImage(Pic_Bmp(i), Pic2)
                        End If
                    End If
                End If
            Next

        Catch ex As Exception
        Finally
            If Not File Is Nothing Then
                File.Dispose()
                File = Nothing
            End If
        End Try
    End Sub

    Private Sub setImage(ByVal sPath As String, ByRef PicBox As PictureBox)
        Dim Osid As New CsOSIDLibrary.OSIDmain
        Try
            Dim sMag As Single = 0
            Dim iWidth As Integer = 0
            Dim iHeight As Integer = 0
            Dim disposeFlag As Boolean = False
            Dim RetryCnt As Integer = 0
            Dim bmp As Bitmap = Nothing
            Dim center As Boolean = False
            ' Repeats only while GetImage yields Nothing. With count 5 and time 10, attempts 1 to
            ' 4 each fail, raise RetryCnt to 1–4 and sleep 10 ms. The fifth failure makes RetryCnt
            ' 5, which is not below 5, so the loop ends after five attempts. A count of 0 or 1
            ' allows a single attempt.
            Do
                disposeFlag = False
                Try
                    bmp = Osid.GetImage(sPath, PicBox.Width, PicBox.Height, sMag, iWidth, iHeight)
                    If Not bmp Is Nothing Then
                        ' Only a magnification of exactly 1 switches the box to CenterImage. Any
                        ' other value leaves SizeMode as it was.
                        If sMag = 1 Then
                            center = True
                        End If
                        bmp.MakeTransparent(Color.Transparent)
                    End If
                Catch ex As Exception
                Finally
                    If bmp Is Nothing Then
                        RetryCnt += 1
                        If RetryCnt < Int_FileReadWriteRetryCount Then
                            disposeFlag = True
                            Threading.Thread.Sleep(Int_FileReadWriteRetryTime)
                        End If
                    End If
                End Try
            Loop While (disposeFlag)


            ' Reached even when every attempt failed. Then bmp is Nothing, so the box is cleared
            ' and its previous image disposed.
            setPicImage(PicBox, bmp, center)


        Catch ex As Exception
        End Try

        ' Runs after the outer Try, so the OSIDmain instance is disposed whether or not loading
        ' threw.
        If Not Osid Is Nothing Then
            Osid.Dispose()
            Osid = Nothing
        End If
    End Sub

    Private Sub setImage(ByVal Bmp As Drawing.Bitmap, ByRef PicBox As PictureBox)
        Dim Osid As New CsOSIDLibrary.OSIDmain
        Try
            Dim sMag As Single = 0
            Dim iWidth As Integer = 0
            Dim iHeight As Integer = 0
            Dim newBmp As Bitmap = Osid.GetImage(Bmp, PicBox.Width, PicBox.Height, sMag, iWidth, iHeight)
            If Not newBmp Is Nothing Then
                newBmp.MakeTransparent(Color.Transparent)
            End If
            ' Same centering rule as the path overload, passed as the Boolean sMag = 1.
            setPicImage(PicBox, newBmp, sMag = 1)

        Catch ex As Exception
        End Try

        If Not Osid Is Nothing Then
            Osid.Dispose()
            Osid = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Matches setPicImage's signature so the call can be marshalled with Control.Invoke.
    ''' </summary>
    Private Delegate Sub SetPicImageDelegate(ByVal PicBox As PictureBox, ByVal img As Drawing.Image, ByVal center As Boolean)

    Private Sub setPicImage(ByVal PicBox As PictureBox, ByVal img As Drawing.Image, ByVal center As Boolean)
        ' Calls from the background worker arrive off the UI thread. Invoke blocks until the UI
        ' thread has rerun this method with the same arguments, and the Return stops the work from
        ' being done twice.
        If PicBox.InvokeRequired Then
            PicBox.Invoke(New SetPicImageDelegate(AddressOf setPicImage), PicBox, img, center)
            Return
        End If
        If center Then
            PicBox.SizeMode = PictureBoxSizeMode.CenterImage
        End If
        ' The old image is disposed only after it is replaced, and only if it is a different
        ' object, so assigning the image already shown doesn't destroy it.
        Dim old As Drawing.Image = PicBox.Image
        PicBox.Image = img
        If Not old Is Nothing AndAlso Not old Is img Then
            old.Dispose()
        End If
    End Sub

    '******************************************************************************************************
    '* 名称      ：PerformClick メソッド
    '* 機能      ：下位コントロールのクリックイベント発生時に上位のコントロールのクリックイベントを呼ぶ
    '******************************************************************************************************
    Public Sub PerformClick()
        ' OnClick raises this control's Click event to its subscribers.
        Me.OnClick(New System.EventArgs)
    End Sub

    '******************************************************************************************************
    '* 名称      ：Pic_Click メソッド
    '* 機能      ：クリックイベント時に呼ばれる
    '* 機能説明  ：クリックイベント時に上位のコントロールのクリックイベントを呼ぶ
    '******************************************************************************************************
    Private Sub Pic_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic1.Click, Pic2.Click, P_Item.Click, P_All.Click, Lbl_Value.Click, Lbl_GanmaCount.Click, Lbl_GanmaValue.Click
        ' Every listed child control routes its click here, so a click anywhere on the item looks
        ' like a click on the item itself.
        PerformClick()
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread, which is why setPicImage has to marshal to the UI thread.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        setImage()
    End Sub
End Class
