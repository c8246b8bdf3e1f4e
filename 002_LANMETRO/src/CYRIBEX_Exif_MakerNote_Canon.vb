' Handles the Canon maker-note step. SetMakerNote_Canon receives the entry offset, the TIFF header
' offset, the full Exif bytes and the shared entry list by reference; as written, it returns False
' without adding entries, and Dispose releases nothing.
Option Explicit On
Option Strict On

Public Class CYRIBEX_Exif_MakerNote_Canon
    Implements IDisposable

#Region "Dispose"
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try

        Catch ex As Exception
        End Try
    End Sub
#End Region


    Public Function SetMakerNote_Canon(ByVal IntVal_Offset As Integer, ByVal IntVal_TiffOffset As Integer,
                                ByVal ByteVal_AllExifInfo() As Byte, ByRef ClsRef_MakerNote As CYRIBEX_Exif_MakerNote) As Boolean

        SetMakerNote_Canon = False

        Try

        Catch ex As Exception
        End Try

    End Function


End Class
