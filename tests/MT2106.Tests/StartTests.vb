''' <summary>
''' Checks that starting the program writes the screen definition when it is missing and loads the
''' item, checkbox and header data into the shared arrays and the dialog. It also checks that the
''' date manager derives a closing period from a start date and a closing day.
''' </summary>
Public Class StartTests

	<Fact>
	Public Sub Start_WritesDefinitionThenParsesIt()
		Dim strDef As String = strIniDir & "MT2106_日別部門月間売上表.xml"
		If File.Exists(strDef) Then File.Delete(strDef)
		Start(Sub(frm)
				  Assert.True(File.Exists(strDef))
				  Assert.StartsWith("日別部門月間売上表", gudt項目Data(0).mstrMemo1)
				  Assert.Equal(1, gudt項目Data(1).mintFlag)
				  Assert.Equal("個別店舗", gudtチェックボックス項目Data(1).mstrchkNm1)
				  Assert.Equal("店舗合計", gudtチェックボックス項目Data(1).mstrchkNm2)
				  Assert.Equal("日付", gudt帳票ヘッダー項目Data(3).mstrHeaderNm1)
				  Assert.Equal("粗利率", gudt帳票ヘッダー項目Data(3).mstrHeaderNm19)
				  Assert.Equal("MT2106日別部門月間売上表", gFrmプリント範囲.Text)
				  Assert.Equal("00001", gFrmプリント範囲.CntHP.mcntHP_NAME(8))
				  Assert.Equal("本部", gFrmプリント範囲.CntHP.mcntHP_NAME(1))
				  Assert.Equal(31, gint締日)
			  End Sub)
	End Sub

	<Fact>
	Public Sub ClosingMonth_MonthEndAndDay20()
		' A closing day of 31 gives the calendar month, and February 2024 ends on the 29th.
		Dim obj As New cls日付管理 With {.mint締日 = 31, .mintStartDate = 20240215}
		obj.Fnc年月範囲取得()
		Assert.Equal({20240201, 20240229}, {obj.mintStart月日付, obj.mintEnd月日付})
		' With a closing day of 20, 15 February falls in the period from 21 January to 20
		' February.
		obj.mint締日 = 20
		obj.Fnc年月範囲取得()
		Assert.Equal({20240121, 20240220}, {obj.mintStart月日付, obj.mintEnd月日付})
		' 25 December is past the 20th, so its period runs into January of the next year.
		obj.mintStartDate = 20241225
		obj.Fnc年月範囲取得()
		Assert.Equal({20241221, 20250120}, {obj.mintStart月日付, obj.mintEnd月日付})
	End Sub

End Class
