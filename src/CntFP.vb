Option Strict Off
Option Explicit On

''' <summary>
''' The function panel at the foot of every screen: the key buttons F1–F12 and Shift+F1–F12
''' (13–24), a message line and a progress bar.
''' </summary>
Public Class CntFP
    Inherits UserControl

    ''' <summary>
    ''' Per-key settings indexed by key number: 1–12 are F1–F12 and 13–24 are Shift+F1–F12. Slot 0
    ''' is reset by mcntFP_Init, but no button reads it. Changes reach the screen only through
    ''' cntsubFP_Disp(1).
    ''' </summary>
    Public mcntFPintF_FUNC(24) As Boolean
    Public mcntFPstrL_NAME(24) As String
    Public mcntFPstrB_NAME(24) As String
    Public mcntFPcolBColor(24) As Color
    Public mcntFPcolFColor(24) As Color
    Public mcntFPstrMsg As String = ""
    ''' <summary>
    ''' Element 0 is the progress maximum and element 1 the current value. Only cntsubFP_Disp(6)
    ''' reads them.
    ''' </summary>
    Public mcntFPintPbar(1) As Integer

    ''' <summary>Raised with the key number when a key button is clicked.</summary>
    Public Event CntFP_Click(ByVal intKey As Integer)

    Private ReadOnly mbtn(24) As Button
    Private ReadOnly mlblMsg As New Label
    Private ReadOnly mPbar As New ProgressBar

    Public Sub New()
        Me.Size = New Size(1000, 110)
        Me.Dock = DockStyle.Bottom
        For intI As Integer = 1 To 24
            Dim btn As New Button
            btn.Name = "btnF" & intI
            btn.Tag = intI
            btn.Size = New Size(80, If(intI <= 12, 44, 26))
            ' Twelve columns sit 82 pixels apart, with an extra 8 pixels before the 5th and 9th
            ' columns to form groups of four. F5 (column 4) lands at x = 4 + 328 + 8 = 340 and F9
            ' (column 8) at 4 + 656 + 16 = 676. The shorter Shift row sits at y 26, just under the
            ' message line.
            btn.Location = New Point(4 + ((intI - 1) Mod 12) * 82 + If(((intI - 1) Mod 12) >= 4, 8, 0) + If(((intI - 1) Mod 12) >= 8, 8, 0), If(intI <= 12, 54, 26))
            btn.TabStop = False
            AddHandler btn.Click, AddressOf btn_Click
            mbtn(intI) = btn
            Me.Controls.Add(btn)
        Next
        mlblMsg.Location = New Point(4, 2)
        mlblMsg.Size = New Size(700, 22)
        mlblMsg.ForeColor = Color.Blue
        mPbar.Location = New Point(720, 2)
        mPbar.Size = New Size(270, 20)
        Me.Controls.Add(mlblMsg)
        Me.Controls.Add(mPbar)
        ' Fills the arrays so cntsubFP_Disp can run before any caller has set a value.
        mcntFP_Init()
    End Sub

    Private Sub btn_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag holds the key number set in the constructor, so this one handler serves all 24
        ' buttons.
        RaiseEvent CntFP_Click(CInt(CType(sender, Button).Tag))
    End Sub

    ''' <summary>The key number of F1–F12 (1–12) and Shift+F1–F12 (13–24), else 0.</summary>
    Public Shared Function fncKeyNo(ByVal e As KeyEventArgs) As Integer
        If e.KeyCode < Keys.F1 OrElse e.KeyCode > Keys.F12 Then Return 0
        ' F1 to F12 are consecutive values in Keys, so plain F5 gives 5 and Shift+F5 gives 5 + 12
        ' = 17. KeyCode carries no modifier bits, which is why Shift is read separately.
        Return e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0)
    End Function

    Public Sub mcntFP_Init()
        For intI As Integer = 0 To 24
            mcntFPintF_FUNC(intI) = False
            mcntFPstrL_NAME(intI) = ""
            mcntFPstrB_NAME(intI) = ""
            mcntFPcolBColor(intI) = SystemColors.Control
            mcntFPcolFColor(intI) = SystemColors.ControlText
        Next
        mcntFPstrMsg = ""
        mcntFPintPbar(0) = 0
        mcntFPintPbar(1) = 0
    End Sub

    ''' <summary>1 draws the keys, 5 the message, 6 the progress bar (max 0, value 1).</summary>
    Public Sub cntsubFP_Disp(ByVal intNo As Integer)
        Select Case intNo
            Case 1
                For intI As Integer = 1 To 24
                    With mbtn(intI)
                        ' The upper row puts the label and the name on two lines. The Shift row's
                        ' buttons are only 26 pixels high, so there the two are joined on one
                        ' line.
                        .Text = mcntFPstrL_NAME(intI) & If(intI > 12, "", vbCrLf) & mcntFPstrB_NAME(intI)
                        ' A key with no name stays hidden even when its flag enables it.
                        .Visible = mcntFPstrB_NAME(intI) <> ""
                        .Enabled = mcntFPintF_FUNC(intI)
                        .BackColor = mcntFPcolBColor(intI)
                        .ForeColor = mcntFPcolFColor(intI)
                    End With
                Next
            Case 5
                mlblMsg.Text = mcntFPstrMsg
                ' Refresh paints at once, so the message shows even if the caller keeps working
                ' without returning to the message loop.
                mlblMsg.Refresh()
            Case 6
                mPbar.Maximum = Math.Max(mcntFPintPbar(0), 0)
                ' Value must lie between Minimum (0 here) and Maximum, or the ProgressBar throws,
                ' so both numbers are clamped. A maximum of 100 with a value of 150 shows a full
                ' bar; a negative maximum gives 0 and 0.
                mPbar.Value = Math.Min(Math.Max(mcntFPintPbar(1), 0), mPbar.Maximum)
                mPbar.Refresh()
        End Select
    End Sub
End Class
