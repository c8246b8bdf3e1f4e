'	'********************************************************
'	'*　名称　：プロジェクト基本情報					        *
'	'*	機能　：プロジェクトに関する基本情報と				    *
'	'*			メンバーリスト各要素を作成する				    *
'	'********************************************************
Public Class Zenvavex_Run_Contents
    Private Str_Title As String
    Private Str_ContentsName() As String
    Private Int_ContentsIndex As Integer
    Public Sub New()
        '        '初期設定と初期表示設定
        InitializeComponent()
    End Sub
    Public Property Title() As String
        Get
            Return Str_Title
        End Get

        Set(ByVal as_Title As String)
            Str_Title = as_Title
        End Set
    End Property

    Public Property ContentsName() As String()
        Get
            Return Str_ContentsName
        End Get

        Set(ByVal as_ContentsName() As String)
            Str_ContentsName = as_ContentsName
        End Set
    End Property

    Public Property ContentsIndex() As Integer
        Get
            ' The getter reads the combo's live selection and overwrites the stored value. A value
            ' set earlier only matters until SetInitValue applies it.
            Int_ContentsIndex = Cmb_Contents.SelectedIndex
            Return Int_ContentsIndex
        End Get

        Set(ByVal ai_ContentsIndex As Integer)
            Int_ContentsIndex = ai_ContentsIndex
        End Set
    End Property

    Public ReadOnly Property Cmb() As ComboBox
        Get
            Return Cmb_Contents
        End Get
    End Property
    Public Sub SetInitValue()
        Try
            Lbl_No.Text = Str_Title
            Dim wk_Cmb As ComboBox = Cmb_Contents
            wk_Cmb.Items.Clear()
            For ii As Integer = 0 To Str_ContentsName.Length - 1
                ' Each item carries its name and its array position, so the item's position
                ' matches SelectedIndex.
                Dim pY_Struct As New NSDPG_Main.CYRIBEX_IntInfo(Str_ContentsName(ii), ii)
                wk_Cmb.Items.Add(pY_Struct)
            Next
            ' This applies the stored ContentsIndex. A Nothing ContentsName or an out-of-range
            ' index throws into the Catch, which leaves the label set and the list cleared or only
            ' partly filled.
            wk_Cmb.SelectedIndex = Int_ContentsIndex
            wk_Cmb = Nothing
        Catch ex As Exception
            ' 定義データが読み込まれていない
        End Try
    End Sub
End Class
