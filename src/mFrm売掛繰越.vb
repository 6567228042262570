Option Strict Off
Option Explicit On

''' <summary>
''' The totals grid shown after F12 抽出: gdtbTotal read-only, with the column titles of the
''' layout's 帳票ヘッダーA line. F1 closes it; F5 to F8 raise Frm売掛繰越_Out, F5 after the
''' statement preview.
''' </summary>
Public Class mFrm売掛繰越
    Inherits Form

    ''' <summary>
    ''' The argument is the function key, 5 to 8.
    ''' </summary>
    Public Event Frm売掛繰越_Out(ByVal e As Integer)

    Public WithEvents CntHP As New CntHP
    Public WithEvents CntFP As New CntFP
    ''' <summary>
    ''' Load finds the columns by name, so they have to exist by the time the form loads; any that
    ''' are absent are skipped.
    ''' </summary>
    Public dgv1 As New DataGridView

    Public Sub New()
        Me.Font = New Font("IPAGothic", 10)
        Me.ClientSize = New Size(1000, 720)
        Me.KeyPreview = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = gstrPGMID
        With dgv1
            .Name = "dgv1"
            .Dock = DockStyle.Fill
            .ReadOnly = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
        End With
        ' The fill control goes first so that the header and the panel keep their edges.
        Me.Controls.Add(dgv1)
        Me.Controls.Add(CntHP)
        Me.Controls.Add(CntFP)
    End Sub

    Private Sub mFrm売掛繰越_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' strCol(i) takes title mstrHeaderNm(i+1); column 1, the name, is 300 wide and the others
        ' 110, and from column 2 on amounts are right-aligned as #,##0, so 1234567 shows as
        ' 1,234,567.
        Dim strCol() As String = {"KYAKUCD", "KYAKUNM", "ZENZAN", "NYU", "KURI", "URI", "ZAN"}
        With gudt帳票ヘッダー項目Data(1)
            Dim strTitle() As String = {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5, .mstrHeaderNm6, .mstrHeaderNm7}
            For intI As Integer = 0 To strCol.Length - 1
                Dim col As DataGridViewColumn = dgv1.Columns(strCol(intI))
                If col Is Nothing Then Continue For
                col.HeaderText = Trim(strTitle(intI))
                col.Width = If(intI = 1, 300, 110)
                If intI >= 2 Then
                    col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                    col.DefaultCellStyle.Format = "#,##0"
                End If
            Next
        End With
        ' SEIKYSEQ stays in the data but is hidden.
        If dgv1.Columns("SEIKYSEQ") IsNot Nothing Then dgv1.Columns("SEIKYSEQ").Visible = False
        dgv1.Focus()
    End Sub

    Private Sub mFrm売掛繰越_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Dim intKey As Integer = CntFP.fncKeyNo(e)
        If intKey = 0 Then Return
        e.Handled = True
        subKey_Out(intKey)
    End Sub

    Private Sub CntFP_CntFP_Click(ByVal intKey As Integer) Handles CntFP.CntFP_Click
        subKey_Out(intKey)
    End Sub

    Private Sub subKey_Out(ByVal intKey As Integer)
        ' A key whose function is not switched on in CntFP does nothing, whether pressed or
        ' clicked.
        If Not CntFP.mcntFPintF_FUNC(intKey) Then Return
        Select Case intKey
            Case 1
                Me.Close()
            Case 5 To 8
                If intKey = 5 Then
                    ' Slashes are stripped before CInt, so text in yyyy/mm/dd form becomes a
                    ' yyyymmdd integer; text that is still not numeric throws.
                    gintSEIKYU_DATE = CInt(Replace(gFrmプリント範囲.txt日付To.Text, "/", ""))
                    ' A new print number is drawn before each preview, so every F5 uses one up.
                    gobjCommDB.pfcGetPrintSEQ_999()
                    Using frm As New mFrmRptPrint
                        ' psbPreview is modal, so the event below is raised only after the preview
                        ' closes.
                        frm.psbPreview(New RptMT0910_S_Out)
                    End Using
                End If
                RaiseEvent Frm売掛繰越_Out(intKey)
        End Select
    End Sub
End Class
