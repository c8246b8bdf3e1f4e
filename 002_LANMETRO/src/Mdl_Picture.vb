' Loads picture files, resizes and reorients them, and saves them as JPEG, BMP, GIF, PNG or TIFF,
' with small helpers for sizes, byte decoding and colour inversion. CopyPictureToSizeSelect is the
' main path: it may decode an embedded byte range through ByteArrayToImage, falls back to the
' whole file and then to the file's associated icon, fits the result into a box using the same
' smaller-ratio rule as GetRateSize, and saves under GetCutExtensionName's result plus a format
' extension. The public methods catch every exception, so callers learn of failure from a False or
' Nothing return, or from ByRef outputs left as they were passed.
Imports System.Drawing.Imaging
Imports System.IO

Friend Module Mdl_Picture
    ''' <summary>
    ''' Output formats for CopyPictureToSizeSelect; each one chooses both the encoder and the
    ''' extension appended to the output name.
    ''' </summary>
    Public Enum CopyPictureExtension
        jpeg
        bmp
        gif
        png
    End Enum

    ''' <summary>
    ''' Output formats for SaveBitmap, which adds TIFF (saved with a ".tif" extension) to the
    ''' formats CopyPictureToSizeSelect offers.
    ''' </summary>
    Public Enum SavePicturStyle
        jpeg
        bmp
        gif
        png
        Tiff
    End Enum

    Public Function GetPictureSize(StrVal_FileName As String, ByRef IntRef_Width As Integer, ByRef IntRef_Height As Integer) As Boolean

        ' Returns True once a width and height were read, either from the decoded picture or from
        ' its associated icon; returns False when IsFile rejects the path, and the ByRef values
        ' then keep their incoming values.
        Dim BlnRt As Boolean = False

        Try
            If IsFile(StrVal_FileName) = False Then
                Exit Function
            End If

            Dim imgSource As System.Drawing.Image = Nothing
            Dim imgiconsource As System.Drawing.Icon = Nothing

            Try
                imgSource = System.Drawing.Image.FromFile(StrVal_FileName)

                IntRef_Width = imgSource.Width
                IntRef_Height = imgSource.Height

            Catch ex As Exception
                ' A file GDI+ cannot decode still gets a size, but it is the size of the
                ' associated icon, not of the file's content.
                imgiconsource = System.Drawing.Icon.ExtractAssociatedIcon(StrVal_FileName)

                IntRef_Width = imgiconsource.Width
                IntRef_Height = imgiconsource.Height
            End Try

            ' Image.FromFile keeps the file locked until the image is disposed, so disposing here
            ' frees the file for other code.
            If imgSource IsNot Nothing Then imgSource.Dispose()
            If imgiconsource IsNot Nothing Then imgiconsource.Dispose()

            BlnRt = True

        Catch ex As Exception

        End Try

        Return BlnRt
    End Function

    ''' <summary>
    '''   Picture copy
    ''' </summary>
    ''' <param name="StrVal_SourcePictureFile"></param>
    ''' <param name="StrRef_CopyPictureFile"></param>
    ''' <param name="IntVal_CopyMaxWidth"></param>
    ''' <param name="IntVal_CopyMaxHeight"></param>
    ''' <param name="IntVal_CopyPictureExtension"></param>
    ''' <param name="BlnVal_CheckRate"></param>
    ''' <param name="IntVal_Thumbnail_Point"></param>
    ''' <param name="IntVal_Thumbnail_Size"></param>
    ''' <param name="BlnVal_OrientationCheck">If True Then Orientation Check</param>
    ''' <param name="IntVal_Orientation">If Orientation is needed then enter "Mdl_ExifEx.IntPub_Picture_Orientation"</param>
    ''' <returns></returns>
    Public Function CopyPictureToSizeSelect(StrVal_SourcePictureFile As String, ByRef StrRef_CopyPictureFile As String, IntVal_CopyMaxWidth As Integer, IntVal_CopyMaxHeight As Integer, Optional IntVal_CopyPictureExtension As CopyPictureExtension = CopyPictureExtension.bmp, Optional BlnVal_CheckRate As Boolean = True, Optional IntVal_Thumbnail_Point As Integer = -1, Optional IntVal_Thumbnail_Size As Integer = -1, Optional BlnVal_OrientationCheck As Boolean = False, Optional IntVal_Orientation As Integer = 0) As Boolean

        ' Returns True only after the picture was saved; the final path, including its new
        ' extension, is written back to StrRef_CopyPictureFile only in that case.
        Dim BlnRt As Boolean = False

        Try
            If IsFile(StrVal_SourcePictureFile) = False Then
                Exit Function
            End If

            Dim imgSource As System.Drawing.Image = Nothing
            Dim bmpReSizeMaxSize As System.Drawing.Bitmap = Nothing
            Dim cg As System.Drawing.Graphics = Nothing
            Dim imgiconsource As System.Drawing.Icon = Nothing
            Dim StrWk_CopyPictureFile As String

            Try
                ' The embedded-thumbnail read is used only when both the offset and the length are
                ' other than -1 and 0. For example, offset 512 and size 4096 decode bytes 512
                ' through 4607 of the file.
                Dim BlnWk_Thumbnail As Boolean = False
                Select Case IntVal_Thumbnail_Point
                    Case -1, 0
                    Case Else
                        Select Case IntVal_Thumbnail_Size
                            Case -1, 0
                            Case Else
                                BlnWk_Thumbnail = True
                        End Select
                End Select
                If BlnWk_Thumbnail = True Then
                    Try
                        Using st As New FileStream(StrVal_SourcePictureFile, FileMode.Open, FileAccess.Read)
                            Dim bytWk_Thumbnail_Byte_Array As Byte()

                            ' ReDim takes an upper bound, so size minus one gives exactly
                            ' IntVal_Thumbnail_Size bytes.
                            ReDim bytWk_Thumbnail_Byte_Array(IntVal_Thumbnail_Size - 1)
                            st.Seek(IntVal_Thumbnail_Point, SeekOrigin.Begin)
                            st.Read(bytWk_Thumbnail_Byte_Array, 0, bytWk_Thumbnail_Byte_Array.Length)
                            st.Close()
                            ' ByteArrayToImage returns Nothing when the bytes do not decode, which
                            ' lets the check below fall back to the whole file.
                            imgSource = ByteArrayToImage(bytWk_Thumbnail_Byte_Array)
                        End Using
                    Catch ex As Exception
                    End Try
                End If

                ' Reached with Nothing when no thumbnail was asked for or its decode failed; in
                ' both cases the full file is loaded.
                If imgSource Is Nothing Then
                    imgSource = System.Drawing.Image.FromFile(StrVal_SourcePictureFile)
                End If
                Dim IntWk_Width As Integer
                Dim IntWk_Height As Integer

                IntWk_Width = imgSource.Size.Width
                IntWk_Height = imgSource.Size.Height

                ' Scaling by the smaller of the two ratios fits the picture inside the box while
                ' keeping its aspect ratio. For example, 4000x3000 into 800x800 gives rates 0.2
                ' and 0.2667, so 0.2 is used and the result is 800x600. A ratio above 1 enlarges:
                ' 400x300 into 800x800 also becomes 800x600.
                If BlnVal_CheckRate = True Then
                    Dim FltWk_WidthRate As Single = CSng(CDbl(System.Convert.ToString(IntVal_CopyMaxWidth)) / CDbl(System.Convert.ToString(IntWk_Width)))
                    Dim FltWk_HeightRate As Single = CSng(CDbl(System.Convert.ToString(IntVal_CopyMaxHeight)) / CDbl(System.Convert.ToString(IntWk_Height)))

                    Dim FltWk_Rate As Single = FltWk_WidthRate

                    If FltWk_Rate > FltWk_HeightRate Then
                        FltWk_Rate = FltWk_HeightRate
                    End If

                    IntWk_Width = CInt(IntWk_Width * FltWk_Rate)
                    IntWk_Height = CInt(IntWk_Height * FltWk_Rate)
                Else
                    ' Without the rate check, the picture is stretched to exactly the maximum size
                    ' and its aspect ratio is not kept.
                    IntWk_Width = IntVal_CopyMaxWidth
                    IntWk_Height = IntVal_CopyMaxHeight
                End If

                If BlnVal_OrientationCheck = True Then
                    Select Case IntVal_Orientation
                        ' Orientations 5 to 8 turn the picture by 90 degrees, so the canvas swaps
                        ' its sides. An 800x600 fit becomes a 600x800 bitmap.
                        Case 5, 6, 7, 8
                            bmpReSizeMaxSize = New Bitmap(IntWk_Height, IntWk_Width)
                        Case Else
                            bmpReSizeMaxSize = New Bitmap(IntWk_Width, IntWk_Height)
                    End Select
                Else
                    bmpReSizeMaxSize = New Bitmap(IntWk_Width, IntWk_Height)
                End If

                cg = System.Drawing.Graphics.FromImage(bmpReSizeMaxSize)

                If BlnVal_OrientationCheck = True Then
                    ' The cases follow the EXIF Orientation tag values 1 to 8. RotateFlip changes
                    ' imgSource in place before it is drawn, and 0 and any unknown value draw it
                    ' unchanged.
                    Select Case IntVal_Orientation
                        Case 0, 1
                            cg.DrawImage(imgSource, 0, 0, IntWk_Width, IntWk_Height)
                        Case 2
                            imgSource.RotateFlip(RotateFlipType.RotateNoneFlipX)
                            cg.DrawImage(imgSource, 0, 0, IntWk_Width, IntWk_Height)
                        Case 3
                            imgSource.RotateFlip(RotateFlipType.Rotate180FlipNone)
                            cg.DrawImage(imgSource, 0, 0, IntWk_Width, IntWk_Height)
                        Case 4
                            imgSource.RotateFlip(RotateFlipType.RotateNoneFlipY)
                            cg.DrawImage(imgSource, 0, 0, IntWk_Width, IntWk_Height)
                        Case 5
                            imgSource.RotateFlip(RotateFlipType.Rotate270FlipX)
                            ' After a 90-degree turn the source's sides are swapped, so it is
                            ' drawn at Height by Width to fill the swapped canvas.
                            cg.DrawImage(imgSource, 0, 0, IntWk_Height, IntWk_Width)
                        Case 6
                            imgSource.RotateFlip(RotateFlipType.Rotate90FlipNone)
                            cg.DrawImage(imgSource, 0, 0, IntWk_Height, IntWk_Width)
                        Case 7
                            imgSource.RotateFlip(RotateFlipType.Rotate90FlipX)
                            cg.DrawImage(imgSource, 0, 0, IntWk_Height, IntWk_Width)
                        Case 8
                            imgSource.RotateFlip(RotateFlipType.Rotate270FlipNone)
                            cg.DrawImage(imgSource, 0, 0, IntWk_Height, IntWk_Width)
                        Case Else
                            cg.DrawImage(imgSource, 0, 0, IntWk_Width, IntWk_Height)
                    End Select
                Else
                    cg.DrawImage(imgSource, 0, 0, IntWk_Width, IntWk_Height)
                End If
            Catch ex As Exception
                ' Any failure while loading, scaling or drawing falls back to the associated icon,
                ' drawn at its own size. The maximum size and the orientation are then ignored.
                imgiconsource = System.Drawing.Icon.ExtractAssociatedIcon(StrVal_SourcePictureFile)

                Dim IntWk_Width As Integer = imgiconsource.Width
                Dim IntWk_Height As Integer = imgiconsource.Height

                bmpReSizeMaxSize = New Bitmap(IntWk_Width, IntWk_Height)
                cg = System.Drawing.Graphics.FromImage(bmpReSizeMaxSize)
                cg.DrawIcon(imgiconsource, 0, 0)
            End Try

            ' The output name is whatever GetCutExtensionName returns for the requested path, with
            ' the chosen format's extension appended. The requested extension is therefore not the
            ' one written.
            StrWk_CopyPictureFile = GetCutExtensionName(StrRef_CopyPictureFile)

            Select Case IntVal_CopyPictureExtension
                Case CopyPictureExtension.jpeg
                    Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
                    ' JPEG quality is fixed at 60 here, whereas SaveBitmap takes it as a
                    ' parameter.
                    Dim myEncoderParameter As New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, System.Convert.ToInt64(60))
                    myEncoderParameters.Param(0) = myEncoderParameter

                    Dim myCodecInfo As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")

                    StrWk_CopyPictureFile = StrWk_CopyPictureFile & ".jpg"

                    bmpReSizeMaxSize.Save(StrWk_CopyPictureFile, myCodecInfo, myEncoderParameters)

                    myEncoderParameter.Dispose()
                    myEncoderParameters.Dispose()
                Case CopyPictureExtension.bmp
                    StrWk_CopyPictureFile = StrWk_CopyPictureFile & ".bmp"

                    bmpReSizeMaxSize.Save(StrWk_CopyPictureFile, System.Drawing.Imaging.ImageFormat.Bmp)

                Case CopyPictureExtension.gif
                    StrWk_CopyPictureFile = StrWk_CopyPictureFile & ".gif"

                    bmpReSizeMaxSize.Save(StrWk_CopyPictureFile, System.Drawing.Imaging.ImageFormat.Gif)
                Case CopyPictureExtension.png
                    StrWk_CopyPictureFile = StrWk_CopyPictureFile & ".png"

                    bmpReSizeMaxSize.Save(StrWk_CopyPictureFile, System.Drawing.Imaging.ImageFormat.Png)
            End Select

            ' The Graphics is released before the bitmap it draws on, and disposing imgSource
            ' releases its lock on the source file.
            If imgiconsource IsNot Nothing Then imgiconsource.Dispose()
            If cg IsNot Nothing Then cg.Dispose() : cg = Nothing
            If imgSource IsNot Nothing Then imgSource.Dispose() : imgSource = Nothing
            If bmpReSizeMaxSize IsNot Nothing Then bmpReSizeMaxSize.Dispose() : bmpReSizeMaxSize = Nothing

            ' An exception in any step above skips this line, so the caller's path stays as passed
            ' and the function returns False.
            StrRef_CopyPictureFile = StrWk_CopyPictureFile

            BlnRt = True

        Catch ex As Exception

        End Try

        Return BlnRt
    End Function

    ''' <summary>
    ''' Standard Width and Height, Rate Size
    ''' </summary>
    ''' <param name="IntVal_SourceWidth"></param>
    ''' <param name="IntVal_SourceHeight"></param>
    ''' <param name="IntVal_StdWidth"></param>
    ''' <param name="IntVal_StdHeight"></param>
    ''' <param name="IntRef_Width"></param>
    ''' <param name="IntRef_Height"></param>
    Public Sub GetRateSize(IntVal_SourceWidth As Integer, IntVal_SourceHeight As Integer, IntVal_StdWidth As Integer, IntVal_StdHeight As Integer, ByRef IntRef_Width As Integer, ByRef IntRef_Height As Integer)
        ' Uses the same smaller-ratio fit as CopyPictureToSizeSelect. For example, 1920x1080 into
        ' 640x640 gives rates 0.3333 and 0.5926, so the result is 640x360. CInt rounds halves to
        ' even, and when the conversion fails (for example, a NaN from two zero source sides) the
        ' ByRef outputs keep their incoming values.
        Try
            Dim FltWk_WidthRate As Single = System.Convert.ToSingle(IntVal_StdWidth) / System.Convert.ToSingle(IntVal_SourceWidth)
            Dim FltWk_HeightRate As Single = System.Convert.ToSingle(IntVal_StdHeight) / System.Convert.ToSingle(IntVal_SourceHeight)

            Dim FltWk_Rate As Single = FltWk_WidthRate

            If FltWk_Rate > FltWk_HeightRate Then
                FltWk_Rate = FltWk_HeightRate
            End If

            IntRef_Width = CInt(IntVal_SourceWidth * FltWk_Rate)
            IntRef_Height = CInt(IntVal_SourceHeight * FltWk_Rate)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picture Data Image Convert
    ''' </summary>
    ''' <param name="ByteVal_Data">Read Data</param>
    ''' <returns></returns>
    Public Function ByteArrayToImage(ByteVal_Data As Byte()) As Image
        ' Decodes an encoded picture held in memory through ImageConverter. Any failure, including
        ' bytes that are not a picture, returns Nothing instead of throwing.
        Dim ImgRt As Image = Nothing

        Try
            Dim imcWk As New System.Drawing.ImageConverter
            ImgRt = DirectCast(imcWk.ConvertFrom(ByteVal_Data), System.Drawing.Image)
        Catch ex As Exception
        End Try

        Return ImgRt
    End Function

    ''' <summary>
    '''   Bitmap Save
    ''' </summary>
    ''' <param name="StrVal_FileName"></param>
    ''' <param name="ClsVal_Bitmap"></param>
    ''' <param name="IntVal_Style"></param>
    ''' <param name="IntVal_Quality"></param>
    ''' <returns></returns>
    Public Function SaveBitmap(StrVal_FileName As String, ClsVal_Bitmap As Bitmap, IntVal_Style As SavePicturStyle, Optional IntVal_Quality As Integer = 100) As Boolean
        ' Returns True once the save succeeded, but the caller is not given the final file name,
        ' which GetCutExtensionName's result plus the style's extension decide.
        Dim BlnRt As Boolean = False

        Try
            If IsFile(StrVal_FileName) = False Then
                DeleteFile(StrVal_FileName)
            End If

            Dim StrWk_FileName As String = StrVal_FileName
            StrWk_FileName = GetCutExtensionName(StrWk_FileName)

            Select Case IntVal_Style
                Case SavePicturStyle.jpeg
                    Dim myEncoderParameters As New System.Drawing.Imaging.EncoderParameters(1)
                    ' The JPEG quality is the one the caller passes (100 by default).
                    Dim myEncoderParameter As New System.Drawing.Imaging.EncoderParameter(System.Drawing.Imaging.Encoder.Quality, System.Convert.ToInt64(IntVal_Quality))
                    myEncoderParameters.Param(0) = myEncoderParameter

                    Dim myCodecInfo As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")

                    StrWk_FileName = StrWk_FileName & ".jpg"

                    ClsVal_Bitmap.Save(StrWk_FileName, myCodecInfo, myEncoderParameters)

                    myEncoderParameter.Dispose()
                    myEncoderParameters.Dispose()
                Case SavePicturStyle.bmp
                    StrWk_FileName = StrWk_FileName & ".bmp"

                    ClsVal_Bitmap.Save(StrWk_FileName, System.Drawing.Imaging.ImageFormat.Bmp)

                Case SavePicturStyle.gif
                    StrWk_FileName = StrWk_FileName & ".gif"

                    ClsVal_Bitmap.Save(StrWk_FileName, System.Drawing.Imaging.ImageFormat.Gif)
                Case SavePicturStyle.png
                    StrWk_FileName = StrWk_FileName & ".png"

                    ClsVal_Bitmap.Save(StrWk_FileName, System.Drawing.Imaging.ImageFormat.Png)
                Case SavePicturStyle.Tiff
                    ' TIFF output uses the three-letter ".tif" extension.
                    StrWk_FileName = StrWk_FileName & ".tif"

                    ClsVal_Bitmap.Save(StrWk_FileName, System.Drawing.Imaging.ImageFormat.Tiff)
            End Select

            BlnRt = True
        Catch ex As Exception
        End Try

        Return BlnRt
    End Function

    ''' <summary>
    ''' Dot-color reversal
    ''' </summary>
    ''' <param name="ClsVal_Color">Source Color</param>
    ''' <returns>Returns the reversed color</returns>
    Public Function GetReversalColor(ClsVal_Color As Color) As Color
        ' Starts as the input, so a failure returns the original colour unchanged.
        Dim ClsRt As Color = ClsVal_Color

        Try
            ' XOR with &HFF gives 255 minus each channel while alpha is kept. For example, (A 255,
            ' R 10, G 200, B 255) becomes (255, 245, 55, 0).
            ClsRt = System.Drawing.Color.FromArgb(ClsVal_Color.A, ClsVal_Color.R Xor &HFF, ClsVal_Color.G Xor &HFF, ClsVal_Color.B Xor &HFF)

        Catch ex As Exception
        End Try

        Return ClsRt
    End Function
End Module
