' Handles the Nikon maker-note step and exposes where an embedded preview JPEG starts and how
' large it is. SetMakerNote_Nikon takes offsets, the full Exif bytes and the shared entry list by
' reference; as written, it returns False without changing the list.
Option Explicit On
Option Strict On

Public Class CYRIBEX_Exif_MakerNote_Nikon
    Implements IDisposable

#Region "Dispose"
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try

        Catch ex As Exception
        End Try
    End Sub
#End Region

    Private Cls_TEncode As System.Text.Encoding = System.Text.Encoding.UTF8
    ''' <summary>
    ''' Starts at -1, meaning no preview position has been recorded; callers read it through
    ''' PreviewImageStartState.
    ''' </summary>
    Private IntCls_ThumbnailJPEG_STATE As Integer = -1
    Public ReadOnly Property PreviewImageStartState() As Integer
        Get
            Return IntCls_ThumbnailJPEG_STATE
        End Get
    End Property
    Private IntCls_ThumbnailJPEG_SIZE As Integer = -1
    Public ReadOnly Property PreviewImageSize() As Integer
        Get
            Return IntCls_ThumbnailJPEG_SIZE
        End Get
    End Property

    Public Function SetMakerNote_Nikon(ByVal IntVal_Offset As Integer,
                                ByVal ByteVal_AllExifInfo() As Byte, ByRef ClsRef_MakerNote As CYRIBEX_Exif_MakerNote,
                                ByVal LngVal_EntryOffset As Long) As Boolean

        SetMakerNote_Nikon = False


        Try


        Catch ex As Exception
        End Try

    End Function


End Class
