Option Strict Off
Option Explicit On

''' <summary>
''' The settings dialog (Shift+F5 設定): edits the printer name (Xmlプリンター) of the layout file.
''' F12 保存 writes it back, the other fields as they were read, and closes; F1 戻る closes.
''' </summary>
Public Class FrmMT0910_設定
    Inherits Form

    Private Const C_F戻る As Integer = 1
    ''' <summary>
    ''' Load enables only these two keys, and subKey_Out ignores every other key number.
    ''' </summary>
    Private Const C_F保存 As Integer = 12

    Public WithEvents CntFP As New CntFP
    Public cboプリンター As New ComboBox
    Private lblプリンター As New Label

    Private mstrXml画面定義_File As String
    Private mXml画面定義 As mFrmMT0910.XmlData
    ''' <summary>
    ''' The layout file is read and written with the same encoding, so a save keeps its character
    ''' set.
    ''' </summary>
    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' One serializer serves both the read in Load and the write in subKey_Out.
    ''' </summary>
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmMT0910.XmlData))

    Public Sub New()
        Me.Name = "FrmMT0910_設定"
        Me.Text = gstrPGMID & " 設定"
        Me.Font = New Font("IPAGothic", 10)
        Me.ClientSize = New Size(1000, 200)
        ' KeyPreview lets the form's KeyDown see the F-keys before the focused combo box does.
        Me.KeyPreview = True
        Me.StartPosition = FormStartPosition.CenterScreen
        lblプリンター.Text = "プリンター :"
        lblプリンター.AutoSize = True
        lblプリンター.Location = New Point(40, 33)
        cboプリンター.Name = "cboプリンター"
        ' DropDown lets a printer name be typed even when it is not in the installed list.
        cboプリンター.DropDownStyle = ComboBoxStyle.DropDown
        cboプリンター.Location = New Point(170, 30)
        cboプリンター.Width = 500
        Me.Controls.Add(lblプリンター)
        Me.Controls.Add(cboプリンター)
        Me.Controls.Add(CntFP)
    End Sub

    Private Sub FrmMT0910_設定_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Try
            For Each strPrinter As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                cboプリンター.Items.Add(strPrinter)
            Next
        Catch ex As Exception
            ' No printing system: the name can still be typed.
        End Try

        ' The whole XmlData object stays in mXml画面定義, so the save writes back every field read
        ' here, not just the printer.
        mstrXml画面定義_File = gstrAPL_PATH & "\INI\MT0910_売掛請求.xml"
        Using XmlStreamReader As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
            mXml画面定義 = CType(serializer.Deserialize(XmlStreamReader), mFrmMT0910.XmlData)
        End Using
        ' A missing printer element deserializes as Nothing, which is shown as an empty box.
        cboプリンター.Text = If(mXml画面定義.Xmlプリンター, "").Trim

        With CntFP
            .mcntFP_Init()
            .mcntFPintF_FUNC(C_F戻る) = True
            .mcntFPstrL_NAME(C_F戻る) = "F1"
            .mcntFPstrB_NAME(C_F戻る) = "戻る"
            .mcntFPcolBColor(C_F戻る) = Color.LightCoral
            .mcntFPintF_FUNC(C_F保存) = True
            .mcntFPstrL_NAME(C_F保存) = "F12"
            .mcntFPstrB_NAME(C_F保存) = "保存"
            .mcntFPcolBColor(C_F保存) = Color.White
            .mcntFPstrMsg = "プリンターを選択または入力してください。"
            ' The key buttons (1) and the message (5) must be drawn explicitly; setting the arrays
            ' alone changes nothing on screen.
            .cntsubFP_Disp(1)
            .cntsubFP_Disp(5)
        End With
    End Sub

    Private Sub FrmMT0910_設定_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Dim intKey As Integer = CntFP.fncKeyNo(e)
        If intKey > 0 Then
            ' Handled stops the combo box from also acting on the key.
            e.Handled = True
            subKey_Out(intKey)
        End If
    End Sub

    Private Sub CntFP_CntFP_Click(ByVal intKey As Integer) Handles CntFP.CntFP_Click
        subKey_Out(intKey)
    End Sub

    Private Sub subKey_Out(ByVal intKey As Integer)
        ' Keyboard presses and button clicks both end here, so this flag check also covers keys
        ' that have no visible button.
        If CntFP.mcntFPintF_FUNC(intKey) = False Then Return
        Select Case intKey
            Case C_F戻る
                Me.Close()
            Case C_F保存
                ' An empty name is kept as "" (never Nothing), so the element stays in the file.
                mXml画面定義.Xmlプリンター = cboプリンター.Text.Trim
                ' False overwrites the file instead of appending to it.
                Using XmlStreamWriter As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
                    serializer.Serialize(XmlStreamWriter, mXml画面定義)
                End Using
                Me.Close()
        End Select
    End Sub
End Class
