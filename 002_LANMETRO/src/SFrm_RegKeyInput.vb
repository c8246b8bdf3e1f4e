Option Strict Off
Option Explicit On
Imports System.Text
Imports System.Windows.Forms
Imports System.IO

#Region "レジストリキー"
Partial Friend Class SFrm_RegKeyInput
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared default instance for callers that use the form VB6-style; DefInstance creates it or
    ''' replaces it when it is missing or disposed.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As SFrm_RegKeyInput
    ''' <summary>
    ''' True only while DefInstance is constructing a new form, so the constructor knows to register
    ''' that form as the default instance.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    Private StrMdl_RegKey() As String
    Private BlnMdl_Flase As Boolean
    ''' <summary>
    ''' Set on the first Activated event so that Text1 is shown once, not on every reactivation.
    ''' </summary>
    Private BlnMdl_Start As Boolean = False
    ''' <summary>
    ''' The four Sng_ fields hold the form's last bounds. After each resize the form is re-centred
    ''' on that rectangle and the fields take the new bounds, so the next resize centres on the
    ''' current position.
    ''' </summary>
    Private Sng_StdTop As Single '基準の位置
    Private Sng_Std_Left As Single '基準の位置
    Private Sng_Std_Width As Single '基準の幅
    Private Sng_Std_Height As Single '基準の高さ
    Private StrMdl_MyTitle As String = Nothing
    ''' <summary>
    ''' Chooses upgrade mode (license file plus upgrade key) over normal registration. Load and the
    ''' OK button both branch on it, so it has to be set before the form is shown.
    ''' </summary>
    Private BlnCls_AddLicense As Boolean = False
    ''' <summary>
    ''' Holds Mdl_ProgramRegKeyCheck.CYRIBEX_R_LIST_INFO entries, each pairing a DAT file with a
    ''' NAME file. It is passed to both key checks, and in upgrade mode it is replaced by the pair
    ''' extracted from the chosen license file.
    ''' </summary>
    Private Cls_R_FileList As ArrayList = Nothing
    ''' <summary>
    ''' Becomes True once at least one NAME file has been read into Cmb_Select; SetCancel_License
    ''' requires it before reading the selected item.
    ''' </summary>
    Private BlnCls_AnyLicense As Boolean = False
#Region "デフォルト インスタンス"

    Public Sub New()
        MyBase.New()
        ' Only the first instance can become the default; later instances are ordinary forms.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'フォームは例外処理中に参照されるため、
                    ''DefInstance を実行可能なエントリ ポイントを含む
                    'アセンブリ内から参照されている場合に設定します。
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
        ' Runs after InitializeComponent, so the retry limit is normalised before Load or any
        ' click handler reads it.
        Form_Initialize_Renamed()
    End Sub

    Public Shared Property DefInstance() As SFrm_RegKeyInput
        Get
            ' A disposed form cannot be shown again, so a closed default instance is replaced by a
            ' fresh one.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' The flag brackets the constructor call so that the new instance assigns itself
                ' to m_vb6FormDefInstance.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New SFrm_RegKeyInput()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal value As SFrm_RegKeyInput)
            m_vb6FormDefInstance = value
        End Set
    End Property

#End Region
    ''' <summary>
    ''' When non-empty it overrides the assembly title in the caption, but only if it is set before
    ''' Load runs.
    ''' </summary>
    Public Property MyTitle() As String
        Get
            Return StrMdl_MyTitle
        End Get
        Set(value As String)
            StrMdl_MyTitle = value
        End Set
    End Property
    ''' <summary>
    ''' Candidate license entries supplied by the caller; with two or more, Load adds a product
    ''' selection row and a trial button.
    ''' </summary>
    Friend Property RList() As ArrayList
        Get
            Return Cls_R_FileList
        End Get
        Set(value As ArrayList)
            Cls_R_FileList = value
        End Set
    End Property
    ''' <summary>
    ''' Read by Load and by the OK button to pick upgrade mode, so it must be assigned before the
    ''' form loads.
    ''' </summary>
    Friend Property AddLicense() As Boolean
        Get
            Return BlnCls_AddLicense
        End Get
        Set(ByVal value As Boolean)
            BlnCls_AddLicense = value
        End Set
    End Property
    '''デフォルトプロパティの設定
    Private Sub Form_Initialize_Renamed()
        Try
            ' Keeps the retry limit within 3 to 5; any other value, for example 0 or 7, becomes 3.
            Select Case Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount
                Case 3, 4, 5
                Case Else
                    Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount = 3
            End Select
        Catch ex As Exception
            Dim Ex1 As Exception = ex

        End Try


    End Sub

    ''' <summary>
    ''' BlnMdl_Start stays True for the life of the form, so Text1 is shown only on the first
    ''' activation.
    ''' </summary>
    Private Sub SFrm_RegKeyInput_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If Not (BlnMdl_Start) Then
                BlnMdl_Start = True
                Me.Text1.Show()
            End If
        Catch ex As Exception
            Dim Er As Exception = ex

        End Try
    End Sub
    ''' <summary>
    ''' Lays out the first stage, builds the caption and instructions for normal or upgrade mode,
    ''' fills the product list when several licenses are supplied, then sizes the form from Frm0 and
    ''' centres it on its original bounds.
    ''' </summary>
    Private Sub SFrm_RegKeyInput_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            ' Layout is suspended while controls move and resumed in Finally, so it is restored
            ' even when an exception is swallowed.
            Me.SuspendLayout()

            ' The bounds before any resize are kept so the resized form can be centred on where it
            ' first appeared.
            Sng_StdTop = Me.Top
            Sng_Std_Left = Me.Left
            Sng_Std_Width = Me.Width
            Sng_Std_Height = Me.Height

            With Label2
                .Top = 111
                .Left = 20
                .Width = 89
                .Height = 15
            End With
            With Text1
                .Top = 107
                .Left = 120
                .Width = 399
                .Height = 22
            End With
            With _Command1_0
                .Top = 136
                .Left = 418
            End With
            With _Command1_1
                .Top = 136
                .Left = 310
            End With
            With Btn_File
                .Top = 135
                .Width = 42
                .Height = 23
                ' Right-aligns the browse button with the OK button: its right edge equals the
                ' right edge of _Command1_0.
                .Left = Me._Command1_0.Left + Me._Command1_0.Width - .Width
            End With
            With Txt_LicenseFile
                .Top = 135
                .Left = 146
                ' The license file box fills the space up to 6 pixels left of the browse button,
                ' so Btn_File must be placed first.
                .Width = Me.Btn_File.Left - .Left - 6
                .Height = 22
            End With

            Dim StrInput As String = Nothing

            'フレーム
            With Frm0
                ' Frm0 holds the first stage (registry key entry) and Frm1 the second stage (name
                ' and second key); only Frm0 is visible at the start.
                .Top = 4
                .Left = 8
                .Visible = True
            End With
            With Frm1
                .Top = 4
                .Left = 8
                .Visible = False
            End With

            Dim StrAssTit As String
            '████[RegTitle]国際化対応_効率化_2010/12/09 Add　start████
            Dim attr As System.Reflection.AssemblyTitleAttribute = _
                CType(System.Attribute.GetCustomAttribute( _
                    System.Reflection.Assembly.GetExecutingAssembly, _
                    GetType(System.Reflection.AssemblyTitleAttribute)),  _
                    System.Reflection.AssemblyTitleAttribute)
            ' The caption base is the assembly title. The assembly name replaces it when the title
            ' is blank, and MyTitle replaces either when MyTitle is set.
            StrAssTit = attr.Title
            If "" = Trim(StrAssTit) Then
                StrAssTit = System.Reflection.Assembly.GetExecutingAssembly.GetName().Name
            End If
            If Not (String.IsNullOrEmpty(StrMdl_MyTitle)) Then
                StrAssTit = StrMdl_MyTitle
            End If
            '████[RegTitle]国際化対応_効率化_2010/12/09 Add　end████

            Select Case BlnCls_AddLicense
                ' Upgrade mode changes the caption, the instructions and the purchase label
                ' wording; the layout otherwise follows the same rules.
                Case True
                    Me.Text = StrAssTit & " アップグレードレジストリキー登録"
                    StrInput = "下のボックスにアップグレードレジストリキーをすべて半角で小文字で入力してください。" & vbCrLf
                    StrInput = StrInput & vbCrLf
                    StrInput = StrInput & "アップグレードレジストリキーの登録がなければアップグレードがされません。" & vbCrLf
                    StrInput = StrInput & "アップグレードレジストリキーはアップグレード商品ご購入時に通知されます。" & vbCrLf
                Case Else
                    Me.Text = StrAssTit & " レジストリキー登録"
                    StrInput = "下のボックスにレジストリキーをすべて半角で小文字で入力してください。" & vbCrLf
                    StrInput = StrInput & vbCrLf
                    StrInput = StrInput & "レジストリキーの登録がなければ使用制限がかかります。" & vbCrLf
                    StrInput = StrInput & "レジストリキーは商品ご購入時に通知されます。" & vbCrLf
            End Select
            Me.Label1.Text = StrInput

            ' _Lbl_URL_0 starts just below Label1, and the link and trailing label are chained to
            ' its right, so each Left depends on the previous label's width.
            With _Lbl_URL_0
                .Left = Label1.Left
                .Top = Label1.Top + Label1.Height
                Select Case BlnCls_AddLicense
                    Case True
                        .Text = "アップグレードレジストリキーのご購入は　"
                    Case Else
                        .Text = "レジストリキーのご購入は　"
                End Select

            End With
            With Lbl_Link1
                .Left = Me._Lbl_URL_0.Left + Me._Lbl_URL_0.Width
                .Top = Me._Lbl_URL_0.Top
                .Text = "https://www.vendor.example/product/"
            End With
            With _Lbl_URL_2
                .Left = Me.Lbl_Link1.Left + Me.Lbl_Link1.Width
                .Top = Me._Lbl_URL_0.Top
                .Text = " をご参照ください。"
            End With

            ' The computer name is stored in the shared module as well as shown, so the module can
            ' use it later.
            Mdl_ProgramRegKeyCheck.StrPub_MyConputerName = System.Windows.Forms.SystemInformation.ComputerName
            Lbl_MyComputer.Text = Mdl_ProgramRegKeyCheck.StrPub_MyConputerName
            Select Case BlnCls_AddLicense
                Case True
                    With Frm0
                        .Height = 200
                        ' The form size comes from the frame. For example, a frame width of 530
                        ' and a left of 8 give 530 + 16 + 6 = 552, and at a scale factor of 1.0
                        ' adding 10 gives 562.
                        Me.Width = (.Width + .Left * 2 + 6) * Me.AutoScaleFactor.Width + 10
                        Me.Height = (.Height + .Top * 2 + 30) * Me.AutoScaleFactor.Height + 15
                        Text1.Left = Txt_LicenseFile.Left
                        ' In upgrade mode the key box spans the same horizontal range as the
                        ' license file row, from Txt_LicenseFile's left edge to the browse
                        ' button's right edge.
                        Text1.Width = (Btn_File.Left + Btn_File.Width) - Text1.Left
                        With Chk_LicenseFile
                            .Visible = True
                            .Enabled = True
                            ' Applies the checkbox's current state at once, because CheckedChanged
                            ' does not fire for the initial value.
                            Chk_LicenseFile_CheckedChanged_Sub()
                        End With

                        Me.Lbl_SampleCancel.Visible = False
                        Me.Lbl_Select.Visible = False
                        Me.Cmb_Select.Visible = False
                    End With
                Case Else
                    ' With two or more candidate licenses, the first stage gains a selection row,
                    ' and the Cancel button becomes a trial button placed on that row.
                    If Cls_R_FileList IsNot Nothing AndAlso Cls_R_FileList.Count >= 2 Then
                        Dim IntWork1 As Integer = 20
                        Dim IntWork2 As Integer = 15
                        With Me.Label2
                            .Left = (.Left) + IntWork1
                            ' The net shift is up 14 pixels (15 + 1 up, then 2 down), with the
                            ' label moved 20 pixels right.
                            .Top = (.Top) - (IntWork2 + 1)
                            .Top = .Top + 2
                        End With

                        Me.Lbl_SampleCancel.Visible = True
                        With _Command1_1
                            .Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)
                            .Text = "試用する"
                            .Left = Me._Command1_0.Left
                            .Top = Me.Cmb_Select.Top - 1
                        End With
                        With _Command1_0
                            .Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)
                            ' The OK button rises by IntWork2 and Text1 follows 1 pixel lower;
                            ' from a Text1 top of 107 they end at 92 and 93.
                            .Top = Me.Text1.Top - IntWork2
                            With Me.Text1
                                ' The width is computed from the old left before the left moves.
                                ' With _Command1_0 at 418 and Text1 at 120, the width is 418 - 120
                                ' - 6 - 20 = 272 and the new left is 140, so the box ends 6 pixels
                                ' before the button.
                                .Width = (Me._Command1_0.Left) - (.Left) - 6 - IntWork1
                                .Left = (.Left) + IntWork1
                                .Top = Me._Command1_0.Top + 1
                            End With
                        End With


                        With Lbl_Select
                            .Left = Me.Label2.Left
                            .Visible = True
                        End With
                        With Cmb_Select
                            .Left = Me.Text1.Left
                            .Width = Me.Text1.Width
                            .Visible = True
                        End With
                        ' Each entry whose NAME file exists is read with encryption on into a
                        ' CYRIBEX_PG_Name_Info. Entries with a missing or unreadable file are
                        ' skipped, so the combo can hold fewer items than the list.
                        Using CYRIBEXFile As New CYRIBEXFile
                            For Cnt As Integer = 0 To Cls_R_FileList.Count - 1
                                Dim StdCls_RLIST_INFO As Mdl_ProgramRegKeyCheck.CYRIBEX_R_LIST_INFO = Cls_R_FileList(Cnt)
                                If CYRIBEXFile.IsFile(StdCls_RLIST_INFO.StrCls_NAME_File) Then
                                    Using CYRIBEXInfoFile As New CYRIBEXInfoFile
                                        CYRIBEXInfoFile.Cryptography = True
                                        Dim Ext_PG_INFO As New NSDPGName.CYRIBEX_PG_INFO
                                        Dim Ext_PG_Name_Info As New NSDPGName.CYRIBEX_PG_Name_Info
                                        ' DisplayMember "Name" makes the combo show
                                        ' CYRIBEX_R_LIST_NAME_INFO.Name instead of the item's
                                        ' ToString.
                                        Cmb_Select.DisplayMember = "Name"
                                        If CYRIBEXInfoFile.ReadInfoFile(StdCls_RLIST_INFO.StrCls_NAME_File, Ext_PG_Name_Info, GetType(NSDPGName.CYRIBEX_PG_Name_Info), Nothing) Then
                                            With Ext_PG_INFO
                                                ' Non-numeric text leaves the matching Int32 member
                                                ' at whatever a new CYRIBEX_PG_INFO holds.
                                                If IsNumeric(Ext_PG_Name_Info.Str_UsedLicenseNo) Then
                                                    .Int32_UsedLicenseNo = CType(Ext_PG_Name_Info.Str_UsedLicenseNo, Integer)
                                                End If
                                                ' Appending four dots guarantees at least five
                                                ' parts, so indexes 0 to 3 always exist. "1.2"
                                                ' becomes "1.2....", which splits into "1", "2" and
                                                ' empty strings; the empty parts fail IsNumeric and
                                                ' stay unset. A Nothing priority gives "...." and
                                                ' sets no priorities.
                                                Dim StrWork() As String = (Ext_PG_Name_Info.Str_Priority & "....").Split(".")
                                                If IsNumeric(StrWork(0)) Then
                                                    .Int32_Priority01 = CType(StrWork(0), Integer)
                                                End If
                                                If IsNumeric(StrWork(1)) Then
                                                    .Int32_Priority02 = CType(StrWork(1), Integer)
                                                End If
                                                If IsNumeric(StrWork(2)) Then
                                                    .Int32_Priority03 = CType(StrWork(2), Integer)
                                                End If
                                                If IsNumeric(StrWork(3)) Then
                                                    .Int32_Priority04 = CType(StrWork(3), Integer)
                                                End If
                                                .Str_PgName = Ext_PG_Name_Info.Str_PGName
                                                .Str_CustomizeName = Ext_PG_Name_Info.Str_CustomizeName
                                            End With
                                            ' The customize name is preferred as display text;
                                            ' when it is empty the program name is used instead.
                                            Dim Str_Value As String = CloneStringValue(Ext_PG_INFO.Str_CustomizeName)
                                            If String.IsNullOrEmpty(Str_Value) Then
                                                Str_Value = Ext_PG_INFO.Str_PgName
                                            End If
                                            Dim StdCls_RLIST_NAME_INFO As New CYRIBEX_R_LIST_NAME_INFO(Str_Value, Ext_PG_INFO)
                                            Me.Cmb_Select.Items.Add(StdCls_RLIST_NAME_INFO)
                                            BlnCls_AnyLicense = True
                                        End If
                                    End Using
                                End If
                            Next
                        End Using
                        ' The frame height is fixed here because the form size below is derived
                        ' from it.
                        Me.Frm0.Height = 200
                        ' Selecting the first item keeps SelectedItem non-null for
                        ' SetCancel_License whenever BlnCls_AnyLicense is True.
                        If Me.Cmb_Select.Items.Count >= 1 Then
                            Me.Cmb_Select.SelectedIndex = 0
                        End If
                    Else
                        Me.Lbl_SampleCancel.Visible = False
                        Me.Lbl_Select.Visible = False
                        Me.Cmb_Select.Visible = False
                    End If
                    ' Same sizing rule as the upgrade branch; the license file controls are then
                    ' hidden and disabled because only upgrade mode uses them.
                    Me.Width = (Frm0.Width + Frm0.Left * 2 + 6) * Me.AutoScaleFactor.Width + 10
                    Me.Height = (Frm0.Height + Frm0.Top * 2 + 30) * Me.AutoScaleFactor.Height + 15
                    With Me.Chk_LicenseFile
                        .Visible = False
                        .Enabled = False
                    End With
                    With Me.Txt_LicenseFile
                        .Visible = False
                        .Enabled = False
                    End With
                    With Me.Btn_File
                        .Visible = False
                        .Enabled = False
                    End With
            End Select

            ' AutoSize is switched on after the explicit sizing, and then the form is centred.
            ' With an original top of 100, an original height of 300 and a new height of 260, the
            ' top becomes 100 + (300 - 260) / 2 = 120.
            Me.AutoSize = True
            Me.Top = Sng_StdTop + (Sng_Std_Height - Me.Height) / 2
            Me.Left = Sng_Std_Left + (Sng_Std_Width - Me.Width) / 2
            ' The centred bounds become the reference for the resize that happens when the form
            ' moves to the second stage.
            Sng_StdTop = Me.Top
            Sng_Std_Left = Me.Left
            Sng_Std_Width = Me.Width
            Sng_Std_Height = Me.Height
        Catch ex As Exception
            Dim Err As Exception = ex
        Finally
            Me.ResumeLayout()
        End Try
    End Sub
    ''' <summary>
    ''' Rejects customer names that are one repeated character, a run of consecutive character
    ''' codes, or shorter than three characters. "aaaa", "abcd" and "ab" fail while "abce" passes.
    ''' An empty name leaves StrWork4 empty and fails, and an exception leaves the result False.
    ''' </summary>
    Private Function Fnc_IsNameOk() As Boolean
        Dim BoRtn As Boolean = False
        Dim StrWork1 As String
        Dim StrWork2 As String
        Dim IntRegstryLen As Integer
        Dim IntCnt As Integer
        Dim StrWork3 As String
        Dim StrWork4 As String

        Try
            BlnMdl_Flase = False

            StrWork1 = Trim(Txt2.Text)
            IntRegstryLen = Len(StrWork1)
            StrWork3 = Mid(StrWork1, 1, 1)
            ' Removing every copy of the first character leaves nothing when the whole name is
            ' that one character.
            StrWork4 = Replace(StrWork1, StrWork3, "")

            If StrWork4 <> "" Then
                StrWork2 = ""
                ' Builds the ascending run that starts at the first character and has the same
                ' length; for example "d" with length 3 gives "def".
                For IntCnt = 0 To IntRegstryLen - 1
                    StrWork2 = StrWork2 & Chr(Asc(StrWork3) + IntCnt)
                Next
                If StrWork1 <> StrWork2 Then
                    If 3 <= IntRegstryLen Then
                        BoRtn = True
                    End If
                End If
            End If

        Catch ex As Exception
            BlnMdl_Flase = False
        End Try

        Fnc_IsNameOk = BoRtn
    End Function
    Private Sub Lbl_Link1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Lbl_Link1.LinkClicked
        Try
            ' The link text itself is opened through the shell, so whatever the label shows is
            ' what gets launched.
            With New System.Diagnostics.Process
                .StartInfo.FileName = CType(sender, LinkLabel).Text
                .StartInfo.UseShellExecute = True
                .Start()
            End With
        Catch ex As Exception
            Dim Ex1 As Exception = ex
        End Try
    End Sub
    ''' <summary>
    ''' First-stage OK handler. In upgrade mode it may first extract a license file, then it checks
    ''' the first key. On success it switches to the second stage; on failure it counts a retry and
    ''' closes the form once the limit is reached.
    ''' </summary>
    Private Sub _Command1_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Command1_0.Click
        Dim DatePub_RegKeyData As DateTime
        Dim StrPub_KyeCustomerName As String = ""
        Dim StrPub_KeyHash As String = ""
        Dim StrKeyFile As String = Nothing
        Dim StrNameFile As String = Nothing
        Dim LIC_Text1 As String = Nothing
        Dim LIC_File1 As String = Nothing

        Try
            LIC_Text1 = Me.Text1.Text

            '改行の削除
            LIC_Text1 = Replace(LIC_Text1, vbCr, "")
            LIC_Text1 = Replace(LIC_Text1, vbLf, "")

            ' Line breaks are stripped before this check, so a key made only of line breaks counts
            ' as empty and no retry is counted.
            If String.IsNullOrEmpty(LIC_Text1) Then
                CYRIBEXMsgBox("レジストリキーを入力してください。" & vbCrLf & "試用状態で使用する場合は＜キャンセル＞を選択します。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
            Else
                ' The same timestamp is passed into Fnc_InputRegKeyCheck and compared with its
                ' return value; an equal value means the key was accepted.
                DatePub_RegKeyData = Now()
                If BlnCls_AddLicense Then
                    LIC_File1 = Txt_LicenseFile.Text
                    If Not (String.IsNullOrEmpty(LIC_File1)) Then
                        ' The license file is used only when a path is entered and the checkbox is
                        ' ticked; otherwise Cls_R_FileList goes to the check unchanged.
                        If Chk_LicenseFile.Checked Then
                            Using ObjFile As New CYRIBEXFile
                                If Not (ObjFile.IsFile(LIC_File1)) Then
                                    CYRIBEXMsgBox("ライセンスファイルが見つかりません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                                    ' A missing file skips extraction, but the key check still
                                    ' runs with the existing list.
                                    GoTo NoData
                                End If
                                ' On success the list is replaced by the single DAT/NAME pair just
                                ' written, so the key is checked against that license only. If
                                ' extraction fails, a message is shown and the check still runs
                                ' with the previous list.
                                If CreateLicenseFile(LIC_File1, StrKeyFile, StrNameFile) Then
                                    If Cls_R_FileList Is Nothing Then
                                        Cls_R_FileList = New ArrayList
                                    Else
                                        Cls_R_FileList.Clear()
                                    End If
                                    Dim StdCls_RLIST_INFO As New Mdl_ProgramRegKeyCheck.CYRIBEX_R_LIST_INFO
                                    StdCls_RLIST_INFO.StrCls_DAT_File = StrKeyFile
                                    StdCls_RLIST_INFO.StrCls_NAME_File = StrNameFile
                                    Cls_R_FileList.Add(StdCls_RLIST_INFO)
                                Else
                                    CYRIBEXMsgBox("ライセンスファイルを指定してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.None, MessageBoxDefaultButton.Button1, Nothing)
                                End If
                            End Using
                        End If
                    End If
                End If
NoData:
                If DatePub_RegKeyData = Fnc_InputRegKeyCheck(Mdl_Pg_Init.IntPub_ProgramSerialNo, LIC_Text1, StrPub_KyeCustomerName, StrPub_KeyHash, DatePub_RegKeyData, False, Cls_R_FileList) Then
                    Init(Me.Pic1)
                    Fnc_SetRegNo2(Me.Pic1)
                    ' After a correct first key the retry count restarts, and a new limit is drawn
                    ' for the second stage.
                    Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryCount = 0
                    ' Int(Rnd() * 6) yields 0 to 5, and 0, 1 and 2 are raised to 3, so the limit
                    ' ends as 3, 4 or 5.
                    Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount = CType(Int(Rnd() * 6), Integer)

                    Select Case Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount
                        Case 3, 4, 5
                        Case 0, 1, 2
                            Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount = 3
                        Case Else
                            Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount = 4
                    End Select

                    'レジストリキー２の入力へ
                    Me.Frm0.Visible = False
                    ' Disabling Frm0 as well as hiding it keeps its OK button from acting while
                    ' the second stage is shown.
                    Me.Frm0.Enabled = False
                    Me.Frm1.Visible = True

                    ' The second stage is sized from Frm1 with Frm0's margins, without the extra
                    ' 10 and 15 pixels that Load adds.
                    Me.Width = (Me.Frm1.Width + Me.Frm0.Left * 2 + 6) * Me.AutoScaleFactor.Width
                    Me.Height = (Me.Frm1.Height + Me.Frm0.Top * 2 + 30) * Me.AutoScaleFactor.Height

                    ' The form is centred on the first stage's bounds, which are then replaced by
                    ' the second stage's bounds.
                    Me.Top = (Me.Sng_StdTop + (Me.Sng_Std_Height - Me.Height) / 2)
                    Me.Left = (Me.Sng_Std_Left + (Me.Sng_Std_Width - Me.Width) / 2)
                    Me.Sng_StdTop = Me.Top
                    Me.Sng_Std_Left = Me.Left
                    Me.Sng_Std_Width = Me.Width
                    Me.Sng_Std_Height = Me.Height
                    If BlnCls_AddLicense Then
                        Dim StrAppData As String = Nothing
                        Dim StrGroupName As String = Nothing
                        Dim StrAppName As String = Nothing
                        Dim StrMyProfileName As String = Nothing
                        Dim StrFolder As String = Nothing
                        Dim StrMyIniFileName As String = Nothing

                        ' The customer name is prefilled from the program's INI file. The file
                        ' sits under the common application data folder, or else the user's
                        ' application data folder, or else the program's own folder, followed by
                        ' the group and application names.
                        Fnc_GetAppAndProgramFloderName(StrGroupName, StrAppName, StrMyProfileName)

                        StrAppData = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                        Using ObjFile As New CYRIBEXFile
                            If String.IsNullOrEmpty(StrAppData) Then
                                StrAppData = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                                If String.IsNullOrEmpty(StrAppData) Then
                                    StrFolder = ObjFile.GetMyPath() & System.IO.Path.DirectorySeparatorChar & StrGroupName & System.IO.Path.DirectorySeparatorChar & StrAppName
                                Else
                                    StrFolder = StrAppData.Trim & System.IO.Path.DirectorySeparatorChar & StrGroupName & System.IO.Path.DirectorySeparatorChar & StrAppName
                                End If
                            Else
                                StrFolder = StrAppData.Trim & System.IO.Path.DirectorySeparatorChar & StrGroupName & System.IO.Path.DirectorySeparatorChar & StrAppName
                            End If
                            StrMyIniFileName = StrFolder & System.IO.Path.DirectorySeparatorChar & StrMyProfileName & ".INI"

                            Dim Str_Section As String = "USER"
                            Dim Str_Key As String = "Name"
                            Dim Str_DefaultVal As String = Nothing

                            ' Txt2 receives whatever the call leaves in Str_DefaultVal, the USER
                            ' section's Name entry.
                            ObjFile.GetProfileStr(StrMyIniFileName, Str_Section, Str_Key, Str_DefaultVal)
                            Txt2.Text = Str_DefaultVal

                        End Using
                    End If
                Else
                    ' In upgrade mode the extracted DAT and NAME files are removed again when the
                    ' key is rejected.
                    If BlnCls_AddLicense Then
                        Using ObjFile As New CYRIBEXFile
                            If ObjFile.IsFile(StrKeyFile) Then
                                ObjFile.DeleteFile(StrKeyFile)
                            End If
                            If ObjFile.IsFile(StrNameFile) Then
                                ObjFile.DeleteFile(StrNameFile)
                            End If
                        End Using
                    End If
                    ' The count is raised before the comparison, so with a limit of 3 the third
                    ' wrong key closes the form.
                    Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryCount = Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryCount + 1

                    If Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount <= Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryCount Then
                        CYRIBEXMsgBox("複数回、正しくないレジストリキーが入力されましたので、レジストリキー登録を中止します。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                        Me.Close()

                    Else
                        If Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount >= 6 Then
                            CYRIBEXMsgBox("レジストリキーが違います。" & vbCrLf & "レジストリキーを確認して下さい。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                            Me.Close()

                        Else
                            CYRIBEXMsgBox("レジストリキーが違います。" & vbCrLf & "レジストリキーを確認して下さい。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Dim Err As Exception = ex
        End Try
    End Sub
    ''' <summary>
    ''' Reads a license file whose header holds, in order: a 4-byte big-endian version number, 17
    ''' ASCII bytes of version text, 4-byte big-endian sizes of the data and name blocks, a 32-byte
    ''' ASCII marker, and a 256-byte UTF-16 base name, 317 bytes in all. The two blocks that follow
    ''' are decoded, decrypted and written to the program folder, and their paths return through the
    ''' ByRef arguments.
    ''' </summary>
    Private Function CreateLicenseFile(ByVal StrVal_FileName As String, ByRef StrRef_DataFile As String, ByRef StrRef_NameFile As String) As Boolean
        Dim BlnRtn As Boolean = False
        Dim ClsInfoFile As CYRIBEXInfoFile = Nothing
        Dim ClsHeaderMake As CYRIBEXInfoFile.CDataHeaderMake = Nothing
        Dim ClsCodeTable As CYRIBEXInfoFile.CYRIBEX_ChangeCodeTable = Nothing
        Dim ObjFile As CYRIBEXFile = Nothing

        Try
            ClsInfoFile = New CYRIBEXInfoFile
            ClsHeaderMake = New CYRIBEXInfoFile.CDataHeaderMake
            ObjFile = New CYRIBEXFile
            Dim BtBuff() As Byte = Nothing
            ' Read/write access is requested, so a file that cannot be opened for writing makes
            ' the constructor throw and the method return False.
            Using FsLicense As New FileStream(StrVal_FileName, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite)
                With FsLicense
                    Try
                        .Seek(0, SeekOrigin.Begin)
                        Dim UInt_VersionNo As UInteger = 0
                        ' VB array bounds are upper indexes, so New Byte(3) is four bytes and New
                        ' Byte(16) below is 17.
                        BtBuff = New Byte(3) {}
                        .Read(BtBuff, 0, BtBuff.Length)
                        ClsHeaderMake.SetBigEndianByteToUInt32DataBuff(BtBuff, UInt_VersionNo, 0)
                        BtBuff = New Byte(16) {}
                        .Read(BtBuff, 0, BtBuff.Length)
                        Dim Str_VersionInfo As String = Encoding.ASCII.GetString(BtBuff)
                        Dim UInt_DataSize As UInteger = 0
                        BtBuff = New Byte(3) {}
                        .Read(BtBuff, 0, BtBuff.Length)
                        ClsHeaderMake.SetBigEndianByteToUInt32DataBuff(BtBuff, UInt_DataSize, 0)
                        Dim UInt_NameSize As UInteger = 0
                        BtBuff = New Byte(3) {}
                        .Read(BtBuff, 0, BtBuff.Length)
                        ClsHeaderMake.SetBigEndianByteToUInt32DataBuff(BtBuff, UInt_NameSize, 0)
                        BtBuff = New Byte(31) {}
                        .Read(BtBuff, 0, BtBuff.Length)
                        Dim Str_Reserve As String = Encoding.ASCII.GetString(BtBuff)
                        ' After NUL padding and spaces are trimmed, the marker must match exactly;
                        ' any other file is rejected before anything is written.
                        If Str_Reserve Is Nothing Then
                            Return BlnRtn
                        End If
                        Str_Reserve = Str_Reserve.Trim(Chr(0))
                        Str_Reserve = Str_Reserve.Trim()
                        If Str_Reserve <> "CYRIBEX License File." Then
                            Return BlnRtn
                        End If

                        BtBuff = New Byte(255) {}
                        .Read(BtBuff, 0, BtBuff.Length)
                        ' 256 bytes of UTF-16 give at most 128 characters; trailing NULs and
                        ' spaces are trimmed, and an empty name rejects the file.
                        Dim Str_BaseName As String = Encoding.Unicode.GetString(BtBuff)
                        If Str_BaseName IsNot Nothing Then
                            Str_BaseName = Str_BaseName.Trim(Chr(0))
                            Str_BaseName = Str_BaseName.Trim()
                        Else
                            Return BlnRtn
                        End If
                        If String.IsNullOrEmpty(Str_BaseName) Then
                            Return BlnRtn
                        End If

                        If ClsCodeTable Is Nothing Then
                            ClsCodeTable = New CYRIBEXInfoFile.CYRIBEX_ChangeCodeTable
                        End If
                        ' The table chosen by the version number maps each original byte to an
                        ' encoded byte. The loop inverts it so that BtDecode(encoded) gives the
                        ' original; if two entries share a value, the later index wins.
                        Dim BtCode() As Byte = ClsCodeTable.GetCode(UInt_VersionNo)
                        Dim BtDecode(256) As Byte
                        Dim Str_Key As String
                        Dim Str_IV As String
                        Dim BtKey() As Byte
                        Dim BtIV() As Byte
                        Dim Str_Folder As String

                        For IntCnt As Integer = 0 To 255
                            BtDecode(BtCode(IntCnt)) = CByte(IntCnt)
                        Next
                        ' The key is the first 16 characters of the version text and the IV its
                        ' first 8, taken as ASCII bytes. 16 bytes select two-key Triple DES, and 8
                        ' bytes match its block size.
                        Str_Key = Str_VersionInfo.Substring(0, 16)
                        Str_IV = Str_VersionInfo.Substring(0, 8)
                        BtKey = Encoding.ASCII.GetBytes(Str_Key)
                        BtIV = Encoding.ASCII.GetBytes(Str_IV)
                        ' The program folder gets a trailing separator, so output names are formed
                        ' by plain concatenation.
                        Str_Folder = ObjFile.AddLastDirectorySeparatorChar(ObjFile.GetMyPath())
                        Dim Str_FullFolder As String = Path.GetFullPath(Str_Folder)
                        For Each Str_Ext As String In New String() {".DAT", ".NAME"}
                            ' Both output paths are resolved and must stay inside the program
                            ' folder. A base name such as "..\x" resolves outside it, and the file
                            ' is rejected before anything is written.
                            If Not Path.GetFullPath(Str_Folder & Str_BaseName & Str_Ext).StartsWith(Str_FullFolder, StringComparison.OrdinalIgnoreCase) Then
                                Return BlnRtn
                            End If
                        Next

                        ' The data block comes first and the name block second, matching the file
                        ' order; each block is read at the length given in the header.
                        For IntIdx As Integer = 0 To 1
                            Dim UIntSize As UInteger = 0
                            Select Case IntIdx
                                Case 0
                                    UIntSize = UInt_DataSize
                                Case 1
                                    UIntSize = UInt_NameSize
                            End Select
                            BtBuff = New Byte(CInt(UIntSize - 1)) {}
                            .Read(BtBuff, 0, BtBuff.Length)
                            Dim StrOutFile As String
                            For IntPos As Integer = 0 To BtBuff.Length - 1
                                ' The byte substitution is undone before decryption.
                                BtBuff(IntPos) = BtDecode(BtBuff(IntPos))
                            Next
                            Using TDes As New System.Security.Cryptography.TripleDESCryptoServiceProvider
                                TDes.Key = BtKey
                                TDes.IV = BtIV
                                Using Ms As New MemoryStream
                                    Try
                                        ' Decrypted bytes are written into the memory stream.
                                        ' Closing the CryptoStream flushes the final block and
                                        ' strips padding, so Ms.ToArray is read only after Close.
                                        Using Cs As New System.Security.Cryptography.CryptoStream(Ms, TDes.CreateDecryptor(BtKey, BtIV), System.Security.Cryptography.CryptoStreamMode.Write)
                                            Try
                                                Cs.Write(BtBuff, 0, BtBuff.Length)
                                            Catch ex As Exception
                                                Dim Ex1 As Exception = ex
                                            Finally
                                                Cs.Close()
                                            End Try
                                            BtBuff = Ms.ToArray()
                                        End Using
                                    Catch ex As Exception
                                        Dim Ex1 As Exception = ex
                                    Finally
                                        Ms.Close()
                                    End Try
                                End Using
                            End Using
                            StrOutFile = Nothing
                            Select Case IntIdx
                                Case 0
                                    ' FileMode.Create overwrites any existing file with the same
                                    ' name.
                                    StrOutFile = Str_Folder & Str_BaseName & ".DAT"
                                    Using FsOut As New FileStream(StrOutFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                                        FsOut.Write(BtBuff, 0, BtBuff.Length)
                                        FsOut.Close()
                                    End Using
                                    StrRef_DataFile = StrOutFile
                                Case 1
                                    StrOutFile = Str_Folder & Str_BaseName & ".NAME"
                                    Using FsOut As New FileStream(StrOutFile, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
                                        FsOut.Write(BtBuff, 0, BtBuff.Length)
                                        FsOut.Close()
                                    End Using
                                    StrRef_NameFile = StrOutFile
                            End Select
                        Next
                    Catch ex As Exception
                        Dim Ex1 As Exception = ex
                    Finally
                        .Close()
                    End Try
                End With
            End Using
            ' Reached after normal completion and also after an exception caught in the inner
            ' block. Only the early Returns and failures outside that block leave the result
            ' False.
            BlnRtn = True
        Catch ex As Exception
            Dim Ex1 As Exception = ex
        Finally
            ClsCodeTable = Nothing
            ClsHeaderMake = Nothing
            If ClsInfoFile IsNot Nothing Then
                ClsInfoFile.Dispose()
                ClsInfoFile = Nothing
            End If
            If ObjFile IsNot Nothing Then
                ObjFile.Dispose()
                ObjFile = Nothing
            End If
        End Try
        Return BlnRtn
    End Function
    ''' <summary>
    ''' Cancel, or the trial button when several licenses are listed: records the selected product
    ''' as run info, then closes the form.
    ''' </summary>
    Private Sub _Command1_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Command1_1.Click
        Try

            SetCancel_License()
            Me.Close()

        Catch ex As Exception
            Dim Ex1 As Exception = ex
        End Try
    End Sub
    ''' <summary>
    ''' Second-stage OK handler. It validates and confirms the customer name, compares the second
    ''' key with IntPub_RegKey, and then re-checks the first and second keys together through
    ''' Fnc_InputRegKeyCheck. Success marks the program as registered and closes the form; failure
    ''' counts a retry.
    ''' </summary>
    Private Sub _Command3_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Command3_0.Click
        Try

            If "" = Trim(Txt2.Text) Then
                CYRIBEXMsgBox("お客様の氏名もしくは会社名を入力してください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                Txt2.Focus()

            Else
                ' The default button is No, so pressing Enter on the confirmation returns the user
                ' to editing the name.
                If DialogResult.No = CYRIBEXMsgBox("お客様の氏名もしくは会社名は、「" & Txt2.Text & "」でよろしいですか。", MessageBoxButtons.YesNo, Nothing, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2, Nothing) Then
                    Txt2.Focus()

                Else
                    If Fnc_IsNameOk() = False Then
                        CYRIBEXMsgBox("入力しているお客様の氏名もしくは会社名は使用できません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                        Txt2.Focus()
                    Else
                        If BlnMdl_Flase Then
                            CYRIBEXMsgBox("入力しているお客様の氏名もしくは会社名は使用できません。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, Nothing)
                            Txt2.Focus()
                        Else

                            Dim StrInput2 As String
                            Dim IntRegstryLen2 As Integer
                            Dim BolFlg As Boolean
                            Dim IntCnt As Integer
                            Dim StrPub_KyeCustomerName As String = ""
                            Dim LIC_Text1 As String = ""

                            StrPub_KyeCustomerName = Trim(Txt2.Text)
                            StrInput2 = Trim(Text2.Text)
                            IntRegstryLen2 = Len(StrInput2)
                            BolFlg = True

                            ' The second key must have exactly IntPub_RegKey2Len characters, and
                            ' each character's code must equal the matching element of
                            ' IntPub_RegKey, starting from the first character.
                            If IntRegstryLen2 <> IntPub_RegKey2Len Then
                                BolFlg = False
                            Else
                                For IntCnt = 0 To IntPub_RegKey2Len - 1
                                    If AscW(Mid(StrInput2, IntCnt + 1, 1)) <> IntPub_RegKey(IntCnt) Then
                                        BolFlg = False
                                        Exit For
                                    End If
                                Next
                            End If

                            If BolFlg = True Then
                                Dim StriPub_RegKey2 As String = StrInput2
                                Dim DatePub_RegKey2Data As DateTime = Now()
                                ' The first key is re-read and sent with the second, so the final
                                ' check covers both.
                                LIC_Text1 = Trim(Me.Text1.Text)

                                '改行の削除
                                LIC_Text1 = Replace(LIC_Text1, vbCr, "")
                                LIC_Text1 = Replace(LIC_Text1, vbLf, "")

                                ' The flag True selects the second-stage check; a returned value
                                ' other than the passed timestamp means rejection.
                                If DatePub_RegKey2Data <> Fnc_InputRegKeyCheck(Mdl_Pg_Init.IntPub_ProgramSerialNo, LIC_Text1, StriPub_RegKey2, StrPub_KyeCustomerName, DatePub_RegKey2Data, True, Cls_R_FileList) Then
                                    BolFlg = False
                                End If

                            End If


                            If BolFlg = True Then
                                'レジストリキー２だけではなくて、最初に登録したレジストリキーの情報も必ず渡してください。

                                CYRIBEXMsgBox("ご利用ありがとうございます。" & vbCrLf & "ご不明な点、ご要望がございましたら" & vbCrLf & "メールで support@vendor.example までご連絡ください。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                                ' The registered date and BlnPub_SampleProgram are set in the
                                ' shared module for the rest of the program to read after the form
                                ' closes.
                                DatePub_OkProgramDate = DatePub_RegkeyDate
                                BlnPub_SampleProgram = True
                                Me.Close()

                            Else
                                ' Here the count is compared before it is raised. With a limit of
                                ' 3, three wrong entries each show a message and the fourth closes
                                ' the form.
                                If Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryMaxCount <= Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryCount Then
                                    CYRIBEXMsgBox("複数回、正しくない登録キーが入力されましたので、登録を中止します", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, Nothing)
                                    Me.Close()
                                Else
                                    If BolFlg = False Then
                                        Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryCount = Mdl_ProgramRegKeyCheck.IntPub_RegKeyRetryCount + 1
                                        CYRIBEXMsgBox("登録コードが違います。", MessageBoxButtons.OK, Nothing, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, Nothing)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Dim Ex1 As Exception = ex
        End Try

    End Sub
    ''' <summary>
    ''' Cancelling the second stage behaves like the first-stage Cancel: the selected product, if
    ''' any, is recorded and the form closes.
    ''' </summary>
    Private Sub _Command3_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Command3_1.Click
        Try
            SetCancel_License()
            Me.Close()

        Catch ex As Exception
            Dim Ex1 As Exception = ex
        End Try

    End Sub

    ''' <summary>
    ''' The filter and title use NSDPGName.CstStr_LicenseExName as the extension. The current text
    ''' is the initial file name, and the box changes only when the dialog returns OK.
    ''' </summary>
    Private Sub Btn_File_Click(sender As Object, e As EventArgs) Handles Btn_File.Click
        Dim NSDPGName As NSDPGName = Nothing
        Try
            NSDPGName = New NSDPGName
            Using FileDialog As New OpenFileDialog
                With FileDialog
                    .Filter = "ライセンスファイル (*." & NSDPGName.CstStr_LicenseExName & ")|*." & NSDPGName.CstStr_LicenseExName & "|すべてのファイル (*.*)|*.*"
                    .Multiselect = False
                    .ReadOnlyChecked = True
                    .Title = NSDPGName.CstStr_LicenseExName & "ファイルを選択してください。"
                    .FileName = Me.Txt_LicenseFile.Text
                    If .ShowDialog(Me) = DialogResult.OK Then
                        Me.Txt_LicenseFile.Text = .FileName
                    End If
                End With
            End Using

        Catch ex As Exception
            Dim Ex1 As Exception = ex
        Finally
            NSDPGName = Nothing
        End Try

    End Sub

    Private Sub Chk_LicenseFile_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LicenseFile.CheckedChanged
        Try
            Chk_LicenseFile_CheckedChanged_Sub()

        Catch ex As Exception
            Dim Ex1 As Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' Txt_LicenseFile and Btn_File are enabled exactly when the checkbox is ticked; both Load and
    ''' the CheckedChanged handler use this.
    ''' </summary>
    Private Sub Chk_LicenseFile_CheckedChanged_Sub()
        Try
            Me.Txt_LicenseFile.Enabled = Me.Chk_LicenseFile.Checked
            Me.Btn_File.Enabled = Me.Chk_LicenseFile.Checked
        Catch ex As Exception
            Dim Ex1 As Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' Copies the chosen product's license number, four priorities and names into
    ''' ClsPub_PG_RUN_INFO. Without loaded licenses it leaves that object untouched; an empty
    ''' selection makes the cast chain throw, and the exception is swallowed.
    ''' </summary>
    Private Sub SetCancel_License()
        Try
            If BlnCls_AnyLicense Then
                Dim SelPGInfo As NSDPGName.CYRIBEX_PG_INFO = CType(Me.Cmb_Select.SelectedItem, CYRIBEX_R_LIST_NAME_INFO).PGInfo
                With ClsPub_PG_RUN_INFO
                    .Int32_UsedLicenseNo = SelPGInfo.Int32_UsedLicenseNo
                    .Int32_Priority01 = SelPGInfo.Int32_Priority01
                    .Int32_Priority02 = SelPGInfo.Int32_Priority02
                    .Int32_Priority03 = SelPGInfo.Int32_Priority03
                    .Int32_Priority04 = SelPGInfo.Int32_Priority04
                    .Str_PgName = SelPGInfo.Str_PgName
                    .Str_CustomizeName = SelPGInfo.Str_CustomizeName
                End With
            End If
        Catch ex As Exception
            Dim Ex1 As Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' Combo item that pairs the display name with the program info it was built from;
    ''' SetCancel_License reads PGInfo back from the selected item.
    ''' </summary>
    Public Class CYRIBEX_R_LIST_NAME_INFO
        Private Str_Name As String
        Private Cls_PG_INFO As NSDPGName.CYRIBEX_PG_INFO
        Public Sub New(ByVal StrVal_Name As String, ByVal ClsVal_PGInfo As NSDPGName.CYRIBEX_PG_INFO)
            Try
                Str_Name = StrVal_Name
                Cls_PG_INFO = ClsVal_PGInfo
            Catch ex As Exception
                Dim EX1 As Exception = ex
            End Try
        End Sub
        Public Property PGInfo As NSDPGName.CYRIBEX_PG_INFO
            Get
                Return Cls_PG_INFO
            End Get
            Set(value As NSDPGName.CYRIBEX_PG_INFO)
                Cls_PG_INFO = value
            End Set
        End Property
        Public Property Name As String
            Get
                Return Str_Name
            End Get
            Set(value As String)
                Str_Name = value
            End Set
        End Property
        ''' <summary>
        ''' Shadows rather than Overrides, so code holding the item as Object still gets
        ''' Object.ToString; the combo shows Name through DisplayMember instead.
        ''' </summary>
        Public Shadows Function ToString() As String
            Return Str_Name
        End Function
    End Class
End Class
#End Region
