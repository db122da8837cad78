''' <summary>
''' The print range dialog: operator change, input checks and F1.
''' </summary>
Public Class DialogTests

	<Fact>
	Public Sub ShiftF1Operator_IsSavedAtF1()
		' blnClose is False, so the Shown handler leaves the dialog open and the run ends only
		' through the F1 call queued below. The settings file is read only after Start returns.
		Start(Sub(frm)
				  gFrmプリント範囲.Sub担当者変更("123")
				  ' The operator code "123" is expected to be stored zero-padded to five digits in
				  ' slot 8 of the header names.
				  Assert.Equal("00123", gFrmプリント範囲.CntHP.mcntHP_NAME(8))
				  'F1はキーと同じくダイアログのメッセージとして押す
				  Dim dlg As Frmプリント範囲 = gFrmプリント範囲
				  ' BeginInvoke puts subFkey_Go(1) on the message queue, so it runs after the
				  ' Shown handler has returned, the same way a real key press would arrive.
				  dlg.BeginInvoke(New MethodInvoker(Sub() CallPrivate(dlg, "subFkey_Go", 1)))
			  End Sub, blnClose:=False)
		Assert.Contains("<Xml担当者>00123</Xml担当者>", File.ReadAllText(strIniDir & "共通設定.xml", Encoding.GetEncoding("Shift_JIS")))
	End Sub

	<Fact>
	Public Sub InputError_BlocksOutputWithMessage17()
		Start(Sub(frm)
				  gFrmプリント範囲.txt部門From.Text = "50"
				  gFrmプリント範囲.txt部門To.Text = "10"
				  ' The From value of 50 above the To value of 10 should make check 6 set the 部門
				  ' range message.
				  gFrmプリント範囲.sub入力チェック(6)
				  Assert.Equal("部門を設定してください。　０－９９９９", gFrmプリント範囲.CntFP.mcntFPstrMsg)
				  ' The run-condition check then fails, and its general error text replaces the
				  ' field message.
				  Assert.False(CBool(CallPrivate(frm, "fnc実行条件チェック")))
				  Assert.Equal("エラーがあります", gFrmプリント範囲.CntFP.mcntFPstrMsg)
			  End Sub)
	End Sub

	<Fact>
	Public Sub InputChecks_RangeDateOrderAndCancel()
		Start(Sub(frm)
				  With gFrmプリント範囲
					  ' 100000 is expected to be outside the store code range, while 5 passes.
					  .txt店舗From.Text = "100000"
					  .sub入力チェック(1)
					  Assert.True(.mblnERR_On)
					  .txt店舗From.Text = "5"
					  .sub入力チェック(1)
					  Assert.False(.mblnERR_On)
					  .txt年月From.Text = "2024/13"
					  .sub入力チェック(2)
					  Assert.True(.mblnERR_On)
					  .txt年月From.Text = "2024/02"
					  .sub入力チェック(2)
					  Assert.False(.mblnERR_On)
					  ' A valid month also fills 日付From with the first day of that month.
					  Assert.Equal("2024/02/01", .txt日付From.Text)
					  .txt分類From.Text = "9"
					  .txt分類To.Text = "8"
					  ' With the cancel flag set, the first Leave with 9 above 8 raises no error
					  ' and the second does.
					  .mblnChk_Cancel = True
					  CallPrivate(gFrmプリント範囲, "txt_Leave", .txt分類From, EventArgs.Empty)
					  Assert.False(.mblnERR_On)
					  CallPrivate(gFrmプリント範囲, "txt_Leave", .txt分類From, EventArgs.Empty)
					  Assert.True(.mblnERR_On)
				  End With
			  End Sub)
	End Sub

End Class
