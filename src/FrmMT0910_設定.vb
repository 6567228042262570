Option Strict Off
Option Explicit On

''' <summary>The settings dialog (skeleton).</summary>
Public Class FrmMT0910_設定
    Inherits Form
End Class
