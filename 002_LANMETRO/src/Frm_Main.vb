' Declares the designer half of the main form: WithEvents fields for its controls and menu items,
' caption and title constants, form-level state fields, a constructor that builds the controls,
' and Dispose. The control fields stay Nothing until InitializeComponent runs inside New, so
' nothing may touch them before that call returns. The inputs are laid out as a file pair on one
' tab page and a folder pair on another, plus a result folder, with many buttons and check boxes
' matched by menu items of similar names. Teardown goes through Dispose, which releases the
' designer component container before the base form.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.XPath


Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Logging
Imports System.ComponentModel
Imports System.Security.Permissions
Imports LANMETRO.My.Resources

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Main
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control is declared WithEvents, so a Handles clause in the other partial file can bind
    ''' to it; assigning a new object to one of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents Btn_File1 As System.Windows.Forms.Button
    Friend WithEvents Btn_File2 As System.Windows.Forms.Button
    Friend WithEvents Txt_File1 As System.Windows.Forms.TextBox
    Friend WithEvents Txt_File2 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Reference1 As System.Windows.Forms.Button
    Friend WithEvents Btn_Reference2 As System.Windows.Forms.Button
    Friend WithEvents Btn_Run As System.Windows.Forms.Button
    ''' <summary>
    ''' Tab_Main holds TabPage_File for the two file path boxes and TabPage_Folder2 for the two
    ''' folder path boxes and the Chk_SubFolder2 flag.
    ''' </summary>
    Friend WithEvents Tab_Main As System.Windows.Forms.TabControl
    Friend WithEvents TabPage_File As System.Windows.Forms.TabPage
    Friend WithEvents GB_Result As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_ReferenceResult As System.Windows.Forms.Button
    Friend WithEvents Txt_Result As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Result As System.Windows.Forms.Button
    Friend WithEvents Chk_Resutl_TimeFolder As System.Windows.Forms.CheckBox
    Friend WithEvents Panel_Run As System.Windows.Forms.Panel
    ''' <summary>
    ''' There are two determinate bars, each with its label (PBar1 with Lbl_Pbar1 and PBar2 with
    ''' Lbl_PBar2), plus a marquee bar further down. A ProgressBar throws if Value is set outside
    ''' Minimum to Maximum, so any code that feeds these bars must keep the value inside that range.
    ''' </summary>
    Friend WithEvents PBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PBar2 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' BackgroundWorker raises ProgressChanged and RunWorkerCompleted on the synchronization
    ''' context of the thread that called RunWorkerAsync. When the work is started from the UI
    ''' thread, those handlers can update the bars and labels directly without Invoke. The DoWork
    ''' handler itself runs on a pool thread and must not touch the controls.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents Lbl_PBar2 As System.Windows.Forms.Label
    Friend WithEvents Lbl_Pbar1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_PBar_Marquee As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CustomizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_Investigation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Investigation_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Investigation_TwoFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_TwoFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_TwoFolder_Folder1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_TwoFolder_Folder2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_File As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabPage_Folder2 As System.Windows.Forms.TabPage
    Friend WithEvents Btn_ReferenceFolder2_2 As System.Windows.Forms.Button
    Friend WithEvents Txt_Folder2_2 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Folder2_2 As System.Windows.Forms.Button
    Friend WithEvents Btn_ReferenceFolder2_1 As System.Windows.Forms.Button
    Friend WithEvents Txt_Folder2_1 As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Folder2_1 As System.Windows.Forms.Button
    Friend WithEvents Chk_SubFolder2 As System.Windows.Forms.CheckBox
    Friend WithEvents PBar_Marquee As Zenvavex_ProgressBarMarquee
    Friend WithEvents TSMI_Research_File_File1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_File_File2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_File_File1_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_File_File1_Reference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_File_File2_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_File_File2_Reference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_TwoFolder_SubFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_TwoFolder_Folder1_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_TwoFolder_Folder1_Reference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_TwoFolder_Folder2_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Research_TwoFolder_Folder2_Reference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Result As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Result_Folder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Result_Folder_Open As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Result_Folder_Reference As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Result_Folder_CreateYMD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_Run As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_Result_ShowForm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMI_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_ZenvaVex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSMI_Version As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Btn_RunOption As System.Windows.Forms.Button
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Chk_NotCheckExcelEqualFile As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This menu item sits beside Chk_NotCheckExcelEqualFile in the same way other menu items sit
    ''' beside buttons. Nothing in this file links the two, so any code that keeps them in step
    ''' lives in handlers elsewhere.
    ''' </summary>
    Friend WithEvents NotCheckExcelEqualFile_ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    '----------------------
    '**　シリアルNo 表示　**
    '----------------------
    Private Const CstPrv_WaitAnime_SerialNumber As String = "* Copyright (C) 2009-20xx Example Software Corp. All rights reserved. * XXXXX-XXXXX-XXXXX-XXXXX-XXXXX"

    '----------------------------------------
    '**　実行ボタン・中止ボタン　ボタン名　**
    '----------------------------------------
    Private Const CstPrv_RunButton_Run As String = "調査実行(R)"
    Private Const CstPrv_RunButton_Stop As String = "中止(R)"

    '---------------------------------
    '**  定数の定義（テキスト名）    **
    '---------------------------------
    Private Const CstPrv_MyPgTitle As String = "EXCELファイル同一画像調査ツール"

    '-------------------------------------------------------------------------------
    '   クラス内変数宣言
    '-------------------------------------------------------------------------------
    Private Cls_TextInfo() As CYRIBEXOneTextInfo = Nothing   '特定のテキストファイル書式の処理をまとめたクラス


    ''' <summary>
    ''' This object is created by a field initializer. Field initializers run before the constructor
    ''' body and so before InitializeComponent, which means it already exists while the control
    ''' fields are still Nothing.
    ''' </summary>
    Private Cs_osid_info As New CsOSIDLibrary.OSID_Info


    '--------------------------------------------------------------------
    '**  バックグラウンドワーカーにて使用 スレッド排他 同期用 **
    Private Cls_Progress As CYRIBEXClass.CYRIBEX_ProgressBar

    ''' <summary>
    ''' Calls InitializeComponent, which creates and lays out the controls and assigns them to the
    ''' WithEvents fields. Any setup that reads those fields or sets their properties must come
    ''' after this line.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form still releases its window handle and child controls
        ' even if disposing the component container throws.
        Try
            ' The component container is disposed only on an explicit Dispose call, where
            ' disposing is True, and not during finalization, when other managed objects may
            ' already have been collected. The null check covers a form with no components that
            ' need the container, in which case it is never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This line always runs and passes the same disposing flag up, so the base Form
            ' follows the matching cleanup path for its own handle and controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
