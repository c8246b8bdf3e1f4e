' Handles the Pentax maker-note step and keeps per-camera state between its members. That state is
' the maker and model names, a focal-length and a lens-info classification, date and time offsets,
' and the preview JPEG start and size. SetMakerNote_Pentax takes offsets, the full Exif bytes, the
' shared entry list by reference, and the maker and model; as written, it returns False and adds
' no entries.
Option Explicit On
Option Strict On

Public Class CYRIBEX_Exif_MakerNote_Pentax
    Implements IDisposable

#Region "Dispose"
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try

        Catch ex As Exception
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' Private classification stored in IntCls_FocalLengthType; Unknown (0) is the starting value
    ''' until a type is chosen.
    ''' </summary>
    Private Enum Pentax_MakerNote_LengthType
        Unknown = 0
        Type_10 = 10
        Type_100 = 100
    End Enum

    ''' <summary>
    ''' Private classification stored in IntCls_LensInfoType, which also starts as Unknown (0).
    ''' </summary>
    Private Enum Pentax_MakerNote_LensInfoType
        Unknown = 0
        Type_1 = 1
        Type_2 = 2
    End Enum

    Private Cls_TEncode As System.Text.Encoding = System.Text.Encoding.UTF8
    Private BlnCls_ChangeDataKind As Boolean = False
    Private StrCls_Model As String = Nothing
    Private StrCls_Maker As String = Nothing
    Private IntCls_FocalLengthType As CYRIBEX_Exif_MakerNote_Pentax.Pentax_MakerNote_LengthType = Pentax_MakerNote_LengthType.Unknown
    Private IntCls_LensInfoType As CYRIBEX_Exif_MakerNote_Pentax.Pentax_MakerNote_LensInfoType = Pentax_MakerNote_LensInfoType.Unknown

    ''' <summary>
    ''' Both offsets start at -1, the same not-set value used by the preview fields.
    ''' </summary>
    Private IntCls_PentaxDateOffset As Integer = -1
    Private IntCls_PentaxTimeOffset As Integer = -1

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

    Public Function SetMakerNote_Pentax(ByVal IntVal_Offset As Integer,
                                ByVal ByteVal_AllExifInfo() As Byte, ByRef ClsRef_MakerNote As CYRIBEX_Exif_MakerNote,
                                ByVal LngVal_EntryOffset As Long, ByVal StrVal_Maker As String, ByVal StrVal_Model As String) As Boolean

        SetMakerNote_Pentax = False

        Try

        Catch ex As Exception
        End Try

    End Function

End Class
