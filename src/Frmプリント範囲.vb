Option Strict Off
Option Explicit On

Namespace Global.Frmプリント範囲

    Public Structure udtCommandData
        Dim mstrCommand As String
    End Structure

    ''' <summary>One item line of the layout file.</summary>
    Public Structure udt項目Data
        ''' <summary>
        ''' Caption of the item's label. fnc入力チェック also uses it in its messages, without any * or :.
        ''' </summary>
        Dim mstrName As String
        ''' <summary>
        ''' Only 1 shows the item. Any other value leaves its label and boxes hidden and skips it in
        ''' fnc入力チェック.
        ''' </summary>
        Dim mintFlag As Integer
        Dim mintKey As Integer
        ''' <summary>
        ''' Position of the item. The From box goes 130 pixels to the right of it, and the label
        ''' sits 3 pixels lower than the box.
        ''' </summary>
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        ''' <summary>
        ''' Orders the boxes: TabIndex is mintIndex × 2 for From and one more for To, so From always
        ''' precedes To.
        ''' </summary>
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        ''' <summary>
        ''' 1 also shows the To box; any other value shows only the From box.
        ''' </summary>
        Dim mintToTxtFlag As Integer
        ''' <summary>
        ''' Initial texts of the From and To boxes.
        ''' </summary>
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        ''' <summary>
        ''' Byte limit of the item's boxes, which also sets their width.
        ''' </summary>
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        ''' <summary>
        ''' Message shown on the function panel when either box of the item gets the focus.
        ''' </summary>
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    ''' <summary>One check-box or radio line of the layout file: a group box and six options.</summary>
    Public Structure udtボックス項目Data
        ''' <summary>
        ''' 1 shows the group box; any other value leaves it and all its options hidden.
        ''' </summary>
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        ''' <summary>
        ''' For each of the six options: Flag shows it, X and Y place it inside the group box, the
        ''' string is its caption and Chk its first checked state.
        ''' </summary>
        Dim mblnchkNm1Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mstrchkNm1 As String
        Dim mblnchkNm1_Chk As Boolean
        Dim mblnchkNm2Flag As Boolean
        Dim mintchkNm2_X As Integer
        Dim mintchkNm2_Y As Integer
        Dim mstrchkNm2 As String
        Dim mblnchkNm2_Chk As Boolean
        Dim mblnchkNm3Flag As Boolean
        Dim mintchkNm3_X As Integer
        Dim mintchkNm3_Y As Integer
        Dim mstrchkNm3 As String
        Dim mblnchkNm3_Chk As Boolean
        Dim mblnchkNm4Flag As Boolean
        Dim mintchkNm4_X As Integer
        Dim mintchkNm4_Y As Integer
        Dim mstrchkNm4 As String
        Dim mblnchkNm4_Chk As Boolean
        Dim mblnchkNm5Flag As Boolean
        Dim mintchkNm5_X As Integer
        Dim mintchkNm5_Y As Integer
        Dim mstrchkNm5 As String
        Dim mblnchkNm5_Chk As Boolean
        Dim mblnchkNm6Flag As Boolean
        Dim mintchkNm6_X As Integer
        Dim mintchkNm6_Y As Integer
        Dim mstrchkNm6 As String
        Dim mblnchkNm6_Chk As Boolean
    End Structure

    Public Structure udt帳票ヘッダー項目Data
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' The range screen. It lays itself out from the layout file's lines at its first show: item k
    ''' has its From box at index 2k−1 and its To box at 2k; the check and radio groups follow.
    ''' </summary>
    Public Class mFrmプリント範囲
        Inherits Form

        ''' <summary>
        ''' Raised once, from the Shown handler, after the form is first displayed.
        ''' </summary>
        Public Event Frmプリント範囲_ShownGo()
        ''' <summary>
        ''' Raised with the key number after subKey_Out has done its own part for that key. Shift+F1
        ''' (13) never reaches it.
        ''' </summary>
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        ''' <summary>
        ''' TxtIn, Lost and Txtchg carry the box index 1–30 (item k: From 2k−1, To 2k). The option
        ''' events carry the option number 1–6 within its group.
        ''' </summary>
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public mcnnMate As NpgsqlConnection
        Public gobjCommDB As clsCommDB
        Public mstr画面定義_File As String
        Public gudtCommandData() As udtCommandData
        ''' <summary>
        ''' Load reads indices 1 to 15, so this array must be filled before the form is shown. Index
        ''' k drives item k, whose control names come from mstr項目名(k).
        ''' </summary>
        Public gudt項目Data() As udt項目Data
        ''' <summary>
        ''' Load reads indices 1–2 of the check-box data and 1–3 of the radio data, for groups 1–5
        ''' in that order.
        ''' </summary>
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data

        ''' <summary>
        ''' Enables keys 1–24. A keyboard press or panel click on a key whose flag is False does
        ''' nothing. subFkey_Function copies these flags to the panel.
        ''' </summary>
        Public Fkey(24) As Boolean
        ''' <summary>
        ''' While True, leaving a box raises no Frmプリント範囲_Lost. subKey_Out sets it before acting on
        ''' any key, and this class clears it again only after Shift+F1.
        ''' </summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' Set on F12 to whether fnc入力チェック failed, before Frmプリント範囲_Out is raised, so the Out
        ''' handler can read it.
        ''' </summary>
        Public mblnERR_On As Boolean
        ''' <summary>
        ''' Copied from modGlobal at Load and changed by sub担当者入力. The global value is not written
        ''' back here.
        ''' </summary>
        Public glngIni担当者 As Long

        Public WithEvents CntHP As New CntHP
        Public WithEvents CntFP As New CntFP

        ''' <summary>
        ''' These names point to entries of mtxt set in the constructor, so they are the same
        ''' controls the index-based code works on.
        ''' </summary>
        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To As NnsTextBox.NnsTextBox
        Public txt得意先From, txt得意先To, txtレポートFrom, txtレポートTo As NnsTextBox.NnsTextBox
        Public cbo日付From As New ComboBox
        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6 As CheckBox
        Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6 As CheckBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6 As RadioButton
        Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6 As RadioButton
        Public rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6 As RadioButton

        ''' <summary>The boxes by index (1–30) and the labels by item (1–15).</summary>
        Private ReadOnly mtxt(30) As NnsTextBox.NnsTextBox
        Private ReadOnly mlbl(15) As Label
        ''' <summary>
        ''' Index 1–5. Groups 1–2 hold check boxes and 3–5 radio buttons, each with options 1–6 in
        ''' mopt.
        ''' </summary>
        Private ReadOnly mgbx(5) As GroupBox
        Private ReadOnly mopt(5)() As ButtonBase

        ''' <summary>
        ''' Index k names item k's label and boxes. Index 0 is unused, because items run from 1.
        ''' </summary>
        Private Shared ReadOnly mstr項目名() As String = {"", "店舗", "年月", "日付", "大分", "分類", "部門", "仕入先", "メーカー", "商品", "得意先", "担当者", "クラス", "委託", "レポート", "レジ"}

        Public Sub New()
            Me.Font = New Font("IPAGothic", 10)
            Me.ClientSize = New Size(1000, 720)
            Me.KeyPreview = True
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Controls.Add(CntHP)
            Me.Controls.Add(CntFP)
            For intK As Integer = 1 To 15
                ' Labels stay hidden until Load finds their item enabled.
                mlbl(intK) = New Label With {.Name = "lbl" & mstr項目名(intK), .AutoSize = True, .Visible = False}
                Me.Controls.Add(mlbl(intK))
                For intJ As Integer = 0 To 1
                    ' Item k's From box is at index 2k−1 and its To box at 2k. Item 10 (得意先) gets
                    ' 19 and 20; item 14 (レポート) gets 27 and 28.
                    Dim intIdx As Integer = 2 * intK - 1 + intJ
                    ' The shared Enter, Leave and TextChanged handlers report the index kept in
                    ' Tag.
                    Dim txt As New NnsTextBox.NnsTextBox With {.Name = "txt" & mstr項目名(intK) & If(intJ = 0, "From", "To"), .Tag = intIdx, .Visible = False}
                    AddHandler txt.Enter, AddressOf txt_Enter
                    AddHandler txt.Leave, AddressOf txt_Leave
                    AddHandler txt.TextChanged, AddressOf txt_TextChanged
                    mtxt(intIdx) = txt
                    Me.Controls.Add(txt)
                Next
            Next
            txt店舗From = mtxt(1) : txt店舗To = mtxt(2)
            txt年月From = mtxt(3) : txt年月To = mtxt(4)
            txt日付From = mtxt(5) : txt日付To = mtxt(6)
            txt得意先From = mtxt(19) : txt得意先To = mtxt(20)
            txtレポートFrom = mtxt(27) : txtレポートTo = mtxt(28)
            cbo日付From.Visible = False
            ' A narrow drop-down that Load places just to the right of txt日付From.
            cbo日付From.Width = 20
            Me.Controls.Add(cbo日付From)
            ' Both handlers copy the To date into the From box; see sub日付From_Copy for when.
            AddHandler txt日付From.VisibleChanged, AddressOf sub日付From_Copy
            AddHandler txt日付To.TextChanged, AddressOf sub日付From_Copy

            ' Groups 1–2 are the check boxes, 3–5 the radio groups.
            For intG As Integer = 1 To 5
                mgbx(intG) = New GroupBox With {.Visible = False}
                Me.Controls.Add(mgbx(intG))
                ' Index 0 of each group stays Nothing, because options run from 1 to 6.
                ReDim mopt(intG)(6)
                For intN As Integer = 1 To 6
                    Dim opt As ButtonBase
                    If intG <= 2 Then
                        opt = New CheckBox With {.Name = "chk" & intG & "_" & intN}
                        AddHandler CType(opt, CheckBox).CheckedChanged, AddressOf opt_CheckedChanged
                    Else
                        opt = New RadioButton With {.Name = "rbn" & (intG - 2) & "_" & intN}
                        AddHandler CType(opt, RadioButton).CheckedChanged, AddressOf opt_CheckedChanged
                    End If
                    ' Tag = group × 10 + option. For example, rbn2_4 (group 4) gets 44, and
                    ' opt_CheckedChanged splits it back.
                    opt.Tag = intG * 10 + intN
                    opt.AutoSize = True
                    opt.Visible = False
                    mopt(intG)(intN) = opt
                    ' Options belong to the group box, so their layout-file positions are relative
                    ' to it. Radio buttons also exclude only the others in the same group.
                    mgbx(intG).Controls.Add(opt)
                Next
            Next
            chk1_1 = mopt(1)(1) : chk1_2 = mopt(1)(2) : chk1_3 = mopt(1)(3) : chk1_4 = mopt(1)(4) : chk1_5 = mopt(1)(5) : chk1_6 = mopt(1)(6)
            chk2_1 = mopt(2)(1) : chk2_2 = mopt(2)(2) : chk2_3 = mopt(2)(3) : chk2_4 = mopt(2)(4) : chk2_5 = mopt(2)(5) : chk2_6 = mopt(2)(6)
            rbn1_1 = mopt(3)(1) : rbn1_2 = mopt(3)(2) : rbn1_3 = mopt(3)(3) : rbn1_4 = mopt(3)(4) : rbn1_5 = mopt(3)(5) : rbn1_6 = mopt(3)(6)
            rbn2_1 = mopt(4)(1) : rbn2_2 = mopt(4)(2) : rbn2_3 = mopt(4)(3) : rbn2_4 = mopt(4)(4) : rbn2_5 = mopt(4)(5) : rbn2_6 = mopt(4)(6)
            rbn3_1 = mopt(5)(1) : rbn3_2 = mopt(5)(2) : rbn3_3 = mopt(5)(3) : rbn3_4 = mopt(5)(4) : rbn3_5 = mopt(5)(5) : rbn3_6 = mopt(5)(6)
        End Sub

        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            glngIni担当者 = modGlobal.glngIni担当者
            ' The shared date object needs these settings before fnc年月範囲 uses it below.
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日
            gobj日付管理.mint週開始 = gintIni週開始曜日

            For intK As Integer = 1 To 15
                With gudt項目Data(intK)
                    If .mintFlag <> 1 Then Continue For
                    mlbl(intK).Text = .mstrName.Trim
                    mlbl(intK).Location = New Point(.mintPosX, .mintPosY + 3)
                    mlbl(intK).Visible = True
                    ' Runs once for the From box, and a second time for the To box when
                    ' mintToTxtFlag is 1.
                    For intJ As Integer = 0 To If(.mintToTxtFlag = 1, 1, 0)
                        Dim txt As NnsTextBox.NnsTextBox = mtxt(2 * intK - 1 + intJ)
                        txt.mintMaxByte = .mintNnsMaxByte
                        ' Width is 10 pixels per byte plus 30, with a minimum of 60. A 6-byte
                        ' limit gives 90; a 2-byte limit gives 50, raised to 60.
                        txt.Width = Math.Max(60, .mintNnsMaxByte * 10 + 30)
                        ' With a 90-pixel box, From starts at mintPosX + 130 and To at mintPosX +
                        ' 260, leaving a 40-pixel gap.
                        txt.Location = New Point(.mintPosX + 130 + intJ * (txt.Width + 40), .mintPosY)
                        txt.TabIndex = .mintIndex * 2 + intJ
                        ' CStr of the Long initial value, so 0 shows as "0".
                        txt.Text = CStr(If(intJ = 0, .mlngInitFrom, .mlngInitTo))
                        txt.Visible = True
                    Next
                End With
            Next
            ' Placed after the item loop, because that loop sets txt日付From's position.
            cbo日付From.Location = New Point(txt日付From.Right, txt日付From.Top)

            ' Integer division by 100 drops the last two digits of mintSYSDATE, and the rest is
            ' formatted as 0000/00. This overrides the year-month boxes' initial values.
            Dim strYM As String = Format(gobjCommDB.mintSYSDATE \ 100, "0000/00")
            txt年月From.Text = strYM
            txt年月To.Text = strYM
            ' Must come after the year-month boxes are filled, because both calls read them. They
            ' in turn overwrite the date boxes' initial values.
            subSYyyyMm_To_SDate()
            subEYyyyMm_To_EDate()

            For intG As Integer = 1 To 5
                ' Groups 1–2 read check-box data 1–2; groups 3–5 read radio data 1–3.
                Dim udt As udtボックス項目Data = If(intG <= 2, gudtチェックボックス項目Data(intG), gudtラジオボックス項目Data(intG - 2))
                If udt.mintFlag <> 1 Then Continue For
                mgbx(intG).Text = udt.mstrGbxNm.Trim
                mgbx(intG).Location = New Point(udt.mintLocationX, udt.mintLocationY)
                mgbx(intG).Size = New Size(udt.mintSizeWidth, udt.mintSizeHeight)
                mgbx(intG).Visible = True
                ' Options are set in order 1 to 6. In a radio group, checking one clears the
                ' others, so if several are marked checked the last one wins. Each change also
                ' raises its Chk or Rbn event during Load.
                subOption_Set(mopt(intG)(1), udt.mblnchkNm1Flag, udt.mintchkNm1_X, udt.mintchkNm1_Y, udt.mstrchkNm1, udt.mblnchkNm1_Chk)
                subOption_Set(mopt(intG)(2), udt.mblnchkNm2Flag, udt.mintchkNm2_X, udt.mintchkNm2_Y, udt.mstrchkNm2, udt.mblnchkNm2_Chk)
                subOption_Set(mopt(intG)(3), udt.mblnchkNm3Flag, udt.mintchkNm3_X, udt.mintchkNm3_Y, udt.mstrchkNm3, udt.mblnchkNm3_Chk)
                subOption_Set(mopt(intG)(4), udt.mblnchkNm4Flag, udt.mintchkNm4_X, udt.mintchkNm4_Y, udt.mstrchkNm4, udt.mblnchkNm4_Chk)
                subOption_Set(mopt(intG)(5), udt.mblnchkNm5Flag, udt.mintchkNm5_X, udt.mintchkNm5_Y, udt.mstrchkNm5, udt.mblnchkNm5_Chk)
                subOption_Set(mopt(intG)(6), udt.mblnchkNm6Flag, udt.mintchkNm6_X, udt.mintchkNm6_Y, udt.mstrchkNm6, udt.mblnchkNm6_Chk)
            Next
        End Sub

        Private Sub subOption_Set(ByVal opt As ButtonBase, ByVal blnFlag As Boolean, ByVal intX As Integer, ByVal intY As Integer, ByVal strName As String, ByVal blnChk As Boolean)
            ' An option whose flag is off stays hidden and unchecked.
            If Not blnFlag Then Return
            opt.Location = New Point(intX, intY)
            opt.Text = strName.Trim
            opt.Visible = True
            ' mopt holds both kinds of control, so the cast follows the runtime type.
            If TypeOf opt Is CheckBox Then CType(opt, CheckBox).Checked = blnChk Else CType(opt, RadioButton).Checked = blnChk
        End Sub

        Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
            ' Raised after the form is displayed, so the handler sees the finished layout.
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        ''' <summary>The first day of the billing month of txt年月From.</summary>
        Public Sub subSYyyyMm_To_SDate()
            txt日付From.Text = Format(fnc年月範囲(txt年月From).mintStart月日付, "0000/00/00")
        End Sub

        ''' <summary>The last day of the billing month of txt年月To.</summary>
        Public Sub subEYyyyMm_To_EDate()
            txt日付To.Text = Format(fnc年月範囲(txt年月To).mintEnd月日付, "0000/00/00")
        End Sub

        ''' <summary>
        ''' Strips the slashes (1234/56 becomes 123456) and sets the result as both start and end
        ''' month. The shared gobj日付管理 then computes the range. The object returned is that shared
        ''' instance, so its fields change on the next call, and callers read them at once. The text
        ''' must be numeric once the slashes are gone, or CInt throws.
        ''' </summary>
        Private Function fnc年月範囲(ByVal txt As TextBox) As cls日付管理
            With gobj日付管理
                .mintStart年月度 = CInt(Replace(txt.Text, "/", ""))
                .mintEnd年月度 = .mintStart年月度
                .Fnc年月範囲取得()
            End With
            Return gobj日付管理
        End Function

        ''' <summary>While txt日付From is hidden it holds the date of txt日付To.</summary>
        Private Sub sub日付From_Copy(ByVal sender As Object, ByVal e As EventArgs)
            ' Copies only while the form is visible and the From box is hidden. When Load shows
            ' the From box, its VisibleChanged fires but copies nothing.
            If Me.Visible AndAlso Not txt日付From.Visible Then txt日付From.Text = txt日付To.Text
        End Sub

        ''' <summary>Applies Fkey to the function panel's keys.</summary>
        Public Sub subFkey_Function()
            For intI As Integer = 1 To 24
                ' Only the enable flags change; names and colours stay as set elsewhere. A key
                ' without a name remains hidden.
                CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            Dim intIdx As Integer = CInt(CType(sender, Control).Tag)
            ' Converts the box index to its item: (19 + 1) \ 2 = 10 and (20 + 1) \ 2 = 10, so both
            ' boxes of an item show the same memo.
            CntFP.mcntFPstrMsg = gudt項目Data((intIdx + 1) \ 2).mstrMemo1.Trim
            CntFP.cntsubFP_Disp(5)
            RaiseEvent Frmプリント範囲_TxtIn(intIdx)
        End Sub

        Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs)
            ' Suppressed while a key is being handled, so focus moves made by fnc入力チェック or the Out
            ' handler raise no Lost.
            If Not mblnChk_Cancel Then RaiseEvent Frmプリント範囲_Lost(CInt(CType(sender, Control).Tag))
        End Sub

        Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Txtchg(CInt(CType(sender, Control).Tag))
        End Sub

        Private Sub opt_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim intTag As Integer = CInt(CType(sender, Control).Tag)
            Select Case intTag \ 10
                ' Tag 44 gives group 4 and calls Frmプリント範囲_Rbn2Chg(4). Switching a radio group
                ' raises two events: one for the option cleared and one for the option set.
                Case 1 : RaiseEvent Frmプリント範囲_Chk1Chg(intTag Mod 10)
                Case 2 : RaiseEvent Frmプリント範囲_Chk2chg(intTag Mod 10)
                Case 3 : RaiseEvent Frmプリント範囲_Rbn1Chg(intTag Mod 10)
                Case 4 : RaiseEvent Frmプリント範囲_Rbn2Chg(intTag Mod 10)
                Case 5 : RaiseEvent Frmプリント範囲_Rbn3Chg(intTag Mod 10)
            End Select
        End Sub

        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
            Dim intKey As Integer = CntFP.fncKeyNo(e)
            If intKey > 0 Then
                ' Handled is set even for a disabled key, so no control acts on it.
                e.Handled = True
                If Fkey(intKey) Then subKey_Out(intKey)
            ElseIf e.KeyCode = Keys.Enter AndAlso TypeOf Me.ActiveControl Is TextBox Then
                e.Handled = True
                ' Enter moves forward in tab order among tab-stop controls, including nested ones,
                ' and wraps at the end.
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
            End If
        End Sub

        Private Sub CntFP_CntFP_Click(ByVal intKey As Integer) Handles CntFP.CntFP_Click
            If Fkey(intKey) Then subKey_Out(intKey)
        End Sub

        Private Sub subKey_Out(ByVal intKey As Integer)
            ' Set first, so any Leave during the check, the dialog or the Out handler is not
            ' reported as Lost.
            mblnChk_Cancel = True
            Select Case intKey
                Case 13
                    ' Shift+F1 is handled entirely here, and the caller gets no Out event for it.
                    sub担当者入力()
                    mblnChk_Cancel = False
                    Return
                Case 12
                    ' F12 still raises Out when the check fails; the handler can tell from
                    ' mblnERR_On.
                    mblnERR_On = Not fnc入力チェック()
            End Select
            RaiseEvent Frmプリント範囲_Out(intKey)
        End Sub

        ''' <summary>Checks the shown boxes: numbers, and From ≤ To. On an error it says which and focuses it.</summary>
        Private Function fnc入力チェック() As Boolean
            For intK As Integer = 1 To 15
                If gudt項目Data(intK).mintFlag <> 1 Then Continue For
                ' The caption without * and :, used in the messages: "*店舗:" becomes "店舗".
                Dim strName As String = Replace(Replace(gudt項目Data(intK).mstrName, "*", ""), ":", "").Trim
                Dim txtF As NnsTextBox.NnsTextBox = mtxt(2 * intK - 1)
                Dim txtT As NnsTextBox.NnsTextBox = mtxt(2 * intK)
                For Each txt As NnsTextBox.NnsTextBox In {txtF, txtT}
                    ' Slashes are removed first, so "12/34" counts as 1234. An empty visible box
                    ' fails this check.
                    If txt.Visible AndAlso Not IsNumeric(Replace(txt.Text, "/", "")) Then
                        MsgBox(strName & "は数値で入力してください。")
                        txt.Focus()
                        Return False
                    End If
                Next
                ' Compared as numbers, not text: "0005" against "12" is 5 ≤ 12 and passes. Checked
                ' only when both boxes are shown.
                If txtF.Visible AndAlso txtT.Visible AndAlso CDec(Replace(txtF.Text, "/", "")) > CDec(Replace(txtT.Text, "/", "")) Then
                    MsgBox(strName & "の範囲指定が正しくありません。")
                    txtF.Focus()
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>Shift+F1: asks for a staff code (0–99999) and keeps it, and shows it in header slot 8.</summary>
        Private Sub sub担当者入力()
            Using frm As New Form, txt As New NnsTextBox.NnsTextBox, btnOK As New Button, btnCancel As New Button
                frm.Text = "担当者"
                frm.Name = "frm担当者"
                frm.ClientSize = New Size(260, 80)
                frm.StartPosition = FormStartPosition.CenterParent
                txt.Name = "txt担当者"
                txt.mintMaxByte = 5
                ' Prefilled and zero-padded to five digits, so 42 shows as "00042".
                txt.Text = Format(glngIni担当者, "00000")
                txt.Location = New Point(10, 10)
                btnOK.Text = "OK"
                btnOK.DialogResult = DialogResult.OK
                btnOK.Location = New Point(10, 45)
                btnCancel.Text = "キャンセル"
                btnCancel.DialogResult = DialogResult.Cancel
                btnCancel.Location = New Point(100, 45)
                frm.Controls.AddRange(New Control() {txt, btnOK, btnCancel})
                ' Enter presses OK, and Esc presses Cancel.
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel
                ' Any result but OK leaves the staff code unchanged. Using disposes the dialog and
                ' its controls on every path.
                If frm.ShowDialog(Me) <> DialogResult.OK Then Return
                ' OrElse stops before CLng when the text is not numeric. Values such as 100000 or
                ' −1 are refused with the message.
                If Not IsNumeric(txt.Text) OrElse CLng(txt.Text) < 0 OrElse CLng(txt.Text) > 99999 Then
                    MsgBox("担当者は、０－９９９９９で指定してください。")
                    Return
                End If
                glngIni担当者 = CLng(txt.Text)
                ' Only the form's own copy changes. Header slot 8 shows it zero-padded.
                CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
                CntHP.mcntHP_Disp()
            End Using
        End Sub
    End Class
End Namespace
