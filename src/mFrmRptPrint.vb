Option Strict Off
Option Explicit On

''' <summary>The report preview window (skeleton).</summary>
Public Class mFrmRptPrint
    Inherits Form

    Public WithEvents CntFP As New CntFP

    Public Sub New()
        gcntFP = CntFP
    End Sub
End Class
