''' <summary>
''' Suite-wide common routines: the settings file, the database connection, server date,
''' messages and file output.
''' </summary>
Public Class clsCommDB

	''' <summary>
	''' XmlSerializer maps each public field to an element of the same name, so renaming a field
	''' changes which element of the settings file it reads and writes.
	''' </summary>
	Public Structure udt初期設定
		Public Xml会社 As String
		Public Xml店舗 As String
		Public Xml名称 As String
		Public Xml端末 As String
		Public Xml端末名称 As String
		Public Xml担当者 As String
		Public Xml複数起動 As String
		Public Xmlオラクル As String
		Public XmlCSV_READ_PATH As String
		Public XmlCSV_READ_PATHLast As String
		Public XmlCSV_READ_Last As String
		Public XmlCSV_WRITE_PATH As String
		Public XmlCSV_WRITE_PATHLast As String
		Public XmlCSV_WRITE_Last As String
		Public XmlEXCEL_PATH As String
		Public XmlPDF_PATH As String
		Public XmlLOG_PATH As String
		Public XmlLOG As String
		Public Xml端末Level As String
		Public Xml担当Level As String
		Public XmlメンテMode As String
		Public Xml実行チェック As String
		Public XmlSuperPassWord As String
		Public XmlPrintNo As String
		Public Xml検索 As String
		Public Xml処理店舗 As String
		Public Xmlプリンター As String
		Public Xml週開始曜日 As String
		Public Xml下代表示 As String
		Public XmlTotalPage As String
	End Structure

	Public mstrPATH As String
	Public Xml初期設定 As udt初期設定
	Public mcnnMate As Npgsql.NpgsqlConnection
	''' <summary>
	''' Filled by pfcGetSysdate from the database clock. The date is an eight-digit number, and the
	''' time is HHMMSS with its leading zero lost, so 09:05:07 becomes 90507.
	''' </summary>
	Public mintSYSDATE As Integer
	Public mintSYSDATE_Time As Integer
	Public mstrMsg_1 As String
	Public mintPrintSEQ_999 As Integer

	''' <summary>
	''' pfcCSV_Write_Main sets mstrCSV_Write_File_Name and the status. pfcCSV_Write_Item and the PDF
	''' export write to that name, so Main must end with status 0 first.
	''' </summary>
	Public mstrCSV_Write_Title As String
	Public mstrCSV_Write_Path As String
	Public mstrCSV_Write_Name As String
	Public mstrCSV_Write_Filter As String
	Public mstrCSV_Write_Filter_Chk As String
	Public mstrCSV_Write_File_Name As String
	Public mintCSV_Write_Status As Integer

	Private Shared ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
	Private ReadOnly serializer As New System.Xml.Serialization.XmlSerializer(GetType(udt初期設定))
	Private mstr設定_File As String = "\INI\共通設定.xml"

	'設定ファイルを読む
	Public Function pfc共通開始(ByVal objPara As Object) As Boolean
		' Any failure, such as a missing file or malformed XML, returns False before the
		' assignment, so Xml初期設定 and gstrName keep their earlier values.
		Try
			Using sr As New StreamReader(mstrPATH & mstr設定_File, Shift_JIS)
				Xml初期設定 = CType(serializer.Deserialize(sr), udt初期設定)
			End Using
			gstrName = Xml初期設定.Xml名称
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	'設定ファイルを書き戻す
	Public Sub psb共通終了()
		' Replaces the whole file and has no Try, so an I/O error reaches the caller. Called
		' before a successful pfc共通開始, it writes the default structure over the stored settings.
		Using sw As New StreamWriter(mstrPATH & mstr設定_File, False, Shift_JIS)
			serializer.Serialize(sw, Xml初期設定)
		End Using
	End Sub

	Public Function pfcDBOpen() As Boolean
		Try
			' The connection is assigned before Open, so on False mcnnMate is an unopened
			' connection rather than Nothing.
			mcnnMate = New Npgsql.NpgsqlConnection(Xml初期設定.Xmlオラクル)
			mcnnMate.Open()
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

	Public Sub pfcGetSysdate()
		' PostgreSQL's now() is fixed within a transaction, so both columns come from one instant.
		Using cmd As New Npgsql.NpgsqlCommand("SELECT to_char(now(), 'YYYYMMDD'), to_char(now(), 'HH24MISS')", mcnnMate)
			Using rdr = cmd.ExecuteReader()
				rdr.Read()
				mintSYSDATE = CInt(rdr.GetString(0))
				mintSYSDATE_Time = CInt(rdr.GetString(1))
			End Using
		End Using
	End Sub

	''' <summary>
	''' Puts message intFrom into mstrMsg_1; False when the message table has none.
	''' </summary>
	Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
		Using cmd As New Npgsql.NpgsqlCommand("SELECT msg FROM msg WHERE msg_no = @p1", mcnnMate)
			cmd.Parameters.AddWithValue("p1", intFrom)
			Dim objMsg As Object = cmd.ExecuteScalar()
			' Nothing means no row matched and DBNull means the msg column is null; either leaves
			' mstrMsg_1 unchanged.
			If objMsg Is Nothing OrElse IsDBNull(objMsg) Then Return False
			mstrMsg_1 = CStr(objMsg)
			Return True
		End Using
	End Function

	''' <summary>
	''' Asks for an output file. Status 0 chosen, 1 wrong extension, 2 cancelled, 9 error.
	''' </summary>
	Public Sub pfcCSV_Write_Main()
		Try
			Using dlg As New SaveFileDialog
				dlg.Title = mstrCSV_Write_Title
				dlg.InitialDirectory = mstrCSV_Write_Path
				dlg.FileName = mstrCSV_Write_Name
				dlg.Filter = mstrCSV_Write_Filter
				' A name typed with no extension keeps none, fails the check below and gives
				' status 1. An existing file is later deleted without a prompt.
				dlg.AddExtension = False
				dlg.OverwritePrompt = False
				If dlg.ShowDialog() <> DialogResult.OK Then
					mintCSV_Write_Status = 2
				ElseIf UCase(Path.GetExtension(dlg.FileName)) <> UCase(mstrCSV_Write_Filter_Chk) Then
					mintCSV_Write_Status = 1
				Else
					mstrCSV_Write_File_Name = dlg.FileName
					mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
					' Emptied first because pfcCSV_Write_Item only appends.
					If File.Exists(dlg.FileName) Then File.Delete(dlg.FileName)
					mintCSV_Write_Status = 0
				End If
			End Using
		Catch ex As Exception
			mintCSV_Write_Status = 9
		End Try
	End Sub

	Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnCrLf As Boolean, ByVal strData As String) As Boolean
		Try
			' Each call opens, appends to and closes the file; passing blnCrLf False lets one row
			' be built from several calls.
			File.AppendAllText(mstrCSV_Write_File_Name, strData & If(blnCrLf, vbCrLf, ""), Shift_JIS)
			Return True
		Catch ex As Exception
			Return False
		End Try
	End Function

End Class
