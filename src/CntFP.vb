''' <summary>
''' Function key panel of the suite's screens: 24 keys, the message line and the progress bar.
''' </summary>
Public Class CntFP
	Inherits UserControl

	''' <summary>
	''' Keys use slots 1 to 24 of these arrays; slot 0 is reset by mcntFP_Init but never drawn.
	''' mcntFPintF_FUNC both enables a key and decides whether cntsubFP_Disp(1) paints the key's own
	''' colours or the grey ones.
	''' </summary>
	Public mcntFPintF_FUNC(24) As Boolean
	Public mcntFPstrL_NAME(24) As String
	Public mcntFPstrB_NAME(24) As String
	Public mcntFPcolBColor(24) As Color
	Public mcntFPcolFColor(24) As Color
	Public mcntFPstrMsg As String
	''' <summary>
	''' Slot 0 is the bar's total and slot 1 its current count. Neither takes effect until
	''' cntsubFP_Disp(6) is called.
	''' </summary>
	Public mcntFPintPbar(1) As Integer

	''' <summary>A key was clicked; carries its number 1–24.</summary>
	Public Event CntFP_Click(ByVal intKey As Integer)

	Private mbtn(24) As Button
	Private mlblMsg As New Label With {.Name = "lblMsg", .AutoSize = False, .ForeColor = Color.Red, .BackColor = Color.White, .BorderStyle = BorderStyle.FixedSingle}
	Private mpbr As New ProgressBar With {.Name = "pbrFP"}

	Public Sub New()
		Height = 100
		Dock = DockStyle.Bottom
		For intI As Integer = 1 To 24
			mbtn(intI) = New Button With {.Name = "btnF" & intI, .Tag = intI, .TabStop = False, .FlatStyle = FlatStyle.Flat}
			' Twelve keys per row, with an extra 8 px gap after the 4th and the 8th key. For key
			' 5, (5-1) Mod 12 = 4, so x = 4 + 4*84 + 8 = 348 and y = 28. For key 13, the index is
			' 0 on row 1, so x = 4 and y = 64.
			mbtn(intI).SetBounds(4 + ((intI - 1) Mod 12) * 84 + If(((intI - 1) Mod 12) >= 4, 8, 0) + If(((intI - 1) Mod 12) >= 8, 8, 0), 28 + ((intI - 1) \ 12) * 36, 80, 34)
			' Tag holds the key number, so one lambda serves all 24 buttons and the event reports
			' which key was pressed.
			AddHandler mbtn(intI).Click, Sub(sender As Object, e As EventArgs) RaiseEvent CntFP_Click(CInt(CType(sender, Button).Tag))
			Controls.Add(mbtn(intI))
		Next
		mlblMsg.SetBounds(4, 2, 760, 22)
		mpbr.SetBounds(770, 4, 250, 18)
		Controls.Add(mlblMsg)
		Controls.Add(mpbr)
	End Sub

	Public Sub mcntFP_Init()
		For intI As Integer = 0 To 24
			mcntFPintF_FUNC(intI) = False
			mcntFPstrL_NAME(intI) = ""
			mcntFPstrB_NAME(intI) = ""
			mcntFPcolBColor(intI) = Color.LightGray
			mcntFPcolFColor(intI) = Color.Black
		Next
		mcntFPstrMsg = ""
	End Sub

	''' <summary>
	''' Redraws 1 the keys, 5 the message line, 6 the progress bar.
	''' </summary>
	Public Sub cntsubFP_Disp(ByVal intMode As Integer)
		Select Case intMode
			Case 1
				For intI As Integer = 1 To 24
					mbtn(intI).Text = mcntFPstrL_NAME(intI) & vbCrLf & mcntFPstrB_NAME(intI)
					mbtn(intI).Enabled = mcntFPintF_FUNC(intI)
					mbtn(intI).BackColor = If(mcntFPintF_FUNC(intI), mcntFPcolBColor(intI), Color.Gainsboro)
					mbtn(intI).ForeColor = If(mcntFPintF_FUNC(intI), mcntFPcolFColor(intI), Color.DarkGray)
				Next
			Case 5
				mlblMsg.Text = mcntFPstrMsg
				' Refresh repaints the label at once, so a message set before long work shows
				' before the message loop runs again.
				mlblMsg.Refresh()
			Case 6
				' Maximum is floored at 1 and Value is clamped into 0..Maximum, so the ProgressBar
				' never receives an out-of-range value. For example, total 0 and count 5 gives
				' Maximum 1 and Value 1.
				mpbr.Maximum = Math.Max(mcntFPintPbar(0), 1)
				mpbr.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mpbr.Maximum))
		End Select
	End Sub

End Class
