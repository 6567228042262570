Imports Frmプリント範囲

''' <summary>売掛繰越: F12 抽出 in closing-day mode, then a key of the totals grid writes the carry rows.</summary>
Public Class CarryTests
    Private Shared Function R() As mFrmプリント範囲
        Return Harness.OpenForm(Of mFrmプリント範囲)()
    End Function

    Private Shared Sub Seed()
        Harness.NewDatabase()
        Harness.Exec("INSERT INTO TENPO (KAISYA, CD, NAME) VALUES (1, 1, '本店'), (1, 2, '二号店'), (1, 3, '三号店');
            INSERT INTO KMF (KAISYA, CD, NAME, SIME) VALUES (1, 101, '甲商店', 20), (1, 102, '乙商店', 20), (1, 103, '丙商店', 99);
            INSERT INTO URTZT (KAISYA, S_DATE, TENPO, DENP, KUBN, DKUBN, KYAKU, URI, HENPIN, NYUKIN, KURI) VALUES
            (1, 20260220, 1, 1, 0, 100, 101, 0, 0, 0, 10000), (1, 20260305, 1, 2, 1, 0, 101, 5000, 0, 0, 0),
            (1, 20260310, 2, 3, 2, 0, 101, 0, -1000, 0, 0), (1, 20260315, 1, 4, 30, 1, 101, 0, 0, 3000, 0),
            (1, 20260320, 1, 5, 1, 0, 101, 2000.5, 0, 0, 0), (1, 20260320, 1, 6, 0, 100, 101, 0, 0, 0, 999),
            (1, 20260325, 3, 7, 0, 100, 101, 0, 0, 0, 5), (1, 20260325, 1, 8, 1, 0, 101, 100, 0, 0, 0),
            (1, 20260301, 2, 9, 1, 0, 102, 700, 0, 0, 0), (1, 20260320, 1, 10, 0, 100, 103, 0, 0, 0, 50)")
    End Sub

    ''' <summary>F12 抽出 for 締日 20 of the month over stores 1–3, then F8 on the grid.</summary>
    Private Shared Sub RunCarry(ByVal strMonth As String, ByVal intKey As Integer)
        Harness.Run(Harness.Shown(Of mFrmプリント範囲)(),
            Harness.Type(Function() R().txt年月From, strMonth), Harness.Type(Function() R().txtレポートFrom, "20"),
            Harness.Type(Function() R().txt店舗From, "1"), Harness.Type(Function() R().txt店舗To, "3"),
            Harness.Key(Of mFrmプリント範囲)(12), Harness.Shown(Of mFrm売掛繰越)(),
            Harness.Key(Of mFrm売掛繰越)(intKey), Harness.WaitFor(Function() Harness.OpenForm(Of mFrm売掛繰越)() Is Nothing),
            Harness.Key(Of mFrmプリント範囲)(1))
    End Sub

    Private Shared Function Carry() As String
        Return CStr(Harness.Scalar("SELECT string_agg(S_DATE || '/' || KYAKU || '/' || TENPO || '/' || KURI::bigint, ' ' ORDER BY S_DATE, KYAKU, TENPO) FROM URTZT WHERE KUBN = 0"))
    End Function

    <Fact>
    Public Sub CarryForward_WritesOneRowPerStore_AndTheNextMonthReadsIt()
        Seed()
        Dim strLog As String = IO.Path.Combine(Harness.AppDir, "LOG", "MT0910.log")
        If IO.File.Exists(strLog) Then IO.File.Delete(strLog)
        RunCarry("2026/03", 8)
        Dim strRows As String = "20260220/101/1/10000 20260320/101/1/13000 20260320/101/2/0 20260320/101/3/0 20260320/102/1/700 20260320/102/2/0 20260320/102/3/0 20260320/103/1/50"
        Assert.Equal(strRows, Carry())
        Assert.Equal("3 1 2", Harness.Scalar("SELECT count(DISTINCT DENP) || ' ' || count(DISTINCT DENP) FILTER (WHERE TENPO = 1) || ' ' || count(DISTINCT KYAKU || '/' || DENP) FILTER (WHERE TENPO <> 1) FROM URTZT WHERE KUBN = 0 AND S_DATE = 20260320 AND KYAKU < 103"))
        Assert.Equal(7L, Harness.Scalar("SELECT count(*) FROM URTZT WHERE KUBN <> 0"))
        Assert.Equal({"売掛繰越は正常終了しました。"}, Harness.Messages.ToArray)
        Assert.Contains("MT0910, 売掛繰越実行 ,店舗範囲 : 1 ～ 3 ,対象締日 : 20 ,締日 : 2026/03/20 ,得意先範囲 : 0 ～", IO.File.ReadAllText(strLog))

        RunCarry("2026/03", 8)
        Assert.Equal(strRows, Carry())

        RunCarry("2026/04", 6)
        Assert.Equal({13000D, 13100D, 700D, 700D}, {gdtbTotal.Rows.Find(101L)("ZENZAN"), gdtbTotal.Rows.Find(101L)("ZAN"), gdtbTotal.Rows.Find(102L)("ZENZAN"), gdtbTotal.Rows.Find(102L)("ZAN")})
    End Sub

    <Fact>
    Public Sub FailingWrite_LeavesNothingOfTheRun_AndTheNextRunWorks()
        Seed()
        Harness.Exec("CREATE FUNCTION refuse() RETURNS trigger AS $$ BEGIN RAISE EXCEPTION 'refused'; END $$ LANGUAGE plpgsql;
            CREATE TRIGGER refuse BEFORE INSERT ON URTZT FOR EACH ROW WHEN (NEW.KYAKU = 102) EXECUTE FUNCTION refuse()")
        Dim strBefore As String = Carry()
        RunCarry("2026/03", 7)
        Assert.Equal({"売掛繰越は失敗しました。"}, Harness.Messages.ToArray)
        Assert.Equal(strBefore, Carry())

        Harness.Exec("DROP TRIGGER refuse ON URTZT")
        RunCarry("2026/03", 7)
        Assert.Equal({"売掛繰越は正常終了しました。"}, Harness.Messages.ToArray)
        Assert.Contains("20260320/102/1/700", Carry())
    End Sub
End Class
