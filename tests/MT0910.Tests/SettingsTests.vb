Option Strict Off
Option Explicit On

''' <summary>Shift+F5 設定: the printer name of the layout file; F12 保存 writes it, F1 戻る does not.</summary>
Public Class SettingsTests
    ''' <summary>
    ''' Both readings of the layout file use this encoding, so the before and after line arrays
    ''' compare as text.
    ''' </summary>
    Private Shared ReadOnly Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    Private Shared Function R() As Frmプリント範囲.mFrmプリント範囲
        Return Harness.OpenForm(Of Frmプリント範囲.mFrmプリント範囲)()
    End Function

    ''' <summary>Starts the program, opens 設定, types strName and presses intKey; returns the layout file as it was.</summary>
    Private Shared Function RunSettings(ByVal strName As String, ByVal intKey As Integer) As String()
        ' Read just after the range form shows, after the start wrote the file and before 設定
        ' opens; the caller compares it with the file after the run.
        Dim strRead() As String = Nothing
        ' Key 17 is Shift+F5. The program goes on to F1 on the range form only after the settings
        ' form has gone, so the save or discard has been done by then.
        Harness.Run(Harness.Shown(Of Frmプリント範囲.mFrmプリント範囲)(),
            Harness.Act(Sub() strRead = IO.File.ReadAllLines(Harness.LayoutFile, Shift_JIS)),
            Harness.Key(Of Frmプリント範囲.mFrmプリント範囲)(17),
            Harness.Shown(Of FrmMT0910_設定)(),
            Harness.Act(Sub() Harness.OpenForm(Of FrmMT0910_設定)().cboプリンター.Text = strName),
            Harness.Key(Of FrmMT0910_設定)(intKey),
            Harness.WaitFor(Function() Harness.OpenForm(Of FrmMT0910_設定)() Is Nothing),
            Harness.Key(Of Frmプリント範囲.mFrmプリント範囲)(1))
        Return strRead
    End Function

    <Fact>
    Public Sub F12_SavesPrinterName_ShownInHeaderAtNextStart()
        Harness.NewDatabase()
        Dim strBefore() As String = RunSettings("経理プリンター 2", 12)
        Dim strAfter() As String = IO.File.ReadAllLines(Harness.LayoutFile, Shift_JIS)
        ' After F12 only the printer element differs: it was empty and now holds the typed name.
        Assert.Contains("  <Xmlプリンター>経理プリンター 2</Xmlプリンター>", strAfter)
        Assert.Contains("  <Xmlプリンター />", strBefore)
        Assert.Equal(strBefore.Where(Function(s) Not s.Contains("Xmlプリンター")), strAfter.Where(Function(s) Not s.Contains("Xmlプリンター")))

        Dim strHeader As String = ""
        ' A second start reads the saved name back and shows it in header label lblHP11.
        Harness.Run(Harness.Shown(Of Frmプリント範囲.mFrmプリント範囲)(),
            Harness.Act(Sub() strHeader = R().CntHP.Controls("lblHP11").Text),
            Harness.Key(Of Frmプリント範囲.mFrmプリント範囲)(1))
        Assert.Equal("経理プリンター 2", strHeader)
        Assert.Empty(Harness.Messages)
    End Sub

    <Fact>
    Public Sub F1_LeavesLayoutFileAsItWas()
        Harness.NewDatabase()
        Dim strBefore() As String = RunSettings("使わない", 1)
        ' F1 closes 設定 without writing, so every line matches the file as it was before.
        Assert.Equal(strBefore, IO.File.ReadAllLines(Harness.LayoutFile, Shift_JIS))
        Assert.Empty(Harness.Messages)
    End Sub
End Class
