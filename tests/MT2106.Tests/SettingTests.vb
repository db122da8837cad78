''' <summary>
''' Shift+F5 設定: the report printer of the screen definition.
''' </summary>
Public Class SettingTests

	<Fact>
	Public Sub SettingOK_WritesPrinterThatTheProgramReads()
		Dim strDef As String = strIniDir & "MT2106_日別部門月間売上表.xml"
		' The definition is deleted so that Start writes a fresh one, which becomes the snapshot
		' taken before the change.
		If File.Exists(strDef) Then File.Delete(strDef)
		Start(Sub(frm)
				  Dim strBefore() As String = File.ReadAllLines(strDef, Encoding.GetEncoding("Shift_JIS"))
				  Using f As New FrmMT2106_設定
					  f.Show()
					  f.cmbプリンター.Text = "PRN-2"
					  f.btnOK.PerformClick()
				  End Using
				  Dim strAfter() As String = File.ReadAllLines(strDef, Encoding.GetEncoding("Shift_JIS"))
				  Assert.Equal(strBefore.Length, strAfter.Length)
				  ' The OK button should change exactly one line, the printer.
				  Assert.Equal(1, Enumerable.Range(0, strAfter.Length).Count(Function(i) strAfter(i) <> strBefore(i)))
				  ' Clearing the value first proves that the reread takes it from the file.
				  gstrPrinterNm = ""
				  CallPrivate(frm, "subXml_画面定義_Read")
				  Assert.Equal("PRN-2", gstrPrinterNm)
			  End Sub)
		' The file is removed so that the next Start writes the default again.
		File.Delete(strDef)
	End Sub

End Class
