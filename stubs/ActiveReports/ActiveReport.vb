' Stand-in for the commercial report library DataDynamics ActiveReports, which no registry
' serves. Written from its callers in MT2106: the report class, its sections and controls, and
' the data loop that binds fields to controls and lays the sections out on pages.

Namespace DataDynamics.ActiveReports

	Public Enum SummaryRunning
		None
		Group
		All
	End Enum

	''' <summary>A value the report sets; controls show it through their DataField.</summary>
	Public Class Field
		Public Property Name As String
		Public Property Value As Object
	End Class

	Public Class FieldCollection
		Private ReadOnly mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)
		Public Sub Add(ByVal name As String)
			If Not mdic.ContainsKey(name) Then mdic.Add(name, New Field With {.Name = name})
		End Sub
		Default Public ReadOnly Property Item(ByVal name As String) As Field
			Get
				Return mdic(name)
			End Get
		End Property
		Public Function Contains(ByVal name As String) As Boolean
			Return mdic.ContainsKey(name)
		End Function
	End Class

	''' <summary>A control of a section; positions and sizes in inches.</summary>
	Public MustInherit Class ARControl
		Public Property Name As String
		Public Property Left As Single
		Public Property Top As Single
		Public Property Width As Single
		Public Property Height As Single
		Public Property Visible As Boolean = True
		Public Property DataField As String = ""
		Public Property Text As String = ""
		Public Property Alignment As StringAlignment = StringAlignment.Near
		Public Property FontSize As Single = 9
		Public Property Bold As Boolean
	End Class

	Public Class TextBox
		Inherits ARControl
		Public Property SummaryRunning As SummaryRunning = SummaryRunning.None
	End Class

	Public Class Label
		Inherits ARControl
	End Class

	Public Class Line
		Inherits ARControl
	End Class

	Public Class Section
		Public Property Name As String
		Public Property Height As Single
		Public Property BackColor As Color = Color.Empty
		Public Property Visible As Boolean = True
		Public Property DataField As String = ""
		Public ReadOnly Property Controls As New List(Of ARControl)
		Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
		Friend mlstBookmark As New List(Of String)

		Public Sub AddBookmark(ByVal text As String)
			mlstBookmark.Add(text)
		End Sub

		Friend Sub OnFormat()
			RaiseEvent Format(Me, EventArgs.Empty)
		End Sub
	End Class

	Public Class PageHeader
		Inherits Section
	End Class
	Public Class GroupHeader
		Inherits Section
	End Class
	Public Class Detail
		Inherits Section
	End Class
	Public Class GroupFooter
		Inherits Section
	End Class
	Public Class PageFooter
		Inherits Section
	End Class

	Public Class SectionCollection
		Inherits List(Of Section)
		Default Public Overloads ReadOnly Property Item(ByVal name As String) As Section
			Get
				Return Find(Function(s) s.Name = name)
			End Get
		End Property
	End Class

	''' <summary>
	''' A report: its layout, fields and events, and Run, which fills Document with pages.
	''' </summary>
	Public Class ActiveReport

		Public Class FetchEventArgs
			Inherits EventArgs
			Public Property EOF As Boolean = True
		End Class

		Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
		Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

		Public ReadOnly Property Sections As New SectionCollection
		Public ReadOnly Property Fields As New FieldCollection
		Public ReadOnly Property Document As New Document
		Public Property PageWidth As Single = 11.69
		Public Property PageHeight As Single = 8.27
		Public Property Margin As Single = 0.4

		Private mpage As Page
		Private msngY As Single

		''' <summary>Reads the layout from an embedded resource of the report's assembly.</summary>
		Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
			Dim xdoc As XDocument
			Using stm As Stream = type.Assembly.GetManifestResourceStream(resourceName)
				xdoc = XDocument.Load(stm)
			End Using
			Dim xRoot As XElement = xdoc.Root
			PageWidth = FncSng(xRoot, "PageWidth", PageWidth)
			PageHeight = FncSng(xRoot, "PageHeight", PageHeight)
			Margin = FncSng(xRoot, "Margin", Margin)
			For Each xSec As XElement In xRoot.Elements("Section")
				Dim sec As Section
				Select Case CStr(xSec.Attribute("Type"))
					Case "PageHeader" : sec = New PageHeader
					Case "GroupHeader" : sec = New GroupHeader
					Case "GroupFooter" : sec = New GroupFooter
					Case "PageFooter" : sec = New PageFooter
					Case Else : sec = New Detail
				End Select
				sec.Name = CStr(xSec.Attribute("Name"))
				sec.Height = FncSng(xSec, "Height", 0)
				sec.DataField = If(CStr(xSec.Attribute("DataField")), "")
				For Each xCtl As XElement In xSec.Elements("Control")
					Dim ctl As ARControl
					Select Case CStr(xCtl.Attribute("Type"))
						Case "TextBox" : ctl = New TextBox
						Case "Line" : ctl = New Line
						Case Else : ctl = New Label
					End Select
					ctl.Name = CStr(xCtl.Attribute("Name"))
					ctl.Left = FncSng(xCtl, "Left", 0)
					ctl.Top = FncSng(xCtl, "Top", 0)
					ctl.Width = FncSng(xCtl, "Width", 0)
					ctl.Height = FncSng(xCtl, "Height", 0)
					ctl.Text = If(CStr(xCtl.Attribute("Text")), "")
					ctl.DataField = If(CStr(xCtl.Attribute("DataField")), "")
					ctl.Visible = (CStr(xCtl.Attribute("Visible")) <> "0")
					ctl.FontSize = FncSng(xCtl, "FontSize", 9)
					ctl.Bold = (CStr(xCtl.Attribute("Bold")) = "1")
					Select Case CStr(xCtl.Attribute("Alignment"))
						Case "Right" : ctl.Alignment = StringAlignment.Far
						Case "Center" : ctl.Alignment = StringAlignment.Center
					End Select
					sec.Controls.Add(ctl)
				Next
				Sections.Add(sec)
			Next
		End Sub

		Private Shared Function FncSng(ByVal x As XElement, ByVal name As String, ByVal sngDefault As Single) As Single
			Dim att As XAttribute = x.Attribute(name)
			Return If(att Is Nothing, sngDefault, Single.Parse(att.Value, Globalization.CultureInfo.InvariantCulture))
		End Function

		''' <summary>
		''' The data loop: DataInitialize, then FetchData until EOF; each record is bound to the
		''' controls, the group header prints when its DataField changes, the detail prints,
		''' and a section that does not fit starts a new page.
		''' </summary>
		Public Sub Run()
			' Records come only from FetchData handlers, unlike ActiveReports, whose Run can also
			' read a report's bound DataSource.
			Document.Pages.Clear()
			Document.Bookmarks.Clear()
			mpage = Nothing
			RaiseEvent DataInitialize(Me, EventArgs.Empty)
			Dim grpHead As Section = Sections.Find(Function(s) TypeOf s Is GroupHeader)
			Dim grpFoot As Section = Sections.Find(Function(s) TypeOf s Is GroupFooter)
			Dim objKey As Object = Nothing
			Dim blnFirst As Boolean = True
			Do
				Dim eArgs As New FetchEventArgs
				RaiseEvent FetchData(Me, eArgs)
				If eArgs.EOF Then Exit Do
				For Each sec As Section In Sections
					Call subBind(sec)
				Next
				If grpHead IsNot Nothing Then
					Dim objNow As Object = If(Fields.Contains(grpHead.DataField), Fields(grpHead.DataField).Value, Nothing)
					If blnFirst OrElse Not Equals(objNow, objKey) Then
						If Not blnFirst AndAlso grpFoot IsNot Nothing Then Call subPrint(grpFoot)
						Call subPrint(grpHead)
						objKey = objNow
					End If
				End If
				blnFirst = False
				Call subPrint(Sections.Find(Function(s) TypeOf s Is Detail))
			Loop
			If Not blnFirst AndAlso grpFoot IsNot Nothing Then Call subPrint(grpFoot)
			If mpage Is Nothing Then Call subNewPage()
			Call subEndPage()
		End Sub

		Private Sub subBind(ByVal sec As Section)
			For Each ctl As ARControl In sec.Controls
				If ctl.DataField <> "" AndAlso Fields.Contains(ctl.DataField) Then
					ctl.Text = If(Fields(ctl.DataField).Value Is Nothing, "", CStr(Fields(ctl.DataField).Value))
				End If
			Next
		End Sub

		Private Sub subPrint(ByVal sec As Section)
			If sec Is Nothing Then Exit Sub
			If mpage Is Nothing Then Call subNewPage()
			sec.mlstBookmark.Clear()
			sec.OnFormat()
			If Not sec.Visible Then Exit Sub
			Dim footer As Section = Sections.Find(Function(s) TypeOf s Is PageFooter)
			Dim sngBottom As Single = PageHeight - Margin - If(footer Is Nothing, 0, footer.Height)
			If msngY + sec.Height > sngBottom AndAlso Not (TypeOf sec Is PageHeader) Then
				Call subEndPage()
				Call subNewPage()
			End If
			For Each strMark As String In sec.mlstBookmark
				If Not Document.Bookmarks.Exists(Function(b) b.Label = strMark) Then
					Document.Bookmarks.Add(New Bookmark With {.Label = strMark, .PageNumber = Document.Pages.Count})
				End If
			Next
			mpage.Add(sec, msngY, Margin)
			msngY += sec.Height
		End Sub

		Private Sub subNewPage()
			mpage = New Page With {.Width = PageWidth, .Height = PageHeight, .Number = Document.Pages.Count + 1}
			Document.Pages.Add(mpage)
			msngY = Margin
			Call subPrint(Sections.Find(Function(s) TypeOf s Is PageHeader))
		End Sub

		Private Sub subEndPage()
			Dim footer As Section = Sections.Find(Function(s) TypeOf s Is PageFooter)
			If footer Is Nothing Then Exit Sub
			footer.OnFormat()
			If footer.Visible Then mpage.Add(footer, PageHeight - Margin - footer.Height, Margin)
		End Sub

	End Class

End Namespace
