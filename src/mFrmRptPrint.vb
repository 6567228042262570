Option Strict Off
Option Explicit On

''' <summary>The report preview window (skeleton).</summary>
Public Class mFrmRptPrint
    Inherits Form

    Public WithEvents CntFP As New CntFP

    Public Sub New()
        gcntFP = CntFP
    End Sub

    ''' <summary>Runs the report and shows its pages until F1 戻る.</summary>
    Public Sub psbPreview(ByVal rpt As DataDynamics.ActiveReports.ActiveReport)
    End Sub
End Class
