Option Strict Off
Option Explicit On

''' <summary>The totals grid shown after F12 抽出 (skeleton).</summary>
Public Class mFrm売掛繰越
    Inherits Form

    Public Event Frm売掛繰越_Out(ByVal e As Integer)

    Public WithEvents CntHP As New CntHP
    Public WithEvents CntFP As New CntFP
    Public dgv1 As New DataGridView
End Class
