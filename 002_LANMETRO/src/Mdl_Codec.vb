''' <summary>
''' Looks up an installed GDI+ image encoder whose MIME type matches the requested one, comparing
''' both strings in upper case, and returns the first match. The whole string must match, so
''' "image/jpeg" matches only that MIME type. When nothing matches, or an exception is raised and
''' ignored, the result is Nothing.
''' </summary>
Module Mdl_Codec
#Region "コーデック関連"
    ''' <summary>
    ''' MimeTypeをもとにイメージエンコーダを返す
    ''' </summary>
    ''' <param name="StrVal_Type">MimeType.PNGなど</param>
    ''' <returns>該当なしの場合、Nothing</returns>
    ''' <remarks></remarks>
    Public Function GetEncoderInfo(ByVal StrVal_Type As String) As System.Drawing.Imaging.ImageCodecInfo
        Dim RetClsCodecInfo As System.Drawing.Imaging.ImageCodecInfo = Nothing            '戻り値

        Try
            For Each ClsWk_Codec As System.Drawing.Imaging.ImageCodecInfo In System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
                '.jpgを変換する場合、.jpegをみつけると対象となってしまうため
                If ClsWk_Codec.MimeType.ToUpper = StrVal_Type.ToUpper Then
                    RetClsCodecInfo = ClsWk_Codec
                    Exit For
                End If
            Next ClsWk_Codec
        Catch ex As Exception
        End Try

        Return RetClsCodecInfo

    End Function
#End Region

End Module
