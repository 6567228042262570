Option Strict Off
Option Explicit On

''' <summary>
''' The globals that the main form, the screens and the report share.
''' </summary>
Public Module modGlobal

    ''' <summary>
    ''' Element type of gKYAKU_Item, counted by gKYAKU_Max; only the customer code is a Long, and
    ''' the other three fields are Integers.
    ''' </summary>
    Public Structure KYAKU_Item
        Dim lngKYAKU As Long
        Dim intSime_DateS As Integer
        Dim intSime_DateE As Integer
        Dim intDENP As Integer
    End Structure

    ''' <summary>
    ''' Element type of gTenpo_Item, counted by gTenpo_Max; it holds nothing but a store number.
    ''' </summary>
    Public Structure Tenpo_Item
        Dim intTenpo As Integer
    End Structure

    '----- 共通クラス・マスタ -----
    Public gobjCommDB As New clsCommDB
    ''' <summary>
    ''' Each master object is created once, when the module is first used, and lives for the whole
    ''' process, so every screen and the report read and change the same instance.
    ''' </summary>
    Public gobjTenpo As New clsTenpo
    Public gobjBumon As New clsBumon
    Public gobjKMF As New clsKMF
    Public gobjSyohn As New clsSyohn
    Public gobjSname As New clsSname
    Public gobjTaxMF As New clsTaxMF
    Public gobjURTZ As New clsURTZ
    Public gobjSystm As New clsSystm
    Public gobj日付管理 As New cls日付管理

    '----- 画面 -----
    Public gFrmMs_Get As New mFrmMs_Get
    ''' <summary>
    ''' The screens are also built once at module load, so code that reaches a screen through these
    ''' fields gets the same object each time unless the field is reassigned.
    ''' </summary>
    Public gFrm買掛売掛明細 As New Frm買掛売掛明細.mFrm買掛売掛明細
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gFrm売掛繰越 As New mFrm売掛繰越
    ''' <summary>The function panel of the preview window that the report reports its progress to.</summary>
    Public gcntFP As CntFP

    ''' <summary>
    ''' A single PostgreSQL connection for the whole program; because it is a module field, every
    ''' caller sees whether it is open or closed.
    ''' </summary>
    Public mcnnMate As New NpgsqlConnection
    Public mblnFrmChg_Cancel As Boolean

    '----- データテーブル -----
    Public dtbKYAKU As New DataTable
    ''' <summary>
    ''' After an F12 extraction, gdtbMain holds the statement lines (KYAKUCD, SDATE, DENP, KUBN,
    ''' LINE, URKEI, NYUKIN and more), and gdtbTotal holds one row per customer with ZENZAN, NYU,
    ''' KURI, URI and ZAN, keyed so that Rows.Find accepts a Long customer code.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbTotal As New DataTable
    Public gdtbTenpo As New DataTable

    Public gKYAKU_Item() As KYAKU_Item
    ''' <summary>
    ''' Starts at -1, so a loop from 0 To gKYAKU_Max runs zero times until entries are counted;
    ''' gTenpo_Max works the same way.
    ''' </summary>
    Public gKYAKU_Max As Integer = -1
    Public gTenpo_Item() As Tenpo_Item
    Public gTenpo_Max As Integer = -1

    '----- 画面定義 -----
    Public gudtCommandData(5) As Frmプリント範囲.udtCommandData
    ''' <summary>
    ''' The numbers in these declarations are upper bounds, so gudt項目Data(16) has 17 entries and
    ''' gudtCommandData(5) has 6.
    ''' </summary>
    Public gudt項目Data(16) As Frmプリント範囲.udt項目Data
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.udtボックス項目Data
    Public gudt帳票ヘッダー項目Data(4) As Frmプリント範囲.udt帳票ヘッダー項目Data

    '----- INI環境 -----
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIniTotalPage As Integer

    '----- プログラム -----
    Public gstrPGMID As String = "MT0910"
    Public gstrVER As String
    Public gstrName As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    Public gstrPrinterNm As String

    Public gintType As Integer
    Public gblnItem As Boolean
    Public gblnFree As Boolean
    Public gintTAXType As Integer
    Public gintURKIN_Disp As Integer
    Public gintFBANK_DispType As Integer
    Public gintSyohnTenpoLock As Integer
    Public gstrBank_name As String = ""
    Public gstrKOUZA As String = ""
    Public gstrKOUZA_NAME As String = ""
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintMyDENP As Integer
    Public gintMyGyo As Integer
    Public gintSEIKYU_DATE As Integer
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gdtmS_Date As Date
    Public gdtmE_Date As Date

    '----- ボタン色 -----
    Public gcolB表示 As Color = Color.LightSkyBlue
    ''' <summary>
    ''' Each output button kind has a B colour and an F colour; every F colour is black, so only the
    ''' B colours tell the kinds apart.
    ''' </summary>
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

End Module
