Option Strict Off
Option Explicit On

Namespace Global.Frm買掛売掛明細

    Public Structure udtPara基本
        Dim blnWhereFlag As Boolean
        Dim lngFrom As Long
        Dim lngTo As Long
        Dim intGroup As Integer
    End Structure

    Public Structure udtPara取得
        Dim blnGetFlag As Boolean
        Dim intTotal41 As Integer
    End Structure

    Public Structure udtPara明細
        Dim blnGetFlag As Boolean
    End Structure

    Public Structure udtParaヒント
        Dim strHinto As String
    End Structure

    ''' <summary>
    ''' The ledger query form (skeleton: its query is the F12 抽出 work).
    ''' </summary>
    Public Class mFrm買掛売掛明細
        Inherits Form

        Public gcnnMate As NpgsqlConnection
        Public gPara基本(10) As udtPara基本
        Public gPara取得(41) As udtPara取得
        Public gPara明細(24) As udtPara明細
        Public gParaヒント(5) As udtParaヒント
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gblnCancel As Boolean
        Public gudtOutTable_1 As New DataTable

        Public Sub subPara_new()
        End Sub
    End Class
End Namespace
