<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts MT2106 as its Main does and gives each test the running program.
''' </summary>
Public Module TestProg

	Public Const strConn As String = "Host=localhost;Port=55432;Username=postgres;Database=mt2106"

	Public ReadOnly Property strIniDir As String
		Get
			Return Path.Combine(Application.StartupPath, "INI") & "/"
		End Get
	End Property

	Public Sub Sql(ByVal ParamArray strSQL() As String)
		Using cnn As New Npgsql.NpgsqlConnection(strConn)
			cnn.Open()
			For Each strOne As String In strSQL
				Using cmd As New Npgsql.NpgsqlCommand(strOne, cnn)
					cmd.ExecuteNonQuery()
				End Using
			Next
		End Using
	End Sub

	''' <summary>Empties the data tables and masters; the fixed rows stay.</summary>
	Public Sub SqlClear()
		Sql("TRUNCATE tenpo, bumon, siire, maker, kisetu, tenki, urtzm, kyaku, yosan")
	End Sub

	Public Function CallPrivate(ByVal obj As Object, ByVal strName As String, ByVal ParamArray objArgs() As Object) As Object
		Return obj.GetType().GetMethod(strName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).Invoke(obj, objArgs)
	End Function

	''' <summary>
	''' Runs the program with fresh shared objects, as a new process would. The action runs in
	''' the print range dialog once it is shown; the dialog is then closed, which ends the program.
	''' </summary>
	Public Sub Start(ByVal action As Action(Of mFrmMT2106), Optional ByVal blnClose As Boolean = True)
		'プログラムの場所（テストホストの場所）に設定ファイルを置く
		Directory.CreateDirectory(strIniDir)
		File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "共通設定.xml"), strIniDir & "共通設定.xml", True)
		gobjCommDB = New clsCommDB : gobjTenpo = New clsTenpo : gobjBumon = New clsBumon
		gobjTanto = New clsMaster : gobjSystm = New clsSystm : gobjSyohn = New clsMaster
		gobjEigyo = New clsMaster : gFrmMs_Get = New clsMaster : gFrm集計明細 = New Frm集計明細
		gFrmプリント範囲 = New Frmプリント範囲 : gobj日付管理 = New cls日付管理
		mcnnMate = New Npgsql.NpgsqlConnection : gdtbMain = New DataTable : gdtbBumon_Sub = New DataTable
		'Monoのテストホストでは無効なフォームにShownが来ないため有効にする
		Dim frm As New mFrmMT2106 With {.Enabled = True}
		Dim exAction As Exception = Nothing
		Dim dlg As Frmプリント範囲 = gFrmプリント範囲
		AddHandler dlg.Shown, Sub()
								  Try
									  action(frm)
								  Catch ex As Exception
									  exAction = ex
								  End Try
								  If blnClose Then dlg.Close()
							  End Sub
		Dim hdl As Threading.ThreadExceptionEventHandler = Sub(s, e)
															   exAction = If(exAction, e.Exception)
															   frm.Close()
														   End Sub
		AddHandler Application.ThreadException, hdl
		Try
			Application.Run(frm)
		Finally
			RemoveHandler Application.ThreadException, hdl
		End Try
		If exAction IsNot Nothing Then Throw New Exception("失敗: " & exAction.ToString, exAction)
	End Sub

End Module
