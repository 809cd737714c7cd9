' Stand-in for the maker's range dialog (Frmプリント範囲.mFrmプリント範囲): lays itself out from the item,
' check box and radio definitions the program leaves in its arrays, and reports keys and box events.
Imports System.Globalization

Namespace Frmプリント範囲

    Public Class mFrmプリント範囲
        Inherits Form

#Region "構造体"
        Public Structure 項目
            Public mstrName As String
            Public mintFlag As Integer
            Public mintKey As Integer
            Public mintPosX As Integer
            Public mintPosY As Integer
            Public mintIndex As Integer
            Public mintTabStop As Integer
            Public mintHome As Integer
            Public mintOrder As Integer
            Public mintNoteFlag As Integer
            Public mstrNoteContents As String
            Public mintToTxtFlag As Integer
            Public mstrInitFrom As String
            Public mstrInitTo As String
            Public mlngInitFrom As Long
            Public mlngInitTo As Long
            Public mintNnsMaxByte As Integer
            Public mintCopyFlag As Integer
            Public mstrMemo1 As String
            Public mstrMemo2 As String
        End Structure

        ''' <summary>A check box group (also used for the radio groups).</summary>
        Public Structure チェックボックス項目
            Public mintFlag As Integer
            Public mstrGbxNm As String
            Public mintLocationX As Integer
            Public mintLocationY As Integer
            Public mintSizeWidth As Integer
            Public mintSizeHeight As Integer
            Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag As Boolean
            Public mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
            Public mintchkNm1_X, mintchkNm1_Y, mintchkNm2_X, mintchkNm2_Y As Integer
            Public mintchkNm3_X, mintchkNm3_Y, mintchkNm4_X, mintchkNm4_Y As Integer
            Public mintchkNm5_X, mintchkNm5_Y, mintchkNm6_X, mintchkNm6_Y As Integer
            Public mintchkNm7_X, mintchkNm7_Y, mintchkNm8_X, mintchkNm8_Y As Integer
            Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4 As String
            Public mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
            Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk As Boolean
            Public mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
        End Structure

        Public Structure Command項目
            Public mstrConnand As String
        End Structure
#End Region

#Region "公開項目"
        Public gudt項目Data(23) As 項目
        Public gudtチェックボックス項目Data(2) As チェックボックス項目
        Public gudtラジオボックス項目Data(3) As チェックボックス項目
        Public gudtCommandData(5) As Command項目
        Public Fkey(24) As Boolean

        Public mstr画面定義_File As String = ""
        Public mblnChk_Cancel As Boolean
        Public mblnERR_On As Boolean
        Public gblnSNAME_Home_get As Boolean
        Public glngIni担当者 As Long
        Public mcnnMate As OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB

        Public WithEvents CntHP As New cntHaedPanel86.cntHeadPanel86 With {.Name = "CntHP", .Dock = DockStyle.Top, .Height = 80, .TabStop = False}
        Public WithEvents CntFP As New cntFkeyPanel86.cntFkeyPanel86 With {.Name = "CntFP", .Dock = DockStyle.Bottom, .Height = 100, .TabStop = False}

        Public txt店舗From As New NnsTextBox.NnsTextBox With {.Name = "txt店舗From"}
        Public txt店舗To As New NnsTextBox.NnsTextBox With {.Name = "txt店舗To"}
        Public txt日付From As New NnsTextBox.NnsTextBox With {.Name = "txt日付From"}
        Public txt日付To As New NnsTextBox.NnsTextBox With {.Name = "txt日付To"}
        Public txt年月日From As New NnsTextBox.NnsTextBox With {.Name = "txt年月日From"}
        Public txt大分類From As New NnsTextBox.NnsTextBox With {.Name = "txt大分類From"}
        Public txt分類From As New NnsTextBox.NnsTextBox With {.Name = "txt分類From"}
        Public txt部門From As New NnsTextBox.NnsTextBox With {.Name = "txt部門From"}
        Public txt仕入先From As New NnsTextBox.NnsTextBox With {.Name = "txt仕入先From"}
        Public txtメーカーFrom As New NnsTextBox.NnsTextBox With {.Name = "txtメーカーFrom"}

        Public cbo大分類From As New ComboBox With {.Name = "cbo大分類From", .DropDownStyle = ComboBoxStyle.DropDownList}
        Public cbo分類From As New ComboBox With {.Name = "cbo分類From", .DropDownStyle = ComboBoxStyle.DropDownList}
        Public cbo部門From As New ComboBox With {.Name = "cbo部門From", .DropDownStyle = ComboBoxStyle.DropDownList}
        Public cbo仕入先from As New ComboBox With {.Name = "cbo仕入先from", .DropDownStyle = ComboBoxStyle.DropDownList}
        Public cboメーカーFrom As New ComboBox With {.Name = "cboメーカーFrom", .DropDownStyle = ComboBoxStyle.DropDownList}

        Public lbl店舗 As New Label With {.Name = "lbl店舗"}
        Public lbl日付 As New Label With {.Name = "lbl日付"}
        Public lbl年月日 As New Label With {.Name = "lbl年月日"}
        Public lbl大分類 As New Label With {.Name = "lbl大分類"}
        Public lbl分類 As New Label With {.Name = "lbl分類"}
        Public lbl部門 As New Label With {.Name = "lbl部門"}
        Public lbl仕入先 As New Label With {.Name = "lbl仕入先"}
        Public lblメーカー As New Label With {.Name = "lblメーカー"}

        Public chk1_1 As New CheckBox With {.Name = "chk1_1"}
        Public chk1_2 As New CheckBox With {.Name = "chk1_2"}
        Public chk1_3 As New CheckBox With {.Name = "chk1_3"}
        Public chk1_4 As New CheckBox With {.Name = "chk1_4"}
        Public chk1_5 As New CheckBox With {.Name = "chk1_5"}

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
#End Region

        ' Controls of each item slot (1 store, 3 date, 4..8 results, 20 年月日).
        Private ReadOnly mintSlots() As Integer = {1, 3, 4, 5, 6, 7, 8, 20}
        Private ReadOnly mlblSlot(23) As Label
        Private ReadOnly mlblKara(23) As Label
        Private ReadOnly mtxtFrom(23) As TextBox
        Private ReadOnly mtxtTo(23) As TextBox
        Private ReadOnly mcboSlot(23) As ComboBox
        ' Groups: 1, 2 check box groups; 3..5 radio groups 1..3. Buttons 1..8 of each.
        Private ReadOnly mgbx(5) As GroupBox
        Private ReadOnly mbtnGrp(5)() As ButtonBase
        Private mintTab As Integer
        Private mbln閉じる As Boolean

        Public Sub New()
            ClientSize = New Size(1024, 620)
            FormBorderStyle = FormBorderStyle.FixedSingle
            MaximizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            KeyPreview = True
            Controls.Add(CntHP)
            Controls.Add(CntFP)

            subSlot_Add(1, lbl店舗, txt店舗From, txt店舗To, Nothing)
            subSlot_Add(3, lbl日付, txt日付From, txt日付To, Nothing)
            subSlot_Add(20, lbl年月日, txt年月日From, Nothing, Nothing)
            subSlot_Add(4, lbl大分類, txt大分類From, Nothing, cbo大分類From)
            subSlot_Add(5, lbl分類, txt分類From, Nothing, cbo分類From)
            subSlot_Add(6, lbl部門, txt部門From, Nothing, cbo部門From)
            subSlot_Add(7, lbl仕入先, txt仕入先From, Nothing, cbo仕入先from)
            subSlot_Add(8, lblメーカー, txtメーカーFrom, Nothing, cboメーカーFrom)

            Dim chk1() As CheckBox = {chk1_1, chk1_2, chk1_3, chk1_4, chk1_5}
            For g = 1 To 5
                mgbx(g) = New GroupBox With {.Name = "gbx" & g, .Tag = g, .Visible = False, .TabIndex = 100 + g}
                ReDim mbtnGrp(g)(8)
                For n = 1 To 8
                    Dim btn As ButtonBase
                    If g = 1 AndAlso n <= 5 Then
                        btn = chk1(n - 1)
                    ElseIf g <= 2 Then
                        btn = New CheckBox With {.Name = "chk" & g & "_" & n}
                    Else
                        btn = New RadioButton With {.Name = "rbn" & (g - 2) & "_" & n}
                    End If
                    btn.Tag = n
                    btn.TabIndex = n
                    btn.AutoSize = False
                    btn.Size = New Size(If(g <= 2, 180, 130), 22)
                    If TypeOf btn Is CheckBox Then
                        AddHandler DirectCast(btn, CheckBox).CheckedChanged, AddressOf subGrp_Changed
                    Else
                        AddHandler DirectCast(btn, RadioButton).CheckedChanged, AddressOf subGrp_Changed
                    End If
                    mbtnGrp(g)(n) = btn
                    mgbx(g).Controls.Add(btn)
                Next
                Controls.Add(mgbx(g))
            Next
        End Sub

        Private Sub subSlot_Add(ByVal intSlot As Integer, ByVal lbl As Label, ByVal txtF As TextBox, ByVal txtT As TextBox, ByVal cbo As ComboBox)
            mlblSlot(intSlot) = lbl
            mtxtFrom(intSlot) = txtF
            mtxtTo(intSlot) = txtT
            mcboSlot(intSlot) = cbo
            If txtT IsNot Nothing Then mlblKara(intSlot) = New Label With {.Text = "～", .TextAlign = ContentAlignment.MiddleCenter}
            For Each c As Control In New Control() {lbl, txtF, mlblKara(intSlot), txtT, cbo}
                If c Is Nothing Then Continue For
                c.Visible = False
                mintTab += 1
                c.TabIndex = mintTab
                Controls.Add(c)
                If TypeOf c Is TextBox Then
                    c.Tag = intSlot
                    AddHandler c.Enter, AddressOf subTxt_Enter
                    AddHandler c.Leave, AddressOf subTxt_Leave
                    AddHandler c.TextChanged, AddressOf subTxt_TextChanged
                    AddHandler c.KeyDown, AddressOf subTxt_KeyDown
                End If
            Next
        End Sub

#Region "表示"
        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            mbln閉じる = False
            mblnERR_On = False
            If gobjCommDB IsNot Nothing Then glngIni担当者 = CLng(Val(gobjCommDB.Xml初期設定.Xml担当者 & ""))
            For Each intSlot In mintSlots
                subSlot_Layout(intSlot)
            Next
            For g = 1 To 5
                subGrp_Layout(g)
            Next
            ' Shown is raised only on the first show under Mono, so the rest is posted from Load.
            BeginInvoke(New MethodInvoker(AddressOf sub表示後))
        End Sub

        Private Sub sub表示後()
            If IsDisposed OrElse mbln閉じる Then Exit Sub
            RaiseEvent Frmプリント範囲_ShownGo()
            If IsDisposed OrElse mbln閉じる Then Exit Sub
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            If Not e.Cancel Then mbln閉じる = True
        End Sub

        ' Label at (PosX, PosY), From box beside it, "～" and To box when ToTxtFlag is 1, combo after the box.
        Private Sub subSlot_Layout(ByVal intSlot As Integer)
            For Each c As Control In New Control() {mlblSlot(intSlot), mtxtFrom(intSlot), mlblKara(intSlot), mtxtTo(intSlot), mcboSlot(intSlot)}
                If c IsNot Nothing Then c.Visible = False
            Next
            If gudt項目Data Is Nothing OrElse intSlot > UBound(gudt項目Data) Then Exit Sub
            With gudt項目Data(intSlot)
                If .mintFlag <> 1 Then Exit Sub
                mlblSlot(intSlot).Text = Trim(.mstrName)
                mlblSlot(intSlot).SetBounds(.mintPosX, .mintPosY + 3, 128, 20)
                mlblSlot(intSlot).Visible = True
                subBox_Layout(mtxtFrom(intSlot), intSlot, .mintPosX + 130, .mintPosY, .mlngInitFrom)
                If mtxtTo(intSlot) IsNot Nothing AndAlso .mintToTxtFlag = 1 Then
                    mlblKara(intSlot).SetBounds(.mintPosX + 240, .mintPosY + 3, 22, 20)
                    mlblKara(intSlot).Visible = True
                    subBox_Layout(mtxtTo(intSlot), intSlot, .mintPosX + 265, .mintPosY, .mlngInitTo)
                End If
                If mcboSlot(intSlot) IsNot Nothing Then
                    mcboSlot(intSlot).SetBounds(.mintPosX + 245, .mintPosY, 110, 22)
                    mcboSlot(intSlot).Visible = True
                End If
            End With
        End Sub

        Private Sub subBox_Layout(ByVal txt As TextBox, ByVal intSlot As Integer, ByVal x As Integer, ByVal y As Integer, ByVal lngInit As Long)
            txt.SetBounds(x, y, 110, 22)
            txt.Text = fnc初期値(intSlot, lngInit)
            txt.TabStop = (gudt項目Data(intSlot).mintTabStop = 1)
            If (intSlot = 1 OrElse intSlot = 3 OrElse intSlot = 20) AndAlso gudt項目Data(intSlot).mintNnsMaxByte > 0 Then
                txt.MaxLength = gudt項目Data(intSlot).mintNnsMaxByte
            End If
            txt.Visible = True
        End Sub

        ' Date slots show a yyyyMMdd value as yyyy/MM/dd; other values (and 0) as they are.
        Private Function fnc初期値(ByVal intSlot As Integer, ByVal lngValue As Long) As String
            Dim dt As Date
            If (intSlot = 3 OrElse intSlot = 20) AndAlso lngValue <> 0 AndAlso _
               Date.TryParseExact(lngValue.ToString("00000000"), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then
                Return dt.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
            End If
            Return lngValue.ToString
        End Function

        ' Group box g from its definition: caption, place, size, and buttons 1..8 (shown, caption, place, ticked).
        Private Sub subGrp_Layout(ByVal g As Integer)
            Dim udtArr() As チェックボックス項目 = If(g <= 2, gudtチェックボックス項目Data, gudtラジオボックス項目Data)
            Dim intI As Integer = If(g <= 2, g, g - 2)
            mgbx(g).Visible = False
            If udtArr Is Nothing OrElse intI > UBound(udtArr) OrElse udtArr(intI).mintFlag = 0 Then Exit Sub
            Dim udt As Object = udtArr(intI)
            With udtArr(intI)
                mgbx(g).Text = Trim(.mstrGbxNm)
                mgbx(g).SetBounds(.mintLocationX, .mintLocationY, .mintSizeWidth, .mintSizeHeight)
            End With
            For n = 1 To 8
                Dim btn As ButtonBase = mbtnGrp(g)(n)
                btn.Text = Trim(CStr(fnc項目値(udt, "mstrchkNm" & n)))
                btn.Location = New Point(CInt(fnc項目値(udt, "mintchkNm" & n & "_X")), CInt(fnc項目値(udt, "mintchkNm" & n & "_Y")))
                btn.Visible = CBool(fnc項目値(udt, "mblnchkNm" & n & "Flag"))
                If TypeOf btn Is CheckBox Then
                    DirectCast(btn, CheckBox).Checked = CBool(fnc項目値(udt, "mblnchkNm" & n & "_Chk"))
                Else
                    DirectCast(btn, RadioButton).Checked = CBool(fnc項目値(udt, "mblnchkNm" & n & "_Chk"))
                End If
            Next
            mgbx(g).Visible = True
            mgbx(g).SendToBack()
        End Sub

        Private Shared Function fnc項目値(ByVal udt As Object, ByVal strField As String) As Object
            Return GetType(チェックボックス項目).GetField(strField).GetValue(udt)
        End Function
#End Region

#Region "キー"
        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode < Keys.F1 OrElse e.KeyCode > Keys.F12 OrElse e.Control OrElse e.Alt Then Exit Sub
            e.Handled = True
            CntFP.cntFkey_Down_Chk(CInt(e.KeyCode - Keys.F1) + 1 + If(e.Shift, 12, 0))
        End Sub

        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            Select Case e
                Case 13
                    sub担当者変更()
                Case 3
                    mblnChk_Cancel = True
                    RaiseEvent Frmプリント範囲_Out(3)
                Case Else
                    ' Pressing a key moves no focus, so the boxes are checked here as on leaving them.
                    fnc入力チェック()
                    RaiseEvent Frmプリント範囲_Out(e)
            End Select
        End Sub

        ''' <summary>Applies Fkey(1..24) to the panel's keys and redraws them.</summary>
        Public Sub subFkey_Function()
            For i = 1 To 24
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        ' Key 13: asks for the operator number and shows it in header slot 8.
        Private Sub sub担当者変更()
            Using frm As New Frm担当者入力
                If frm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                Dim lng As Long
                If Not Long.TryParse(Trim(frm.txt担当者.Text), NumberStyles.None, CultureInfo.InvariantCulture, lng) Then Exit Sub
                glngIni担当者 = lng
                CntHP.mcntHP_NAME(8) = Format(lng, "00000")
                CntHP.mcntHP_Disp()
            End Using
        End Sub
#End Region

#Region "入力項目"
        Private Sub subTxt_Enter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Got(CInt(DirectCast(sender, Control).Tag))
        End Sub

        Private Sub subTxt_Leave(ByVal sender As Object, ByVal e As EventArgs)
            Dim intSlot As Integer = CInt(DirectCast(sender, Control).Tag)
            If Not mblnChk_Cancel AndAlso (intSlot = 1 OrElse intSlot = 3 OrElse intSlot = 20) Then fnc入力チェック()
            RaiseEvent Frmプリント範囲_Lost(intSlot)
        End Sub

        Private Sub subTxt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Frmプリント範囲_Txtchg(CInt(DirectCast(sender, Control).Tag))
        End Sub

        Private Sub subTxt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode <> Keys.Enter OrElse e.Modifiers <> Keys.None Then Exit Sub
            e.SuppressKeyPress = True
            RaiseEvent Frmプリント範囲_TxtIn(CInt(DirectCast(sender, Control).Tag))
            SelectNextControl(DirectCast(sender, Control), True, True, True, True)
        End Sub

        ''' <summary>
        ''' Checks the shown store boxes (a whole number) and date boxes (a real date as yyyy/MM/dd or
        ''' yyyyMMdd, or the open bounds 0 / 99999999). A fault sets mblnERR_On and shows the slot's
        ''' Memo1 in the message line; all good clears both.
        ''' </summary>
        Private Function fnc入力チェック() As Boolean
            For Each intSlot In New Integer() {1, 3, 20}
                If gudt項目Data Is Nothing OrElse intSlot > UBound(gudt項目Data) OrElse gudt項目Data(intSlot).mintFlag <> 1 Then Continue For
                For Each txt In New TextBox() {mtxtFrom(intSlot), If(gudt項目Data(intSlot).mintToTxtFlag = 1, mtxtTo(intSlot), Nothing)}
                    If txt Is Nothing OrElse fncBox_Chk(intSlot, txt) Then Continue For
                    mblnERR_On = True
                    CntFP.mcntFPstrMsg = Trim(gudt項目Data(intSlot).mstrMemo1)
                    If CntFP.mcntFPstrMsg = "" Then CntFP.mcntFPstrMsg = If(intSlot = 1, "店舗コードが正しくありません。", "日付が正しくありません。")
                    CntFP.cntsubFP_Disp(5)
                    Return False
                Next
            Next
            If mblnERR_On Then
                mblnERR_On = False
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            End If
            Return True
        End Function

        Private Function fncBox_Chk(ByVal intSlot As Integer, ByVal txt As TextBox) As Boolean
            Dim str As String = Trim(txt.Text)
            Dim lng As Long
            Dim dt As Date
            If intSlot = 1 Then Return Long.TryParse(str, NumberStyles.None, CultureInfo.InvariantCulture, lng)
            If str = "0" OrElse str = "99999999" Then Return True
            If Date.TryParseExact(str, "yyyy/MM/dd", CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then Return True
            If Not Date.TryParseExact(str, "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, dt) Then Return False
            txt.Text = dt.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
            Return True
        End Function

        ' Check box groups raise Chk1Chg / Chk2chg on every change; radio groups Rbn1Chg..Rbn3Chg when ticked.
        Private Sub subGrp_Changed(ByVal sender As Object, ByVal e As EventArgs)
            Dim btn As ButtonBase = DirectCast(sender, ButtonBase)
            Dim n As Integer = CInt(btn.Tag)
            If TypeOf btn Is RadioButton AndAlso Not DirectCast(btn, RadioButton).Checked Then Exit Sub
            Select Case CInt(btn.Parent.Tag)
                Case 1 : RaiseEvent Frmプリント範囲_Chk1Chg(n)
                Case 2 : RaiseEvent Frmプリント範囲_Chk2chg(n)
                Case 3 : RaiseEvent Frmプリント範囲_Rbn1Chg(n)
                Case 4 : RaiseEvent Frmプリント範囲_Rbn2Chg(n)
                Case 5 : RaiseEvent Frmプリント範囲_Rbn3Chg(n)
            End Select
        End Sub
#End Region

#Region "名称取得"
        ''' <summary>Store name (TENPO) when store slot 1 is in use; "" otherwise or when absent.</summary>
        Public Function fncTenpo_Nm_Get(ByVal intCd As Integer) As String
            Return fncNm_Get(1, "TENPO", intCd)
        End Function

        ''' <summary>Maker name (MAKER) when maker slot 8 is in use; "" otherwise or when absent.</summary>
        Public Function fncmaker_Nm_Get(ByVal intCd As Integer) As String
            Return fncNm_Get(8, "MAKER", intCd)
        End Function

        ''' <summary>Department name (BUMON) when department slot 6 is in use; "" otherwise or when absent.</summary>
        Public Function fncBumon_Nm_Get(ByVal intCd As Integer) As String
            Return fncNm_Get(6, "BUMON", intCd)
        End Function

        Private Function fncNm_Get(ByVal intSlot As Integer, ByVal strTable As String, ByVal intCd As Integer) As String
            If gudt項目Data Is Nothing OrElse intSlot > UBound(gudt項目Data) OrElse gudt項目Data(intSlot).mintFlag <> 1 Then Return ""
            Dim row As DataRow = DbRun.FirstRow(mcnnMate, "SELECT NM FROM " & strTable & " WHERE KAISYA = @p0 AND CD = @p1", _
                                                CInt(gobjCommDB.Xml初期設定.Xml会社), intCd)
            If row Is Nothing Then Return ""
            Return DbRun.Str(row, "NM")
        End Function
#End Region

    End Class

    ''' <summary>The operator number prompt of key 13 (Enter = OK).</summary>
    Public Class Frm担当者入力
        Inherits Form

        Public ReadOnly txt担当者 As New TextBox With {.Name = "txt担当者"}
        Public ReadOnly btnOK As New Button With {.Name = "btnOK", .Text = "OK"}

        Public Sub New()
            Name = "Frm担当者入力"
            Text = "担当者変更"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(260, 90)
            Controls.Add(New Label With {.Text = "担当者番号", .AutoSize = False, .Bounds = New Rectangle(12, 15, 85, 20)})
            txt担当者.Bounds = New Rectangle(100, 12, 145, 20)
            btnOK.Bounds = New Rectangle(165, 50, 80, 26)
            btnOK.DialogResult = DialogResult.OK
            Controls.Add(txt担当者)
            Controls.Add(btnOK)
            AcceptButton = btnOK
            ActiveControl = txt担当者
        End Sub

    End Class

End Namespace
