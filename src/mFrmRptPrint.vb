Option Strict Off
Option Explicit On

''' <summary>
''' The preview: runs a report and draws its pages. F1 戻る closes, F2/PageUp and F3/PageDown page;
''' the list on the left holds the report's bookmarks and jumps to their pages.
''' </summary>
Public Class mFrmRptPrint
    Inherits Form

    ''' <summary>
    ''' The constructor also stores this panel in gcntFP, replacing whatever that held, each time a
    ''' preview is created.
    ''' </summary>
    Public WithEvents CntFP As New CntFP
    ''' <summary>
    ''' Double buffering avoids flicker on repaint, and ResizeRedraw repaints the whole page on
    ''' resize, because the scale depends on the panel's size.
    ''' </summary>
    Private WithEvents pnlPage As New DoubleBufferedPanel
    Private WithEvents lstMark As New ListBox
    ''' <summary>The report shown; its Pages hold what is drawn.</summary>
    Public mrpt As DataDynamics.ActiveReports.ActiveReport
    ''' <summary>The page shown, from 0.</summary>
    Public mintPage As Integer

    Private Class DoubleBufferedPanel
        Inherits Panel
        Public Sub New()
            Me.DoubleBuffered = True
            Me.ResizeRedraw = True
        End Sub
    End Class

    Public Sub New()
        gcntFP = CntFP
        Me.Text = "請求書 プレビュー"
        Me.Size = New Size(1000, 1000)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.KeyPreview = True
        pnlPage.Dock = DockStyle.Fill
        pnlPage.BackColor = Color.Gray
        lstMark.Dock = DockStyle.Left
        lstMark.Width = 180
        ' Docking is laid out from the last-added control back, so CntFP and lstMark claim their
        ' edges and pnlPage fills what is left.
        Me.Controls.Add(pnlPage)
        Me.Controls.Add(lstMark)
        Me.Controls.Add(CntFP)
        CntFP.mcntFPintF_FUNC(1) = True : CntFP.mcntFPstrL_NAME(1) = "F1" : CntFP.mcntFPstrB_NAME(1) = "戻る"
        CntFP.mcntFPcolBColor(1) = Color.LightCoral
        CntFP.mcntFPintF_FUNC(2) = True : CntFP.mcntFPstrL_NAME(2) = "F2" : CntFP.mcntFPstrB_NAME(2) = "前頁"
        CntFP.mcntFPintF_FUNC(3) = True : CntFP.mcntFPstrL_NAME(3) = "F3" : CntFP.mcntFPstrB_NAME(3) = "次頁"
        CntFP.cntsubFP_Disp(1)
    End Sub

    ''' <summary>Runs the report and shows its pages until F1 戻る.</summary>
    Public Sub psbPreview(ByVal rpt As DataDynamics.ActiveReports.ActiveReport)
        mrpt = rpt
        ' Run has to come before Pages and Bookmarks are read.
        rpt.Run()
        lstMark.Items.Clear()
        ' Items are added in Bookmarks order, because lstMark_SelectedIndexChanged uses the list
        ' index to index rpt.Bookmarks.
        For Each kv As KeyValuePair(Of String, Integer) In rpt.Bookmarks
            lstMark.Items.Add(kv.Key)
        Next
        ' The page is set before ShowDialog, so the first paint already has a page to draw.
        subPage(0)
        Me.ShowDialog()
    End Sub

    Private Sub subPage(ByVal intPage As Integer)
        ' Clamps to 0 through Count−1: F2 on page 0 stays on 0, and with 5 pages F3 on page 4
        ' stays on 4; with no pages Count−1 is −1 and Max gives 0.
        mintPage = Math.Max(0, Math.Min(intPage, mrpt.Pages.Count - 1))
        ' Shown counting from 1: page index 2 of 5 reads "3 / 5 ページ".
        CntFP.mcntFPstrMsg = (mintPage + 1) & " / " & mrpt.Pages.Count & " ページ"
        CntFP.cntsubFP_Disp(5)
        pnlPage.Invalidate()
    End Sub

    Private Sub subKey(ByVal intKey As Integer)
        Select Case intKey
            Case 1 : Me.Close()
            Case 2 : subPage(mintPage - 1)
            Case 3 : subPage(mintPage + 1)
        End Select
    End Sub

    Private Sub CntFP_CntFP_Click(ByVal intKey As Integer) Handles CntFP.CntFP_Click
        subKey(intKey)
    End Sub

    Private Sub mFrmRptPrint_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Dim intKey As Integer = CntFP.fncKeyNo(e)
        ' PageUp and PageDown override whatever fncKeyNo returned.
        If e.KeyCode = Keys.PageUp Then intKey = 2
        If e.KeyCode = Keys.PageDown Then intKey = 3
        If intKey > 0 Then
            ' Handled keeps the key from also reaching the focused control.
            e.Handled = True
            subKey(intKey)
        End If
    End Sub

    Private Sub lstMark_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstMark.SelectedIndexChanged
        ' Index −1, as when the list is cleared, is ignored.
        If lstMark.SelectedIndex >= 0 Then subPage(mrpt.Bookmarks(lstMark.SelectedIndex).Value)
    End Sub

    ''' <summary>Draws the page scaled to the panel's height (or width), centred, in pixels.</summary>
    Private Sub pnlPage_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles pnlPage.Paint
        If mrpt Is Nothing OrElse mrpt.Pages.Count = 0 Then Exit Sub
        Dim g As Graphics = e.Graphics
        ' k is pixels per page unit: the smaller of the two fits with a 10-pixel margin on each
        ' side, so an 880-pixel usable height and a page height of 11 give k = 80.
        Dim k As Single = Math.Min((pnlPage.Height - 20) / mrpt.PageHeight, (pnlPage.Width - 20) / mrpt.PageWidth)
        ' Centred across, with a fixed 10 pixels at the top.
        Dim x0 As Single = (pnlPage.Width - mrpt.PageWidth * k) / 2, y0 As Single = 10
        g.FillRectangle(Brushes.White, x0, y0, mrpt.PageWidth * k, mrpt.PageHeight * k)
        For Each it As DataDynamics.ActiveReports.PageItem In mrpt.Pages(mintPage).Items
            Select Case it.Kind
                Case DataDynamics.ActiveReports.ItemKind.Line
                    g.DrawLine(Pens.Black, x0 + it.X * k, y0 + it.Y * k, x0 + it.X2 * k, y0 + it.Y2 * k)
                Case DataDynamics.ActiveReports.ItemKind.Image
                    ' r is the smaller of the two scale factors, so the image keeps its aspect
                    ' ratio inside its box.
                    Dim r As Single = Math.Min(it.Width * k / it.Image.Width, it.Height * k / it.Image.Height)
                    g.DrawImage(it.Image, x0 + it.X * k, y0 + it.Y * k, it.Image.Width * r, it.Image.Height * r)
                Case Else
                    ' Font sizes are points, 1/72 inch.
                    Using fnt As New Font("IPAGothic", Math.Max(it.FontSize / 72.0F * k, 1), If(it.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel),
                          sf As New StringFormat With {.Alignment = it.Align, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap}
                        ' The text sits vertically centred in its box, aligned across by it.Align,
                        ' and NoWrap keeps it on one line.
                        g.DrawString(it.Text, fnt, Brushes.Black, New RectangleF(x0 + it.X * k, y0 + it.Y * k, it.Width * k, it.Height * k), sf)
                    End Using
            End Select
        Next
    End Sub
End Class
