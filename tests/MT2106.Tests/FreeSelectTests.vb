''' <summary>
''' Free selection of stores and departments (definition flag 10 or 11).
''' </summary>
Public Class FreeSelectTests

	'選択フォームで一つだけ選んでOKする
	Private Shared Sub Tick(ByVal f As Form, ByVal intIndex As Integer)
		' The form is shown first so that its lstSel control exists. An index of -1 ticks nothing.
		f.Show()
		Dim lst = CType(f.Controls("lstSel"), CheckedListBox)
		For intI As Integer = 0 To lst.Items.Count - 1
			lst.SetItemChecked(intI, intI = intIndex)
		Next
		' Setting OK before Close makes the selection count as accepted.
		f.DialogResult = DialogResult.OK
		f.Close()
	End Sub

	<Fact>
	Public Sub FreeSelection_FetchesOnlyTheTickedStoreAndDepartment()
		FetchTests.SqlMonth()
		' Adds a store 2 sale in department 10 that the selection must exclude.
		Sql("INSERT INTO urtzm (tenpo, bumon, ymd, kosu, urkei, dkei, sori) VALUES (2, 10, 20240301, 1, 100, 60, 40)")
		Start(Sub(frm)
				  gudt項目Data(1).mintFlag = 11
				  gudt項目Data(6).mintFlag = 10
				  Tick(gFrmプリント範囲.gFrm店舗選択, 1)
				  Tick(gFrmプリント範囲.gFrm部門選択, 1)
				  Assert.True(FetchTests.Fetch(frm, "2024/03"))
				  ' Only store 2 with department 20 and its store total remain.
				  Assert.Equal({"2-20", "99999-20"}, gdtbMain.Rows.Cast(Of DataRow).Select(Function(r) r("TENPO") & "-" & r("BUMON")).Distinct.ToArray)
				  '帳票の検索条件：店舗(フラグ11)も部門も自由選択
				  Dim rpt As New RptMT2106_Out
				  rpt.Run()
				  Dim grp = rpt.Sections("GrpHead")
				  ' Both header conditions should read 自由選択, with spaces stripped from the
				  ' department label.
				  Assert.Equal({"店舗コード:|自由選択", "部門:|自由選択"}, {grp.Controls(4).Text.Trim & "|" & grp.Controls(14).Text, grp.Controls(7).Text.Replace(" ", "").Replace("　", "") & "|" & grp.Controls(19).Text})
			  End Sub)
	End Sub

	<Fact>
	Public Sub FreeSelection_NothingTicked_FetchesNoRows()
		FetchTests.SqlMonth()
		Start(Sub(frm)
				  gudt項目Data(1).mintFlag = 11
				  ' Nothing is ticked, so the summary dialog is run directly and should finish
				  ' without cancelling yet return zero rows.
				  Tick(gFrmプリント範囲.gFrm店舗選択, -1)
				  With gFrm集計明細
					  .subPara_new()
					  CallPrivate(frm, "sub集計明細_共通項目作成")
					  .gPara基本(3).intGroup = 0
					  .gPara取得(51).blnGetFlag = True
					  .ShowDialog()
					  Assert.False(.gblnCancel)
					  Assert.Equal(0, .gudtOutTable_1.Rows.Count)
				  End With
			  End Sub)
	End Sub

End Class
