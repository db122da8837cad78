''' <summary>
''' Globals shared by the main form, the print range dialog and the report.
''' </summary>
Public Module mdlGlobal

	'共通オブジェクト
	Public gobjCommDB As New clsCommDB
	''' <summary>
	''' Each master object carries its own mcnnMate, which must be assigned an open connection
	''' before FncName_Get or FncDataTable_Get is used through it.
	''' </summary>
	Public gobjTenpo As New clsTenpo
	Public gobjBumon As New clsBumon
	Public gobjTanto As New clsMaster
	Public gobjSystm As New clsSystm
	Public gobjSyohn As New clsMaster
	Public gobjEigyo As New clsMaster
	Public gFrmMs_Get As New clsMaster
	''' <summary>
	''' The forms are created once, when the module is first used, so every showing reuses the same
	''' instance and its state.
	''' </summary>
	Public gFrm集計明細 As New Frm集計明細
	Public gFrmプリント範囲 As New Frmプリント範囲
	Public gobj日付管理 As New cls日付管理
	''' <summary>
	''' A connection object of its own, separate from gobjCommDB.mcnnMate and from the masters'
	''' fields.
	''' </summary>
	Public mcnnMate As New Npgsql.NpgsqlConnection

	'設定ファイル
	Public gintIni会社 As Integer
	Public gintIni店舗 As Integer
	Public gstrIni名称 As String
	Public gintIni端末 As Integer
	Public gstrIni端末名称 As String
	Public glngIni担当者 As Long
	Public gintInt複数起動 As Integer
	Public gstrIniオラクル As String
	Public gstrIniCSV_READ_PATH As String
	Public gstrIniCSV_READ_PATHLast As String
	Public gintIniCSV_READ_Last As Integer
	Public gstrIniCSV_WRITE_PATH As String
	Public gstrIniCSV_WRITE_PATHLast As String
	Public gintIniCSV_WRITE_Last As Integer
	Public gstrIniEXCEL_PATH As String
	Public gstrIniPDF_PATH As String
	Public gstrIniLOG_PATH As String
	Public gstrIniLOG As String
	Public gintIni端末Level As Integer
	Public gintIni担当Level As Integer
	Public gintIniメンテMode As Integer
	Public gblnIni実行chk As Boolean
	Public gintIniSuperPassWord As Integer
	Public gintIniPrintNo As Integer
	Public gintIni検索 As Integer
	Public gintIni処理店舗 As Integer
	''' <summary>
	''' Printer used by mFrmRptPrint when gstrPrinterNm is blank.
	''' </summary>
	Public gstrIniプリンター As String
	Public gintIni週開始曜日 As Integer
	Public gintIni下代表示 As Integer
	Public gintIniTotalPage As Integer

	Public gstrAPL_PATH As String
	''' <summary>
	''' Shown together with gHeaderTitle in the report window's title.
	''' </summary>
	Public gstrPGMID As String = "MT2106"
	''' <summary>
	''' Built when the module starts from the running assembly's four-part version number.
	''' </summary>
	Public gstrVER As String = "Ver " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString
	Public gstrName As String
	Public gHeaderTitle As String
	Public gstrPrinterNm As String
	Public gintSTART_Date As Integer
	Public gintSTART_Time As Integer
	Public gint期首 As Integer
	Public gint締日 As Integer
	Public gintRbnFlag2 As Integer
	Public gintRbn1_Type As Integer
	Public gintRbn2_Type As Integer
	Public gintRbn3_Type As Integer
	''' <summary>
	''' Selects the output in mFrmRptPrint: 1 shows the report, 2 prints it and 3 exports a PDF. Any
	''' value but 1 closes the form with OK as soon as it is shown.
	''' </summary>
	Public gintPrintType As Integer
	Public gcntFP As CntFP

	'ファンクションキー色
	Public gcolB表示 As Color = Color.LightSkyBlue
	Public gcolF表示 As Color = Color.Black
	Public gcolB即印字 As Color = Color.LightGreen
	Public gcolF即印字 As Color = Color.Black
	Public gcolBＰＤＦ As Color = Color.Khaki
	Public gcolFＰＤＦ As Color = Color.Black
	Public gcolBＣＳＶ As Color = Color.PaleTurquoise
	Public gcolFＣＳＶ As Color = Color.Black

	'画面定義
	Public gudt項目Data(23) As udt項目Data
	Public gudtチェックボックス項目Data(2) As udtボックス項目Data
	Public gudtラジオボックス項目Data(3) As udtボックス項目Data
	Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data
	Public gudtCommandData(5) As udtCommandData

	Public gdtbMain As New DataTable
	Public gdtbkyaku As New DataTable
	Public gdtbTenpoTotal As New DataTable
	Public gdtbBumon_Sub As New DataTable
	Public gItemData As udtItemData
	Public gblnItemTenpo As Boolean
	Public gblnAllTenpo As Boolean

	Public Structure udt項目Data
		Public mstrName As String
		Public mintFlag As Integer
		Public mintKey As Integer
		Public mintPosX As Integer
		Public mintPosY As Integer
		Public mintIndex As Integer
		Public mintTabStop As Integer
		Public mintHome As Integer
		Public mintOrder As Integer
		Public mintNoteFlag As Integer
		Public mstrNoteContents As String
		Public mintToTxtFlag As Integer
		Public mlngInitFrom As Long
		Public mlngInitTo As Long
		Public mstrInitFrom As String
		Public mstrInitTo As String
		Public mintNnsMaxByte As Integer
		Public mintCopyFlag As Integer
		Public mstrMemo1 As String
		Public mstrMemo2 As String
	End Structure

	''' <summary>
	''' One check or radio group: the group box and up to eight boxes.
	''' </summary>
	Public Structure udtボックス項目Data
		Public mintFlag As Integer
		Public mstrGbxNm As String
		Public mintLocationX As Integer
		Public mintLocationY As Integer
		Public mintSizeWidth As Integer
		Public mintSizeHeight As Integer
		Public mblnchkNm1Flag As Boolean
		Public mintchkNm1_X As Integer
		Public mintchkNm1_Y As Integer
		Public mstrchkNm1 As String
		Public mblnchkNm1_Chk As Boolean
		Public mblnchkNm2Flag As Boolean
		Public mintchkNm2_X As Integer
		Public mintchkNm2_Y As Integer
		Public mstrchkNm2 As String
		Public mblnchkNm2_Chk As Boolean
		Public mblnchkNm3Flag As Boolean
		Public mintchkNm3_X As Integer
		Public mintchkNm3_Y As Integer
		Public mstrchkNm3 As String
		Public mblnchkNm3_Chk As Boolean
		Public mblnchkNm4Flag As Boolean
		Public mintchkNm4_X As Integer
		Public mintchkNm4_Y As Integer
		Public mstrchkNm4 As String
		Public mblnchkNm4_Chk As Boolean
		Public mblnchkNm5Flag As Boolean
		Public mintchkNm5_X As Integer
		Public mintchkNm5_Y As Integer
		Public mstrchkNm5 As String
		Public mblnchkNm5_Chk As Boolean
		Public mblnchkNm6Flag As Boolean
		Public mintchkNm6_X As Integer
		Public mintchkNm6_Y As Integer
		Public mstrchkNm6 As String
		Public mblnchkNm6_Chk As Boolean
		Public mblnchkNm7Flag As Boolean
		Public mintchkNm7_X As Integer
		Public mintchkNm7_Y As Integer
		Public mstrchkNm7 As String
		Public mblnchkNm7_Chk As Boolean
		Public mblnchkNm8Flag As Boolean
		Public mintchkNm8_X As Integer
		Public mintchkNm8_Y As Integer
		Public mstrchkNm8 As String
		Public mblnchkNm8_Chk As Boolean
	End Structure

	Public Structure udt帳票ヘッダー項目Data
		''' <summary>
		''' Each line declares five String fields, thirty in all, numbered 1 to 30.
		''' </summary>
		Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5 As String
		Public mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10 As String
		Public mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15 As String
		Public mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20 As String
		Public mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25 As String
		Public mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
	End Structure

	Public Structure udtCommandData
		Public mstrConnand As String
	End Structure

	''' <summary>
	''' The amounts are Decimal, so sums of them keep exact decimal digits.
	''' </summary>
	Public Structure udtItemData
		Public intTenpo As Integer
		Public intBumon As Integer
		Public intDate As Integer
		Public decKosu, decKyaku, decDkei, decUrkei, decSori As Decimal
		Public decZKosu, decZKyaku, decZDkei, decZUrkei, decZSori As Decimal
		Public decY_Urkei, decY_Sori As Decimal
	End Structure

	'マスタ名称
	Public Function FncTenpo_Nm_Get(ByVal intTenpo As Integer) As String
		' The company comes from gintIni会社, so it must be set before the lookup.
		Return gobjTenpo.FncName_Get("SELECT tenpo_nm FROM tenpo WHERE kaisya = @p1 AND tenpo = @p2", gintIni会社, intTenpo)
	End Function

	Public Function FncBumon_Nm_Get(ByVal intBumon As Integer) As String
		' Binds the company the same way as FncTenpo_Nm_Get, against the bumon table.
		Return gobjBumon.FncName_Get("SELECT bumon_nm FROM bumon WHERE kaisya = @p1 AND bumon = @p2", gintIni会社, intBumon)
	End Function

	Public Function FncTenki_Get(ByVal intTenpo As Integer, ByVal intDate As Integer) As String
		' Unlike the other lookups, this one filters only by store and date, with no company, and
		' the date binds as @p2.
		Return gobjTenpo.FncName_Get("SELECT tenki FROM tenki WHERE tenpo = @p1 AND ymd = @p2", intTenpo, intDate)
	End Function

End Module
