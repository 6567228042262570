' Runs an accounts-receivable billing and carry-over screen. Load reads settings, shares one
' database connection with the master objects and helper forms, and parses a comma-string screen
' layout from an XML file, writing a default file first when none exists. Shown copies that layout
' into the range form gFrmプリント範囲, wires its events to the handlers here, and blocks in its
' ShowDialog until that form closes. On F12 the code picks the customers whose closing day matches
' and runs several modal queries per customer through gFrm買掛売掛明細. It folds the rows those queries
' return into gdtbMain: one TYPE 0 row per customer holds the running totals, and TYPE 1 rows hold
' slips, tax lines and item lines. gdtbTotal, reduced from gdtbMain, is shown in gFrm売掛繰越, whose
' event writes carry-over records for every store in range inside one transaction.
Option Strict Off
Option Explicit On

Imports Frm買掛売掛明細
Imports Frmプリント範囲


Partial Public Class mFrmMT0910


    ''' <summary>
    ''' True only when Load opened the connection itself; FormClosed closes mcnnMate only in that
    ''' case, so a connection that was already open is left to whoever opened it.
    ''' </summary>
    Private mblnDBOpen As Boolean

    '----- Xmlファイル定義項目 -----
    Private mstr画面定義_File As String = "\INI\MT0910_売掛請求.xml"
    ''' <summary>
    ''' Full path of the layout file, built in subXml_画面定義_Read by appending mstr画面定義_File to the
    ''' startup path; subXML_NoFile also writes its defaults to this path.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' The layout file is read and written with this same encoding, so a file produced by
    ''' subXML_NoFile is read back unchanged on the next start.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS") ' VB2005 
    ''' <summary>
    ''' Deserialized layout. Each member holds one comma-separated definition row, which
    ''' subXml_to_項目Data splits and parses into the global item arrays.
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing
    ''' <summary>
    ''' Built once for XmlData and used both to read the layout file and to write the default one.
    ''' </summary>
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Each successful fetch sets this to 1, while subErr_Syori and a run flagged by mblnErr set it
    ''' to 0; gFrmプリント範囲_Out shows the carry-over grid only when it is above 0. sub対象得意先条件取得 seeds
    ''' it with gKYAKU_Max, so when no customer qualifies it stays at -1 and no grid opens.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = Nothing
    Private mdecRec_Cnt_M As Decimal = Nothing
    Private mdecRec_Cnt_T As Decimal = Nothing
    ''' <summary>Set by subErr_Syori, so that a later successful fetch does not count the run as found.</summary>
    Private mblnErr As Boolean
    Private mTxtBox As NnsTextBox.NnsTextBox

    Private mintTag As Integer
    ''' <summary>
    ''' Raw command line, captured in Load before the layout is parsed, because subXml_to_項目Data
    ''' splits it into gudtCommandData at its end.
    ''' </summary>
    Private mstrCommand As String

    Private mintStepCo As Integer

    Private mintZan_S As Integer
    Private mintKYAKU As Integer
    Private mintHenpin As Integer
    Private mintTax As Integer
    Private mintSonota As Integer
    Private mintHarai As Integer
    Private mintZan_E As Integer

    ''' <summary>
    ''' Function-key numbers. They index the CntFP display arrays and the Fkey array, and
    ''' gFrmプリント範囲_Out receives them as e to decide what a key press does.
    ''' </summary>
    Private Const C_F終了 As Integer = 1
    Private Const C_F中止 As Integer = 3
    Private Const C_F印刷 As Integer = 5
    Private Const C_F即印刷 As Integer = 6
    Private Const C_FＰＤＦ As Integer = 7
    Private Const C_FＣＳＶ As Integer = 8
    Private Const C_F実行 As Integer = 12
    Private Const C_F担当 As Integer = 13
    Private Const C_F設定 As Integer = 17

    Private Const C_RBN1_1 As Integer = 31
    Private Const C_RBN1_2 As Integer = 32
    Private Const C_RBN1_3 As Integer = 33
    Private Const C_RBN1_4 As Integer = 34
    Private Const C_RBN1_5 As Integer = 35
    Private Const C_RBN1_6 As Integer = 36

    Private Const C_RBN2_1 As Integer = 41
    Private Const C_RBN2_2 As Integer = 42
    Private Const C_RBN2_3 As Integer = 43
    Private Const C_RBN2_4 As Integer = 44
    Private Const C_RBN2_5 As Integer = 45
    Private Const C_RBN2_6 As Integer = 46

    Private Const C_RBN3_1 As Integer = 51
    Private Const C_RBN3_2 As Integer = 52
    Private Const C_RBN3_3 As Integer = 53
    Private Const C_RBN3_4 As Integer = 54
    Private Const C_RBN3_5 As Integer = 55
    Private Const C_RBN3_6 As Integer = 56

    '----- 日付管理 ----- SUB項目 -----
    Private Const C_店舗 As Integer = 1
    ''' <summary>
    ''' The constants from C_店舗 to C_締日 are indices into gudt項目Data. subXml_to_項目Data stores each
    ''' parsed definition row at its index, and index 0 holds the title row.
    ''' </summary>
    Private Const C_年月 As Integer = 2
    Private Const C_日付 As Integer = 3
    Private Const C_大分 As Integer = 4
    Private Const C_分類 As Integer = 5
    Private Const C_部門 As Integer = 6
    Private Const C_仕入先 As Integer = 7
    Private Const C_メーカー As Integer = 8
    Private Const C_商品 As Integer = 9
    Private Const C_得意先 As Integer = 10
    Private Const C_担当者 As Integer = 11
    Private Const C_担当者変更 As Integer = 91

    Private Const C_クラス As Integer = 12
    Private Const C_委託 As Integer = 13
    Private Const C_レポート As Integer = 14
    Private Const C_レジ As Integer = 15
    Private Const C_締日 As Integer = 16

    ''' <summary>
    ''' Field codes that the range form passes as e in its events, odd for a From box and even for a
    ''' To box. gFrmプリント範囲_Lost acts on C_年月F and C_レポートF only.
    ''' </summary>
    Private Const C_店舗F As Integer = 1
    Private Const C_年月F As Integer = 3
    Private Const C_日付F As Integer = 5
    Private Const C_大分F As Integer = 7
    Private Const C_分類F As Integer = 9
    Private Const C_部門F As Integer = 11
    Private Const C_仕入先F As Integer = 13
    Private Const C_メーカーF As Integer = 15
    Private Const C_商品F As Integer = 17
    Private Const C_得意先F As Integer = 19
    Private Const C_担当者F As Integer = 21
    Private Const C_クラスF As Integer = 23
    Private Const C_委託F As Integer = 25
    Private Const C_レポートF As Integer = 27
    Private Const C_レジF As Integer = 29

    Private Const C_店舗T As Integer = 2
    Private Const C_年月T As Integer = 4
    Private Const C_日付T As Integer = 6
    Private Const C_大分T As Integer = 8
    Private Const C_分類T As Integer = 10
    Private Const C_部門T As Integer = 12
    Private Const C_仕入先T As Integer = 14
    Private Const C_メーカーT As Integer = 16
    Private Const C_商品T As Integer = 18
    Private Const C_得意先T As Integer = 20
    Private Const C_担当者T As Integer = 22
    Private Const C_クラスT As Integer = 24
    Private Const C_委託T As Integer = 26
    Private Const C_レポートT As Integer = 28
    Private Const C_レジT As Integer = 30

    '----- チェックボックス定義 -----
    Private Const C_チェック1 As Integer = 1
    Private Const C_チェック2 As Integer = 2

    '----- ラジオボックス定義 -----
    Private Const C_ラジオ1 As Integer = 1
    ''' <summary>
    ''' Indices into gudtラジオボックス項目Data; subCommand_処理 reads the entry at C_ラジオ2 to choose the option
    ''' that the command line selects.
    ''' </summary>
    Private Const C_ラジオ2 As Integer = 2
    Private Const C_ラジオ3 As Integer = 3

    '----- 特殊ヘッダー -----
    Private Const C_ヘッダー1 As Integer = 1
    ''' <summary>
    ''' Indices into gudt帳票ヘッダー項目Data, filled from the four header rows of the layout.
    ''' </summary>
    Private Const C_ヘッダー2 As Integer = 2
    Private Const C_ヘッダー3 As Integer = 3
    Private Const C_ヘッダー4 As Integer = 4

    Private Const C_基本 As Integer = 0
    Private Const C_バラ As Integer = 1

    '帳票項目

    Private Const C_P部門売上 As Integer = 1
    Private Const C_P商品売上 As Integer = 1
    Private Const C_Pメーカー売上 As Integer = 1


    ''' <summary>
    ''' Serialized as the whole layout file. Every member is one comma-separated row, and no parser
    ''' here reads column 0 of a row, so that column only marks the row.
    ''' </summary>
    Public Structure XmlData
        Dim Xml名称 As String

        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        '// add start 2004/03/27 ロジ配対応
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml得意先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml仕入先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String

        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String


        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String '//後で一括してコピー
        Dim Xml帳票ヘッダーB As String '//後で一括してコピー
        Dim Xml帳票ヘッダーC As String '//後で一括してコピー
        Dim Xml帳票ヘッダーD As String '//後で一括してコピー
        ''' <summary>
        ''' Printer name. When it is not blank, Shown puts it in header slot 11, and
        ''' subXml_to_項目Data copies it to gstrPrinterNm.
        ''' </summary>
        Dim Xmlプリンター As String

    End Structure

    '****************************************
    ' ＳＵＢ名 :メイン処理
    ' 機能   
    ' 備考   :
    '****************************************
    <STAThread()> _
    Public Shared Sub Main()

        ' Application.Run makes this form the main form. Load and Shown then drive the rest, and
        ' closing this form ends the run.
        Application.Run(New mFrmMT0910)
    End Sub


    ''' <summary>
    ''' Writes the operator code, operator level and last CSV write path back into the shared
    ''' settings object before psb共通終了 runs, then releases the globals. The operator code is padded
    ''' to five digits, so 42 becomes "00042". Load checks gobjSystm and gFrmプリント範囲_Lost checks
    ''' gFrmプリント範囲 for Nothing to notice that this has already run.
    ''' </summary>
    Private Sub mFrmMT0910_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '担当者の退避 2005/07/27
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")

        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        ' プログラム終了処理 
        gobjCommDB.psb共通終了()
        ' データベースが開いていたら 閉じる 
        If mblnDBOpen Then
            ' Only a connection this form opened is closed here; a shared connection that Load
            ' found already open stays open.
            gobjCommDB.mcnnMate.Close()
        End If
        'プログラムの解放   
        ' 共通処理クラスの解放
        gobjCommDB = Nothing

        ' 店舗マスタの解放
        gobjTenpo = Nothing

        ' 部門マスタの解放
        gobjBumon = Nothing

        ' 顧客マスタの解放
        gobjKMF = Nothing

        ' システムマスタの解放
        gobjSystm = Nothing

        gobjSname = Nothing
        gobjTaxMF = Nothing

        gFrmMs_Get = Nothing

        gFrm買掛売掛明細 = Nothing
        gFrmプリント範囲 = Nothing
    End Sub

    '****************************************************************
    ' 機能      :メイン処理
    '
    ' 返り値    :なし
    '
    ' 機能説明  : この処理区分から始まります。
    '　           
    ' 備考      :
    '****************************************************************
    Private Sub mFrmMT0910_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Version text shown in header slot 2 of the range form.
        gstrVER = "Ver " & ProductVersion

        gstrAPL_PATH = Application.StartupPath

        ' ###　ローカル以外
        gobjCommDB.mstrPATH = gstrAPL_PATH
        ' If common start-up fails, End stops the process at once, so none of the later set-up
        ' runs.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        ' データベースがオープンされているかを確認する
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            ' データベースに現在のDB情報を渡す
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every master object and both helper forms get the same connection object, so their
        ' queries and the carry-over writes all go through one connection.
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjKMF.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjTaxMF.mcnnMate = gobjCommDB.mcnnMate
        gobjURTZ.mcnnMate = gobjCommDB.mcnnMate

        gobjSystm.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrm買掛売掛明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate


        'オーナークラスの設定
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjKMF.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjTaxMF.mobjcommDB = gobjCommDB
        gobjURTZ.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' Reads the database date and time into gobjCommDB; they are kept as the program's start
        ' date and time.
        gobjCommDB.pfcGetSysdate()

        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        'INI環境よりの取得
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Copies the start-up settings into globals used across the program. FormClosed writes
        ' three of them back: the operator, the operator level and the last CSV write path.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動

        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode

        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック

        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord

        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo

        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage


        '----- ロック設定取得 -----
        gintSyohnTenpoLock = 0
        ' Each of these lookups first sets its global to 0, then queries the name master with the
        ' company, MAIN 999 and a SUB code, and takes VALUE1 only when fncその他名_get returns True,
        ' so a missing row leaves 0. SUB 40 gives gintSyohnTenpoLock, 89 gives gintFBANK_DispType,
        ' 92 gives gintTAXType and 99 gives gintURKIN_Disp.
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社

            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 40

            If .fncその他名_get = True Then
                gintSyohnTenpoLock = .mudtSNAME(0).mdecVALUE1
            End If
        End With
        ' The product master object gets the lock value too, because it reads its own copy rather
        ' than the global.
        gobjSyohn.mintSyohnTenpoLock = gintSyohnTenpoLock

        '----- 銀行追加表示 -----
        gintFBANK_DispType = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社

            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 89

            If .fncその他名_get = True Then
                ' A value above 0 makes Shown load the own store's bank name and account into
                ' globals.
                gintFBANK_DispType = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        '----- 課税区分追加表示 -----
        gintTAXType = 0
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社

            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 92

            If .fncその他名_get = True Then
                ' gintTAXType 0 makes the detail updates choose columns line by line from the tax
                ' kind; any other value makes them always use the tax-excluded columns.
                gintTAXType = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        '----- 売上金額訂正対象区分 -----
        gintURKIN_Disp = 0        'と設定しておかないと雑貨の返品が反映されない。
        With gobjSname
            .mudtSNAME(0).mintKAISYA = gintIni会社

            .mudtSNAME(0).mintMAIN = 999
            .mudtSNAME(0).mlngSUB = 99

            If .fncその他名_get = True Then
                gintURKIN_Disp = .mudtSNAME(0).mdecVALUE1
            End If
        End With

        ' This has to come before subXml_画面定義_Read, because the parse at the end of that call
        ' splits mstrCommand into gudtCommandData.
        mstrCommand = Command()

        '初期処理
        subXml_画面定義_Read()
        ' An unreadable layout file has closed the form, and FormClosed has released the objects.
        If gobjSystm Is Nothing Then Exit Sub

        'システムマスタデータの取得
        gobjSystm.subシステム_Clear_All()
        ' The system master supplies the fiscal-year start month and the closing day, which
        ' gobj日付管理 uses in Sub日付設定処理 and subDate_get.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        'gdtbMainDataTableの設定
        Call subMainDataTable_Set()
    End Sub

    Private Sub FrmMT0910_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Mono still raises Shown after Load has closed the form (unreadable layout file).
        If gFrmプリント範囲 Is Nothing Then Exit Sub
        Dim intDay As Integer = CInt(Format(Now, "dd"))
        If intDay > 28 Then
            intDay = 99
        End If
        Dim intDD As Integer

        '売掛繰越ファンクション表示
        With gFrm売掛繰越
            ' Sets up the keys of the carry-over grid form: F1 (戻る) and F5 to F8 are shown and
            ' enabled. Its Out event, attached below, runs the carry-over in Frm売掛繰越_out.
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()

            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "戻る"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            .CntFP.mcntFPintF_FUNC(C_F即印刷) = True
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = True
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = True
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            .CntFP.cntsubFP_Disp(1)

            AddHandler gFrm売掛繰越.Frm売掛繰越_Out, AddressOf Frm売掛繰越_out
        End With

        ' While this flag is True, the radio and check change handlers return at once, so the
        ' programmatic set-up below does not trigger their side effects. It is cleared just before
        ' ShowDialog.
        mblnFrmChg_Cancel = True

        With gFrmプリント範囲

            ' Every range-form event is routed to a handler in this class, so all screen logic
            ' runs here while the range form is modal.
            AddHandler gFrmプリント範囲.Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler gFrmプリント範囲.Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler gFrmプリント範囲.Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler gFrmプリント範囲.Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler gFrmプリント範囲.Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg

            AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler gFrmプリント範囲.Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg

            AddHandler gFrmプリント範囲.Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler gFrmプリント範囲.Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            ' Each layout array parsed in Load is handed to the range form here; the assignment
            ' after each ReDim is what the range form keeps.
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data

            ' Must run after the arrays are handed over, because it sets the chosen option flag on
            ' the range form's radio array.
            Call subCommand_処理()

            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            .CntHP.mcntHP_Init()

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER

            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")

            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")

            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")


            '----- プリンター名前 -----
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()

            '----- ファンクション表示 -----
            .CntFP.mcntFP_Init()

            ' The mcntFPintF_FUNC flags decide how cntsubFP_Disp draws each key. Only F1 and F12
            ' are drawn as active here; the output keys F5 to F8 stay off until a run has produced
            ' data.
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(C_F終了) = True
            .CntFP.mcntFPstrL_NAME(C_F終了) = "F1"
            .CntFP.mcntFPstrB_NAME(C_F終了) = "終了"
            .CntFP.mcntFPcolBColor(C_F終了) = Color.LightCoral
            .CntFP.mcntFPcolFColor(C_F終了) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F中止) = False
            .CntFP.mcntFPstrL_NAME(C_F中止) = "F3"
            .CntFP.mcntFPstrB_NAME(C_F中止) = "中止"
            .CntFP.mcntFPcolBColor(C_F中止) = Color.LightPink
            .CntFP.mcntFPcolFColor(C_F中止) = Color.Red

            .CntFP.mcntFPintF_FUNC(C_F印刷) = False
            .CntFP.mcntFPstrL_NAME(C_F印刷) = "F5"
            .CntFP.mcntFPstrB_NAME(C_F印刷) = "表示"
            .CntFP.mcntFPcolBColor(C_F印刷) = gcolB表示
            .CntFP.mcntFPcolFColor(C_F印刷) = gcolF表示

            .CntFP.mcntFPintF_FUNC(C_F即印刷) = False
            .CntFP.mcntFPstrL_NAME(C_F即印刷) = "F6"
            .CntFP.mcntFPstrB_NAME(C_F即印刷) = "即印字"
            .CntFP.mcntFPcolBColor(C_F即印刷) = gcolB即印字
            .CntFP.mcntFPcolFColor(C_F即印刷) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(C_FＰＤＦ) = False
            .CntFP.mcntFPstrL_NAME(C_FＰＤＦ) = "F7"
            .CntFP.mcntFPstrB_NAME(C_FＰＤＦ) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(C_FＰＤＦ) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(C_FＰＤＦ) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(C_FＣＳＶ) = False
            .CntFP.mcntFPstrL_NAME(C_FＣＳＶ) = "F8"
            .CntFP.mcntFPstrB_NAME(C_FＣＳＶ) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(C_FＣＳＶ) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(C_FＣＳＶ) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(C_F実行) = True
            .CntFP.mcntFPstrL_NAME(C_F実行) = "F12"
            .CntFP.mcntFPstrB_NAME(C_F実行) = "抽出"
            .CntFP.mcntFPcolBColor(C_F実行) = Color.White
            .CntFP.mcntFPcolFColor(C_F実行) = Color.Black


            .CntFP.mcntFPintF_FUNC(C_F担当) = False
            .CntFP.mcntFPstrL_NAME(C_F担当) = "F1 "
            .CntFP.mcntFPstrB_NAME(C_F担当) = "担当者"
            .CntFP.mcntFPcolBColor(C_F担当) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F担当) = Color.Black

            .CntFP.mcntFPintF_FUNC(C_F設定) = False
            .CntFP.mcntFPstrL_NAME(C_F設定) = "F5 "
            .CntFP.mcntFPstrB_NAME(C_F設定) = "設定"
            .CntFP.mcntFPcolBColor(C_F設定) = Color.LightGray
            .CntFP.mcntFPcolFColor(C_F設定) = Color.Black

            ' Fkey 1 to 24 start as copies of the display flags. The lines after then turn on F1,
            ' F3, F12, F13 and F17 and keep F5 to F8 off, and subFkey_Function applies the result.
            For intDD = 1 To 24
                .Fkey(intDD) = .CntFP.mcntFPintF_FUNC(intDD)
            Next

            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False

            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .Fkey(C_F終了) = True
            .Fkey(C_F中止) = True
            .Fkey(C_F印刷) = False
            .Fkey(C_F即印刷) = False
            .Fkey(C_FＰＤＦ) = False
            .Fkey(C_FＣＳＶ) = False
            .Fkey(C_F実行) = True
            .Fkey(C_F担当) = True
            .Fkey(C_F設定) = True
            .subFkey_Function()
            gudt項目Data(C_レポート).mlngInitFrom = intDay '対象締日
            ' The customer range stays disabled until chk1_1 is ticked; gFrmプリント範囲_Chk1Chg enables
            ' it.
            .txt得意先From.Enabled = False
            .txt得意先To.Enabled = False

            ' Loads the own store's bank name, branch, account kind, number and holder into
            ' globals, only when the name master switched this on.
            If gintFBANK_DispType > 0 Then
                With gobjTenpo
                    .psbClear()
                    .mudtTENPO(0).mintKAISYA = gintIni会社
                    .mudtTENPO(0).mintCD = gintIni店舗
                    If .fnc店舗_get Then

                        gstrBank_name = .mudtTENPO(0).mstrFBANK.Trim & " " & .mudtTENPO(0).mstrFSTEN
                        ' Kind 0 gives "(普通) " and kind 1 gives "(当座) "; any other kind leaves
                        ' gstrKOUZA as it was before the number is appended.
                        Select Case .mudtTENPO(0).mintKKUBN
                            Case 0
                                gstrKOUZA = "(普通) "
                            Case 1
                                gstrKOUZA = "(当座) "
                        End Select

                        ' The account number is zero-padded to seven digits, so 1234 becomes
                        ' "0001234".
                        gstrKOUZA = gstrKOUZA & Format(.mudtTENPO(0).mlngFKOZA, "0000000")
                        gstrKOUZA_NAME = .mudtTENPO(0).mstrFNAME.Trim

                    End If
                End With
            End If
            ' From here on the change handlers react to user changes.
            mblnFrmChg_Cancel = False

            ' Blocks until the range form closes. All fetching, display and carry-over happens in
            ' the event handlers below while this call is waiting.
            .ShowDialog()

            ' Once the range form has closed, closing this form ends Application.Run and raises
            ' FormClosed.
            Me.Close()

        End With

    End Sub

    ''' <summary>
    ''' Applies the first command-line item to radio group 2, but only when that group's flag is 1.
    ''' Values 1 to 5 tick that option; an empty item, a non-numeric item, 0, 6 or any other number
    ''' ticks option 6. So "3" ticks option 3, while "12" or "abc" ticks option 6. An empty command
    ''' line splits into one empty string, which VB string comparison treats as equal to Nothing.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrmプリント範囲
            If .gudtラジオボックス項目Data(C_ラジオ2).mintFlag = 1 Then
                If gudtCommandData(1).mstrCommand = Nothing Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True

                ElseIf IsNumeric(gudtCommandData(1).mstrCommand) = False Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True

                ElseIf CInt(gudtCommandData(1).mstrCommand) = 0 Then
                    .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True


                Else
                    Select Case CInt(gudtCommandData(1).mstrCommand)
                        Case 1
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                        Case Else
                            .gudtラジオボックス項目Data(C_ラジオ2).mblnchkNm6_Chk = True
                    End Select

                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Reads the layout file if it exists and parses it into the global arrays; otherwise it writes
    ''' the defaults to disk and parses those.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        '----- Xmlファイル存在チェック -----
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then

            ' The reader is opened before Try, so both the success path and the Catch path close
            ' it themselves.
            Dim XmlStreamReader As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try

                ' A CInt or CBool failure in the parse called next also lands in Catch, so a file
                ' with a bad number closes the form just like an unreadable file.
                mXml画面定義 = CType(serializer.Deserialize(XmlStreamReader), XmlData)
                XmlStreamReader.Close()

                '----- Xml項目を変数へ格納 -----
                Call subXml_to_項目Data()

            Catch e As Exception

                With gobjCommDB
                    ' Shows message 90 if it is defined, then closes the form; Load sees the
                    ' released globals and stops.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With

                XmlStreamReader.Close()
                Me.Close()

            End Try

        Else
            ' When the file is missing, the defaults are written first, so the next start reads a
            ' real file that can be edited.
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If



    End Sub

    ''' <summary>
    ''' Default layout rows. An item row is read by sub各項目定義変換処理: column 1 is the label, 2 the use
    ''' flag, 3 the key, 4 and 5 the position, 6 the index, 7 the tab stop, 8 Home, 9 the order, 10
    ''' and 11 the note flag and text, 12 the to-box flag, 13 and 14 the initial from and to, 15 the
    ''' maximum bytes, 16 the copy flag, and 17 and 18 Memo1 and Memo2.
    ''' </summary>
    Private Sub subXML_NoFile()
        '----- メニュー件数項目 -----
        mXml画面定義.Xml名称 = "Dummy,Name              ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        mXml画面定義.Xmlタイトル = "Use   ,             ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,売 掛 請 求 処 理     　                                  ,                  ,"

        mXml画面定義.Xml店舗 = "Use   　　,店舗コード*: ,0001,001,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ," '  0 店頭 9店直
        mXml画面定義.Xml年月 = "Use       ,基準年月*:   ,0001,002,0220,0201,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000008,00000000,請求基準年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Use       ,基準日付*:   ,0001,003,0220,0271,0004,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000008,00000000,請求日付を設定してください。                                   ,                  ,"
        '// add start 2004/03/27 ロジ配対応
        mXml画面定義.Xml大分類 = "Notuse  ,大分類*:     ,0000,004,0220,0232,0000,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Notuse    ,分類*:       ,0000,005,0220,0232,0000,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Notuse    ,部門*:       ,0000,006,0220,0282,0000,0001,0005,00001,0000,部門                  ,000000000,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml得意先 = "NotUse  ,得意先*:     ,0000,007,0220,0365,0000,0001,0008,00001,0000,得意先                ,000000001,0000000000000,0000000999999,0000000006,00000001,得意先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Notuse,メーカー*:   ,0000,008,0220,0382,0000,0001,0009,00001,0000,メーカー              ,000000000,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Notuse    ,商品*:       ,0000,009,0220,0352,0000,0001,0101,00001,0000,商品　　              ,000000000,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        ' Xml得意先 is assigned a second time here; this later string is the one serialized and
        ' parsed.
        mXml画面定義.Xml得意先 = "Use     ,得意先*:     ,0001,010,0220,0385,0005,0001,0022,00001,0000,得意先　              ,000000001,0000000000000,9999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Notuse  ,担当者*:   　,0000,011,0220,0234,0000,0001,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Notuse  ,クラス*:   　,0000,012,0220,0432,0000,0001,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Notuse    ,委託   :     ,0000,013,0220,0554,0000,0001,0999,00001,0000,委託　　　            ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　　,                  ,"
        ' The 対象締日 row has its flag set to 1; Shown replaces its initial from value with today's
        ' day or 99.
        mXml画面定義.Xmlレポート = "Use　 ,対象締日 :   ,0001,015,0220,0236,0003,0001,0999,00001,0000,00-基準日付 ??-締日基準 ,000000000,0000000000000,0000000009999,0000000002,00000001,締日を設定してください。８８＝随時 ９９＝月末            ,                  ,"
        mXml画面定義.Xmlレジ = "NotUse    ,レジ番号 :   ,0000,015,0220,0480,0000,0001,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

        ' Check-box rows: column 1 is the flag, 2 the group caption, 3 and 4 the location, 5 and 6
        ' the size, then six groups of flag, x, y and caption in columns 7 to 30.
        mXml画面定義.Xmlチェック1 = "Use     ,1,得意先指定　     ,0220,0320,590,062,1,152,024,指定する  ,0,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"
        mXml画面定義.Xmlチェック2 = "Use     ,1,明細プリント     ,0220,0500,590,062,1,152,024,明細行プリントする,0,388,024,店舗合計  ,0,588,024,NotUse    ,0,788,024,NotUse    ,0,588,024,NotUse    ,0,588,024,box6    ,,,"

        mXml画面定義.Xmlラジオ1 = "　Use     ,1,処理項目　　     ,0220,0430,590,062,1,152,024,請求一覧表,1,338,024,請求書発行,0,040,120,メーカー別,0,040,150,クラス別  ,0,588,024,NotUse    ,0,588,024,NotUse  ,,,"
        ' Radio group 2 has flag 0 in this default, so subCommand_処理 changes nothing for it unless
        ' an edited file sets the flag to 1.
        mXml画面定義.Xmlラジオ2 = "　使用禁止,0,対象カレンダー   ,0020,0114,190,220,1,040,040,部　門    ,1,040,080,商　品    ,1,040,120,メーカー  ,0,040,160,４半期    ,0,040,200,年　次    ,0,040,240,期間指定,,,"
        mXml画面定義.Xmlラジオ3 = "　使用禁止,0,月範囲は         ,0220,0480,590,062,1,152,024,カレンダー,1,338,024,締日単位  ,0,040,110,NotUse    ,0,040,150,NotUse    ,0,040,190,NotUse    ,0,060,240,NotUse  ,,,"


        ' A header row must split into at least 31 elements, because columns 1 to 30 are read; a
        ' shorter row makes sub帳票ヘッダー項目定義変換処理 throw.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,得意先,得意先名称,前回請求額,ご入金額,繰越金額,お買上金額,今回請求額,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,    ,        ,         ,        ,        ,      ,      ,        ,        ,      ,      ,        ,        ,      ,      ,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,商品,商品名称,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,売上数量,売上金額,構成比,前年比,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xmlプリンター = ""


        ' False means overwrite, so any partial file at this path is replaced.
        Dim XmlStreamWriter As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        serializer.Serialize(XmlStreamWriter, mXml画面定義)
        XmlStreamWriter.Close()

    End Sub

    ''' <summary>
    ''' Parses every layout row into its global array in a fixed order, then splits the command
    ''' line. The order matters only where two rows share an index: the later parse wins.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        ' The parse of the title row just below assigns mintHome of row 0 again, from column 8 of
        ' that row.
        gudt項目Data(0).mintHome = 14 '帳票ヘッダー

        '----- タイトル -----
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)

        '----- 店舗 -----
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, C_店舗)

        '----- 基準年月 -----
        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, C_年月)

        '----- 基準日付 -----
        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, C_日付)

        '// add start 2004/03/26　ロジ配対応

        '----- 大分類 -----
        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, C_大分)

        '----- 分類 -----
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, C_分類)

        '----- 部門 -----

        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, C_部門)

        '----- 得意先 -----
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, C_得意先)

        '----- メーカー -----
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, C_メーカー)

        '----- 商品 -----
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, C_商品)

        '----- 得意先 -----
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, C_得意先)

        '----- 担当者 -----
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, C_担当者)

        '----- クラス -----
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, C_クラス)

        '----- 委託 -----
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, C_委託)

        '----- レポート -----
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, C_レポート)

        '----- レジ -----
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, C_レジ)


        '----- チェックボックス1 -----
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック1)

        '----- チェックボックス2 -----
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, C_チェック2)

        '----- ラジオボックス1 -----
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ1)

        '----- ラジオボックス2 -----
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ2)

        '----- ラジオボックス3 -----
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, C_ラジオ3)

        '---- ヘッダータイトル------- 後で一括してコピー
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー1)

        '---- ヘッダータイトル------- 後で一括してコピー
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー2)

        '---- ヘッダータイトル------- 後で一括してコピー
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー3)

        '---- ヘッダータイトル------- 後で一括してコピー
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, C_ヘッダー4)

        'プリンター名
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' mstrCommand was captured in Load before this method ran, so the command items are ready
        ' when Shown calls subCommand_処理.
        strData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Copies the first five comma items into gudtCommandData(1) to (5); index 0 is not used, extra
    ''' items are ignored, and with fewer items the later entries keep their old values. For example
    ''' "2,5" sets (1) to "2" and (2) to "5".
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)


        For intI As Integer = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Copies columns 1 to 30 of one header row into the header names of entry intI; column 0 is
    ''' skipped.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt帳票ヘッダー項目Data(intI)

            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)

            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)

            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)

            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)

            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)

            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)

            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)

            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)

        End With
    End Sub

    ''' <summary>
    ''' Parses one check-box row into gudtチェックボックス項目Data(intI). CInt throws on non-numeric text, and
    ''' CBool of a numeric string is True when the number is not zero, so "1" gives True and "0"
    ''' gives False.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtチェックボックス項目Data(intI)

            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)

            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))

            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)

        End With

    End Sub

    ''' <summary>
    ''' Radio rows use the same column layout as check-box rows (see subチェックボックス定義変換処理), stored in
    ''' gudtラジオボックス項目Data(intI).
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudtラジオボックス項目Data(intI)

            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)

            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))

            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10)

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14)

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18)

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22)

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26)

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30)

        End With

    End Sub

    ''' <summary>
    ''' Parses one item row into gudt項目Data(intI) using the column layout described in
    ''' subXML_NoFile; any non-numeric text in a numeric column throws.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)

            .mstrName = strData(1)
            .mintFlag = CInt(strData(2))
            .mintKey = CInt(strData(3))
            .mintPosX = CInt(strData(4))
            .mintPosY = CInt(strData(5))
            .mintIndex = CInt(strData(6))
            .mintTabStop = CInt(strData(7))
            .mintHome = CInt(strData(8))
            .mintOrder = CInt(strData(9))
            .mintNoteFlag = CInt(strData(10))
            .mstrNoteContents = strData(11)
            .mintToTxtFlag = CInt(strData(12))
            ' The initial range values are read as Long because they reach 13 digits, such as
            ' 9999999999999, which would overflow an Integer.
            .mlngInitFrom = CLng(strData(13))
            .mlngInitTo = CLng(strData(14))
            .mintNnsMaxByte = CInt(strData(15))
            .mintCopyFlag = CInt(strData(16))
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With

    End Sub

    ''' <summary>
    ''' Builds the columns of gdtbMain and gdtbTotal. Load calls it once, and later runs only clear
    ''' rows.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        'Main用
        gdtbMain.Clear()
        'プライマリキーの設定
        Dim cols(7) As DataColumn

        cols(0) = gdtbMain.Columns.Add("TYPE", GetType(System.Int32))
        gdtbMain.Columns("TYPE").DefaultValue = 0
        cols(1) = gdtbMain.Columns.Add("KYAKUCD", GetType(System.Int64))
        gdtbMain.Columns("KYAKUCD").DefaultValue = 0
        cols(2) = gdtbMain.Columns.Add("SDATE", GetType(System.Int32))
        gdtbMain.Columns("SDATE").DefaultValue = 0
        cols(3) = gdtbMain.Columns.Add("TENPO", GetType(System.Int32))
        gdtbMain.Columns("TENPO").DefaultValue = 0
        cols(4) = gdtbMain.Columns.Add("REGNO", GetType(System.Int32))
        gdtbMain.Columns("REGNO").DefaultValue = 0
        cols(5) = gdtbMain.Columns.Add("DENP", GetType(System.Int32))
        gdtbMain.Columns("DENP").DefaultValue = 0
        cols(6) = gdtbMain.Columns.Add("KUBN", GetType(System.Int32))
        gdtbMain.Columns("KUBN").DefaultValue = 0

        cols(7) = gdtbMain.Columns.Add("LINE", GetType(System.Int32))
        gdtbMain.Columns("LINE").DefaultValue = 0


        ' The primary key lets Rows.Find take an eight-element array in this column order, and it
        ' makes Rows.Add throw on a duplicate key.
        gdtbMain.PrimaryKey = cols

        gdtbMain.Columns.Add("KYAKUNM", GetType(System.String))
        gdtbMain.Columns("KYAKUNM").DefaultValue = ""
        ' On total rows ZENZAN is the brought-forward balance, URI the sales plus returns, NYU the
        ' payments and ZAN their result. Slip and item rows use URKEI, NYUKIN, KOSU and URKIN
        ' instead.
        gdtbMain.Columns.Add("ZENZAN", GetType(System.Decimal))
        gdtbMain.Columns("ZENZAN").DefaultValue = 0
        gdtbMain.Columns.Add("URI", GetType(System.Decimal))
        gdtbMain.Columns("URI").DefaultValue = 0

        gdtbMain.Columns.Add("NYU", GetType(System.Decimal))
        gdtbMain.Columns("NYU").DefaultValue = 0
        gdtbMain.Columns.Add("ZAN", GetType(System.Decimal))
        gdtbMain.Columns("ZAN").DefaultValue = 0

        gdtbMain.Columns.Add("KUBNNM", GetType(System.String))
        gdtbMain.Columns("KUBNNM").DefaultValue = ""

        gdtbMain.Columns.Add("JAN", GetType(System.Int64))
        gdtbMain.Columns("JAN").DefaultValue = 0
        gdtbMain.Columns.Add("JANNM", GetType(System.String))
        gdtbMain.Columns("JANNM").DefaultValue = ""
        gdtbMain.Columns.Add("KOSU", GetType(System.Decimal))
        gdtbMain.Columns("KOSU").DefaultValue = 0
        gdtbMain.Columns.Add("URKIN", GetType(System.Decimal))
        gdtbMain.Columns("URKIN").DefaultValue = 0
        gdtbMain.Columns.Add("URKEI", GetType(System.Decimal))
        gdtbMain.Columns("URKEI").DefaultValue = 0

        gdtbMain.Columns.Add("NYUKIN", GetType(System.Decimal))
        gdtbMain.Columns("NYUKIN").DefaultValue = 0
        gdtbMain.Columns.Add("MEMO", GetType(System.String))
        gdtbMain.Columns("MEMO").DefaultValue = ""
        gdtbMain.Columns.Add("MEMO1", GetType(System.String))
        gdtbMain.Columns("MEMO1").DefaultValue = ""
        gdtbMain.Columns.Add("SEIKYSEQ", GetType(System.Int32))
        gdtbMain.Columns("SEIKYSEQ").DefaultValue = 0

        gdtbMain.Columns.Add("NYUKINNM", GetType(System.String))
        gdtbMain.Columns("NYUKINNM").DefaultValue = ""

        'Total用
        gdtbTotal.Clear()
        'プライマリキーの設定
        Dim ColsTotal(0) As DataColumn
        ' One row per customer, keyed on the code alone, so Fnc自店繰越 can find a customer with a
        ' one-element key.
        ColsTotal(0) = gdtbTotal.Columns.Add("KYAKUCD", GetType(System.Int64))
        gdtbTotal.Columns("KYAKUCD").DefaultValue = 0
        gdtbTotal.PrimaryKey = ColsTotal

        gdtbTotal.Columns.Add("KYAKUNM", GetType(System.String))
        gdtbTotal.Columns("KYAKUNM").DefaultValue = ""
        gdtbTotal.Columns.Add("ZENZAN", GetType(System.Decimal))
        gdtbTotal.Columns("ZENZAN").DefaultValue = 0
        gdtbTotal.Columns.Add("NYU", GetType(System.Decimal))
        gdtbTotal.Columns("NYU").DefaultValue = 0
        ' KURI is filled in subgdtbMain_To_gdtbTotal as ZENZAN minus NYU.
        gdtbTotal.Columns.Add("KURI", GetType(System.Decimal))
        gdtbTotal.Columns("KURI").DefaultValue = 0
        gdtbTotal.Columns.Add("URI", GetType(System.Decimal))
        gdtbTotal.Columns("URI").DefaultValue = 0
        gdtbTotal.Columns.Add("ZAN", GetType(System.Decimal))
        gdtbTotal.Columns("ZAN").DefaultValue = 0
        gdtbTotal.Columns.Add("SEIKYSEQ", GetType(System.Int32))
        gdtbTotal.Columns("SEIKYSEQ").DefaultValue = 0

    End Sub

    '概要:gdtbMain 新規レコードインサート
    ' 
    '引き数:lngKyaku()As Long
    '戻り値:
    '機能説明:
    '備考:

    '/// <summary>
    '/// gdtbMain新規レコード追加
    '/// </summary>
    '/// <param name="lngKyaku"></param>
    '/// <remarks></remarks>
    '/// <history>
    '/// </history>
    Private Sub subMain_Insert_New(ByVal lngKyaku As Long)
        ' Creates a customer's TYPE 0 total row, with every other key part 0. Each fetch loop
        ' calls this first for each customer, so the later _Set methods find the row and take
        ' their update branch.
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()

        dROW.Item("TYPE") = 0
        dROW.Item("KYAKUCD") = lngKyaku
        dROW.Item("SDATE") = 0
        dROW.Item("TENPO") = 0
        dROW.Item("REGNO") = 0
        dROW.Item("DENP") = 0
        dROW.Item("KUBN") = 0
        dROW.Item("LINE") = 0

        ' The row is completed before Rows.Add, so it enters the table with its name and zeroed
        ' amounts already set.
        subNewRow_Set(dROW, lngKyaku)
        gdtbMain.Rows.Add(dROW)

    End Sub

    ''' <summary>
    ''' Fills the non-key columns of a new row: the customer name from the customer master, or blank
    ''' when fncKmf_Check returns False, and zero or empty for every amount and text. Callers that
    ''' build tax rows overwrite KUBNNM, JANNM and URKEI after this call.
    ''' </summary>
    Private Sub subNewRow_Set(ByRef dROW As DataRow, ByVal lngKyaku As Long)
        With gobjKMF
            .mintKaisya = gintIni会社
            .mlngCd = lngKyaku
            If .fncKmf_Check = True Then
                dROW.Item("KYAKUNM") = .mstrKmf_Name
            Else
                dROW.Item("KYAKUNM") = ""
            End If
        End With

        dROW.Item("ZENZAN") = 0
        dROW.Item("URI") = 0
        dROW.Item("NYU") = 0
        dROW.Item("ZAN") = 0
        dROW.Item("KUBNNM") = ""
        dROW.Item("JAN") = 0
        dROW.Item("JANNM") = ""
        dROW.Item("KOSU") = 0
        dROW.Item("URKIN") = 0
        dROW.Item("URKEI") = 0
        dROW.Item("NYUKIN") = 0
        dROW.Item("MEMO") = ""
        dROW.Item("MEMO1") = ""
        dROW.Item("SEIKYSEQ") = 0
    End Sub

    '概要:gdtbMain 前残データ追加更新
    ' 
    '引き数:lngKyaku()As Long

    '戻り値:
    '機能説明:
    '備考:
    '/// <summary>
    '/// gdtbMain前残データ追加更新
    '/// </summary>
    '/// <remarks></remarks>
    '/// <history>
    '/// </history>
    Private Sub Sub前残データ_Set(ByVal dROW As DataRow, ByVal lngKyaku As Long)
        ' Looks up the customer's total row by its all-zero key. It inserts the row if absent and
        ' otherwise adds this result row's brought-forward amount.
        Dim objKeys(7) As Object
        Dim rowFind As DataRow

        objKeys(0) = 0
        objKeys(1) = lngKyaku
        objKeys(2) = 0
        objKeys(3) = 0
        objKeys(4) = 0
        objKeys(5) = 0
        objKeys(6) = 0
        objKeys(7) = 0

        rowFind = gdtbMain.Rows.Find(objKeys)
        If rowFind Is Nothing Then
            Call subMain_Insert_前残(dROW, lngKyaku)
        Else
            Call subMain_Update_前残(rowFind, dROW)
        End If
    End Sub

    '/// <summary>
    '/// gdtbMain　前残データ新規インサート
    '/// </summary>
    '/// <param name="Row"></param>
    '/// <remarks></remarks>
    '/// <history></history>
    Private Sub subMain_Insert_前残(ByVal Row As System.Data.DataRow, ByVal lngkyaku As Long)
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()


        dROW.Item("TYPE") = 0
        dROW.Item("KYAKUCD") = lngkyaku
        dROW.Item("SDATE") = 0
        dROW.Item("TENPO") = 0
        dROW.Item("REGNO") = 0
        dROW.Item("DENP") = 0
        dROW.Item("KUBN") = 0
        dROW.Item("LINE") = 0

        subNewRow_Set(dROW, lngkyaku)
        subMain_Update_前残(dROW, Row)
        gdtbMain.Rows.Add(dROW)

    End Sub

    '/// <summary>
    '/// gdtbMain　前残データ更新
    '/// </summary>
    '/// <param name="rowFind"></param>
    '/// <param name="ROW"></param>
    '/// <remarks></remarks>
    '/// <history></history>
    Private Sub subMain_Update_前残(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Adds this result row's U_KURI_KURI to the brought-forward balance, so several result
        ' rows for one customer add up.
        rowFind.Item("ZENZAN") = CDec(rowFind.Item("ZENZAN")) + CDec(ROW.Item("U_KURI_KURI"))

        ' ZAN is reset to ZENZAN alone. The slip updates later recompute ZAN as ZENZAN + URI −
        ' NYU, which is why the balance fetch runs before the slip fetches. With ZENZAN 1000 and
        ' then URI 500 and NYU 300, ZAN is 1200; running this step afterwards would set ZAN back
        ' to 1000.
        rowFind.Item("ZAN") = CDec(rowFind.Item("ZENZAN"))
    End Sub

    '概要:gdtbMain 前残データ範囲追加更新
    ' 
    '引き数:lngKyaku()As Long

    '戻り値:
    '機能説明:
    '備考:
    '/// <summary>
    '/// gdtbMain前残データ追加更新
    '/// </summary>
    '/// <remarks></remarks>
    '/// <history>
    '/// </history>
    Private Sub Sub前残データ_Set範囲(ByVal dROW As DataRow, ByVal lngKyaku As Long)
        ' Range-path version of Sub前残データ_Set: it finds or creates the customer's total row and
        ' adds TOT1_KURI instead of U_KURI_KURI.
        Dim objKeys(7) As Object
        Dim rowFind As DataRow

        objKeys(0) = 0
        objKeys(1) = lngKyaku
        objKeys(2) = 0
        objKeys(3) = 0
        objKeys(4) = 0
        objKeys(5) = 0
        objKeys(6) = 0
        objKeys(7) = 0

        rowFind = gdtbMain.Rows.Find(objKeys)
        If rowFind Is Nothing Then
            Call subMain_Insert_前残範囲(dROW, lngKyaku)
        Else
            Call subMain_Update_前残範囲(rowFind, dROW)
        End If
    End Sub

    '/// <summary>
    '/// gdtbMain　前残データ新規インサート
    '/// </summary>
    '/// <param name="Row"></param>
    '/// <remarks></remarks>
    '/// <history></history>
    Private Sub subMain_Insert_前残範囲(ByVal Row As System.Data.DataRow, ByVal lngkyaku As Long)
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()


        dROW.Item("TYPE") = 0
        dROW.Item("KYAKUCD") = lngkyaku
        dROW.Item("SDATE") = 0
        dROW.Item("TENPO") = 0
        dROW.Item("REGNO") = 0
        dROW.Item("DENP") = 0
        dROW.Item("KUBN") = 0
        dROW.Item("LINE") = 0

        subNewRow_Set(dROW, lngkyaku)
        subMain_Update_前残範囲(dROW, Row)
        gdtbMain.Rows.Add(dROW)

    End Sub

    '/// <summary>
    '/// gdtbMain　前残データ更新
    '/// </summary>
    '/// <param name="rowFind"></param>
    '/// <param name="ROW"></param>
    '/// <remarks></remarks>
    '/// <history></history>
    Private Sub subMain_Update_前残範囲(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Same accumulation as subMain_Update_前残, but reading TOT1_KURI, the column that the
        ' range-path balance fetch returns.
        rowFind.Item("ZENZAN") = CDec(rowFind.Item("ZENZAN")) + CDec(ROW.Item("TOT1_KURI"))

        rowFind.Item("ZAN") = CDec(rowFind.Item("ZENZAN"))
    End Sub


    '概要:gdtbMain 伝票前日までDataTable追加処理
    '
    '引き数:dROW As DataRow

    '戻り値:なし
    '機能説明:
    '備考
    '/// <summary>
    '/// gdtbMain　伝票前日までDataTable追加処理
    '/// </summary>
    '/// <param name="dRow"></param>
    '/// <remarks></remarks>
    '/// <history>
    '/// </history>
    Private Sub Sub伝票前日までデータ_Set(ByVal dROW As DataRow, ByVal lngKyaku As Long)
        ' Adds one earlier-period slip result row to the customer's totals, and when gintType is 2
        ' also to a slip row keyed by that slip.
        Dim objKeys(7) As Object
        Dim rowFind As DataRow

        objKeys(0) = 0
        objKeys(1) = lngKyaku
        objKeys(2) = 0
        objKeys(3) = 0
        objKeys(4) = 0
        objKeys(5) = 0
        objKeys(6) = 0
        objKeys(7) = 0

        rowFind = gdtbMain.Rows.Find(objKeys)
        If rowFind Is Nothing Then
            Call subMain_Insert_前伝票Total(dROW, lngKyaku)
        Else
            Call subMain_Update_前伝票Total(rowFind, dROW)
        End If
        If gintType = 2 Then

            objKeys(0) = 1
            objKeys(1) = lngKyaku
            objKeys(2) = CInt(dROW.Item("GDATE"))
            objKeys(3) = CInt(dROW.Item("GTENPO"))
            objKeys(4) = CInt(dROW.Item("GREGNO"))
            objKeys(5) = CInt(dROW.Item("GDENP"))
            ' Key part 6 must be built the same way as KUBN in subMain_Insert_前伝票Denp: GDKUBN when
            ' GKUBN is 30 (a payment). Otherwise Find misses the existing row and Rows.Add
            ' throws on the duplicate key.
            If CInt(dROW.Item("GKUBN")) = 30 Then
                objKeys(6) = CInt(dROW.Item("GDKUBN"))
            Else
                objKeys(6) = CInt(dROW.Item("GKUBN"))
            End If
            objKeys(7) = 99999999

            rowFind = gdtbMain.Rows.Find(objKeys)
            If rowFind Is Nothing Then
                Call subMain_Insert_前伝票Denp(dROW, lngKyaku)
            Else
                Call subMain_Update_前伝票Denp(rowFind, dROW)
            End If

        End If
    End Sub

    '/// <summary>
    '/// gdtbMain　伝票前日までトータル　DataTable新規インサート
    '/// </summary>
    '/// <param name="Row"></param>
    '/// <remarks></remarks>
    '/// <history></history>
    Private Sub subMain_Insert_前伝票Total(ByVal Row As System.Data.DataRow, ByVal lngKyaku As Long)
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()
        ' TYPE 1 keys and sorts this row as a detail row, not as the customer's TYPE 0 total.
        dROW.Item("TYPE") = 1
        dROW.Item("KYAKUCD") = lngKyaku
        dROW.Item("SDATE") = CInt(Row.Item("GDATE"))
        dROW.Item("TENPO") = CInt(Row.Item("GTENPO"))       '店舗
        dROW.Item("REGNO") = CInt(Row.Item("GREGNO"))      '取引先
        dROW.Item("DENP") = CInt(Row.Item("GDENP"))      '伝票番号


        ' For kind 30 the key uses GDKUBN in place of GKUBN, so a payment slip with GKUBN 30 and
        ' GDKUBN 5 is stored with KUBN 5; other kinds keep GKUBN.
        If CInt(Row.Item("GKUBN")) = 30 Then
            dROW.Item("KUBN") = CInt(Row.Item("GDKUBN"))
        Else
            dROW.Item("KUBN") = CInt(Row.Item("GKUBN"))
        End If
        dROW.Item("LINE") = 99999999

        subNewRow_Set(dROW, lngKyaku)
        ' A row created here starts with ZENZAN 0, so its ZAN comes out as URI − NYU.
        subMain_Update_前伝票Total(dROW, Row)
        gdtbMain.Rows.Add(dROW)

    End Sub

    '/// <summary>
    '/// gdtbMain　伝票前日まで　DataTable更新
    '/// </summary>
    '/// <param name="rowFind"></param>
    '/// <remarks></remarks>
    '/// <history></history>
    Private Sub subMain_Update_前伝票Total(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Returns are added to URI rather than subtracted, so the sign stored in U_ZZAN_HENPIN
        ' decides whether they lower the total.
        rowFind.Item("URI") = CDec(rowFind.Item("URI")) + CDec(ROW.Item("U_ZZAN_URI"))
        rowFind.Item("URI") = CDec(rowFind.Item("URI")) + CDec(ROW.Item("U_ZZAN_HENPIN"))
        rowFind.Item("NYU") = CDec(rowFind.Item("NYU")) + CDec(ROW.Item("U_ZZAN_NYUKIN"))

        ' For example ZENZAN 1000, URI 500 and NYU 300 give ZAN 1200.
        rowFind.Item("ZAN") = CDec(rowFind.Item("ZENZAN")) + CDec(rowFind.Item("URI")) - CDec(rowFind.Item("NYU"))

    End Sub

    ''' <summary>
    ''' Creates the slip row for an earlier-period slip and, when item detail is on, a separate tax
    ''' row for the same slip.
    ''' </summary>
    Private Sub subMain_Insert_前伝票Denp(ByVal Row As System.Data.DataRow, ByVal lngKyaku As Long)
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()
        dROW.Item("TYPE") = 1
        dROW.Item("KYAKUCD") = lngKyaku
        dROW.Item("SDATE") = CInt(Row.Item("GDATE"))
        dROW.Item("TENPO") = CInt(Row.Item("GTENPO"))       '店舗
        dROW.Item("REGNO") = CInt(Row.Item("GREGNO"))      '取引先
        dROW.Item("DENP") = CInt(Row.Item("GDENP"))      '伝票番号

        If CInt(Row.Item("GKUBN")) = 30 Then
            dROW.Item("KUBN") = CInt(Row.Item("GDKUBN"))
        Else
            dROW.Item("KUBN") = CInt(Row.Item("GKUBN"))
        End If
        dROW.Item("LINE") = 99999999

        subNewRow_Set(dROW, lngKyaku)
        subMain_Update_前伝票Denp(dROW, Row)
        gdtbMain.Rows.Add(dROW)
        '税金明細処理

        If gblnItem Then
            ' A tax row is added only when item detail is on and the tax is not zero. Because it
            ' is added only when the slip row is first created, a second result row for the same
            ' slip takes the update path and never adds a duplicate tax key.
            If CDec(Row.Item("U_ZZAN_TAX")) = 0 Then
            Else
                dROW = gdtbMain.NewRow()
                dROW.Item("TYPE") = 1
                dROW.Item("KYAKUCD") = lngKyaku
                dROW.Item("SDATE") = CInt(Row.Item("GDATE"))
                dROW.Item("TENPO") = CInt(Row.Item("GTENPO"))       '店舗
                dROW.Item("REGNO") = CInt(Row.Item("GREGNO"))      '取引先
                dROW.Item("DENP") = CInt(Row.Item("GDENP"))      '伝票番号
                If CInt(Row.Item("GKUBN")) = 30 Then
                    dROW.Item("KUBN") = CInt(Row.Item("GDKUBN"))
                Else
                    dROW.Item("KUBN") = CInt(Row.Item("GKUBN"))

                End If

                ' 99999998 sorts the tax row just before the slip row of the same slip.
                dROW.Item("LINE") = 99999998
                subNewRow_Set(dROW, lngKyaku)
                dROW.Item("KUBNNM") = Fnc区分名称(CInt(Row.Item("GKUBN")), "")
                dROW.Item("JANNM") = "消費税等"
                dROW.Item("URKEI") = CDec(Row.Item("U_ZZAN_TAX"))
                gdtbMain.Rows.Add(dROW)


            End If

        End If


    End Sub

    ''' <summary>
    ''' Sets the kind and payment names of a slip row, adds its sales, returns and payments, and
    ''' overwrites MEMO and MEMO1 with this result row's notes, so the last row merged for a slip
    ''' decides the notes.
    ''' </summary>
    Private Sub subMain_Update_前伝票Denp(ByVal rowFind As DataRow, ByVal ROW As DataRow)
        Dim strNyuNM As String = ""
        rowFind("KUBNNM") = Fnc区分名称(CInt(ROW.Item("GKUBN")), strNyuNM)
        rowFind("NYUKINNM") = Fnc入金名称(CInt(ROW.Item("GDKUBN")))

        rowFind("URKEI") = CDec(rowFind("URKEI")) + CDec(ROW.Item("U_ZZAN_URI"))
        rowFind("URKEI") = CDec(rowFind("URKEI")) + CDec(ROW.Item("U_ZZAN_HENPIN"))
        rowFind("NYUKIN") = CDec(rowFind("NYUKIN")) + CDec(ROW.Item("U_ZZAN_NYUKIN"))

        rowFind("MEMO") = CStr(ROW.Item("U_ZZAN_BIKOU"))
        rowFind("MEMO1") = CStr(ROW.Item("U_ZZAN_BIKOU1"))

    End Sub

    '概要:gdtbMain 伝票当日データ追加処理
    '
    '引き数:drow As Datarow,

    '戻り値:なし
    '機能説明:
    '備考
    '/// <summary>
    '/// gdtbMain　伝票当日追加処理
    '/// </summary>
    '/// <param name="dRow"></param>
    '/// <remarks></remarks>
    '/// <history>
    '/// </history>
    Private Sub Sub伝票当日データ_Set(ByVal dROW As DataRow, ByVal lngkyaku As Long)
        ' Current-period version of Sub伝票前日までデータ_Set: the same keys and branches, fed from the
        ' U_MEISAI columns.
        Dim objKeys(7) As Object
        Dim rowFind As DataRow

        objKeys(0) = 0
        objKeys(1) = lngkyaku
        objKeys(2) = 0
        objKeys(3) = 0
        objKeys(4) = 0
        objKeys(5) = 0
        objKeys(6) = 0
        objKeys(7) = 0

        rowFind = gdtbMain.Rows.Find(objKeys)
        If rowFind Is Nothing Then
            Call subMain_Insert_当伝票Total(dROW, lngkyaku)
        Else
            Call subMain_Update_当伝票Total(rowFind, dROW)
        End If
        If gintType = 2 Then

            objKeys(0) = 1
            objKeys(1) = lngkyaku
            objKeys(2) = CInt(dROW.Item("GDATE"))
            objKeys(3) = CInt(dROW.Item("GTENPO"))
            objKeys(4) = CInt(dROW.Item("GREGNO"))
            objKeys(5) = CInt(dROW.Item("GDENP"))
            If CInt(dROW.Item("GKUBN")) = 30 Then
                objKeys(6) = CInt(dROW.Item("GDKUBN"))
            Else
                objKeys(6) = CInt(dROW.Item("GKUBN"))

            End If
            objKeys(7) = 99999999

            rowFind = gdtbMain.Rows.Find(objKeys)
            If rowFind Is Nothing Then
                Call subMain_Insert_当伝票Denp(dROW, lngkyaku)
            Else
                Call subMain_Update_当伝票Denp(rowFind, dROW)
            End If

        End If
    End Sub


    '/// <summary>
    '/// gdtbMain　伝票当日　DataTable新規インサート
    '/// </summary>
    '/// <param name="Row"></param>
    '/// <remarks></remarks>
    '/// <history></history>
    Private Sub subMain_Insert_当伝票Total(ByVal Row As System.Data.DataRow, ByVal lngKyaku As Long)
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()
        dROW.Item("TYPE") = 1
        dROW.Item("KYAKUCD") = lngKyaku
        dROW.Item("SDATE") = CInt(Row.Item("GDATE"))
        dROW.Item("TENPO") = CInt(Row.Item("GTENPO"))       '店舗
        dROW.Item("REGNO") = CInt(Row.Item("GREGNO"))      '取引先
        dROW.Item("DENP") = CInt(Row.Item("GDENP"))      '伝票番号
        If CInt(Row.Item("GKUBN")) = 30 Then
            dROW.Item("KUBN") = CInt(Row.Item("GDKUBN"))
        Else
            dROW.Item("KUBN") = CInt(Row.Item("GKUBN"))
        End If
        dROW.Item("LINE") = 99999999

        subNewRow_Set(dROW, lngKyaku)
        subMain_Update_当伝票Total(dROW, dROW)
        gdtbMain.Rows.Add(dROW)

    End Sub


    '/// <summary>
    '/// gdtbMain　伝票当日　DataTable更新
    '/// </summary>
    '/// <param name="rowFind"></param>
    '/// <remarks></remarks>
    '/// <history></history>

    Private Sub subMain_Update_当伝票Total(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        ' Current-period sales and returns go into URI and payments into NYU; ZAN is then
        ' recomputed from all three totals.
        rowFind.Item("URI") = CDec(rowFind.Item("URI")) + CDec(ROW.Item("U_MEISAI_URI"))
        rowFind.Item("URI") = CDec(rowFind.Item("URI")) + CDec(ROW.Item("U_MEISAI_HENPIN"))
        rowFind.Item("NYU") = CDec(rowFind.Item("NYU")) + CDec(ROW.Item("U_MEISAI_NYUKIN"))

        rowFind.Item("ZAN") = CDec(rowFind.Item("ZENZAN")) + CDec(rowFind.Item("URI")) - CDec(rowFind.Item("NYU"))

    End Sub

    ''' <summary>
    ''' Current-period slip row plus an optional tax row, under the same rule as
    ''' subMain_Insert_前伝票Denp but reading U_MEISAI_TAX.
    ''' </summary>
    Private Sub subMain_Insert_当伝票Denp(ByVal ROW As System.Data.DataRow, ByVal lngKyaku As Long)
        Dim dRw As DataRow
        dRw = gdtbMain.NewRow()

        dRw("TYPE") = 1
        dRw("KYAKUCD") = lngKyaku
        dRw("SDATE") = CInt(ROW.Item("GDATE"))
        dRw("TENPO") = CInt(ROW.Item("GTENPO"))       '店舗
        dRw("REGNO") = CInt(ROW.Item("GREGNO"))      '取引先
        dRw("DENP") = CInt(ROW.Item("GDENP"))      '伝票番号
        If CInt(ROW.Item("GKUBN")) = 30 Then
            dRw("KUBN") = CInt(ROW.Item("GDKUBN"))
        Else
            dRw("KUBN") = CInt(ROW.Item("GKUBN"))
        End If

        dRw("LINE") = 99999999

        subNewRow_Set(dRw, lngKyaku)
        subMain_Update_当伝票Denp(dRw, ROW)

        gdtbMain.Rows.Add(dRw)

        If gblnItem Then
            If CDec(ROW.Item("U_MEISAI_TAX")) = 0 Then

            Else

                dRw = gdtbMain.NewRow()

                dRw("TYPE") = 1
                dRw("KYAKUCD") = lngKyaku
                dRw("SDATE") = CInt(ROW.Item("GDATE"))
                dRw("TENPO") = CInt(ROW.Item("GTENPO"))       '店舗
                dRw("REGNO") = CInt(ROW.Item("GREGNO"))      '取引先
                dRw("DENP") = CInt(ROW.Item("GDENP"))      '伝票番号
                If CInt(ROW.Item("GKUBN")) = 30 Then
                    dRw("KUBN") = CInt(ROW.Item("GDKUBN"))
                Else
                    dRw("KUBN") = CInt(ROW.Item("GKUBN"))
                End If
                dRw("LINE") = 99999998
                subNewRow_Set(dRw, lngKyaku)

                dRw.Item("KUBNNM") = Fnc区分名称(CInt(ROW.Item("GKUBN")), "")
                dRw.Item("JANNM") = "消費税等"
                dRw.Item("URKEI") = CDec(ROW.Item("U_MEISAI_TAX"))
                gdtbMain.Rows.Add(dRw)


            End If

        End If
    End Sub

    ''' <summary>
    ''' Current-period version of subMain_Update_前伝票Denp, reading the U_MEISAI columns; the notes
    ''' are also overwritten by the last row.
    ''' </summary>
    Private Sub subMain_Update_当伝票Denp(ByVal rowFind As DataRow, ByVal ROW As DataRow)
        Dim strNyuNM As String = ""
        rowFind("KUBNNM") = Fnc区分名称(CInt(ROW.Item("GKUBN")), strNyuNM)
        rowFind("NYUKINNM") = Fnc入金名称(CInt(ROW.Item("GDKUBN")))

        rowFind("URKEI") = CDec(rowFind("URKEI")) + CDec(ROW.Item("U_MEISAI_URI"))
        rowFind("URKEI") = CDec(rowFind("URKEI")) + CDec(ROW.Item("U_MEISAI_HENPIN"))
        rowFind("NYUKIN") = CDec(rowFind("NYUKIN")) + CDec(ROW.Item("U_MEISAI_NYUKIN"))

        rowFind("MEMO") = CStr(ROW.Item("U_MEISAI_BIKOU"))
        rowFind("MEMO1") = CStr(ROW.Item("U_MEISAI_BIKOU1"))

    End Sub

    '概要:gdtbMain 伝票前日までデータ追加処理
    '
    '引き数:drow As Datarow,

    '戻り値:なし
    '機能説明:
    '備考
    '/// <summary>
    '/// gdtbMain　伝票前日まで追加処理
    '/// </summary>
    '/// <param name="dRow"></param>
    '/// <remarks></remarks>
    '/// <history>
    '/// </history>
    Private Sub Sub伝票前残明細データ_Set(ByVal dROW As DataRow, ByVal lngKyaku As Long)
        ' An item row's key uses GKUBN directly and the item line number as LINE, so each line of
        ' a slip gets its own row, and the same line arriving again is added into that row.
        Dim objKeys(7) As Object
        Dim rowFind As DataRow

        objKeys(0) = 1
        objKeys(1) = lngKyaku
        objKeys(2) = CInt(dROW.Item("GDATE"))
        objKeys(3) = CInt(dROW.Item("GTENPO"))
        objKeys(4) = CInt(dROW.Item("GREGNO"))
        objKeys(5) = CInt(dROW.Item("GDENP"))
        objKeys(6) = CInt(dROW.Item("GKUBN"))
        objKeys(7) = CInt(dROW.Item("U_ZURTZM_GYO"))

        rowFind = gdtbMain.Rows.Find(objKeys)
        If rowFind Is Nothing Then
            Call subMain_Insert_伝票前残明細(dROW, lngKyaku)
        Else
            Call subMain_Update_伝票前残明細(rowFind, dROW)
        End If
    End Sub
    Private Sub subMain_Insert_伝票前残明細(ByVal Row As System.Data.DataRow, ByVal lngKyaku As Long)
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()
        dROW.Item("TYPE") = 1
        dROW.Item("KYAKUCD") = lngKyaku
        dROW.Item("SDATE") = CInt(Row.Item("GDATE"))
        dROW.Item("TENPO") = CInt(Row.Item("GTENPO"))       '店舗
        dROW.Item("REGNO") = CInt(Row.Item("GREGNO"))      '取引先
        dROW.Item("DENP") = CInt(Row.Item("GDENP"))      '伝票番号
        dROW.Item("KUBN") = CInt(Row.Item("GKUBN"))
        dROW.Item("LINE") = CInt(Row.Item("U_ZURTZM_GYO"))

        subNewRow_Set(dROW, lngKyaku)
        subMain_Update_伝票前残明細(dROW, Row)
        gdtbMain.Rows.Add(dROW)

    End Sub
    ''' <summary>
    ''' Fills an earlier-period item row: the kind name, the quantity, the sales amount and unit
    ''' figure chosen by tax setting, and a display name from the department or product master.
    ''' </summary>
    Private Sub subMain_Update_伝票前残明細(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        Dim lngJAN As Long
        Dim intBUMON As Integer
        Dim intTENPO As Integer
        Dim strNyuNM As String

        ' These assignments convert implicitly under Option Strict Off, so a DBNull in these
        ' columns throws here.
        lngJAN = ROW.Item("U_ZURTZM_JAN")
        intBUMON = ROW.Item("U_ZURTZM_BUMON")
        intTENPO = ROW.Item("GTENPO")
        strNyuNM = ""

        rowFind.Item("KUBNNM") = Fnc区分名称(CInt(ROW.Item("GKUBN")), strNyuNM)
        ' Fnc区分名称 either leaves strNyuNM empty or sets it to empty, so NYUKINNM receives an empty
        ' string here.
        rowFind.Item("NYUKINNM") = strNyuNM

        rowFind.Item("KOSU") = CDec(rowFind.Item("KOSU")) + CDec(ROW.Item("U_ZURTZM_KOSU"))


        ' With gintTAXType 0, tax kind 1 takes the tax-inclusive columns (URI, HENPIN, UKINS) and
        ' other kinds take the tax-excluded ones (URI_ZEINUKI, HENPIN_ZEINUKI, UKIN). Any other
        ' gintTAXType always takes the tax-excluded columns.
        If gintTAXType = 0 Then '従来
            If CInt(ROW.Item("U_ZURTZM_TAXKUBN")) = 1 Then    '内消費税
                rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_ZURTZM_URI"))
                rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_ZURTZM_HENPIN"))
                rowFind.Item("URKIN") = CDec(rowFind.Item("URKIN")) + CDec(ROW.Item("U_ZURTZM_UKINS"))

            Else
                rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_ZURTZM_URI_ZEINUKI"))
                rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_ZURTZM_HENPIN_ZEINUKI"))
                rowFind.Item("URKIN") = CDec(rowFind.Item("URKIN")) + CDec(ROW.Item("U_ZURTZM_UKIN"))

            End If

        Else    '外税枠外消費税
            rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_ZURTZM_URI_ZEINUKI"))
            rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_ZURTZM_HENPIN_ZEINUKI"))
            rowFind.Item("URKIN") = CDec(rowFind.Item("URKIN")) + CDec(ROW.Item("U_ZURTZM_UKIN"))

        End If

        ' A JAN of 0 marks a department-level line: the department code goes into JAN and the
        ' department name into JANNM. Otherwise the product name is looked up by company, store
        ' and JAN.
        If lngJAN = 0 Then

            rowFind.Item("JAN") = CLng(intBUMON)
            With gobjBumon
                .mintKaisya = gintIni会社
                .mintCd = intBUMON
                .fncBumon_Check()
                rowFind.Item("JANNM") = .mstrBumon_Name
            End With
        Else

            With gobjSyohn
                rowFind.Item("JAN") = lngJAN

                .mintKaisya = gintIni会社
                .mintTenpo = intTENPO
                .mlngCd = lngJAN
                .fncSyohn_Check()
                rowFind.Item("JANNM") = .mstrSyohn_Name
            End With

        End If

        ' Tax kind 1 adds "*" to the name whatever gintTAXType is, so a name "X" is shown as "X*".
        If CInt(ROW.Item("U_ZURTZM_TAXKUBN")) = 1 Then
            rowFind.Item("JANNM") = CStr(rowFind.Item("JANNM")) & "*"
        End If


    End Sub

    '概要:gdtbMain 伝票当日明細データ追加処理
    '
    '引き数:drow As Datarow,

    '戻り値:なし
    '機能説明:
    '備考
    '/// <summary>
    '/// gdtbMain　伝票当日明細追加処理
    '/// </summary>
    '/// <param name="dRow"></param>
    '/// <remarks></remarks>
    '/// <history>
    '/// </history>
    Private Sub Sub伝票当日明細データ_Set(ByVal dROW As DataRow, ByVal lngKyaku As Long)
        ' Current-period item key, built like Sub伝票前残明細データ_Set but using U_URTZM_GYO as the line.
        Dim objKeys(7) As Object
        Dim rowFind As DataRow

        objKeys(0) = 1
        objKeys(1) = lngKyaku
        objKeys(2) = CInt(dROW.Item("GDATE"))
        objKeys(3) = CInt(dROW.Item("GTENPO"))
        objKeys(4) = CInt(dROW.Item("GREGNO"))
        objKeys(5) = CInt(dROW.Item("GDENP"))
        objKeys(6) = CInt(dROW.Item("GKUBN"))
        objKeys(7) = CInt(dROW.Item("U_URTZM_GYO"))

        rowFind = gdtbMain.Rows.Find(objKeys)
        If rowFind Is Nothing Then
            Call subMain_Insert_伝票当日明細(dROW, lngKyaku)
        Else
            Call subMain_Update_伝票当日明細(rowFind, dROW)
        End If
    End Sub

    Private Sub subMain_Insert_伝票当日明細(ByVal Row As System.Data.DataRow, ByVal lngKyaku As Long)
        Dim dROW As DataRow

        dROW = gdtbMain.NewRow()
        dROW.Item("TYPE") = 1
        dROW.Item("KYAKUCD") = lngKyaku
        dROW.Item("SDATE") = CInt(Row.Item("GDATE"))
        dROW.Item("TENPO") = CInt(Row.Item("GTENPO"))       '店舗
        dROW.Item("REGNO") = CInt(Row.Item("GREGNO"))      '取引先
        dROW.Item("DENP") = CInt(Row.Item("GDENP"))      '伝票番号
        dROW.Item("KUBN") = CInt(Row.Item("GKUBN"))
        dROW.Item("LINE") = CInt(Row.Item("U_URTZM_GYO"))

        subNewRow_Set(dROW, lngKyaku)
        subMain_Update_伝票当日明細(dROW, Row)
        gdtbMain.Rows.Add(dROW)

    End Sub
    ''' <summary>
    ''' Current-period version of subMain_Update_伝票前残明細, reading the U_URTZM columns under the same
    ''' tax and name rules.
    ''' </summary>
    Private Sub subMain_Update_伝票当日明細(ByVal rowFind As DataRow, ByVal ROW As DataRow)

        Dim lngJAN As Long
        Dim intBUMON As Integer
        Dim intTENPO As Integer
        Dim strNyuNM As String

        lngJAN = ROW.Item("U_URTZM_JAN")
        intBUMON = ROW.Item("U_URTZM_BUMON")
        intTENPO = ROW.Item("GTENPO")
        strNyuNM = ""

        rowFind.Item("KUBNNM") = Fnc区分名称(CInt(ROW.Item("GKUBN")), strNyuNM)
        rowFind.Item("NYUKINNM") = strNyuNM

        rowFind.Item("KOSU") = CDec(rowFind.Item("KOSU")) + CDec(ROW.Item("U_URTZM_KOSU"))

        If gintTAXType = 0 Then    '従来
            If CInt(ROW.Item("U_URTZM_TAXKUBN")) = 1 Then   '内消費税
                rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_URTZM_URI"))
                rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_URTZM_HENPIN"))
                rowFind.Item("URKIN") = CDec(rowFind.Item("URKIN")) + CDec(ROW.Item("U_URTZM_UKINS"))

            Else
                rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_URTZM_URI_ZEINUKI"))
                rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_URTZM_HENPIN_ZEINUKI"))
                rowFind.Item("URKIN") = CDec(rowFind.Item("URKIN")) + CDec(ROW.Item("U_URTZM_UKIN"))

            End If

        Else    '外税枠外消費税

            rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_URTZM_URI_ZEINUKI"))
            rowFind.Item("URKEI") = CDec(rowFind.Item("URKEI")) + CDec(ROW.Item("U_URTZM_HENPIN_ZEINUKI"))
            rowFind.Item("URKIN") = CDec(rowFind.Item("URKIN")) + CDec(ROW.Item("U_URTZM_UKIN"))

        End If

        If lngJAN = 0 Then

            rowFind.Item("JAN") = CLng(intBUMON)
            With gobjBumon
                .mintKaisya = gintIni会社
                .mintCd = intBUMON
                .fncBumon_Check()
                rowFind.Item("JANNM") = .mstrBumon_Name
            End With
        Else

            With gobjSyohn
                rowFind.Item("JAN") = lngJAN

                .mintKaisya = gintIni会社
                .mintTenpo = intTENPO
                .mlngCd = lngJAN
                .fncSyohn_Check()
                rowFind.Item("JANNM") = .mstrSyohn_Name
            End With

        End If

        If CInt(ROW.Item("U_URTZM_TAXKUBN")) = 1 Then
            rowFind.Item("JANNM") = CStr(rowFind.Item("JANNM")) & "*"
        End If


    End Sub

    ''' <summary>
    ''' Kind 1 gives "売上" and 2 gives "返品"; 30 to 39 give "入金" and also set str入金NM to empty. Any
    ''' other kind returns an empty string and leaves str入金NM untouched.
    ''' </summary>
    Private Function Fnc区分名称(ByVal intKUBN As Integer, ByRef str入金NM As String) As String
        Dim strW区分名 As String = ""

        Select Case intKUBN
            Case 1
                strW区分名 = "売上"
            Case 2
                strW区分名 = "返品"
            Case 30, 31, 32, 33, 34, 35, 36, 37, 38, 39
                strW区分名 = "入金"
                str入金NM = ""


        End Select

        Return strW区分名
    End Function

    ''' <summary>
    ''' Looks up the payment kind's name in the name master (MAIN 2, SUB = the kind) and appends
    ''' "入金".
    ''' </summary>
    Private Function Fnc入金名称(ByVal intDKUBN As Integer) As String
        Dim strW区分名 As String = ""

        With gobjSname
            .mintKaisya = gintIni会社
            .mintMain = 2

            .mlngSub = intDKUBN
            .fncSname_Check()

            strW区分名 = .mstrSname_Name & "入金"
        End With

        Return strW区分名
    End Function

    ''' <summary>
    ''' Fetch run for 随時 (対象締日 88). For each selected customer it creates the total row, then
    ''' fetches the balance and current slips over the customer's start-to-end dates, and item lines
    ''' only when gblnItem is set; this path has no earlier-period slip fetch.
    ''' </summary>
    Private Sub subデータ取得処理実行_範囲()
        mintStepCo = 1

        Dim intI As Integer
        Dim lngKyaku As Long

        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End With

        With gFrmプリント範囲
            ' The progress maximum is the customer count: three customers give gKYAKU_Max 2 and a
            ' maximum of 3, and the loop shows 1 to 3.
            .CntFP.mcntFPintPbar(0) = gKYAKU_Max + 1
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
        End With

        ' Clears rows left from an earlier run; the columns and primary key stay.
        gdtbMain.Clear()

        For intI = 0 To gKYAKU_Max
            lngKyaku = gKYAKU_Item(intI).lngKYAKU

            '店コード０を作成
            Call subMain_Insert_New(lngKyaku)

            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = intI + 1
                .CntFP.cntsubFP_Disp(6)
            End With

            Call sub前残高取得範囲(intI)
            Call sub伝票当日取得範囲(intI)

            If gblnItem Then
                Call sub伝票当日明細取得範囲(intI)

            End If
        Next

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

        End With
    End Sub

    ''' <summary>
    ''' Balance fetch for the range path: the query form runs minimized, gets the customer's start
    ''' and end dates in slot 1 and the customer code in slot 4, and returns rows whose TOT1_KURI is
    ''' merged by Sub前残データ_Set範囲.
    ''' </summary>
    Private Sub sub前残高取得範囲(ByVal intI As Integer)
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        With gFrm買掛売掛明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = False
            .WindowState = FormWindowState.Minimized
            .gParaヒント(5).strHinto = " /* +INDEX(URTZT_idx_1) */ "
            Call sub買掛売掛明細_共通項目作成()
            '得意先コード
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateS
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE
            '集計
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = lngKyaku
            .gPara基本(4).lngTo = lngKyaku
            .gPara基本(4).intGroup = 0

            .gPara取得(11).blnGetFlag = True
            .gPara取得(11).intTotal41 = 1
            .gPara取得(12).blnGetFlag = True
            .gPara取得(12).intTotal41 = 1


            .gPara取得(41).blnGetFlag = True
            .gPara明細(1).blnGetFlag = True

            ' Runs the query modally; when it returns, gblnCancel reports cancel or failure and
            ' gudtOutTable_1 holds the result.
            .ShowDialog()
            ' On cancel only this fetch stops; the caller's loop goes on with the next step, and
            ' the run then shows no grid.
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub前残取得処理範囲_1(lngKyaku)
            Else
                Call subErr_Syori()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Merges every result row into the customer's total row; an empty result changes nothing.
    ''' </summary>
    Private Sub sub前残取得処理範囲_1(ByVal lngKyaku As Long)
        Dim intI As Integer

        Dim intMax As Integer
        Dim dRow As DataRow

        intMax = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count

        With gFrm買掛売掛明細
            If intMax <> 0 Then
                For intI = 0 To intMax - 1
                    dRow = .gudtOutTable_1.Rows.Item(intI)
                    Call Sub前残データ_Set範囲(dRow, lngKyaku)

                Next
            End If
        End With

    End Sub

    ''' <summary>
    ''' Current-slip fetch over the customer's start-to-end dates. With gintType 1 it groups by
    ''' customer only; otherwise it groups by six key slots in intGroup order 0 to 5, and the
    ''' resulting rows carry the GDATE to GKUBN values that Sub伝票当日データ_Set uses as slip keys when
    ''' gintType is 2.
    ''' </summary>
    Private Sub sub伝票当日取得範囲(ByVal intI As Integer)
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        '伝票データ処理
        With gFrm買掛売掛明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gParaヒント(5).strHinto = " /* +INDEX(URTZT_idx_1) */ "
            Call sub買掛売掛明細_共通項目作成()

            '得意先コード
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateS
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE
            '集計
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = lngKyaku
            .gPara基本(4).lngTo = lngKyaku
            If gintType = 1 Then         '随時
                .gPara基本(4).intGroup = 0

            Else

                .gPara基本(1).intGroup = 0               '得意先
                .gPara基本(2).intGroup = 1
                .gPara基本(9).intGroup = 2
                .gPara基本(6).intGroup = 3
                .gPara基本(5).intGroup = 4            '20120621
                .gPara基本(8).intGroup = 5

            End If

            .gPara取得(13).blnGetFlag = True
            .gPara明細(3).blnGetFlag = True

            .gPara明細(7).blnGetFlag = True
            .gPara明細(8).blnGetFlag = True

            .gPara明細(16).blnGetFlag = True
            .gPara明細(17).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票当日取得_1(lngKyaku)

            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub
    ''' <summary>
    ''' Item-line fetch for the range path: it groups by slots 1, 2, 9, 6, 5 and 10 and merges each
    ''' row through Sub伝票当日明細データ_Set.
    ''' </summary>
    Private Sub sub伝票当日明細取得範囲(ByVal intI As Integer)
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        '伝票データ処理
        With gFrm買掛売掛明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gParaヒント(4).strHinto = " /* +INDEX(URTZM_idx_1) */ "
            Call sub買掛売掛明細_共通項目作成()

            '得意先コード
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateS
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE
            '集計
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = lngKyaku
            .gPara基本(4).lngTo = lngKyaku

            .gPara基本(1).intGroup = 0               '得意先
            .gPara基本(2).intGroup = 1
            .gPara基本(9).intGroup = 2
            .gPara基本(6).intGroup = 3
            .gPara基本(5).intGroup = 4
            .gPara基本(10).intGroup = 5

            .gPara取得(14).blnGetFlag = True

            .gPara明細(3).blnGetFlag = True
            .gPara明細(7).blnGetFlag = True
            .gPara明細(9).blnGetFlag = True

            .gPara明細(10).blnGetFlag = True
            .gPara明細(11).blnGetFlag = True
            .gPara明細(12).blnGetFlag = True

            .gPara明細(18).blnGetFlag = True
            .gPara明細(21).blnGetFlag = True
            .gPara明細(22).blnGetFlag = True
            .gPara明細(23).blnGetFlag = True
            .gPara明細(24).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票当日明細取得_1(lngKyaku)
            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub

    ''' <summary>
    ''' Fetch run for a fixed closing day. Every query uses the customer's end date as both bounds,
    ''' and the order is balance, earlier slips, earlier items, current slips, current items. The
    ''' balance must come first because subMain_Update_前残 resets ZAN.
    ''' </summary>
    Private Sub subデータ取得処理実行_締日()
        mintStepCo = 1

        Dim intI As Integer
        Dim lngKyaku As Long

        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End With

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = gKYAKU_Max + 1
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
        End With

        gdtbMain.Clear()

        For intI = 0 To gKYAKU_Max
            lngKyaku = gKYAKU_Item(intI).lngKYAKU

            '店コード０を作成
            Call subMain_Insert_New(lngKyaku)

            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = intI + 1
                .CntFP.cntsubFP_Disp(6)
            End With

            Call sub前残高取得(intI)
            Call sub伝票前日まで取得(intI)
            If gblnItem Then
                Call sub伝票前日まで明細取得(intI)
            End If
            Call sub伝票当日取得(intI)
            If gblnItem Then
                Call sub伝票当日明細取得(intI)

            End If
        Next

        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

        End With
    End Sub

    ''' <summary>
    ''' Gets the date range of one year-month from gobj日付管理 and formats each yyyymmdd integer with
    ''' "0000/00/00" into "yyyy/mm/dd".
    ''' </summary>
    Private Sub subDate_get(ByVal intSouYyyyMm As Integer)
        With gobj日付管理

            .mint期首 = gint期首          '期首月
            .mint締日 = gint締日          '締日


            .mintStart年月度 = intSouYyyyMm			'開始年月取得
            .mintEnd年月度 = intSouYyyyMm				'開始年月取得

            .Fnc年月範囲取得()
            gdtmS_Date = Format(.mintStart月日付, "0000/00/00")
            gdtmE_Date = Format(.mintEnd月日付, "0000/00/00")

        End With
    End Sub

    ''' <summary>
    ''' Loads the stores in the range typed on the range form into gdtbMain; the parentheses pass
    ''' the text values rather than the properties.
    ''' </summary>
    Private Sub subMain_Table_Date_set()

        'DataTableの取得
        gobjTenpo.mintKAISYA = gintIni会社
        gobjTenpo.Fnc店舗をDataTableへ(gdtbMain, (gFrmプリント範囲.txt店舗From.Text), (gFrmプリント範囲.txt店舗To.Text))

    End Sub

    ''' <summary>
    ''' Balance fetch for the closing-day path: the end date is both bounds, only fetch option 11 is
    ''' on, and rows merge through Sub前残データ_Set.
    ''' </summary>
    Private Sub sub前残高取得(ByVal intI As Integer)
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        With gFrm買掛売掛明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = False
            .WindowState = FormWindowState.Minimized
            .gParaヒント(5).strHinto = " /* +INDEX(URTZT_idx_1) */ "
            Call sub買掛売掛明細_共通項目作成()
            '得意先コード
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateE
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE
            '集計
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = lngKyaku
            .gPara基本(4).lngTo = lngKyaku
            .gPara基本(4).intGroup = 0

            .gPara取得(11).blnGetFlag = True
            .gPara明細(1).blnGetFlag = True

            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub前残取得処理_1(lngKyaku)
            Else
                Call subErr_Syori()
                Exit Sub
            End If
        End With
    End Sub

    Private Sub sub前残取得処理_1(ByVal lngKyaku As Long)
        Dim intI As Integer

        Dim intMax As Integer
        Dim dRow As DataRow

        intMax = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count

        With gFrm買掛売掛明細
            If intMax <> 0 Then
                For intI = 0 To intMax - 1
                    dRow = .gudtOutTable_1.Rows.Item(intI)
                    Call Sub前残データ_Set(dRow, lngKyaku)

                Next
            End If
        End With

    End Sub

    ''' <summary>
    ''' Earlier-slip fetch for the closing-day path (fetch option 12), using the same grouping rule
    ''' by gintType as the current-slip fetch.
    ''' </summary>
    Private Sub sub伝票前日まで取得(ByVal intI As Integer)
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        '伝票データ処理
        With gFrm買掛売掛明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gParaヒント(5).strHinto = " /* +INDEX(URTZT_idx_1) */ "
            Call sub買掛売掛明細_共通項目作成()

            '得意先コード
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateE
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE
            '集計
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = lngKyaku
            .gPara基本(4).lngTo = lngKyaku
            If gintType = 1 Then         '随時
                .gPara基本(4).intGroup = 0

            Else

                .gPara基本(1).intGroup = 0               '得意先
                .gPara基本(2).intGroup = 1
                .gPara基本(9).intGroup = 2
                .gPara基本(6).intGroup = 3
                .gPara基本(5).intGroup = 4          '20120621
                .gPara基本(8).intGroup = 5

            End If


            .gPara取得(12).blnGetFlag = True

            .gPara明細(3).blnGetFlag = True

            .gPara明細(7).blnGetFlag = True
            .gPara明細(8).blnGetFlag = True

            .gPara明細(16).blnGetFlag = True
            .gPara明細(17).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True


            .ShowDialog()

            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票前日まで取得_1(lngKyaku)

            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub

    Private Sub sub伝票前日まで取得_1(ByVal lngkyaku As Long)
        Dim intI As Integer

        Dim intMax As Integer
        Dim dRow As DataRow

        intMax = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count

        With gFrm買掛売掛明細
            If intMax <> 0 Then
                For intI = 0 To intMax - 1
                    dRow = .gudtOutTable_1.Rows.Item(intI)
                    Call Sub伝票前日までデータ_Set(dRow, lngkyaku)

                Next
            End If
        End With

    End Sub


    ''' <summary>
    ''' Earlier item-line fetch (fetch option 15), grouped by slots 1, 2, 9, 6, 5 and 10; each row
    ''' becomes or updates one item row.
    ''' </summary>
    Private Sub sub伝票前日まで明細取得(ByVal intI As Integer)
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        '伝票データ処理
        With gFrm買掛売掛明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gParaヒント(4).strHinto = " /* +INDEX(URTZM_idx_1) */ "
            Call sub買掛売掛明細_共通項目作成()

            '得意先コード
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateE
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE
            '集計
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = lngKyaku
            .gPara基本(4).lngTo = lngKyaku

            .gPara基本(1).intGroup = 0               '得意先
            .gPara基本(2).intGroup = 1
            .gPara基本(9).intGroup = 2
            .gPara基本(6).intGroup = 3
            .gPara基本(5).intGroup = 4
            .gPara基本(10).intGroup = 5

            .gPara取得(15).blnGetFlag = True

            .gPara明細(3).blnGetFlag = True


            .gPara明細(7).blnGetFlag = True
            .gPara明細(9).blnGetFlag = True

            .gPara明細(10).blnGetFlag = True
            .gPara明細(11).blnGetFlag = True
            .gPara明細(12).blnGetFlag = True

            .gPara明細(18).blnGetFlag = True
            .gPara明細(21).blnGetFlag = True
            .gPara明細(22).blnGetFlag = True
            .gPara明細(23).blnGetFlag = True
            .gPara明細(24).blnGetFlag = True

            .ShowDialog()

            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票前日まで明細取得_1(lngKyaku)
            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub
    Private Sub sub伝票前日まで明細取得_1(ByVal lngkyaku As Long)
        Dim intI As Integer

        Dim intMax As Integer
        Dim dRow As DataRow

        intMax = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count

        With gFrm買掛売掛明細
            If intMax <> 0 Then
                For intI = 0 To intMax - 1
                    dRow = .gudtOutTable_1.Rows.Item(intI)
                    Call Sub伝票前残明細データ_Set(dRow, lngkyaku)

                Next
            End If
        End With

    End Sub


    ''' <summary>
    ''' Current-slip fetch for the closing-day path (fetch option 13), with rows merged through
    ''' Sub伝票当日データ_Set.
    ''' </summary>
    Private Sub sub伝票当日取得(ByVal intI As Integer)
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        '伝票データ処理
        With gFrm買掛売掛明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gParaヒント(5).strHinto = " /* +INDEX(URTZT_idx_1) */ "
            Call sub買掛売掛明細_共通項目作成()

            '得意先コード
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateE
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE
            '集計
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = lngKyaku
            .gPara基本(4).lngTo = lngKyaku
            If gintType = 1 Then         '随時
                .gPara基本(4).intGroup = 0

            Else

                .gPara基本(1).intGroup = 0               '得意先
                .gPara基本(2).intGroup = 1
                .gPara基本(9).intGroup = 2
                .gPara基本(6).intGroup = 3
                .gPara基本(5).intGroup = 4             '20120621
                .gPara基本(8).intGroup = 5

            End If


            .gPara取得(13).blnGetFlag = True

            .gPara明細(3).blnGetFlag = True

            .gPara明細(7).blnGetFlag = True
            .gPara明細(8).blnGetFlag = True

            .gPara明細(16).blnGetFlag = True
            .gPara明細(17).blnGetFlag = True
            .gPara明細(4).blnGetFlag = True

            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1

                Call sub伝票当日取得_1(lngKyaku)
            Else

                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub

    Private Sub sub伝票当日取得_1(ByVal lngkyaku As Long)
        Dim intI As Integer

        Dim intMax As Integer
        Dim dRow As DataRow

        intMax = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count

        With gFrm買掛売掛明細
            If intMax <> 0 Then
                For intI = 0 To intMax - 1
                    dRow = .gudtOutTable_1.Rows.Item(intI)
                    Call Sub伝票当日データ_Set(dRow, lngkyaku)

                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Current item-line fetch for the closing-day path (fetch option 14), with rows merged through
    ''' Sub伝票当日明細データ_Set.
    ''' </summary>
    Private Sub sub伝票当日明細取得(ByVal intI As Integer)
        Dim lngKyaku As Long

        lngKyaku = gKYAKU_Item(intI).lngKYAKU

        '伝票データ処理
        With gFrm買掛売掛明細
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gParaヒント(4).strHinto = " /* +INDEX(URTZM_idx_1) */ "
            Call sub買掛売掛明細_共通項目作成()

            '得意先コード
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gKYAKU_Item(intI).intSime_DateE
            .gPara基本(1).lngTo = gKYAKU_Item(intI).intSime_DateE
            '集計
            .gPara基本(4).blnWhereFlag = True
            .gPara基本(4).lngFrom = lngKyaku
            .gPara基本(4).lngTo = lngKyaku

            .gPara基本(1).intGroup = 0               '得意先
            .gPara基本(2).intGroup = 1
            .gPara基本(9).intGroup = 2
            .gPara基本(6).intGroup = 3
            .gPara基本(5).intGroup = 4
            .gPara基本(10).intGroup = 5
            .gPara取得(14).blnGetFlag = True

            .gPara明細(3).blnGetFlag = True
            .gPara明細(7).blnGetFlag = True
            .gPara明細(9).blnGetFlag = True

            .gPara明細(10).blnGetFlag = True
            .gPara明細(11).blnGetFlag = True
            .gPara明細(12).blnGetFlag = True
            .gPara明細(18).blnGetFlag = True
            .gPara明細(21).blnGetFlag = True
            .gPara明細(22).blnGetFlag = True
            .gPara明細(23).blnGetFlag = True
            .gPara明細(24).blnGetFlag = True

            .ShowDialog()
            If .gblnCancel = False Then
                mdecRec_Cnt = 1
                Call sub伝票当日明細取得_1(lngKyaku)
            Else
                Call subErr_Syori()
                Exit Sub
            End If

        End With

    End Sub

    Private Sub sub伝票当日明細取得_1(ByVal lngkyaku As Long)
        Dim intI As Integer

        Dim intMax As Integer
        Dim dRow As DataRow

        intMax = gFrm買掛売掛明細.gudtOutTable_1.Rows.Count

        With gFrm買掛売掛明細
            If intMax <> 0 Then
                For intI = 0 To intMax - 1
                    dRow = .gudtOutTable_1.Rows.Item(intI)
                    Call Sub伝票当日明細データ_Set(dRow, lngkyaku)

                Next
            End If
        End With

    End Sub


    ''' <summary>
    ''' Resets the progress bar and message, and sets mdecRec_Cnt to 0 and mblnErr.
    ''' </summary>
    Private Sub subErr_Syori()
        ' The calling fetch returns after this call, but the customer loop goes on. mblnErr then
        ' makes sub問合せ実行処理 force mdecRec_Cnt to 0, so the run ends without showing the grid.
        MsgBox("エラーが発生しましたので、処理を中止してください。")
        mdecRec_Cnt = 0
        mblnErr = True
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

        End With
    End Sub

    ''' <summary>
    ''' Runs when the range form appears. Ticking rbn1_1 with the change handlers already active
    ''' runs Rbn1Chg, which switches off and disables the detail check box; the date fields are then
    ''' computed from the default year-month and 対象締日.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲
            .rbn1_1.Checked = True
            Call Sub日付設定処理()
            .txt店舗From.Focus()
        End With

    End Sub

    ''' <summary>
    ''' Handles the range form's function keys. The change handlers are blocked while a key is
    ''' handled, and the status line and progress bar are reset first.
    ''' </summary>
    Public Sub gFrmプリント範囲_Out(ByVal e As Integer)

        Dim frmRptPrint As mFrmRptPrint

        frmRptPrint = New mFrmRptPrint

        mblnFrmChg_Cancel = True

        Dim frm設定 As FrmMT0910_設定


        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            Select Case e
                ' Opens the settings dialog, then redraws the function keys after it closes.
                Case C_F設定
                    frm設定 = New FrmMT0910_設定

                    frm設定.ShowDialog()

                    frm設定 = Nothing

                    .CntFP.cntsubFP_Disp(1)


                Case C_F終了
                    mblnFrmChg_Cancel = True

                    glngIni担当者 = .glngIni担当者
                    ' Closing the range form returns its ShowDialog in FrmMT0910_Shown, which closes
                    ' this form; closing it here, inside the modal loop, leaves Mono's main loop running.
                    .Close()
                Case C_F中止
                    mblnFrmChg_Cancel = True

                Case C_F実行

                    ' F12 checks the input and picks the customers, runs the fetch, and opens the
                    ' carry-over grid only when the run counted data; otherwise message 15 goes to
                    ' the status line.
                    If Fnc実行条件チェック() = True Then
                        Call sub問合せ実行処理()
                        If mdecRec_Cnt > 0 Then
                            ' The grid form shows gdtbTotal, and its own Out event, handled by
                            ' Frm売掛繰越_out, performs the carry-over.
                            gFrm売掛繰越.dgv1.DataSource = gdtbTotal
                            gFrm売掛繰越.ShowDialog()
                        Else
                            With gobjCommDB
                                If .FncGET_MSG(15, 15) = True Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        End If
                    End If


            End Select

            ' Both flags are cleared after every key, whichever branch ran.
            .mblnChk_Cancel = False
            mblnFrmChg_Cancel = False
        End With
    End Sub

    ''' <summary>
    ''' No field code triggers any action on text entry.
    ''' </summary>
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Select Case e
            Case C_レポートF
        End Select

    End Sub

    ''' <summary>
    ''' Runs when a range-form field loses focus. It acts only when mblnChk_Cancel is False, and
    ''' always clears that flag afterwards.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        Dim intW検索 As Integer

        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If


        With gFrmプリント範囲
            If .mblnChk_Cancel = False Then

                Select Case e
                    ' Leaving the year-month field recomputes the date range and moves the focus
                    ' to 対象締日.
                    Case C_年月F
                        Call Sub日付設定処理()
                        gFrmプリント範囲.txtレポートFrom.Focus()

                    Case C_レポートF             '締日
                        ' The text converts implicitly, so non-numeric text throws here.
                        intW検索 = .txtレポートFrom.Text
                        ' The first test accepts 1 to 28, and 88 and 99 are the
                        ' only other values allowed. Example: 15, 88 and 99 pass; 0, 29 and 31 are
                        ' rejected.
                        If (intW検索 > 0 And intW検索 < 29) Or intW検索 = 88 Or intW検索 = 99 Then
                            Call Sub日付設定処理()

                            ' 88 ticks chk1_1, which through Chk1Chg opens the customer range, and
                            ' sends the focus to the start date. Other days untick it, which
                            ' resets the range to every customer, and send the focus to the end
                            ' date.
                            If intW検索 = 88 Then
                                .chk1_1.Checked = True
                                .txt日付From.Focus()
                            Else
                                .chk1_1.Checked = False
                                .txt日付To.Focus()
                            End If

                        Else
                            MsgBox("締日は、１－２８＆８８(随時)＆９９(月末)で指定してください。")
                            .txtレポートFrom.Focus()
                        End If

                End Select

            End If

            .mblnChk_Cancel = False
        End With

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

        ' Skipped while set-up code is changing controls.
        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If


        With gFrmプリント範囲
            Select Case e
                Case 1
                    ' 得意先 mode (rbn1_1) switches the detail check box off and disables it, so
                    ' gblnItem is always False with gintType 1.
                    If .rbn1_1.Checked = True Then
                        .chk2_1.Checked = False
                        .chk2_1.Enabled = False
                    Else
                        .chk2_1.Enabled = True
                    End If

                Case 2
                Case 3
                Case 4
                Case 5

            End Select
        End With
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If


        With gFrmプリント範囲
            Select Case e

                Case 1
                Case 2
                Case 3
                Case 4
                Case 5
            End Select
        End With

    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If

        Select Case e

            Case 4
            Case 5

            Case 1
            Case 2
            Case 3
        End Select

    End Sub
    ''' <summary>
    ''' Skipped while set-up code is changing controls; only the customer check box has an effect.
    ''' </summary>
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If

        Select Case e

            Case C_チェック1 '得意先チェック

                With gFrmプリント範囲
                    If .chk1_1.Checked = False Then
                        ' When unticked, the range is reset to 0 through 9999999999999, which
                        ' covers every code up to 13 digits, and locked; Fnc実行条件チェック reads these
                        ' texts with CLng.
                        .txt得意先From.Text = "0"
                        .txt得意先From.Enabled = False
                        .txt得意先To.Text = "9999999999999"
                        .txt得意先To.Enabled = False
                    Else
                        .txt得意先From.Enabled = True
                        .txt得意先To.Enabled = True
                        .txt得意先From.Focus()
                    End If
                End With

            Case C_チェック2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

        If mblnFrmChg_Cancel = True Then
            Exit Sub
        End If

        Select Case e

            Case C_チェック1 '得意先チェック


            Case C_チェック2

                '部門合計

            Case 3
            Case 4
            Case 5
        End Select
    End Sub


    ''' <summary>
    ''' Recomputes the date fields from the year-month and 対象締日 fields: 88 lets the range form
    ''' compute a start-to-end range, while any other value fixes one closing date.
    ''' </summary>
    Private Sub Sub日付設定処理()
        Dim intYYYYMM As Integer
        Dim intW検索 As Integer


        With gFrmプリント範囲
            ' "yyyy/mm" loses its slash and converts implicitly to a yyyymm Integer.
            intYYYYMM = Replace(.txt年月From.Text, "/", "")
            intW検索 = .txtレポートFrom.Text

            ' For 88 the to-month is set equal to the from-month, the start-date controls appear,
            ' and the date manager gets the week start, fiscal-year start and closing day before
            ' the range form computes both dates.
            If intW検索 = 88 Then
                .txt年月To.Text = .txt年月From.Text
                .txt日付From.Visible = True
                .cbo日付From.Visible = True

                gobj日付管理.mint週開始 = gintIni週開始曜日
                gobj日付管理.mint期首 = gint期首
                gobj日付管理.mint締日 = gint締日

                .subSYyyyMm_To_SDate()
                .subEYyyyMm_To_EDate()

            Else
                ' For a fixed closing day only the end date is set, and the start-date controls
                ' are hidden, although sub範囲日付を取得する still reads the start-date text.
                Call subTxT日付To_Set(intW検索)
                .txt日付From.Visible = False
                .cbo日付From.Visible = False
            End If

        End With

    End Sub

    ''' <summary>
    ''' Sets the end date to the closing day within the selected month; 99 means the month's last
    ''' day.
    ''' </summary>
    Private Sub subTxT日付To_Set(ByVal intDD As Integer)
        Dim dtmFromYYYYMM As Date
        Dim intYYYYMM As Integer
        Dim intEnd As Integer

        intYYYYMM = Replace(gFrmプリント範囲.txt年月From.Text, "/", "")
        ' intYYYYMM * 100 + 1 is the first day of the month as yyyymmdd, turned into a Date only
        ' to ask for the month's length.
        dtmFromYYYYMM = Format(intYYYYMM * 100 + 1, "0000/00/00")

        ' DaysInMonth gives 28 to 31 and covers leap years, so 99 always lands on the real last
        ' day.
        intEnd = System.DateTime.DaysInMonth(dtmFromYYYYMM.Year, dtmFromYYYYMM.Month)

        With gFrmプリント範囲
            If intDD = 99 Then
                .txt日付To.Text = Format(intYYYYMM * 100 + intEnd, "0000/00/00")
            Else
                ' Days 1 to 28 are used as they are, so 15 gives yyyy/mm/15. Sub日付設定処理 sends 88
                ' down its other branch, so it never arrives here.
                .txt日付To.Text = Format(intYYYYMM * 100 + intDD, "0000/00/00")
            End If

        End With
    End Sub

    ''' <summary>
    ''' Sets the run globals from the range form and builds the customer list. It returns False on a
    ''' range-form error, on a failed customer query or when no customer is in range.
    ''' </summary>
    Private Function Fnc実行条件チェック() As Boolean
        Dim lngTotal As Long

        Dim lngCCDFrom As Long
        Dim lngCCDTo As Long

        Fnc実行条件チェック = True


        ' CLng of the customer range; while chk1_1 is unticked, Chk1Chg keeps numeric defaults in
        ' these boxes.
        lngCCDFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
        lngCCDTo = CLng(gFrmプリント範囲.txt得意先To.Text)
        ' 88 sets gblnFree, which sends sub問合せ実行処理 down the range path and makes every customer
        ' qualify in sub対象得意先条件取得.
        If CInt(gFrmプリント範囲.txtレポートFrom.Text) = 88 Then   '随時請求の場合
            gblnFree = True
        Else
            gblnFree = False
        End If

        ' gintType 1 (rbn1_1) keeps only customer totals; 2 also builds slip rows.
        If gFrmプリント範囲.rbn1_1.Checked = True Then
            gintType = 1
        Else
            gintType = 2
        End If

        ' Always False when gintType is 1, because Rbn1Chg disables and unticks this check box.
        gblnItem = gFrmプリント範囲.chk2_1.Checked

        If gFrmプリント範囲.mblnERR_On = True Then
            Fnc実行条件チェック = False
            Exit Function
        End If


        With gobjKMF

            .mintKaisya = gintIni会社
                '顧客マスタの検索(売掛先)
                If .Fnc顧客売掛範囲取得_CCD(dtbKYAKU, lngCCDFrom, lngCCDTo, 0, 99) = True Then

                    ' With no customer in range, message 15 goes to the status line and the run
                    ' stops before any query.
                    lngTotal = dtbKYAKU.Rows.Count

                    If lngTotal = 0 Then

                        mdecRec_Cnt = 0
                        Fnc実行条件チェック = False

                        With gobjCommDB
                            If .FncGET_MSG(15, 15) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With

                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                     Else
                        Call sub対象得意先条件取得(lngTotal)
                    End If
                Else
                    Fnc実行条件チェック = False
                End If
        End With

    End Function

    ''' <summary>
    ''' Walks the customers found in range and keeps those whose closing day matches, giving each
    ''' kept customer its dates and its own slip number in gKYAKU_Item.
    ''' </summary>
    Private Sub sub対象得意先条件取得(ByVal intMax As Integer)
        Dim intI As Integer
        Dim intW該当 As Integer
        Dim intW検索 As Integer
        Dim intD As Integer

        intW検索 = gFrmプリント範囲.txtレポートFrom.Text
        ' gintMyDENP is taken once per run and used for every own-store carry-over record in
        ' Fnc自店繰越_明細.
        gobjCommDB.pfcGetUriitzSEQ_999()
        gintMyDENP = gobjCommDB.mintUritzSEQ_999

        Dim dRow As DataRow

        'メッセージの表示
        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End With

        ' The progress maximum here is the row count minus 1, matching the loop values 0 to intMax
        ' − 1.
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intMax - 1
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
        gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
        gFrmプリント範囲.CntFP.Refresh()


        intD = -1
        For intI = 0 To intMax - 1

            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intI
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

            dRow = dtbKYAKU.Rows.Item(intI)

            With gobjKMF
                .sub顧客_Clear_All()

                .mudtKMF(0).mintKAISYA = gintIni会社
                .mudtKMF(0).mlngCD = dRow.Item("TOKUI")


                If gblnFree = True Then
                    intW該当 = 1
                Else
                    intW該当 = .Fnc締日のチェック(intW検索)
                End If


                If intW該当 Then
                    intD = intD + 1
                    ' The array grows by one element for each matching customer, keeping the
                    ' earlier entries.
                    ReDim Preserve gKYAKU_Item(intD)

                    gKYAKU_Item(intD).lngKYAKU = dRow.Item("TOKUI")
                    Call sub範囲日付を取得する(intW該当, intD)
                    gobjCommDB.pfcGetUriitzSEQ_999()
                    ' Each customer gets its own slip number, which Fnc店舗０繰越 writes into the other
                    ' stores' records.
                    gKYAKU_Item(intD).intDENP = gobjCommDB.mintUritzSEQ_999
                End If

            End With
        Next

        ' The last used index, or -1 when nothing matched. For example, 5 customers in range with
        ' 2 matching give 1. When it is -1 the fetch loops do not run, mdecRec_Cnt stays at -1,
        ' and gFrmプリント範囲_Out shows message 15 instead of the grid.
        gKYAKU_Max = intD                 '//変更

        mdecRec_Cnt = gKYAKU_Max

        gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        gFrmプリント範囲.CntFP.Refresh()

    End Sub

    ''' <summary>
    ''' Copies the start and end date texts, with the slashes removed, into customer intJ as
    ''' yyyymmdd integers.
    ''' </summary>
    Private Sub sub範囲日付を取得する(ByVal intNo As Integer, ByVal intJ As Integer)
        Dim intS検索 As Integer
        Dim intE検索 As Integer

        intS検索 = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
        intE検索 = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
        gKYAKU_Item(intJ).intSime_DateS = intS検索
        gKYAKU_Item(intJ).intSime_DateE = intE検索
    End Sub

    ''' <summary>
    ''' Runs the carry-over from the grid form, reports the outcome, writes a log line on success,
    ''' and closes the grid form, which returns its ShowDialog in gFrmプリント範囲_Out.
    ''' </summary>
    Public Sub Frm売掛繰越_out(ByVal e As Integer)
        Dim intTenpoFrom As Integer
        Dim intTenpoTo As Integer

        ' When the store To box is disabled, the range is the single From store; sub店舗範囲の取得 and
        ' Fnc売掛更新以後データ削除 follow the same rule.
        intTenpoFrom = CInt(gFrmプリント範囲.txt店舗From.Text)
        If gFrmプリント範囲.txt店舗From.Enabled = False Then
            intTenpoTo = CInt(gFrmプリント範囲.txt店舗From.Text)
        Else
            intTenpoTo = CInt(gFrmプリント範囲.txt店舗To.Text)
        End If

        If Fnc売掛繰越_実行() = True Then

            With gFrmプリント範囲

                MsgBox("売掛繰越は正常終了しました。")
                ' The log line records the store range, 対象締日, date, customer range and the
                ' operator shown in header slot 8.
                gobjCommDB.psbログ出力(gstrPGMID & _
                            ", 売掛繰越実行 " & _
                            ",店舗範囲 : " & Format(intTenpoFrom, "####0") & " ～ " & Format(intTenpoTo, "####0") & _
                            " ,対象締日 : " & .txtレポートFrom.Text & _
                            " ,締日 : " & .txt日付From.Text & _
                            " ,得意先範囲 : " & Format(CLng(.txt得意先From.Text), "######0") & " ～ " & Format(CLng(.txt得意先To.Text), "######0") & _
                            " ,担当者 : " & Format(CInt(gFrmプリント範囲.CntHP.mcntHP_NAME(8)), "############0"))
            End With
        Else

            MsgBox("売掛繰越は失敗しました。")
        End If
        gFrm売掛繰越.Close()

    End Sub
    ''' <summary>
    ''' Writes the carry-over for every selected customer on one transaction and returns False at
    ''' the first customer that fails.
    ''' </summary>
    Public Function Fnc売掛繰越_実行() As Boolean
        Dim intI As Integer
        Dim lngKyaku As Long

        Fnc売掛繰越_実行 = True

        Call sub店舗範囲の取得()

        ' The transaction is begun on mcnnMate and handed to gobjURTZ, which performs the deletes
        ' and writes below.
        gobjURTZ.mtrnOracle = mcnnMate.BeginTransaction

        '画面表示用のデータ作成後、実行処理を開始

        With gFrm売掛繰越
            If gobjCommDB.FncGET_MSG(38, 38) = True Then
                .CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            .CntFP.cntsubFP_Disp(5)

            '処理件数の表示
            .CntFP.mcntFPintPbar(0) = gKYAKU_Max + 1
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            ' Row counter that Fnc自店繰越_明細 increments for each own-store record.
            gintMyGyo = 0
            For intI = 0 To gKYAKU_Max
                .CntFP.mcntFPintPbar(1) = intI + 1
                .CntFP.cntsubFP_Disp(6)

                '処理を通すお客様１顧客

                lngKyaku = gKYAKU_Item(intI).lngKYAKU


                '売掛更新以後データ削除
                If Fnc売掛更新以後データ削除(lngKyaku) = True Then
                    ' Each customer goes through three steps in order: deleting the data after the
                    ' date, carrying over the other stores, then carrying over the own store. The
                    ' first False stops the loop.
                    If Fnc店舗０繰越(intI, lngKyaku) = True Then
                        If Fnc自店繰越(lngKyaku) = True Then
                        Else
                            Fnc売掛繰越_実行 = False
                            Exit For
                        End If
                    Else
                        Fnc売掛繰越_実行 = False
                        Exit For
                    End If
                Else
                    Fnc売掛繰越_実行 = False
                    Exit For
                End If

            Next

            ' The commit happens only when every customer succeeded.
            If Fnc売掛繰越_実行 = True Then
                gobjURTZ.mtrnOracle.Commit()
            End If

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            '処理件数の表示
            .CntFP.mcntFPintPbar(0) = 0
            .CntFP.cntsubFP_Disp(6)

        End With

    End Function

    ''' <summary>
    ''' Builds gTenpo_Item from the stores in the form's range, leaving out the own store, for
    ''' Fnc店舗０繰越.
    ''' </summary>
    Private Sub sub店舗範囲の取得()
        Dim intI As Integer
        Dim intJ As Integer
        Dim intTenpoFrom As Integer
        Dim intTenpoTo As Integer
        Dim intTenpoNo As Integer

        Dim strSQL As String
        Dim rowData As DataRow


        intTenpoFrom = CInt(gFrmプリント範囲.txt店舗From.Text)
        If gFrmプリント範囲.txt店舗From.Enabled = False Then
            intTenpoTo = CInt(gFrmプリント範囲.txt店舗From.Text)
        Else
            intTenpoTo = CInt(gFrmプリント範囲.txt店舗To.Text)
        End If


        gdtbTenpo.Clear()
        strSQL = ""
        ' The SQL is built from the company and the two store numbers, which are all Integers
        ' here, so only digits go into the text.
        strSQL = strSQL & " SELECT " _
                        & " A.CD AS TENPOCD" _
                 & " FROM TENPO A "

        strSQL = strSQL _
                        & "  WHERE  A.KAISYA = " & gintIni会社

        strSQL = strSQL _
                        & "    AND  A.CD BETWEEN " & intTenpoFrom & " AND " & intTenpoTo

        gobjTenpo.pfcSQL_DataTable_EXEC(strSQL, gdtbTenpo)

        intJ = -1
        For intI = 0 To gdtbTenpo.Rows.Count - 1
            rowData = gdtbTenpo.Rows.Item(intI)

            intTenpoNo = CInt(rowData.Item("TENPOCD"))

            ' The own store is left out, because Fnc自店繰越 writes it. A range of 1 to 5 with own
            ' store 3 gives stores 1, 2, 4 and 5 and gTenpo_Max 3.
            If intTenpoNo <> gintIni店舗 Then
                intJ = intJ + 1

                ReDim Preserve gTenpo_Item(intJ)
                gTenpo_Item(intJ).intTenpo = intTenpoNo
            End If
        Next
        ' -1 when no other store is in range, in which case the loop in Fnc店舗０繰越 does not run.
        gTenpo_Max = intJ
    End Sub

    ''' <summary>
    ''' Asks gobjURTZ to delete one customer's data after the start date within the store range; a
    ''' False from it becomes the return value.
    ''' </summary>
    Private Function Fnc売掛更新以後データ削除(ByVal lngKYAKU As Long) As Boolean
        Dim intW検索 As Integer
        Dim intTenpoFrom As Integer
        Dim intTenpoTo As Integer

        Fnc売掛更新以後データ削除 = True

        intW検索 = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")

        intTenpoFrom = CInt(gFrmプリント範囲.txt店舗From.Text)
        If gFrmプリント範囲.txt店舗From.Enabled = False Then
            intTenpoTo = CInt(gFrmプリント範囲.txt店舗From.Text)
        Else
            intTenpoTo = CInt(gFrmプリント範囲.txt店舗To.Text)
        End If

        With gobjURTZ
            .mintKaisya = gintIni会社

            If .Fnc売掛更新以後データ削除(intTenpoFrom, intTenpoTo, lngKYAKU, intW検索) = True Then

            Else
                Fnc売掛更新以後データ削除 = False

            End If

        End With

    End Function

    ''' <summary>
    ''' Writes one record per store in gTenpo_Item for the customer, using work slot intJ + 1 and
    ''' the customer's own slip number. Only key fields, the operator details and DKUBN 100 are set
    ''' here.
    ''' </summary>
    Private Function Fnc店舗０繰越(ByVal intI As Integer, ByVal lngKYAKU As Long) As Boolean
        Dim intJ As Integer
        Dim intW検索 As Integer

        Fnc店舗０繰越 = True


        intW検索 = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")

        For intJ = 0 To gTenpo_Max

            With gobjURTZ

                .subURTZT_Work_clear(intJ + 1)

                .mintKaisya = gintIni会社
                .mudtKey.intS_DATE = intW検索
                .mudtKey.intTENPO = gTenpo_Item(intJ).intTenpo
                .mudtKey.intKUBN = 0                            '//INS 20060206
                .mudtKey.lngKYAKU = lngKYAKU
                .mudtKey.lngCCD = lngKYAKU
                .mudtKey.intDDATE = intW検索
                .mudtKey.intDENP = gKYAKU_Item(intI).intDENP

                .mudtT(intJ + 1).intDKUBN = 100

                .mlngTANTO = CInt(gFrmプリント範囲.CntHP.mcntHP_NAME(8))
                .mintTNMTNO = gintIni端末
                .mstrPGMID = gstrPGMID




                ' A failing store makes the result False, but the loop still goes on through the
                ' remaining stores.
                If .Fnc売掛繰越(intJ + 1) = True Then
                Else
                    Fnc店舗０繰越 = False

                End If
            End With
        Next
    End Function


    ''' <summary>
    ''' Carries the customer's balance into the own store. A customer missing from gdtbTotal returns
    ''' True and nothing is written.
    ''' </summary>
    Private Function Fnc自店繰越(ByVal lngKYAKU As Long) As Boolean
        Dim rowFind As DataRow
        Dim objKeys(0) As Object

        Fnc自店繰越 = True


        objKeys(0) = lngKYAKU
        rowFind = gdtbTotal.Rows.Find(objKeys)
        If rowFind Is Nothing Then
            Exit Function
        End If

        If Fnc自店繰越_明細(rowFind, lngKYAKU) = True Then
        Else
            Fnc自店繰越 = False

        End If
    End Function

    ''' <summary>
    ''' Writes a single own-store record in work slot 1, with the run's shared slip number and the
    ''' customer's ZAN from gdtbTotal as the amount.
    ''' </summary>
    Private Function Fnc自店繰越_明細(ByVal rowFind As DataRow, ByVal lngKYAKU As Long) As Boolean
        Dim intW検索 As Integer

        Fnc自店繰越_明細 = True

        intW検索 = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")

        With gobjURTZ

            .subURTZT_Work_clear(1)

            .mintKaisya = gintIni会社
            .mudtKey.intS_DATE = intW検索
            .mudtKey.intTENPO = gintIni店舗
            .mudtKey.intKUBN = 0            '//INS 20060206
            .mudtKey.lngKYAKU = lngKYAKU
            .mudtKey.lngCCD = lngKYAKU
            .mudtKey.intDDATE = intW検索
            .mudtKey.intDENP = gintMyDENP

            .mlngTANTO = CInt(gFrmプリント範囲.CntHP.mcntHP_NAME(8))
            .mintTNMTNO = gintIni端末
            .mstrPGMID = gstrPGMID

            .mudtT(1).intDKUBN = 100

            ' CLng rounds ZAN to a whole number, with halves going to the even neighbour, so
            ' 1200.5 becomes 1200.
            .mudtT(1).DecDATA1 = CLng(rowFind.Item("ZAN"))

            .mlngTANTO = CInt(gFrmプリント範囲.CntHP.mcntHP_NAME(8))
            .mintTNMTNO = gintIni端末
            .mstrPGMID = gstrPGMID

            gintMyGyo = gintMyGyo + 1

            If .Fnc売掛繰越(1) = True Then

            Else
                Fnc自店繰越_明細 = False
            End If

        End With


    End Function


    ''' <summary>
    ''' Sets what every query shares: hint slot 4 and, when the store field is in use, a store
    ''' filter in slot 2. It runs after the caller's own hint settings, so hint slot 4 always ends
    ''' with the value set here.
    ''' </summary>
    Private Sub sub買掛売掛明細_共通項目作成()

        With gFrm買掛売掛明細

            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

            If gudt項目Data(C_店舗).mintFlag = 1 Then
                ' 99999 means the store range is taken from the form; any other value fixes both
                ' bounds to that store.
                If gintIni処理店舗 = 99999 Then
                    .gPara基本(2).blnWhereFlag = True
                    .gPara基本(2).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                    .gPara基本(2).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                Else
                    .gPara基本(2).blnWhereFlag = True
                    .gPara基本(2).lngFrom = gintIni処理店舗
                    .gPara基本(2).lngTo = gintIni処理店舗
                End If
            End If


        End With

    End Sub

    ''' <summary>
    ''' Runs the fetch path chosen by gblnFree, sorts gdtbMain into print order, builds gdtbTotal
    ''' and appends an end marker row.
    ''' </summary>
    Private Sub sub問合せ実行処理()
        Dim dtbwork As DataTable
        Dim rowData As DataRow


        ' The sort order puts each customer's TYPE 0 total first, then its slips by date, store,
        ' register, slip number and kind, with item lines before the tax row (99999998) and the
        ' slip row (99999999).
        Dim str順 As String = " KYAKUCD,TYPE,SDATE,TENPO,REGNO,DENP,KUBN,LINE  "

        mblnErr = False
        If gblnFree = True Then
            Call subデータ取得処理実行_範囲()
        Else
            Call subデータ取得処理実行_締日()

        End If
        ' A fetch error during the run cancels any count that a later successful fetch set.
        If mblnErr Then mdecRec_Cnt = 0

        Dim DV As DataView = gdtbMain.DefaultView
        ' Clone copies the columns and the primary key without the rows, so Find still works on
        ' the replacement table.
        dtbwork = gdtbMain.Clone()
        DV.Sort = str順 'ソート

        For Each drv As DataRowView In DV
            dtbwork.ImportRow(drv.Row)
        Next

        'データテーブル削除して差し替え
        gdtbMain.Clear()
        gdtbMain = dtbwork

        ' Totals are built before the marker row below is added, so the marker never reaches
        ' gdtbTotal.
        Call subgdtbMain_To_gdtbTotal()
        'EOF処理（キーマスタ次ページがある場合、対象）
        rowData = gdtbMain.NewRow()
        rowData.Item("TYPE") = 0
        ' The end marker uses the largest 13-digit code and is added after sorting, so it is the
        ' last row of gdtbMain.
        rowData.Item("KYAKUCD") = 9999999999999
        rowData.Item("SDATE") = 0
        rowData.Item("TENPO") = 0
        rowData.Item("REGNO") = 0
        rowData.Item("DENP") = 0
        rowData.Item("KUBN") = 0
        rowData.Item("LINE") = 0


        gdtbMain.Rows.Add(rowData)

        With gFrmプリント範囲
            ' With nothing counted, message 15 pops up, the focus returns to the first usable
            ' field, and the progress bar resets.
            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                If .txt店舗From.Enabled = True Then
                    .txt店舗From.Focus()
                Else

                    .txt日付From.Focus()

                End If
                .CntFP.mcntFPintPbar(1) = 0
                .CntFP.cntsubFP_Disp(6)

            End If
        End With

    End Sub

    ''' <summary>
    ''' Copies each TYPE 0 total row into gdtbTotal and adds KURI. It reads the sorted table, so the
    ''' totals come out in customer order.
    ''' </summary>
    Private Sub subgdtbMain_To_gdtbTotal()
        Dim dRow As DataRow
        Dim dRowMain As DataRow
        Dim i As Integer

        gdtbTotal.Clear()
        For i = 0 To gdtbMain.Rows.Count - 1
            dRowMain = gdtbMain.Rows.Item(i)
            If CInt(dRowMain.Item("TYPE")) = 0 Then
                dRow = gdtbTotal.NewRow

                dRow("KYAKUCD") = CLng(dRowMain.Item("KYAKUCD"))
                dRow("KYAKUNM") = CStr(dRowMain.Item("KYAKUNM"))
                dRow("ZENZAN") = CDec(dRowMain.Item("ZENZAN"))
                dRow("NYU") = CDec(dRowMain.Item("NYU"))
                ' KURI is the balance left after payments, before this period's sales: ZENZAN 1000
                ' and NYU 300 give 700, and URI 500 then brings ZAN to 1200.
                dRow("KURI") = CDec(dRowMain.Item("ZENZAN")) - CDec(dRowMain.Item("NYU"))
                dRow("URI") = CDec(dRowMain.Item("URI"))
                dRow("ZAN") = CDec(dRowMain.Item("ZAN"))
                dRow("SEIKYSEQ") = CDec(dRowMain.Item("SEIKYSEQ"))
                gdtbTotal.Rows.Add(dRow)
            End If
        Next
    End Sub


End Class
