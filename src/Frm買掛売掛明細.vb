Option Strict Off
Option Explicit On

Namespace Global.Frm買掛売掛明細

    Public Structure udtPara基本
        ''' <summary>
        ''' True adds T.&lt;column&gt; BETWEEN lngFrom AND lngTo to the query. intGroup −1 leaves
        ''' the column out of the grouping; 0–10 group by it, lower numbers first.
        ''' </summary>
        Dim blnWhereFlag As Boolean
        Dim lngFrom As Long
        Dim lngTo As Long
        Dim intGroup As Integer
    End Structure

    Public Structure udtPara取得
        ''' <summary>
        ''' blnGetFlag picks 取得 11–15 and 41. intTotal41 = 1 puts 11 or 12 into the 41 total.
        ''' </summary>
        Dim blnGetFlag As Boolean
        Dim intTotal41 As Integer
    End Structure

    Public Structure udtPara明細
        ''' <summary>
        ''' Selects column n of mstr明細 in detail mode.
        ''' </summary>
        Dim blnGetFlag As Boolean
    End Structure

    Public Structure udtParaヒント
        ''' <summary>
        ''' Index 4 is used when the query reads URTZM, and index 5 when it reads URTZT.
        ''' </summary>
        Dim strHinto As String
    End Structure

    ''' <summary>
    ''' The ledger query form: ShowDialog runs the query its parameters describe on gcnnMate,
    ''' puts the rows in gudtOutTable_1 and closes itself.
    ''' </summary>
    Public Class mFrm買掛売掛明細
        Inherits Form

        Public gcnnMate As NpgsqlConnection
        Public gPara基本(10) As udtPara基本
        Public gPara取得(41) As udtPara取得
        Public gPara明細(24) As udtPara明細
        Public gParaヒント(5) As udtParaヒント
        ''' <summary>
        ''' Only 1 keeps the result in gudtOutTable_1. Any other value still runs the query but
        ''' drops the rows.
        ''' </summary>
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        ''' <summary>
        ''' True shows the form while the query runs; False keeps it fully transparent.
        ''' </summary>
        Public gblnFrmDisp As Boolean
        ''' <summary>
        ''' Set True when the query fails; subPara_new clears it.
        ''' </summary>
        Public gblnCancel As Boolean
        Public gudtOutTable_1 As New DataTable

        ''' <summary>The column of gPara基本(n); its group column is G and the name (S_DATE: GDATE).</summary>
        Private Shared ReadOnly mstr基本() As String = {"", "S_DATE", "TENPO", "", "KYAKU", "KUBN", "DENP", "", "DKUBN", "REGNO", "GYO"}
        ''' <summary>The column of gPara明細(n): 16, 17 texts and 9, 10, 11, 18 codes take MAX, the rest SUM.</summary>
        Private Shared ReadOnly mstr明細() As String = {"", "KURI", "", "URI", "TAX", "", "", "HENPIN", "NYUKIN", "GYO", "JAN", "BUMON", "KOSU", "", "", "", "BIKOU", "BIKOU1", "TAXKUBN", "", "", "UKINS", "URI_ZEINUKI", "HENPIN_ZEINUKI", "UKIN"}
        ''' <summary>The column prefix of 取得 11 to 15.</summary>
        Private Shared ReadOnly mstr取得() As String = {"KURI", "ZZAN", "MEISAI", "URTZM", "ZURTZM"}

        Public Sub New()
            Me.Font = New Font("IPAGothic", 10)
            Me.FormBorderStyle = FormBorderStyle.None
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(220, 32)
            Me.Controls.Add(New Label With {.Text = "抽出中...", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
            subPara_new()
        End Sub

        ''' <summary>Clears every parameter (no filter, no group, nothing to get) and the output table.</summary>
        Public Sub subPara_new()
            gPara基本 = New udtPara基本(10) {}
            For intI As Integer = 0 To 10
                ' Set to −1 because the grouping loop accepts groups 0–10; the default 0 would
                ' group by every column.
                gPara基本(intI).intGroup = -1
            Next
            gPara取得 = New udtPara取得(41) {}
            gPara明細 = New udtPara明細(24) {}
            gParaヒント = New udtParaヒント(5) {}
            gintDataTableNo = 0
            gintBaraType = 0
            gblnCancel = False
            gblnFrmDisp = False
            gudtOutTable_1 = New DataTable
        End Sub

        ''' <summary>Each ShowDialog makes the form visible: the query runs once the dialog is up.</summary>
        Private Sub mFrm買掛売掛明細_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
            If Not Me.Visible Then Return
            ' Opacity 0 hides the form even though ShowDialog has made it visible.
            Me.Opacity = If(gblnFrmDisp, 1, 0)
            ' BeginInvoke runs the query after this event returns, once the dialog's modal loop is
            ' running, so setting DialogResult then ends the dialog.
            Me.BeginInvoke(New MethodInvoker(AddressOf subQuery_Exec))
        End Sub

        Private Sub subQuery_Exec()
            ' Paints the label before the query blocks the UI thread.
            Me.Refresh()
            Dim dtb As New DataTable
            Try
                Using cmd As New NpgsqlCommand("", gcnnMate)
                    cmd.CommandText = fncSQL(cmd)
                    Using da As New NpgsqlDataAdapter(cmd)
                        da.Fill(dtb)
                    End Using
                End Using
            Catch ex As Exception
                MsgBox(ex.Message)
                dtb = New DataTable
                ' On failure, the error is shown and the output becomes an empty table. ShowDialog
                ' still returns OK.
                gblnCancel = True
            End Try
            If gintDataTableNo = 1 Then gudtOutTable_1 = dtb
            Me.DialogResult = DialogResult.OK ' ends ShowDialog whichever window is active
        End Sub

        ''' <summary>
        ''' The select of the parameters, its values put into cmd. 取得 11, 12 and 15 read the
        ''' balance window (C: the customer's newest carry date, store filter applied, before
        ''' F = gPara基本(1).lngFrom); 13 and 14 read the S_DATE filter F to T.
        ''' </summary>
        Private Function fncSQL(ByVal cmd As NpgsqlCommand) As String
            Dim intCode As Integer
            Dim intI As Integer
            Dim blnTotal As Boolean = gPara取得(41).blnGetFlag
            ' Walking downward, the last assignment is the lowest flagged code. With 12 and 14
            ' both set, intCode is 12; with none set, it stays 0.
            For intI = 15 To 11 Step -1
                If gPara取得(intI).blnGetFlag Then intCode = intI
            Next
            ' Detail queries for 14 and 15 read URTZM; all others read URTZT.
            Dim blnURTZM As Boolean = Not blnTotal AndAlso intCode >= 14
            Dim blnWindow As Boolean = blnTotal OrElse intCode = 11 OrElse intCode = 12 OrElse intCode = 15
            Dim strStore As String = If(gPara基本(2).blnWhereFlag, " AND C.TENPO BETWEEN @f2 AND @t2", "")
            ' C is the newest carry row (KUBN 0) of the same company and customer dated before @F,
            ' or 0 when there is none. It reuses @f2 and @t2, which the filter loop adds whenever
            ' the store filter is on.
            Dim strC As String = "COALESCE((SELECT MAX(C.S_DATE) FROM URTZT C WHERE C.KAISYA = T.KAISYA AND C.KYAKU = T.KYAKU AND C.KUBN = 0 AND C.S_DATE < @F" & strStore & "), 0)"
            Dim strWhere As String = " WHERE T.KAISYA = @KAISYA"
            Dim strGroup As String = ""
            Dim strCols As String = ""

            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            ' @F is added only when the query uses the window.
            If blnWindow Then cmd.Parameters.AddWithValue("F", gPara基本(1).lngFrom)
            For intI = 1 To 10
                If mstr基本(intI) = "" OrElse Not gPara基本(intI).blnWhereFlag Then Continue For
                cmd.Parameters.AddWithValue("f" & intI, gPara基本(intI).lngFrom)
                cmd.Parameters.AddWithValue("t" & intI, gPara基本(intI).lngTo)
                ' In window mode the date range comes from @F, so no S_DATE BETWEEN is added,
                ' although f1 and t1 are still passed.
                If Not (intI = 1 AndAlso blnWindow) Then
                    strWhere &= " AND T." & mstr基本(intI) & " BETWEEN @f" & intI & " AND @t" & intI
                End If
            Next
            For intG As Integer = 0 To 10
                For intI = 1 To 10
                    ' Grouping is ordered by group number, then by index. TENPO (2) and KYAKU (4)
                    ' both in group 0 give "T.TENPO, T.KYAKU" and the columns GTENPO and GKYAKU.
                    If gPara基本(intI).intGroup = intG AndAlso mstr基本(intI) <> "" Then
                        strGroup &= If(strGroup = "", "", ", ") & "T." & mstr基本(intI)
                        strCols &= "T." & mstr基本(intI) & " AS G" & If(intI = 1, "DATE", mstr基本(intI)) & ", "
                    End If
                Next
            Next

            If blnTotal Then
                Dim strOr As String = ""
                For intI = 11 To 12
                    If gPara取得(intI).blnGetFlag AndAlso gPara取得(intI).intTotal41 = 1 Then
                        strOr &= If(strOr = "", "", " OR ") & "(" & fnc取得条件(intI, strC) & ")"
                    End If
                Next
                ' With neither 11 nor 12 marked, FALSE selects no rows and the sum comes back as
                ' 0.
                strWhere &= " AND (" & If(strOr = "", "FALSE", strOr) & ")"
                ' Carry rows add KURI; other rows add URI + HENPIN − NYUKIN. A carry of 1000 plus
                ' a slip with URI 300, HENPIN 0 and NYUKIN 200 gives 1100.
                strCols &= "COALESCE(SUM(CASE WHEN T.KUBN = 0 THEN T.KURI ELSE T.URI + T.HENPIN - T.NYUKIN END), 0)::numeric AS TOT1_KURI"
            Else
                strWhere &= " AND " & fnc取得条件(intCode, strC)
                For intI = 1 To 24
                    If Not gPara明細(intI).blnGetFlag OrElse mstr明細(intI) = "" Then Continue For
                    Dim strName As String = mstr明細(intI)
                    ' Alias is U_<prefix>_<column>, so 取得 13 with URI gives U_MEISAI_URI. intCode
                    ' 0 falls back to the KURI prefix.
                    Dim strAs As String = " AS U_" & mstr取得(Math.Max(intCode - 11, 0)) & "_" & strName & ", "
                    Select Case intI
                        Case 16, 17
                            strCols &= "COALESCE(MAX(T." & strName & "), '')" & strAs
                        Case 9, 10, 11, 18
                            strCols &= "COALESCE(MAX(T." & strName & "), 0)" & strAs
                        Case Else
                            strCols &= "COALESCE(SUM(T." & strName & "), 0)::numeric" & strAs
                    End Select
                Next
                ' Removes the trailing ", " left by the loop.
                strCols = strCols.TrimEnd(" "c, ","c)
            End If

            ' The hint is kept as a comment only.
            Dim strHint As String = gParaヒント(If(blnURTZM, 4, 5)).strHinto
            strHint = If(Len(Trim(strHint)) = 0, "", "/* " & Replace(Replace(strHint, "/*", ""), "*/", "") & " */ ")
            ' GROUP BY and ORDER BY use the same list. With no group columns, the aggregates
            ' return a single row.
            Return "SELECT " & strHint & strCols & " FROM " & If(blnURTZM, "URTZM", "URTZT") & " T" & strWhere &
                   If(strGroup = "", "", " GROUP BY " & strGroup & " ORDER BY " & strGroup)
        End Function

        ''' <summary>The rows of 取得 intCode: 11 carry rows dated C, 12 and 15 after C and before F, 13 slips, 14 item lines.</summary>
        Private Function fnc取得条件(ByVal intCode As Integer, ByVal strC As String) As String
            Select Case intCode
                Case 11 : Return "T.KUBN = 0 AND T.S_DATE = " & strC
                Case 12 : Return "T.KUBN <> 0 AND T.S_DATE > " & strC & " AND T.S_DATE < @F"
                Case 13 : Return "T.KUBN <> 0"
                ' Unlike 12, code 15 places no condition on KUBN.
                Case 15 : Return "T.S_DATE > " & strC & " AND T.S_DATE < @F"
                ' Code 14 and intCode 0 add no extra condition.
                Case Else : Return "TRUE"
            End Select
        End Function
    End Class
End Namespace
