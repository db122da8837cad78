Namespace Global.NnsTextBox

	''' <summary>
	''' Text box of the suite's entry screens; MaxLength counts Shift_JIS bytes.
	''' </summary>
	Public Class NnsTextBox
		Inherits System.Windows.Forms.TextBox

		Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
			If Not Char.IsControl(e.KeyChar) AndAlso MaxLength > 0 AndAlso
			  Encoding.GetEncoding("Shift_JIS").GetByteCount(Text.Remove(SelectionStart, SelectionLength) & e.KeyChar) > MaxLength Then
				e.Handled = True
			End If
			MyBase.OnKeyPress(e)
		End Sub

	End Class

End Namespace
