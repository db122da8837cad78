''' <summary>
''' The suite's query engine. Its callers set the parameters, then ShowDialog runs the query
''' while the form shows and leaves the result in gudtOutTable_1.
''' </summary>
Public Class Frm集計明細
	Inherits Form

	Public Structure udtPara基本
		Public intGroup As Integer
		Public blnWhereFlag As Boolean
		Public lngFrom As Long
		Public lngTo As Long
	End Structure

	Public Structure udtPara取得
		Public blnGetFlag As Boolean
	End Structure

	Public Structure udtParaヒント
		Public strHinto As String
	End Structure

	''' <summary>
	''' Indexed by key number 0 to 29, the same positions as mstrKey.
	''' </summary>
	Public gPara基本(29) As udtPara基本
	Public gPara取得(60) As udtPara取得
	Public gPara明細(10) As udtPara取得
	Public gParaヒント(4) As udtParaヒント
	Public gstrHINBANFrom As String
	Public gstrHINBANTo As String
	''' <summary>
	''' These are plain Integer code arrays. Only their first *_Free_MAX entries are used, and only
	''' while the matching *Free flag is True.
	''' </summary>
	Public mudtTENPO_SET(), mudtBUMON_SET(), mudtSIIRE_SET(), mudtMAKER_SET(), mudtKISETU_SET() As Integer
	Public mintTENPO_Free_MAX, mintBUMON_Free_MAX, mintSIIRE_Free_MAX, mintMAKER_Free_MAX, mintKISETU_Free_MAX As Integer
	Public mblnTenpoFree, mblnBumonFree, mblnSiireFree, mblnMakerFree, mblnKisetuFree As Boolean
	Public gudtOutTable_1 As DataTable
	Public gblnCancel As Boolean
	Public gintDataTableNo As Integer
	Public gintBaraType As Integer
	Public gblnFrmDisp As Boolean
	Public gintTanaDate As Integer
	Public gcnnMate As Npgsql.NpgsqlConnection

	'キー番号ごとの列名（グループ名はG＋この名前、日付はGDATE）
	Private Shared ReadOnly mstrKey() As String = {"", "ymd", "", "tenpo", "daibunrui", "bunrui", "bumon", "siire", "maker", "class", "syohn",
	  "tanto", "tokui", "", "", "report", "", "", "", "itaku", "reji", "", "", "", "", "", "hinban", "color", "size", "kisetu"}

	Private mlbl As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Text = "データを集計しています..."}

	Public Sub New()
		Text = "集計明細"
		ClientSize = New Size(320, 80)
		StartPosition = FormStartPosition.CenterScreen
		FormBorderStyle = FormBorderStyle.FixedDialog
		ControlBox = False
		ShowInTaskbar = False
		Controls.Add(mlbl)
		' The constructor resets the parameters, so every new instance starts with none set.
		Call subPara_new()
	End Sub

	''' <summary>
	''' Resets every parameter: no grouping, no condition, no fetch, empty lists.
	''' </summary>
	Public Sub subPara_new()
		For intI As Integer = 0 To gPara基本.Length - 1
			' intGroup -1 means the key is not grouped; values of 0 and up order the GROUP BY.
			gPara基本(intI).intGroup = -1
			gPara基本(intI).blnWhereFlag = False
			gPara基本(intI).lngFrom = 0
			gPara基本(intI).lngTo = 0
		Next
		' ReDim gives fresh arrays with every flag False and every hint string Nothing.
		ReDim gPara取得(60)
		ReDim gPara明細(10)
		ReDim gParaヒント(4)
		gstrHINBANFrom = ""
		gstrHINBANTo = ""
		mudtTENPO_SET = {} : mudtBUMON_SET = {} : mudtSIIRE_SET = {} : mudtMAKER_SET = {} : mudtKISETU_SET = {}
		mintTENPO_Free_MAX = 0 : mintBUMON_Free_MAX = 0 : mintSIIRE_Free_MAX = 0 : mintMAKER_Free_MAX = 0 : mintKISETU_Free_MAX = 0
		mblnTenpoFree = False : mblnBumonFree = False : mblnSiireFree = False : mblnMakerFree = False : mblnKisetuFree = False
		gblnCancel = False
	End Sub

	'表示されるたびに集計する
	Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
		MyBase.OnVisibleChanged(e)
		' BeginInvoke defers the query until showing completes. It runs again each time the form
		' becomes visible.
		If Visible Then BeginInvoke(New MethodInvoker(AddressOf sub集計実行))
	End Sub

	Private Sub sub集計実行()
		' Paints the waiting label before the query blocks the UI thread.
		Refresh()
		gblnCancel = False
		Try
			gudtOutTable_1 = New DataTable
			Using cmd As Npgsql.NpgsqlCommand = FncSQL_Make()
				Using adp As New Npgsql.NpgsqlDataAdapter(cmd)
					adp.Fill(gudtOutTable_1)
				End Using
			End Using
		Catch ex As Exception
			' On failure gblnCancel is True and gudtOutTable_1 keeps the table created above.
			gblnCancel = True
			MsgBox(ex.Message)
		End Try
		'Closeは別のモーダルフォームがアクティブだとMonoで無視されるため、DialogResultで閉じる
		DialogResult = DialogResult.OK
	End Sub

	''' <summary>
	''' Builds the query of the source that gPara取得 asks for: 51 sales, 39 customers, 27 budget.
	''' Conditions go in as parameters; a condition on a column that the source lacks is left out.
	''' </summary>
	Public Function FncSQL_Make() As Npgsql.NpgsqlCommand
		Dim strTable As String
		Dim strSum As String
		Dim strHint As String = ""
		' gPara取得(51) takes priority over 39. With neither set, the budget table is used.
		If gPara取得(51).blnGetFlag Then
			strTable = "urtzm"
			strSum = "SUM(kosu) AS ""URIALL_KOSU"", SUM(urkei) AS ""URIALL_URKEI"", SUM(dkei) AS ""URIALL_DKEI"", SUM(sori) AS ""URIALL_SORI"""
			' The hint goes between SELECT and the column list with one space after it, so it must
			' bring its own leading separator.
			strHint = gParaヒント(4).strHinto
		ElseIf gPara取得(39).blnGetFlag Then
			strTable = "kyaku"
			strSum = "SUM(ksuu) AS ""KYAKU_KSUU"""
		Else
			strTable = "yosan"
			strSum = "SUM(b_urkei) AS ""YOS_B_URKEI"", SUM(b_sori) AS ""YOS_B_SORI"""
		End If
		' Only keys present among the chosen table's columns are grouped or filtered; the rest are
		' dropped.
		Dim lstCol As List(Of String) = FncColumns_Get(strTable)
		Dim cmd As New Npgsql.NpgsqlCommand With {.Connection = gcnnMate}
		Dim lstWhere As New List(Of String)
		Dim lstGroup As New List(Of String)
		Dim lstSelect As New List(Of String)

		'グループ（intGroupの順）
		Dim intKeys = Enumerable.Range(0, mstrKey.Length).Where(Function(k) mstrKey(k) <> "" AndAlso gPara基本(k).intGroup >= 0).
		  OrderBy(Function(k) gPara基本(k).intGroup)
		' For example, tenpo with intGroup 0 and bumon with intGroup 1 gives GROUP BY tenpo, bumon
		' and selects tenpo AS "GTENPO". Key 1 is aliased GDATE.
		For Each intK As Integer In intKeys
			If lstCol.Contains(mstrKey(intK)) Then
				lstGroup.Add(mstrKey(intK))
				lstSelect.Add(mstrKey(intK) & " AS """ & If(intK = 1, "GDATE", "G" & mstrKey(intK).ToUpper) & """")
			End If
		Next

		'条件
		For intK As Integer = 1 To mstrKey.Length - 1
			If mstrKey(intK) = "" OrElse Not gPara基本(intK).blnWhereFlag OrElse Not lstCol.Contains(mstrKey(intK)) Then Continue For
			' A free selection for a key takes the place of its From/To range.
			Dim intFree() As Integer = FncFree_Get(intK)
			If intFree IsNot Nothing Then
				Dim lstIn As New List(Of String)
				For Each intCd As Integer In intFree
					' Parameter names are numbered from the current parameter count, so they stay
					' unique across all conditions: w0, w1 and so on.
					lstIn.Add("@w" & cmd.Parameters.Count)
					cmd.Parameters.AddWithValue("w" & cmd.Parameters.Count, intCd)
				Next
				' An empty selection gives IN (NULL), which matches no row, so a free selection
				' with nothing ticked returns no data.
				lstWhere.Add(mstrKey(intK) & If(lstIn.Count = 0, " IN (NULL)", " IN (" & String.Join(", ", lstIn) & ")"))
			Else
				' The names are computed before the two parameters are added, so they match them.
				' After three parameters, this gives @w3 and @w4.
				lstWhere.Add(mstrKey(intK) & " BETWEEN @w" & cmd.Parameters.Count & " AND @w" & (cmd.Parameters.Count + 1))
				' Key 26 filters by the string bounds; every other key uses the Long From and To.
				If intK = 26 Then
					cmd.Parameters.AddWithValue("w" & cmd.Parameters.Count, gstrHINBANFrom)
					cmd.Parameters.AddWithValue("w" & cmd.Parameters.Count, gstrHINBANTo)
				Else
					cmd.Parameters.AddWithValue("w" & cmd.Parameters.Count, gPara基本(intK).lngFrom)
					cmd.Parameters.AddWithValue("w" & cmd.Parameters.Count, gPara基本(intK).lngTo)
				End If
			End If
		Next

		lstSelect.Add(strSum)
		' ORDER BY follows the grouping columns. With no grouping, the query returns one row of
		' totals.
		cmd.CommandText = "SELECT" & strHint & " " & String.Join(", ", lstSelect) & " FROM " & strTable &
		  If(lstWhere.Count > 0, " WHERE " & String.Join(" AND ", lstWhere), "") &
		  If(lstGroup.Count > 0, " GROUP BY " & String.Join(", ", lstGroup) & " ORDER BY " & String.Join(", ", lstGroup), "")
		Return cmd
	End Function

	'自由選択のコード一覧（自由選択でなければNothing）
	Private Function FncFree_Get(ByVal intK As Integer) As Integer()
		Select Case intK
			' Take stops at the end of the array even if the count is larger.
			Case 3 : If mblnTenpoFree Then Return mudtTENPO_SET.Take(mintTENPO_Free_MAX).ToArray
			Case 6 : If mblnBumonFree Then Return mudtBUMON_SET.Take(mintBUMON_Free_MAX).ToArray
			Case 7 : If mblnSiireFree Then Return mudtSIIRE_SET.Take(mintSIIRE_Free_MAX).ToArray
			Case 8 : If mblnMakerFree Then Return mudtMAKER_SET.Take(mintMAKER_Free_MAX).ToArray
			Case 29 : If mblnKisetuFree Then Return mudtKISETU_SET.Take(mintKISETU_Free_MAX).ToArray
		End Select
		Return Nothing
	End Function

	Private Function FncColumns_Get(ByVal strTable As String) As List(Of String)
		Dim lstCol As New List(Of String)
		' Columns are matched by table name only, using the name exactly as given.
		Using cmd As New Npgsql.NpgsqlCommand("SELECT column_name FROM information_schema.columns WHERE table_name = @p1", gcnnMate)
			cmd.Parameters.AddWithValue("p1", strTable)
			' gcnnMate must already be open, because this runs before the main query is filled.
			Using rdr = cmd.ExecuteReader()
				While rdr.Read()
					lstCol.Add(rdr.GetString(0))
				End While
			End Using
		End Using
		Return lstCol
	End Function

End Class
