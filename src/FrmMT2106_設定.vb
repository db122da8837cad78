''' <summary>
''' Settings of MT2106: the report printer of the screen definition file.
''' </summary>
Public Class FrmMT2106_設定
	Inherits Form

	Public cmbプリンター As New ComboBox With {.Name = "cmbプリンター", .Width = 320}
	Public WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK"}
	Private btnCancel As New Button With {.Name = "btnCancel", .Text = "キャンセル", .DialogResult = DialogResult.Cancel}
	''' <summary>
	''' The definition file is both read in New and written in btnOK_Click with this one encoding.
	''' </summary>
	Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
	Private serializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmMT2106.XmlData))
	Private mXml画面定義 As mFrmMT2106.XmlData
	Private mstrFile As String

	Public Sub New()
		Text = gstrPGMID & " 設定"
		ClientSize = New Size(440, 120)
		StartPosition = FormStartPosition.CenterParent
		FormBorderStyle = FormBorderStyle.FixedDialog
		Dim lbl As New Label With {.Text = "帳票プリンター", .AutoSize = True, .Location = New Point(12, 24)}
		cmbプリンター.Location = New Point(100, 20)
		btnOK.Location = New Point(250, 70)
		btnCancel.Location = New Point(340, 70)
		Controls.AddRange(New Control() {lbl, cmbプリンター, btnOK, btnCancel})
		AcceptButton = btnOK
		CancelButton = btnCancel
		Try
			' InstalledPrinters can throw where no print system is available. The Catch leaves the
			' list empty, and the stored printer name still shows as text.
			For Each strPrinter As String In Drawing.Printing.PrinterSettings.InstalledPrinters
				cmbプリンター.Items.Add(strPrinter)
			Next
		Catch ex As Exception
		End Try
		' The path comes from the print range form's definition file name, so that field must be
		' set before this dialog is constructed. A missing or unreadable file makes New throw.
		mstrFile = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
		Using sr As New StreamReader(mstrFile, Shift_JIS)
			mXml画面定義 = CType(serializer.Deserialize(sr), mFrmMT2106.XmlData)
		End Using
		' Text is set rather than SelectedItem, so a stored name that is not among the installed
		' printers still shows.
		cmbプリンター.Text = mXml画面定義.Xmlプリンター
	End Sub

	'定義ファイルにプリンターを書き戻す
	Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
		' The whole object read in New is written back, so every other setting in the file is kept
		' and only the printer changes.
		mXml画面定義.Xmlプリンター = cmbプリンター.Text
		Using sw As New StreamWriter(mstrFile, False, Shift_JIS)
			serializer.Serialize(sw, mXml画面定義)
		End Using
		' The global printer name changes only after the write succeeds. An exception while
		' writing leaves both it and DialogResult unchanged.
		gstrPrinterNm = mXml画面定義.Xmlプリンター
		DialogResult = DialogResult.OK
	End Sub

End Class
