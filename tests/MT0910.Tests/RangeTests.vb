Imports Frmプリント範囲

''' <summary>The range screen: closing day, year-month, customer and process options, F12's check.</summary>
Public Class RangeTests
    ''' <summary>
    ''' Each call looks the form up again, so a step always reaches the range form shown at that
    ''' tick, or gets Nothing when none is visible.
    ''' </summary>
    Private Shared Function R() As mFrmプリント範囲
        Return Harness.OpenForm(Of mFrmプリント範囲)()
    End Function

    ''' <summary>
    ''' Takes today from the database's CURRENT_DATE rather than the test machine's clock, goes to
    ''' the 1st of that month, then moves intAdd months; in a March, Month(-1) gives the 1st of
    ''' February.
    ''' </summary>
    Private Shared Function Month(ByVal intAdd As Integer) As Date
        Dim dtm As Date = CDate(Harness.Scalar("SELECT CURRENT_DATE"))
        Return New Date(dtm.Year, dtm.Month, 1).AddMonths(intAdd)
    End Function

    <Fact>
    Public Sub ClosingDayAndMonth_SetTheDates()
        Harness.NewDatabase()
        ' Closing day 20 in the system master is what closing day 88 below falls back to.
        Harness.Exec("UPDATE SYSTM SET SIME = 20")
        Dim seen As New List(Of String)
        ' A function rather than one step, because each Stp is played once and this one appears
        ' four times; a record reads like "True 2026/02/21-2026/03/20 True txt日付From".
        Dim see As Func(Of Harness.Stp) = Function() Harness.Act(Sub() seen.Add(R().txt日付From.Visible & " " & R().txt日付From.Text & "-" & R().txt日付To.Text & " " & R().chk1_1.Checked & " " & R().ActiveControl.Name))
        ' Closing days 15, 99, 88 and 29 each in turn, then 99 with year-month 2024/02; 29 gets no
        ' record of its own, since its message box is answered before the next typing.
        Harness.Run(Harness.Shown(Of mFrmプリント範囲)(),
            Harness.Type(Function() R().txtレポートFrom, "15"), see(),
            Harness.Type(Function() R().txtレポートFrom, "99"), see(),
            Harness.Type(Function() R().txtレポートFrom, "88"), see(),
            Harness.Type(Function() R().txtレポートFrom, "29"), see(),
            Harness.Type(Function() R().txtレポートFrom, "99"),
            Harness.Type(Function() R().txt年月From, "2024/02"), see(),
            Harness.Key(Of mFrmプリント範囲)(1))
        ' Expected, in order: 15 gives the 15th of this month for both dates with the From box
        ' hidden; 99 gives the month's last day; 88 shows the From box, checks chk1_1 and spans
        ' the 21st of last month to the 20th of this one (SIME 20); after 29 nothing changes but
        ' focus returns to txtレポートFrom; 99 with 2024/02 gives 2024/02/29, the leap-year end.
        Dim m0 As Date = Month(0), m1 As Date = Month(-1)
        Dim strLast As String = Format(m0.AddMonths(1).AddDays(-1), "yyyy/MM/dd")
        Assert.Equal({
            "False " & Format(m0, "yyyy/MM/15-yyyy/MM/15") & " False txt日付To",
            "False " & strLast & "-" & strLast & " False txt日付To",
            "True " & Format(m1, "yyyy/MM/21-") & Format(m0, "yyyy/MM/20") & " True txt日付From",
            "True " & Format(m1, "yyyy/MM/21-") & Format(m0, "yyyy/MM/20") & " True txtレポートFrom",
            "False 2024/02/29-2024/02/29 False txtレポートFrom"}, seen.ToArray)
        ' Only 29 is outside 1–28, 88 and 99, so this is the one message.
        Assert.Equal({"締日は、１－２８＆８８(随時)＆９９(月末)で指定してください。"}, Harness.Messages.ToArray)
    End Sub

    <Fact>
    Public Sub CustomerAndProcessOptions_LockTheirBoxes()
        Harness.NewDatabase()
        Dim seen As New List(Of String)
        ' Booleans and texts are run together, so "True5-True9999999999999 TrueTrue" means both
        ' customer boxes enabled with 5 and the default upper bound, and chk2_1 enabled and
        ' checked.
        Dim see As Func(Of Harness.Stp) = Function() Harness.Act(Sub() seen.Add(R().txt得意先From.Enabled & R().txt得意先From.Text & "-" & R().txt得意先To.Enabled & R().txt得意先To.Text & " " & R().chk2_1.Enabled & R().chk2_1.Checked))
        Harness.Run(Harness.Shown(Of mFrmプリント範囲)(), see(),
            Harness.Act(Sub() R().chk1_1.Checked = True), Harness.Act(Sub() R().rbn1_2.Checked = True),
            Harness.Act(Sub() R().chk2_1.Checked = True), Harness.Type(Function() R().txt得意先From, "5"), see(),
            Harness.Act(Sub() R().chk1_1.Checked = False), Harness.Act(Sub() R().rbn1_1.Checked = True), see(),
            Harness.Key(Of mFrmプリント範囲)(1))
        ' At start the boxes are locked at 0 and 9999999999999; chk1_1 with rbn1_2 unlocks them
        ' and chk2_1; clearing chk1_1 and choosing rbn1_1 locks them again and puts the 5 back to
        ' 0.
        Assert.Equal({"False0-False9999999999999 FalseFalse", "True5-True9999999999999 TrueTrue", "False0-False9999999999999 FalseFalse"}, seen.ToArray)
    End Sub

    <Fact>
    Public Sub F12_WithFromAfterTo_SaysSoAndRunsNothing()
        Harness.NewDatabase()
        ' A customer closing on the 15th, so a run that got past the check would have a row to
        ' load.
        Harness.Exec("INSERT INTO KMF (KAISYA, CD, NAME, SIME) VALUES (1, 1, 'A', 15)")
        ' Store From 5 after To 2 is the range that F12 must reject.
        Harness.Run(Harness.Shown(Of mFrmプリント範囲)(),
            Harness.Type(Function() R().txtレポートFrom, "15"),
            Harness.Type(Function() R().txt店舗From, "5"), Harness.Type(Function() R().txt店舗To, "2"),
            Harness.Key(Of mFrmプリント範囲)(12),
            Harness.WaitFor(Function() Harness.Messages.Count = 1),
            Harness.Act(Sub() Assert.Equal("txt店舗From", R().ActiveControl.Name)),
            Harness.Key(Of mFrmプリント範囲)(1))
        Assert.Equal({"店舗コードの範囲指定が正しくありません。"}, Harness.Messages.ToArray)
        ' Still the -1 that ResetGlobals sets, so no customers were loaded.
        Assert.Equal(-1, gKYAKU_Max)
    End Sub

    <Fact>
    Public Sub Radio2InLayout_CommandLineWithoutNumber_ChecksOption6()
        Harness.NewDatabase()
        ' NewDatabase deleted the layout file; this run only starts and quits, so the program
        ' writes a default one.
        Harness.Run(Harness.Key(Of mFrmプリント範囲)(1))
        Dim enc = Text.Encoding.GetEncoding("Shift_JIS")
        IO.File.WriteAllText(Harness.LayoutFile, IO.File.ReadAllText(Harness.LayoutFile, enc).Replace("　使用禁止,0,対象カレンダー", "　Use,1,対象カレンダー").Replace("0,040,240,期間指定", "1,040,240,期間指定"), enc)
        Dim blnChk As Boolean
        ' blnChk is set inside a step, while the form is open; after Run the form is disposed.
        Harness.Run(Harness.Shown(Of mFrmプリント範囲)(),
            Harness.Act(Sub() blnChk = R().rbn2_6.Checked AndAlso R().rbn2_6.Visible AndAlso Not R().rbn2_1.Checked),
            Harness.Key(Of mFrmプリント範囲)(1))
        Assert.True(blnChk)
    End Sub
End Class
