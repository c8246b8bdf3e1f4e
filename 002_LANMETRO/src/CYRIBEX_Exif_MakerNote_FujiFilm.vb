' Handles the FujiFilm maker-note step: SetMakerNote_FujiFilm takes the offset, the full Exif
' bytes and the shared entry list by reference, and as written returns False with no entries
' added.
Option Explicit On
Option Strict On

Public Class CYRIBEX_Exif_MakerNote_FujiFilm
    Implements IDisposable

#Region "Dispose"
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try

        Catch ex As Exception
        End Try
    End Sub
#End Region


    Public Function SetMakerNote_FujiFilm(ByVal IntVal_Offset As Integer,
                                ByVal ByteVal_AllExifInfo() As Byte, ByRef ClsRef_MakerNote As CYRIBEX_Exif_MakerNote) As Boolean

        SetMakerNote_FujiFilm = False

        Try

        Catch ex As Exception
        End Try

    End Function


End Class
