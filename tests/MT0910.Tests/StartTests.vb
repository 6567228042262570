Imports Frmプリント範囲

''' <summary>The start job: settings, database, layout file, header; F1 終了 saves the staff code.</summary>
Public Class StartTests
    ''' <summary>
    ''' Returns the visible range form, or Nothing while it is not shown.
    ''' </summary>
    Private Shared Function Range() As mFrmプリント範囲
        Return Harness.OpenForm(Of mFrmプリント範囲)()
    End Function

    <Fact>
    Public Sub Start_WritesLayoutShowsHeader_AndF1SavesStaffCode()
        Harness.NewDatabase()
        Dim strHeader As String = ""
        ' Reads header labels lblHP0–lblHP11, then Shift+F1 (key 13) opens frm担当者, found by name;
        ' staff code 42 is typed and accepted through its accept button.
        Harness.Run(
            Harness.Shown(Of mFrmプリント範囲)(),
            Harness.Act(Sub() strHeader = String.Join("|", Enumerable.Range(0, 12).Select(Function(i) Range().CntHP.Controls("lblHP" & i).Text))),
            Harness.Key(Of mFrmプリント範囲)(13),
            Harness.WaitFor(Function() Application.OpenForms("frm担当者") IsNot Nothing),
            Harness.Act(Sub()
                            Dim frm As Form = Application.OpenForms("frm担当者")
                            frm.Controls("txt担当者").Text = "42"
                            frm.AcceptButton.PerformClick()
                        End Sub),
            Harness.WaitFor(Function() Range().CntHP.Controls("lblHP8").Text = "00042"),
            Harness.Key(Of mFrmプリント範囲)(1))

        ' Values come from WriteSettings in NewDatabase: store 1, terminal 7, staff 00001; the
        ' last three labels are empty.
        Assert.Equal("売 掛 請 求 処 理|テスト店|Ver 1.0.0.0|店舗番号:|1|端末番号:|7|担当者:|00001|||", strHeader)
        Assert.Contains("<Xml帳票ヘッダーA>Dummy,得意先,得意先名称,前回請求額", IO.File.ReadAllText(Harness.LayoutFile, Text.Encoding.GetEncoding("Shift_JIS")))
        ' F1 終了 writes the new staff code into the settings file.
        Assert.Contains("<Xml担当者>00042</Xml担当者>", IO.File.ReadAllText(Harness.IniFile("初期設定.xml")))
        Assert.Empty(Harness.Messages)
    End Sub

    <Fact>
    Public Sub UnreadableLayoutFile_ShowsMessage90_AndEnds()
        Harness.NewDatabase()
        ' A truncated XML file; Run gets no steps, so the program has to show the message and end
        ' by itself, or Run fails.
        IO.File.WriteAllText(Harness.LayoutFile, "<XmlData><broken")
        Harness.Run()
        Assert.Equal({"画面定義ファイルが読めません。処理を終了します。"}, Harness.Messages.ToArray)
    End Sub
End Class
