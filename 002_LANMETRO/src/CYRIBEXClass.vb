''' <summary>
''' プログラム全体で使用するクラス
''' </summary>
''' <remarks></remarks>
Public Class CYRIBEXClass

#Region "フォント関連"

    ''' <summary>
    ''' フォント関連
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlRoot("N_FontI")>
    Public Class CYRIBEX_FontInfo : Implements IDisposable

        ''' <summary>
        ''' Fills the name list with each installed family that can draw the Regular style, in the
        ''' order InstalledFontCollection returns them. Families that offer only Bold or Italic are
        ''' left out, so the list can be shorter than the installed set. The array grows by one slot
        ''' per kept name through ReDim Preserve. If no family qualifies, or enumeration throws, the
        ''' list stays Nothing and the constructor still returns normally.
        ''' </summary>
        Public Sub New()
            Me.Str_UseInstalledFontCollection_FontName = Nothing
            Try
                'インストールされているフォントファミリ名を取得
                Using InstalledFontCollection As New System.Drawing.Text.InstalledFontCollection
                    Dim FontFamilies() As System.Drawing.FontFamily
                    Dim ThisFontFamily As System.Drawing.FontFamily
                    ' Counts kept names only, so it is both the next free slot and, after the
                    ' loop, the array length. For example, with three families where the second
                    ' lacks Regular, the names land in slots 0 and 1.
                    Dim Int_FontIndex As Integer = 0
                    'インストールされているすべてのフォントの配列を取得
                    FontFamilies = InstalledFontCollection.Families
                    'すべてのフォントを順に処理する
                    For Each ThisFontFamily In FontFamilies
                        'Regularスタイルがサポートされているかどうかを取得
                        If ThisFontFamily.IsStyleAvailable(FontStyle.Regular) = True Then
                            'フォント名を格納する
                            ReDim Preserve Me.Str_UseInstalledFontCollection_FontName(Int_FontIndex)
                            Me.Str_UseInstalledFontCollection_FontName(Int_FontIndex) = ThisFontFamily.Name
                            Int_FontIndex = Int_FontIndex + 1
                        End If
                    Next
                End Using
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Only drops the reference to the name array. The font collection was already released by
        ''' the Using block in the constructor, so nothing else is held. After this, UseFontNameList
        ''' returns Nothing.
        ''' </summary>
        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Try
                If Me.Str_UseInstalledFontCollection_FontName IsNot Nothing Then
                    Me.Str_UseInstalledFontCollection_FontName = Nothing
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Str_UseInstalledFontCollection_FontName() As String = Nothing
        ''' <summary>
        ''' Returns the stored array itself, so writing into it changes what later callers see.
        ''' Nothing means no font with a Regular style was found, or Dispose has run.
        ''' </summary>
        Public ReadOnly Property UseFontNameList() As String()
            Get
                Return Me.Str_UseInstalledFontCollection_FontName
            End Get
        End Property
        ''' <summary>
        ''' フォント情報の精査（同一フォント化を行っているか？）
        ''' </summary>
        ''' <param name="ClsVal_FontInfo1"></param>
        ''' <param name="ClsVal_FontInfo2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsEqualFont(ByVal ClsVal_FontInfo1 As CYRIBEXClass.CYRIBEX_FontInfo.CYRIBEXFontInfo, ByVal ClsVal_FontInfo2 As CYRIBEXClass.CYRIBEX_FontInfo.CYRIBEXFontInfo) As Boolean
            ' Compares two stored descriptions field by field: name, size, the four style flags
            ' and color. It returns False at the first difference. If either argument is Nothing,
            ' the first field access throws and the catch leaves the preset False, so two Nothing
            ' arguments also give False.
            IsEqualFont = False
            Try

                With ClsVal_FontInfo1
                    If .FontName <> ClsVal_FontInfo2.FontName Then
                        Return False
                    End If
                    If .FontSize <> ClsVal_FontInfo2.FontSize Then
                        Return False
                    End If
                    If .FontBold <> ClsVal_FontInfo2.FontBold Then
                        Return False
                    End If
                    If .FontItalic <> ClsVal_FontInfo2.FontItalic Then
                        Return False
                    End If
                    If .FontStrikeout <> ClsVal_FontInfo2.FontStrikeout Then
                        Return False
                    End If
                    If .FontUnderline <> ClsVal_FontInfo2.FontUnderline Then
                        Return False
                    End If
                    ' FontColor is not serialized, and the serializer runs the constructor, which
                    ' sets Black. Two descriptions freshly loaded from XML therefore compare equal
                    ' on color whatever their File_FontColor bytes hold.
                    If .FontColor <> ClsVal_FontInfo2.FontColor Then
                        Return False
                    End If
                    Return True
                End With
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' フォント情報の精査（同一フォント化を行っているか？）
        ''' </summary>
        ''' <param name="ClsVal_FontInfo1"></param>
        ''' <param name="ClsVal_FontInfo2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsEqualFont(ByVal ClsVal_FontInfo1 As CYRIBEXClass.CYRIBEX_FontInfo.CYRIBEXFontInfo, ByVal ClsVal_FontInfo2 As System.Drawing.Font) As Boolean
            ' Compares a stored description with a live Font on name, size and the four style
            ' flags. Color is not part of Font and is not checked. If exactly one argument is
            ' Nothing, the guards below return False. If both are Nothing, the guards pass, the
            ' first member access throws, and the catch returns the preset False.
            IsEqualFont = False
            Try
                If ClsVal_FontInfo1 Is Nothing AndAlso ClsVal_FontInfo2 IsNot Nothing Then
                    Return False
                End If
                If ClsVal_FontInfo1 IsNot Nothing AndAlso ClsVal_FontInfo2 Is Nothing Then
                    Return False
                End If

                With ClsVal_FontInfo1
                    ' Font.Name reports the family actually used. When the requested family is not
                    ' installed, GDI+ substitutes another family, so a description naming a
                    ' missing family never matches a Font built from it.
                    If .FontName <> ClsVal_FontInfo2.Name Then
                        Return False
                    End If
                    ' Font.Size is in the font's own Unit. GetFont builds fonts in points, so a
                    ' font it returns matches its source description here.
                    If .FontSize <> ClsVal_FontInfo2.Size Then
                        Return False
                    End If
                    If .FontBold <> ClsVal_FontInfo2.Bold Then
                        Return False
                    End If
                    If .FontItalic <> ClsVal_FontInfo2.Italic Then
                        Return False
                    End If
                    If .FontStrikeout <> ClsVal_FontInfo2.Strikeout Then
                        Return False
                    End If
                    If .FontUnderline <> ClsVal_FontInfo2.Underline Then
                        Return False
                    End If

                    Return True
                End With
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' フォント情報取得
        ''' </summary>
        ''' <param name="ClsVal_FontInfo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetFont(ByVal ClsVal_FontInfo As CYRIBEXClass.CYRIBEX_FontInfo.CYRIBEXFontInfo) As System.Drawing.Font
            ' The four flags are OR-ed into one FontStyle that starts from Nothing, which for this
            ' enum is 0, Regular. For example, Bold and Underline set gives Bold (1) Or Underline
            ' (4) = 5. Color is ignored because Font has no color. If construction throws, such as
            ' for a size of 0 or less, the result stays Nothing. The caller owns the returned Font
            ' and must dispose it.
            GetFont = Nothing
            Try
                Dim FontStyle As Drawing.FontStyle = Nothing

                With ClsVal_FontInfo
                    If ClsVal_FontInfo.FontBold = True Then
                        FontStyle = FontStyle Or Drawing.FontStyle.Bold
                    End If
                    If .FontItalic = True Then
                        FontStyle = FontStyle Or Drawing.FontStyle.Italic
                    End If
                    If .FontStrikeout = True Then
                        FontStyle = FontStyle Or Drawing.FontStyle.Strikeout
                    End If
                    If .FontUnderline = True Then
                        FontStyle = FontStyle Or Drawing.FontStyle.Underline

                    End If
                    Return New System.Drawing.Font(ClsVal_FontInfo.FontName, ClsVal_FontInfo.FontSize, FontStyle)

                End With

            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' The attribute strings, not the VB names, decide the XML text. Renaming a field keeps old
        ''' files readable. Changing an attribute string makes existing files load that field at its
        ''' constructor default, because the serializer skips elements it does not recognize.
        ''' </summary>
        <System.Xml.Serialization.XmlRoot("NFI_NTFI")>
        Public Class CYRIBEXFontInfo : Implements ICloneable

            <System.Xml.Serialization.XmlElement("FontName")>
            Public FontName As String
            <System.Xml.Serialization.XmlElement("FontSize")>
            Public FontSize As Single
            <System.Xml.Serialization.XmlElement("FontBold")>
            Public FontBold As Boolean
            <System.Xml.Serialization.XmlElement("FontItalic")>
            Public FontItalic As Boolean
            <System.Xml.Serialization.XmlElement("FontStrikeout")>
            Public FontStrikeout As Boolean
            <System.Xml.Serialization.XmlElement("FontUnderline")>
            Public FontUnderline As Boolean
            ''' <summary>
            ''' The serializer skips FontColor; File_FontColor is what is written, under the element
            ''' name FontColor, as its A, B, G and R bytes. Nothing in this class converts between
            ''' the two, so the code that fills them has to keep them consistent.
            ''' </summary>
            <System.Xml.Serialization.XmlIgnore()>
            Public FontColor As System.Drawing.Color
            ''' <summary>
            ''' The constructor leaves this Nothing, and while it is Nothing the serializer writes
            ''' no FontColor element at all.
            ''' </summary>
            <System.Xml.Serialization.XmlElement("FontColor")>
            Public File_FontColor As CYRIBEXClass.CYRIBEX_ColorInfo.FileColor

            ''' <summary>
            ''' Defaults are the system menu font family at size 12, no style flags and black.
            ''' Passing a default description to GetFont therefore gives a Regular 12-point font in
            ''' the menu font family.
            ''' </summary>
            Public Sub New()
                Me.FontName = System.Windows.Forms.SystemInformation.MenuFont.Name
                Me.FontSize = 12
                Me.FontBold = False
                Me.FontItalic = False
                Me.FontStrikeout = False
                Me.FontUnderline = False
                Me.FontColor = System.Drawing.Color.Black
            End Sub

            ''' <summary>
            ''' MemberwiseClone copies the value fields and the string reference. File_FontColor is
            ''' a class, so the clone shares the same FileColor object, and changing its bytes
            ''' through one copy shows in the other. Clone that object as well when an independent
            ''' copy is needed.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Return Me.MemberwiseClone
            End Function

        End Class

    End Class

#End Region

#Region "色関連"

    ''' <summary>
    ''' 色関連クラス
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlRoot("N_ColorI")>
    Public Class CYRIBEX_ColorInfo
        ''' <summary>
        ''' Holds a color as four plain bytes so it can go to XML. System.Drawing.Color exposes its
        ''' channels only as read-only properties, which XmlSerializer does not write.
        ''' </summary>
        <System.Xml.Serialization.XmlRoot("NPT_FC")>
        Public Class FileColor : Implements ICloneable

            ''' <summary>
            ''' Each channel is 0 to 255 and is written as a decimal number under its single-letter
            ''' element.
            ''' </summary>
            <System.Xml.Serialization.XmlElement("A")>
            Public A As Byte
            <System.Xml.Serialization.XmlElement("B")>
            Public B As Byte
            <System.Xml.Serialization.XmlElement("G")>
            Public G As Byte
            <System.Xml.Serialization.XmlElement("R")>
            Public R As Byte

            ''' <summary>
            ''' All four fields are value types, so MemberwiseClone gives a fully independent copy.
            ''' </summary>
            Public Function Clone() As Object Implements System.ICloneable.Clone
                Return Me.MemberwiseClone
            End Function

        End Class

    End Class

#End Region

#Region "文字エンコード関連"

    ''' <summary>
    ''' エンコード関連クラス（コンボボックス用格納）
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_EncodeInfo

        ''' <summary>
        ''' A display name paired with the encoding it stands for, kept together so one object can
        ''' be a list or combo box item.
        ''' </summary>
        Private Str_Name As String = Nothing
        Private Enc As System.Text.Encoding = Nothing

        ''' <summary>
        ''' Stores both arguments exactly as given. No check is made, so a Nothing encoding is kept
        ''' and Encode later returns Nothing.
        ''' </summary>
        Public Sub New(ByVal ByVal_Name As String, ByVal ByVal_Enc As System.Text.Encoding)
            Try
                Str_Name = ByVal_Name
                Enc = ByVal_Enc
            Catch ex As Exception

            End Try
        End Sub

        Public ReadOnly Property Encode() As System.Text.Encoding
            Get
                Return Me.Enc
            End Get
        End Property
        ''' <summary>
        ''' この構造体の情報を表す文字列を返す
        ''' </summary>
        ''' <returns>この構造体の情報を表すString</returns>
        Public Overrides Function ToString() As String
            ' List and combo controls display an item through ToString, so this name is what the
            ' user sees. The name must not be Nothing, because calling ToString on it would throw
            ' and this member has no catch.
            Return Str_Name.ToString()
        End Function
    End Class
#End Region

#Region "プリンタ関連"

    ''' <summary>
    ''' プリンタステータス情報-----------3000
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_PrinterInfo


        ''' <summary>
        ''' Full path of this printer information folder. It is Nothing until SetInfomation stores a
        ''' path or the property is set directly.
        ''' </summary>
        Private StrCls_InformationFolderPath As String = Nothing
        Public Property InformationFolder() As String
            Get
                Return StrCls_InformationFolderPath
            End Get
            Set(ByVal value As String)
                Me.StrCls_InformationFolderPath = value
            End Set
        End Property

        ''' <summary>
        ''' Builds &lt;data folder&gt;\PrinterInfo\&lt;name&gt;, stores it, then passes it to
        ''' CreateFolder. For example, a common data folder of
        ''' C:\ProgramData\&lt;company&gt;\&lt;system&gt; and name P1 give
        ''' C:\ProgramData\&lt;company&gt;\&lt;system&gt;\PrinterInfo\P1. The path is stored before
        ''' CreateFolder runs, so if that call throws the property already holds the new path while
        ''' the method returns False. An empty name leaves a trailing separator.
        ''' </summary>
        Public Function SetInfomation(ByVal StrVal_InfomationName As String, Optional ByVal BlnVal_CommonApplicationData As Boolean = True) As Boolean
            SetInfomation = False
            Try
                Using ClsFolder As New CYRIBEX_DataFolderInfo()
                    ' If GetDataFolder returns Nothing, the & operator treats it as an empty
                    ' string. The result is then a path that starts with the separator, such as
                    ' \PrinterInfo\P1.
                    Me.StrCls_InformationFolderPath = ClsFolder.GetDataFolder(BlnVal_CommonApplicationData) & System.IO.Path.DirectorySeparatorChar & "PrinterInfo" & System.IO.Path.DirectorySeparatorChar & StrVal_InfomationName
                End Using
                CreateFolder(Me.StrCls_InformationFolderPath)
                Return True
            Catch ex As Exception

            End Try
        End Function


        ''' <summary>
        ''' レイアウト情報（標準）
        ''' </summary>
        ''' <remarks></remarks>
        Public Class CYRIBEX_PrinterLayoutStdInfo : Implements System.IDisposable

            Public Sub New()

            End Sub


            Public Overridable Sub Dispose() Implements System.IDisposable.Dispose

            End Sub

            ''' <summary>
            ''' Maps a pattern number to a display name. 0 gives 標準; any other value gives パターン
            ''' followed by the number, so 3 gives パターン3 and -1 gives パターン-1. Because of the preset
            ''' return value, the catch also yields 標準.
            ''' </summary>
            Public Function GetStdPattenName(ByVal IntVal_No As Integer) As String
                GetStdPattenName = "標準"
                Try
                    If IntVal_No = 0 Then
                        '標準　処理なし
                    Else
                        Dim StrTmp As String = IntVal_No.ToString()
                        GetStdPattenName = "パターン" & StrTmp
                    End If
                Catch ex As Exception

                End Try
            End Function

        End Class

    End Class

#End Region

#Region "伝票読込構造関連"
    ''' <summary>
    ''' 伝票読込構造関連
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_DenpyoReadStructureInfo

        ''' <summary>
        ''' Full path of the standard read-structure folder, set by SetInfomation or directly
        ''' through this property.
        ''' </summary>
        Private StrCls_Std_InformationFolderPath As String = Nothing
        Public Property StdInformationFolder() As String
            Get
                Return StrCls_Std_InformationFolderPath
            End Get
            Set(ByVal value As String)
                Me.StrCls_Std_InformationFolderPath = value
            End Set
        End Property
        ''' <summary>
        ''' Returns True only when both building the path and CreateFolder complete. A False result
        ''' can still leave StdInformationFolder updated, because the path is assigned first.
        ''' </summary>
        Public Function SetInfomation(ByVal StrVal_InfomationName As String, Optional ByVal BlnVal_CommonApplicationData As Boolean = True) As Boolean
            SetInfomation = False
            Try
                Using ClsFolder As New CYRIBEX_DataFolderInfo()
                    ' Same layout as CYRIBEX_PrinterInfo.SetInfomation, but under
                    ' ReadStructureInfo.
                    Me.StrCls_Std_InformationFolderPath = ClsFolder.GetDataFolder(BlnVal_CommonApplicationData) & System.IO.Path.DirectorySeparatorChar & "ReadStructureInfo" & System.IO.Path.DirectorySeparatorChar & StrVal_InfomationName
                End Using
                CreateFolder(Me.StrCls_Std_InformationFolderPath)
                Return True
            Catch ex As Exception

            End Try
        End Function

    End Class

#End Region

#Region "マネー計算関連"

    ''' <summary>
    ''' マネー計算関連----------5100
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_CalcInfo

        Public Sub New()

        End Sub

        ''' <summary>
        ''' 数値文字型を整数に変換する
        ''' </summary>
        ''' <param name="StrVal_Data">変換を行いたい情報</param>
        ''' <returns>変換した整数（数値型情報でない場合は0）</returns>
        Public Function CNumberInt(ByVal StrVal_Data As String) As Integer
            ' Converts only text that IsNumeric accepts; anything else gives 0, including Nothing
            ' and empty. CInt rounds a tie to the nearest even integer, so "2.5" gives 2 and "3.5"
            ' gives 4. Text that is numeric but outside the Integer range, such as "3000000000",
            ' makes CInt throw, and the catch keeps 0.
            CNumberInt = 0
            Try
                If IsNumeric(StrVal_Data) Then
                    CNumberInt = CInt(StrVal_Data)
                End If
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' 真偽型情報か？
        ''' </summary>
        ''' <param name="StrVal_Data"></param>
        ''' <returns></returns>
        Public Function CBoolean(ByVal StrVal_Data As String) As Boolean
            ' Reads a flag from text. Nothing or empty is False; "0" and "false" in any letter
            ' case are False; "-1" and "true" are True. Other numeric text goes through CBool, so
            ' "2" is True and "0.0" is False. Any remaining text, such as "abc" or "yes", counts
            ' as True.
            CBoolean = False
            Try
                If String.IsNullOrEmpty(StrVal_Data) Then
                    Return False
                End If
                Select Case StrVal_Data.ToUpper
                    Case "0", "FALSE"
                        Return False
                    Case "-1", "TRUE"
                        Return True
                End Select

                If IsNumeric(StrVal_Data) Then
                    ' Exit Function keeps the CBool result. Falling through would return True for
                    ' every numeric string, including zero values written another way.
                    CBoolean = CBool(StrVal_Data)
                    Exit Function
                End If
                '例外として、0またはFalse以外はすべてTrueとみなす
                Return True
            Catch ex As Exception

            End Try
        End Function


    End Class

#End Region

#Region "文字列関連"

    ''' <summary>
    ''' 文字列関連
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_StringInfo : Implements System.IDisposable

        Public Sub New()

        End Sub

        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose

        End Sub

        ''' <summary>
        ''' 指定の文字列ごとに分融して、文字列配列に変換
        ''' </summary>
        ''' <param name="StrVal_Source">文字列本体</param>
        ''' <param name="StrVal_Division">分融文字列</param>
        ''' <returns>文字列配列</returns>
        ''' <remarks></remarks>
        Public Function CYRIBEXSplit(ByVal StrVal_Source As String, ByVal StrVal_Division As String) As String()
            ' Splits on the whole separator string, not on its individual characters, and keeps
            ' empty pieces. With ",", "a,,b" gives "a", "", "b"; "a," gives "a", ""; ",a" gives
            ' "", "a". A source without the separator gives a one-element array holding the
            ' source. A Nothing or empty source or separator returns Nothing rather than an empty
            ' array, so callers must check for Nothing.
            CYRIBEXSplit = Nothing
            Try
                If String.IsNullOrEmpty(StrVal_Source) = True OrElse String.IsNullOrEmpty(StrVal_Division) = True Then
                    Exit Function
                End If
                Dim ArrStr_Return() As String = Nothing
                Dim I As Integer = 0
                Dim Int_Pos As Integer = 0
                Dim StrTmp As String = StrVal_Source
                Do
                    ' String.IndexOf(String) compares using the current culture, so matching
                    ' follows culture rules rather than raw character codes.
                    Int_Pos = StrTmp.IndexOf(StrVal_Division)
                    ReDim Preserve ArrStr_Return(I)
                    If Int_Pos = -1 Then
                        ArrStr_Return(I) = StrTmp
                        Exit Do
                    Else
                        ReDim Preserve ArrStr_Return(I)
                        ArrStr_Return(I) = StrTmp.Substring(0, Int_Pos)
                        ' Cuts the piece and the separator off the front of the remaining text.
                        ' The loop ends when no separator remains, and that remainder becomes the
                        ' last element.
                        StrTmp = StrTmp.Substring(Int_Pos + StrVal_Division.Length)
                    End If
                    I = I + 1

                Loop

                Return ArrStr_Return

            Catch ex As Exception

            End Try
        End Function

    End Class

#End Region

#Region "フォルダ取得"
    ''' <summary>
    ''' フォルダ取得
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_DataFolderInfo : Implements System.IDisposable

        Public Sub New()

        End Sub

        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose

        End Sub
        ''' <summary>
        ''' データフォルダ取得
        ''' </summary>
        ''' <param name="BlnVal_CommonApplicationData">共通パスを利用するか？</param>
        ''' <returns></returns>
        Public Function GetDataFolder(Optional ByVal BlnVal_CommonApplicationData As Boolean = True) As String
            ' Builds <ApplicationData or CommonApplicationData>\<company>\<system>. The system
            ' part is StrPub_SystemName, or GetAppName when that is empty. The company part is the
            ' assembly's company name, or the assembly name when that is empty. True selects the
            ' per-machine folder shared by all users, typically under C:\ProgramData; False
            ' selects the roaming per-user folder. The folder is not created here, and Nothing
            ' comes back only when an exception is thrown.
            GetDataFolder = Nothing
            Try
                Dim StrTmp As String = StrPub_SystemName
                If String.IsNullOrEmpty(StrTmp) = True Then
                    StrTmp = GetAppName()
                End If

                Dim StrCompanyName As String = My.Application.Info.CompanyName
                If String.IsNullOrEmpty(StrCompanyName) = True Then
                    StrCompanyName = My.Application.Info.AssemblyName
                End If

                If BlnVal_CommonApplicationData = True Then
                    Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & System.IO.Path.DirectorySeparatorChar & StrCompanyName & System.IO.Path.DirectorySeparatorChar & StrTmp
                Else
                    Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & System.IO.Path.DirectorySeparatorChar & StrCompanyName & System.IO.Path.DirectorySeparatorChar & StrTmp
                End If
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' マイカンパニーフォルダを取得する
        ''' </summary>
        ''' <param name="BlnVal_CommonApplicationData"></param>
        ''' <returns></returns>
        Public Function GetMyCompanyDataFolder(Optional ByVal BlnVal_CommonApplicationData As Boolean = True) As String
            ' Builds the same path as GetDataFolder but stops at the company folder. For the same
            ' flag and settings, GetDataFolder's result is therefore a direct subfolder of this
            ' one.
            GetMyCompanyDataFolder = Nothing
            Try
                Dim StrTmp As String = StrPub_SystemName
                If String.IsNullOrEmpty(StrTmp) = True Then
                    StrTmp = GetAppName()
                End If

                Dim StrCompanyName As String = My.Application.Info.CompanyName
                If String.IsNullOrEmpty(StrCompanyName) = True Then
                    StrCompanyName = My.Application.Info.AssemblyName
                End If

                If BlnVal_CommonApplicationData = True Then
                    Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & System.IO.Path.DirectorySeparatorChar & StrCompanyName
                Else
                    Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & System.IO.Path.DirectorySeparatorChar & StrCompanyName
                End If
            Catch ex As Exception

            End Try
        End Function

    End Class
#End Region

#Region "出力パターン情報"

    ''' <summary>
    ''' 出力パターン情報----------4206
    ''' </summary>
    ''' <remarks></remarks>
    <System.Xml.Serialization.XmlRoot("N_OutPI")>
    Public Class CYRIBEX_OutPatternInfo : Implements System.IDisposable

        ''' <summary>
        ''' Selected pattern number, written as element SNo. Nothing here checks it against the
        ''' length of List.
        ''' </summary>
        Private IntCls_SelectPatternNo As Integer = 0
        ''' <summary>
        ''' [R/W] 選択パターン数番号設定
        ''' </summary>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlElement("SNo")>
        Public Property SelectNo() As Integer
            Get
                Return Me.IntCls_SelectPatternNo
            End Get
            Set(ByVal value As Integer)
                Me.IntCls_SelectPatternNo = value
            End Set
        End Property

        ''' <summary>
        ''' Pattern entries, written as repeated List elements. Nothing means no entries, and
        ''' AddItem creates the array on first use.
        ''' </summary>
        Private Cls_List() As CYRIBEX_OutPattern_ListItem = Nothing
        <System.Xml.Serialization.XmlElement("List")>
        Public Property List() As CYRIBEX_OutPattern_ListItem()
            Get
                Return Me.Cls_List
            End Get
            Set(ByVal value() As CYRIBEX_OutPattern_ListItem)
                Me.Cls_List = value
            End Set
        End Property

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Sets each slot to Nothing before dropping the array. Any other holder of this same array
        ''' afterwards sees Nothing in every slot, which is why Read_PatternList copies the array
        ''' before disposing its temporary instance.
        ''' </summary>
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                If Me.Cls_List IsNot Nothing Then
                    For Int_Index As Integer = 0 To Cls_List.Length - 1
                        Me.Cls_List(Int_Index) = Nothing
                    Next
                    Me.Cls_List = Nothing
                End If

            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' リストアイテム追加
        ''' </summary>
        ''' <param name="StrVal_Name">パターン名</param>
        ''' <param name="StrVal_FileName">格納ファイル名</param>
        Public Function AddItem(ByVal StrVal_Name As String, ByVal StrVal_FileName As String, ByVal IntVal_ItemCount As Integer)
            ' Appends one entry at the index equal to the current length, or at 0 when the list is
            ' Nothing. For example, with two entries the array is resized to three and the new
            ' item goes to index 2. Duplicate names and file names are accepted. Gives True on
            ' success and False if an exception occurs.
            AddItem = False
            Try


                Dim i As Integer = 0
                If Me.Cls_List IsNot Nothing Then
                    i = Me.Cls_List.Length
                End If
                ReDim Preserve Me.Cls_List(i)
                Me.Cls_List(i) = New CYRIBEX_OutPattern_ListItem()
                Me.Cls_List(i).PattenName = StrVal_Name
                Me.Cls_List(i).PattenFileName = StrVal_FileName
                Me.Cls_List(i).ItemCount = IntVal_ItemCount

                Return True
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' 情報の読み込み
        ''' </summary>
        ''' <param name="StrVal_InfoFileName"></param>
        ''' <remarks></remarks>
        Public Sub Read_PatternList(ByVal StrVal_InfoFileName As String, Optional ByRef ClsRef_Info As CYRIBEX_OutPatternInfo = Nothing)

            ' Loads a file written by Write_PatternList. An empty path or a missing file leaves
            ' everything unchanged, and so does a zero-length file, which is opened but not read.
            ' When ClsRef_Info is omitted or holds Nothing, the loaded list and selected number
            ' replace this instance's. When it holds an instance, the caller's variable is
            ' replaced by the loaded object and this instance is untouched.
            Try
                If String.IsNullOrEmpty(StrVal_InfoFileName) = True OrElse Not System.IO.File.Exists(StrVal_InfoFileName) Then
                    Exit Sub
                End If
                Dim Bln_ReTry As Boolean = False
                Dim Int_ReTryCount As Integer = 0
                ' Any failure to open or deserialize leads to a pause of
                ' IntPub_FileReadWriteRetryTime and another try. The counter rises once per
                ' failure, and a retry happens only while it stays below
                ' IntPub_FileReadWriteRetryCount, so that count is the total number of attempts.
                ' With 3, the file is tried three times and the third failure ends the loop
                ' without an error. With 0 or 1, only one attempt is made.
                Do
                    '情報のオープン
                    Bln_ReTry = False

                    Dim ClsWork As New System.Xml.Serialization.XmlSerializer(GetType(CYRIBEX_OutPatternInfo))
                    Try
                        Using Strm As New System.IO.FileStream(StrVal_InfoFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read) '読み込みのみ

                            If Strm.Length <> 0 Then
                                '逆シリアル化して読み込む
                                If ClsRef_Info Is Nothing Then
                                    Dim ClsTmp As New CYRIBEX_OutPatternInfo
                                    Try
                                        Try
                                            ' The result lands in a temporary instance first. A
                                            ' deserialize failure therefore leaves this instance's
                                            ' current list and selected number as they were.
                                            ClsTmp = ClsWork.Deserialize(Strm)
                                            If ClsTmp.Cls_List IsNot Nothing Then
                                                ' Array Clone makes a new array holding the same
                                                ' item objects. The copy is required because the
                                                ' Finally block disposes the temporary, and Dispose
                                                ' sets every slot of its array to Nothing. Sharing
                                                ' the array would wipe this instance's list too.
                                                Me.Cls_List = ClsTmp.Cls_List.Clone
                                            Else
                                                Me.Cls_List = Nothing
                                            End If
                                            Me.IntCls_SelectPatternNo = ClsTmp.IntCls_SelectPatternNo
                                        Catch ex As Exception
                                            Int_ReTryCount = Int_ReTryCount + 1
                                            If Int_ReTryCount < IntPub_FileReadWriteRetryCount Then
                                                Bln_ReTry = True
                                                System.Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                                            End If
                                        End Try
                                    Finally
                                        ClsTmp.Dispose()
                                        ClsTmp = Nothing
                                    End Try
                                Else
                                    ' The caller's variable is overwritten with the new object,
                                    ' and any instance it held before is not disposed here. A
                                    ' deserialize failure on this path reaches the outer catch and
                                    ' is retried the same way.
                                    ClsRef_Info = CType(ClsWork.Deserialize(Strm), CYRIBEX_OutPatternInfo)
                                End If

                            End If
                            Strm.Close()
                        End Using

                        '読込み一旦終了
                    Catch ex As Exception
                        Int_ReTryCount = Int_ReTryCount + 1
                        If Int_ReTryCount < IntPub_FileReadWriteRetryCount Then
                            Bln_ReTry = True
                            System.Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                        End If
                    End Try
                    ClsWork = Nothing
                Loop Until Bln_ReTry = False
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' 情報の書き込み
        ''' </summary>
        ''' <param name="StrVal_InfoFileName"></param>
        ''' <remarks></remarks>
        Public Sub Write_PatternList(ByVal StrVal_InfoFileName As String, ByVal ClsVal_Info As CYRIBEX_OutPatternInfo)

            ' Writes ClsVal_Info, which need not be this instance. The parent folder is the text
            ' before the last directory separator and is created when missing: for C:\a\b\list.xml
            ' the folder C:\a\b is created. A bare file name has no separator, so no folder is
            ' created and the file goes to the current directory. A Nothing path throws at
            ' LastIndexOf, and the catch ends the call without writing.
            Try
                Dim StrFolderName As String = StrVal_InfoFileName
                Dim Int_Point As Integer = StrFolderName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
                If Int_Point <> -1 Then
                    StrFolderName = StrFolderName.Substring(0, Int_Point)
                Else
                    StrFolderName = String.Empty
                End If

                If StrFolderName <> String.Empty AndAlso Not System.IO.Directory.Exists(StrFolderName) Then
                    System.IO.Directory.CreateDirectory(StrFolderName)
                End If

                Dim Bln_ReTry As Boolean = False
                Dim Int_ReTryCount As Integer = 0
                Do
                    Bln_ReTry = False
                    Dim ClsWork As New System.Xml.Serialization.XmlSerializer(GetType(CYRIBEX_OutPatternInfo))
                    Try
                        ' FileMode.Create truncates an existing file before serializing. A failure
                        ' part way through leaves a partial file until a retry succeeds, and each
                        ' retry rewrites from the start. Retries are counted as in
                        ' Read_PatternList.
                        Using Strm As New System.IO.FileStream(StrVal_InfoFileName, System.IO.FileMode.Create)
                            'シリアル化して書き込む
                            ClsWork.Serialize(Strm, ClsVal_Info)
                            Strm.Close()
                        End Using

                    Catch ex As Exception
                        Int_ReTryCount = Int_ReTryCount + 1
                        If Int_ReTryCount < IntPub_FileReadWriteRetryCount Then
                            Bln_ReTry = True
                            System.Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                        End If
                    End Try
                    ClsWork = Nothing
                Loop Until Bln_ReTry = False

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' パターンリストアイテムクラス
        ''' </summary>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlRoot("N_OutPLI")>
        Public Class CYRIBEX_OutPattern_ListItem

            ''' <summary>
            ''' Files hold the short element names PName, PFName and IC. Renaming these fields does
            ''' not affect reading stored files; changing the strings does.
            ''' </summary>
            <System.Xml.Serialization.XmlElement("PName")>
            Public PattenName As String = Nothing              'パターン名称

            <System.Xml.Serialization.XmlElement("PFName")>
            Public PattenFileName As String = Nothing          'パターンファイル名称

            <System.Xml.Serialization.XmlElement("IC")>
            Public ItemCount As Integer = 0

            ''' <summary>
            ''' List and combo controls show an entry through ToString, so the pattern name is what
            ''' the user sees. A Nothing name makes this call throw.
            ''' </summary>
            Public Overrides Function ToString() As String
                Return Me.PattenName.ToString
            End Function
        End Class

    End Class
#End Region

#Region "コントロール状態情報"
    ''' <summary>
    ''' コントロール状態情報----------1000
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_ControlStateInfo : Implements System.IDisposable

        ''' <summary>
        ''' Form registered by GetInitState; SetStateStyle resizes it along with every recorded
        ''' control.
        ''' </summary>
        Private Cls_Form As System.Windows.Forms.Form = Nothing

        Private ClsPrv_UsePeculiarType() As Type = Nothing           '固有型コントロール変換定義

        ''' <summary>
        ''' One recorded control, holding what it had at GetInitState time: font family and size,
        ''' bounds and anchor. It also keeps the list index of its recorded parent (-1 for a control
        ''' directly on the form) and a flag that SetStateStyle clears and SetOneStateStyle sets
        ''' once the control is rescaled in the current pass. Scaling always starts from these
        ''' recorded values, so switching styles repeatedly does not compound rounding.
        ''' </summary>
        Public Class ControlState
            Public Ctrl As System.Windows.Forms.Control = Nothing              '該当コントロール
            Public StdFont As Font = Nothing                  '標準フォント情報（コントロール作成時の情報)
            Public Sng_Top As Single = 0                     '標準TOP情報
            Public Sng_Left As Single = 0                    'LEFT情報
            Public Sng_Width As Single = 0                   'WIDTH情報
            Public Sng_Height As Single = 0                  'HEIGHT情報
            Public Anchor As System.Windows.Forms.AnchorStyles = Nothing                 '自動再設定設定
            Public Int_ParentIndex As Integer = -1            '親コントロールインデックス
            Public Bln_Change As Boolean = False              '変更中？
        End Class
        'パフォームステータス情報（リスト構造)
        Private Cls_NotSizeChangeCtrlList As System.Collections.ArrayList = Nothing

        ''' <summary>
        ''' ControlState items in depth-first order, with each parent added before its children, so
        ''' every Int_ParentIndex points to an earlier entry.
        ''' </summary>
        Private Cls_StateList As System.Collections.ArrayList = Nothing
        'パフォームステータスリストに登録されている前提条件となる画面の状態
        <System.Xml.Serialization.XmlType("E_CYRIBEX_C_S_S")>
        Public Enum CYRIBEX_CONTROL_STATE_STYLE As Integer
            ''' <summary>
            ''' XmlEnum stores these styles as the strings "0" to "3". Changing those strings makes
            ''' values saved earlier unreadable.
            ''' </summary>
            <System.Xml.Serialization.XmlEnum("0")>
            STATE_NORMAL = 0                '標準フォントサイズ
            <System.Xml.Serialization.XmlEnum("1")>
            STATE_MIDDLE = 1                'スマートナビ100%
            <System.Xml.Serialization.XmlEnum("2")>
            STATE_LARGE = 2                 'スマートナビ125%
            <System.Xml.Serialization.XmlEnum("3")>
            STATE_SP_LARGE = 3              'スマートナビ150%

            ''' <summary>
            ''' Shares the value 3 with STATE_SP_LARGE, so a loop from 0 to MAXINDEX covers all four
            ''' styles.
            ''' </summary>
            MAXINDEX = STATE_SP_LARGE
        End Enum
        ''' <summary>
        ''' Nothing for an enum is 0, which is STATE_NORMAL. A new instance therefore already counts
        ''' as normal style, and a first SetStateStyle with STATE_NORMAL does nothing.
        ''' </summary>
        Private IntCls_StateStyle As CYRIBEX_CONTROL_STATE_STYLE = Nothing

        Public ReadOnly Property StateStyle() As CYRIBEX_CONTROL_STATE_STYLE
            Get
                Return Me.IntCls_StateStyle
            End Get
        End Property
        ''' <summary>
        ''' Form size and minimum and maximum sizes captured by GetInitState. SetStateStyle scales
        ''' from these, never from the current size.
        ''' </summary>
        Private IntCls_Form_Height As Integer = 0
        Private IntCls_Form_Width As Integer = 0
        Private Cls_MinimumSize As System.Drawing.Size
        Private Cls_MaximumSize As System.Drawing.Size

        Public Sub New()
            Cls_Form = Nothing
            Cls_NotSizeChangeCtrlList = Nothing

            Cls_StateList = Nothing
            IntCls_StateStyle = Nothing
            IntCls_Form_Height = 0
            IntCls_Form_Width = 0
            Cls_MinimumSize = Nothing
            Cls_MaximumSize = Nothing
        End Sub

        Public Overridable Sub Dispose() Implements IDisposable.Dispose

        End Sub

        Public Property UsePeculiarType() As Type()
            Get
                Return Me.ClsPrv_UsePeculiarType
            End Get
            Set(ByVal value As Type())
                Me.ClsPrv_UsePeculiarType = value
            End Set
        End Property

        ''' <summary>
        ''' 初期時点の状態をリストに格納する
        ''' </summary>
        ''' <param name="FrmRef_Form">対象となるフォーム</param>
        ''' <returns></returns>
        Public Function GetInitState(ByRef FrmRef_Form As System.Windows.Forms.Form) As Boolean
            ' Must run after the form's controls exist and before SetStateStyle or
            ' AddNotSizeChangeCtrl. It records the form's size and limits, empties both lists, and
            ' walks the form's controls. A MenuStrip or StatusStrip directly on the form is not
            ' recorded, nor is anything inside it, so those keep their layout under every style.
            ' Calling it again records the current state as the new baseline and drops exemptions
            ' added earlier. A Nothing form gives False and changes nothing.
            GetInitState = False
            Try
                If FrmRef_Form Is Nothing Then
                    Exit Function
                End If
                Me.Cls_Form = FrmRef_Form
                'フォームのheightとwidthを取得しておく
                Me.IntCls_Form_Height = Me.Cls_Form.Height
                Me.IntCls_Form_Width = Me.Cls_Form.Width
                'フォームの最大,最小サイズを保存
                Me.Cls_MinimumSize = New System.Drawing.Size(Me.Cls_Form.MinimumSize)
                Me.Cls_MaximumSize = New System.Drawing.Size(Me.Cls_Form.MaximumSize)


                If Me.Cls_StateList Is Nothing Then
                    Me.Cls_StateList = New System.Collections.ArrayList
                End If
                Me.Cls_StateList.Clear()

                If Me.Cls_NotSizeChangeCtrlList Is Nothing Then
                    Me.Cls_NotSizeChangeCtrlList = New System.Collections.ArrayList
                End If
                Me.Cls_NotSizeChangeCtrlList.Clear()

                For Each ClsCtrlWork As System.Windows.Forms.Control In Me.Cls_Form.Controls
                    If Not (TypeOf ClsCtrlWork Is System.Windows.Forms.MenuStrip OrElse TypeOf ClsCtrlWork Is System.Windows.Forms.StatusStrip) Then
                        GetState(ClsCtrlWork, -1)
                    End If
                Next

                Return True

            Catch ex As Exception

            End Try
        End Function


        ''' <summary>
        ''' 状態情報の取得を行う
        ''' </summary>
        ''' <param name="Ref_Ctrl"></param>
        ''' <param name="IntVal_Index"></param>
        ''' <remarks></remarks>
        Private Sub GetState(ByRef Ref_Ctrl As System.Windows.Forms.Control, ByVal IntVal_Index As Integer)
            ' Records one control, then recurses into its children with this control's index as
            ' their parent. Only the font family and size are kept, so the font that
            ' SetOneStateStyle later builds from them has the Regular style.
            Try

                'このコントロール情報を格納する
                Dim CtlState As New ControlState
                With CtlState
                    .Ctrl = Ref_Ctrl
                    If .StdFont IsNot Nothing Then
                        .StdFont.Dispose()
                        .StdFont = Nothing
                    End If
                    .StdFont = New Font(Ref_Ctrl.Font.FontFamily, Ref_Ctrl.Font.Size)  '標準フォント情報（コントロール作成時の情報)
                    .Sng_Top = Ref_Ctrl.Top               '標準TOP情報
                    .Sng_Left = Ref_Ctrl.Left             'LEFT情報
                    .Sng_Height = Ref_Ctrl.Height         'HEIGHT情報
                    .Sng_Width = Ref_Ctrl.Width           'WIDTH情報
                    .Anchor = Ref_Ctrl.Anchor             '自動再設定設定
                    .Int_ParentIndex = IntVal_Index             '親コントロールインデックス
                End With
                ' ArrayList.Add returns the new item's index, which the children store as their
                ' parent index.
                Dim Int_MyIndex As Integer = Cls_StateList.Add(CtlState)

                Dim CtrEnumWork As System.Collections.IEnumerator = Ref_Ctrl.Controls.GetEnumerator
                Do While CtrEnumWork.MoveNext() = True
                    Dim ClsCtrlWork As System.Windows.Forms.Control = CType(CtrEnumWork.Current, System.Windows.Forms.Control)
                    Dim BlnNotChangeCtrl As Boolean = False
                    ' Skips children that are MenuStrip or StatusStrip, and all children of a
                    ' MenuStrip or TableLayoutPanel. These children come from Ref_Ctrl.Controls,
                    ' so their Parent is Ref_Ctrl, and the parent test amounts to asking what
                    ' Ref_Ctrl is. A TableLayoutPanel itself is scaled, but the controls in its
                    ' cells are not rescaled directly and are left to the panel's own layout.
                    If TypeOf ClsCtrlWork Is System.Windows.Forms.MenuStrip OrElse TypeOf ClsCtrlWork Is System.Windows.Forms.StatusStrip Then
                        BlnNotChangeCtrl = True
                    Else
                        If ClsCtrlWork.Parent IsNot Nothing Then
                            If TypeOf ClsCtrlWork.Parent Is System.Windows.Forms.MenuStrip Then
                                BlnNotChangeCtrl = True
                            ElseIf TypeOf ClsCtrlWork.Parent Is System.Windows.Forms.TableLayoutPanel Then
                                BlnNotChangeCtrl = True
                            End If
                        End If
                    End If
                    If BlnNotChangeCtrl = False Then
                        GetState(ClsCtrlWork, Int_MyIndex)
                    End If
                Loop
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' 非変更対象コントロール追加（フォント,位置、サイズ）
        ''' </summary>
        ''' <param name="Ref_Ctrl"></param>
        ''' <remarks></remarks>
        Public Sub AddNotSizeChangeCtrl(ByRef Ref_Ctrl As System.Windows.Forms.Control)
            ' Exempts a control from rescaling: it keeps its bounds but still gets the scaled
            ' font, while its direct children keep both bounds and font. Call it after
            ' GetInitState, which creates and clears the list. Before that the list is Nothing,
            ' and the call does nothing because the exception is caught.
            Try
                Me.Cls_NotSizeChangeCtrlList.Add(Ref_Ctrl)
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' 現在設定されているコントロール状態情報レートを取得
        ''' </summary>
        ''' <param name="IntVal_StateStyle"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetStateRate(ByVal IntVal_StateStyle As CYRIBEX_CONTROL_STATE_STYLE) As Single
            ' Gives the factor for the style stored by the last SetStateStyle, using the same
            ' factors SetStateStyle applies: 1.0, 1.15, 1.29 or 1.42. Any stored value outside the
            ' four styles gives 1.0.
            GetStateRate = 1.0
            Try
                Select Case IntCls_StateStyle
                    Case CYRIBEX_CONTROL_STATE_STYLE.STATE_NORMAL
                        Return 1.0
                    Case CYRIBEX_CONTROL_STATE_STYLE.STATE_MIDDLE
                        Return 1.15
                    Case CYRIBEX_CONTROL_STATE_STYLE.STATE_LARGE
                        Return 1.29
                    Case CYRIBEX_CONTROL_STATE_STYLE.STATE_SP_LARGE
                        Return 1.42
                End Select
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' コントロール状態を設定
        ''' </summary>
        ''' <param name="IntVal_StateStyle"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SetStateStyle(ByVal IntVal_StateStyle As CYRIBEX_CONTROL_STATE_STYLE) As Boolean
            ' Rescales the recorded form and controls to a style; asking for the current style
            ' again returns False without doing any work. Each style pairs a factor with a base
            ' font size: normal 1.0 and 9, middle 1.15 and 11, large 1.29 and 13, extra large 1.42
            ' and 14. Positions and sizes are computed from the values captured by GetInitState,
            ' so going back to normal restores them exactly instead of dividing.
            SetStateStyle = False
            Try
                If Me.IntCls_StateStyle = IntVal_StateStyle Then
                    Exit Function    '既に設定されている場合は処理を行わない
                End If
                Me.IntCls_StateStyle = IntVal_StateStyle

                Dim Sng_Rate As Single = 0.0                      'スマートナビレート
                Dim Sng_FontSize As Single = 0.0                  'フォントサイズ
                Select Case Me.IntCls_StateStyle
                    Case CYRIBEX_CONTROL_STATE_STYLE.STATE_NORMAL
                        Sng_Rate = 1.0
                        Sng_FontSize = 9
                    Case CYRIBEX_CONTROL_STATE_STYLE.STATE_MIDDLE
                        Sng_Rate = 1.15
                        Sng_FontSize = 11
                    Case CYRIBEX_CONTROL_STATE_STYLE.STATE_LARGE
                        Sng_Rate = 1.29
                        Sng_FontSize = 13
                    Case CYRIBEX_CONTROL_STATE_STYLE.STATE_SP_LARGE
                        Sng_Rate = 1.42
                        Sng_FontSize = 14
                End Select

                'まず、すべてのコントロールの自動設定（Anchor)をOFFにする。
                For Int_Index As Integer = 0 To Me.Cls_StateList.Count - 1
                    ' Anchors are reset to Top and Left before the form is resized. Otherwise the
                    ' resize would move or stretch anchored controls on top of the scaling, and
                    ' their bounds would no longer match the recorded coordinates. Each control's
                    ' own anchor is restored after its bounds are set, and the cleared flag lets
                    ' each control be processed once in this pass.
                    CType(Me.Cls_StateList(Int_Index), ControlState).Ctrl.Anchor = System.Windows.Forms.AnchorStyles.Left + System.Windows.Forms.AnchorStyles.Top
                    CType(Me.Cls_StateList(Int_Index), ControlState).Bln_Change = False
                Next

                'フォームの開始サイズを設定
                If Me.Cls_MinimumSize.Height <> 0 OrElse Me.Cls_MinimumSize.Width <> 0 Then
                    ' A zero minimum size means no limit and is left alone; otherwise it is
                    ' scaled. For example, 400x300 at 1.29 becomes 516x387, with CInt rounding to
                    ' the nearest integer.
                    Me.Cls_Form.MinimumSize = New System.Drawing.Size(CInt(Me.Cls_MinimumSize.Width * Sng_Rate), CInt(Me.Cls_MinimumSize.Height * Sng_Rate))
                End If

                'フォームの終了サイズを設定
                If Me.Cls_MaximumSize.Height <> 0 OrElse Me.Cls_MaximumSize.Width <> 0 Then
                    ' The scaled maximum is capped by the primary screen's working area, which
                    ' excludes the taskbar. For example, 1200x900 at 1.42 gives 1704x1278, which
                    ' on a 1920x1040 working area becomes 1704x1040. The limits are set before the
                    ' form's size, so the new size is clamped to them.
                    Dim W As Single = Me.Cls_MaximumSize.Width * Sng_Rate
                    Dim H As Single = Me.Cls_MaximumSize.Height * Sng_Rate

                    If My.Computer.Screen.WorkingArea.Width < W Then
                        W = My.Computer.Screen.WorkingArea.Width
                    End If
                    If My.Computer.Screen.WorkingArea.Height < H Then
                        H = My.Computer.Screen.WorkingArea.Height
                    End If
                    Me.Cls_Form.MaximumSize = New System.Drawing.Size(CInt(W), CInt(H))
                End If


                'フォームサイズを変更
                Me.Cls_Form.Size = New Size(CInt(Me.IntCls_Form_Width * Sng_Rate), CInt(Me.IntCls_Form_Height * Sng_Rate))

                'すべてのコントロールを変更してしていく
                For Int_Index As Integer = 0 To Me.Cls_StateList.Count - 1
                    ' Skips controls already scaled earlier in this pass because a child scaled
                    ' its parent first.
                    Dim ClsTmp As ControlState = CType(Me.Cls_StateList(Int_Index), ControlState)
                    'コントロールタグにスマートナビとしての初期化済み以外が対象
                    If ClsTmp.Bln_Change = False Then
                        '標準フォントの設定変更
                        If ClsTmp.StdFont.Size <> 9 Then
                            '標準サイズでない（読み込まれた情報）
                            Select Case Me.IntCls_StateStyle
                                Case CYRIBEX_CONTROL_STATE_STYLE.STATE_NORMAL
                                    ' A recorded size other than 9 scales by the factor: 12 at
                                    ' large becomes 12 × 1.29 = 15.48 and goes back to 12 under
                                    ' normal. A recorded size of 9 takes the fixed table sizes
                                    ' instead, such as 13 at large rather than 9 × 1.29 = 11.61.
                                    Sng_FontSize = ClsTmp.StdFont.Size
                                Case Else
                                    Sng_FontSize = ClsTmp.StdFont.Size * Sng_Rate
                            End Select

                        Else
                            '標準サイズである
                            Select Case Me.IntCls_StateStyle
                                Case CYRIBEX_CONTROL_STATE_STYLE.STATE_NORMAL
                                    Sng_FontSize = 9
                                Case CYRIBEX_CONTROL_STATE_STYLE.STATE_MIDDLE
                                    Sng_FontSize = 11
                                Case CYRIBEX_CONTROL_STATE_STYLE.STATE_LARGE
                                    Sng_FontSize = 13
                                Case CYRIBEX_CONTROL_STATE_STYLE.STATE_SP_LARGE
                                    Sng_FontSize = 14
                                Case Else
                            End Select
                        End If

                        SetOneStateStyle(ClsTmp, Sng_Rate, Sng_FontSize)
                    End If
                Next

                Return True

            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' 1コントロールの状態を設定する
        ''' </summary>
        ''' <param name="ClsRef_OneCtrl"></param>
        ''' <param name="SngVal_Rate"></param>
        ''' <param name="SngVal_FontSize"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SetOneStateStyle(ByRef ClsRef_OneCtrl As ControlState, ByVal SngVal_Rate As Single, ByVal SngVal_FontSize As Single) As Boolean
            ' Scales one control, first scaling its recorded parent if that is not yet done,
            ' recursing up the chain so a container has its new size before its children are
            ' placed in it. Unless exempt, the bounds become the recorded bounds times the rate:
            ' left 10, top 20, width 100, height 25 at 1.29 become 13, 26, 129, 32 after CInt
            ' rounding. It needs the list built by GetInitState, because the parent index points
            ' into that list.
            SetOneStateStyle = False
            Try
                With ClsRef_OneCtrl
                    If .Int_ParentIndex <> -1 Then
                        '親要素を優先的にスマートナビ設定を行う
                        Dim ParentState As ControlState = CType(Me.Cls_StateList(.Int_ParentIndex), ControlState)
                        If ParentState.Bln_Change = False Then
                            Me.SetOneStateStyle(ParentState, SngVal_Rate, SngVal_FontSize)
                        End If
                    End If

                    'ここにコントロールスマートナビ設定を行う
                    Dim BlnNotSetFont As Boolean = False
                    Dim ClsCtrl As System.Windows.Forms.Control = .Ctrl
                    Try
                        Dim BlnNotChangeSize As Boolean = False
                        ' The whole list is scanned without stopping early. A match on the control
                        ' itself blocks only the bounds change; a match on its direct parent
                        ' blocks both the bounds and the font.
                        If Me.Cls_NotSizeChangeCtrlList Is Nothing = False Then
                            For Int_Index As Integer = 0 To Me.Cls_NotSizeChangeCtrlList.Count - 1
                                If ClsCtrl.Equals(Me.Cls_NotSizeChangeCtrlList(Int_Index)) = True Then
                                    BlnNotChangeSize = True
                                End If
                                If ClsCtrl.Parent IsNot Nothing Then
                                    If ClsCtrl.Parent.Equals(Me.Cls_NotSizeChangeCtrlList(Int_Index)) = True Then
                                        BlnNotChangeSize = True
                                        BlnNotSetFont = True
                                    End If
                                End If
                            Next
                        End If

                        ' A MenuStrip keeps both its bounds and its font.
                        If TypeOf ClsCtrl Is System.Windows.Forms.MenuStrip Then
                            BlnNotChangeSize = True
                            BlnNotSetFont = True
                        End If

                        If BlnNotChangeSize = True Then
                            '位置・サイズ再設定の必要なし
                        Else
                            Dim SngTop As Single = .Sng_Top * SngVal_Rate     'TOP情報
                            Dim SngLeft As Single = .Sng_Left * SngVal_Rate   'LEFT情報
                            Dim SngWidth As Single = .Sng_Width * SngVal_Rate   'WIDTH情報
                            Dim SngHeight As Single = .Sng_Height * SngVal_Rate  'HEIGHT情報

                            ' BoundsSpecified.All applies all four values in one call, so no
                            ' layout pass runs between separate Left, Top, Width and Height
                            ' changes.
                            ClsCtrl.SetBounds(CInt(SngLeft), CInt(SngTop), CInt(SngWidth), CInt(SngHeight), BoundsSpecified.All)
                            ' Restoring the anchor only after the new bounds makes later form
                            ' resizes anchor against the scaled layout.
                            ClsCtrl.Anchor = .Anchor  '自動再設定設定
                            ClsCtrl.Refresh()
                        End If

                    Catch ex As Exception

                    End Try

                    If BlnNotSetFont = False Then
                        ' The font is built from the recorded family and the given size in points,
                        ' with the Regular style. For a ListBox, the item height follows the new
                        ' font's height so rows fit the larger text.
                        ClsCtrl.Font = New Font(.StdFont.FontFamily, SngVal_FontSize)
                        If TypeOf ClsCtrl Is System.Windows.Forms.ListBox Then
                            Dim LstBox As System.Windows.Forms.ListBox = DirectCast(ClsCtrl, System.Windows.Forms.ListBox)
                            LstBox.ItemHeight = ClsCtrl.Font.Height
                        End If
                    End If
                    ' Set even when the bounds step threw, because that step has its own catch.
                    ' The control is therefore not processed twice in the same pass.
                    .Bln_Change = True
                End With

                Return True
            Catch ex As Exception

            End Try
        End Function
    End Class
#End Region

#Region "NSDシステム-ウインドウスタート位置指定"
    ''' <summary>
    ''' NSDシステム-共通情報------------100
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_WindowsStartPosition : Implements System.IDisposable

        ''' <summary>
        ''' Only centering is defined. Any other value passes through the Select unchanged and still
        ''' gives True.
        ''' </summary>
        Public Enum CYRIBEX_FORM_START_POSITION
            POSITION_CENTER = 0         '中央寄せ
        End Enum

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Disposeメソッド
        ''' </summary>
        ''' <remarks></remarks>
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose

        End Sub
        ''' <summary>
        ''' ウインドウのスタート位置を設定する
        ''' </summary>
        ''' <param name="Ref_Form">対象となるフォーム</param>
        ''' <param name="IntVal_Position">開始位置指定パラメータ</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SetPosition(ByRef Ref_Form As System.Windows.Forms.Form, Optional ByVal IntVal_Position As CYRIBEX_FORM_START_POSITION = CYRIBEX_FORM_START_POSITION.POSITION_CENTER) As Boolean
            ' Centers the form by one of three rules. With an owner, it centers on the owner in
            ' screen coordinates: an owner at (100, 50) sized 1000x700 and a 400x300 form give
            ' (400, 250). Without an owner but with a ParentForm, it uses half the size difference
            ' relative to that parent, with no parent offset. Otherwise it centers on the primary
            ' screen's full bounds: a 1920x1080 screen and an 800x600 form give (560, 240). A
            ' Nothing form gives True with no change.
            SetPosition = False
            '中央寄せの場合は事前にStartPositionをManualにしておく
            Try
                Select Case IntVal_Position
                    Case CYRIBEX_FORM_START_POSITION.POSITION_CENTER
                        If Ref_Form Is Nothing = False Then
                            If Ref_Form.Owner Is Nothing Then
                                '親フォームを持たないとき

                                If Ref_Form.ParentForm Is Nothing Then
                                    '親コントロールを持たないとき
                                    'デスクトップの中央に表示する
                                    Ref_Form.SetDesktopLocation((My.Computer.Screen.Bounds.Width - Ref_Form.Width) \ 2, (My.Computer.Screen.Bounds.Height - Ref_Form.Height) \ 2)
                                Else
                                    ' \ is integer division, so an odd size difference drops the
                                    ' half pixel, and a form larger than its reference area gets a
                                    ' negative coordinate.
                                    Ref_Form.Location = New System.Drawing.Point((Ref_Form.ParentForm.Width - Ref_Form.Width) \ 2, (Ref_Form.ParentForm.Height - Ref_Form.Height) \ 2)
                                End If

                            Else
                                Ref_Form.Location = New System.Drawing.Point(Ref_Form.Owner.Location.X + (Ref_Form.Owner.Width - Ref_Form.Width) \ 2, Ref_Form.Owner.Location.Y + (Ref_Form.Owner.Height - Ref_Form.Height) \ 2)
                            End If
                        End If
                    Case Else

                End Select
                Return True

            Catch ex As Exception

            End Try
        End Function
    End Class
#End Region

#Region "データグリッドビュー"
    ''' <summary>
    ''' NSDクラス-共通情報------------100
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEXDataGridViewRowHeaderCell : Inherits System.Windows.Forms.DataGridViewRowHeaderCell
        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' ペイントチェック
        ''' </summary>
        ''' <param name="graphics"></param>
        ''' <param name="clipBounds"></param>
        ''' <param name="cellBounds"></param>
        ''' <param name="rowIndex"></param>
        ''' <param name="cellState"></param>
        ''' <param name="value"></param>
        ''' <param name="formattedValue"></param>
        ''' <param name="errorText"></param>
        ''' <param name="cellStyle"></param>
        ''' <param name="advancedBorderStyle"></param>
        ''' <param name="paintParts"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
            'セルを塗りつぶす
            Using Brsh As New System.Drawing.SolidBrush(cellStyle.BackColor)
                ' Paints the whole cell in the style's back color first. The base then draws every
                ' part except the background, so borders, the row glyph and any text appear over
                ' this flat fill instead of the themed header background.
                graphics.FillRectangle(Brsh, cellBounds)
            End Using
            '次の再描画では行ヘッダセルの背景色を描画しないようにする
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts And Not DataGridViewPaintParts.Background)
        End Sub

    End Class
#End Region

#Region "コントロール情報"
    ''' <summary>
    ''' コントロール情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_ControlInfo

        ''' <summary>
        ''' 参照ボタン用Bitmap取得
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDropDownComboButtonImage() As System.Drawing.Bitmap
            ' Returns a new 17x18 bitmap with a combo box drop-down button drawn on it. The
            ' visual-style renderer is used when visual styles are active, and the classic
            ' ControlPaint drawing otherwise. The caller owns the bitmap and must dispose it. If
            ' drawing fails, the bitmap is still returned, but blank; Nothing comes back only when
            ' the bitmap itself cannot be created.
            GetDropDownComboButtonImage = Nothing
            Try
                '線画表示画像を作成
                GetDropDownComboButtonImage = New System.Drawing.Bitmap(17, 18)
                'Bitmapの1番目が受ボタン
                Dim g As System.Drawing.Graphics = Nothing

                Try
                    ' Disposed in Finally, so the Graphics is freed whether or not drawing throws.
                    g = System.Drawing.Graphics.FromImage(GetDropDownComboButtonImage)
                    'ボタンを描画
                    Dim r As New System.Drawing.Rectangle()
                    r.X = 0
                    r.Y = 0
                    r.Width = GetDropDownComboButtonImage.Width
                    r.Height = GetDropDownComboButtonImage.Height

                    If System.Windows.Forms.ComboBoxRenderer.IsSupported Then
                        System.Windows.Forms.ComboBoxRenderer.DrawDropDownButton(g, r, CType(0, System.Windows.Forms.VisualStyles.ComboBoxState))
                    Else
                        System.Windows.Forms.ControlPaint.DrawComboButton(g, r, System.Windows.Forms.ButtonState.Normal)
                    End If

                Catch ex As Exception

                Finally

                    If g IsNot Nothing Then
                        g.Dispose()
                        g = Nothing
                    End If

                End Try


            Catch ex As Exception

            End Try

        End Function


    End Class


    Public Class CYRIBEX_ImageList : Implements System.IDisposable

        ''' <summary>
        ''' Creates the image list and fills it from the files named in IConFile.xml beside the
        ''' executable, each stored at 10x10 pixels. If one file fails to load, the remaining files
        ''' are skipped, but images already added stay in the list. With no definition file or no
        ''' names, the list exists but is empty.
        ''' </summary>
        Public Sub New()

            Try
                If Cls_ImageList Is Nothing Then
                    Cls_ImageList = New System.Windows.Forms.ImageList
                End If

                ' The order of file names fixes the image indexes, so CYRIBEX_ImageNo values must
                ' match the order of the FNAME entries in IConFile.xml.
                Dim StrFlName() As String = Me.ReadIConFileName
                If StrFlName Is Nothing = False AndAlso StrFlName.Length <> 0 Then
                    ' ImageSize is set before any image is added, so each image is stored at 10x10
                    ' as it is added.
                    Cls_ImageList.ImageSize = New Size(10, 10)
                    For I As Integer = 0 To StrFlName.Length - 1
                        ' Image.FromFile keeps the file open for the image's lifetime. Copying
                        ' into a new Bitmap and disposing the original at the end of the Using
                        ' block releases the file, while the list keeps its own copy.
                        Using Img As System.Drawing.Image = System.Drawing.Image.FromFile(StrFlName(I))
                            Cls_ImageList.Images.Add(New System.Drawing.Bitmap(Img))
                        End Using
                    Next
                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Clears and disposes the list; IMGList returns Nothing afterwards. Controls that were
        ''' given this list still hold the disposed object.
        ''' </summary>
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                If Cls_ImageList IsNot Nothing Then
                    Me.Cls_ImageList.Images.Clear()
                    Me.Cls_ImageList.Dispose()
                    Me.Cls_ImageList = Nothing
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Dispose releases whatever list is held here, including one assigned through IMGList.
        ''' </summary>
        Private Cls_ImageList As System.Windows.Forms.ImageList = Nothing
        ''' <summary>
        ''' イメージリスト
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IMGList() As System.Windows.Forms.ImageList
            Get
                Return Me.Cls_ImageList
            End Get
            Set(ByVal value As System.Windows.Forms.ImageList)
                Me.Cls_ImageList = value
            End Set
        End Property
        ''' <summary>
        ''' コントロール用アイコン定義ファイルを読み込んで、格納順相対パスファイル名を読み込む
        ''' </summary>
        ''' <remarks></remarks>
        Private Function ReadIConFileName() As String()
            ' Reads IConFile.xml from the executable's folder, retrying as Read_PatternList does,
            ' and resolves each FNAME entry. A name that exists relative to the current directory
            ' becomes its full path. Otherwise, if it exists relative to the executable folder,
            ' that path is used. Otherwise it is left as written and fails later in
            ' Image.FromFile. For example, img\a.png found only beside the executable becomes <exe
            ' folder>\img\a.png. The result is Nothing when the file is missing or unreadable, or
            ' holds no FNAME elements.
            ReadIConFileName = Nothing
            Try
                Dim FLI As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)

                Dim StrVal_InfoFileName As String = FLI.Directory.FullName & System.IO.Path.DirectorySeparatorChar & "IConFile.xml"


                Dim ClsRef_Info As CYRIBEX_IConFileListInfo = Nothing
                If System.IO.File.Exists(StrVal_InfoFileName) = True Then

                    Dim Bln_ReTry As Boolean = False
                    Dim Int_ReTryCount As Integer = 0
                    Do
                        Bln_ReTry = False

                        Dim ClsWork As New System.Xml.Serialization.XmlSerializer(GetType(CYRIBEX_IConFileListInfo))
                        Try
                            Using Strm As New System.IO.FileStream(StrVal_InfoFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read) '読み込みのみ

                                '逆シリアル化して読み込む
                                If ClsRef_Info Is Nothing Then
                                    ClsRef_Info = New CYRIBEX_IConFileListInfo
                                End If
                                ClsRef_Info = CType(ClsWork.Deserialize(Strm), CYRIBEX_IConFileListInfo)
                                ' Clone gives an array separate from the deserialized object, so
                                ' editing entries below does not touch that object.
                                If ClsRef_Info.Str_FileName IsNot Nothing Then ReadIConFileName = ClsRef_Info.Str_FileName.Clone
                                Strm.Close()

                            End Using


                        Catch ex As Exception
                            Int_ReTryCount = Int_ReTryCount + 1
                            If Int_ReTryCount < IntPub_FileReadWriteRetryCount Then
                                Bln_ReTry = True
                                System.Threading.Thread.Sleep(IntPub_FileReadWriteRetryTime)
                            End If
                        End Try
                        ClsWork = Nothing
                    Loop Until Bln_ReTry = False
                End If
                ' Refers to the same array as the return value, so replacing entries here changes
                ' what the caller receives.
                Dim ArrStr_FileName() As String = ReadIConFileName
                If ArrStr_FileName IsNot Nothing Then
                    For I As Integer = 0 To ArrStr_FileName.Length - 1
                        Dim FlInf As New System.IO.FileInfo(ArrStr_FileName(I))
                        If FlInf.Exists = False Then
                            Dim StrTmp As String = FLI.Directory.FullName & System.IO.Path.DirectorySeparatorChar & ArrStr_FileName(I)
                            Dim FLInfo2 As New System.IO.FileInfo(StrTmp)
                            If FLInfo2.Exists Then
                                ArrStr_FileName(I) = StrTmp
                            End If
                        Else
                            ArrStr_FileName(I) = FlInf.FullName
                        End If
                    Next
                End If


            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' アイコンファイル名ファイル
        ''' </summary>
        ''' <remarks></remarks>
        <System.Xml.Serialization.XmlRoot("CYRIBEX_ICON_FILE")>
        Public Class CYRIBEX_IConFileListInfo

            ''' <summary>
            ''' Each FNAME element becomes one entry, in file order, and that order becomes the
            ''' image index in IMGList.
            ''' </summary>
            <System.Xml.Serialization.XmlElement("FNAME")>
            Public Str_FileName() As String
        End Class

        Public Enum CYRIBEX_ImageNo
            IMG_WritePgButton = 0               '参照ボタン
        End Enum


    End Class


#End Region

#Region "コンボボックス情報"
    ''' <summary>
    ''' コンボボックス情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_Combobox_Info : Implements System.IDisposable

        ''' <summary>
        ''' Only stores the three references; the two Object parameters are not type-checked here.
        ''' </summary>
        Public Sub New(ByRef ClsRef_Cmb As System.Windows.Forms.ComboBox, ByRef ClsRef_Ctrl As Object, ByRef ClsRef_TabCtrl As Object)
            Try
                Me.Cls_Cmb = ClsRef_Cmb
                Me.Cls_BColorChangeCtrl = ClsRef_Ctrl
                Me.Cls_TabControl = ClsRef_TabCtrl
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Drops the references without disposing the combo box or the other objects, which stay
        ''' with whoever created them.
        ''' </summary>
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                Me.Cls_Cmb = Nothing
                Me.Cls_BColorChangeCtrl = Nothing
                Me.Cls_TabControl = Nothing
            Catch ex As Exception

            End Try
        End Sub

        Public Cls_Cmb As System.Windows.Forms.ComboBox = Nothing
        Public Cls_BColorChangeCtrl As Object = Nothing
        Public Cls_TabControl As Object = Nothing
        ''' <summary>
        ''' Both indexes start at -1, the value ComboBox.SelectedIndex uses for no selection.
        ''' </summary>
        Public Int_BeforeSelectedIndex As Integer = -1
        Public Int_SelectedIndex As Integer = -1

    End Class
#End Region

#Region "プログレスバー情報"
    ''' <summary>
    ''' プログレスバー情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CYRIBEX_ProgressBar : Implements IDisposable

        ''' <summary>
        ''' Subscribes Timer_Tick to the timer's Tick event when a timer is given. The event then
        ''' holds a reference to this object, so Dispose must be called to detach the handler before
        ''' the timer outlives this object. Neither the bar nor the timer is started or configured
        ''' here.
        ''' </summary>
        Public Sub New(ByRef ClsRef_ProgressBar As System.Windows.Forms.ProgressBar, ByRef ClsRef_Timer As System.Windows.Forms.Timer)
            Me.Cls_ProgressBar = ClsRef_ProgressBar
            Me.Cls_Timer = ClsRef_Timer
            If Me.Cls_Timer IsNot Nothing Then
                AddHandler Me.Cls_Timer.Tick, AddressOf Timer_Tick
            End If
        End Sub

        Public Cls_ProgressBar As System.Windows.Forms.ProgressBar = Nothing
        Public Cls_Timer As System.Windows.Forms.Timer = Nothing

        ''' <summary>
        ''' Removes the Tick handler and drops both references without disposing the bar or the
        ''' timer.
        ''' </summary>
        Public Overridable Sub Dispose() Implements System.IDisposable.Dispose
            Try
                Me.Cls_ProgressBar = Nothing
                If Me.Cls_Timer IsNot Nothing Then
                    RemoveHandler Me.Cls_Timer.Tick, AddressOf Timer_Tick
                End If
                Me.Cls_Timer = Nothing

            Catch ex As Exception

            End Try
        End Sub


        Public Sub StartMarquee()
            Me.SetStartMarqueeLeft()
        End Sub

        Public Sub StopMarquee()

        End Sub

        Private marqueeLeft As Integer = 0
        Private Sub SetStartMarqueeLeft()

        End Sub

        Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs)

        End Sub

    End Class
#End Region

#Region "Windows API共通構造体"
    ''' <summary>
    ''' 単位
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_G_U")>
    Public Enum CYRIBEX_GRAPHICS_UNIT

        ''' <summary>
        ''' ディスプレイ デバイスの単位。
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("1")>
        Display = 1
        ''' <summary>
        ''' ピクセル単位。
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("2")>
        Pixel = 2
        ''' <summary>
        ''' ポイント（1/72インチに等しい）単位。
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("3")>
        Point = 3
        ''' <summary>
        ''' インチ単位。
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("4")>
        Inch = 4
        ''' <summary>
        ''' ドキュメント単位（1/300インチに等しい）。
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("5")>
        Document = 5
        ''' <summary>
        ''' ミリメートル単位。
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("6")>
        Millimeter = 6
    End Enum

#End Region

#Region "水平位置"
    ''' <summary>
    ''' 水平位置を指定する番号
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_HA")>
    Public Enum CYRIBEX_HorizontalAlignment
        ''' <summary>
        ''' 値を左端に揃えます
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("0")>
        Left = 0
        ''' <summary>
        ''' 値を右端に揃えます
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("1")>
        Right = 1
        ''' <summary>
        ''' 値を中央に揃えます
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("2")>
        Center = 2
    End Enum
    ''' <summary>
    ''' 垂直位置を指定する番号
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_VA")>
    Public Enum CYRIBEX_VerticalAlignment
        ''' <summary>
        ''' 値を上端に揃えます
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("0")>
        Top = 0
        ''' <summary>
        ''' 値を下端に揃えます
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("1")>
        Bottom = 1
        ''' <summary>
        ''' 値を中央に揃えます
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("2")>
        Center = 2
    End Enum
#End Region

#Region "印刷プレビュー用パラメータ"
    ''' <summary>
    ''' 検索データ番号スタイル
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PG_SDNS")>
    Public Enum CYRIBEX_PG_SearchDataNoStyle
        ''' <summary>
        ''' XML holds the strings "0" to "4" from XmlEnum, not the member names. Members can be
        ''' renamed freely, but changing a string breaks values already saved.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("0")>
        Data_First = 0    '先頭の情報
        <System.Xml.Serialization.XmlEnum("1")>
        Data_Before = 1    '１つ前の情報
        <System.Xml.Serialization.XmlEnum("2")>
        Data_Next = 2     '次の情報
        <System.Xml.Serialization.XmlEnum("3")>
        Data_Last = 3     '最後の情報
        <System.Xml.Serialization.XmlEnum("4")>
        Data_SelectNo = 4     '選択番号情報
    End Enum

    ''' <summary>
    ''' 基本情報を作成する
    ''' </summary>
    ''' <remarks>パラメータ格納先コントロールタグ</remarks>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PG_SCBS")>
    Public Enum CYRIBEX_PG_SetCtrlBuffStyle
        ''' <summary>
        ''' Each value goes to XML as its digit string. Reading a saved digit that matches no
        ''' XmlEnum string makes deserialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("0")>
        BufferToCtrl = 0    'バッファー　＞＞　制御情報への情報反映
        <System.Xml.Serialization.XmlEnum("1")>
        CtrlToBuffer = 1    '制御情報　＞＞　バッファーへの情報反映
        <System.Xml.Serialization.XmlEnum("2")>
        ClearBuffer = 2     'バッファークリア
        <System.Xml.Serialization.XmlEnum("3")>
        ClearCtrl = 3       '制御クリア
        <System.Xml.Serialization.XmlEnum("4")>
        ClearBufferCtrl = 4 'バッファー＆制御クリア

    End Enum
#End Region

#Region "印刷項目アイテム"
    ''' <summary>
    ''' 印刷項目スタイル
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PO_S")>
    Public Enum CYRIBEX_PrintOutItem_Style
        ''' <summary>
        ''' Saved as "0" to "4". A stored value outside these strings makes XmlSerializer throw on
        ''' reading.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("0")>
        Style_Name = 0               'タイトルのみ印刷
        <System.Xml.Serialization.XmlEnum("1")>
        Style_Data = 1               'データのみ印刷
        <System.Xml.Serialization.XmlEnum("2")>
        Style_PrintCircle = 2        '指定文字の周りに〇表示
        <System.Xml.Serialization.XmlEnum("3")>
        Style_PrintCheckMark = 3     'チェックマーク　レ点表示
        <System.Xml.Serialization.XmlEnum("4")>
        Style_PrintX_Mark = 4        'X表示

    End Enum

    ''' <summary>
    ''' X印スタイル---------4104
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PO_XM_S")>
    Public Enum CYRIBEX_PrintOutItem_XMark_Style
        ''' <summary>
        ''' Values round-trip through XML as the digit strings "0" to "6". A new member without its
        ''' own XmlEnum string would be written under its member name instead of a digit.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("0")>
        Style_X = 0                      'X
        <System.Xml.Serialization.XmlEnum("1")>
        Style_UpRight = 1                'レ(←下┘上)
        <System.Xml.Serialization.XmlEnum("2")>
        Style_DownRight = 2              'レ(←上┐下)
        <System.Xml.Serialization.XmlEnum("3")>
        Style_UpRight_HalfDownRight = 3  'レ(←上1/2下)
        <System.Xml.Serialization.XmlEnum("4")>
        Style_DownRight_HalfUpRight = 4  'レ(←下1/2上)
        <System.Xml.Serialization.XmlEnum("5")>
        Style_UpRight_QuarterDownRight = 5 'レ(←下1/4上)
        <System.Xml.Serialization.XmlEnum("6")>
        Style_DownRight_QuarterUpRight = 6 'レ(←下1/4上)
    End Enum

#End Region

#Region "プレビュー　データ表示スタイル"
    ''' <summary>
    ''' プレビュー　データ表示スタイル
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PP_SDS")>
    Public Enum CYRIBEX_PrintPreview_ShowDataStyle
        ''' <summary>
        ''' Stored as "0" to "2". The strings, not the member names, must stay stable for saved
        ''' settings to load.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("0")>
        Data_Sample = 0                 'サンプルデータ
        <System.Xml.Serialization.XmlEnum("1")>
        Data_Input = 1                  '入力データ
        <System.Xml.Serialization.XmlEnum("2")>
        Data_SampleCheck = 2            'サンプルデータ（入力データが存在する場合はそちらにする）

    End Enum

#End Region

#Region "Print系の設定"
    ''' <summary>
    ''' 原寸設定対象基本資料(紙情報）
    ''' </summary>
    <System.Xml.Serialization.XmlType("E_CYRIBEX_PHSS")>
    Public Enum CYRIBEX_Print_Horizontal_Setting_Style
        ''' <summary>
        ''' The XmlEnum strings "0" and "1" are the stored form of these two values.
        ''' </summary>
        <System.Xml.Serialization.XmlEnum("0")>
        Style_Width = 0
        <System.Xml.Serialization.XmlEnum("1")>
        Style_FixInputCount = 1
    End Enum

#End Region

End Class
