' Collects the maker-note entries decoded from an Exif block and provides helpers that turn raw
' values into text. Each entry sits at the same position in five parallel ArrayLists: index, name,
' second name, shown value and original value. AddMakerNote is the only member that appends, and
' it always appends to all five, so one position identifies one entry across the indexed
' properties. The remaining properties hold settings, such as the maker-note kind and the rational
' display mode, that callers set and read. Dispose sets the lists to Nothing, so the list-backed
' members must not be used after it.
Option Explicit On
Option Strict On

Public Class CYRIBEX_Exif_MakerNote
    Implements IDisposable

    ''' <summary>
    ''' Selects how rational values are shown; the class only stores the choice in IntCls_DayDisp,
    ''' where Divide is the default.
    ''' </summary>
    Public Enum DAYDispKind
        NoChange = 0
        Divide = 1
    End Enum

    ''' <summary>
    ''' Identifies which maker-note layout is being handled; MakerNote_UnKnown (0) is the starting
    ''' value held in IntCls_MakerNoteNo.
    ''' </summary>
    Public Enum CYRIBEX_Exif_MakerNotoNo
        MakerNote_UnKnown = 0
        MakerNote_Canon = 5
        MakerNote_Casio = 6
        MakerNote_FujiFilm = 7
        MakerNote_Nikon = 8
        MakerNote_Olympus = 9
        MakerNote_Panasonic = 10
        MakerNote_Pentax = 11
        MakerNote_Ricoh = 12
        MakerNote_Sony = 13
    End Enum

    'EXIFの最大エントリー数
    Private IntCls_MaxEntryCount As Integer = 300
    '最大データ数
    Private IntCls_MaxDataCount As Integer = 512
    '有理数表記について
    Private IntCls_DayDisp As CYRIBEX_Exif_MakerNote.DAYDispKind = CYRIBEX_Exif_MakerNote.DAYDispKind.Divide
    'カメラメーカ
    Private StrCls_Maker As String = Nothing
    'メーカーノートインデックス
    Private Cls_Index As System.Collections.ArrayList = Nothing
    'メーカーノート名
    Private Cls_Name As System.Collections.ArrayList = Nothing
    ''' <summary>
    ''' Second name for each entry; AddMakerNote fills it with the first name when none is given, so
    ''' it is empty only when the first name is too.
    ''' </summary>
    Private Cls_Name2 As System.Collections.ArrayList = Nothing
    'メーカーノート値
    Private Cls_Value As System.Collections.ArrayList = Nothing
    ''' <summary>
    ''' Raw value of each entry exactly as passed in, kept even when Cls_Value holds a formatted
    ''' form of it.
    ''' </summary>
    Private Cls_OrgValue As System.Collections.ArrayList = Nothing

    '処理対象のMakerNote
    Private IntCls_MakerNoteNo As CYRIBEX_Exif_MakerNote.CYRIBEX_Exif_MakerNotoNo = CYRIBEX_Exif_MakerNote.CYRIBEX_Exif_MakerNotoNo.MakerNote_UnKnown
    ''' <summary>
    ''' Stored only; it is set and read through MaxIndexValue.
    ''' </summary>
    Private IntCls_MakerNoteMaxIndex As Integer = 0

    Private StrCls_Name() As String = Nothing
    Private StrCls_Name2() As String = Nothing
    Private StrCls_Value() As String = Nothing
    Private StrCls_OrgValue() As String = Nothing

    ''' <summary>
    ''' Creates the five entry lists empty, so EntryCount is 0 until AddMakerNote runs; any
    ''' exception here is swallowed.
    ''' </summary>
    Public Sub New()
        Try
            Cls_Index = New System.Collections.ArrayList
            Cls_Name = New System.Collections.ArrayList
            Cls_Name2 = New System.Collections.ArrayList
            Cls_Value = New System.Collections.ArrayList
            Cls_OrgValue = New System.Collections.ArrayList
        Catch ex As Exception
        End Try
    End Sub

#Region "Dispose"
    ''' <summary>
    ''' Empties and drops every list; the IsNot Nothing checks make a second call harmless, but
    ''' afterwards EntryCount and the indexed properties throw NullReferenceException because they
    ''' use the lists without a check.
    ''' </summary>
    Public Overridable Overloads Sub Dispose() Implements System.IDisposable.Dispose
        Try

            StrCls_Maker = Nothing

            If Cls_Index IsNot Nothing Then
                Cls_Index.Clear()
                Cls_Index = Nothing
            End If
            If Cls_Name IsNot Nothing Then
                Cls_Name.Clear()
                Cls_Name = Nothing
            End If
            If Cls_Name2 IsNot Nothing Then
                Cls_Name2.Clear()
                Cls_Name2 = Nothing
            End If
            If Cls_Value IsNot Nothing Then
                Cls_Value.Clear()
                Cls_Value = Nothing
            End If
            If Cls_OrgValue IsNot Nothing Then
                Cls_OrgValue.Clear()
                Cls_OrgValue = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub
#End Region


    'メーカ名
    Public Property MakerName() As String
        Get
            Return StrCls_Maker
        End Get
        Set(ByVal value As String)
            StrCls_Maker = value
        End Set
    End Property

    'エントリー数
    Public ReadOnly Property EntryCount() As Integer
        Get
            Return Cls_Index.Count
        End Get
    End Property

    'インデックス値
    Default Public Property Index(ByVal IntVal_Index As Integer) As Integer
        Get
            ' Positions past the last entry give Nothing, which for Integer is 0, so a stored
            ' index of 0 and a missing entry look the same to the caller.
            If Cls_Index.Count - 1 < IntVal_Index Then
                Return Nothing
            Else
                Return CInt(Cls_Index(IntVal_Index))
            End If
        End Get
        Set(ByVal value As Integer)
            ' Setters never grow a list: writing past the end is ignored, which keeps the five
            ' lists the same length.
            If Cls_Index.Count - 1 < IntVal_Index Then Exit Property
            Cls_Index(IntVal_Index) = value
        End Set
    End Property

    'メーカーノート名
    Public Property Name(ByVal IntVal_Index As Integer) As String
        Get
            ' Same bounds rule as Index, but here a missing entry comes back as Nothing rather
            ' than 0.
            If Cls_Name.Count - 1 < IntVal_Index Then
                Return Nothing
            Else
                Return CStr(Cls_Name(IntVal_Index))
            End If
        End Get
        Set(ByVal value As String)
            If Cls_Name.Count - 1 < IntVal_Index Then Exit Property
            Cls_Name(IntVal_Index) = value
        End Set
    End Property

    Public Property Name2(ByVal IntVal_Index As Integer) As String
        Get
            If Cls_Name2.Count - 1 < IntVal_Index Then
                Return Nothing
            Else
                Return CStr(Cls_Name2(IntVal_Index))
            End If
        End Get
        Set(ByVal value As String)
            If Cls_Name2.Count - 1 < IntVal_Index Then Exit Property
            Cls_Name2(IntVal_Index) = value
        End Set
    End Property

    'メーカーノート値
    Public Property Value(ByVal IntVal_Index As Integer) As String
        Get
            If Cls_Value.Count - 1 < IntVal_Index Then
                Return Nothing
            Else
                Return CStr(Cls_Value(IntVal_Index))
            End If
        End Get
        Set(ByVal value1 As String)
            If Cls_Value.Count - 1 < IntVal_Index Then Exit Property
            Cls_Value(IntVal_Index) = value1
        End Set
    End Property

    Public Property OrgValue(ByVal IntVal_Index As Integer) As String
        Get
            If Cls_OrgValue.Count - 1 < IntVal_Index Then
                Return Nothing
            Else
                Return CStr(Cls_OrgValue(IntVal_Index))
            End If
        End Get
        Set(ByVal value1 As String)
            If Cls_OrgValue.Count - 1 < IntVal_Index Then Exit Property
            Cls_OrgValue(IntVal_Index) = value1
        End Set
    End Property

    'EXIFの最大エントリー数
    Public Property MaxEntryCount() As Integer
        Get
            Return IntCls_MaxEntryCount
        End Get
        Set(ByVal value As Integer)
            IntCls_MaxEntryCount = value
        End Set
    End Property

    '最大データ数
    Public Property MaxDataCount() As Integer
        Get
            Return IntCls_MaxDataCount
        End Get
        Set(ByVal value As Integer)
            IntCls_MaxDataCount = value
        End Set
    End Property
    '有理数表記について
    Public Property DispDate() As CYRIBEX_Exif_MakerNote.DAYDispKind
        Get
            Return IntCls_DayDisp
        End Get
        Set(ByVal value As CYRIBEX_Exif_MakerNote.DAYDispKind)
            IntCls_DayDisp = value
        End Set
    End Property

    '処理対象のMakerNote
    Public Property MakerNoteType() As CYRIBEX_Exif_MakerNote.CYRIBEX_Exif_MakerNotoNo
        Get
            Return IntCls_MakerNoteNo
        End Get
        Set(ByVal value As CYRIBEX_Exif_MakerNote.CYRIBEX_Exif_MakerNotoNo)
            IntCls_MakerNoteNo = value
        End Set
    End Property

    'メーカーノートで登録する最大のインデックス名
    Public Property MaxIndexValue() As Integer
        Get
            Return IntCls_MakerNoteMaxIndex
        End Get
        Set(ByVal value As Integer)
            IntCls_MakerNoteMaxIndex = value
        End Set
    End Property

    'メーカーノートの登録
    Public Sub AddMakerNote(ByVal IntVal_MakerNoteIndex As Integer, ByVal StrVal_Name1 As String, ByVal StrVal_Name2 As String,
                            ByVal StrVal_Value As String, ByVal StrVal_OrgValue As String)
        Dim StrLoc_Name2 As String = Nothing
        Dim StrLoc_Value As String = Nothing
        Try

            ' Every call appends one item to each of the five lists in the same order, which keeps
            ' an entry's position the same in Index, Name, Name2, Value and OrgValue.
            Cls_Index.Add(IntVal_MakerNoteIndex)
            Cls_Name.Add(StrVal_Name1)
            StrLoc_Name2 = StrVal_Name2
            ' An empty or Nothing second name falls back to the first: AddMakerNote(1, "Model",
            ' "", ...) stores "Model" in both name lists.
            If String.IsNullOrEmpty(StrLoc_Name2) = True Then StrLoc_Name2 = StrVal_Name1
            Cls_Name2.Add(StrLoc_Name2)
            StrLoc_Value = StrVal_Value
            ' An empty shown value falls back to the raw one; for example, Value "" with OrgValue
            ' "0x41" stores "0x41" in both Value and OrgValue.
            If String.IsNullOrEmpty(StrLoc_Value) = True Then StrLoc_Value = StrVal_OrgValue
            Cls_Value.Add(StrLoc_Value)
            Cls_OrgValue.Add(StrVal_OrgValue)


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Formats each byte as 0x plus two upper-case hex digits, joined by single spaces: {10, 255}
    ''' gives "0x0A 0xFF". An empty array returns Nothing, and a Nothing array throws inside the
    ''' Try, so Nothing is returned there too.
    ''' </summary>
    Public Function GetOrgValue(ByVal ByteVal_Data() As Byte) As String
        GetOrgValue = Nothing

        Try
            Dim IntLoc_Index As Integer = 0

            GetOrgValue = Nothing
            For IntLoc_Index = 0 To ByteVal_Data.Length - 1
                ' The separator is added only once some text exists, so the first byte gets no
                ' leading space.
                If String.IsNullOrEmpty(GetOrgValue) = False Then GetOrgValue &= " "
                ' Hex gives a single digit for values below 16, so PadLeft turns "A" into "0A" and
                ' every byte takes two digits.
                GetOrgValue &= "0x" & CType((Hex(ByteVal_Data(IntLoc_Index))), String).PadLeft(2, "0"c)
            Next

        Catch ex As Exception
        End Try
    End Function

    'Olympusのメーカーノート内にある有理数は「分子」「分母」という数字の並び方をしています
    Public Function Dividing(ByVal StrVal_Molecule As String, ByVal StrVal_Denominator As String) As Single
        ' Parses both strings as decimal Int32 and divides as Single: "3" and "2" give 1.5. A zero
        ' numerator or denominator returns 0 without dividing, and text that does not parse or
        ' overflows Int32 throws inside the Try, which also leaves 0.
        Dividing = 0

        Try
            If Convert.ToInt32(StrVal_Molecule) <> 0 AndAlso Convert.ToInt32(StrVal_Denominator) <> 0 Then
                Dividing = CSng(Convert.ToInt32(StrVal_Molecule)) / CSng(Convert.ToInt32(StrVal_Denominator))
            End If

        Catch ex As Exception
        End Try

    End Function

    'Olympusのメーカーノート内にある有理数は「分子」「分母」という数字の並び方をしています
    Public Function Dividing16(ByVal StrVal_Molecule As String, ByVal StrVal_Denominator As String) As Single
        ' Same as Dividing, but both strings are read as hexadecimal: "A" and "4" give 10 / 4 =
        ' 2.5. An optional 0x prefix is accepted, and eight-digit values with the top bit set come
        ' out negative, so "FFFFFFFF" counts as -1.
        Dividing16 = 0

        Try
            If Convert.ToInt32(StrVal_Molecule, 16) <> 0 AndAlso Convert.ToInt32(StrVal_Denominator, 16) <> 0 Then
                Dividing16 = CSng(Convert.ToInt32(StrVal_Molecule, 16)) / CSng(Convert.ToInt32(StrVal_Denominator, 16))
            End If

        Catch ex As Exception
        End Try

    End Function

    '「0x00」以降の文字列を消し込む
    Public Function CutNullString(ByVal StrVal_Data As String) As String
        ' Keeps the text before the first NUL character: "AB" & ChrW(0) & "CD" gives "AB", and
        ' text with no NUL comes back unchanged. A Nothing input throws inside the Try and is
        ' returned as Nothing, because the result was assigned before the call.
        CutNullString = StrVal_Data
        Try
            Dim IntLoc_Index As Integer = CutNullString.IndexOf(ChrW(&H0))
            If IntLoc_Index <> -1 Then
                CutNullString = CutNullString.Substring(0, IntLoc_Index)
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Makes the same NUL cut as CutNullString, then RTrim removes trailing spaces only: "AB  "
    ''' &amp; ChrW(0) &amp; "x" gives "AB", while leading spaces and trailing tabs stay.
    ''' </summary>
    Public Function CutNullAndSpaceString(ByVal StrVal_Data As String) As String
        CutNullAndSpaceString = StrVal_Data
        Try
            Dim IntLoc_Index As Integer = CutNullAndSpaceString.IndexOf(ChrW(&H0))
            If IntLoc_Index <> -1 Then
                CutNullAndSpaceString = CutNullAndSpaceString.Substring(0, IntLoc_Index)
            End If
            CutNullAndSpaceString = RTrim(CutNullAndSpaceString)
        Catch ex As Exception
        End Try

    End Function

End Class
