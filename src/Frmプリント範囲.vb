''' <summary>
''' The suite's print range screen. Lays its items out from the screen definition handed in,
''' checks each entry and raises the function keys to its owner.
''' </summary>
Public Class Frmプリント範囲
	Inherits Form

	''' <summary>
	''' The Integer events carry the item number 1 to 23 taken from the control's Tag. The check and
	''' radio events carry the option number 1 to 8, and Frmプリント範囲_Out carries the key number.
	''' </summary>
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

	''' <summary>
	''' gudt項目Data is read at indices 1 to 23, the check data at 1 to 2 and the radio data at 1 to
	''' 3. All three must be filled before the form loads, because OnLoad lays the items out from
	''' them.
	''' </summary>
	Public gudt項目Data() As udt項目Data
	Public gudtチェックボックス項目Data() As udtボックス項目Data
	Public gudtラジオボックス項目Data() As udtボックス項目Data
	Public gudtCommandData() As udtCommandData
	Public WithEvents CntHP As New CntHP
	Public WithEvents CntFP As New CntFP
	''' <summary>
	''' Indexed 1 to 24. subFkey_Go ignores any key whose flag is False, both from the keyboard and
	''' from the panel.
	''' </summary>
	Public Fkey(24) As Boolean
	''' <summary>
	''' When set, the next leave of a text box skips its input check. txt_Leave clears it after
	''' every leave.
	''' </summary>
	Public mblnChk_Cancel As Boolean
	''' <summary>
	''' True while any item is in error. sub入力チェック uses it to decide when to clear the message line.
	''' </summary>
	Public mblnERR_On As Boolean
	Public glngIni担当者 As Long
	Public mcnnMate As Npgsql.NpgsqlConnection
	Public gobjCommDB As clsCommDB
	Public mstr画面定義_File As String

	Public gFrm店舗選択 As New Frm店舗選択
	Public gFrm部門選択 As New Frm部門選択
	Public gFrm仕入選択 As New Frm仕入選択
	Public gFrmメーカー選択 As New Frmメーカー選択
	Public gFrm季節選択 As New Frm季節選択

	Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To As NnsTextBox.NnsTextBox
	Public txt大分類From, txt大分類To, txt分類From, txt分類To, txt部門From, txt部門To As NnsTextBox.NnsTextBox
	Public txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo, txt商品From, txt商品To As NnsTextBox.NnsTextBox
	Public txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo As NnsTextBox.NnsTextBox
	Public txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo As NnsTextBox.NnsTextBox
	Public txt品番From, txt品番to, txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo As NnsTextBox.NnsTextBox
	Public txt季節From, txt季節To, txt年月日From, txt年月日To, txt年月日２From, txt年月日２To As NnsTextBox.NnsTextBox
	Public txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As NnsTextBox.NnsTextBox
	Public lbl年月 As Label
	Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8 As CheckBox
	Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8 As CheckBox

	'項目番号(1-23)ごとのコントロール
	Private mtxtFrom(23), mtxtTo(23) As NnsTextBox.NnsTextBox
	Private mlbl(23), mlblKara(23) As Label
	Private mbtn(23) As Button
	Private mchk(2, 8) As CheckBox
	Private mrbn(3, 8) As RadioButton
	Private mgbxChk(2), mgbxRbn(3) As GroupBox
	''' <summary>
	''' Holds the From box of each item currently in error. sub入力チェック removes before it adds, so an
	''' item appears at most once.
	''' </summary>
	Private mlstErr As New List(Of Control)

	Public Sub New()
		Text = "プリント範囲"
		ClientSize = New Size(1040, 700)
		StartPosition = FormStartPosition.CenterScreen
		KeyPreview = True
		BackColor = Color.FromArgb(224, 224, 224)
		Controls.Add(CntHP)
		Controls.Add(CntFP)
		' Stores the panel globally so other code can reach the same message line and keys.
		gcntFP = CntFP
		For intI As Integer = 1 To 23
			' The From and To boxes share the item number as their Tag, so every handler maps
			' either box back to its item.
			mtxtFrom(intI) = New NnsTextBox.NnsTextBox With {.Tag = intI, .Visible = False}
			mtxtTo(intI) = New NnsTextBox.NnsTextBox With {.Tag = intI, .Visible = False}
			mlbl(intI) = New Label With {.Visible = False, .AutoSize = True}
			mlblKara(intI) = New Label With {.Visible = False, .AutoSize = True, .Text = "～"}
			mbtn(intI) = New Button With {.Tag = intI, .Visible = False, .Text = "選択"}
			For Each txt As NnsTextBox.NnsTextBox In {mtxtFrom(intI), mtxtTo(intI)}
				AddHandler txt.Enter, AddressOf txt_Enter
				AddHandler txt.Leave, AddressOf txt_Leave
				AddHandler txt.TextChanged, AddressOf txt_TextChanged
			Next
			AddHandler mbtn(intI).Click, AddressOf btn選択_Click
			Controls.AddRange(New Control() {mlbl(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI), mbtn(intI)})
		Next
		' These public names refer to the same control objects as the arrays, so a change through
		' either is seen by both.
		txt店舗From = mtxtFrom(1) : txt店舗To = mtxtTo(1) : txt年月From = mtxtFrom(2) : txt年月To = mtxtTo(2)
		txt日付From = mtxtFrom(3) : txt日付To = mtxtTo(3) : txt大分類From = mtxtFrom(4) : txt大分類To = mtxtTo(4)
		txt分類From = mtxtFrom(5) : txt分類To = mtxtTo(5) : txt部門From = mtxtFrom(6) : txt部門To = mtxtTo(6)
		txt仕入先From = mtxtFrom(7) : txt仕入先To = mtxtTo(7) : txtメーカーFrom = mtxtFrom(8) : txtメーカーTo = mtxtTo(8)
		txt商品From = mtxtFrom(9) : txt商品To = mtxtTo(9) : txt得意先From = mtxtFrom(10) : txt得意先To = mtxtTo(10)
		txt担当者From = mtxtFrom(11) : txt担当者To = mtxtTo(11) : txtクラスFrom = mtxtFrom(12) : txtクラスTo = mtxtTo(12)
		txt委託From = mtxtFrom(13) : txt委託To = mtxtTo(13) : txtレポートFrom = mtxtFrom(14) : txtレポートTo = mtxtTo(14)
		txtレジFrom = mtxtFrom(15) : txtレジTo = mtxtTo(15) : txt品番From = mtxtFrom(16) : txt品番to = mtxtTo(16)
		txtカラーFrom = mtxtFrom(17) : txtカラーTo = mtxtTo(17) : txtサイズFrom = mtxtFrom(18) : txtサイズTo = mtxtTo(18)
		txt季節From = mtxtFrom(19) : txt季節To = mtxtTo(19) : txt年月日From = mtxtFrom(20) : txt年月日To = mtxtTo(20)
		txt年月日２From = mtxtFrom(21) : txt年月日２To = mtxtTo(21) : txt年月日３From = mtxtFrom(22) : txt年月日３To = mtxtTo(22)
		txt年月日４From = mtxtFrom(23) : txt年月日４To = mtxtTo(23)
		lbl年月 = mlbl(2)

		' Three radio groups are created but only two check groups, so row 3 of mchk stays
		' Nothing.
		For intG As Integer = 1 To 3
			If intG <= 2 Then
				mgbxChk(intG) = New GroupBox With {.Visible = False}
				Controls.Add(mgbxChk(intG))
			End If
			mgbxRbn(intG) = New GroupBox With {.Visible = False}
			Controls.Add(mgbxRbn(intG))
			For intK As Integer = 1 To 8
				If intG <= 2 Then
					' Tag = group*10 + option; group 2, option 3 gives 23. The handlers split it
					' again with \ 10 and Mod 10.
					mchk(intG, intK) = New CheckBox With {.Tag = intG * 10 + intK, .AutoSize = True, .Visible = False}
					AddHandler mchk(intG, intK).CheckedChanged, AddressOf chk_CheckedChanged
					mgbxChk(intG).Controls.Add(mchk(intG, intK))
				End If
				mrbn(intG, intK) = New RadioButton With {.Tag = intG * 10 + intK, .AutoSize = True, .Visible = False}
				AddHandler mrbn(intG, intK).CheckedChanged, AddressOf rbn_CheckedChanged
				mgbxRbn(intG).Controls.Add(mrbn(intG, intK))
			Next
		Next
		chk1_1 = mchk(1, 1) : chk1_2 = mchk(1, 2) : chk1_3 = mchk(1, 3) : chk1_4 = mchk(1, 4)
		chk1_5 = mchk(1, 5) : chk1_6 = mchk(1, 6) : chk1_7 = mchk(1, 7) : chk1_8 = mchk(1, 8)
		chk2_1 = mchk(2, 1) : chk2_2 = mchk(2, 2) : chk2_3 = mchk(2, 3) : chk2_4 = mchk(2, 4)
		chk2_5 = mchk(2, 5) : chk2_6 = mchk(2, 6) : chk2_7 = mchk(2, 7) : chk2_8 = mchk(2, 8)
	End Sub

#Region "画面レイアウト"

	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		MyBase.OnLoad(e)
		' Copies the module's operator into this form's field, which Sub担当者変更 later overwrites.
		glngIni担当者 = mdlGlobal.glngIni担当者
		Call sub項目_Layout()
	End Sub

	Protected Overrides Sub OnShown(ByVal e As EventArgs)
		' Both events are raised before the base OnShown, so the owner's handlers run before any
		' Shown subscribers.
		RaiseEvent Frmプリント範囲_ShownGo()
		RaiseEvent Frmプリント範囲_Disp_New_Go()
		MyBase.OnShown(e)
	End Sub

	''' <summary>
	''' Places every item by its definition line, and the check and radio groups by theirs.
	''' </summary>
	Public Sub sub項目_Layout()
		For intI As Integer = 1 To 23
			With gudt項目Data(intI)
				mlbl(intI).Text = Trim(.mstrName)
				' The label sits 200 px left of the From box, and the box is 9 px wide per byte
				' plus 20. With 4 bytes the width is 56, the "～" label is at X+62 and the To box
				' at X+86.
				mlbl(intI).Location = New Point(.mintPosX - 200, .mintPosY + 3)
				mtxtFrom(intI).SetBounds(.mintPosX, .mintPosY, 20 + .mintNnsMaxByte * 9, 22)
				mlblKara(intI).Location = New Point(mtxtFrom(intI).Right + 6, .mintPosY + 3)
				mtxtTo(intI).SetBounds(mtxtFrom(intI).Right + 30, .mintPosY, mtxtFrom(intI).Width, 22)
				' The button shares the From box's position. Visibility decides which shows: flag
				' 1 shows text boxes, 10 or 11 the button, and any other nonzero flag only the
				' label.
				mbtn(intI).SetBounds(.mintPosX, .mintPosY, 100, 24)
				mtxtFrom(intI).MaxLength = .mintNnsMaxByte
				mtxtTo(intI).MaxLength = .mintNnsMaxByte
				Select Case intI
					Case 2
						' \ 100 drops the last two digits and the format puts a slash before the
						' last two that remain. For example, 12345678 becomes 123456 and then
						' "1234/56".
						mtxtFrom(intI).Text = Format(gintSTART_Date \ 100, "0000/00")
						mtxtTo(intI).Text = mtxtFrom(intI).Text
					Case 3
						mtxtFrom(intI).Text = Format(gintSTART_Date, "0000/00/00")
						mtxtTo(intI).Text = mtxtFrom(intI).Text
					Case 16
						mtxtFrom(intI).Text = Trim(.mstrInitFrom)
						mtxtTo(intI).Text = .mstrInitTo
					' Items 20 to 23 get no initial text here.
					Case 20 To 23
					Case Else
						mtxtFrom(intI).Text = CStr(.mlngInitFrom)
						mtxtTo(intI).Text = CStr(.mlngInitTo)
				End Select
				mlbl(intI).Visible = (.mintFlag <> 0)
				mtxtFrom(intI).Visible = (.mintFlag = 1)
				' The To box and its "～" show only for text items that also have a To flag of 1.
				mtxtTo(intI).Visible = (.mintFlag = 1 And .mintToTxtFlag = 1)
				mlblKara(intI).Visible = mtxtTo(intI).Visible
				mbtn(intI).Visible = (.mintFlag = 10 Or .mintFlag = 11)
			End With
		Next
		For intG As Integer = 1 To 3
			' Setting Checked during layout fires the check and radio handlers, so the owner's Chk
			' and Rbn events, and the global radio types, already fire while the form loads.
			If intG <= 2 Then Call subGroup_Layout(mgbxChk(intG), gudtチェックボックス項目Data(intG), mchk, intG)
			Call subGroup_Layout(mgbxRbn(intG), gudtラジオボックス項目Data(intG), mrbn, intG)
		Next
	End Sub

	Private Sub subGroup_Layout(ByVal gbx As GroupBox, ByVal udt As udtボックス項目Data, ByVal btn(,) As ButtonBase, ByVal intG As Integer)
		' Element 0 of each array is padding, so indices 1 to 8 match the field numbers of the
		' structure.
		Dim blnFlag() As Boolean = {False, udt.mblnchkNm1Flag, udt.mblnchkNm2Flag, udt.mblnchkNm3Flag, udt.mblnchkNm4Flag, udt.mblnchkNm5Flag, udt.mblnchkNm6Flag, udt.mblnchkNm7Flag, udt.mblnchkNm8Flag}
		Dim intX() As Integer = {0, udt.mintchkNm1_X, udt.mintchkNm2_X, udt.mintchkNm3_X, udt.mintchkNm4_X, udt.mintchkNm5_X, udt.mintchkNm6_X, udt.mintchkNm7_X, udt.mintchkNm8_X}
		Dim intY() As Integer = {0, udt.mintchkNm1_Y, udt.mintchkNm2_Y, udt.mintchkNm3_Y, udt.mintchkNm4_Y, udt.mintchkNm5_Y, udt.mintchkNm6_Y, udt.mintchkNm7_Y, udt.mintchkNm8_Y}
		Dim strNm() As String = {"", udt.mstrchkNm1, udt.mstrchkNm2, udt.mstrchkNm3, udt.mstrchkNm4, udt.mstrchkNm5, udt.mstrchkNm6, udt.mstrchkNm7, udt.mstrchkNm8}
		Dim blnChk() As Boolean = {False, udt.mblnchkNm1_Chk, udt.mblnchkNm2_Chk, udt.mblnchkNm3_Chk, udt.mblnchkNm4_Chk, udt.mblnchkNm5_Chk, udt.mblnchkNm6_Chk, udt.mblnchkNm7_Chk, udt.mblnchkNm8_Chk}
		gbx.Text = Trim(udt.mstrGbxNm)
		gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
		gbx.Visible = (udt.mintFlag = 1)
		For intK As Integer = 1 To 8
			btn(intG, intK).Text = strNm(intK)
			btn(intG, intK).Location = New Point(intX(intK), intY(intK))
			btn(intG, intK).Visible = blnFlag(intK)
			If TypeOf btn(intG, intK) Is CheckBox Then
				CType(btn(intG, intK), CheckBox).Checked = blnChk(intK)
			Else
				' Radio buttons in one group uncheck each other, so if several are flagged as
				' checked, the last one set wins.
				CType(btn(intG, intK), RadioButton).Checked = blnChk(intK)
			End If
		Next
	End Sub

#End Region

#Region "ファンクションキー"

	''' <summary>
	''' Shows the keys that Fkey enables.
	''' </summary>
	Public Sub subFkey_Function()
		For intI As Integer = 1 To 24
			CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
		Next
		' Only the keys are redrawn (mode 1); the message line and the progress bar are left as
		' they are.
		CntFP.cntsubFP_Disp(1)
	End Sub

	Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
		MyBase.OnKeyDown(e)
		If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
			e.Handled = True
			' KeyPreview lets the form see these keys before the focused control. F1 to F12 map to
			' 1 to 12, and Shift adds 12, so Shift+F1 gives 13, the operator change.
			Call subFkey_Go(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
		End If
	End Sub

	Private Sub CntFP_CntFP_Click(ByVal intKey As Integer) Handles CntFP.CntFP_Click
		Call subFkey_Go(intKey)
	End Sub

	Private Sub subFkey_Go(ByVal intKey As Integer)
		If Not Fkey(intKey) Then Exit Sub
		If intKey = 13 Then
			' InputBox returns an empty string on Cancel, which Sub担当者変更 rejects with its message.
			' Activate returns focus to this form after the box closes.
			Call Sub担当者変更(InputBox("担当者番号を入力してください。", "担当者", Format(glngIni担当者, "00000")))
			Activate()
		Else
			RaiseEvent Frmプリント範囲_Out(intKey)
		End If
	End Sub

	''' <summary>
	''' A number of at most five digits becomes the operator, shown in header slot 8.
	''' </summary>
	Public Sub Sub担当者変更(ByVal strInput As String)
		strInput = Trim(strInput)
		' One to five digits always fits a Long. For example, "123" becomes 123 and is shown as
		' "00123".
		If strInput.Length = 0 OrElse strInput.Length > 5 OrElse Not strInput.All(AddressOf Char.IsDigit) Then
			CntFP.mcntFPstrMsg = "担当者番号は５桁以内の数字で入力してください。"
		Else
			glngIni担当者 = CLng(strInput)
			CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
			CntHP.mcntHP_Disp()
			CntFP.mcntFPstrMsg = ""
		End If
		' The message line is redrawn in both branches. Invalid input leaves the operator
		' unchanged.
		CntFP.cntsubFP_Disp(5)
	End Sub

#End Region

#Region "入力チェック"

	Private Sub txt_Enter(ByVal sender As Object, ByVal e As EventArgs)
		RaiseEvent Frmプリント範囲_TxtIn(CInt(CType(sender, Control).Tag))
		RaiseEvent Frmプリント範囲_Got(CInt(CType(sender, Control).Tag))
	End Sub

	Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
		Dim intI As Integer = CInt(CType(sender, Control).Tag)
		'年月は日付Fromをその月の１日にする
		If intI = 2 AndAlso sender Is mtxtFrom(2) AndAlso IsDate(mtxtFrom(2).Text & "/01") Then
			mtxtFrom(3).Text = Format(CDate(mtxtFrom(2).Text & "/01"), "yyyy/MM/dd")
		End If
		RaiseEvent Frmプリント範囲_Txtchg(intI)
	End Sub

	Private Sub txt_Leave(ByVal sender As Object, ByVal e As EventArgs)
		Dim intI As Integer = CInt(CType(sender, Control).Tag)
		' The check is skipped once when the owner has set mblnChk_Cancel. The flag is cleared
		' after Lost is raised, whichever path was taken.
		If Not mblnChk_Cancel Then Call sub入力チェック(intI)
		RaiseEvent Frmプリント範囲_Lost(intI)
		mblnChk_Cancel = False
	End Sub

	''' <summary>
	''' Checks one item: digits within InitFrom–InitTo, a real 年月 or date, From not above To.
	''' A bad entry marks the item and shows its Memo1 until it is corrected.
	''' </summary>
	Public Sub sub入力チェック(ByVal intI As Integer)
		Dim blnOK As Boolean = True
		Dim txtFrom As NnsTextBox.NnsTextBox = mtxtFrom(intI)
		Dim txtTo As NnsTextBox.NnsTextBox = mtxtTo(intI)
		For Each txt As NnsTextBox.NnsTextBox In {txtFrom, txtTo}
			' The From box is checked even when hidden, the To box only when visible. AndAlso
			' stops at the first failure.
			If txt.Visible OrElse txt Is txtFrom Then blnOK = blnOK AndAlso FncValue_Chk(intI, txt.Text)
		Next
		' The order test runs only after both values passed, so CLng and CDate never receive
		' invalid text. For example, From 5 and To 3 fails.
		If blnOK AndAlso gudt項目Data(intI).mintToTxtFlag = 1 Then
			Select Case intI
				Case 16
					' Item 16 compares by character codes, so "A10" sorts before "A9".
					blnOK = String.CompareOrdinal(Trim(txtFrom.Text), Trim(txtTo.Text)) <= 0
				Case 2, 3, 20 To 23
					blnOK = CDate(FncDate_Text(intI, txtFrom.Text)) <= CDate(FncDate_Text(intI, txtTo.Text))
				Case Else
					blnOK = CLng(txtFrom.Text) <= CLng(txtTo.Text)
			End Select
		End If
		mlstErr.Remove(txtFrom)
		If blnOK Then
			txtFrom.BackColor = SystemColors.Window
			' The message is cleared only when no other item is still in error; otherwise the
			' message already showing stays.
			If mlstErr.Count = 0 AndAlso mblnERR_On Then CntFP.mcntFPstrMsg = ""
		Else
			mlstErr.Add(txtFrom)
			txtFrom.BackColor = Color.Pink
			CntFP.mcntFPstrMsg = Trim(gudt項目Data(intI).mstrMemo1)
		End If
		' The To box always takes the From box's colour, so both boxes of an item show the same
		' state.
		txtTo.BackColor = txtFrom.BackColor
		mblnERR_On = (mlstErr.Count > 0)
		CntFP.cntsubFP_Disp(5)
	End Sub

	Private Function FncValue_Chk(ByVal intI As Integer, ByVal strText As String) As Boolean
		Select Case intI
			Case 16
				Return True
			Case 2, 3, 20 To 23
				Return IsDate(FncDate_Text(intI, strText))
			Case Else
				' AndAlso means CLng runs only on non-empty digit text. The value must lie within
				' the item's InitFrom to InitTo, so with a range of 1 to 999, "1000" fails.
				Return strText.Length > 0 AndAlso strText.All(AddressOf Char.IsDigit) AndAlso
				  CLng(strText) >= gudt項目Data(intI).mlngInitFrom AndAlso CLng(strText) <= gudt項目Data(intI).mlngInitTo
		End Select
	End Function

	'年月は１日を付けて日付として調べる
	Private Function FncDate_Text(ByVal intI As Integer, ByVal strText As String) As String
		' The pattern checks only the shape, and IsDate then rejects impossible values such as
		' month 13. For item 2, "/01" is appended so a year-month compares as its first day. A
		' mismatch returns "", which IsDate rejects.
		If System.Text.RegularExpressions.Regex.IsMatch(strText, If(intI = 2, "^\d{4}/\d{2}$", "^\d{4}/\d{2}/\d{2}$")) Then
			Return strText & If(intI = 2, "/01", "")
		End If
		Return ""
	End Function

#End Region

#Region "チェック・ラジオ・自由選択"

	Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
		Dim intTag As Integer = CInt(CType(sender, Control).Tag)
		' Tag \ 10 picks the group and Mod 10 the option. Any group other than 1 raises the second
		' check event.
		If intTag \ 10 = 1 Then
			RaiseEvent Frmプリント範囲_Chk1Chg(intTag Mod 10)
		Else
			RaiseEvent Frmプリント範囲_Chk2chg(intTag Mod 10)
		End If
	End Sub

	Private Sub rbn_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
		Dim rbn As RadioButton = CType(sender, RadioButton)
		' CheckedChanged fires both for the button losing its check and for the one gaining it.
		' Only the newly checked one acts, so each change gives one event.
		If Not rbn.Checked Then Exit Sub
		Dim intTag As Integer = CInt(rbn.Tag)
		Select Case intTag \ 10
			Case 1
				' The global radio type is updated before the event, so handlers already see the
				' new value.
				gintRbn1_Type = intTag Mod 10
				RaiseEvent Frmプリント範囲_Rbn1Chg(intTag Mod 10)
			Case 2
				gintRbn2_Type = intTag Mod 10
				RaiseEvent Frmプリント範囲_Rbn2Chg(intTag Mod 10)
			Case 3
				gintRbn3_Type = intTag Mod 10
				RaiseEvent Frmプリント範囲_Rbn3Chg(intTag Mod 10)
		End Select
	End Sub

	Private Sub btn選択_Click(ByVal sender As Object, ByVal e As EventArgs)
		' Item numbers without a case do nothing on click.
		Select Case CInt(CType(sender, Control).Tag)
			Case 1 : Call Sub店舗自由選択()
			Case 6 : gFrm部門選択.ShowDialog()
			Case 7 : gFrm仕入選択.ShowDialog()
			Case 8 : gFrmメーカー選択.ShowDialog()
			Case 19 : Call Sub季節自由選択()
		End Select
	End Sub

	''' <summary>
	''' The selection forms are created once with this form and reused, so their ticks persist
	''' between openings.
	''' </summary>
	Public Sub Sub店舗自由選択()
		gFrm店舗選択.ShowDialog()
	End Sub

	Public Sub Sub季節自由選択()
		gFrm季節選択.ShowDialog()
	End Sub

#End Region

End Class
