' Draws anti-aliased, rotated text onto a bitmap held by a PictureBox, and declares module-wide
' state and constants. Init must run first: it gives the PictureBox a blank bitmap, and
' PicPrintTextString draws into that bitmap through Graphics.FromImage. Text placement comes from
' the X/Y arguments, and the font name, size and angle come from TypeMdl_FontInfo. Both methods
' catch every exception and report failure only through a False return value.
Option Strict On
Option Explicit On

Imports System.Security.AccessControl
Imports System.Security.Principal
Imports LANMETRO.LANMETRO_Constants
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D


Imports CsOSIDLibrary

Partial Module Mdl_ProgramRegKeyCheck

    'デバック用
    Public IntPub_Debug_Check_LoopNo As Integer = 0
    ''' <summary>
    ''' Array bounds in VB are inclusive, so IntPub_Debug_Check_No(100) has 101 elements (0 to 100)
    ''' and BlnPub_Debug_Check25(24) has 25 (0 to 24).
    ''' </summary>
    Public IntPub_Debug_Check_No(100) As Integer
    Public BlnPub_Debug_Check25(24) As Boolean


    ' プログラムレベル
    Private Const CstIntMdl_CheckSumSize As Integer = 1064
    Private Const CstIntMdl_RegKeyInfoSize As Integer = 64
    Private Const CstIntMdl_CheckKeyPointerSize As Integer = 4
    Private Const CstIntMdl_CreateCheckRegKeySize As Integer = 180
    Public ClsPub_PG_RUN_INFO As New NSDPGName.CYRIBEX_PG_INFO
    Public ClsPub_PG_RUN_NAME_INFO As New NSDPGName.CYRIBEX_PG_Name_Info

    Public BlnPub_SampleLock As Boolean = False

    ''' <summary>
    ''' Starts False. Outside code reads it only through IsSingleProgramKey.
    ''' </summary>
    Private BlnMdl_SingleProgramKey As Boolean = False

    Private StrMdl_MyIniName As String = Nothing

    Private Const CstIntMdl_Key_AllMask As Integer = &H104I
    ''' <summary>
    ''' Key1 gives its table the value &amp;H100 and BlackMove the value &amp;H102, while Key2 uses
    ''' the same two values the other way round, so the Key1 and Key2 constants cannot be swapped.
    ''' </summary>
    Private Const CstIntMdl_Key1_Key0StartNo As Integer = &H80I
    Private Const CstIntMdl_Key1_TableStartNo As Integer = &H100I
    Private Const CstIntMdl_Key1_BlackMoveStartNo As Integer = &H102I

    Private Const CstIntMdl_Key2_SourceStartNo As Integer = &H80I
    Private Const CstIntMdl_Key2_BlackMoveStartNo As Integer = &H100I
    Private Const CstIntMdl_Key2_TableStartNo As Integer = &H102I

    Private Const CstIntMdl_Key3_Key0StartNo As Integer = &H82I
    Private Const CstIntMdl_Key3_TableStartNo As Integer = &H102I


#Region "   書式設定"

    ''' <summary>
    ''' The origin is moved to (X, Y) and then rotated, so the string drawn at (0, 0) turns around
    ''' its own anchor point. Rotating first would rotate the offset as well. For example, X=10,
    ''' Y=20 and angle 90 start the text at (10, 20) and run it downward. The control is not
    ''' repainted here. A null Image or an indexed-format image makes FromImage throw, and the
    ''' function then returns False.
    ''' </summary>
    Public Function PicPrintTextString(ByRef CtrlPara_Pic As PictureBox, ByVal IntPara_X As Integer, ByVal IntPara_Y As Integer, ByVal StrRef_String As String, ByRef BrushesVal As System.Drawing.Brush) As Boolean
        Dim BlnRtnCd As Boolean = False

        Try
            Using g As System.Drawing.Graphics = Graphics.FromImage(CtrlPara_Pic.Image)
                Using MojiFont As System.Drawing.Font = New System.Drawing.Font(TypeMdl_FontInfo.Str_FontName, CSng(TypeMdl_FontInfo.Int_Size))
                    ' キレイに描画指定
                    g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                    g.TranslateTransform(IntPara_X, IntPara_Y)
                    g.RotateTransform(TypeMdl_FontInfo.Int_Angle)
                    g.DrawString(StrRef_String, MojiFont, BrushesVal, 0.0F, 0.0F)
                    BlnRtnCd = True
                End Using
            End Using

        Catch ex As Exception
        End Try

        Return BlnRtnCd
    End Function

    ''' <summary>
    ''' Replaces the control's Image with a new blank bitmap of the control's current size. A zero
    ''' width or height makes the Bitmap constructor throw, so the function returns False and the
    ''' Image is left unchanged.
    ''' </summary>
    Public Function Init(ByRef CtrlPara_Pic As PictureBox) As Boolean
        Dim BlnRtnCd As Boolean = False

        Try
            ' テキスト用の空ビットマップを生成する
            Dim bmp As Bitmap = New Bitmap(CtrlPara_Pic.Width, CtrlPara_Pic.Height)
            ' テキスト用ビットマップをピクチャボックスにセットする
            CtrlPara_Pic.Image = bmp
            BlnRtnCd = True

        Catch ex As Exception
        End Try
        Return BlnRtnCd
    End Function

#End Region

#Region "   フォントTYPE"
    'フォント書式
    Private Const LOGPIXELSY = 90
    Private Const DEFAULT_CHARSET = 1
    '太さ
    Private Const FW_BOLD = 700
    Private Const FW_NORMAL = 400

#End Region

#Region "   背景書式TYPE"
    ''' <summary>
    ''' These are Win32 pen-style (PS_) and brush-style (BS_) values. BS_HOLLOW is an alias, so it
    ''' equals BS_NULL (1).
    ''' </summary>
    Private Const PS_GEOMETRIC As Integer = 65536

    Private Const PS_SOLID As Integer = 0

    Private Const PS_DASH As Integer = 1

    Private Const PS_DOT As Integer = 2

    Private Const PS_DASHDOT As Integer = 3

    Private Const PS_DASHDOTDOT As Integer = 4

    Private Const PS_NULL As Integer = 5

    Private Const PS_INSIDEFRAME As Integer = 6

    Private Const BS_SOLID As Integer = 0

    Private Const BS_NULL As Integer = 1

    Private Const BS_HOLLOW As Integer = BS_NULL

    Private Const BS_HATCHED As Integer = 2

    Private Const BS_PATTERN As Integer = 3

    Private Const BS_INDEXED As Integer = 4

    Private Const BS_DIBPATTERN As Integer = 5

    Private Const BS_DIBPATTERNPT As Integer = 6

    Private Const BS_PATTERN8X8 As Integer = 7

    Private Const BS_DIBPATTERN8X8 As Integer = 8

    Private Const BS_MONOPATTERN As Integer = 9

    Private TypeMdl_FontInfo As FontInfoType

#End Region

#If False Then
    ''' <summary>
    ''' Under #If False, this structure is not compiled. Its three fields match what
    ''' PicPrintTextString reads from TypeMdl_FontInfo.
    ''' </summary>
    Structure FontInfoType
        Public Str_FontName As String          'フォント名(16)
        Public Int_Size As Integer             'フォントポイント
        Public Int_Angle As Integer            '回転角度
    End Structure
#End If

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until it is given elements, and indexing it before
    ''' then throws.
    ''' </summary>
    Public IntPub_RegKey() As Integer

    ''' <summary>
    ''' Has 256 entries (0 to 255), one for each possible byte value.
    ''' </summary>
    Public BytePub_DecodeBase64No(255) As Byte

    Private Const IntPub_Key0Size As Integer = 64

    Public StrPub_PgCommandLineValue() As String
    Public IntPub_PgCommandLineValueCount As Integer
    Public IntPub_RegKeyRetryCount As Integer
    Public IntPub_RegKeyRetryMaxCount As Integer
    Public IntPub_DummyProgramSerialNo01 As Integer
    Public IntPub_DummyProgramSerialNo02 As Integer
    Public StrPub_CustomizationName As String
    Public StrPub_CustomizationDispName As String
    Public IntPub_RunningLevel As Integer
    Public BlnPub_RunningDay As Boolean
    Public DatePub_RunningDay As Date
    Public BlnPub_SampleProgram As Boolean
    Public DatePub_OkProgramDate As Date
    Public DatePub_RegkeyDate As Date
    Public StrPub_MyConputerName As String
    Public IntPub_PgLoaderCheckValue_Minus1 As Integer
    Public IntPub_RegKeyCheckValue_1 As Integer
    Public IntPub_RegKeyCheckValue_2 As Integer
    Public IntPub_AcpCheckValue_3 As Integer
    Public IntPub_PgLoaderSetNoValue_01 As Integer
    Public IntPub_PgLoaderSetNoValue_02 As Integer
    Public IntPub_PgLoaderSetNoValue_03 As Integer
    Public IntPub_PgLoaderSetNoValue_04 As Integer
    Public IntPub_RegKey2Len As Integer

    ''' <summary>
    ''' Error codes run from 0 to 4, and 0 means no error.
    ''' </summary>
    Private Const CstIntPub_Err_No As Integer = 0
    Private Const CstIntPub_Err_FolderName As Integer = 1
    Private Const CstIntPub_Err_FoundFile As Integer = 2
    Private Const CstIntPub_Err_FoundFolder As Integer = 3
    Private Const CstIntPub_Err_NotMakeFolder As Integer = 4

    ''' <summary>
    ''' Each FILE_ATTRIBUTE_ value is a distinct power of two, so several can be combined with Or
    ''' and tested with And. For example, READONLY Or HIDDEN = 3.
    ''' </summary>
    Private Const FILE_ATTRIBUTE_READONLY As Integer = 1
    Private Const FILE_ATTRIBUTE_HIDDEN As Integer = 2
    Private Const FILE_ATTRIBUTE_SYSTEM As Integer = 4
    Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = 16
    Private Const FILE_ATTRIBUTE_ARCHIVE As Integer = 32
    Private Const FILE_ATTRIBUTE_ENCRYPTED As Integer = 64
    Private Const FILE_ATTRIBUTE_NORMAL As Integer = 128
    Private Const FILE_ATTRIBUTE_TEMPORARY As Integer = 256
    Private Const FILE_ATTRIBUTE_SPARSE_FILE As Integer = 512
    Private Const FILE_ATTRIBUTE_REPARSE_POINT As Integer = 1024
    Private Const FILE_ATTRIBUTE_COMPRESSED As Integer = 2048
    Private Const FILE_ATTRIBUTE_OFFLINE As Integer = 4096
    Private Const FILE_ATTRIBUTE_NOT_CONTENT_INDEXED As Integer = 8192
    Private Const INVALID_HANDLE_VALUE As Integer = -1
    Private Const MAX_PATH As Short = 260

    Private DateMdl_CheckDay As Date

    ''' <summary>
    ''' Gives read-only access to BlnMdl_SingleProgramKey, so outside code cannot change the flag
    ''' directly.
    ''' </summary>
    Public Function IsSingleProgramKey() As Boolean
        Return BlnMdl_SingleProgramKey
    End Function

End Module
