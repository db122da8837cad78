''' <summary>
''' Master tables of the suite: the shared connection and the name look-ups.
''' </summary>
Public Class clsMaster

	''' <summary>
	''' Each clsMaster instance has its own connection field, separate from clsCommDB.mcnnMate, and
	''' it must hold an open connection before any query.
	''' </summary>
	Public mcnnMate As Npgsql.NpgsqlConnection
	Public mobjcommDB As clsCommDB

	''' <summary>
	''' First column of the first row of a query with two parameters, "" when there is none.
	''' </summary>
	Public Function FncName_Get(ByVal strSQL As String, ByVal objP1 As Object, ByVal objP2 As Object) As String
		' The SQL must use @p1 and @p2 as its parameter names.
		Using cmd As New Npgsql.NpgsqlCommand(strSQL, mcnnMate)
			cmd.Parameters.AddWithValue("p1", objP1)
			cmd.Parameters.AddWithValue("p2", objP2)
			Dim objName As Object = cmd.ExecuteScalar()
			If objName Is Nothing OrElse IsDBNull(objName) Then Return ""
			Return CStr(objName)
		End Using
	End Function

	Public Function FncDataTable_Get(ByVal strSQL As String, ParamArray objPara() As Object) As DataTable
		Dim dtb As New DataTable
		Using cmd As New Npgsql.NpgsqlCommand(strSQL, mcnnMate)
			For intI As Integer = 0 To objPara.Length - 1
				' Values bind by position to @p1, @p2 and onward, so three arguments fill @p1 to
				' @p3.
				cmd.Parameters.AddWithValue("p" & (intI + 1), objPara(intI))
			Next
			Using adp As New Npgsql.NpgsqlDataAdapter(cmd)
				adp.Fill(dtb)
			End Using
		End Using
		Return dtb
	End Function

End Class

Public Class clsTenpo
	Inherits clsMaster
End Class

Public Class clsBumon
	Inherits clsMaster

	''' <summary>
	''' Company filter of both queries in FncBUMON_DataTable_Get_A; set it before calling.
	''' </summary>
	Public mintKaisya As Integer

	''' <summary>
	''' Each store of the range times each department, and 99999 times each department.
	''' </summary>
	Public Function FncBUMON_DataTable_Get(ByRef dtb As DataTable, ByVal blnItem As Boolean, ByVal blnAll As Boolean,
	  ByVal intTenpoFrom As Integer, ByVal intTenpoTo As Integer) As Boolean
		' The department range 0 to Integer.MaxValue takes in every department of the company.
		Return FncBUMON_DataTable_Get_A(dtb, blnItem, blnAll, intTenpoFrom, intTenpoTo, 0, Integer.MaxValue)
	End Function

	Public Function FncBUMON_DataTable_Get_A(ByRef dtb As DataTable, ByVal blnItem As Boolean, ByVal blnAll As Boolean,
	  ByVal intTenpoFrom As Integer, ByVal intTenpoTo As Integer, ByVal intBumonFrom As Integer, ByVal intBumonTo As Integer) As Boolean
		' Columns are added only to a table that has none, so repeat calls append rows to the same
		' table.
		If dtb.Columns.Count = 0 Then
			dtb.Columns.Add("TENPO", GetType(Integer))
			dtb.Columns.Add("BUMON", GetType(Integer))
		End If
		' The departments are read once and reused for each store.
		Dim dtbBumon As DataTable = FncDataTable_Get("SELECT bumon FROM bumon WHERE kaisya = @p1 AND bumon BETWEEN @p2 AND @p3 ORDER BY bumon",
		  mintKaisya, intBumonFrom, intBumonTo)
		Dim lstTenpo As New List(Of Integer)
		If blnItem Then
			For Each row As DataRow In FncDataTable_Get("SELECT tenpo FROM tenpo WHERE kaisya = @p1 AND tenpo BETWEEN @p2 AND @p3 ORDER BY tenpo",
			  mintKaisya, intTenpoFrom, intTenpoTo).Rows
				lstTenpo.Add(CInt(row("tenpo")))
			Next
		End If
		If blnAll Then lstTenpo.Add(99999)
		' Stores 1 and 2 with departments 10 and 20 and blnAll True give the rows (1,10), (1,20),
		' (2,10), (2,20), (99999,10) and (99999,20). With both flags False no rows are added and
		' True is still returned.
		For Each intTenpo As Integer In lstTenpo
			For Each row As DataRow In dtbBumon.Rows
				dtb.Rows.Add(intTenpo, CInt(row("bumon")))
			Next
		Next
		Return True
	End Function

End Class

Public Class clsSystm
	Inherits clsMaster

	Public Structure udtSYSTM
		Public mintKAISYA As Integer
		Public mintHAJIME As Integer
		Public mintSIME As Integer
	End Structure

	Public mudtSYSTM(0) As udtSYSTM

	Public Sub subシステム_Clear_All()
		' ReDim also clears mintKAISYA, so it must be set again before fncシステム_get.
		ReDim mudtSYSTM(0)
	End Sub

	Public Function fncシステム_get() As Boolean
		' Only the first row is used; when there is none, False leaves HAJIME and SIME as they
		' were.
		Dim dtb As DataTable = FncDataTable_Get("SELECT hajime, sime FROM systm WHERE kaisya = @p1", mudtSYSTM(0).mintKAISYA)
		If dtb.Rows.Count = 0 Then Return False
		mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("hajime"))
		mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("sime"))
		Return True
	End Function

End Class
