Option Strict Off
Option Explicit On

''' <summary>
''' 日付管理: the first and last day of a billing month. With closing day D of 1 to 28 the month
''' runs from the day after D of the month before to D; with 0 or 99 it is the calendar month.
''' </summary>
Public Class cls日付管理
    Public mint期首 As Integer
    Public mint締日 As Integer
    Public mint週開始 As Integer
    Public mintStart年月度 As Integer
    Public mintEnd年月度 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer

    Public Function Fnc年月範囲取得() As Boolean
        Dim dtmStart As New Date(mintStart年月度 \ 100, mintStart年月度 Mod 100, 1)
        Dim dtmEnd As New Date(mintEnd年月度 \ 100, mintEnd年月度 Mod 100, 1)
        If mint締日 >= 1 And mint締日 <= 28 Then
            dtmStart = dtmStart.AddMonths(-1).AddDays(mint締日)
            dtmEnd = dtmEnd.AddDays(mint締日 - 1)
        Else
            dtmEnd = dtmEnd.AddMonths(1).AddDays(-1)
        End If
        mintStart月日付 = CInt(Format(dtmStart, "yyyyMMdd"))
        mintEnd月日付 = CInt(Format(dtmEnd, "yyyyMMdd"))
        Return True
    End Function
End Class
