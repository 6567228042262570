Option Strict Off
Option Explicit On

''' <summary>
''' The header at the top of every screen: slot 0 the title, 1 the name, 2 the version, 3–10
''' store, terminal and staff captions and values, 11 the printer.
''' </summary>
Public Class CntHP
    Inherits UserControl

    ''' <summary>
    ''' Texts for the twelve labels by slot. They reach the screen only through mcntHP_Disp.
    ''' </summary>
    Public mcntHP_NAME(11) As String
    Private ReadOnly mlbl(11) As Label

    Public Sub New()
        Me.Size = New Size(1000, 50)
        Me.Dock = DockStyle.Top
        Me.BackColor = Color.Navy
        For intI As Integer = 0 To 11
            Dim lbl As New Label
            lbl.Name = "lblHP" & intI
            lbl.ForeColor = Color.White
            lbl.AutoSize = True
            Select Case intI
                Case 0
                    lbl.Location = New Point(8, 4)
                    lbl.Font = New Font(Me.Font.FontFamily, 14, FontStyle.Bold)
                Case 1, 2
                    lbl.Location = New Point(300 + (intI - 1) * 200, 4)
                Case 11
                    lbl.Location = New Point(700, 28)
                Case Else
                    ' Slots 3–10 run left to right 80 pixels apart on the lower line, with slot 3
                    ' at x 8 and slot 10 at x 568. Slot 11 sits further right on the same line, at
                    ' x 700.
                    lbl.Location = New Point(8 + (intI - 3) * 80, 28)
            End Select
            mlbl(intI) = lbl
            Me.Controls.Add(lbl)
        Next
    End Sub

    ''' <summary>
    ''' Clears the texts only. The labels keep what they show until mcntHP_Disp is called.
    ''' </summary>
    Public Sub mcntHP_Init()
        For intI As Integer = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    Public Sub mcntHP_Disp()
        For intI As Integer = 0 To 11
            mlbl(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub
End Class
