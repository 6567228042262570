''' <summary>
''' F12 抽出: the totals of 請求一覧表 in closing-day and ad hoc mode, the statement lines of
''' 請求書発行 with 明細プリント, and the runs the screen refuses. The ledger is for May 2024.
''' </summary>
Public Class ExtractTests
    ''' <summary>
    ''' Fetched again on every use, so each step addresses the range screen that is open at that
    ''' moment.
    ''' </summary>
    Private Shared Function Range() As Frmプリント範囲.mFrmプリント範囲
        Return Harness.OpenForm(Of Frmプリント範囲.mFrmプリント範囲)()
    End Function

    Private Shared Function F(ByVal obj As Object) As String
        ' Rounds a numeric cell to a whole number without separators, so that totals compare as
        ' plain digits such as 13500.
        Return Format(CDec(obj), "0")
    End Function

    ''' <summary>Customers 1001 (closes 20: old carries, slips before, between and after), 1002 (20, nothing),
    ''' 1003 and 1004 (99), their item lines and the names they use.</summary>
    Private Shared Sub Seed()
        Harness.NewDatabase()
        ' 1001 has an older carry of 7777, a newer one of 10000 (plus 0 in store 2), a sale before
        ' that carry, sales, a return and a payment after it, and a sale just past the close; 1003
        ' starts from a carry of 20000 and 1004 from none. Only slips 101, 103 and 104 have item
        ' lines.
        Harness.Exec("INSERT INTO TENPO (KAISYA, CD, NAME) VALUES (1, 1, '本店'), (1, 2, '二号店'), (1, 3, '三号店');
            INSERT INTO BUMON VALUES (1, 10, '食品');
            INSERT INTO SYOHN VALUES (1, 0, 4900000000001, 'りんご'), (1, 0, 4900000000002, 'みかん');
            INSERT INTO SNAME VALUES (1, 2, 31, '現金', 0), (1, 2, 32, '振込', 0);
            INSERT INTO KMF (KAISYA, CD, NAME, SIME) VALUES (1, 1001, '得意先Ａ', 20), (1, 1002, '得意先Ｂ', 20), (1, 1003, '得意先Ｃ', 99), (1, 1004, '得意先Ｄ', 99);
            INSERT INTO URTZT (KAISYA, S_DATE, TENPO, DENP, KUBN, DKUBN, KYAKU, URI, HENPIN, NYUKIN, TAX, KURI) VALUES
             (1, 20240320, 1, 1, 0, 100, 1001, 0, 0, 0, 0, 7777), (1, 20240420, 1, 2, 0, 100, 1001, 0, 0, 0, 0, 10000),
             (1, 20240420, 2, 3, 0, 100, 1001, 0, 0, 0, 0, 0), (1, 20240415, 1, 100, 1, 0, 1001, 111, 0, 0, 10, 0),
             (1, 20240425, 1, 101, 1, 0, 1001, 5000, 0, 0, 454, 0), (1, 20240510, 1, 102, 30, 31, 1001, 0, 0, 3000, 0, 0),
             (1, 20240515, 1, 103, 2, 0, 1001, 0, -500, 0, -45, 0), (1, 20240520, 2, 104, 1, 0, 1001, 2000, 0, 0, 181, 0),
             (1, 20240521, 1, 105, 1, 0, 1001, 999, 0, 0, 90, 0), (1, 20240430, 1, 4, 0, 100, 1003, 0, 0, 0, 0, 20000),
             (1, 20240505, 1, 201, 1, 0, 1003, 3300, 0, 0, 300, 0), (1, 20240531, 1, 202, 30, 32, 1003, 0, 0, 20000, 0, 0),
             (1, 20240510, 1, 301, 1, 0, 1004, 1100, 0, 0, 100, 0);
            INSERT INTO URTZM (KAISYA, S_DATE, TENPO, DENP, KUBN, KYAKU, GYO, JAN, BUMON, KOSU, TAXKUBN, URI, HENPIN, UKINS, URI_ZEINUKI, HENPIN_ZEINUKI, UKIN) VALUES
             (1, 20240425, 1, 101, 1, 1001, 1, 4900000000001, 0, 3, 1, 3300, 0, 3000, 3000, 0, 3000),
             (1, 20240425, 1, 101, 1, 1001, 2, 0, 10, 1, 0, 1700, 0, 1546, 1546, 0, 1546),
             (1, 20240515, 1, 103, 2, 1001, 1, 4900000000001, 0, -1, 1, 0, -500, -455, 0, -455, -455),
             (1, 20240520, 2, 104, 1, 1001, 1, 4900000000002, 0, 2, 0, 2000, 0, 1819, 1819, 0, 1819)")
    End Sub

    ''' <summary>Year-month 2024/05, closing day strSime, the extra setup, F12, then capture on the grid and F1.</summary>
    Private Shared Function Extract(ByVal strSime As String, ByVal capture As Action, ByVal ParamArray setup() As Harness.Stp) As IEnumerable(Of Harness.Stp)
        ' Builds the steps of one extraction: month and closing day, any extra setup, F12, then
        ' capture while the grid is open, and F1 to close the grid before the next part starts.
        Return {Harness.Type(Function() Range().txt年月From, "2024/05"), Harness.Type(Function() Range().txtレポートFrom, strSime)}.Concat(setup).Concat(
            {Harness.Key(Of Frmプリント範囲.mFrmプリント範囲)(12), Harness.Shown(Of mFrm売掛繰越)(), Harness.Act(capture),
             Harness.Key(Of mFrm売掛繰越)(1), Harness.WaitFor(Function() Harness.OpenForm(Of mFrm売掛繰越)() Is Nothing)})
    End Function

    Private Shared Sub Run(ByVal ParamArray parts() As IEnumerable(Of Harness.Stp))
        ' Opens the range screen once, runs every part in order and closes it with F1, so several
        ' extractions share one session and one set of globals.
        Harness.Run({Harness.Shown(Of Frmプリント範囲.mFrmプリント範囲)()}.Concat(parts.SelectMany(Function(p) p)).Concat({Harness.Key(Of Frmプリント範囲.mFrmプリント範囲)(1)}).ToArray)
    End Sub

    Private Shared Function Totals() As String
        ' One token per gdtbTotal row, in row order: the customer, then ZENZAN/NYU/KURI/URI/ZAN.
        Return String.Join(" ", gdtbTotal.Rows.Cast(Of DataRow).Select(Function(r) $"{r("KYAKUCD")}:{F(r("ZENZAN"))}/{F(r("NYU"))}/{F(r("KURI"))}/{F(r("URI"))}/{F(r("ZAN"))}"))
    End Function

    Private Shared Function AdHoc(ByVal strFrom As String, ByVal strTo As String, ByVal lngFrom As Long, ByVal lngTo As Long) As Harness.Stp()
        ' Sets the ad hoc date range and customer range; the customer bounds are typed in as text.
        Return {Harness.Type(Function() Range().txt日付From, strFrom), Harness.Type(Function() Range().txt日付To, strTo),
                Harness.Type(Function() Range().txt得意先From, CStr(lngFrom)), Harness.Type(Function() Range().txt得意先To, CStr(lngTo))}
    End Function

    <Fact>
    Public Sub BillingList_ClosingDay_TakesThatDaysCustomers_CarryPlusLaterSlips()
        Seed()
        Dim str20 As String = "", str99 As String = "", strGrid As String = ""
        Run(Extract("20", Sub()
                              str20 = Totals()
                              Dim dgv As DataGridView = Harness.OpenForm(Of mFrm売掛繰越)().dgv1
                              strGrid = String.Join("|", dgv.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).Select(Function(c) c.HeaderText)) &
                                        "|" & CStr(dgv.Rows(0).Cells("ZAN").FormattedValue) & "|" & dgv.ReadOnly
                          End Sub),
            Extract("99", Sub() str99 = Totals()))

        ' For 1001, ZENZAN is the newer carry of 10000 (the 7777 is ignored), NYU is the 3000
        ' paid, KURI is 10000 − 3000, URI is 5000 − 500 + 2000 from the slips between the carry
        ' and the close, and ZAN is 7000 + 6500; 1002 closes on 20 with no activity and still gets
        ' a zero row.
        Assert.Equal("1001:10000/3000/7000/6500/13500 1002:0/0/0/0/0", str20)
        ' Closing day 99 takes only 1003 and 1004: 1003 pays off its 20000 and owes the 3300 sold,
        ' and 1004 has no carry and owes 1100.
        Assert.Equal("1003:20000/20000/0/3300/3300 1004:0/0/0/1100/1100", str99)
        ' The grid shows these columns in display order, formats ZAN with a thousands separator
        ' and is read-only.
        Assert.Equal("得意先|得意先名称|前回請求額|ご入金額|繰越金額|お買上金額|今回請求額|13,500|True", strGrid)
        Assert.Empty(Harness.Messages)
    End Sub

    <Fact>
    Public Sub BillingList_AdHoc88_BalanceBeforeFrom_SlipsFromTo()
        Seed()
        Dim str88 As String = ""
        Run(Extract("88", Sub() str88 = Totals(), AdHoc("2024/05/11", "2024/05/20", 1001, 1003)))
        ' Ad hoc 88 takes the balance before the from-date as ZENZAN, so 1001 has 10000 + 5000 −
        ' 3000 = 12000, then −500 + 2000 = 1500 inside the range; nothing is paid in the range, so
        ' KURI equals ZENZAN. 1003's 20000 plus its earlier 3300 gives 23300, its payment falls
        ' after the range, and 1004 lies outside the customer range.
        Assert.Equal("1001:12000/0/12000/1500/13500 1002:0/0/0/0/0 1003:23300/0/23300/0/23300", str88)
        Assert.Empty(Harness.Messages)
    End Sub

    <Fact>
    Public Sub Statement_ItemPrint_SlipTaxAndItemLines_ByTaxType()
        Seed()
        Dim strLines(1) As String
        For intType As Integer = 0 To 1
            ' From the second pass on, this SNAME row exists, and it changes the amounts shown on
            ' the TAXKUBN 1 item lines.
            If intType = 1 Then Harness.Exec("INSERT INTO SNAME VALUES (1, 999, 92, '課税区分', 1)")
            Dim intT As Integer = intType
            ' Flattens 1001's statement lines as date/slip/kind/line:item or payment
            ' name:amount/payment.
            Run(Extract("20", Sub() strLines(intT) = String.Join(" ", gdtbMain.Rows.Cast(Of DataRow).Where(Function(r) CLng(r("KYAKUCD")) = 1001).
                                Select(Function(r) $"{r("SDATE")}/{r("DENP")}/{r("KUBN")}/{r("LINE")}:{r("JANNM")}{r("NYUKINNM")}:{F(r("URKEI"))}/{F(r("NYUKIN"))}")),
                        Harness.Act(Sub()
                                        ' rbn1_2 and chk2_1 select the statement run with item
                                        ' lines, and they are set before F12 is pressed.
                                        Range().rbn1_2.Checked = True
                                        Range().chk2_1.Checked = True
                                    End Sub)))
        Next

        Dim strSlips As String = "0/0/0/0::0/0 20240425/101/1/1:りんご*:3300/0 20240425/101/1/2:食品:1546/0 20240425/101/1/99999998:消費税等:454/0 " &
            "20240425/101/1/99999999:入金:5000/0 20240510/102/31/99999999:現金入金:0/3000 20240515/103/2/1:りんご*:-500/0 " &
            "20240515/103/2/99999998:消費税等:-45/0 20240515/103/2/99999999:入金:-500/0 20240520/104/1/1:みかん:1819/0 " &
            "20240520/104/1/99999998:消費税等:181/0 20240520/104/1/99999999:入金:2000/0"
        Assert.Equal(strSlips, strLines(0))
        ' With the SNAME row present, only the starred TAXKUBN 1 lines change, from 3300 and −500
        ' to the 3000 and −455 stored in their item rows.
        Assert.Equal(strSlips.Replace("りんご*:3300", "りんご*:3000").Replace("りんご*:-500", "りんご*:-455"), strLines(1))
    End Sub

    <Fact>
    Public Sub Refused_CustomerFromAboveTo_OrNoCustomerInRange()
        Seed()
        Dim strAfterError As String = "", strAfterEmpty As String = ""
        Dim fncState As Func(Of String) = Function() $"{Harness.OpenForm(Of mFrm売掛繰越)() Is Nothing}/{gdtbTotal.Rows.Count}"
        ' One session: a reversed customer range with F12, then a customer range that holds no
        ' customers, again with F12.
        Run({Harness.Type(Function() Range().txtレポートFrom, "88")}, AdHoc("2024/05/01", "2024/05/31", 2000, 1000),
            {Harness.Key(Of Frmプリント範囲.mFrmプリント範囲)(12), Harness.WaitFor(Function() Harness.Messages.Count > 0),
             Harness.Act(Sub() strAfterError = fncState())},
            AdHoc("2024/05/01", "2024/05/31", 5000, 6000),
            {Harness.Key(Of Frmプリント範囲.mFrmプリント範囲)(12), Harness.WaitFor(Function() Range().CntFP.mcntFPstrMsg.StartsWith("該当")),
             Harness.Act(Sub() strAfterEmpty = fncState() & "/" & Range().CntFP.mcntFPstrMsg)})

        ' Only the reversed range raises a message box; the empty range reports through the
        ' function panel, and neither run opens the grid or leaves rows in gdtbTotal.
        Assert.Equal({"得意先の範囲指定が正しくありません。"}, Harness.Messages.ToArray)
        Assert.Equal("True/0", strAfterError)
        Assert.Equal("True/0/該当するデータがありません。", strAfterEmpty)
    End Sub

    <Fact>
    Public Sub QueryError_IsShown_AndTheRunEndsWithoutAGrid()
        Seed()
        ' Item lines of 1001 fail to read; 1002's fetches after them succeed.
        Harness.Exec("ALTER TABLE URTZM RENAME TO URTZM_DATA; ALTER TABLE URTZM_DATA RENAME COLUMN UKIN TO UKIN_X;
            CREATE VIEW URTZM AS SELECT *, CASE WHEN KYAKU = 1001 THEN UKIN_X / 0 ELSE UKIN_X END AS UKIN FROM URTZM_DATA")
        Run({Harness.Type(Function() Range().txt年月From, "2024/05"), Harness.Type(Function() Range().txtレポートFrom, "20"),
             Harness.Act(Sub()
                             Range().rbn1_2.Checked = True
                             Range().chk2_1.Checked = True
                         End Sub),
             Harness.Key(Of Frmプリント範囲.mFrmプリント範囲)(12), Harness.WaitFor(Function() Harness.Messages.Count = 5)})
        ' The database error text comes first, the stop message appears twice among the rest, the
        ' no-data message comes last, and no grid is opened.
        Assert.Contains("division by zero", Harness.Messages(0))
        Assert.Equal(2, Harness.Messages.Where(Function(s) s = "エラーが発生しましたので、処理を中止してください。").Count)
        Assert.Equal("該当するデータがありません。", Harness.Messages.Last)
        Assert.Null(Harness.OpenForm(Of mFrm売掛繰越)())
    End Sub
End Class
