''' <summary>
''' F5, F6 and F7: the report through mFrmRptPrint and the report library stand-in.
''' </summary>
Public Class ReportTests

	<Fact>
	Public Sub F5F6F7_ShowPrintAndPdf()
		FetchTests.SqlMonth()
		Dim strPdf As String = Path.Combine(Path.GetTempPath(), "mt2106_test.pdf")
		' A print with printer PRN-T is expected to write one PNG per page into this folder, which
		' is cleared first so the count covers only this run.
		Dim strDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PRN-T")
		If Directory.Exists(strDir) Then Directory.Delete(strDir, True)
		Dim intPages As Integer
		Start(Sub(frm)
				  Assert.True(FetchTests.Fetch(frm, "2024/03"))
				  gintPrintType = 1
				  Using f As New mFrmRptPrint
					  f.Show()
					  ' The preview's page count is kept to check the printed PNGs and the PDF
					  ' against it.
					  intPages = f.arvMain.Document.Pages.Count
					  Assert.True(intPages >= 4)
					  ' Bookmarks nest the department under the store, including the 99999 store
					  ' total.
					  Assert.Contains("(店舗：1)本店\(部門 :10)食品", f.arvMain.Document.Bookmarks.Select(Function(b) b.Label))
					  Assert.Contains("(店舗：99999)店舗合計\(部門 :20)衣料", f.arvMain.Document.Bookmarks.Select(Function(b) b.Label))
				  End Using
				  gintPrintType = 2
				  gstrPrinterNm = "PRN-T"
				  Call New mFrmRptPrint().ShowDialog()
				  gintPrintType = 3
				  gobjCommDB.mstrCSV_Write_File_Name = strPdf
				  Call New mFrmRptPrint().ShowDialog()
				  ' Three outputs, preview, print and PDF, are expected to leave the sequence at
				  ' 3.
				  Assert.Equal(3, gobjCommDB.mintPrintSEQ_999)
			  End Sub)
		Assert.Equal(intPages, Directory.GetFiles(strDir, "*.png").Length)
		' ASCII decoding is enough to find the PDF header and count one page object per page.
		Dim strText As String = Encoding.ASCII.GetString(File.ReadAllBytes(strPdf))
		Assert.StartsWith("%PDF", strText)
		Assert.Equal(intPages, Text.RegularExpressions.Regex.Matches(strText, "/Type /Page /").Count)
	End Sub

	<Fact>
	Public Sub Report_StoreTotalHeaderBlankMarginAndRunningPage()
		FetchTests.SqlMonth()
		' Customers on 03-05 in store 1's department 20, which has no sales, give store 1 a second
		' group.
		Sql("INSERT INTO kyaku VALUES (1, 20, 20240305, 3)")
		Start(Sub(frm)
				  Assert.True(FetchTests.Fetch(frm, "2024/03"))
				  gintIniTotalPage = 1
				  Dim rpt As New RptMT2106_Out
				  Dim lstHead As New List(Of String)
				  Dim lstMargin As New List(Of String)
				  Dim grp = rpt.Sections("GrpHead")
				  Dim det = rpt.Sections("Detail")
				  ' The handlers capture control text as each group header and detail is
				  ' formatted.
				  AddHandler grp.Format, Sub() lstHead.Add(grp.Controls(2).Text & "|" & grp.Controls(2).Visible & "|" & grp.Controls(3).Text)
				  AddHandler det.Format, Sub() lstMargin.Add(det.Controls(0).Text & "|" & det.Controls(5).Text & "|" & det.Controls(17).Text & "|" & det.Controls(18).Text)
				  rpt.Run()
				  gintIniTotalPage = 0
				  ' The store code control is hidden only on the store-total groups.
				  Assert.Equal({"1|True|本店", "1|True|本店", "2|True|駅前店", "99999|False|店舗合計", "99999|False|店舗合計"}, lstHead)
				  Assert.Equal("03/01|1,200|25.0%|25.0%", lstMargin(0))
				  '売上の無い日は日次の粗利率が空欄、月累計はそのまま
				  Assert.Equal("03/03|0||25.0%", lstMargin(2))
				  '月累計の売上が０なら月の粗利率も空欄
				  Assert.Equal("03/01|0||", lstMargin(31))
				  Dim txtTotal = CType(rpt.Sections("PageHeader").Controls(7), DataDynamics.ActiveReports.TextBox)
				  ' With gintIniTotalPage set to 1, page header control 7 is expected to run its
				  ' summary across all pages.
				  Assert.Equal(DataDynamics.ActiveReports.SummaryRunning.All, txtTotal.SummaryRunning)
				  Assert.False(rpt.Sections("PageHeader").Controls(6).Visible)
			  End Sub)
	End Sub

End Class
