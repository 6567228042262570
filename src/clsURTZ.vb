Option Strict Off
Option Explicit On

''' <summary>
''' 売掛台帳 (URTZT): the carry-forward writes. Both writes run in mtrnOracle; on a database error
''' they roll it back and return False.
''' </summary>
Public Class clsURTZ
    Inherits clsMaster

    Public Structure udtKey
        Dim intS_DATE As Integer
        Dim intTENPO As Integer
        Dim intKUBN As Integer
        Dim lngKYAKU As Long
        Dim lngCCD As Long
        Dim intDDATE As Integer
        Dim intDENP As Integer
    End Structure

    Public Structure udtT
        Dim intDKUBN As Integer
        Dim DecDATA1 As Decimal
    End Structure

    Public mtrnOracle As NpgsqlTransaction
    Public mintKaisya As Integer
    Public mudtKey As udtKey
    Public mudtT(0) As udtT
    Public mlngTANTO As Long
    Public mintTNMTNO As Integer
    Public mstrPGMID As String

    Public Sub subURTZT_Work_clear(ByVal intNo As Integer)
        If intNo > UBound(mudtT) Then ReDim Preserve mudtT(intNo)
        mudtT(intNo) = New udtT
    End Sub

    Private Function fncExec(ByVal strSQL As String, ByVal ParamArray args() As Object) As Boolean
        ' A transaction rolled back by an earlier failure of the run takes no more writes.
        If mtrnOracle.Connection Is Nothing Then Return False
        Try
            Using cmd As New NpgsqlCommand(strSQL, mcnnMate, mtrnOracle)
                For intI As Integer = 0 To args.Length - 1
                    cmd.Parameters.AddWithValue("p" & intI, args(intI))
                Next
                cmd.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            mtrnOracle.Rollback()
            Return False
        End Try
    End Function

    ''' <summary>Deletes the customer's carry rows (KUBN 0) of the store range dated on or after intDate.</summary>
    Public Function Fnc売掛更新以後データ削除(ByVal intTenpoFrom As Integer, ByVal intTenpoTo As Integer, ByVal lngKyaku As Long, ByVal intDate As Integer) As Boolean
        Return fncExec("DELETE FROM URTZT WHERE KAISYA = @p0 AND TENPO BETWEEN @p1 AND @p2 AND KYAKU = @p3 AND KUBN = 0 AND S_DATE >= @p4", mintKaisya, intTenpoFrom, intTenpoTo, lngKyaku, intDate)
    End Function

    ''' <summary>Inserts one carry row from mudtKey and work slot intNo.</summary>
    Public Function Fnc売掛繰越(ByVal intNo As Integer) As Boolean
        With mudtKey
            Return fncExec("INSERT INTO URTZT (KAISYA, S_DATE, TENPO, REGNO, DENP, KUBN, DKUBN, KYAKU, CCD, DDATE, URI, HENPIN, NYUKIN, TAX, KURI, BIKOU, BIKOU1, TANTO, TNMTNO, PGMID) " &
                           "VALUES (@p0, @p1, @p2, 0, @p3, @p4, @p5, @p6, @p7, @p8, 0, 0, 0, 0, @p9, '', '', @p10, @p11, @p12)",
                           mintKaisya, .intS_DATE, .intTENPO, .intDENP, .intKUBN, mudtT(intNo).intDKUBN, .lngKYAKU, .lngCCD, .intDDATE, mudtT(intNo).DecDATA1, mlngTANTO, mintTNMTNO, mstrPGMID)
        End With
    End Function
End Class
