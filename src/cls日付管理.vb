''' <summary>
''' Date ranges of the suite: the day range and the closing month that holds the start date.
''' </summary>
Public Class cls日付管理

	Public mintStartDate As Integer
	Public mintEndDate As Integer
	Public mint週開始 As Integer
	Public mint期首 As Integer
	Public mint締日 As Integer
	Public mintStart月日付 As Integer
	Public mintEnd月日付 As Integer

	''' <summary>
	''' True when start and end are real dates and start is not after end.
	''' </summary>
	Public Function Fnc日付範囲取得() As Boolean
		Return IsDate(Format(mintStartDate, "0000/00/00")) AndAlso IsDate(Format(mintEndDate, "0000/00/00")) AndAlso mintStartDate <= mintEndDate
	End Function

	''' <summary>
	''' The closing month holding the start date: the calendar month when 締日 is 28 or more,
	''' else the day after one 締日 to the next.
	''' </summary>
	Public Function Fnc年月範囲取得() As Boolean
		Dim dtmStart As Date = CDate(Format(mintStartDate, "0000/00/00"))
		Dim dtmFrom As Date
		Dim dtmTo As Date
		If mint締日 >= 28 Then
			dtmFrom = New Date(dtmStart.Year, dtmStart.Month, 1)
			dtmTo = dtmFrom.AddMonths(1).AddDays(-1)
		Else
			dtmTo = New Date(dtmStart.Year, dtmStart.Month, mint締日)
			If dtmStart.Day > mint締日 Then dtmTo = dtmTo.AddMonths(1)
			dtmFrom = dtmTo.AddMonths(-1).AddDays(1)
		End If
		mintStart月日付 = CInt(Format(dtmFrom, "yyyyMMdd"))
		mintEnd月日付 = CInt(Format(dtmTo, "yyyyMMdd"))
		Return True
	End Function

End Class
