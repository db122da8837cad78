''' <summary>
''' Runs the report and, by gintPrintType, shows it (1), prints it (2) or writes it as PDF (3).
''' </summary>
Public Class mFrmRptPrint
	Inherits Form

	Public arvMain As New DataDynamics.ActiveReports.Viewer.Viewer With {.Dock = DockStyle.Fill}

	Public Sub New()
		Text = gstrPGMID & " " & gHeaderTitle
		ClientSize = New Size(1200, 800)
		StartPosition = FormStartPosition.CenterScreen
		Controls.Add(arvMain)
	End Sub

	Protected Overrides Sub OnLoad(ByVal e As EventArgs)
		MyBase.OnLoad(e)
		' Raised before the report runs, once for each load of this form.
		gobjCommDB.mintPrintSEQ_999 += 1
		Dim rpt As New RptMT2106_Out
		' Run comes first so every branch uses the same filled document.
		rpt.Run()
		Select Case gintPrintType
			Case 1
				arvMain.Document = rpt.Document
			Case 2
				' A blank gstrPrinterNm falls back to the printer from the settings.
				rpt.Document.Printer.PrinterName = If(Trim(gstrPrinterNm) <> "", gstrPrinterNm, gstrIniプリンター)
				rpt.Document.Print(False, False)
			Case 3
				' Writes to the file chosen by pfcCSV_Write_Main, which must have ended with
				' status 0.
				Call New DataDynamics.ActiveReports.Export.Pdf.PdfExport().Export(rpt.Document, gobjCommDB.mstrCSV_Write_File_Name)
		End Select
	End Sub

	Protected Overrides Sub OnShown(ByVal e As EventArgs)
		MyBase.OnShown(e)
		'Closeは別のモーダルフォームがアクティブだとMonoで無視されるため、DialogResultで閉じる
		If gintPrintType <> 1 Then DialogResult = DialogResult.OK
	End Sub

End Class
