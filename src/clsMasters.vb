Option Strict Off
Option Explicit On

''' <summary>
''' What every master class shares: the shared connection, the owner class and the queries.
''' </summary>
Public Class clsMaster
    ''' <summary>
    ''' Not opened here: an open connection has to be assigned before any query.
    ''' </summary>
    Public mcnnMate As NpgsqlConnection
    Public mobjcommDB As clsCommDB

    ''' <summary>Fills dtb with the rows of strSQL; False on a database error.</summary>
    Public Function pfcSQL_DataTable_EXEC(ByVal strSQL As String, ByVal dtb As DataTable, ByVal ParamArray args() As Object) As Boolean
        ' Rows are added to whatever dtb already holds, so a caller that needs only fresh rows
        ' clears it first, as Fnc顧客売掛範囲取得_CCD does; any exception becomes False.
        Try
            Using cmd As New NpgsqlCommand(strSQL, mcnnMate)
                For intI As Integer = 0 To args.Length - 1
                    ' Named by position to match @p0, @p1 … in the SQL.
                    cmd.Parameters.AddWithValue("p" & intI, args(intI))
                Next
                Using da As New NpgsqlDataAdapter(cmd)
                    da.Fill(dtb)
                End Using
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The first row of strSQL, or Nothing when there is none or the query fails.</summary>
    Protected Function fncRow(ByVal strSQL As String, ByVal ParamArray args() As Object) As DataRow
        ' A new table on each call, so no rows carry over between lookups.
        Dim dtb As New DataTable
        ' A failed query and an empty result both give Nothing, so callers cannot tell them apart.
        If pfcSQL_DataTable_EXEC(strSQL, dtb, args) AndAlso dtb.Rows.Count > 0 Then
            Return dtb.Rows(0)
        End If
        Return Nothing
    End Function
End Class

''' <summary>店舗マスタ (TENPO).</summary>
Public Class clsTenpo
    Inherits clsMaster

    Public Structure udtTENPO
        Dim mintKAISYA As Integer
        Dim mintCD As Integer
        Dim mstrNAME As String
        Dim mstrFBANK As String
        Dim mstrFSTEN As String
        Dim mintKKUBN As Integer
        Dim mlngFKOZA As Long
        Dim mstrFNAME As String
    End Structure

    ''' <summary>
    ''' A single slot: callers put the company and code into slot 0 as the key, then fnc店舗_get fills
    ''' the rest of the same slot.
    ''' </summary>
    Public mudtTENPO(0) As udtTENPO
    ''' <summary>
    ''' Used only by Fnc店舗をDataTableへ; fnc店舗_get takes its company from mudtTENPO(0).
    ''' </summary>
    Public mintKAISYA As Integer

    Public Sub psbClear()
        ' Resets every field, key included: strings become Nothing and numbers 0.
        mudtTENPO(0) = New udtTENPO
    End Sub

    ''' <summary>Reads the store of mudtTENPO(0) (company, code) with its bank details.</summary>
    Public Function fnc店舗_get() As Boolean
        ' COALESCE turns NULLs into '' or 0, so the assignments below never receive DBNull.
        Dim dRow As DataRow = fncRow("SELECT COALESCE(NAME,'') AS NAME, COALESCE(FBANK,'') AS FBANK, COALESCE(FSTEN,'') AS FSTEN, COALESCE(KKUBN,0) AS KKUBN, COALESCE(FKOZA,0) AS FKOZA, COALESCE(FNAME,'') AS FNAME FROM TENPO WHERE KAISYA = @p0 AND CD = @p1", mudtTENPO(0).mintKAISYA, mudtTENPO(0).mintCD)
        ' When the store is not found, the fields keep their previous values.
        If dRow Is Nothing Then Return False
        With mudtTENPO(0)
            .mstrNAME = dRow("NAME")
            .mstrFBANK = dRow("FBANK")
            .mstrFSTEN = dRow("FSTEN")
            .mintKKUBN = dRow("KKUBN")
            .mlngFKOZA = dRow("FKOZA")
            .mstrFNAME = dRow("FNAME")
        End With
        Return True
    End Function

    ''' <summary>Fills dtb with the company's stores (column TENPOCD) from strFrom to strTo.</summary>
    Public Function Fnc店舗をDataTableへ(ByVal dtb As DataTable, ByVal strFrom As String, ByVal strTo As String) As Boolean
        ' CInt runs before the query and outside its Try, so non-numeric text throws instead of
        ' returning False; with '1' and '20', codes 1 to 20 inclusive are added in code order, and
        ' dtb is not cleared first.
        Return pfcSQL_DataTable_EXEC("SELECT CD AS TENPOCD FROM TENPO WHERE KAISYA = @p0 AND CD BETWEEN @p1 AND @p2 ORDER BY CD", dtb, mintKAISYA, CInt(strFrom), CInt(strTo))
    End Function
End Class

''' <summary>部門マスタ (BUMON).</summary>
Public Class clsBumon
    Inherits clsMaster
    Public mintKaisya As Integer
    Public mintCd As Integer
    Public mstrBumon_Name As String = ""

    Public Function fncBumon_Check() As Boolean
        Dim dRow As DataRow = fncRow("SELECT COALESCE(NAME,'') AS NAME FROM BUMON WHERE KAISYA = @p0 AND CD = @p1", mintKaisya, mintCd)
        ' Set on every call, to '' when the row is not found, so no earlier name survives a failed
        ' lookup.
        mstrBumon_Name = If(dRow Is Nothing, "", CStr(dRow("NAME")))
        Return dRow IsNot Nothing
    End Function
End Class

''' <summary>顧客マスタ (KMF).</summary>
Public Class clsKMF
    Inherits clsMaster

    Public Structure udtKMF
        Dim mintKAISYA As Integer
        Dim mlngCD As Long
        Dim mstrNAME As String
        Dim mstrZIPCD As String
        Dim mstrADDR1 As String
        Dim mstrADDR2 As String
        Dim mstrADDR3 As String
        Dim mstrTEL As String
        Dim mintSIME As Integer
    End Structure

    ''' <summary>
    ''' Slot 0 is both the key and the result for fnc顧客_get and Fnc締日のチェック, while fncKmf_Check uses
    ''' mintKaisya and mlngCd, and the range query uses mintKaisya.
    ''' </summary>
    Public mudtKMF(0) As udtKMF
    Public mintKaisya As Integer
    Public mlngCd As Long
    Public mstrKmf_Name As String = ""

    Public Sub sub顧客_Clear_All()
        mudtKMF(0) = New udtKMF
    End Sub

    ''' <summary>Reads the customer of mudtKMF(0) (company, code) into mudtKMF(0).</summary>
    Public Function fnc顧客_get() As Boolean
        Dim dRow As DataRow = fncRow("SELECT COALESCE(NAME,'') AS NAME, COALESCE(ZIPCD,'') AS ZIPCD, COALESCE(ADDR1,'') AS ADDR1, COALESCE(ADDR2,'') AS ADDR2, COALESCE(ADDR3,'') AS ADDR3, COALESCE(TEL,'') AS TEL, COALESCE(SIME,0) AS SIME FROM KMF WHERE KAISYA = @p0 AND CD = @p1", mudtKMF(0).mintKAISYA, mudtKMF(0).mlngCD)
        If dRow Is Nothing Then Return False
        With mudtKMF(0)
            .mstrNAME = dRow("NAME")
            .mstrZIPCD = dRow("ZIPCD")
            .mstrADDR1 = dRow("ADDR1")
            .mstrADDR2 = dRow("ADDR2")
            .mstrADDR3 = dRow("ADDR3")
            .mstrTEL = dRow("TEL")
            .mintSIME = dRow("SIME")
        End With
        Return True
    End Function

    Public Function fncKmf_Check() As Boolean
        Dim dRow As DataRow = fncRow("SELECT COALESCE(NAME,'') AS NAME FROM KMF WHERE KAISYA = @p0 AND CD = @p1", mintKaisya, mlngCd)
        mstrKmf_Name = If(dRow Is Nothing, "", CStr(dRow("NAME")))
        Return dRow IsNot Nothing
    End Function

    ''' <summary>1 when the customer of mudtKMF(0) closes on intSime, else 0.</summary>
    Public Function Fnc締日のチェック(ByVal intSime As Integer) As Integer
        ' Re-reads the customer on every call, and a missing customer gives 0 just as a different
        ' closing day does; SIME 20 gives 1 for intSime 20 and 0 for intSime 25.
        If fnc顧客_get() AndAlso mudtKMF(0).mintSIME = intSime Then Return 1
        Return 0
    End Function

    ''' <summary>
    ''' Fills dtb (column TOKUI, by code) with the company's customers whose code is in
    ''' [lngFrom, lngTo] and whose closing day is in [intSimeFrom, intSimeTo].
    ''' </summary>
    Public Function Fnc顧客売掛範囲取得_CCD(ByVal dtb As DataTable, ByVal lngFrom As Long, ByVal lngTo As Long, ByVal intSimeFrom As Integer, ByVal intSimeTo As Integer) As Boolean
        ' Cleared first, so repeated calls do not pile up rows.
        dtb.Clear()
        ' Both ranges are inclusive: lngFrom 1, lngTo 999, intSimeFrom 0 and intSimeTo 31 take
        ' customers 1 to 999 with any closing day from 0 to 31.
        Return pfcSQL_DataTable_EXEC("SELECT CD AS TOKUI FROM KMF WHERE KAISYA = @p0 AND CD BETWEEN @p1 AND @p2 AND SIME BETWEEN @p3 AND @p4 ORDER BY CD", dtb, mintKaisya, lngFrom, lngTo, intSimeFrom, intSimeTo)
    End Function
End Class

''' <summary>商品マスタ (SYOHN).</summary>
Public Class clsSyohn
    Inherits clsMaster
    Public mintKaisya As Integer
    Public mintTenpo As Integer
    Public mlngCd As Long
    Public mintSyohnTenpoLock As Integer
    Public mstrSyohn_Name As String = ""

    ''' <summary>Looks the product up under mintTenpo when mintSyohnTenpoLock is 1, else under store 0.</summary>
    Public Function fncSyohn_Check() As Boolean
        ' With mintSyohnTenpoLock 1 and mintTenpo 3 the row looked up is TENPO 3; with a lock of 0
        ' or 2 it is TENPO 0.
        Dim dRow As DataRow = fncRow("SELECT COALESCE(NAME,'') AS NAME FROM SYOHN WHERE KAISYA = @p0 AND TENPO = @p1 AND CD = @p2", mintKaisya, If(mintSyohnTenpoLock = 1, mintTenpo, 0), mlngCd)
        mstrSyohn_Name = If(dRow Is Nothing, "", CStr(dRow("NAME")))
        Return dRow IsNot Nothing
    End Function
End Class

''' <summary>名称マスタ (SNAME): names and settings by main and sub code.</summary>
Public Class clsSname
    Inherits clsMaster

    Public Structure udtSNAME
        Dim mintKAISYA As Integer
        Dim mintMAIN As Integer
        Dim mlngSUB As Long
        Dim mstrNAME As String
        Dim mdecVALUE1 As Decimal
    End Structure

    Public mudtSNAME(0) As udtSNAME
    Public mintKaisya As Integer
    Public mintMain As Integer
    Public mlngSub As Long
    Public mstrSname_Name As String = ""

    ''' <summary>
    ''' Both lookups go through here, so they read the same columns with the same NULL defaults.
    ''' </summary>
    Private Function fncSname_Row(ByVal intKaisya As Integer, ByVal intMain As Integer, ByVal lngSub As Long) As DataRow
        Return fncRow("SELECT COALESCE(NAME,'') AS NAME, COALESCE(VALUE1,0) AS VALUE1 FROM SNAME WHERE KAISYA = @p0 AND MAIN = @p1 AND SUB = @p2", intKaisya, intMain, lngSub)
    End Function

    ''' <summary>Reads the entry of mudtSNAME(0) (company, main, sub) into its name and VALUE1.</summary>
    Public Function fncその他名_get() As Boolean
        ' With on an array element works on the element itself, so the assignments below land in
        ' mudtSNAME(0).
        With mudtSNAME(0)
            Dim dRow As DataRow = fncSname_Row(.mintKAISYA, .mintMAIN, .mlngSUB)
            ' Returning here leaves the name and VALUE1 as they were.
            If dRow Is Nothing Then Return False
            .mstrNAME = dRow("NAME")
            .mdecVALUE1 = dRow("VALUE1")
        End With
        Return True
    End Function

    ''' <summary>
    ''' Uses the separate fields mintKaisya, mintMain and mlngSub, not mudtSNAME(0).
    ''' </summary>
    Public Function fncSname_Check() As Boolean
        Dim dRow As DataRow = fncSname_Row(mintKaisya, mintMain, mlngSub)
        mstrSname_Name = If(dRow Is Nothing, "", CStr(dRow("NAME")))
        Return dRow IsNot Nothing
    End Function
End Class

''' <summary>税マスタ: the program only hands it the connection.</summary>
Public Class clsTaxMF
    Inherits clsMaster
End Class

''' <summary>システムマスタ (SYSTM).</summary>
Public Class clsSystm
    Inherits clsMaster

    Public Structure udtSYSTM
        Dim mintKAISYA As Integer
        Dim mstrNM As String
        Dim mstrZIPCD As String
        Dim mstrADDR1 As String
        Dim mstrADDR2 As String
        Dim mstrTEL As String
        Dim mstrFAX As String
        Dim mintHAJIME As Integer
        Dim mintSIME As Integer
    End Structure

    Public mudtSYSTM(0) As udtSYSTM

    Public Sub subシステム_Clear_All()
        ' Strings are set to '' rather than Nothing, unlike psbClear and sub顧客_Clear_All;
        ' mintKAISYA goes back to 0, so callers set it again before fncシステム_get.
        mudtSYSTM(0) = New udtSYSTM With {.mstrNM = "", .mstrZIPCD = "", .mstrADDR1 = "", .mstrADDR2 = "", .mstrTEL = "", .mstrFAX = ""}
    End Sub

    Public Function fncシステム_get() As Boolean
        ' Keyed by company alone; if several rows match, fncRow takes the first.
        Dim dRow As DataRow = fncRow("SELECT COALESCE(NM,'') AS NM, COALESCE(ZIPCD,'') AS ZIPCD, COALESCE(ADDR1,'') AS ADDR1, COALESCE(ADDR2,'') AS ADDR2, COALESCE(TEL,'') AS TEL, COALESCE(FAX,'') AS FAX, COALESCE(HAJIME,0) AS HAJIME, COALESCE(SIME,0) AS SIME FROM SYSTM WHERE KAISYA = @p0", mudtSYSTM(0).mintKAISYA)
        If dRow Is Nothing Then Return False
        With mudtSYSTM(0)
            .mstrNM = dRow("NM")
            .mstrZIPCD = dRow("ZIPCD")
            .mstrADDR1 = dRow("ADDR1")
            .mstrADDR2 = dRow("ADDR2")
            .mstrTEL = dRow("TEL")
            .mstrFAX = dRow("FAX")
            .mintHAJIME = dRow("HAJIME")
            .mintSIME = dRow("SIME")
        End With
        Return True
    End Function
End Class
