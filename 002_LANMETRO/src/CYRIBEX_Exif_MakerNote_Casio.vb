' Handles the Casio maker-note step through SetMakerNote_Casio. It takes offsets, the full Exif
' bytes, the shared entry list by reference, the camera model and a white-balance mode from
' CYRIBEX_Casio_Exif_WB; as written, it returns False and adds no entries, and Dispose releases
' nothing.
Option Explicit On
Option Strict On

Public Class CYRIBEX_Exif_MakerNote_Casio
    Implements IDisposable

#Region "Dispose"
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try

        Catch ex As Exception
        End Try
    End Sub
#End Region

    Public Enum CYRIBEX_Casio_Exif_WB
        Unknown = 0
        Auto = 1
        Manual = 2
    End Enum

    Public Function SetMakerNote_Casio(ByVal IntVal_Offset As Integer,
                                ByVal ByteVal_AllExifInfo() As Byte, ByRef ClsRef_MakerNote As CYRIBEX_Exif_MakerNote,
                                ByVal LngVal_EntryOffset As Long, ByVal StrVal_Model As String,
                                ByVal IntVal_WB As CYRIBEX_Exif_MakerNote_Casio.CYRIBEX_Casio_Exif_WB) As Boolean

        SetMakerNote_Casio = False

        Try

        Catch ex As Exception
        End Try

    End Function

End Class
