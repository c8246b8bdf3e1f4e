' Handles the Panasonic maker-note step: SetMakerNote_Panasonic takes offsets, the full Exif
' bytes, the shared entry list by reference and the model, and as written returns False.
Option Explicit On
Option Strict On

Public Class CYRIBEX_Exif_MakerNote_Panasonic
    Implements IDisposable

#Region "Dispose"
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try

        Catch ex As Exception
        End Try
    End Sub
#End Region

    Public Function SetMakerNote_Panasonic(ByVal IntVal_Offset As Integer,
                                ByVal ByteVal_AllExifInfo() As Byte, ByRef ClsRef_MakerNote As CYRIBEX_Exif_MakerNote,
                                ByVal LngVal_EntryOffset As Long, ByVal StrVal_Model As String) As Boolean

        SetMakerNote_Panasonic = False

        Try


        Catch ex As Exception
        End Try


    End Function


End Class
