''' <summary>
''' Free selection of master codes: lists the codes and names of one master with a tick box.
''' OK keeps the ticks, Cancel keeps the previous ones. Each master's form below names its
''' own array and count.
''' </summary>
Public MustInherit Class Frm選択
	Inherits Form

	''' <summary>
	''' mintCd and mblnSel are parallel, with the same length after load, and each index is a list
	''' row.
	''' </summary>
	Protected mintCd() As Integer = {}
	Protected mblnSel() As Boolean = {}
	Private mlst As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True, .Name = "lstSel"}
	Private mstrSQL As String

	Protected Sub New(ByVal strTitle As String, ByVal strSQL As String)
		Text = strTitle
		mstrSQL = strSQL
		ClientSize = New Size(360, 420)
		StartPosition = FormStartPosition.CenterParent
		Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
		Dim btnCancel As New Button With {.Text = "キャンセル", .DialogResult = DialogResult.Cancel, .Name = "btnCancel"}
		Dim btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Name = "btnOK"}
		pnl.Controls.AddRange(New Control() {btnCancel, btnOK})
		Controls.Add(mlst)
		Controls.Add(pnl)
		AcceptButton = btnOK
		CancelButton = btnCancel
	End Sub

	''' <summary>
	''' Reads the master once, then shows the ticks kept so far.
	''' </summary>
	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		MyBase.OnLoad(e)
		' The list is filled only on the first load. Later shows only restore the kept ticks, so
		' the master is read once per form instance.
		If mlst.Items.Count = 0 Then
			' The company is passed only when the SQL contains @p1, which holds for the store and
			' department forms.
			Dim dtb As DataTable = gFrmMs_Get.FncDataTable_Get(mstrSQL, If(mstrSQL.Contains("@p1"), New Object() {gintIni会社}, New Object() {}))
			' With zero rows, ReDim to -1 gives empty arrays, and the loops below do nothing.
			ReDim mintCd(dtb.Rows.Count - 1)
			ReDim mblnSel(dtb.Rows.Count - 1)
			For intI As Integer = 0 To dtb.Rows.Count - 1
				mintCd(intI) = CInt(dtb.Rows(intI)(0))
				' "####0" shows at least one digit and no leading zeros.
				mlst.Items.Add(Format(mintCd(intI), "####0") & "  " & CStr(dtb.Rows(intI)(1)))
			Next
			' Runs right after loading, so the master's array holds all the codes with no ticks
			' even if the user then cancels.
			Call sub選択_Set()
		End If
		' A close without OK leaves mblnSel unchanged, so the next show restores the earlier
		' ticks.
		For intI As Integer = 0 To mblnSel.Length - 1
			mlst.SetItemChecked(intI, mblnSel(intI))
		Next
	End Sub

	Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
		MyBase.OnFormClosed(e)
		' Only the OK button sets DialogResult OK. Cancel or closing the window keeps the previous
		' ticks.
		If DialogResult = DialogResult.OK Then
			For intI As Integer = 0 To mblnSel.Length - 1
				mblnSel(intI) = mlst.GetItemChecked(intI)
			Next
			Call sub選択_Set()
		End If
	End Sub

	''' <summary>
	''' Copies the codes and ticks into the master's own array.
	''' </summary>
	Protected MustOverride Sub sub選択_Set()

	''' <summary>
	''' ByRef lets the ReDim replace the caller's array. Returns the number of entries.
	''' </summary>
	Protected Function FncSEL_Set(ByRef udtSET() As udtSEL_SET) As Integer
		ReDim udtSET(mintCd.Length - 1)
		For intI As Integer = 0 To mintCd.Length - 1
			udtSET(intI).intCd = mintCd(intI)
			udtSET(intI).blnSEL = mblnSel(intI)
		Next
		Return mintCd.Length
	End Function

End Class

Public Class Frm店舗選択
	Inherits Frm選択
	Public Structure udtTENPO_SET
		Public intCd As Integer
		Public blnTSEL As Boolean
	End Structure
	Public mudtTENPO_SET() As udtTENPO_SET = {}
	Public mintTenpo_Max As Integer
	Public Sub New()
		MyBase.New("店舗選択", "SELECT tenpo, tenpo_nm FROM tenpo WHERE kaisya = @p1 ORDER BY tenpo")
	End Sub
	''' <summary>
	''' Does the same work as FncSEL_Set, but fills this form's own structure, whose tick field has
	''' a different name.
	''' </summary>
	Protected Overrides Sub sub選択_Set()
		mintTenpo_Max = mintCd.Length
		ReDim mudtTENPO_SET(mintTenpo_Max - 1)
		For intI As Integer = 0 To mintTenpo_Max - 1
			mudtTENPO_SET(intI).intCd = mintCd(intI)
			mudtTENPO_SET(intI).blnTSEL = mblnSel(intI)
		Next
	End Sub
End Class

Public Class Frm部門選択
	Inherits Frm選択
	Public Structure udtBUMON_SET
		Public intCd As Integer
		Public blnBSEL As Boolean
	End Structure
	Public mudtBUMON_SET() As udtBUMON_SET = {}
	Public mintBumon_Max As Integer
	Public Sub New()
		MyBase.New("部門選択", "SELECT bumon, bumon_nm FROM bumon WHERE kaisya = @p1 ORDER BY bumon")
	End Sub
	Protected Overrides Sub sub選択_Set()
		mintBumon_Max = mintCd.Length
		ReDim mudtBUMON_SET(mintBumon_Max - 1)
		For intI As Integer = 0 To mintBumon_Max - 1
			mudtBUMON_SET(intI).intCd = mintCd(intI)
			mudtBUMON_SET(intI).blnBSEL = mblnSel(intI)
		Next
	End Sub
End Class

''' <summary>
''' The code and tick of one entry of the supplier, maker and season selections.
''' </summary>
Public Structure udtSEL_SET
	Public intCd As Integer
	Public blnSEL As Boolean
End Structure

Public Class Frm仕入選択
	Inherits Frm選択
	Public mudtSiire_SET() As udtSEL_SET = {}
	Public mintSiire_Max As Integer
	Public Sub New()
		MyBase.New("仕入先選択", "SELECT siire, siire_nm FROM siire ORDER BY siire")
	End Sub
	Protected Overrides Sub sub選択_Set()
		mintSiire_Max = FncSEL_Set(mudtSiire_SET)
	End Sub
End Class

Public Class Frmメーカー選択
	Inherits Frm選択
	Public mudtmaker_SET() As udtSEL_SET = {}
	Public mintmaker_Max As Integer
	Public Sub New()
		MyBase.New("メーカー選択", "SELECT maker, maker_nm FROM maker ORDER BY maker")
	End Sub
	Protected Overrides Sub sub選択_Set()
		mintmaker_Max = FncSEL_Set(mudtmaker_SET)
	End Sub
End Class

Public Class Frm季節選択
	Inherits Frm選択
	Public mudtKISETU_SET() As udtSEL_SET = {}
	Public mintKisetu_Max As Integer
	Public Sub New()
		MyBase.New("季節選択", "SELECT kisetu, kisetu_nm FROM kisetu ORDER BY kisetu")
	End Sub
	Protected Overrides Sub sub選択_Set()
		mintKisetu_Max = FncSEL_Set(mudtKISETU_SET)
	End Sub
End Class
