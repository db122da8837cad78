Partial Class mFrmMT2106

	''' <summary>
	''' Under Mono a disabled form ignores Close, and this form stays disabled by design; it is
	''' enabled to close. While the dialog is still modal (F1 closes from inside it) the close is
	''' left to the Close that follows ShowDialog, so that the program's own loop ends.
	''' </summary>
	Public Shadows Sub Close()
		Enabled = True
		If gFrmプリント範囲 Is Nothing OrElse Not gFrmプリント範囲.Modal Then MyBase.Close()
	End Sub

End Class
