Option Strict Off
Option Explicit On

Namespace Global.NnsTextBox
    ''' <summary>A TextBox that takes no more typing than mintMaxByte Shift_JIS bytes (0: no limit).</summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

        Private Shared ReadOnly mEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Public mintMaxByte As Integer

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If mintMaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                Dim strNew As String = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength) & e.KeyChar
                If mEnc.GetByteCount(strNew) > mintMaxByte Then e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class
End Namespace
