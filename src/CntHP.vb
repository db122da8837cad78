''' <summary>
''' Header panel of the suite's screens: twelve name slots.
''' </summary>
Public Class CntHP
	Inherits UserControl

	Public mcntHP_NAME(11) As String
	Private mlbl(11) As Label

	Public Sub New()
		Height = 44
		Dock = DockStyle.Top
		BackColor = Color.Navy
		For intI As Integer = 0 To 11
			' Slot 0 gets a 14 pt font and the other slots 9 pt.
			mlbl(intI) = New Label With {.AutoSize = False, .ForeColor = Color.White, .Name = "lblHP" & intI,
			  .Font = New Font(Font.FontFamily, If(intI = 0, 14, 9)), .TextAlign = ContentAlignment.MiddleLeft}
			Controls.Add(mlbl(intI))
		Next
		'タイトル、名称、バージョン、店舗、端末、担当者、プリンター
		mlbl(0).SetBounds(8, 2, 480, 26)
		mlbl(1).SetBounds(8, 26, 260, 16)
		mlbl(2).SetBounds(270, 26, 120, 16)
		For intI As Integer = 3 To 10
			' Slots 3 to 10 sit in pairs 120 px apart, 62 px within a pair. Slot 3 is at x 500,
			' slot 4 at 562, slot 5 at 620, slot 6 at 682, and slot 10 at 922.
			mlbl(intI).SetBounds(500 + ((intI - 3) \ 2) * 120 + ((intI - 3) Mod 2) * 62, 4, 62, 18)
		Next
		mlbl(11).SetBounds(500, 24, 480, 18)
	End Sub

	Public Sub mcntHP_Init()
		For intI As Integer = 0 To 11
			mcntHP_NAME(intI) = ""
		Next
	End Sub

	''' <summary>
	''' Setting mcntHP_NAME alone changes nothing on screen; the labels take the names only when
	''' this is called.
	''' </summary>
	Public Sub mcntHP_Disp()
		For intI As Integer = 0 To 11
			mlbl(intI).Text = mcntHP_NAME(intI)
		Next
	End Sub

End Class
