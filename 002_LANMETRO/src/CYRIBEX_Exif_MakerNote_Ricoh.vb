' Handles the Ricoh maker-note step. It keeps the maker and model names, a UTF-8 encoding, a flag,
' and the preview JPEG start and size, all of which begin unset, with -1 for the preview values.
Option Explicit On
Option Strict On

Public Class CYRIBEX_Exif_MakerNote_Ricoh
    Implements IDisposable

#Region "Dispose"
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try

        Catch ex As Exception
        End Try
    End Sub
#End Region

    Private Cls_TEncode As System.Text.Encoding = System.Text.Encoding.UTF8
    Private BlnCls_ChangeDataKind As Boolean = False
    Private StrCls_Model As String = Nothing
    Private StrCls_Maker As String = Nothing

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

    ''' <summary>
    ''' Beyond the common offset, bytes and entry list, this takes the maker-note size and its own
    ''' offset plus the maker and model names; as written, it returns False and leaves
    ''' ClsRef_MakerNote unchanged.
    ''' </summary>
    Public Function SetMakerNote_Ricoh(ByVal IntVal_Offset As Integer,
                                ByVal ByteVal_AllExifInfo() As Byte, ByRef ClsRef_MakerNote As CYRIBEX_Exif_MakerNote,
                                ByVal LngVal_EntryOffset As Long, ByVal IntVal_Size As Integer, ByVal IntVal_MakerNoteOffset As Integer,
                                ByVal StrVal_Maker As String, ByVal StrVal_Model As String) As Boolean

        SetMakerNote_Ricoh = False

        Try


        Catch ex As Exception
        End Try

    End Function

End Class
