''' <summary>
''' The fetch that every output runs first (Fncデータ取得実行), and F8's CSV.
''' </summary>
Public Class FetchTests

	''' <summary>
	''' The program writes the CSV in Shift_JIS, so it is read back in the same encoding.
	''' </summary>
	Private Shared ReadOnly SJIS As Encoding = Encoding.GetEncoding("Shift_JIS")

	'２店舗・２部門の2024年3月と前年同月
	Public Shared Sub SqlMonth()
		' Seeds store 1 with department 10 and store 2 with department 20. The March 2024 sales
		' fall on the 1st and 2nd, with one prior-year row on 2023-03-01.
		SqlClear()
		Sql("INSERT INTO tenpo VALUES (1, 1, '本店'), (1, 2, '駅前店')",
		  "INSERT INTO bumon VALUES (1, 10, '食品'), (1, 20, '衣料')",
		  "INSERT INTO urtzm (tenpo, bumon, ymd, hinban, kosu, urkei, dkei, sori) VALUES " &
		  "(1, 10, 20240301, 'A1', 3, 1200, 900, 300), (1, 10, 20240302, 'B1', 2, 800, 600, 200), " &
		  "(2, 20, 20240301, 'A1', 5, 2000, 1500, 500), (1, 10, 20230301, 'A1', 2, 1000, 800, 200)",
		  "INSERT INTO kyaku VALUES (1, 10, 20240301, 4), (1, 10, 20230301, 2), (2, 20, 20240302, 7)",
		  "INSERT INTO yosan VALUES (1, 10, 20240301, 1000, 250)",
		  "INSERT INTO tenki VALUES (1, 20240301, '晴')")
	End Sub

	Public Shared Function Fetch(ByVal frm As mFrmMT2106, ByVal strMonth As String) As Boolean
		' Callers must run inside Start, because this writes to the live dialog and to a shared
		' flag before invoking the private fetch.
		gFrmプリント範囲.txt年月From.Text = strMonth
		gintRbnFlag2 = 3
		Return CBool(CallPrivate(frm, "Fncデータ取得実行"))
	End Function

	Public Shared Function Rows(ByVal intTenpo As Integer) As DataRow()
		' Sorting by department and then date puts day n of each department at index n-1.
		Return gdtbMain.Select("TENPO = " & intTenpo, "BUMON, DATE")
	End Function

	<Fact>
	Public Sub F8_WritesTheMonthAsCsv()
		SqlMonth()
		Dim strFile As String = Path.Combine(Path.GetTempPath(), "mt2106_test.csv")
		' The old file is deleted so that ReadAllLines sees only this run's output.
		If File.Exists(strFile) Then File.Delete(strFile)
		Start(Sub(frm)
				  Assert.True(Fetch(frm, "2024/03"))
				  gobjCommDB.mstrCSV_Write_File_Name = strFile
				  Assert.True(CBool(CallPrivate(frm, "fncCSV_Write_Head")))
				  Assert.True(CBool(CallPrivate(frm, "fncCSV_Write_Item")))
			  End Sub)
		Dim strLine() As String = File.ReadAllLines(strFile, SJIS)
		Assert.Equal("日別部門月間売上表(MT2106)", strLine(0))
		Assert.Equal("日別部門月間売上表(2024/03)(MT2106)", strLine(1))
		Assert.StartsWith("店舗,店舗名称,部門,部門名称,日付,曜日,天候,日次売上_数量,日次売上_客数,日次売上_売上金額,日次売上_粗利額,日次売上_粗利率,", strLine(2))
		Assert.Equal(23, strLine(2).Split(","c).Length - 1)
		'店舗1部門10・店舗2部門20・店舗合計の部門10と20、それぞれ31日
		Assert.Equal(3 + 4 * 31, strLine.Length)
		' On 03-01 store 1 sold 1200 with 300 gross, so the rate is 300/1200 = 25%. Customers are
		' 4 and the weather is 晴.
		Assert.Equal("1,本店,10,食品,20240301,(金),晴,3,4,1200,300,25,3,150,4,200,1200,120,300,25,150,120,120,", strLine(3))
		' On 03-02 there is no customer row, so customers are 0. Month-to-date sales are 1200+800
		' = 2000 and gross is 300+200 = 500.
		Assert.Equal("1,本店,10,食品,20240302,(土),,2,0,800,200,25,5,250,4,200,2000,200,500,25,250,200,200,", strLine(4))
		' This index is store 2's second day. Only the 7 customers fall on this day, while
		' month-to-date sales of 2000 carry over from 03-01.
		Assert.Equal("2,駅前店,20,衣料,20240302,(土),,0,7,0,0,0,5,0,7,0,2000,0,500,25,0,0,0,", strLine(3 + 31 + 1))
		' This is the first store-total row. Only store 1 sells department 10, so the figures
		' match store 1's row, but the weather is left blank.
		Assert.Equal("99999,店舗合計,10,食品,20240301,(金),,3,4,1200,300,25,3,150,4,200,1200,120,300,25,150,120,120,", strLine(3 + 62))
	End Sub

	<Fact>
	Public Sub Fetch_StoreTotalOnly_SeedsDepartmentsWithTitleFlag1()
		SqlMonth()
		Start(Sub(frm)
				  ' Unchecking chk1_1 with flag 1 on item 0 keeps only the store total. February
				  ' has no sales, yet both master departments fill 29 days each.
				  gFrmプリント範囲.chk1_1.Checked = False
				  gudt項目Data(0).mintFlag = 1
				  Assert.True(Fetch(frm, "2024/02"))
				  '店舗合計だけ、部門マスタの２部門が売上なしでも29日分並ぶ
				  Assert.Empty(Rows(1))
				  Assert.Equal(2 * 29, Rows(99999).Length)
			  End Sub)
	End Sub

	<Fact>
	Public Sub Fetch_PriorYearOf29February_LandsOn28February()
		SqlClear()
		Sql("INSERT INTO urtzm (tenpo, bumon, ymd, kosu, urkei, dkei, sori) VALUES (1, 10, 20230228, 1, 100, 50, 50), (1, 10, 20240229, 1, 300, 200, 100)")
		Start(Sub(frm)
				  Assert.True(Fetch(frm, "2024/02"))
				  Dim row() As DataRow = Rows(1)
				  ' Row 27 is 2024-02-28 and takes 2023-02-28's 100. The 29th gets no prior-year
				  ' amount, so that 100 is counted only once.
				  Assert.Equal(100D, CDec(row(27)("ZD_URKEI")))
				  Assert.Equal(0D, CDec(row(28)("ZD_URKEI")))
				  Assert.Equal(300D, CDec(row(28)("D_URKEI")))
			  End Sub)
	End Sub

	<Fact>
	Public Sub Fetch_Conditions_RangeFromOnlyTextRangeAndMissingColumn()
		SqlMonth()
		Start(Sub(frm)
				  '範囲：部門20だけ
				  gFrmプリント範囲.txt部門From.Text = "20"
				  Assert.True(Fetch(frm, "2024/03"))
				  Assert.Equal({20}, gdtbMain.Select("TENPO <> 99999").Select(Function(r) CInt(r("BUMON"))).Distinct.ToArray)
				  'Toの無い項目はFromだけの条件
				  gudt項目Data(6).mintToTxtFlag = 0
				  gFrmプリント範囲.txt部門From.Text = "10"
				  Assert.True(Fetch(frm, "2024/03"))
				  Assert.Equal({10}, gdtbMain.Select("TENPO <> 99999").Select(Function(r) CInt(r("BUMON"))).Distinct.ToArray)
				  '品番の文字範囲は売上だけに掛かり、品番の無い客数には掛からない
				  gFrmプリント範囲.txt部門From.Text = "0"
				  gudt項目Data(6).mintToTxtFlag = 1
				  ' The range A to A9 on item 16 keeps A1 but drops B1, so month-to-date sales on
				  ' 03-02 stay at 1200. Customers carry no 品番, so they are unaffected.
				  gudt項目Data(16).mintFlag = 1
				  gudt項目Data(16).mintToTxtFlag = 1
				  gFrmプリント範囲.txt品番From.Text = "A"
				  gFrmプリント範囲.txt品番to.Text = "A9"
				  Assert.True(Fetch(frm, "2024/03"))
				  Dim row() As DataRow = Rows(1)
				  Assert.Equal(1200D, CDec(row(1)("M_URKEI")))
				  Assert.Equal(4D, CDec(row(0)("D_KYAKU")))
			  End Sub)
	End Sub

End Class
