Option Strict Off
Option Explicit On

Namespace Global.NnsTextBox
    ''' <summary>A TextBox that takes no more typing than mintMaxByte Shift_JIS bytes (0: no limit).</summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

        Private Shared ReadOnly mEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Public mintMaxByte As Integer
        Private mblnEnabled As Boolean = True

        ''' <summary>
        ''' The box's own setting. Under Mono a modal window over the form makes the inherited
        ''' Enabled read False, which the code would take for a locked box.
        ''' </summary>
        Public Shadows Property Enabled As Boolean
            Get
                Return mblnEnabled
            End Get
            Set(ByVal value As Boolean)
                mblnEnabled = value
                MyBase.Enabled = value
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If mintMaxByte > 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                Dim strNew As String = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength) & e.KeyChar
                If mEnc.GetByteCount(strNew) > mintMaxByte Then e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub
    End Class
End Namespace
