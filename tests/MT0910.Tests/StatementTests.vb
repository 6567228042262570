Imports Frmプリント範囲
Imports DataDynamics.ActiveReports

''' <summary>請求書発行 with 明細プリント, then F5 表示 on the totals grid: the statement preview.</summary>
Public Class StatementTests
    ''' <summary>
    ''' Returns the visible range form, or Nothing.
    ''' </summary>
    Private Shared Function R() As mFrmプリント範囲
        Return Harness.OpenForm(Of mFrmプリント範囲)()
    End Function

    ''' <summary>
    ''' Two customers closing on the 20th and a store with bank details (SNAME 999/89 = intBank).
    ''' 101: carry 10,000 at the previous closing, a slip of intLines item lines (1,100 with tax
    ''' 100), a payment of 3,000. 102: one slip of 200.
    ''' </summary>
    Private Shared Sub Seed(ByVal intBank As Integer, ByVal intLines As Integer)
        ' A new database also deletes any 自社Image file, so an image from an earlier test cannot
        ' reach the footer.
        Harness.NewDatabase()
        ' Harness.Scalar binds the arguments as p0 and p1 in order: intBank goes into SNAME 999/89
        ' as a Decimal, and intLines drives generate_series, giving slip 2 item lines numbered 1
        ' to intLines.
        Harness.Exec("INSERT INTO TENPO VALUES (1, 1, '本店', 'テスト銀行', '本店', 0, 1234567, 'カ）テスト');
            INSERT INTO SNAME VALUES (1, 999, 89, '銀行表示', @p0);
            INSERT INTO SYOHN VALUES (1, 0, 4901, 'りんご'), (1, 0, 4902, 'みかん');
            INSERT INTO KMF VALUES (1, 101, '甲商店', '150-0001', '渋谷区神宮前1-1', '甲ビル2F', '', '03-1111-1111', 20),
                                   (1, 102, '乙商店', '530-0001', '大阪市北区梅田1-1', '', '', '06-2222-2222', 20);
            INSERT INTO URTZT (KAISYA, S_DATE, TENPO, DENP, KUBN, DKUBN, KYAKU, URI, NYUKIN, TAX, KURI) VALUES
            (1, 20260220, 1, 1, 0, 100, 101, 0, 0, 0, 10000), (1, 20260305, 1, 2, 1, 0, 101, 1100, 0, 100, 0),
            (1, 20260310, 1, 3, 30, 1, 101, 0, 3000, 0, 0), (1, 20260312, 1, 4, 1, 0, 102, 200, 0, 0, 0);
            INSERT INTO URTZM (KAISYA, S_DATE, TENPO, DENP, KUBN, KYAKU, GYO, JAN, KOSU, URI, UKINS, URI_ZEINUKI, UKIN)
            SELECT 1, 20260305, 1, 2, 1, 101, g, 4901, 1, 1100, 1100, 1000, 1000 FROM generate_series(1, @p1) g;
            INSERT INTO URTZM (KAISYA, S_DATE, TENPO, DENP, KUBN, KYAKU, GYO, JAN, KOSU, URI, UKINS, URI_ZEINUKI, UKIN)
            VALUES (1, 20260312, 1, 4, 1, 102, 1, 4902, 2, 200, 100, 200, 100)", CDec(intBank), intLines)
    End Sub

    ''' <summary>F12 for 締日 20 of 2026/03, customers 0–999; F5 on the grid; F1 on the preview
    ''' (the grid's F5 then carries forward and closes the grid). Returns the previewed report.</summary>
    Private Shared Function Preview() As ActiveReport
        ' Taken from the preview form while it is open; after Run the forms are disposed.
        Dim rpt As ActiveReport = Nothing
        ' The Key steps press F12 on the range, F5 on the totals grid and F1 on the preview; the
        ' range's F1 waits until the grid has closed, so its carry-forward runs before the program
        ' ends.
        Harness.Run(Harness.Shown(Of mFrmプリント範囲)(),
            Harness.Type(Function() R().txt年月From, "2026/03"), Harness.Type(Function() R().txtレポートFrom, "20"),
            Harness.Act(Sub() R().rbn1_2.Checked = True), Harness.Act(Sub() R().chk2_1.Checked = True),
            Harness.Act(Sub() R().chk1_1.Checked = True), Harness.Type(Function() R().txt得意先To, "999"),
            Harness.Key(Of mFrmプリント範囲)(12), Harness.Shown(Of mFrm売掛繰越)(),
            Harness.Key(Of mFrm売掛繰越)(5), Harness.Shown(Of mFrmRptPrint)(),
            Harness.Act(Sub() rpt = Harness.OpenForm(Of mFrmRptPrint)().mrpt),
            Harness.Key(Of mFrmRptPrint)(1), Harness.WaitFor(Function() Harness.OpenForm(Of mFrm売掛繰越)() Is Nothing),
            Harness.Key(Of mFrmプリント範囲)(1))
        Return rpt
    End Function

    ''' <summary>The texts of the page's items of that control name, joined by |.</summary>
    Private Shared Function T(ByVal pg As ReportPage, ByVal strName As String) As String
        ' Gives "" when no item has that name, so a missing control and an empty text look the
        ' same.
        Return String.Join("|", pg.Items.Where(Function(it) it.Name = strName).Select(Function(it) it.Text))
    End Function

    <Fact>
    Public Sub TwoCustomers_OnePageEach_WithAddressAmountsNumberedLinesAndBank()
        ' Bank display 2 and three item lines for customer 101.
        Seed(2, 3)
        Dim rpt As ActiveReport = Preview()
        Assert.Equal(2, rpt.Pages.Count)
        Dim p1 As ReportPage = rpt.Pages(0), p2 As ReportPage = rpt.Pages(1)
        Assert.Equal({"甲商店　様", "〒150-0001", "渋谷区神宮前1-1", "甲ビル2F", "TEL.03-1111-1111", "101", "2026年03月20日"},
                     {T(p1, "txtK_NM"), T(p1, "txtK_ZIPCD"), T(p1, "txtK_ADDR1"), T(p1, "txtK_ADDR2"), T(p1, "txtK_TEL"), T(p1, "txtKYAKU_CD"), T(p1, "TextBox5")})
        ' Carry 10,000 less the 3,000 payment is 7,000; adding the 1,100 slip gives the 8,100
        ' balance.
        Assert.Equal({"10,000", "3,000", "7,000", "1,100", "\8,100"}, {T(p1, "txtZENZAN"), T(p1, "txtNYU"), T(p1, "txtKURI"), T(p1, "txtURI"), T(p1, "txtZAN")})
        ' Six numbered lines: three items, the tax line, the sales total and a sixth line whose
        ' amount is the payment, -3,000.
        Assert.Equal("1|2|3|4|5|6", T(p1, "txtNO"))
        Assert.Equal("りんご|りんご|りんご|消費税等|売 掛 計", String.Join("|", T(p1, "txtJANNM").Split("|"c).Take(5)))
        Assert.Equal("||||1,100|-3,000", T(p1, "txtURKEI"))
        Assert.Equal({"お振込先", "テスト銀行 本店", "(普通) 1234567", "カ）テスト", "株式会社テスト"},
                     {T(p1, "lblFurikomi"), T(p1, "lblFBANK"), T(p1, "lblFKOUZA"), T(p1, "lblFNAME"), T(p1, "txtNM")})

        Assert.Equal({"乙商店　様", "1|2", "\200"}, {T(p2, "txtK_NM"), T(p2, "txtNO"), T(p2, "txtZAN")})
        Assert.NotEqual(T(p1, "txtSEIKYSEQ"), T(p2, "txtSEIKYSEQ"))
        ' Each customer fits on one page, so each page count is 1 and their statement numbers
        ' differ.
        Assert.Equal({"1", "1"}, {T(p1, "txtSEQCount"), T(p2, "txtSEQCount")})
    End Sub

    <Fact>
    Public Sub MoreLinesThanAPageHolds_ContinueOnTheSameStatement()
        Seed(2, 22)
        Dim rpt As ActiveReport = Preview()
        Assert.Equal(3, rpt.Pages.Count)
        Dim p1 As ReportPage = rpt.Pages(0), p2 As ReportPage = rpt.Pages(1), p3 As ReportPage = rpt.Pages(2)
        Assert.Equal(String.Join("|", Enumerable.Range(1, 22)), T(p1, "txtNO"))
        Assert.Equal("23|24|25", T(p2, "txtNO"))
        ' Page 2 carries 101's name and balance with page count 2; customer 102 starts again at 1
        ' on page 3.
        Assert.Equal({"甲商店　様", "\8,100", "1", "2", "乙商店　様", "1"}, {T(p2, "txtK_NM"), T(p2, "txtZAN"), T(p1, "txtSEQCount"), T(p2, "txtSEQCount"), T(p3, "txtK_NM"), T(p3, "txtSEQCount")})
        ' Page 2 continues statement 1, so the statement number is shared; page 3 gets a new one.
        Assert.Equal(T(p1, "txtSEIKYSEQ"), T(p2, "txtSEIKYSEQ"))
        Assert.NotEqual(T(p1, "txtSEIKYSEQ"), T(p3, "txtSEIKYSEQ"))
    End Sub

    <Fact>
    Public Sub LastLine_IsPrinted_AfterTwentyThreeRecordsBeforeIt()
        ' With 18 item lines, page 2 is customer 102's statement, which ends with its item and the
        ' 売 掛 計 line.
        Seed(2, 18)
        Dim p2 As ReportPage = Preview().Pages(1)
        Assert.Equal({"乙商店　様", "1|2", "みかん|売 掛 計"}, {T(p2, "txtK_NM"), T(p2, "txtNO"), T(p2, "txtJANNM")})
    End Sub

    <Theory>
    <InlineData(0, True)>
    <InlineData(1, False)>
    Public Sub BankBlockFollowsSName_AndAnImageInINIReplacesTheTextFooter(ByVal intBank As Integer, ByVal blnImage As Boolean)
        ' intBank 0 is meant to drop the bank block; bank display 1 here shows three bank labels,
        ' with no name line.
        Seed(intBank, 1)
        If blnImage Then
            Using bmp As New Drawing.Bitmap(60, 20)
                bmp.Save(Harness.IniFile("自社Image.bmp"), Drawing.Imaging.ImageFormat.Bmp)
            End Using
        End If
        Dim p1 As ReportPage = Preview().Pages(0)
        ' Lists which bank labels exist on page 1, in a fixed order.
        Dim strBank As String = String.Join(",", {"lblFurikomi", "lblFBANK", "lblFKOUZA", "lblFNAME"}.Where(Function(s) p1.Items.Any(Function(it) it.Name = s)))
        Assert.Equal(If(intBank = 0, "", "lblFurikomi,lblFBANK,lblFKOUZA"), strBank)
        Assert.Equal(blnImage, p1.Items.Any(Function(it) it.Kind = ItemKind.Image))
        ' With a 自社Image file in INI the company-name text is gone and an image item takes its
        ' place.
        Assert.Equal(If(blnImage, "", "株式会社テスト"), T(p1, "txtNM"))
    End Sub
End Class
