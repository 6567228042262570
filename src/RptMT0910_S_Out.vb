''' <summary>
''' Builds an invoice-style report from the rows of gdtbMain. A row whose TYPE is 0 starts a
''' customer's invoice: it carries the summary amounts and forces a page break. Every other row
''' becomes a numbered detail line. DataInitialize sets layout options and the fixed fields once.
''' FetchData then walks gdtbMain by the index mintI, filling fields from the row, from the gobjKMF
''' customer lookup and from the company block, and drives the gcntFP progress display.
''' PageHeader_Format and Detail_Format run after a row is fetched and read the state it leaves in
''' mRow_Main, mintI and mintNo.
''' </summary>
Public Class RptMT0910_S_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Index of the next gdtbMain row FetchData reads. It only grows, and the data ends once it
    ''' passes mintDitailMax - 1.
    ''' </summary>
    Dim mintI As Integer = 0
    Dim mintGyo As Integer                     '行
    Dim mintDataMax As Integer                 '現在のデーターテーブル数
    ''' <summary>
    ''' Computed when the report object is constructed, so gdtbMain must already hold its rows
    ''' before New is called. FetchData reads indices 0 to mintDitailMax - 1: with 5 rows this value
    ''' is 4 and rows 0 to 3 are read. It is also the maximum of the progress display.
    ''' </summary>
    Dim mintDitailMax As Integer = gdtbMain.Rows.Count - 1
    Dim mintMaxPage As Integer                 '現在迄の最大ページ数（請求書単位）
    Dim mintPage As Integer                    '印刷したページ数（請求書単位）
    Dim mbln1LinePrint As Boolean              '１項目印刷Ｆｌｇ
    ''' <summary>
    ''' Row last loaded by FetchData. PageHeader_Format reads its KYAKUCD, so it always refers to
    ''' the record being laid out.
    ''' </summary>
    Dim mRow_Main As DataRow
    Dim mintCnt As Integer = 0
    ''' <summary>
    ''' Running line number within one invoice. It is reset to 0 at each TYPE 0 row and raised by 1
    ''' for each other row, so the first line under a header prints as 1.
    ''' </summary>
    Dim mintNo As Integer = 0
    'ページヘッダーに印字する内容を取得するために必要
    Dim lngKyaku_CD As Long                              'セットしたい変数名（顧客単位）
    ''' <summary>
    ''' Invoice sequence number shown in the page header. It is fetched again only when KYAKUCD
    ''' changes, so all pages of one customer show the same number.
    ''' </summary>
    Dim lngKyaku_SEQ As Long                              'セットしたい変数名（顧客単位）
    ''' <summary>
    ''' Page count within the current customer. It is cleared when the customer changes and raised
    ''' once per page header, so a customer's second page shows 2.
    ''' </summary>
    Dim intSEQCount As Integer

    ''' <summary>
    ''' Runs once before any data is fetched. It sizes the amount column, registers the fields, sets
    ''' up the bank-transfer block and fills the fields that stay the same for the whole run.
    ''' </summary>
    Private Sub RptMT0910_S_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        ' When gintURKIN_Disp is 0, the KIN column, its label and its two rule lines are hidden
        ' and txtJANNM grows from 1.732 to 2.188 (0.456 wider). Any other value shows the column
        ' at the narrower description width.
        If gintURKIN_Disp = 0 Then
            linHKIN.Visible = False
            linDKIN.Visible = False
            lblKIN.Visible = False
            txtKIN.Visible = False
            txtJANNM.Width = 2.188
        Else
            linHKIN.Visible = True
            linDKIN.Visible = True
            lblKIN.Visible = True
            txtKIN.Visible = True
            txtJANNM.Width = 1.732
        End If


        ' Each name must be added here before any Me.Fields(name) lookup in FetchData, Sub自社表示 or
        ' the assignments further down in this method.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("SEIKYSEQ")
        Me.Fields.Add("YMD")
        Me.Fields.Add("KYAKU_CD")
        Me.Fields.Add("KYAKU_KEY")
        Me.Fields.Add("K_ZIPCD")
        Me.Fields.Add("K_ADDR1")
        Me.Fields.Add("K_ADDR2")
        Me.Fields.Add("K_ADDR3")
        Me.Fields.Add("K_NM")
        Me.Fields.Add("K_TEL")
        Me.Fields.Add("ZENZAN")
        Me.Fields.Add("NYU")
        Me.Fields.Add("KURI")
        Me.Fields.Add("URI")
        Me.Fields.Add("ZAN")
        Me.Fields.Add("NO")
        Me.Fields.Add("SDATE")
        Me.Fields.Add("KUBNNM")
        Me.Fields.Add("DENP")
        Me.Fields.Add("JANNM")
        Me.Fields.Add("KOSU")
        Me.Fields.Add("URKIN")
        Me.Fields.Add("URKEI")
        Me.Fields.Add("NM")
        Me.Fields.Add("ADDR1")
        Me.Fields.Add("ADDR2")
        Me.Fields.Add("TEL")
        Me.Fields.Add("FAX")
        Me.Fields.Add("ZIP")
        
        Me.Fields.Add("SEIKYU_DATE")

        Me.Fields.Add("KYAKU_CD")
        Me.Fields.Add("KIN")

        ' Bank-transfer block. 0 hides it, 1 shows the bank name and account, and 2 also shows the
        ' account holder name. Any other value matches no case and leaves the labels as the layout
        ' set them.
        Select Case gintFBANK_DispType
            Case 0
                lblFurikomi.Visible = False
                lblFBANK.Visible = False
                lblFKOUZA.Visible = False
                lblFNAME.Visible = False
            Case 1
                Me.lblFBANK.Text = gstrBank_name
                Me.lblFKOUZA.Text = gstrKOUZA
                lblFurikomi.Visible = True
                lblFBANK.Visible = True
                lblFKOUZA.Visible = True
                lblFNAME.Visible = False
            Case 2
                Me.lblFBANK.Text = gstrBank_name
                Me.lblFKOUZA.Text = gstrKOUZA
                Me.lblFNAME.Text = gstrKOUZA_NAME
                lblFurikomi.Visible = True
                lblFBANK.Visible = True
                lblFKOUZA.Visible = True
                lblFNAME.Visible = True
        End Select

        ' These are the per-run counters. mintI is not reset here; it starts at 0 only through its
        ' field initializer.
        mintCnt = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True
        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The print sequence is printed as a plain integer with no separators. SEQ, DATE and YMD
        ' take Now once, at initialization, so every page of the run shows the same stamp.
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        Me.Fields("YMD").Value = Format(Now, "yyyy年MM月dd日")


        'プレビューウィンドウの中の移動ボタンとスクロールフレームをセットする処理
        gcntFP.mcntFPintPbar(0) = mintDitailMax


    End Sub

    ''' <summary>
    ''' Called by the report engine once per record. It loads gdtbMain row mintI into mRow_Main,
    ''' fills the fields for that row, advances mintI and reports progress. The data ends only when
    ''' EOF is set to True by the check at the top.
    ''' </summary>
    Private Sub RptMT0910_S_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        ' Since mintDitailMax is Count - 1, this ends the data as soon as mintI reaches Count - 1.
        If mintI > mintDitailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        mRow_Main = gdtbMain.Rows(mintI)

        'ページの改頁処理
        Detail.NewPage = DataDynamics.ActiveReports.NewPage.None
        ' NewPage is first reset to None for every row, so a break set for one header row does not
        ' carry over to the rows after it. A TYPE 0 row then forces a break before itself, except
        ' the first row (mintI = 0), and restarts the line numbering.
        If mintI > 0 Then
            If CInt(mRow_Main("TYPE")) = 0 Then
                Detail.NewPage = DataDynamics.ActiveReports.NewPage.Before
                mintNo = 0
            End If
        End If

        ' Customer master lookup: the company and customer code are set on element 0 of mudtKMF
        ' before fnc顧客_get is called. When it returns False, the address fields keep only their
        ' prefixes, so no address from an earlier customer stays on the page.
        With gobjKMF
            .mudtKMF(0).mintKAISYA = gintIni会社
            .mudtKMF(0).mlngCD = mRow_Main("KYAKUCD")
            If .fnc顧客_get Then
                Me.Fields("K_ZIPCD").Value = "〒" & .mudtKMF(0).mstrZIPCD
                Me.Fields("K_ADDR1").Value = .mudtKMF(0).mstrADDR1
                Me.Fields("K_ADDR2").Value = .mudtKMF(0).mstrADDR2
                Me.Fields("K_ADDR3").Value = .mudtKMF(0).mstrADDR3
                Me.Fields("K_TEL").Value = "TEL." & .mudtKMF(0).mstrTEL
            Else

                Me.Fields("K_ZIPCD").Value = "〒"
                Me.Fields("K_ADDR1").Value = ""
                Me.Fields("K_ADDR2").Value = ""
                Me.Fields("K_ADDR3").Value = ""
                Me.Fields("K_TEL").Value = "TEL."

            End If
        End With
        ' KYAKU_CD and KYAKU_KEY both get the code with no separators; for example, 1234 prints as
        ' 1234.
        Me.Fields("KYAKU_CD").Value = Format(mRow_Main("KYAKUCD"), "############0")
        Me.Fields("KYAKU_KEY").Value = Format(mRow_Main("KYAKUCD"), "############0")
        ' The full-width space and 様 are appended even when KYAKUNM is empty.
        Me.Fields("K_NM").Value = mRow_Main("KYAKUNM").ToString & "　様"

        ' Summary amounts are set only on TYPE 0 rows; on other rows these fields keep the values
        ' of the last header row. The carry-over is the previous balance less payments: ZENZAN
        ' 50000 and NYU 30000 give 20,000.
        If CInt(mRow_Main("TYPE")) = 0 Then
            Me.Fields("ZENZAN").Value = Format(mRow_Main("ZENZAN"), "###,###,##0")
            Me.Fields("NYU").Value = Format(mRow_Main("NYU"), "###,###,##0")
            Me.Fields("KURI").Value = Format(CDec(mRow_Main("ZENZAN")) - CDec(mRow_Main("NYU")), "###,###,##0")
            Me.Fields("URI").Value = Format(mRow_Main("URI"), "###,###,##0")
            Me.Fields("ZAN").Value = "\" & Format(mRow_Main("ZAN"), "###,###,##0")
            ' gintSEIKYU_DATE is formatted digit by digit: an eight-digit value is split into
            ' groups of four, two and two digits, with 年, 月 and 日 placed after them.
            Me.Fields("SEIKYU_DATE").Value = Format(gintSEIKYU_DATE, "0000年00月00日")
        End If

        ' A TYPE 0 row still passes through as a record, but its detail line is hidden, so it only
        ' feeds the header fields and the page break.
        If CInt(mRow_Main("TYPE")) = 0 Then
            Detail.Visible = False
        Else
            Detail.Visible = True
            ' NO shows mintNo as counted since the last TYPE 0 row, so numbering restarts at 1 for
            ' each invoice.
            mintNo = mintNo + 1
            Me.Fields("NO").Value = Format(mintNo, "##0")
            Me.Fields("SDATE").Value = Format(mRow_Main("SDATE"), "0000/00/00")
            Me.Fields("KUBNNM").Value = mRow_Main("KUBNNM")
            Me.Fields("DENP").Value = Format(mRow_Main("DENP"), "#######0")
            ' The amount fields are cleared first because each branch below sets only some of
            ' them. Without this, a payment line would still show the quantity and amounts of the
            ' line printed before it.
            Me.Fields("URKEI").Value = ""
            Me.Fields("KOSU").Value = ""
            Me.Fields("URKIN").Value = ""
            Me.Fields("URKEI").Value = ""
            Me.Fields("KIN").Value = ""
            ' A payment row shows NYUKINNM as its description and the payment negated in the URKEI
            ' column: NYUKIN 3000 prints as -3,000. CInt limits NYUKIN to the Integer range.
            If CStr(mRow_Main("KUBNNM")) = "入金" Then
                Me.Fields("JANNM").Value = CStr(mRow_Main("NYUKINNM"))
                Me.Fields("URKEI").Value = Format(CInt(mRow_Main("NYUKIN")) * -1, "###,###,##0")
            Else
                If CInt(mRow_Main("LINE")) = 99999999 Then
                    Me.Fields("JANNM").Value = "売 掛 計"
                    Me.Fields("URKEI").Value = Format(mRow_Main("URKEI"), "###,###,##0")
                Else
                    ' Item row: the URKIN field is filled from the row's URKEI column and the KIN
                    ' field from the row's URKIN column. KOSU and KIN use formats with no trailing
                    ' 0, so a zero value prints as blank.
                    Me.Fields("JANNM").Value = mRow_Main("JANNM")
                    Me.Fields("KOSU").Value = Format(mRow_Main("KOSU"), "###,###,###")
                    Me.Fields("URKIN").Value = Format(mRow_Main("URKEI"), "###,###,##0")
                    Me.Fields("KIN").Value = Format(mRow_Main("URKIN"), "#,###")
                End If
            End If
        End If

        '自社情報の表示
        Call Sub自社表示()

        ' mintI advances only after all fields are set, and Sub自社表示 above runs for every row.
        ' Detail_Format runs after this and sees the advanced value, which is why it tests mintI >
        ' mintDitailMax - 1 to detect the last row.
        mintI = mintI + 1

        'ページの改頁処理
        If mintI > mintDitailMax - 1 Then
            ' When the rows are used up, EOF stays False, so this last row is printed, and the
            ' next call ends the data at the check at the top.
            eArgs.EOF = False

        Else
            ' mcntFPintPbar(1) holds the rows done, measured against the maximum set in
            ' DataInitialize, and cntsubFP_Disp(6) refreshes the display. This step is skipped for
            ' the last row.
            gcntFP.mcntFPintPbar(1) = mintI
            gcntFP.cntsubFP_Disp(6)
            eArgs.EOF = False
        End If

    End Sub

    ''' <summary>
    ''' Adds a bookmark for every detail record, labelled with the customer code and name currently
    ''' in the header text boxes, for example (お客様番号：1234) followed by the name with 様.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Dim strBookMark As String
        strBookMark = "(" & "お客様番号：" & Me.txtKYAKU_CD.Text & ")" & Me.txtK_NM.Text
        Me.Detail.AddBookmark(strBookMark)
        ' mintCnt counts formatted detail records. It goes back to 0 once the running line number
        ' reaches 22 while rows remain.
        mintCnt = mintCnt + 1
        If mintI > mintDitailMax - 1 Then
            If mintCnt < 23 Then

            End If
        Else
            ' Once mintNo reaches 22, every further record sets mintCnt back to 0 after its
            ' increment. This continues until a TYPE 0 row resets mintNo.
            If mintNo >= 22 Then
                mintCnt = 0
            End If
        End If

    End Sub

    Private Sub PageHeader_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.AfterPrint
    End Sub

    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint
    End Sub

    ''' <summary>
    ''' Runs for each page header and reads mRow_Main, the row FetchData loaded last. A new invoice
    ''' sequence number is obtained only when that row's KYAKUCD differs from the code kept in
    ''' lngKyaku_CD.
    ''' </summary>
    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format
        'ヘッダーに印刷する請求書通番号を取得するための処理


        If CLng(mRow_Main("KYAKUCD")) <> lngKyaku_CD Then


            ' pfcGetSeikySEQ_999 is called for its effect, and its result is read afterwards from
            ' mintSeikySEQ_999, so these two steps must stay in this order.
            gobjCommDB.pfcGetSeikySEQ_999()

            lngKyaku_SEQ = gobjCommDB.mintSeikySEQ_999
            lngKyaku_CD = mRow_Main("KYAKUCD")

            ' Zeroing here lets the increment below number the first page of the new customer as
            ' 1.
            intSEQCount = 0


        End If

        ' #0 prints the number without separators, and 0 still prints as 0.
        Me.txtSEIKYSEQ.Text = Format(lngKyaku_SEQ, "#0")

        intSEQCount = intSEQCount + 1

        Me.txtSEQCount.Text = Format(intSEQCount, "0")

    End Sub


    ''' <summary>
    ''' Fills the company block in the page footer. A bitmap under SYSTEM_DIR\INI takes precedence,
    ''' then a JPEG with the same base name. Only when neither file exists are the text fields shown
    ''' and filled from gobjSystm.mudtSYSTM(0).
    ''' </summary>
    Private Sub Sub自社表示()

        Dim strFileName_Bmp As String
        Dim strFileName_Jpg As String
        Dim fsBmp As System.IO.FileStream
        Dim fsJpg As System.IO.FileStream

        With gobjCommDB
            strFileName_Bmp = .mstrSYSTEM_DIR & "\INI\自社Image.bmp"
            strFileName_Jpg = .mstrSYSTEM_DIR & "\INI\自社Image.Jpg"
        End With


        ' The picture and the five text fields are toggled against each other, so only one form of
        ' the company block is visible at a time. Visibility is reset on every call.
        If System.IO.File.Exists(strFileName_Bmp) Then
            Me.Image.Visible = True
            Me.txtZIP.Visible = False
            Me.txtADDR1.Visible = False
            Me.txtNM.Visible = False
            Me.txtTEL.Visible = False
            Me.txtFAX.Visible = False
            fsBmp = New System.IO.FileStream(strFileName_Bmp, IO.FileMode.Open, IO.FileAccess.Read)
            ' Image.FromStream needs its stream for as long as the image is in use, so a copy is
            ' shown, and the image read and its stream are closed.
            Using img As System.Drawing.Image = System.Drawing.Image.FromStream(fsBmp)
                Me.Image.Image = New System.Drawing.Bitmap(img)
            End Using
            fsBmp.Close()
            fsBmp = Nothing
        ElseIf System.IO.File.Exists(strFileName_Jpg) Then
            Me.Image.Visible = True
            Me.txtZIP.Visible = False
            Me.txtADDR1.Visible = False
            Me.txtNM.Visible = False
            Me.txtTEL.Visible = False
            Me.txtFAX.Visible = False
            fsJpg = New System.IO.FileStream(strFileName_Jpg, IO.FileMode.Open, IO.FileAccess.Read)
            ' The same rule as the bitmap branch applies: a copy is shown, and the stream is closed.
            Using img As System.Drawing.Image = System.Drawing.Image.FromStream(fsJpg)
                Me.Image.Image = New System.Drawing.Bitmap(img)
            End Using
            fsJpg.Close()
            fsJpg = Nothing
        Else
            Me.Image.Visible = False
            Me.txtZIP.Visible = True
            Me.txtADDR1.Visible = True
            Me.txtNM.Visible = True
            Me.txtTEL.Visible = True
            Me.txtFAX.Visible = True
            ' ADDR1 joins the trimmed first and second address lines with nothing between them.
            Me.Fields("ZIP").Value = "〒 " & gobjSystm.mudtSYSTM(0).mstrZIPCD
            Me.Fields("ADDR1").Value = gobjSystm.mudtSYSTM(0).mstrADDR1.Trim & gobjSystm.mudtSYSTM(0).mstrADDR2.Trim
            Me.Fields("NM").Value = gobjSystm.mudtSYSTM(0).mstrNM.Trim
            Me.Fields("TEL").Value = "TEL " & gobjSystm.mudtSYSTM(0).mstrTEL
            Me.Fields("FAX").Value = "FAX " & gobjSystm.mudtSYSTM(0).mstrFAX
        End If

    End Sub

#Region "ActiveReports Designer generated code"
    ''' <summary>
    ''' Section references. WithEvents lets the Handles clauses above attach to the PageHeader and
    ''' Detail events.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    ''' <summary>
    ''' Control references, each assigned by position in InitializeReport; this class only reads or
    ''' changes the ones it names.
    ''' </summary>
    Private Label7 As DataDynamics.ActiveReports.Label
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private Line4 As DataDynamics.ActiveReports.Line
    Private txtSEIKYSEQ As DataDynamics.ActiveReports.TextBox
    Private Label18 As DataDynamics.ActiveReports.Label
    Private Label20 As DataDynamics.ActiveReports.Label
    Private Label23 As DataDynamics.ActiveReports.Label
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private Label24 As DataDynamics.ActiveReports.Label
    Private Label25 As DataDynamics.ActiveReports.Label
    Private Label26 As DataDynamics.ActiveReports.Label
    Private TextBox4 As DataDynamics.ActiveReports.TextBox
    Private txtSEQCount As DataDynamics.ActiveReports.TextBox
    Private TextBox6 As DataDynamics.ActiveReports.TextBox
    Private Line77 As DataDynamics.ActiveReports.Line
    Private Line11 As DataDynamics.ActiveReports.Line
    Private txtK_ADDR3 As DataDynamics.ActiveReports.TextBox
    Private Line12 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    Private Line9 As DataDynamics.ActiveReports.Line
    Private Line8 As DataDynamics.ActiveReports.Line
    Private Line7 As DataDynamics.ActiveReports.Line
    Private Line6 As DataDynamics.ActiveReports.Line
    Private Line5 As DataDynamics.ActiveReports.Line
    Private Line3 As DataDynamics.ActiveReports.Line
    Private Line2 As DataDynamics.ActiveReports.Line
    Private Line As DataDynamics.ActiveReports.Line
    Private Label22 As DataDynamics.ActiveReports.Label
    Private Label21 As DataDynamics.ActiveReports.Label
    Private Label11 As DataDynamics.ActiveReports.Label
    Private Label10 As DataDynamics.ActiveReports.Label
    Private Label9 As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label
    Private Label As DataDynamics.ActiveReports.Label
    Private txtZAN As DataDynamics.ActiveReports.TextBox
    Private txtURI As DataDynamics.ActiveReports.TextBox
    Private txtKURI As DataDynamics.ActiveReports.TextBox
    Private txtNYU As DataDynamics.ActiveReports.TextBox
    Private txtZENZAN As DataDynamics.ActiveReports.TextBox
    Private Label41 As DataDynamics.ActiveReports.Label
    Private txtK_TEL As DataDynamics.ActiveReports.TextBox
    Private txtK_NM As DataDynamics.ActiveReports.TextBox
    Private txtK_ADDR2 As DataDynamics.ActiveReports.TextBox
    Private txtK_ADDR1 As DataDynamics.ActiveReports.TextBox
    Private Label40 As DataDynamics.ActiveReports.Label
    Private Line76 As DataDynamics.ActiveReports.Line
    Private Line75 As DataDynamics.ActiveReports.Line
    Private Line74 As DataDynamics.ActiveReports.Line
    Private Line73 As DataDynamics.ActiveReports.Line
    Private Label39 As DataDynamics.ActiveReports.Label
    Private Label38 As DataDynamics.ActiveReports.Label
    Private Line72 As DataDynamics.ActiveReports.Line
    Private Line71 As DataDynamics.ActiveReports.Line
    Private Line70 As DataDynamics.ActiveReports.Line
    Private Line69 As DataDynamics.ActiveReports.Line
    Private Line68 As DataDynamics.ActiveReports.Line
    Private Line67 As DataDynamics.ActiveReports.Line
    Private Line66 As DataDynamics.ActiveReports.Line
    Private Line65 As DataDynamics.ActiveReports.Line
    Private Label37 As DataDynamics.ActiveReports.Label
    Private Label36 As DataDynamics.ActiveReports.Label
    Private Label35 As DataDynamics.ActiveReports.Label
    Private Line64 As DataDynamics.ActiveReports.Line
    Private Line63 As DataDynamics.ActiveReports.Line
    Private Line62 As DataDynamics.ActiveReports.Line
    Private Line61 As DataDynamics.ActiveReports.Line
    Private Line60 As DataDynamics.ActiveReports.Line
    Private Line59 As DataDynamics.ActiveReports.Line
    Private Line58 As DataDynamics.ActiveReports.Line
    Private Line57 As DataDynamics.ActiveReports.Line
    Private txtK_ZIPCD As DataDynamics.ActiveReports.TextBox
    Private Label33 As DataDynamics.ActiveReports.Label
    Private Label32 As DataDynamics.ActiveReports.Label
    Private Label31 As DataDynamics.ActiveReports.Label
    Private Label30 As DataDynamics.ActiveReports.Label
    Private Label29 As DataDynamics.ActiveReports.Label
    Private Label19 As DataDynamics.ActiveReports.Label
    Private txtKYAKU_CD As DataDynamics.ActiveReports.TextBox
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label1 As DataDynamics.ActiveReports.Label
    Private TextBox5 As DataDynamics.ActiveReports.TextBox
    Private lblFurikomi As DataDynamics.ActiveReports.Label
    Private lblFBANK As DataDynamics.ActiveReports.Label
    Private lblFKOUZA As DataDynamics.ActiveReports.Label
    Private lblFNAME As DataDynamics.ActiveReports.Label
    Private lblKIN As DataDynamics.ActiveReports.Label
    Private linHKIN As DataDynamics.ActiveReports.Line
    Private txtURKEI As DataDynamics.ActiveReports.TextBox
    Private txtURKIN As DataDynamics.ActiveReports.TextBox
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private txtJANNM As DataDynamics.ActiveReports.TextBox
    Private txtDENP As DataDynamics.ActiveReports.TextBox
    Private txtKUBNNM As DataDynamics.ActiveReports.TextBox
    Private txtSDATE As DataDynamics.ActiveReports.TextBox
    Private txtNO As DataDynamics.ActiveReports.TextBox
    Private Line26 As DataDynamics.ActiveReports.Line
    Private Line13 As DataDynamics.ActiveReports.Line
    Private Line14 As DataDynamics.ActiveReports.Line
    Private Line15 As DataDynamics.ActiveReports.Line
    Private Line16 As DataDynamics.ActiveReports.Line
    Private Line17 As DataDynamics.ActiveReports.Line
    Private Line18 As DataDynamics.ActiveReports.Line
    Private Line19 As DataDynamics.ActiveReports.Line
    Private Line20 As DataDynamics.ActiveReports.Line
    Private Line21 As DataDynamics.ActiveReports.Line
    Private txtKIN As DataDynamics.ActiveReports.TextBox
    Private linDKIN As DataDynamics.ActiveReports.Line
    Private txtNM As DataDynamics.ActiveReports.TextBox
    Private txtADDR1 As DataDynamics.ActiveReports.TextBox
    Private txtADDR2 As DataDynamics.ActiveReports.TextBox
    Private txtTEL As DataDynamics.ActiveReports.TextBox
    Private txtFAX As DataDynamics.ActiveReports.TextBox
    Private txtZIP As DataDynamics.ActiveReports.TextBox
    Private Image As DataDynamics.ActiveReports.Picture

    ''' <summary>
    ''' Field initializers, including mintDitailMax, run after MyBase.New and before
    ''' InitializeReport loads the layout.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    Public Sub InitializeReport()
        ' The layout is read from the embedded resource MT0910.RptMT0910_S_Out.rpx. Every cast
        ' below picks a control by its position within its section, so reordering controls in that
        ' layout breaks a cast or binds the wrong control.
        Me.LoadLayout(Me.GetType, "MT0910.RptMT0910_S_Out.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        Me.Label7 = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        Me.TextBox = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.Line4 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Line)
        Me.txtSEIKYSEQ = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.Label18 = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        Me.Label20 = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.Label)
        Me.Label23 = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.Label)
        Me.TextBox2 = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.TextBox3 = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.Label24 = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.Label)
        Me.Label25 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label26 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        Me.TextBox4 = CType(Me.PageHeader.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQCount = CType(Me.PageHeader.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.TextBox6 = CType(Me.PageHeader.Controls(14), DataDynamics.ActiveReports.TextBox)
        ' GroupHeader1 holds the customer address, the summary amounts, the column headings and
        ' the bank-transfer labels set up in DataInitialize.
        Me.Line77 = CType(Me.GroupHeader1.Controls(0), DataDynamics.ActiveReports.Line)
        Me.Line11 = CType(Me.GroupHeader1.Controls(1), DataDynamics.ActiveReports.Line)
        Me.txtK_ADDR3 = CType(Me.GroupHeader1.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.Line12 = CType(Me.GroupHeader1.Controls(3), DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(Me.GroupHeader1.Controls(4), DataDynamics.ActiveReports.Line)
        Me.Line9 = CType(Me.GroupHeader1.Controls(5), DataDynamics.ActiveReports.Line)
        Me.Line8 = CType(Me.GroupHeader1.Controls(6), DataDynamics.ActiveReports.Line)
        Me.Line7 = CType(Me.GroupHeader1.Controls(7), DataDynamics.ActiveReports.Line)
        Me.Line6 = CType(Me.GroupHeader1.Controls(8), DataDynamics.ActiveReports.Line)
        Me.Line5 = CType(Me.GroupHeader1.Controls(9), DataDynamics.ActiveReports.Line)
        Me.Line3 = CType(Me.GroupHeader1.Controls(10), DataDynamics.ActiveReports.Line)
        Me.Line2 = CType(Me.GroupHeader1.Controls(11), DataDynamics.ActiveReports.Line)
        Me.Line = CType(Me.GroupHeader1.Controls(12), DataDynamics.ActiveReports.Line)
        Me.Label22 = CType(Me.GroupHeader1.Controls(13), DataDynamics.ActiveReports.Label)
        Me.Label21 = CType(Me.GroupHeader1.Controls(14), DataDynamics.ActiveReports.Label)
        Me.Label11 = CType(Me.GroupHeader1.Controls(15), DataDynamics.ActiveReports.Label)
        Me.Label10 = CType(Me.GroupHeader1.Controls(16), DataDynamics.ActiveReports.Label)
        Me.Label9 = CType(Me.GroupHeader1.Controls(17), DataDynamics.ActiveReports.Label)
        Me.Label8 = CType(Me.GroupHeader1.Controls(18), DataDynamics.ActiveReports.Label)
        Me.Label2 = CType(Me.GroupHeader1.Controls(19), DataDynamics.ActiveReports.Label)
        Me.Label = CType(Me.GroupHeader1.Controls(20), DataDynamics.ActiveReports.Label)
        Me.txtZAN = CType(Me.GroupHeader1.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txtURI = CType(Me.GroupHeader1.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.txtKURI = CType(Me.GroupHeader1.Controls(23), DataDynamics.ActiveReports.TextBox)
        Me.txtNYU = CType(Me.GroupHeader1.Controls(24), DataDynamics.ActiveReports.TextBox)
        Me.txtZENZAN = CType(Me.GroupHeader1.Controls(25), DataDynamics.ActiveReports.TextBox)
        Me.Label41 = CType(Me.GroupHeader1.Controls(26), DataDynamics.ActiveReports.Label)
        Me.txtK_TEL = CType(Me.GroupHeader1.Controls(27), DataDynamics.ActiveReports.TextBox)
        Me.txtK_NM = CType(Me.GroupHeader1.Controls(28), DataDynamics.ActiveReports.TextBox)
        Me.txtK_ADDR2 = CType(Me.GroupHeader1.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.txtK_ADDR1 = CType(Me.GroupHeader1.Controls(30), DataDynamics.ActiveReports.TextBox)
        Me.Label40 = CType(Me.GroupHeader1.Controls(31), DataDynamics.ActiveReports.Label)
        Me.Line76 = CType(Me.GroupHeader1.Controls(32), DataDynamics.ActiveReports.Line)
        Me.Line75 = CType(Me.GroupHeader1.Controls(33), DataDynamics.ActiveReports.Line)
        Me.Line74 = CType(Me.GroupHeader1.Controls(34), DataDynamics.ActiveReports.Line)
        Me.Line73 = CType(Me.GroupHeader1.Controls(35), DataDynamics.ActiveReports.Line)
        Me.Label39 = CType(Me.GroupHeader1.Controls(36), DataDynamics.ActiveReports.Label)
        Me.Label38 = CType(Me.GroupHeader1.Controls(37), DataDynamics.ActiveReports.Label)
        Me.Line72 = CType(Me.GroupHeader1.Controls(38), DataDynamics.ActiveReports.Line)
        Me.Line71 = CType(Me.GroupHeader1.Controls(39), DataDynamics.ActiveReports.Line)
        Me.Line70 = CType(Me.GroupHeader1.Controls(40), DataDynamics.ActiveReports.Line)
        Me.Line69 = CType(Me.GroupHeader1.Controls(41), DataDynamics.ActiveReports.Line)
        Me.Line68 = CType(Me.GroupHeader1.Controls(42), DataDynamics.ActiveReports.Line)
        Me.Line67 = CType(Me.GroupHeader1.Controls(43), DataDynamics.ActiveReports.Line)
        Me.Line66 = CType(Me.GroupHeader1.Controls(44), DataDynamics.ActiveReports.Line)
        Me.Line65 = CType(Me.GroupHeader1.Controls(45), DataDynamics.ActiveReports.Line)
        Me.Label37 = CType(Me.GroupHeader1.Controls(46), DataDynamics.ActiveReports.Label)
        Me.Label36 = CType(Me.GroupHeader1.Controls(47), DataDynamics.ActiveReports.Label)
        Me.Label35 = CType(Me.GroupHeader1.Controls(48), DataDynamics.ActiveReports.Label)
        Me.Line64 = CType(Me.GroupHeader1.Controls(49), DataDynamics.ActiveReports.Line)
        Me.Line63 = CType(Me.GroupHeader1.Controls(50), DataDynamics.ActiveReports.Line)
        Me.Line62 = CType(Me.GroupHeader1.Controls(51), DataDynamics.ActiveReports.Line)
        Me.Line61 = CType(Me.GroupHeader1.Controls(52), DataDynamics.ActiveReports.Line)
        Me.Line60 = CType(Me.GroupHeader1.Controls(53), DataDynamics.ActiveReports.Line)
        Me.Line59 = CType(Me.GroupHeader1.Controls(54), DataDynamics.ActiveReports.Line)
        Me.Line58 = CType(Me.GroupHeader1.Controls(55), DataDynamics.ActiveReports.Line)
        Me.Line57 = CType(Me.GroupHeader1.Controls(56), DataDynamics.ActiveReports.Line)
        Me.txtK_ZIPCD = CType(Me.GroupHeader1.Controls(57), DataDynamics.ActiveReports.TextBox)
        Me.Label33 = CType(Me.GroupHeader1.Controls(58), DataDynamics.ActiveReports.Label)
        Me.Label32 = CType(Me.GroupHeader1.Controls(59), DataDynamics.ActiveReports.Label)
        Me.Label31 = CType(Me.GroupHeader1.Controls(60), DataDynamics.ActiveReports.Label)
        Me.Label30 = CType(Me.GroupHeader1.Controls(61), DataDynamics.ActiveReports.Label)
        Me.Label29 = CType(Me.GroupHeader1.Controls(62), DataDynamics.ActiveReports.Label)
        Me.Label19 = CType(Me.GroupHeader1.Controls(63), DataDynamics.ActiveReports.Label)
        Me.txtKYAKU_CD = CType(Me.GroupHeader1.Controls(64), DataDynamics.ActiveReports.TextBox)
        Me.Line1 = CType(Me.GroupHeader1.Controls(65), DataDynamics.ActiveReports.Line)
        Me.Label1 = CType(Me.GroupHeader1.Controls(66), DataDynamics.ActiveReports.Label)
        Me.TextBox5 = CType(Me.GroupHeader1.Controls(67), DataDynamics.ActiveReports.TextBox)
        Me.lblFurikomi = CType(Me.GroupHeader1.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lblFBANK = CType(Me.GroupHeader1.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lblFKOUZA = CType(Me.GroupHeader1.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lblFNAME = CType(Me.GroupHeader1.Controls(71), DataDynamics.ActiveReports.Label)
        Me.lblKIN = CType(Me.GroupHeader1.Controls(72), DataDynamics.ActiveReports.Label)
        Me.linHKIN = CType(Me.GroupHeader1.Controls(73), DataDynamics.ActiveReports.Line)
        ' Detail controls: indices 18 and 19 are txtKIN and its rule line, which DataInitialize
        ' hides when gintURKIN_Disp is 0.
        Me.txtURKEI = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtURKIN = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtKOSU = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtJANNM = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtDENP = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtKUBNNM = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtSDATE = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtNO = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.Line26 = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.Line)
        Me.Line13 = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.Line)
        Me.Line14 = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.Line)
        Me.Line15 = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.Line)
        Me.Line16 = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.Line)
        Me.Line17 = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.Line)
        Me.Line18 = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.Line)
        Me.Line19 = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.Line)
        Me.Line20 = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.Line)
        Me.Line21 = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.Line)
        Me.txtKIN = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.linDKIN = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.Line)
        ' PageFooter holds the company text fields and, at index 6, the picture that Sub自社表示 fills
        ' or hides.
        Me.txtNM = CType(Me.PageFooter.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtADDR1 = CType(Me.PageFooter.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtADDR2 = CType(Me.PageFooter.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTEL = CType(Me.PageFooter.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtFAX = CType(Me.PageFooter.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtZIP = CType(Me.PageFooter.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.Image = CType(Me.PageFooter.Controls(6), DataDynamics.ActiveReports.Picture)
    End Sub
#End Region
End Class
