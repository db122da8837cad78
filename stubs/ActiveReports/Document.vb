' Stand-in for the commercial report library DataDynamics ActiveReports, which no registry
' serves. The finished document: its pages, drawn with System.Drawing, its bookmarks, and
' printing, which writes the page images to files because the printer is a device.

Namespace DataDynamics.ActiveReports

	Public Class Bookmark
		Public Property Label As String
		Public Property PageNumber As Integer
	End Class

	''' <summary>One printed page: what each section put on it, drawn on demand.</summary>
	Public Class Page
		Public Property Width As Single
		Public Property Height As Single
		Public Property Number As Integer
		Private ReadOnly mlstItem As New List(Of Object())

		''' <summary>Records the visible controls of a section at its place on the page.</summary>
		Friend Sub Add(ByVal sec As Section, ByVal sngY As Single, ByVal sngX As Single)
			If sec.BackColor <> Color.Empty AndAlso sec.BackColor.A > 0 Then
				mlstItem.Add({"Fill", New RectangleF(sngX, sngY, Width - sngX * 2, sec.Height), sec.BackColor})
			End If
			For Each ctl As ARControl In sec.Controls
				If Not ctl.Visible Then Continue For
				Dim rect As New RectangleF(sngX + ctl.Left, sngY + ctl.Top, ctl.Width, ctl.Height)
				If TypeOf ctl Is Line Then
					mlstItem.Add({"Line", rect})
					Continue For
				End If
				Dim strText As String = ctl.Text
				If ctl.DataField = "#PageNumber" Then strText = CStr(Number)
				If ctl.DataField = "#PageCount" Then
					strText = If(CType(ctl, TextBox).SummaryRunning = SummaryRunning.None, ChrW(1), CStr(Number))
				End If
				mlstItem.Add({"Text", rect, strText, ctl.Alignment, ctl.FontSize, ctl.Bold})
			Next
		End Sub

		''' <summary>Draws the page at the given resolution; pageCount fills the total page boxes.</summary>
		Public Function Render(ByVal sngDpi As Single, ByVal intPageCount As Integer) As Bitmap
			Dim bmp As New Bitmap(CInt(Width * sngDpi), CInt(Height * sngDpi))
			bmp.SetResolution(sngDpi, sngDpi)
			Using g As Graphics = Graphics.FromImage(bmp), pen As New Pen(Color.Black, 1)
				g.Clear(Color.White)
				g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
				For Each item As Object() In mlstItem
					Dim r As RectangleF = CType(item(1), RectangleF)
					Dim rect As New RectangleF(r.X * sngDpi, r.Y * sngDpi, r.Width * sngDpi, r.Height * sngDpi)
					Select Case CStr(item(0))
						Case "Fill"
							Using br As New SolidBrush(CType(item(2), Color))
								g.FillRectangle(br, rect)
							End Using
						Case "Line"
							g.DrawLine(pen, rect.Left, rect.Top, rect.Right, rect.Bottom)
						Case Else
							Dim fmt As New StringFormat With {.Alignment = CType(item(3), StringAlignment), .LineAlignment = StringAlignment.Center,
							  .FormatFlags = StringFormatFlags.NoWrap}
							Using fnt As New Font("IPAGothic", CSng(item(4)) * sngDpi / 72, If(CBool(item(5)), FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel)
								g.DrawString(CStr(item(2)).Replace(ChrW(1), CStr(intPageCount)), fnt, Brushes.Black, rect, fmt)
							End Using
					End Select
				Next
			End Using
			Return bmp
		End Function
	End Class

	Public Class Printer
		Public Property PrinterName As String = ""
	End Class

	Public Class Document
		Public ReadOnly Property Pages As New List(Of Page)
		Public ReadOnly Property Bookmarks As New List(Of Bookmark)
		Public ReadOnly Property Printer As New Printer

		''' <summary>
		''' Prints every page: the printer is a device, so each page image is written as
		''' PNG into a folder named after the printer beside the program.
		''' </summary>
		Public Function Print(ByVal showPrintDialog As Boolean, ByVal showPrintProgressDialog As Boolean) As Boolean
			' Both flags are ignored and each page is saved as a PNG file, unlike ActiveReports,
			' whose Print sends the document to a printer and can show the print and progress
			' dialogs.
			Dim strDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, If(Printer.PrinterName = "", "Printer", Printer.PrinterName))
			Directory.CreateDirectory(strDir)
			For Each pg As Page In Pages
				Using bmp As Bitmap = pg.Render(100, Pages.Count)
					bmp.Save(Path.Combine(strDir, "page" & pg.Number.ToString("000") & ".png"), Imaging.ImageFormat.Png)
				End Using
			Next
			Return True
		End Function
	End Class

End Namespace

Namespace DataDynamics.ActiveReports.Export.Pdf

	''' <summary>Writes a document as a PDF whose pages are the page images.</summary>
	Public Class PdfExport
		''' <summary>
		''' Each page goes in as a single JPEG image at 150 dpi, so the PDF carries no selectable
		''' text, unlike the ActiveReports export, which writes out the page's text and drawing.
		''' </summary>
		Public Sub Export(ByVal document As Document, ByVal filePath As String)
			Dim lstOffset As New List(Of Long)
			Using fs As New FileStream(filePath, FileMode.Create)
				Dim sub書込 As Action(Of String) = Sub(s) fs.Write(Text.Encoding.ASCII.GetBytes(s), 0, s.Length)
				sub書込("%PDF-1.4" & vbLf)
				Dim intN As Integer = document.Pages.Count
				'1 カタログ 2 ページ一覧 その後ページごとに ページ・画像・内容
				Dim strKids As String = String.Join(" ", Enumerable.Range(0, intN).Select(Function(i) (3 + i * 3) & " 0 R"))
				lstOffset.Add(fs.Position) : sub書込("1 0 obj << /Type /Catalog /Pages 2 0 R >> endobj" & vbLf)
				lstOffset.Add(fs.Position) : sub書込("2 0 obj << /Type /Pages /Kids [" & strKids & "] /Count " & intN & " >> endobj" & vbLf)
				For intI As Integer = 0 To intN - 1
					Dim pg As Page = document.Pages(intI)
					Dim intW As Integer = CInt(pg.Width * 72), intH As Integer = CInt(pg.Height * 72)
					Dim bytJpg() As Byte
					Using bmp As Bitmap = pg.Render(150, intN), ms As New MemoryStream
						bmp.Save(ms, Imaging.ImageFormat.Jpeg)
						bytJpg = ms.ToArray
						Dim intObj As Integer = 3 + intI * 3
						lstOffset.Add(fs.Position)
						sub書込(intObj & " 0 obj << /Type /Page /Parent 2 0 R /MediaBox [0 0 " & intW & " " & intH & "] /Resources << /XObject << /Im0 " & (intObj + 1) & " 0 R >> >> /Contents " & (intObj + 2) & " 0 R >> endobj" & vbLf)
						lstOffset.Add(fs.Position)
						sub書込((intObj + 1) & " 0 obj << /Type /XObject /Subtype /Image /Width " & bmp.Width & " /Height " & bmp.Height & " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & bytJpg.Length & " >> stream" & vbLf)
						fs.Write(bytJpg, 0, bytJpg.Length)
						sub書込(vbLf & "endstream endobj" & vbLf)
						Dim strContent As String = "q " & intW & " 0 0 " & intH & " 0 0 cm /Im0 Do Q"
						lstOffset.Add(fs.Position)
						sub書込((intObj + 2) & " 0 obj << /Length " & strContent.Length & " >> stream" & vbLf & strContent & vbLf & "endstream endobj" & vbLf)
					End Using
				Next
				Dim lngXref As Long = fs.Position
				sub書込("xref" & vbLf & "0 " & (lstOffset.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
				For Each lng As Long In lstOffset
					sub書込(lng.ToString("0000000000") & " 00000 n " & vbLf)
				Next
				sub書込("trailer << /Size " & (lstOffset.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & lngXref & vbLf & "%%EOF" & vbLf)
			End Using
		End Sub
	End Class

End Namespace

Namespace DataDynamics.ActiveReports.Viewer

	''' <summary>Shows the pages of a document, with page keys and the bookmark list.</summary>
	Public Class Viewer
		Inherits UserControl

		Private mdoc As Document
		Private mintPage As Integer
		Private ReadOnly mpic As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize, .Name = "picPage"}
		Private ReadOnly mpnl As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
		Private ReadOnly mtvw As New TreeView With {.Dock = DockStyle.Left, .Width = 220, .Name = "tvwBookmark"}
		Private ReadOnly mlbl As New Windows.Forms.Label With {.AutoSize = True, .Name = "lblPage"}

		Public Sub New()
			Dim bar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 32}
			Dim btnPrev As New Button With {.Text = "< 前頁", .Name = "btnPrev"}
			Dim btnNext As New Button With {.Text = "次頁 >", .Name = "btnNext"}
			AddHandler btnPrev.Click, Sub() ShowPage(mintPage - 1)
			AddHandler btnNext.Click, Sub() ShowPage(mintPage + 1)
			AddHandler mtvw.AfterSelect, Sub(s, e) If e.Node.Tag IsNot Nothing Then ShowPage(CInt(e.Node.Tag))
			bar.Controls.AddRange(New Control() {btnPrev, btnNext, mlbl})
			mpnl.Controls.Add(mpic)
			Controls.Add(mpnl)
			Controls.Add(mtvw)
			Controls.Add(bar)
		End Sub

		Public Property Document As Document
			Get
				Return mdoc
			End Get
			Set(ByVal value As Document)
				mdoc = value
				mtvw.Nodes.Clear()
				For Each bm As Bookmark In mdoc.Bookmarks
					Dim nodes As TreeNodeCollection = mtvw.Nodes
					Dim node As TreeNode = Nothing
					For Each strPart As String In bm.Label.Split("\"c)
						node = If(nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = strPart), nodes.Add(strPart))
						If node.Tag Is Nothing Then node.Tag = bm.PageNumber
						nodes = node.Nodes
					Next
				Next
				ShowPage(1)
			End Set
		End Property

		Public Sub ShowPage(ByVal intPage As Integer)
			If mdoc Is Nothing OrElse intPage < 1 OrElse intPage > mdoc.Pages.Count Then Exit Sub
			mintPage = intPage
			If mpic.Image IsNot Nothing Then mpic.Image.Dispose()
			mpic.Image = mdoc.Pages(intPage - 1).Render(96, mdoc.Pages.Count)
			mlbl.Text = intPage & " / " & mdoc.Pages.Count
		End Sub
	End Class

End Namespace
