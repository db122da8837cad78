' Runs a standalone program that builds a month view of daily sales for each store and department.
' On Shown it prepares the shared print-range dialog gFrmプリント範囲 and opens it as a modal dialog;
' the dialog's function-key events come back to handlers in this form. Load reads the settings,
' the screen-definition XML (writing defaults when the file is absent) and the command line into
' the shared definition arrays, then builds the gdtbMain schema keyed on TENPO, BUMON and DATE.
' For F5 to F8, Fncデータ取得実行 creates date rows and runs five aggregator passes through gFrm集計明細:
' sales, customers, budget, prior-year sales and prior-year customers. It merges the results into
' gdtbMain, adds month-to-date totals and sorts the table, which is then shown or printed through
' mFrmRptPrint, written as PDF, or written line by line as CSV. Closing the dialog closes this
' form, and FormClosed writes settings back and releases the shared objects.
Imports System.ComponentModel
Imports NnsTextBox
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml.Serialization
Imports System.Xml

''' <summary>
''' Report state lives mostly in shared globals (gdtbMain, gItemData, the gudt… definition arrays)
''' that this form fills and the dialog and aggregator forms read, so the order Load, Shown, then
''' the Out handler matters.
''' </summary>
Public Class mFrmMT2106

#Region "メンバー定義"

	''' <summary>
	''' Set only when Load opened the connection itself; FormClosed closes gobjCommDB.mcnnMate only
	''' in that case, and an already-open connection is left to whatever opened it.
	''' </summary>
	Private mblnDBOpen As Boolean													'DBオープンTrue

	'フォーム及び各処理に関する変数
	Private mstr画面定義_File As String = "\INI\MT2106_日別部門月間売上表.xml"	'初期データファイル名
	Private mstrXml画面定義_File As String											'初期データファイル格納場所付
	''' <summary>
	''' Used both to read and to write the definition file, so a file edited by hand must stay in
	''' Shift_JIS or its Japanese labels are misread.
	''' </summary>
	Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")	'shift-jisコードを指定
	''' <summary>
	''' Filled either by deserialising the file or by subXML_NoFile. Each field is one
	''' comma-separated record, and element 0 of each record is a placeholder that the converters
	''' never read.
	''' </summary>
	Public mXml画面定義 As XmlData                                                '初期データファイル構造体
	''' <summary>
	''' Built once for XmlData and used for both reading and writing, so the field names of XmlData
	''' are the element names in the file; renaming a field means existing files no longer fill it.
	''' </summary>
	Private serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))	'シリアライザオブジェクトを生成

	''' <summary>
	''' Increased by each aggregator pass in Fnc月次ﾃﾞｰﾀ取得, then replaced by the final gdtbMain row
	''' count; a final value of zero triggers the no-data message.
	''' </summary>
	Private mdecRec_Cnt As Decimal													'総レコード件数
	Private mdecRec_Cnt_M As Decimal												'総レコード件数
	Private mdecRec_Cnt_T As Decimal												'総レコード件数

	'テキストボックス関連
	Private mTxtBox As NnsTextBox.NnsTextBox

	Private mintTag As Integer
	''' <summary>
	''' Raw command-line string. Load reads it before the definition file is parsed, because
	''' subXml_to_項目Data ends by splitting it into gudtCommandData.
	''' </summary>
	Private mstrCommand As String
	''' <summary>
	''' Last event code seen by gFrmプリント範囲_Got; the same code arriving again in a row is ignored.
	''' </summary>
	Private mintBakGot_e As Integer
	Private mblnBumonFree_Get As Boolean = False
	Private mblnMakerFree_Get As Boolean = False
	''' <summary>
	''' Becomes True once the free season selection has been opened, so it opens only on the first
	''' focus of the season field.
	''' </summary>
	Private mblnkisetFree_Get As Boolean = False

	Private mRow As DataRow
	Private mstrData As String

#End Region

	'**************************************
	' Main
	'**************************************
	<STAThread()> _
	Shared Sub Main()
		' This form is the main form of the message loop, so closing it ends the program.
		Application.Run(New mFrmMT2106())
	End Sub

#Region "終了処理"
	'*************************************************************
	'	Pt.FormClosed
	'	[機能]	アプリケーション終了処理
	'	[戻値]
	'	[機能説明]	終了処理を呼びたくさんのサブルーチンに
	'				制御する。その後リソースの解放等を行う
	'	[備考]
	'*************************************************************
	Private Sub mFrmMT2106_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

		' These values are stored in the settings structure before psb共通終了 runs, so that routine
		' works with this session's operator, level and last CSV folder; e.g. operator 42 is
		' stored as "00042".
		gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
		gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
		gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

		Call gobjCommDB.psb共通終了()                  'アプリケーション共通の終了処理

		'DBオープンされていた場合にのみクローズする
		If mblnDBOpen Then
			gobjCommDB.mcnnMate.Close()
		End If


		'解放処理は時間差を避ける為最後に。
		gobjCommDB = Nothing
		' The shared objects are released only after the connection is closed, because Load gave
		' each of them that same connection.
		gobjTenpo = Nothing
		gobjBumon = Nothing
		gobjTanto = Nothing
		gobjSystm = Nothing
		gobjSyohn = Nothing
		gobjEigyo = Nothing
		gFrmMs_Get = Nothing
		gFrm集計明細 = Nothing
		gFrmプリント範囲 = Nothing

	End Sub
#End Region

#Region "初期処理"
	'*************************************************************
	' Pt.Load
	' [機能]	初期処理
	' [戻値]
	' [機能説明]	LOAD時の初期処理
	' [備考]
	'*************************************************************
	Private Sub mFrmMT2106_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

		' gobjCommDB.mstrPATH is set before pfc共通開始 so the common start routine gets the program
		' folder; the definition path is also built from gstrAPL_PATH.
		gstrAPL_PATH = Application.StartupPath                          'ディレクトリの取得
		gobjCommDB.mstrPATH = gstrAPL_PATH

		' If the common start fails, End stops the process at once; FormClosed does not run in
		' that case.
		If gobjCommDB.pfc共通開始(Nothing) = False Then                        '共通処理 初期処理
			MsgBox("プログラム開始できませんでした。強制終了いたします。")
			End
		End If

		' mcnnMate is a connection held outside this form. When it is closed, gobjCommDB opens a
		' new connection and this form adopts it; otherwise the open connection is handed to
		' gobjCommDB.
		If mcnnMate.State = ConnectionState.Closed Then                 'DBオープン チェック
			If gobjCommDB.pfcDBOpen() = False Then
				MsgBox("データベースに接続できませんでした。強制終了いたします。")
				End
			End If
			mcnnMate = gobjCommDB.mcnnMate
			mblnDBOpen = True                                           'DBオープンTrue
		Else
			gobjCommDB.mcnnMate = mcnnMate
			mblnDBOpen = False                                          'DBオープンFalse
		End If

		'*************************************************************************************
		gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
		gobjBumon.mcnnMate = gobjCommDB.mcnnMate
		gobjTanto.mcnnMate = gobjCommDB.mcnnMate
		gobjSystm.mcnnMate = gobjCommDB.mcnnMate
		gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
		gobjEigyo.mcnnMate = gobjCommDB.mcnnMate
		gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
		gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
		gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
		'*************************************************************************************

		gobjTenpo.mobjcommDB = gobjCommDB
		gobjBumon.mobjcommDB = gobjCommDB
		gobjTanto.mobjcommDB = gobjCommDB
		gobjSyohn.mobjcommDB = gobjCommDB
		gobjEigyo.mobjcommDB = gobjCommDB

		'-------------------------------------------
		gFrmプリント範囲.gobjCommDB = gobjCommDB
		'-------------------------------------------

		gobjCommDB.pfcGetSysdate()                                  'システム日付取得

		' Start date and time first come from the database clock; they are overwritten from the
		' local clock further down.
		gintSTART_Date = gobjCommDB.mintSYSDATE                     '処理開始年月日の設定
		gintSTART_Time = gobjCommDB.mintSYSDATE_Time                '処理開始時刻の設定
		'
		gintIni会社 = gobjCommDB.Xml初期設定.Xml会社                '会社No
		gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗                '店舗No
		gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称                '店舗名
		gintIni端末 = gobjCommDB.Xml初期設定.Xml端末                '端末No
		gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称        '端末名称
		glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者            '担当者
		gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動        '複数起動
		gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル        'ORACLEユーザーｉｄ
		gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH      'CSVデーター読込パス取得
		gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast      'CSVデーター読込パスLast
		gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last      'CSVデーター読込パスLastの保持
		gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH    'CSVデーター書込パス
		gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast    'CSVデーター書込パスLast
		gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last    'CSVデーター書込パスLastの保持
		gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH            'EXCEL範囲指定書式パス取得
		gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH            'PDF範囲指定書式パス取得
		gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH        'パス用ログ
		gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG                      'ログ
		gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level          '端末レベル
		gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level          '担当者レベル
		gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode        'メンテモード
		gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック         '実行チェック確認
		gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord  '特権パスワード
		gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo              '印字番号
		gintIni検索 = gobjCommDB.Xml初期設定.Xml検索        '一覧表示時検索レコードサイズ
		gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗          '処理対象店舗
		gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター      'プリンター名称
		gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日  '週区切り設定
		gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示  '下代表示設定
		gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage  'トータル表示ページ数
		'
		'------------------------------------------------------------------
		mstrCommand = Command()
		'------------------------------------------------------------------
		Call subXml_画面定義_Read()

		' Clears the system record, sets the company, then reads the record to get the fiscal-year
		' start and closing day that configure the date manager.
		Call gobjSystm.subシステム_Clear_All()                          'システム情報 クリア
		gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社                 '会社
		Call gobjSystm.fncシステム_get()                                '期首取得
		gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME                    '期首
		gint締日 = gobjSystm.mudtSYSTM(0).mintSIME                    '締日

		' The week start, fiscal start and closing day configure gobj日付管理. Its range routines
		' produce the start and end dates used by every aggregator pass.
		gobj日付管理.mint週開始 = gintIni週開始曜日
		gobj日付管理.mint期首 = gint期首
		gobj日付管理.mint締日 = gint締日

		' Replaces the database-derived date with the local date as yyyyMMdd, e.g. 20240315;
		' gFrmプリント範囲_Disp_New_Go uses it to fill the default date boxes.
		gintSTART_Date = CInt(Format(Now, "yyyyMMdd"))
		gintSTART_Time = CInt(Format(Now, "HHmmss"))

		' Builds the gdtbMain schema once. Afterwards the table is only cleared or replaced by a
		' clone, so its columns and key survive every run.
		Call subMainDataTable_Set()

	End Sub
#End Region

#Region "終了前処理"

	'*************************************************************
	'	Pt.FormShown
	'	[機能]	プリント範囲画面の表示処理
	'	[戻値]
	'	[機能説明]	プリント範囲画面を初期設定して表示し、
	'				終了後にアプリケーションを閉じる
	'	[備考]
	'*************************************************************
	Private Sub FrmMT2106_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
		Dim intI As Int32

		'フォーム生成※フォーム作成時イベントトラップ
		With gFrmプリント範囲
			' Each dialog event is routed to a handler in this form; Out carries the function-key
			' code that starts data retrieval and output.
			AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
			AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
			AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
			AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
			AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
			AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
			AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
			AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
			AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
			AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg

			AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
			AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
			' The dialog receives the relative definition-file name, not the full path.
			.mstr画面定義_File = mstr画面定義_File

			' Each ReDim is followed at once by an assignment, so the dialog ends up holding the
			' arrays built from the XML definition and the command line.
			ReDim .gudtCommandData(gudtCommandData.Length)   '初期化パラメータの設定
			.gudtCommandData = gudtCommandData

			ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)   'チェックボックスの初期設定
			.gudtチェックボックス項目Data = gudtチェックボックス項目Data

			ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)   'ラジオボックスの初期設定
			.gudtラジオボックス項目Data = gudtラジオボックス項目Data

			ReDim .gudt項目Data(gudt項目Data.Length)   '項目の初期設定
			.gudt項目Data = gudt項目Data


			' The report title is the Memo1 field of the title record (item 0); in the default
			' file that field is padded with spaces, hence TrimEnd.
			gHeaderTitle = .gudt項目Data(0).mstrMemo1.TrimEnd

			' The window caption is the program id followed by the title with full-width and
			' half-width spaces removed; the CSV and PDF file names use the same cleaning.
			.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")      'タイトル設定
			.CntHP.mcntHP_Init()
			.CntHP.mcntHP_NAME(0) = gHeaderTitle
			.CntHP.mcntHP_NAME(1) = gstrName
			.CntHP.mcntHP_NAME(2) = gstrVER
			.CntHP.mcntHP_NAME(3) = "店舗番号:"
			' Codes are shown with "####0", e.g. store 7 as "7"; slot 8 is shown again later
			' zero-padded.
			.CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
			.CntHP.mcntHP_NAME(5) = "端末番号:"
			.CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
			.CntHP.mcntHP_NAME(7) = "担当者:"
			.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
			'帳票プリンター名表示（複数台の場合を考慮して）
			If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
				.CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
			End If
			.CntHP.mcntHP_Disp()
			'ファンクションキー
			.CntFP.mcntFP_Init()
			' mcntFPintF_FUNC marks which keys the panel shows as enabled; F3, F9, F12, F13 and
			' F17 start disabled here.
			.CntFP.mcntFPintF_FUNC(0) = True
			.CntFP.mcntFPintF_FUNC(1) = True
			.CntFP.mcntFPstrL_NAME(1) = "F1"
			.CntFP.mcntFPstrB_NAME(1) = "終了"
			.CntFP.mcntFPcolBColor(1) = Color.LightCoral
			.CntFP.mcntFPcolFColor(1) = Color.Black
			.CntFP.mcntFPintF_FUNC(3) = False
			.CntFP.mcntFPstrL_NAME(3) = "F3"
			.CntFP.mcntFPstrB_NAME(3) = "中止"
			.CntFP.mcntFPcolBColor(3) = Color.LightPink
			.CntFP.mcntFPcolFColor(3) = Color.Red
			.CntFP.mcntFPintF_FUNC(5) = True
			.CntFP.mcntFPstrL_NAME(5) = "F5"
			.CntFP.mcntFPstrB_NAME(5) = "表示"
			.CntFP.mcntFPcolBColor(5) = gcolB表示
			.CntFP.mcntFPcolFColor(5) = gcolF表示
			.CntFP.mcntFPintF_FUNC(6) = True
			.CntFP.mcntFPstrL_NAME(6) = "F6"
			.CntFP.mcntFPstrB_NAME(6) = "即印字"
			.CntFP.mcntFPcolBColor(6) = gcolB即印字
			.CntFP.mcntFPcolFColor(6) = gcolF即印字
			.CntFP.mcntFPintF_FUNC(7) = True
			.CntFP.mcntFPstrL_NAME(7) = "F7"
			.CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
			.CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
			.CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ
			.CntFP.mcntFPintF_FUNC(8) = True
			.CntFP.mcntFPstrL_NAME(8) = "F8"
			.CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
			.CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
			.CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ
			.CntFP.mcntFPintF_FUNC(9) = False
			.CntFP.mcntFPstrL_NAME(9) = "F9"
			.CntFP.mcntFPstrB_NAME(9) = "再分析"
			.CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
			.CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ
			.CntFP.mcntFPintF_FUNC(12) = False
			.CntFP.mcntFPstrL_NAME(12) = "F12"
			.CntFP.mcntFPstrB_NAME(12) = "実行"
			.CntFP.mcntFPcolBColor(12) = Color.White
			.CntFP.mcntFPcolFColor(12) = Color.Black

			.CntFP.mcntFPintF_FUNC(13) = False
			.CntFP.mcntFPstrL_NAME(13) = "F1 "
			.CntFP.mcntFPstrB_NAME(13) = "担当者"
			.CntFP.mcntFPcolBColor(13) = Color.LightGray
			.CntFP.mcntFPcolFColor(13) = Color.Black

			.CntFP.mcntFPintF_FUNC(17) = False
			.CntFP.mcntFPstrL_NAME(17) = "F5 "
			.CntFP.mcntFPstrB_NAME(17) = "設定"
			.CntFP.mcntFPcolBColor(17) = Color.LightGray
			.CntFP.mcntFPcolFColor(17) = Color.Black

			'--------------------------------------------------------------
			For intI = 1 To 24
				.Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
			Next
			.CntFP.cntsubFP_Disp(1)

			.mblnChk_Cancel = False

			' Operator code shown again, zero-padded to five digits, e.g. 42 as "00042".
			.CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
			.CntHP.mcntHP_Disp()

			'ファンクションキー設定
			.Fkey(1) = True
			.Fkey(3) = True
			.Fkey(5) = True
			.Fkey(6) = True
			.Fkey(7) = True
			.Fkey(8) = True
			.Fkey(12) = False
			.Fkey(13) = True
			.Fkey(17) = True
			.subFkey_Function()
		End With

		'********************************************
		'コマンドライン処理
		'********************************************
		Call subCommand_処理()

		'処理対象店舗で初期表示を切り替える
		If gintIni処理店舗 = 99999 Then
			With gFrmプリント範囲
				.gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True  '個別店舗
				.gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True  '店舗合計
			End With
		Else
			With gFrmプリント範囲
				.gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True  '個別店舗
				.gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False  '店舗合計
			End With
		End If

		' Blocks until the dialog closes, and all report work happens in its event handlers.
		' Afterwards this form closes and the program ends.
		gFrmプリント範囲.ShowDialog()
		Me.Close()

	End Sub

#End Region

#Region "パラメータ取得用"

	''' <summary>
	''' Picks the initial period radio button of group 2 from the first command-line argument, and
	''' only when that group's flag is 1.
	''' </summary>
	Private Sub subCommand_処理()

		With gFrmプリント範囲
			'集計表_種別
			'-------------------------------
			Dim i As Integer
			'データ取得種別
			'0:直近1ヶ月 [= 1]		'売上額
			'1:直近1週間 [= 2]		'売上数
			'2:直近1日 [= 3]		'仕入額
			'3:LASTMONTH [= 4]		'仕入数
			'4:LASTWEEK [= 5]		'在庫額
			'5:LASTDAY [= 6]			'在庫数

			i = 2
			' A missing, empty, non-numeric or zero argument selects button 6. Values 1 to 6
			' select the matching button, and any other number also falls back to button 6; e.g.
			' "3" selects button 3.
			If 1 = .gudtラジオボックス項目Data(i).mintFlag Then
				' Comparing a String with Nothing using = treats Nothing as an empty string, so an
				' empty argument is also caught here.
				If gudtCommandData(1).mstrConnand = Nothing Then
					.gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
				ElseIf Not IsNumeric(gudtCommandData(1).mstrConnand) Then
					.gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
				ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
					.gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
				Else
					Select Case CInt(gudtCommandData(1).mstrConnand)
						Case 1
							.gudtラジオボックス項目Data(i).mblnchkNm1_Chk = True
						Case 2
							.gudtラジオボックス項目Data(i).mblnchkNm2_Chk = True
						Case 3
							.gudtラジオボックス項目Data(i).mblnchkNm3_Chk = True
						Case 4
							.gudtラジオボックス項目Data(i).mblnchkNm4_Chk = True
						Case 5
							.gudtラジオボックス項目Data(i).mblnchkNm5_Chk = True
						Case 6
							.gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
						Case Else
							.gudtラジオボックス項目Data(i).mblnchkNm6_Chk = True
					End Select
				End If
			End If
		End With

	End Sub

#End Region

	'*************************************************************
	' 初期表示処理
	'*************************************************************
	Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub

#Region "画面定義読込処理"
	'================================================================================
	'	Sub subXml_画面定義_Read()
	'	[機能]	初期データの取得
	'	[備考]	
	'================================================================================
	Private Sub subXml_画面定義_Read()

		' The full path is the program folder followed by the relative name held in mstr画面定義_File.
		mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

		' An existing file is deserialised. A missing file is first created from built-in
		' defaults, and either way the same conversion fills the arrays.
		If System.IO.File.Exists(mstrXml画面定義_File) Then
			Dim sr As New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)
			Try
				' The reader is closed before conversion so the file is not held open while the
				' arrays are filled. Conversion runs inside the Try, so a malformed record in an
				' existing file also ends up in the Catch.
				mXml画面定義 = CType(serializer.Deserialize(sr), XmlData)
				sr.Close()
				Call subXml_to_項目Data()
			Catch ex_xml As Exception

				'エラーの場合の処理
				With gobjCommDB
					' Shows message 90 when it can be fetched, closes the reader (a second Close
					' is harmless), then closes the form instead of continuing with half-filled
					' definitions.
					If .FncGET_MSG(90, 90) Then MsgBox(.mstrMsg_1)
				End With

				sr.Close()
				Me.Close()
				Exit Sub
			End Try
		Else
			'新規作成時処理
			Call subXML_NoFile()
			Call subXml_to_項目Data()

		End If
	End Sub
#End Region

#Region "XML定義ファイル保存処理"
	'================================================================================
	'	Sub subXML_NoFile()
	'	[機能]	新規データの作成
	'	[備考]	
	'================================================================================
	Private Sub subXML_NoFile()
		'新規XMLファイル作成時の初期値を定義する
		mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
		' Title record. Its Memo1 supplies the report title, and its flag is 0, so Fncデータ取得実行
		' creates no date rows from the department master by default.
		mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,日別部門月間売上表　　　　　　             　       　   ,                  ,"
		' Store record with flag 1 and text-conversion flag 1, so the store filter is a From–To
		' range with initial bounds of 0 and 99999.
		mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
		mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0001,000,0220,0174,0002,0001,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"
		mXml画面定義.Xml日付 = "Dummy,基準日付*:     ,0000,001,0220,0202,0000,0000,0900,00000,0002,日付                  ,000000000,0000000000000,0000088888888,0000000010,00000000,基準日付を設定してください。                                   ,                  ,"
		mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0224,0003,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
		mXml画面定義.Xml分類 = "Dummy,分類*:         ,0001,005,0220,0224,0004,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
		' Department record with flag 1 in range mode; a flag of 10 or 11 switches sub集計明細_共通項目作成
		' to the multi-select list.
		mXml画面定義.Xml部門 = "Dummy,部門*:      　 ,0001,006,0220,0274,0005,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
		mXml画面定義.Xml仕入先 = "Dummy,仕入先*:     ,0000,007,0220,0386,0000,0000,0008,00001,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
		mXml画面定義.Xmlメーカー = "Dummy,メーカー*: ,0000,008,0220,0365,0000,0000,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
		mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
		mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
		mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"

		mXml画面定義.Xmlクラス = "Dummy,クラス*:   　,0000,009,0270,0256,0000,0000,0023,00001,0000,クラス　　            ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
		' Its flag is 0, so no condition is built for this item by default even though its initial
		' range is 70 to 90.
		mXml画面定義.Xml委託 = "Dummy,ランク設定 :   ,0000,019,0220,0480,0000,0000,0999,00001,0001,　　                  ,000000001,0000000000070,0000000000090,0000000002,00000000,ＡＢランクの累積構成比を設定してください。　             　　　,                  ,"
		mXml画面定義.Xmlレポート = "Dummy,レポート : ,0000,015,0270,0256,0000,0000,0999,00001,0000,レポート　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レポート番号を設定してください。　０－９９９９  　　       ,                  ,"
		mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"

		' The 品番 record alone has a blank initial From and a text upper bound; sub各項目定義変換処理 keeps
		' its bounds as strings instead of parsing them with CLng.
		mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"

		mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
		mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"
		mXml画面定義.Xml季節 = "Dummy,シーズン*: 　　,0000,021,0220,0160,0000,0000,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　   ,                  ,"

		mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0215,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
		mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
		mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
		mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

		' Checkbox record: placeholder, group flag, group title, x, y, width and height, then
		' eight sets of enabled flag, x, y and label. Group 1 holds the individual-store and
		' store-total boxes that Fncデータ取得実行 reads.
		mXml画面定義.Xmlチェック1 = "Dummy,1,プリント店舗,220,410,590,062,1,152,024,個別店舗,1,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
		mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"

		' Radio records use the checkbox layout. Each starts with a full-width space before the
		' placeholder, which is harmless because element 0 is never read.
		mXml画面定義.Xmlラジオ1 = "　Dummy,0,縦軸項目　　,820,100,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
		' Group 2 holds the period choices that subCommand_処理 selects from; its flag is 0 here, so
		' the command-line choice is skipped unless the file sets the flag to 1.
		mXml画面定義.Xmlラジオ2 = "　Dummy,0,期間指定    ,030,114,220,300,1,060,040,日 次   ,1,060,080,週      ,1,060,120,月　次  ,1,060,160,４半期  ,1,060,200,年　次  ,1,060,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
		mXml画面定義.Xmlラジオ3 = "　Dummy,0,横軸項目    ,820,360,180,250,1,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"

		' Report header rows A to D, where element n becomes mstrHeaderNm n;
		' fncCSV_Write_Title_Sub combines rows A, B and C into the CSV column titles.
		mXml画面定義.Xml帳票ヘッダーA = "Dummy,店舗,部門,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
		mXml画面定義.Xml帳票ヘッダーB = "Dummy,日次売上,月次累積売上,予算対比,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
		' Row C elements used by the CSV header: 1–3 are the date, weekday and weather; 4–7 and 18
		' are the daily figures; 8–15 and 19 are month-to-date; 16–17 are the budget comparison.
		mXml画面定義.Xml帳票ヘッダーC = "Dummy,日付,曜日,天候,数量,客数,売上金額,粗利額,数量,前比,客数,前比,売上金額,前比,粗利額,前比,売上金額,粗利額,粗利率,粗利率,,,,,,,,,,,,,,,"
		mXml画面定義.Xml帳票ヘッダーD = "Dummy,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
		mXml画面定義.Xmlプリンター = ""
		'
		Dim sw As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

		serializer.Serialize(sw, mXml画面定義)

		'ファイルを閉じる
		sw.Close()
	End Sub
#End Region

#Region "Xmlデータを項目データに変換する"
	'================================================================================
	'	Sub subXml_to_項目Data()
	'	[機能]	Xmlデータを項目データに設定する
	'	[備考]	
	'================================================================================
	Private Sub subXml_to_項目Data()

		' Each XmlData record is split on commas and passed to its converter with a fixed slot
		' number. Those slots must match the ones read elsewhere: 1 store, 6 department, 16 品番, 19
		' season and so on.
		Dim strData() As String

		'フォームデータ設定
		'---------------------------------------------------------------------------------
		gudt項目Data(0).mintHome = 14									'部門見出しをカレントに設定する
		'フォームデータ設定
		'---------------------------------------------------------------------------------
		strData = Split(mXml画面定義.Xmlタイトル, ",")			'タイトルデータ設定
		' Slot 0 is the title record; its Memo1 becomes gHeaderTitle in the Shown handler.
		Call sub各項目定義変換処理(strData, 0)

		strData = Split(mXml画面定義.Xml店舗, ",")				'店舗情報
		Call sub各項目定義変換処理(strData, 1)

		strData = Split(mXml画面定義.Xml年月, ",")			    '年月情報
		Call sub各項目定義変換処理(strData, 2)

		strData = Split(mXml画面定義.Xml日付, ",")				'日付情報
		Call sub各項目定義変換処理(strData, 3)

		strData = Split(mXml画面定義.Xml大分類, ",")              '大分類情報
		Call sub各項目定義変換処理(strData, 4)

		strData = Split(mXml画面定義.Xml分類, ",")              '分類情報
		Call sub各項目定義変換処理(strData, 5)

		strData = Split(mXml画面定義.Xml部門, ",")              '部門情報
		Call sub各項目定義変換処理(strData, 6)

		strData = Split(mXml画面定義.Xml仕入先, ",")                '仕入先情報
		Call sub各項目定義変換処理(strData, 7)


		strData = Split(mXml画面定義.Xmlメーカー, ",")              'メーカー情報
		Call sub各項目定義変換処理(strData, 8)

		strData = Split(mXml画面定義.Xml商品, ",")              '商品情報
		Call sub各項目定義変換処理(strData, 9)

		strData = Split(mXml画面定義.Xml得意先, ",")              '得意先情報
		Call sub各項目定義変換処理(strData, 10)

		strData = Split(mXml画面定義.Xml担当者, ",")            '担当者追加
		Call sub各項目定義変換処理(strData, 11)

		strData = Split(mXml画面定義.Xmlクラス, ",")            'クラス追加
		Call sub各項目定義変換処理(strData, 12)

		strData = Split(mXml画面定義.Xml委託, ",")              '委託情報
		Call sub各項目定義変換処理(strData, 13)

		strData = Split(mXml画面定義.Xmlレポート, ",")              'レポート情報
		Call sub各項目定義変換処理(strData, 14)

		strData = Split(mXml画面定義.Xmlレジ, ",")              'レジ情報
		Call sub各項目定義変換処理(strData, 15)

		strData = Split(mXml画面定義.Xml品番, ",")              '品番情報
		Call sub各項目定義変換処理(strData, 16)

		strData = Split(mXml画面定義.Xmlカラー, ",")              'カラー情報
		Call sub各項目定義変換処理(strData, 17)

		strData = Split(mXml画面定義.Xmlサイズ, ",")              'サイズ情報
		Call sub各項目定義変換処理(strData, 18)

		strData = Split(mXml画面定義.Xml季節, ",")              '季節情報
		Call sub各項目定義変換処理(strData, 19)

		strData = Split(mXml画面定義.Xml年月日, ",")              '年月日情報
		Call sub各項目定義変換処理(strData, 20)

		strData = Split(mXml画面定義.Xml年月日２, ",")              '年月日２情報
		Call sub各項目定義変換処理(strData, 21)

		strData = Split(mXml画面定義.Xml年月日３, ",")              '年月日３情報
		Call sub各項目定義変換処理(strData, 22)

		strData = Split(mXml画面定義.Xml年月日４, ",")              '年月日４情報
		Call sub各項目定義変換処理(strData, 23)

		'チェックデータ設定
		'---------------------------------------------------------------------------------
		strData = Split(mXml画面定義.Xmlチェック1, ",")
		' Checkbox and radio slots start at 1; slot 0 is not filled here.
		Call subチェックボックス定義変換処理(strData, 1)              'チェック情報

		strData = Split(mXml画面定義.Xmlチェック2, ",")
		Call subチェックボックス定義変換処理(strData, 2)              'チェック情報

		'ラジオデータ設定
		'---------------------------------------------------------------------------------
		strData = Split(mXml画面定義.Xmlラジオ1, ",")
		Call subラジオボックス定義変換処理(strData, 1)              'ラジオ情報

		strData = Split(mXml画面定義.Xmlラジオ2, ",")
		Call subラジオボックス定義変換処理(strData, 2)              'ラジオ情報

		strData = Split(mXml画面定義.Xmlラジオ3, ",")
		Call subラジオボックス定義変換処理(strData, 3)              'ラジオ情報


		'帳票配列データ設定
		'---------------------------------------------------------------------------------
		strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")              '帳票ヘッダーA情報
		' Header rows A to D go into slots 1 to 4 of gudt帳票ヘッダー項目Data.
		Call sub帳票ヘッダー項目定義変換処理(strData, 1)

		strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")              '帳票ヘッダーB情報
		Call sub帳票ヘッダー項目定義変換処理(strData, 2)

		strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")              '帳票ヘッダーC情報
		Call sub帳票ヘッダー項目定義変換処理(strData, 3)

		strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")              '帳票ヘッダーD情報
		Call sub帳票ヘッダー項目定義変換処理(strData, 4)
		'
		gstrPrinterNm = mXml画面定義.Xmlプリンター             '帳票プリンター名称を取得

		' Arguments are separated by commas inside one string. An empty command line still yields
		' one empty element, which sets slot 1 to an empty string.
		strData = Split(mstrCommand, ",")           'Commandデータ設定
		Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

	End Sub
#End Region

#Region "チェックボックスデータ変換処理"

	'--------------------------------------------------------------------------------
	' チェックボックスデータ変換処理
	'--------------------------------------------------------------------------------
	Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

		' Reads fields 1 to 38, so a shorter record raises an index error, and CInt or CBool throw
		' on text that is not a number; when an existing file is read, both end in the read
		' routine's Catch.
		With gudtチェックボックス項目Data(intI)
			.mintFlag = CInt(strData(1))									'フラグ
			.mstrGbxNm = strData(2)										    'グループボックス名称
			.mintLocationX = CInt(strData(3))									'座標ｘ
			.mintLocationY = CInt(strData(4))									'座標ｙ
			.mintSizeWidth = CInt(strData(5))									'サイズｘ
			.mintSizeHeight = CInt(strData(6))								    'サイズｙ
			' Each of the eight boxes takes four fields in a row (enabled flag, x, y, label), so
			' box n starts at field 4n+3; e.g. box 2 starts at field 11 and box 8 at field 35.
			.mblnchkNm1Flag = CBool(strData(7))
			.mintchkNm1_X = CInt(strData(8))                                    'チェックボックス１座標ｘ
			.mintchkNm1_Y = CInt(strData(9))                                    'チェックボックス１座標ｙ
			.mstrchkNm1 = strData(10).Trim                                       'チェックボックス１
			'
			.mblnchkNm2Flag = CBool(strData(11))
			.mintchkNm2_X = CInt(strData(12))                                    'チェックボックス２座標ｘ
			.mintchkNm2_Y = CInt(strData(13))                                    'チェックボックス２座標ｙ
			.mstrchkNm2 = strData(14).Trim                                       'チェックボックス２
			'
			.mblnchkNm3Flag = CBool(strData(15))
			.mintchkNm3_X = CInt(strData(16))                                    'チェックボックス３座標ｘ
			.mintchkNm3_Y = CInt(strData(17))                                    'チェックボックス３座標ｙ
			.mstrchkNm3 = strData(18).Trim                                       'チェックボックス３
			'
			.mblnchkNm4Flag = CBool(strData(19))
			.mintchkNm4_X = CInt(strData(20))                                    'チェックボックス４座標ｘ
			.mintchkNm4_Y = CInt(strData(21))                                    'チェックボックス４座標ｙ
			.mstrchkNm4 = strData(22).Trim                                       'チェックボックス４
			'
			.mblnchkNm5Flag = CBool(strData(23))
			.mintchkNm5_X = CInt(strData(24))                                    'チェックボックス５座標ｘ
			.mintchkNm5_Y = CInt(strData(25))                                    'チェックボックス５座標ｙ
			.mstrchkNm5 = strData(26).Trim                                       'チェックボックス５
			'
			.mblnchkNm6Flag = CBool(strData(27))
			.mintchkNm6_X = CInt(strData(28))                                    'チェックボックス６座標ｘ
			.mintchkNm6_Y = CInt(strData(29))                                    'チェックボックス６座標ｙ
			.mstrchkNm6 = strData(30).Trim                                       'チェックボックス６
			'
			.mblnchkNm7Flag = CBool(strData(31))
			.mintchkNm7_X = CInt(strData(32))                                    'チェックボックス７座標ｘ
			.mintchkNm7_Y = CInt(strData(33))                                    'チェックボックス７座標ｙ
			.mstrchkNm7 = strData(34).Trim                                       'チェックボックス７
			'
			.mblnchkNm8Flag = CBool(strData(35))
			.mintchkNm8_X = CInt(strData(36))                                    'チェックボックス８座標ｘ
			.mintchkNm8_Y = CInt(strData(37))                                    'チェックボックス８座標ｙ
			.mstrchkNm8 = strData(38).Trim                                       'チェックボックス８
		End With

	End Sub
#End Region

#Region "ラジオボックスデータ変換処理"

	'--------------------------------------------------------------------------------
	' ラジオボックスデータ変換処理
	'--------------------------------------------------------------------------------
	Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

		' Same layout as the checkbox converter: group settings in fields 1–6, then four fields
		' per button starting at field 4n+3.
		With gudtラジオボックス項目Data(intI)
			.mintFlag = CInt(strData(1))									'フラグ
			.mstrGbxNm = strData(2)										    'グループボックス名称
			.mintLocationX = CInt(strData(3))									'座標ｘ
			.mintLocationY = CInt(strData(4))									'座標ｙ
			.mintSizeWidth = CInt(strData(5))									'サイズｘ
			.mintSizeHeight = CInt(strData(6))								    'サイズｙ
			.mblnchkNm1Flag = CBool(strData(7))
			.mintchkNm1_X = CInt(strData(8))                                    'ラジオボタン１座標ｘ
			.mintchkNm1_Y = CInt(strData(9))                                    'ラジオボタン１座標ｙ
			.mstrchkNm1 = strData(10).Trim                                       'ラジオボタン１
			'
			.mblnchkNm2Flag = CBool(strData(11))
			.mintchkNm2_X = CInt(strData(12))                                    'ラジオボタン２座標ｘ
			.mintchkNm2_Y = CInt(strData(13))                                    'ラジオボタン２座標ｙ
			.mstrchkNm2 = strData(14).Trim                                       'ラジオボタン２
			'
			.mblnchkNm3Flag = CBool(strData(15))
			.mintchkNm3_X = CInt(strData(16))                                    'ラジオボタン３座標ｘ
			.mintchkNm3_Y = CInt(strData(17))                                    'ラジオボタン３座標ｙ
			.mstrchkNm3 = strData(18).Trim                                       'ラジオボタン３
			'
			.mblnchkNm4Flag = CBool(strData(19))
			.mintchkNm4_X = CInt(strData(20))                                    'ラジオボタン４座標ｘ
			.mintchkNm4_Y = CInt(strData(21))                                    'ラジオボタン４座標ｙ
			.mstrchkNm4 = strData(22).Trim                                       'ラジオボタン４
			'
			.mblnchkNm5Flag = CBool(strData(23))
			.mintchkNm5_X = CInt(strData(24))                                    'ラジオボタン５座標ｘ
			.mintchkNm5_Y = CInt(strData(25))                                    'ラジオボタン５座標ｙ
			.mstrchkNm5 = strData(26).Trim                                       'ラジオボタン５
			'
			.mblnchkNm6Flag = CBool(strData(27))
			.mintchkNm6_X = CInt(strData(28))                                    'ラジオボタン６座標ｘ
			.mintchkNm6_Y = CInt(strData(29))                                    'ラジオボタン６座標ｙ
			.mstrchkNm6 = strData(30).Trim                                       'ラジオボタン６
			'
			.mblnchkNm7Flag = CBool(strData(31))
			.mintchkNm7_X = CInt(strData(32))                                    'ラジオボタン７座標ｘ
			.mintchkNm7_Y = CInt(strData(33))                                    'ラジオボタン７座標ｙ
			.mstrchkNm7 = strData(34).Trim                                       'ラジオボタン７
			'
			.mblnchkNm8Flag = CBool(strData(35))
			.mintchkNm8_X = CInt(strData(36))                                    'ラジオボタン８座標ｘ
			.mintchkNm8_Y = CInt(strData(37))                                    'ラジオボタン８座標ｙ
			.mstrchkNm8 = strData(38).Trim                                       'ラジオボタン８
		End With

	End Sub
#End Region

	'--------------------------------------------------------------------------------
	' 項目定義変換処理
	'--------------------------------------------------------------------------------
	Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)


		' Field 0 is the placeholder; fields 1–18 follow the column order named in the Xml名称
		' default record.
		With gudt項目Data(intI)

			.mstrName = strData(1)											    '項目名
			.mintFlag = CInt(strData(2))										'フラグ
			.mintKey = CInt(strData(3))										    'キー
			.mintPosX = CInt(strData(4))										'座標ｘ
			.mintPosY = CInt(strData(5))										'座標ｙ
			.mintIndex = CInt(strData(6))										'インデックス
			.mintTabStop = CInt(strData(7))									    'TabStop値
			.mintHome = CInt(strData(8))										'Home
			.mintOrder = CInt(strData(9))										'オーダー
			.mintNoteFlag = CInt(strData(10))									'ノートフラグ
			.mstrNoteContents = strData(11)									    'ノート内容
			' The text-conversion flag is kept only for items whose flag is 1 and is forced to 0
			' otherwise. Where a range builder checks it, 0 makes From serve as both ends.
			If .mintFlag = 1 Then
				.mintToTxtFlag = CInt(strData(12))                              'テキストコントロール変換フラグ
			Else
				.mintToTxtFlag = 0
			End If
			' Slot 16 (品番) keeps its bounds as text because its upper bound is letters. Every
			' other slot parses fields 13 and 14 with CLng, e.g. "0000000099999" becomes 99999.
			If intI = 16 Then
				.mstrInitFrom = strData(13)                                     'イニシャライズＦＲＯＭ
				.mstrInitTo = strData(14).Trim                                  'イニシャライズＴＯ
			Else
				.mlngInitFrom = CLng(strData(13))								'イニシャライズＦＲＯＭ
				.mlngInitTo = CLng(strData(14))								    'イニシャライズＴＯ
			End If
			.mintNnsMaxByte = CInt(strData(15))								    'テキストセットサイズ
			.mintCopyFlag = CInt(strData(16))									'コピーフラグ
			.mstrMemo1 = strData(17)										    'メモ１
			.mstrMemo2 = strData(18)										    'メモ２
		End With
	End Sub

#Region "Commandデータを定義する"

	'================================================================================
	'	Sub subＣｏｍｍａｎｄ項目定義変換処理()
	'	[機能]	初期処理時のコマンドパラメータを定義する
	'	[備考]	
	'================================================================================
	Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

		'データ取得種別
		'0:直近1月ラジオ＝1 [= 1] 10   '売上額
		'1:直近1週間 [= 2] 11  '売上数
		'2:直近1日 [= 3] 15            '仕入額
		'3:LASTMONTH [= 4] 16           '仕入数
		'4:LASTWEEK [= 5] 17         '在庫額
		'5:LASTDAY [= 6] 18

		Dim intI As Integer
		' Maps up to five arguments in order to slots 1–5: data kind, file name, path, printer
		' name and PDF full path. Further arguments are ignored, and slots beyond the supplied
		' count keep their earlier values.
		For intI = 0 To strData.GetUpperBound(0)
			Select Case intI
				Case 0      'データ取得種別
					gudtCommandData(1).mstrConnand = strData(0)    'データ取得種別
				Case 1      'ファイル名
					gudtCommandData(2).mstrConnand = strData(1)
				Case 2      'パス名
					gudtCommandData(3).mstrConnand = strData(2)
				Case 3      'プリンター名
					gudtCommandData(4).mstrConnand = strData(3)
				Case 4      'ＰＤＦフルパス名
					gudtCommandData(5).mstrConnand = strData(4)
				Case Else
			End Select
		Next

	End Sub
#End Region

#Region "帳票ヘッダータイトル設定"
	'--------------------------------------------------------------------------------
	' タイトルデータ変換処理
	'--------------------------------------------------------------------------------
	Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

		' Copies fields 1 to 30 untrimmed, so any padding in the file reaches the CSV header.
		With gudt帳票ヘッダー項目Data(intI)

			.mstrHeaderNm1 = strData(1)                                  'ヘッダー項目名１
			.mstrHeaderNm2 = strData(2)                                  'ヘッダー項目名２
			.mstrHeaderNm3 = strData(3)                                  'ヘッダー項目名３
			.mstrHeaderNm4 = strData(4)                                  'ヘッダー項目名４
			.mstrHeaderNm5 = strData(5)                                  'ヘッダー項目名５
			.mstrHeaderNm6 = strData(6)                                  'ヘッダー項目名６
			.mstrHeaderNm7 = strData(7)                                  'ヘッダー項目名７
			.mstrHeaderNm8 = strData(8)                                  'ヘッダー項目名８
			.mstrHeaderNm9 = strData(9)                                  'ヘッダー項目名９
			.mstrHeaderNm10 = strData(10)                                'ヘッダー項目名１０
			.mstrHeaderNm11 = strData(11)                                'ヘッダー項目名１１
			.mstrHeaderNm12 = strData(12)                                'ヘッダー項目名１２
			.mstrHeaderNm13 = strData(13)                                'ヘッダー項目名１３
			.mstrHeaderNm14 = strData(14)                                'ヘッダー項目名１４
			.mstrHeaderNm15 = strData(15)                                'ヘッダー項目名１５
			.mstrHeaderNm16 = strData(16)                                'ヘッダー項目名１６
			.mstrHeaderNm17 = strData(17)                                'ヘッダー項目名１７
			.mstrHeaderNm18 = strData(18)                                'ヘッダー項目名１８
			.mstrHeaderNm19 = strData(19)                                'ヘッダー項目名１９
			.mstrHeaderNm20 = strData(20)                                'ヘッダー項目名２０
			.mstrHeaderNm21 = strData(21)                                'ヘッダー項目名２１
			.mstrHeaderNm22 = strData(22)                                'ヘッダー項目名２２
			.mstrHeaderNm23 = strData(23)                                'ヘッダー項目名２３
			.mstrHeaderNm24 = strData(24)                                'ヘッダー項目名２４
			.mstrHeaderNm25 = strData(25)                                'ヘッダー項目名２５
			.mstrHeaderNm26 = strData(26)                                'ヘッダー項目名２６
			.mstrHeaderNm27 = strData(27)                                'ヘッダー項目名２７
			.mstrHeaderNm28 = strData(28)                                'ヘッダー項目名２８
			.mstrHeaderNm29 = strData(29)                                'ヘッダー項目名２９
			.mstrHeaderNm30 = strData(30)                                'ヘッダー項目名３０
		End With

	End Sub
#End Region


#Region "フォームコントロールイベント処理"
	'******************************************************************************************************
	'	Pt.mFrmプリント範囲_TxtIn()
	'	[機能]	該当項目にカーソルがあたった時点の処理
	'	[戻値]	
	'	[機能説明]	プリント範囲_Frm
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

		' Every case is empty, so entering a field changes no state here.
		Select Case e
		End Select

	End Sub

	'******************************************************************************************************
	'	Pt.mFrmプリント範囲_ShownGo
	'	[機能]	起動時処理
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_ShownGo()

		' When the dialog first appears, restores the title in header slot 0 and puts the cursor
		' in the store From box.
		With gFrmプリント範囲
			.CntHP.mcntHP_NAME(0) = gHeaderTitle
			.CntHP.mcntHP_Disp()

			.txt店舗From.Focus()

		End With

	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Disp_New_Go
	'	[機能]	初期表示処理
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_Disp_New_Go()

		'与えられるパラメータにSTDayを設定する事で月等情報をセットする
		With gobj日付管理
			' Start and end are both the program's start date. After the range routines run,
			' mintStart月日付 and mintEnd月日付 hold the range shown in the date boxes.
			.mintStartDate = gintSTART_Date                        'スタートＤＡＴＥをセットする
			.mintEndDate = gintSTART_Date                          'エンドＤＡＴＥ=スタートＤＡＴＥ
			.Fnc日付範囲取得()
			.Fnc年月範囲取得()

			' Formatting with "0000/00/00" inserts slashes into the yyyyMMdd number, e.g. 20240301
			' becomes 2024/03/01.
			gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
			gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")
			gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
			gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")

		End With

		With gFrmプリント範囲

			' With all stores as the target and a single-store item (flag 1), focus goes to the
			' store box. With all stores and any other flag, focus goes to the date box after the
			' free store selection opens. For a fixed store, focus goes to the base-date box.
			If gintIni処理店舗 = 99999 Then
				If .gudt項目Data(1).mintFlag = 1 Then
					.txt店舗From.Focus()
				Else
					.txt年月日From.Focus()
					.Sub店舗自由選択()
				End If
			Else
				.txt日付From.Focus()
			End If


		End With

	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_TxtChg()
	'	[機能]	テキストチェンジイベント発生
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)

		' Every case is empty, so a text change does nothing here.
		With gFrmプリント範囲
			Select Case e
				Case 1			'プリンタチェンジ
			End Select
		End With
	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Lost
	'	[機能]	テキストロスト時処理
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

		' Guards against an event arriving after FormClosed has released the dialog reference.
		If gFrmプリント範囲 Is Nothing Then Exit Sub
		With gFrmプリント範囲

			' No case performs a check. The cancel flag is cleared on every call, so it affects
			' only the one lost-focus event it was set for.
			If Not .mblnChk_Cancel Then
				Select Case e
					Case Else

				End Select
			End If
			.mblnChk_Cancel = False
		End With
	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Rbn1Chg()
	'	[機能]	ラジオボタン１チェックイベント
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)

		' Every case is empty, so choosing a button in this group changes no state here.
		Select Case e
			Case 1      '売上数
			Case 2      '売上額
			Case 3      '日次
			Case 4      '月次
			Case 5      '年次
		End Select
	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Rbn2Chg()
	'	[機能]	ラジオボタン2チェックイベント
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)

		' Every case is empty; the period flag used for output is fixed in the Out handler
		' instead.
		Select Case e
			Case 1      '日次
			Case 2      '週次
			Case 3      '月次
			Case 4      '四半期
			Case 5      '年次
		End Select
	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Rbn3Chg()
	'	[機能]	ラジオボタン3チェックイベント
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)

		' Every case is empty, so this group's choice is not acted on here.
		Select Case e
			Case 1      '売上数
			Case 2      '売上額
			Case 3      '日次
			Case 4      '月次
			Case 5      '年次
		End Select
	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Chk1Chg()
	'	[機能]	チェック1チェックイベント
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)

		' Every case is empty; the store checkboxes are read directly in Fncデータ取得実行.
		Select Case e
			Case 1      'Chk1_1
			Case 2      'Chk1_2
			Case 3
			Case 4
			Case 5
		End Select
	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Chk2Chg()
	'	[機能]	チェック2チェックイベント
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)

		' Every case is empty, so ticking this group changes no state here.
		Select Case e
			Case 1      'Chk2_1
			Case 2      'Chk2_2
			Case 3
			Case 4
			Case 5
		End Select
	End Sub

	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Got()
	'	[機能]	テキストゴットイベント発生
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

		' Code 105 is the season field. The free season list opens only on the first focus of that
		' field, and two focus events in a row on the same field are skipped by the mintBakGot_e
		' check.
		If Not (mintBakGot_e = e) Then
			mintBakGot_e = e

			With gFrmプリント範囲
				Select Case e
					Case 105    '季節
						If mblnkisetFree_Get = False Then
							.Sub季節自由選択()
							mblnkisetFree_Get = True
						End If
					Case Else
				End Select
			End With

		End If

	End Sub

	'******************************************************************************************************
	'	Pt.subCSV書出処理()
	'	[機能]	明細CSV書出し処理
	'	[戻値]	
	'	[機能説明]	
	'	[備考]
	'******************************************************************************************************
	Private Sub subＣＳＶ書出処理()
		' Shows message 26, lets the shared routine choose the file, then writes the title lines
		' and one line per gdtbMain row. Only status 0 leads to writing; 1, 2 and any other value
		' only show message 21, 22 or 20.
		Dim intStatus As Integer   '戻り値

		With gobjCommDB

			If .FncGET_MSG(26, 26) Then                             'ログファイル書出中です
				gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
			End If

		End With
		gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

		' Title, starting folder, file name and filter are handed to gobjCommDB before
		' pfcCSV_Write_Main is called. The name is the cleaned title, an underscore, the program
		' id and ".csv".
		gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
		' A value of 1 starts in the folder used last; any other value starts in the configured
		' CSV folder.
		If gintIniCSV_WRITE_Last = 1 Then
			gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
		Else
			gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
		End If
		gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
		gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
		gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

		gobjCommDB.pfcCSV_Write_Main()          'CSV書出(共通処理)

		intStatus = gobjCommDB.mintCSV_Write_Status           'ステータスコード取り込み

		Select Case intStatus                               '0:OK 1:NG 2:キャンセル 9:重大なエラー
			Case 0
				' Lines are written only after status 0. If the head or the items fail, message 20
				' has already been shown and the remembered folder stays unchanged.
				If fncCSV_Write_Head() Then                   'ファイルオープン〜ヘッダー出力〜タイトル出力
					If fncCSV_Write_Item() Then                    'リスト出力
						With gobjCommDB
							If .FncGET_MSG(27, 27) Then            'ログファイル書出が完了しました
								gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
							End If
						End With
						gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
						' The remembered folder is written back to the settings in FormClosed.
						gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
					End If
				End If
			Case 1
				With gobjCommDB
					If .FncGET_MSG(21, 21) Then            '指定されたファイル名での書込ができません
						gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
					End If
					gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
				End With
			Case 2
				With gobjCommDB
					If .FncGET_MSG(22, 22) Then            '書込をキャンセルしました
						gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
					End If
					gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
				End With
			Case Else
				With gobjCommDB
					If .FncGET_MSG(20, 20) Then            '書込ができません
						gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
					End If
					gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
				End With
		End Select

	End Sub

	'******************************************************************************************************
	'	Pt.fncCSV_Write_Head()
	'	[機能]	CSV書き出しヘッダー〜タイトル処理
	'	[戻値]	False:失敗　True:成功
	'	[機能説明]	
	'	[備考]
	'******************************************************************************************************
	Private Function fncCSV_Write_Head() As Boolean
		' Writes the first line (the cleaned title with the program id in brackets), then hands
		' over the second title line and the column header. Returns True only when all three
		' writes succeed.
		Dim strPGMIDﾀｲﾄﾙ As String

		strPGMIDﾀｲﾄﾙ = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
		' False is passed as the second argument for both title lines, and True for the column
		' header and the detail lines.
		If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strPGMIDﾀｲﾄﾙ) = True Then   'ヘッダー出力

			If fncCSV_Write_Title() = True Then
				fncCSV_Write_Head = True

			Else
				fncCSV_Write_Head = False
			End If
		Else
			With gobjCommDB
				If .FncGET_MSG(20, 20) Then            '書込ができません
					MsgBox(.mstrMsg_1)
				End If
			End With

			fncCSV_Write_Head = False
		End If

	End Function

	Private Function fncCSV_Write_Title() As Boolean

		' The second line adds the month text from txt年月From. The Out handler always sets
		' gintRbnFlag2 to 3 before output, so this case is the one taken; for other values the
		' line stays empty.
		Dim strData As String         'Data.Rowデータ

		strData = ""
		Select Case gintRbnFlag2

			Case 3    '月次
				strData = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gFrmプリント範囲.txt年月From.Text.Trim & ")(" & gstrPGMID & ")" & vbCrLf

		End Select

		If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strData) = True Then   'ヘッダー出力

			If fncCSV_Write_Title_Sub() = True Then
				fncCSV_Write_Title = True

			Else
				fncCSV_Write_Title = False
			End If
		Else
			With gobjCommDB
				If .FncGET_MSG(20, 20) Then            '書込ができません
					MsgBox(.mstrMsg_1)
				End If
			End With
			fncCSV_Write_Title = False
		End If

	End Function

	Private Function fncCSV_Write_Title_Sub() As Boolean

		' Builds 23 column titles in the order that sub月次CSVﾃﾞｰﾀ設定 writes its values. With the
		' default header rows the line starts 店舗,店舗名称,部門,部門名称,日付,曜日,天候.
		Dim strData As String         'Data.Rowデータ

		strData = ""

		Dim intI As Integer

		intI = 1
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & ","
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & "名称,"
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 & ","
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 & "名称,"

		intI = 3
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 & ","
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 & ","
		strData = strData & gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 & ","

		' Daily columns join row B's first name with row C's elements 4–7 and 18, matching D_KOSU,
		' D_KYAKU, D_URKEI, D_SORI and the daily margin rate.
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm1 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm4 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm1 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm5 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm1 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm6 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm1 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm7 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm1 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm18 & ","

		' Month-to-date columns join row B's second name with row C's elements 8–14, then 19 and
		' 15. This matches M_SORI, the monthly margin rate and M_SORI's ratio to last year, in
		' that order.
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm8 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm9 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm10 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm11 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm12 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm13 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm14 & ","


		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm19 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm2 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm15 & ","
		' Budget columns join row B's third name with row C's elements 16 and 17, matching the
		' sales and profit attainment ratios.
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm3 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm16 & ","
		strData = strData & gudt帳票ヘッダー項目Data(2).mstrHeaderNm3 & "_" & gudt帳票ヘッダー項目Data(3).mstrHeaderNm17 & ","

		' The line ends with a trailing comma, like each detail line.
		If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then                   'ヘッダー出力
			fncCSV_Write_Title_Sub = True
		Else
			With gobjCommDB
				If .FncGET_MSG(20, 20) Then            '書込ができません
					MsgBox(.mstrMsg_1)
				End If
			End With

			fncCSV_Write_Title_Sub = False
		End If

	End Function

	''' <summary>
	''' Starts as True and becomes False at the first failed line, which also stops the loop; an
	''' empty table writes nothing and returns True.
	''' </summary>
	Private Function fncCSV_Write_Item() As Boolean

		Dim ROW As DataRow         'Data.Rowデータ
		Dim stritem As String

		Dim intRows_Count As Integer                    'レコードセット件数
		Dim intI As Integer

		fncCSV_Write_Item = True                                                                   '戻り値

		' The progress maximum is the last row index, so a 31-row table gives 30, and the bar
		' reaches it on the final row.
		intRows_Count = gdtbMain.Rows.Count() - 1         'レコードセット件数
		gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intRows_Count
		gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0

		For intI = 0 To intRows_Count
			gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intI
			gFrmプリント範囲.CntFP.cntsubFP_Disp(6)

			ROW = gdtbMain.Rows(intI)
			stritem = ""

			' Only case 3 builds a line; for any other period flag an empty string is passed for
			' each row.
			Select Case gintRbnFlag2

				Case 3    '月次
					sub月次CSVﾃﾞｰﾀ設定(ROW, stritem)
				Case Else
			End Select

			If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, stritem) = True Then                   '明細出力
			Else
				With gobjCommDB
					If .FncGET_MSG(20, 20) Then            '書込ができません
						MsgBox(.mstrMsg_1)
					End If
				End With
				fncCSV_Write_Item = False
				Exit For
			End If
		Next intI

	End Function

	''' <summary>
	''' Writes one line through the shared writer as a detail line; if that fails it shows message
	''' 20 and returns False.
	''' </summary>
	Private Function FncCSV_Write(ByVal strData As String) As Boolean

		FncCSV_Write = True
		If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = True Then                   'ヘッダー出力
		Else
			With gobjCommDB
				If .FncGET_MSG(20, 20) Then            '書込ができません
					MsgBox(.mstrMsg_1)
				End If
			End With

			FncCSV_Write = False
		End If

	End Function

	''' <summary>
	''' Appends one detail line for a gdtbMain row to strData: 23 values in the column order of
	''' fncCSV_Write_Title_Sub, each followed by a comma.
	''' </summary>
	Public Sub sub月次CSVﾃﾞｰﾀ設定(ByVal ROW As DataRow, ByRef strData As String)

		Dim decDkei_Sagaku As Decimal   '粗利計算用
		Dim decUrkei As Decimal         '売上計算用

		strData = strData & Format(CInt(ROW("TENPO")), "###0") & ","
		' Store 99999 is the all-store total row created when the total checkbox is ticked; it
		' gets a fixed label instead of a master lookup.
		If CInt(ROW("TENPO")) = 99999 Then
			strData = strData & "店舗合計,"
		Else
			strData = strData & FncTenpo_Nm_Get(CInt(ROW("TENPO"))) & ","
		End If

		strData = strData & Format(CInt(ROW("BUMON")), "###0") & ","
		strData = strData & FncBumon_Nm_Get(CInt(ROW("BUMON"))) & ","

		strData = strData & Format(CInt(ROW("DATE")), "###0") & ","
		strData = strData & CStr(ROW("YOUBI")) & ","
		strData = strData & CStr(ROW("TENKI")) & ","


		' Values pass through CInt, so decimal amounts are rounded to whole numbers before "###0"
		' formats them without grouping.
		strData = strData & Format(CInt(ROW("D_KOSU")), "###0") & ","
		strData = strData & Format(CInt(ROW("D_KYAKU")), "###0") & ","

		strData = strData & Format(CInt(ROW("D_URKEI")), "###0") & ","
		strData = strData & Format(CInt(ROW("D_SORI")), "###0") & ","

		decUrkei = CDec(ROW("D_URKEI"))
		decDkei_Sagaku = CDec(ROW("D_SORI"))

		' Daily margin rate is profit divided by sales times 100, rounded by "#0"; e.g. D_SORI
		' 3000 and D_URKEI 12000 give 25. If either is zero the value written is 0, which also
		' avoids dividing by zero.
		If decUrkei = 0 Or decDkei_Sagaku = 0 Then
			strData = strData & "0,"
		Else
			strData = strData & Format((decDkei_Sagaku / decUrkei) * 100, "#0") & ","
		End If

		strData = strData & Format(CInt(ROW("M_KOSU")), "###0") & ","
		' Each month-to-date figure is followed by its ratio to last year's month-to-date value in
		' percent; e.g. M_KOSU 150 and ZM_KOSU 120 give 125. If either operand is zero the value
		' written is 0.
		If CInt(ROW("M_KOSU")) = 0 Or CInt(ROW("ZM_KOSU")) = 0 Then
			strData = strData & "0,"
		Else
			' Dividing two Integers with / gives a Double in Visual Basic, so the ratio keeps its
			' fraction until it is multiplied by 100.
			strData = strData & Format((CInt(ROW("M_KOSU")) / CInt(ROW("ZM_KOSU"))) * 100, "#0") & ","
		End If


		strData = strData & Format(CInt(ROW("M_KYAKU")), "###0") & ","
		If CInt(ROW("M_KYAKU")) = 0 Or CInt(ROW("ZM_KYAKU")) = 0 Then
			strData = strData & "0,"
		Else
			strData = strData & Format((CInt(ROW("M_KYAKU")) / CInt(ROW("ZM_KYAKU"))) * 100, "#0") & ","
		End If

		strData = strData & Format(CInt(ROW("M_URKEI")), "###0") & ","
		If CInt(ROW("M_URKEI")) = 0 Or CInt(ROW("ZM_URKEI")) = 0 Then
			strData = strData & "0,"
		Else
			strData = strData & Format((CInt(ROW("M_URKEI")) / CInt(ROW("ZM_URKEI"))) * 100, "#0") & ","
		End If

		strData = strData & Format(CInt(ROW("M_SORI")), "###0") & ","

		decUrkei = CDec(ROW("M_URKEI"))
		decDkei_Sagaku = CDec(ROW("M_SORI"))

		' Monthly margin rate uses the month-to-date sums; e.g. M_SORI 9000 over M_URKEI 36000
		' gives 25.
		If decUrkei = 0 Or decDkei_Sagaku = 0 Then
			strData = strData & "0,"
		Else
			strData = strData & Format((decDkei_Sagaku / decUrkei) * 100, "#0") & ","
		End If

		If CInt(ROW("M_SORI")) = 0 Or CInt(ROW("ZM_SORI")) = 0 Then
			strData = strData & "0,"
		Else
			strData = strData & Format((CInt(ROW("M_SORI")) / CInt(ROW("ZM_SORI"))) * 100, "#0") & ","
		End If

		' Budget attainment is month-to-date sales and profit over the month-to-date budget in
		' percent; e.g. M_URKEI 36000 against M_YOSAN_URKEI 40000 gives 90.
		If CInt(ROW("M_URKEI")) = 0 Or CInt(ROW("M_YOSAN_URKEI")) = 0 Then
			strData = strData & "0,"
		Else
			strData = strData & Format((CInt(ROW("M_URKEI")) / CInt(ROW("M_YOSAN_URKEI"))) * 100, "#0") & ","
		End If
		If CInt(ROW("M_SORI")) = 0 Or CInt(ROW("M_YOSAN_SORI")) = 0 Then
			strData = strData & "0,"
		Else
			strData = strData & Format((CInt(ROW("M_SORI")) / CInt(ROW("M_YOSAN_SORI"))) * 100, "#0") & ","
		End If


	End Sub

#End Region

#Region "メインデータ取得"
	'******************************************************************************************************
	'	Pt.Fnc月次ﾃﾞｰﾀ取得()
	'	[機能]	データ取得処理
	'	[戻値]	月次売上処理ルーチン
	'	[機能説明]	
	'	[備考]
	'******************************************************************************************************
	Private Function Fnc月次ﾃﾞｰﾀ取得() As Boolean

		' Runs five aggregator passes in order: sales, customers, budget, prior-year sales,
		' prior-year customers. Each pass runs only if every earlier one succeeded, so a cancel in
		' any pass skips the rest and returns False.
		Fnc月次ﾃﾞｰﾀ取得 = True

		With gFrmプリント範囲
			' Progress steps 2 to 6 mark the five passes, out of the maximum of 8 set by
			' Fncデータ取得実行.
			.CntFP.mcntFPintPbar(1) = 2
			.CntFP.cntsubFP_Disp(6)

			With gFrm集計明細
				' subPara_new resets the aggregator's parameters, so every pass must rebuild the
				' common conditions through sub集計明細_共通項目作成 before its own settings.
				.subPara_new()                                  '作成時に.Newにすれば必要はない---
				.gintDataTableNo = 1                            'データテーブル番号
				.gintBaraType = 0                      'ばらばらタイプ IS or 使用不可
				.gblnFrmDisp = True                             '画面表示データ取得FLAG
				.gintTanaDate = 0                       '全店棚卸表使用時使用

				Call sub集計明細_共通項目作成()

				' Groups by store, then department, then date. The results carry these as GTENPO,
				' GBUMON and GDATE, which the row mergers read.
				.gPara基本(3).intGroup = 0                        '店舗
				.gPara基本(6).intGroup = 1                        '部門
				.gPara基本(1).intGroup = 2                        '日付
				' 売上数量
				.gPara取得(51).blnGetFlag = True

				'Para_Sub Key
				.gPara明細(1).blnGetFlag = True                 '店舗SUB
				.gPara明細(2).blnGetFlag = True                 '部門SUB
				.gPara明細(4).blnGetFlag = True                 '商品ＳＵＢ
				.gPara明細(7).blnGetFlag = True                 '日付ＳＵＢ

				' The date condition is set after the common conditions, so it is the one that
				' stays; the range comes from gobj日付管理 as prepared in Fncデータ取得実行.
				.gPara基本(1).blnWhereFlag = True
				.gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
				.gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

				' The aggregator form runs its query while shown modally, and gblnCancel reports
				' afterwards whether it was cancelled.
				.ShowDialog()

				If .gblnCancel = False Then
					'レコード数カウント
					mdecRec_Cnt += .gudtOutTable_1.Rows.Count
					' Each pass adds its result rows into gdtbMain. The count added to mdecRec_Cnt
					' is later replaced by the final row count.
					subdtbData_To_dtbMain_Syori(1)              '売上単独データ
				Else
					Fnc月次ﾃﾞｰﾀ取得 = False
				End If

			End With
		End With


		If Fnc月次ﾃﾞｰﾀ取得 Then

			With gFrmプリント範囲
				.CntFP.mcntFPintPbar(1) = 3
				.CntFP.cntsubFP_Disp(6)

				With gFrm集計明細
					.subPara_new()                                  '作成時に.Newにすれば必要はない---
					.gintDataTableNo = 1                            'データテーブル番号
					.gintBaraType = 0                      'ばらばらタイプ IS or 使用不可
					.gblnFrmDisp = True                             '画面表示データ取得FLAG
					.gintTanaDate = 0                       '全店棚卸表使用時使用

					Call sub集計明細_共通項目作成()

					.gPara基本(3).intGroup = 0                        '店舗
					.gPara基本(6).intGroup = 1                        '部門
					.gPara基本(1).intGroup = 2                        '日付
					' The customer pass requests the customer count only; the merger reads it as
					' KYAKU_KSUU into D_KYAKU.
					.gPara取得(39).blnGetFlag = True            '客数
					.gPara明細(6).blnGetFlag = True             '内客数_明細

					.gPara基本(1).blnWhereFlag = True
					.gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
					.gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

					.ShowDialog()

					If .gblnCancel = False Then
						'レコード数カウント
						mdecRec_Cnt += .gudtOutTable_1.Rows.Count
						subdtbData_To_dtbMain_Syori(2)              '客数データ
					Else
						Fnc月次ﾃﾞｰﾀ取得 = False
					End If

				End With
			End With
		End If

		If Fnc月次ﾃﾞｰﾀ取得 Then
			With gFrmプリント範囲
				.CntFP.mcntFPintPbar(1) = 4
				.CntFP.cntsubFP_Disp(6)

				With gFrm集計明細
					.subPara_new()                                  '作成時に.Newにすれば必要はない---
					.gintDataTableNo = 1                            'データテーブル番号
					.gintBaraType = 0                      'ばらばらタイプ IS or 使用不可
					.gblnFrmDisp = True                             '画面表示データ取得FLAG
					.gintTanaDate = 0                       '全店棚卸表使用時使用

					Call sub集計明細_共通項目作成()

					.gPara基本(3).intGroup = 0                        '店舗
					.gPara基本(6).intGroup = 1                        '部門
					.gPara基本(1).intGroup = 2                        '日付
					' The budget pass returns YOS_B_URKEI and YOS_B_SORI, which are added into the
					' D_YOSAN columns.
					.gPara取得(27).blnGetFlag = True                                '予算
					.gPara明細(4).blnGetFlag = True                 '商品ＳＵＢ
					.gPara明細(7).blnGetFlag = True                 '日付ＳＵＢ

					.gPara基本(1).blnWhereFlag = True
					.gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
					.gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

					.ShowDialog()

					If .gblnCancel = False Then
						'レコード数カウント
						mdecRec_Cnt += .gudtOutTable_1.Rows.Count
						subdtbData_To_dtbMain_Syori(3)              '予算データ
					Else
						Fnc月次ﾃﾞｰﾀ取得 = False
					End If

				End With
			End With
		End If

		If Fnc月次ﾃﾞｰﾀ取得 Then
			With gFrmプリント範囲
				.CntFP.mcntFPintPbar(1) = 5
				.CntFP.cntsubFP_Disp(6)

				With gFrm集計明細
					.subPara_new()                                  '作成時に.Newにすれば必要はない---
					.gintDataTableNo = 1                            'データテーブル番号
					.gintBaraType = 0                      'ばらばらタイプ IS or 使用不可
					.gblnFrmDisp = True                             '画面表示データ取得FLAG
					.gintTanaDate = 0                       '全店棚卸表使用時使用

					Call sub集計明細_共通項目作成()

					.gPara基本(3).intGroup = 0                        '店舗
					.gPara基本(6).intGroup = 1                        '部門
					.gPara基本(1).intGroup = 2                        '日付

					.gPara取得(51).blnGetFlag = True            '売上数量
					.gPara明細(1).blnGetFlag = True  '店舗sub
					.gPara明細(2).blnGetFlag = True  '部門sub
					.gPara明細(4).blnGetFlag = True  '商品sub
					.gPara明細(7).blnGetFlag = True  '日付sub

					.gPara基本(1).blnWhereFlag = True
					' Prior-year passes move both ends back one year, e.g. 20240301–20240331
					' becomes 20230301–20230331. The merger moves each result date forward again,
					' so it lands on this year's row.
					.gPara基本(1).lngFrom = CInt(Format(CDate(Format(gobj日付管理.mintStart月日付, "0000/00/00")).AddYears(-1), "yyyyMMdd"))
					.gPara基本(1).lngTo = CInt(Format(CDate(Format(gobj日付管理.mintEnd月日付, "0000/00/00")).AddYears(-1), "yyyyMMdd"))

					.ShowDialog()

					If .gblnCancel = False Then
						'レコード数カウント
						mdecRec_Cnt += .gudtOutTable_1.Rows.Count
						subdtbData_To_dtbMain_Syori(11)              '売上前年データ
					Else
						Fnc月次ﾃﾞｰﾀ取得 = False
					End If

				End With
			End With
		End If

		If Fnc月次ﾃﾞｰﾀ取得 Then

			With gFrmプリント範囲
				.CntFP.mcntFPintPbar(1) = 6
				.CntFP.cntsubFP_Disp(6)

				With gFrm集計明細
					.subPara_new()                                  '作成時に.Newにすれば必要はない---
					.gintDataTableNo = 1                            'データテーブル番号
					.gintBaraType = 0                      'ばらばらタイプ IS or 使用不可
					.gblnFrmDisp = True                             '画面表示データ取得FLAG
					.gintTanaDate = 0                       '全店棚卸表使用時使用

					Call sub集計明細_共通項目作成()

					.gPara基本(3).intGroup = 0                        '店舗
					.gPara基本(6).intGroup = 1                        '部門
					.gPara基本(1).intGroup = 2                        '日付
					.gPara取得(39).blnGetFlag = True            '客数
					.gPara明細(6).blnGetFlag = True             '内客数_明細

					.gPara基本(1).blnWhereFlag = True
					.gPara基本(1).lngFrom = CInt(Format(CDate(Format(gobj日付管理.mintStart月日付, "0000/00/00")).AddYears(-1), "yyyyMMdd"))
					.gPara基本(1).lngTo = CInt(Format(CDate(Format(gobj日付管理.mintEnd月日付, "0000/00/00")).AddYears(-1), "yyyyMMdd"))

					.ShowDialog()

					If .gblnCancel = False Then
						'レコード数カウント
						mdecRec_Cnt += .gudtOutTable_1.Rows.Count
						subdtbData_To_dtbMain_Syori(12)              '客数前年データ
					Else
						Fnc月次ﾃﾞｰﾀ取得 = False
					End If

				End With
			End With
		End If

	End Function

	''' <summary>
	''' Sends every row of gudtOutTable_1 to the merger for its kind. The type code goes on to
	''' subMain_Update, which picks the target columns: 1 and 11 sales, 2 and 12 customers, 3
	''' budget.
	''' </summary>
	Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)
		'intType : 1 売上
		'intType :11 売上_前年度
		'intType : 2 客数
		'intType :12 客数_前年度
		'intType : 3 予算

		Dim intIndex As Integer
		Dim intVal As Integer

		With gFrm集計明細
			Select Case intType

				Case 1                       '売上
					intVal = .gudtOutTable_1.Rows.Count
					For intIndex = 0 To intVal - 1
						Call subRowUriage_Syori(1, .gudtOutTable_1.Rows(intIndex))
					Next

				Case 2                       '客数
					intVal = .gudtOutTable_1.Rows.Count
					For intIndex = 0 To intVal - 1
						Call subRowKyaku_Syori(2, .gudtOutTable_1.Rows(intIndex))
					Next

				Case 3                       '予算
					intVal = .gudtOutTable_1.Rows.Count
					For intIndex = 0 To intVal - 1
						Call subRowYosan_Syori(3, .gudtOutTable_1.Rows(intIndex))
					Next
				Case 11                       '売上_前年度
					intVal = .gudtOutTable_1.Rows.Count
					For intIndex = 0 To intVal - 1
						Call subRowUriage_Syori(11, .gudtOutTable_1.Rows(intIndex))
					Next

				Case 12                       '客数_前年度
					intVal = .gudtOutTable_1.Rows.Count
					For intIndex = 0 To intVal - 1
						Call subRowKyaku_Syori(12, .gudtOutTable_1.Rows(intIndex))
					Next

			End Select
		End With
	End Sub

	''' <summary>
	''' Loads one sales result row into gItemData and adds it to the individual-store row, the 99999
	''' total row, or both, as the two store checkboxes decide.
	''' </summary>
	Private Sub subRowUriage_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)
		Dim dtTemp As Date
		Dim objkey(2) As Object
		Dim Row As DataRow

		With gItemData
			.intTenpo = CInt(dROW("GTENPO"))
			.intBumon = CInt(dROW("GBUMON"))
			.intDate = CInt(dROW("GDATE"))

			' Prior-year dates move forward one year to match this year's key, e.g. 20230315
			' becomes 20240315.
			If intTYpe = 11 Then
				dtTemp = CDate(Format(.intDate, "0000/00/00"))
				.intDate = CInt(Format(dtTemp.AddYears(1), "yyyyMMdd"))
			End If

			.decKosu = CDec(dROW("URIALL_KOSU"))
			.decUrkei = CDec(dROW("URIALL_URKEI"))
			.decDkei = CDec(dROW("URIALL_DKEI"))
			.decSori = CDec(dROW("URIALL_SORI"))
		End With

		If gblnItemTenpo Then
			objkey(0) = gItemData.intTenpo
			objkey(1) = gItemData.intBumon
			objkey(2) = gItemData.intDate

			' Rows.Find uses the primary key TENPO, BUMON, DATE set in subMainDataTable_Set, so
			' the object array must list the values in that order.
			Row = gdtbMain.Rows.Find(objkey)
			If Row Is Nothing Then
				' If the key is not found, the whole date block for that store and department is
				' created and the lookup repeated. A date outside that block still finds nothing,
				' and the value is not added anywhere.
				Call SubMain_Date_set(gItemData.intTenpo, gItemData.intBumon)
				Row = gdtbMain.Rows.Find(objkey)
				If Row Is Nothing Then
				Else
					Call subMain_Update(intTYpe, Row)
				End If
			Else
				Call subMain_Update(intTYpe, Row)
			End If
		End If
		'全店データ集計
		If gblnAllTenpo Then
			' The total row reuses gItemData with the store replaced by 99999, which is why the
			' individual-store branch has to run first.
			gItemData.intTenpo = 99999
			objkey(0) = gItemData.intTenpo
			objkey(1) = gItemData.intBumon
			objkey(2) = gItemData.intDate
			Row = gdtbMain.Rows.Find(objkey)
			If Row Is Nothing Then

				'タイトルＭａｉｎにない行は日付行を作成してから集計する
				Call SubMain_Date_set(gItemData.intTenpo, gItemData.intBumon)
				Row = gdtbMain.Rows.Find(objkey)
				If Row Is Nothing Then
				Else
					Call subMain_Update(intTYpe, Row)
				End If
			Else
				Call subMain_Update(intTYpe, Row)
			End If
		End If
	End Sub

	''' <summary>
	''' Same merge as for sales but carrying only the customer count; type 12 moves the date forward
	''' one year first.
	''' </summary>
	Private Sub subRowKyaku_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)
		Dim dtTemp As Date
		Dim objkey(2) As Object
		Dim Row As DataRow

		With gItemData
			.intTenpo = CInt(dROW("GTENPO"))
			.intBumon = CInt(dROW("GBUMON"))
			.intDate = CInt(dROW("GDATE"))

			If intTYpe = 12 Then
				dtTemp = CDate(Format(.intDate, "0000/00/00"))
				.intDate = CInt(Format(dtTemp.AddYears(1), "yyyyMMdd"))
			End If

			.decKyaku = CDec(dROW("KYAKU_KSUU"))
		End With

		If gblnItemTenpo Then
			objkey(0) = gItemData.intTenpo
			objkey(1) = gItemData.intBumon
			objkey(2) = gItemData.intDate

			Row = gdtbMain.Rows.Find(objkey)
			If Row Is Nothing Then
				Call SubMain_Date_set(gItemData.intTenpo, gItemData.intBumon)
				Row = gdtbMain.Rows.Find(objkey)
				If Row Is Nothing Then
				Else
					Call subMain_Update(intTYpe, Row)
				End If
			Else
				Call subMain_Update(intTYpe, Row)
			End If
		End If

		If gblnAllTenpo Then
			gItemData.intTenpo = 99999
			objkey(0) = gItemData.intTenpo
			objkey(1) = gItemData.intBumon
			objkey(2) = gItemData.intDate
			Row = gdtbMain.Rows.Find(objkey)
			If Row Is Nothing Then
				'タイトルＭａｉｎにない行は日付行を作成してから集計する
				Call SubMain_Date_set(gItemData.intTenpo, gItemData.intBumon)
				Row = gdtbMain.Rows.Find(objkey)
				If Row Is Nothing Then
				Else
					Call subMain_Update(intTYpe, Row)
				End If
			Else
				Call subMain_Update(intTYpe, Row)
			End If
		End If
	End Sub

	''' <summary>
	''' Same merge for budget amounts; budget has no prior-year pass, so dates are used unchanged.
	''' </summary>
	Private Sub subRowYosan_Syori(ByVal intTYpe As Integer, ByVal dROW As DataRow)
		Dim objkey(2) As Object
		Dim Row As DataRow

		With gItemData
			.intTenpo = CInt(dROW("GTENPO"))
			.intBumon = CInt(dROW("GBUMON"))
			.intDate = CInt(dROW("GDATE"))
			.decY_Urkei = CDec(dROW("YOS_B_URKEI"))
			.decY_Sori = CDec(dROW("YOS_B_SORI"))
		End With

		If gblnItemTenpo Then
			objkey(0) = gItemData.intTenpo
			objkey(1) = gItemData.intBumon
			objkey(2) = gItemData.intDate

			Row = gdtbMain.Rows.Find(objkey)
			If Row Is Nothing Then
				Call SubMain_Date_set(gItemData.intTenpo, gItemData.intBumon)
				Row = gdtbMain.Rows.Find(objkey)
				If Row Is Nothing Then
				Else
					Call subMain_Update(intTYpe, Row)
				End If
			Else
				Call subMain_Update(intTYpe, Row)
			End If
		End If

		If gblnAllTenpo Then
			gItemData.intTenpo = 99999
			objkey(0) = gItemData.intTenpo
			objkey(1) = gItemData.intBumon
			objkey(2) = gItemData.intDate
			Row = gdtbMain.Rows.Find(objkey)
			If Row Is Nothing Then
				'タイトルＭａｉｎにない行は日付行を作成してから集計する
				Call SubMain_Date_set(gItemData.intTenpo, gItemData.intBumon)
				Row = gdtbMain.Rows.Find(objkey)
				If Row Is Nothing Then
				Else
					Call subMain_Update(intTYpe, Row)
				End If
			Else
				Call subMain_Update(intTYpe, Row)
			End If
		End If
	End Sub

	''' <summary>
	''' Adds rather than assigns, so several result rows with the same key accumulate. Every column
	''' starts at 0 from its DefaultValue, so CDec never meets a null on a new row.
	''' </summary>
	Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow)

		Select Case intType
			Case 1
				rowFind("D_KOSU") = CDec(rowFind("D_KOSU")) + gItemData.decKosu
				rowFind("D_DKEI") = CDec(rowFind("D_DKEI")) + gItemData.decDkei
				rowFind("D_URKEI") = CDec(rowFind("D_URKEI")) + gItemData.decUrkei
				rowFind("D_SORI") = CDec(rowFind("D_SORI")) + gItemData.decSori
			Case 2
				rowFind("D_KYAKU") = CDec(rowFind("D_KYAKU")) + gItemData.decKyaku
			Case 3
				rowFind("D_YOSAN_URKEI") = CDec(rowFind("D_YOSAN_URKEI")) + gItemData.decY_Urkei
				rowFind("D_YOSAN_SORI") = CDec(rowFind("D_YOSAN_SORI")) + gItemData.decY_Sori
			Case 11
				rowFind("ZD_KOSU") = CDec(rowFind("ZD_KOSU")) + gItemData.decKosu
				rowFind("ZD_DKEI") = CDec(rowFind("ZD_DKEI")) + gItemData.decDkei
				rowFind("ZD_URKEI") = CDec(rowFind("ZD_URKEI")) + gItemData.decUrkei
				rowFind("ZD_SORI") = CDec(rowFind("ZD_SORI")) + gItemData.decSori
			Case 12
				rowFind("ZD_KYAKU") = CDec(rowFind("ZD_KYAKU")) + gItemData.decKyaku
		End Select

	End Sub

	''' <summary>
	''' Turns daily values into month-to-date totals. Rows are walked in table order, the
	''' accumulators reset when the store or department changes, and each row receives the running
	''' sum. This needs each pair's rows to be contiguous and in date order, which holds because
	''' SubMain_Date_set adds a pair's dates as one ascending block and this runs before the sort.
	''' </summary>
	Private Sub SubMain_Month_Set()
		Dim ROW As DataRow
		Dim intRow_Count As Integer
		Dim intI As Integer
		Dim lngkey_Now As Long
		Dim lngkey_Bak As Long
		'累計取得
		intRow_Count = gdtbMain.Rows.Count - 1
		lngkey_Now = 0
		lngkey_Bak = 0

		Call SubItemData_Reset()
		For intI = 0 To intRow_Count
			ROW = gdtbMain.Rows(intI)
			' Composite key of store times 100000 plus department; e.g. store 12 and department
			' 305 give 1200305.
			lngkey_Now = (CLng(ROW("TENPO")) * 100000) + CLng(ROW("BUMON"))

			If Not (lngkey_Now = lngkey_Bak) Then
				Call SubItemData_Reset()
			End If
			' Accumulates first and then adds the totals into the row, so day n gets the sum of
			' days 1 to n; e.g. daily sales of 100, 200 and 50 give M_URKEI of 100, 300 and 350.
			Call SubDateData_To_ItemData(ROW)
			Call SubItemDate_To_MonthData(ROW)
			lngkey_Bak = lngkey_Now
		Next intI

	End Sub

	''' <summary>
	''' Clears every accumulator in gItemData: current-year, prior-year and budget.
	''' </summary>
	Private Sub SubItemData_Reset()

		gItemData.decKosu = 0
		gItemData.decKyaku = 0
		gItemData.decDkei = 0
		gItemData.decUrkei = 0
		gItemData.decSori = 0

		gItemData.decZKosu = 0
		gItemData.decZKyaku = 0
		gItemData.decZDkei = 0
		gItemData.decZUrkei = 0
		gItemData.decZSori = 0

		gItemData.decY_Urkei = 0
		gItemData.decY_Sori = 0

	End Sub

	Private Sub SubDateData_To_ItemData(ByVal ROW As DataRow)

		gItemData.decKosu = gItemData.decKosu + CDec(ROW("D_KOSU"))
		gItemData.decDkei = gItemData.decDkei + CDec(ROW("D_DKEI"))
		gItemData.decUrkei = gItemData.decUrkei + CDec(ROW("D_URKEI"))
		gItemData.decSori = gItemData.decSori + CDec(ROW("D_SORI"))
		gItemData.decKyaku = gItemData.decKyaku + CDec(ROW("D_KYAKU"))
		gItemData.decY_Urkei = gItemData.decY_Urkei + CDec(ROW("D_YOSAN_URKEI"))
		gItemData.decY_Sori = gItemData.decY_Sori + CDec(ROW("D_YOSAN_SORI"))

		gItemData.decZKosu = gItemData.decZKosu + CDec(ROW("ZD_KOSU"))
		gItemData.decZDkei = gItemData.decZDkei + CDec(ROW("ZD_DKEI"))
		gItemData.decZUrkei = gItemData.decZUrkei + CDec(ROW("ZD_URKEI"))
		gItemData.decZSori = gItemData.decZSori + CDec(ROW("ZD_SORI"))
		gItemData.decZKyaku = gItemData.decZKyaku + CDec(ROW("ZD_KYAKU"))


	End Sub

	''' <summary>
	''' Adds rather than assigns; the M_ and ZM_ columns are still 0 here because gdtbMain is
	''' cleared before each run.
	''' </summary>
	Private Sub SubItemDate_To_MonthData(ByVal ROW As DataRow)

		ROW("M_KOSU") = CDec(ROW("M_KOSU")) + gItemData.decKosu
		ROW("M_DKEI") = CDec(ROW("M_DKEI")) + gItemData.decDkei
		ROW("M_URKEI") = CDec(ROW("M_URKEI")) + gItemData.decUrkei
		ROW("M_SORI") = CDec(ROW("M_SORI")) + gItemData.decSori
		ROW("M_KYAKU") = CDec(ROW("M_KYAKU")) + gItemData.decKyaku
		ROW("M_YOSAN_URKEI") = CDec(ROW("M_YOSAN_URKEI")) + gItemData.decY_Urkei
		ROW("M_YOSAN_SORI") = CDec(ROW("M_YOSAN_SORI")) + gItemData.decY_Sori

		ROW("ZM_KOSU") = CDec(ROW("ZM_KOSU")) + gItemData.decZKosu
		ROW("ZM_DKEI") = CDec(ROW("ZM_DKEI")) + gItemData.decZDkei
		ROW("ZM_URKEI") = CDec(ROW("ZM_URKEI")) + gItemData.decZUrkei
		ROW("ZM_SORI") = CDec(ROW("ZM_SORI")) + gItemData.decZSori
		ROW("ZM_KYAKU") = CDec(ROW("ZM_KYAKU")) + gItemData.decZKyaku

	End Sub
#End Region

	''' <summary>
	''' Defines gdtbMain: the key columns, weekday and weather text, then decimal columns for the
	''' day (D_), month-to-date (M_), prior-year day (ZD_) and prior-year month-to-date (ZM_). Each
	''' numeric column defaults to 0, so additions work on new rows. Adding these columns a second
	''' time to the same table would fail on duplicate names.
	''' </summary>
	Private Sub subMainDataTable_Set()
		Dim column(2) As DataColumn			'主キー項目ﾊﾟｯｸ
		gdtbMain.Clear()

		'主キー項目の設定
		column(0) = gdtbMain.Columns.Add("TENPO", GetType(Integer))
		column(1) = gdtbMain.Columns.Add("BUMON", GetType(Integer))
		column(2) = gdtbMain.Columns.Add("DATE", GetType(Integer))

		'キー項目のデフォルトを設定します(Nullでキーにするため)
		gdtbMain.Columns("TENPO").DefaultValue = 0
		gdtbMain.Columns("BUMON").DefaultValue = 0
		gdtbMain.Columns("DATE").DefaultValue = 0
		'Primary Key 設定
		gdtbMain.PrimaryKey = column

		gdtbMain.Columns.Add("YOUBI", GetType(String))
		gdtbMain.Columns("YOUBI").DefaultValue = ""
		gdtbMain.Columns.Add("TENKI", GetType(String))
		gdtbMain.Columns("TENKI").DefaultValue = ""

		gdtbMain.Columns.Add("D_KOSU", GetType(Decimal))
		gdtbMain.Columns("D_KOSU").DefaultValue = 0
		gdtbMain.Columns.Add("D_KYAKU", GetType(Decimal))
		gdtbMain.Columns("D_KYAKU").DefaultValue = 0

		gdtbMain.Columns.Add("D_URKEI", GetType(Decimal))
		gdtbMain.Columns("D_URKEI").DefaultValue = 0
		gdtbMain.Columns.Add("D_DKEI", GetType(Decimal))
		gdtbMain.Columns("D_DKEI").DefaultValue = 0
		gdtbMain.Columns.Add("D_SORI", GetType(Decimal))
		gdtbMain.Columns("D_SORI").DefaultValue = 0

		gdtbMain.Columns.Add("D_YOSAN_URKEI", GetType(Decimal))
		gdtbMain.Columns("D_YOSAN_URKEI").DefaultValue = 0
		gdtbMain.Columns.Add("D_YOSAN_SORI", GetType(Decimal))
		gdtbMain.Columns("D_YOSAN_SORI").DefaultValue = 0

		gdtbMain.Columns.Add("M_KOSU", GetType(Decimal))
		gdtbMain.Columns("M_KOSU").DefaultValue = 0
		gdtbMain.Columns.Add("M_KYAKU", GetType(Decimal))
		gdtbMain.Columns("M_KYAKU").DefaultValue = 0


		gdtbMain.Columns.Add("M_URKEI", GetType(Decimal))
		gdtbMain.Columns("M_URKEI").DefaultValue = 0
		gdtbMain.Columns.Add("M_DKEI", GetType(Decimal))
		gdtbMain.Columns("M_DKEI").DefaultValue = 0
		gdtbMain.Columns.Add("M_SORI", GetType(Decimal))
		gdtbMain.Columns("M_SORI").DefaultValue = 0

		gdtbMain.Columns.Add("M_YOSAN_URKEI", GetType(Decimal))
		gdtbMain.Columns("M_YOSAN_URKEI").DefaultValue = 0
		gdtbMain.Columns.Add("M_YOSAN_SORI", GetType(Decimal))
		gdtbMain.Columns("M_YOSAN_SORI").DefaultValue = 0
		'
		gdtbMain.Columns.Add("ZD_KOSU", GetType(Decimal))
		gdtbMain.Columns("ZD_KOSU").DefaultValue = 0
		gdtbMain.Columns.Add("ZD_KYAKU", GetType(Decimal))
		gdtbMain.Columns("ZD_KYAKU").DefaultValue = 0
		gdtbMain.Columns.Add("ZD_URKEI", GetType(Decimal))
		gdtbMain.Columns("ZD_URKEI").DefaultValue = 0
		gdtbMain.Columns.Add("ZD_DKEI", GetType(Decimal))
		gdtbMain.Columns("ZD_DKEI").DefaultValue = 0
		gdtbMain.Columns.Add("ZD_SORI", GetType(Decimal))
		gdtbMain.Columns("ZD_SORI").DefaultValue = 0

		gdtbMain.Columns.Add("ZM_KOSU", GetType(Decimal))
		gdtbMain.Columns("ZM_KOSU").DefaultValue = 0
		gdtbMain.Columns.Add("ZM_KYAKU", GetType(Decimal))
		gdtbMain.Columns("ZM_KYAKU").DefaultValue = 0
		gdtbMain.Columns.Add("ZM_URKEI", GetType(Decimal))
		gdtbMain.Columns("ZM_URKEI").DefaultValue = 0
		gdtbMain.Columns.Add("ZM_DKEI", GetType(Decimal))
		gdtbMain.Columns("ZM_DKEI").DefaultValue = 0
		gdtbMain.Columns.Add("ZM_SORI", GetType(Decimal))
		gdtbMain.Columns("ZM_SORI").DefaultValue = 0

	End Sub

#Region "プリント範囲_Out"
	'******************************************************************************************************
	'	Pt.gFrmプリント範囲_Out()
	'	[機能]	プリント処理
	'	[戻値]	
	'	[機能説明]	プリント範囲
	'	[備考]
	'******************************************************************************************************
	Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

		' Handles the key code e from the dialog: 17 settings, 1 exit, 5 display, 6 immediate
		' print, 7 PDF, 8 CSV; other codes do nothing. The output keys first check for input
		' errors and then rebuild gdtbMain.
		Dim mFrmRptPrint As New mFrmRptPrint                                '帳票プリントフォーム
		Dim mInt印字フラグ As Integer
		Dim mFrmMT2106_設定 As FrmMT2106_設定                                          'セッティングフォーム

		With gFrmプリント範囲
			' The progress bar is reset to a maximum of 20 at 0, and the message line is cleared.
			.CntFP.mcntFPintPbar(0) = 20
			.CntFP.mcntFPintPbar(1) = 0
			.CntFP.cntsubFP_Disp(6)

			.CntFP.mcntFPstrMsg = ""
			.CntFP.cntsubFP_Disp(5)

			' The period flag is fixed at 3, the only case the data, CSV title and CSV line
			' builders handle.
			gintRbnFlag2 = 3    '月次

			Select Case e

				Case 17 ' 設定フォーム

					mFrmMT2106_設定 = New FrmMT2106_設定()
					mFrmMT2106_設定.ShowDialog()                                '設定パラメータの場合
					mFrmMT2106_設定.Dispose()
					mFrmMT2106_設定 = Nothing
					.CntFP.cntsubFP_Disp(1)

				Case 1

					' The operator code chosen in the dialog is copied to the global first, so
					' FormClosed writes it back to the settings.
					glngIni担当者 = .glngIni担当者
					.Close()
					Me.Close()

				Case 5  '表示

					If fnc実行条件チェック() = True Then
						If Fncデータ取得実行() = True Then
							' gintPrintType is set before the report form opens: 1 here, 2 for F6
							' and 3 for F7.
							gintPrintType = 1
							mFrmRptPrint.ShowDialog()
							mFrmRptPrint.Dispose()
							mFrmRptPrint = Nothing
						End If
					End If

				Case 6  '即印字

					If fnc実行条件チェック() = True Then
						If Fncデータ取得実行() = True Then

							gintPrintType = 2

							With gobjCommDB
								If .FncGET_MSG(24, 24) Then            'データを取得中です
									gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
								End If
							End With
							gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
							gFrmプリント範囲.CntFP.Refresh()

							mFrmRptPrint.ShowDialog()
							mFrmRptPrint.Dispose()
							mFrmRptPrint = Nothing

							With gobjCommDB
								If .FncGET_MSG(25, 25) Then            'データを取得しました
									gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
								End If
							End With
							gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
						End If
					End If

				Case 7  'ＰＤＦ書出し

					If fnc実行条件チェック() = True Then
						If Fncデータ取得実行() = True Then
							'------------------------------------------------------
							'ＰＤＦデータ作成
							'------------------------------------------------------
							With gobjCommDB
								If .FncGET_MSG(28, 28) Then            'PDFファイルを作成しています
									gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
								End If
							End With
							gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

							' The report form opens only when the file step returned 0; a cancel
							' or error has already shown its own message.
							mInt印字フラグ = subPDFFile_Out()

							If mInt印字フラグ = 0 Then

								gintPrintType = 3
								mFrmRptPrint.ShowDialog()
								mFrmRptPrint.Dispose()
								mFrmRptPrint = Nothing

							End If

						Else

							With gobjCommDB
								gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
							End With
							.CntFP.cntsubFP_Disp(5)

						End If
					End If  'If fnc実行条件チェック() = True Then

				Case 8  'ＣＳＶ書出し

					If fnc実行条件チェック() = True Then
						If Fncデータ取得実行() = True Then
							' The CSV routine shows its own result, and the message line is
							' cleared afterwards.
							subＣＳＶ書出処理()
							.CntFP.mcntFPstrMsg = ""
							.CntFP.cntsubFP_Disp(5)
						End If
					End If

				Case Else
			End Select

		End With

		e = 0
	End Sub

	'*************************************************************
	'	Function Pt.fnc実行条件チェック()
	'	[機能]	データ取得実行時の必須入力項目チェック
	'	[戻値]	True:エラーなし False:エラーあり
	'	[機能説明]	必須項目のチェックを行う
	'	[備考]
	'*************************************************************
	Private Function fnc実行条件チェック() As Boolean

		' Returns False and shows message 17 when the dialog has flagged an input error in
		' mblnERR_On; nothing else is checked here.
		fnc実行条件チェック = True

		With gFrmプリント範囲
			If .mblnERR_On = True Then
				With gobjCommDB
					If .FncGET_MSG(17, 17) Then            'エラーがあります
						gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
					End If
				End With
				.CntFP.cntsubFP_Disp(5)
				fnc実行条件チェック = False
			End If
		End With

	End Function
#End Region

#Region "集計条件_共通項目作成処理"

	'================================================================================
	'	Sub sub集計明細_共通項目作成()
	'	[機能]	集計装置へ渡すパラメータを定義する 項目パラメータ
	'	[戻値]	
	'	[機能説明]	
	'	[備考]	
	'================================================================================
	Private Sub sub集計明細_共通項目作成()

		' Turns the dialog's filter boxes into gPara基本 conditions on gFrm集計明細. For an enabled
		' item, a range covering everything (From 0 and To at or above the item's top value) sets
		' no condition. Otherwise a From–To pair is set, or From alone for both ends when the
		' text-conversion flag is not 1. Flags 10 and 11 use the multi-select lists instead.
		With gFrm集計明細

			' Optimizer hint text handed to the aggregator in slot 4 of gParaヒント for its query.
			.gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "

			'作成条件
			'データ名 店舗コード :gudt項目Data(1)									'1
			'１店舗指定 	gudt項目Data(1).mintFlag = 1
			'複数店舗指定  gudt項目Data(1).mintFlag = 10
			'店舗自由選択  gudt項目Data(1).mintFlag = 11

			If gudt項目Data(1).mintFlag <> 0 Then
				' With all stores as the target, the dialog decides the store condition. A fixed
				' processing store always limits the query to that one store, e.g. store 3 gives
				' From 3 and To 3.
				If gintIni処理店舗 = 99999 Then                                         '処理対象が全店の場合
					If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then      '店舗選択としている場合
						Call sub店舗_範囲_To_集計()
					Else                                                                '複数選択モード以外の場合
						' From 0 with To at or above 99999 means every store, so the store
						' condition is switched off.
						If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
							.gPara基本(3).blnWhereFlag = False                              '条件なしとする事で全件処理を可とする
						Else
							.gPara基本(3).blnWhereFlag = True
							.gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
							.gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
						End If
					End If
				Else                                                                    '処理対象が全店以外の場合
					.gPara基本(3).blnWhereFlag = True
					.gPara基本(3).lngFrom = gintIni処理店舗
					.gPara基本(3).lngTo = gintIni処理店舗
				End If
			End If
			'------------------------------
			'大分類
			'------------------------------
			If gudt項目Data(4).mintFlag = 1 Then
				' Item slots and condition slots differ: items 4 and 5 map to 4 and 5, 12 to 9, 9
				' to 10, 11 to 11, 10 to 12, 13 to 19, 14 to 15, 15 to 20, 16 to 26, 17 to 27, 18
				' to 28 and 19 to 29.
				If CLng(gFrmプリント範囲.txt大分類From.Text) = 0 And CLng(gFrmプリント範囲.txt大分類To.Text) >= 9999 Then
				Else
					.gPara基本(4).blnWhereFlag = True
					If gudt項目Data(4).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
						.gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類To.Text)
					Else
						.gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txt大分類From.Text)
						.gPara基本(4).lngTo = CLng(gFrmプリント範囲.txt大分類From.Text)
					End If
				End If
			End If
			'------------------------------
			'分類
			'------------------------------
			If gudt項目Data(5).mintFlag = 1 Then
				If CLng(gFrmプリント範囲.txt分類From.Text) = 0 And CLng(gFrmプリント範囲.txt分類To.Text) >= 9999 Then
				Else
					.gPara基本(5).blnWhereFlag = True
					If gudt項目Data(5).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
						.gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類To.Text)
					Else
						.gPara基本(5).lngFrom = CLng(gFrmプリント範囲.txt分類From.Text)
						.gPara基本(5).lngTo = CLng(gFrmプリント範囲.txt分類From.Text)
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 部門 	gudt項目Data(6)										'6
			If gudt項目Data(6).mintFlag <> 0 Then
				If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then      '併合条件
					Call sub部門_範囲_To_集計()
				Else
					If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then
					Else
						.gPara基本(6).blnWhereFlag = True
						If gudt項目Data(6).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
							.gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
							.gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
						Else
							.gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
							.gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
						End If
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 仕入先 	gudt項目Data(7)										'7
			If gudt項目Data(7).mintFlag <> 0 Then
				If gudt項目Data(7).mintFlag = 10 Or gudt項目Data(7).mintFlag = 11 Then      '併合条件
					Call sub仕入先_範囲_To_集計()
				Else
					If CLng(gFrmプリント範囲.txt仕入先From.Text) = 0 And CLng(gFrmプリント範囲.txt仕入先To.Text) >= 999999 Then
					Else
						.gPara基本(7).blnWhereFlag = True
						If gudt項目Data(7).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
							.gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
							.gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先To.Text)
						Else
							.gPara基本(7).lngFrom = CLng(gFrmプリント範囲.txt仕入先From.Text)
							.gPara基本(7).lngTo = CLng(gFrmプリント範囲.txt仕入先From.Text)
						End If
					End If
				End If
			End If
			'------------------------------------------------------
			'作成条件 メーカー 	gudt項目Data(8)										'8
			If gudt項目Data(8).mintFlag <> 0 Then
				If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then      '併合条件
					Call subメーカー_範囲_To_集計()
				Else
					If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then
					Else
						.gPara基本(8).blnWhereFlag = True
						If gudt項目Data(8).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
							.gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
							.gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーTo.Text)
						Else
							.gPara基本(8).lngFrom = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
							.gPara基本(8).lngTo = CLng(gFrmプリント範囲.txtメーカーFrom.Text)
						End If
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 クラス 	  gudt項目Data(12)
			If gudt項目Data(12).mintFlag = 1 Then
				If CLng(gFrmプリント範囲.txtクラスFrom.Text) = 0 And CLng(gFrmプリント範囲.txtクラスTo.Text) >= 9999 Then
				Else
					.gPara基本(9).blnWhereFlag = True
					If gudt項目Data(12).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
						.gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスTo.Text)
					Else
						.gPara基本(9).lngFrom = CLng(gFrmプリント範囲.txtクラスFrom.Text)
						.gPara基本(9).lngTo = CLng(gFrmプリント範囲.txtクラスFrom.Text)
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 商品 	gudt項目Data(9)										 '9
			If gudt項目Data(9).mintFlag <> 0 Then
				If CLng(gFrmプリント範囲.txt商品From.Text) = 0 And CLng(gFrmプリント範囲.txt商品To.Text) >= 9999999999999 Then
				Else
					.gPara基本(10).blnWhereFlag = True
					If gudt項目Data(9).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
						.gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品To.Text)
					Else
						.gPara基本(10).lngFrom = CLng(gFrmプリント範囲.txt商品From.Text)
						.gPara基本(10).lngTo = CLng(gFrmプリント範囲.txt商品From.Text)
					End If
				End If
			End If

			'------------------------------
			'担当者
			'------------------------------
			If gudt項目Data(11).mintFlag = 1 Then
				If CLng(gFrmプリント範囲.txt担当者From.Text) = 0 And CLng(gFrmプリント範囲.txt担当者To.Text) >= 9999999999999 Then
				Else
					.gPara基本(11).blnWhereFlag = True
					If gudt項目Data(11).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
						.gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者To.Text)
					Else
						.gPara基本(11).lngFrom = CLng(gFrmプリント範囲.txt担当者From.Text)
						.gPara基本(11).lngTo = CLng(gFrmプリント範囲.txt担当者From.Text)
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 得意先 	gudt項目Data(10)										'10
			If gudt項目Data(10).mintFlag = 1 Then
				If CLng(gFrmプリント範囲.txt得意先From.Text) = 0 And CLng(gFrmプリント範囲.txt得意先To.Text) >= 9999999999999 Then
				Else
					.gPara基本(12).blnWhereFlag = True
					If gudt項目Data(10).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
						.gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先To.Text)
					Else
						.gPara基本(12).lngFrom = CLng(gFrmプリント範囲.txt得意先From.Text)
						.gPara基本(12).lngTo = CLng(gFrmプリント範囲.txt得意先From.Text)
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 委託  gudt項目Data(13)											'19
			If gudt項目Data(13).mintFlag = 1 Then
				' For this item only a To of exactly 999999999 counts as the full range, while the
				' other items accept any value at or above their top.
				If CLng(gFrmプリント範囲.txt委託From.Text) = 0 And CLng(gFrmプリント範囲.txt委託To.Text) = 999999999 Then
				Else
					.gPara基本(19).blnWhereFlag = True
					If gudt項目Data(13).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
						.gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託To.Text)
					Else
						.gPara基本(19).lngFrom = CLng(gFrmプリント範囲.txt委託From.Text)
						.gPara基本(19).lngTo = CLng(gFrmプリント範囲.txt委託From.Text)
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 レポート
			If gudt項目Data(14).mintFlag = 1 Then
				If CLng(gFrmプリント範囲.txtレポートFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレポートTo.Text) >= 9999 Then
				Else
					.gPara基本(15).blnWhereFlag = True
					If gudt項目Data(14).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
						.gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートTo.Text)
					Else
						.gPara基本(15).lngFrom = CLng(gFrmプリント範囲.txtレポートFrom.Text)
						.gPara基本(15).lngTo = CLng(gFrmプリント範囲.txtレポートFrom.Text)
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 レジ
			If gudt項目Data(15).mintFlag = 1 Then
				If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
				Else
					.gPara基本(20).blnWhereFlag = True
					If gudt項目Data(15).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
						.gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
					Else
						.gPara基本(20).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
						.gPara基本(20).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 品番
			If gudt項目Data(16).mintFlag = 1 Then
				' 品番 is compared as text: an empty From with a To sorting at or after the all-z
				' bound means no condition. Otherwise the bounds go to gstrHINBANFrom and
				' gstrHINBANTo instead of lngFrom and lngTo.
				If gFrmプリント範囲.txt品番From.Text.Trim = "" And gFrmプリント範囲.txt品番to.Text >= "zzzzzzzzzzzzzzz" Then
				Else
					.gPara基本(26).blnWhereFlag = True
					If gudt項目Data(16).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
						.gstrHINBANTo = gFrmプリント範囲.txt品番to.Text
					Else
						.gstrHINBANFrom = gFrmプリント範囲.txt品番From.Text
						.gstrHINBANTo = gFrmプリント範囲.txt品番From.Text
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 カラー
			If gudt項目Data(17).mintFlag = 1 Then
				If CLng(gFrmプリント範囲.txtカラーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtカラーTo.Text) >= 999 Then
				Else
					.gPara基本(27).blnWhereFlag = True
					If gudt項目Data(17).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
						.gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーTo.Text)
					Else
						.gPara基本(27).lngFrom = CLng(gFrmプリント範囲.txtカラーFrom.Text)
						.gPara基本(27).lngTo = CLng(gFrmプリント範囲.txtカラーFrom.Text)
					End If
				End If
			End If

			'------------------------------------------------------
			'作成条件 サイズ
			If gudt項目Data(18).mintFlag = 1 Then
				If CLng(gFrmプリント範囲.txtサイズFrom.Text) = 0 And CLng(gFrmプリント範囲.txtサイズTo.Text) >= 999 Then
				Else
					.gPara基本(28).blnWhereFlag = True
					If gudt項目Data(18).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
						.gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
						.gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズTo.Text)
					Else
						.gPara基本(28).lngFrom = CLng(gFrmプリント範囲.txtサイズFrom.Text)
						.gPara基本(28).lngTo = CLng(gFrmプリント範囲.txtサイズFrom.Text)
					End If
				End If
			End If
			'------------------------------------------------------
			'作成条件 季節 	gudt項目Data(19)										'19
			If gudt項目Data(19).mintFlag <> 0 Then
				If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then      '併合条件
					Call sub季節_範囲_To_集計()
				Else
					If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then
					Else
						.gPara基本(29).blnWhereFlag = True
						If gudt項目Data(19).mintToTxtFlag = 1 Then               'テキストコントロール変換フラグ
							.gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
							.gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
						Else
							.gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
							.gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
						End If
					End If
				End If
			End If


		End With

	End Sub
#End Region

#Region "条件_店舗 範囲_To_集計"

	'=======================================================================================================================
	'
	' Sub Pt.sub店舗_範囲_To_集計
	'	[機能]	店舗範囲から集計項目を作成する
	'	[戻値]	
	'	[機能]	
	'	[備考]	
	'=======================================================================================================================
	Private Sub sub店舗_範囲_To_集計()

		' Copies the store codes ticked in the store selection form into the aggregator's compact
		' list and turns on its multi-select flag. E.g. ticks at positions 0, 2 and 5 give three
		' codes at 0–2 and mintTENPO_Free_MAX of 3.
		Dim intMax As Integer                                           '店舗情報最大件数
		Dim intI As Integer                                                 'データ行数
		Dim intBufIndex代入 As Integer
		intMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max
		'サブルーチンパラメータセット

		With gFrm集計明細
			intBufIndex代入 = -1                 'データ行数
			.gPara基本(3).blnWhereFlag = True  'WHERE条件フラグ
			' ReDim to -1 gives an empty array, so no codes from an earlier run remain; the array
			' then grows by one for each ticked entry.
			ReDim .mudtTENPO_SET(-1)         '店舗複数指定用配列を初期化
			.mintTENPO_Free_MAX = 0         '複数指定最大数指定
			.mblnTenpoFree = True         '複数指定フラグ

			For intI = 0 To intMax - 1                                              'データ数分処理する
				If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then       '集計範囲データ保持部--
					intBufIndex代入 = intBufIndex代入 + 1                   '集計FRAME用にARRAY番号を再設定する
					.mintTENPO_Free_MAX = intBufIndex代入 + 1  '複数指定最大数をセット
					ReDim Preserve .mudtTENPO_SET(intBufIndex代入)            'サイズを再設定する
					.mudtTENPO_SET(intBufIndex代入) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd
				End If
			Next
		End With

	End Sub
#End Region

#Region "条件_部門 範囲_To_集計"

	'=======================================================================================================================
	'
	' Sub Pt.sub部門_範囲_To_集計
	'	[機能]	部門範囲から集計項目を作成する
	'	[戻値]	
	'	[機能]	
	'	[備考]	
	'=======================================================================================================================
	Private Sub sub部門_範囲_To_集計()

		' Same compaction for departments: ticked codes go, in order, to mudtBUMON_SET, and
		' mintBUMON_Free_MAX holds their count.
		Dim intMax As Integer                                           '部門情報最大件数
		Dim intI As Integer                                                 'データ行数
		Dim intBufIndex代入 As Integer

		intMax = gFrmプリント範囲.gFrm部門選択.mintBumon_Max
		'サブルーチンパラメータセット

		With gFrm集計明細
			intBufIndex代入 = -1                 'データ行数
			.gPara基本(6).blnWhereFlag = True  'WHERE条件フラグ
			ReDim .mudtBUMON_SET(-1)         '部門複数指定用配列を初期化
			.mintBUMON_Free_MAX = 0         '複数指定最大数指定
			.mblnBumonFree = True         '複数指定フラグ

			For intI = 0 To intMax - 1                                              'データ数分処理する
				If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True Then       '集計範囲データ保持部--
					intBufIndex代入 = intBufIndex代入 + 1                   '集計FRAME用にARRAY番号を再設定する
					.mintBUMON_Free_MAX = intBufIndex代入 + 1  '複数指定最大数をセット
					ReDim Preserve .mudtBUMON_SET(intBufIndex代入)            'サイズを再設定する
					.mudtBUMON_SET(intBufIndex代入) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd
				End If
			Next
		End With

	End Sub
#End Region

#Region "条件_仕入先 範囲_To_集計"

	'=======================================================================================================================
	'
	' Sub Pt.sub仕入先_範囲_To_集計
	'	[機能]	仕入先範囲から集計項目を作成する
	'	[戻値]	
	'	[機能]	
	'	[備考]	
	'=======================================================================================================================
	Private Sub sub仕入先_範囲_To_集計()

		' Same compaction for suppliers, into mudtSIIRE_SET, with the count in mintSIIRE_Free_MAX.
		Dim intMax As Integer                                           '仕入先情報最大件数
		Dim intI As Integer                                                 'データ行数
		Dim intBufIndex代入 As Integer

		intMax = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max                      '設定データ数を取得する
		'サブルーチンパラメータセット

		With gFrm集計明細
			intBufIndex代入 = -1                         'データ行数
			.gPara基本(7).blnWhereFlag = True         'WHERE条件フラグ
			ReDim .mudtSIIRE_SET(-1)                 '仕入先複数指定用配列を初期化
			.mintSIIRE_Free_MAX = 0                 '複数指定最大数指定
			.mblnSiireFree = True                   '複数指定フラグ

			For intI = 0 To intMax - 1                                              'データ数分処理する
				If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).blnSEL = True Then      '集計範囲データ保持部--
					intBufIndex代入 = intBufIndex代入 + 1                   '集計FRAME用にARRAY番号を再設定する
					.mintSIIRE_Free_MAX = intBufIndex代入 + 1     '複数指定最大数をセット
					ReDim Preserve .mudtSIIRE_SET(intBufIndex代入)           'サイズを再設定する
					.mudtSIIRE_SET(intBufIndex代入) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(intI).intCd
				End If
			Next
		End With

	End Sub
#End Region

#Region "条件_メーカー 範囲_To_集計"

	'=======================================================================================================================
	'
	' Sub Pt.subメーカー_範囲_To_集計
	'	[機能]	メーカー範囲から集計項目を作成する
	'	[戻値]	
	'	[機能]	
	'	[備考]	
	'=======================================================================================================================
	Private Sub subメーカー_範囲_To_集計()

		' Same compaction for makers, into mudtMAKER_SET, with the count in mintMAKER_Free_MAX.
		Dim intMax As Integer                                           'メーカー情報最大件数
		Dim intI As Integer                                                 'データ行数
		Dim intBufIndex代入 As Integer

		intMax = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max
		'サブルーチンパラメータセット

		With gFrm集計明細
			intBufIndex代入 = -1                 'データ行数
			.gPara基本(8).blnWhereFlag = True  'WHERE条件フラグ
			ReDim .mudtMAKER_SET(-1)         'メーカー複数指定用配列を初期化
			.mintMAKER_Free_MAX = 0         '複数指定最大数指定
			.mblnMakerFree = True         '複数指定フラグ

			For intI = 0 To intMax - 1                                              'データ数分処理する
				If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).blnSEL = True Then       '集計範囲データ保持部--
					intBufIndex代入 = intBufIndex代入 + 1                   '集計FRAME用にARRAY番号を再設定する
					.mintMAKER_Free_MAX = intBufIndex代入 + 1  '複数指定最大数をセット
					ReDim Preserve .mudtMAKER_SET(intBufIndex代入)             'サイズを再設定する
					.mudtMAKER_SET(intBufIndex代入) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(intI).intCd
				End If
			Next
		End With

	End Sub
#End Region

#Region "条件_季節 範囲_To_集計"

	'=======================================================================================================================
	'
	' Sub Pt.sub季節_範囲_To_集計
	'	[機能]	季節範囲から集計項目を作成する
	'	[戻値]	
	'	[機能]	
	'	[備考]	
	'=======================================================================================================================
	Private Sub sub季節_範囲_To_集計()

		' Same compaction for seasons, into mudtKISETU_SET, with the count in mintKISETU_Free_MAX.
		Dim intMax As Integer                                           '季節情報最大件数
		Dim intI As Integer                                                 'データ行数
		Dim intBufIndex代入 As Integer

		intMax = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max                     '設定データ数を取得する
		'サブルーチンパラメータセット

		With gFrm集計明細
			intBufIndex代入 = -1                         'データ行数
			.gPara基本(29).blnWhereFlag = True         'WHERE条件フラグ
			ReDim .mudtKISETU_SET(-1)         '季節複数指定用配列を初期化
			.mintKISETU_Free_MAX = 0         '複数指定最大数指定
			.mblnKisetuFree = True         '複数指定フラグ

			For intI = 0 To intMax - 1                                              'データ数分処理する
				If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).blnSEL = True Then       '集計範囲データ保持部--
					intBufIndex代入 = intBufIndex代入 + 1                   '集計FRAME用にARRAY番号を再設定する
					.mintKISETU_Free_MAX = intBufIndex代入 + 1  '複数指定最大数をセット
					ReDim Preserve .mudtKISETU_SET(intBufIndex代入)             'サイズを再設定する
					.mudtKISETU_SET(intBufIndex代入) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(intI).intCd
				End If
			Next
		End With

	End Sub
#End Region

	'******************************************************************************************************
	'	Pt.subPDF書出処理()
	'	[機能]	PDFファイル出力処理
	'	[戻値]	
	'	[機能説明]	
	'	[備考]
	'******************************************************************************************************
	Private Function subPDFFile_Out() As Integer                        '0:書込OK 1:ファイル名が不正 2:キャンセル 9:重大なエラー
		' Lets the shared file routine choose the PDF target, starting in the PDF folder with a
		' name built like the CSV name but ending in ".PDF". It shows a message for the outcome
		' and returns the status, so the caller opens the report form only on 0.
		Dim intStatus As Integer   '戻り値

		gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
		gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
		gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
		gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
		gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

		Call gobjCommDB.pfcCSV_Write_Main()          'CSV書出(共通処理)

		intStatus = gobjCommDB.mintCSV_Write_Status           'ステータスコード取り込み

		' Messages differ from the CSV path: 29 on success, 22 for status 1, 23 for status 2 and
		' 20 otherwise.
		Select Case intStatus                               '0:OK 1:NG 2:キャンセル 9:重大なエラー
			Case 0
				With gobjCommDB
					If .FncGET_MSG(29, 29) Then            'ファイル書込完了です
						gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
					End If
				End With
				gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
			Case 1
				With gobjCommDB
					If .FncGET_MSG(22, 22) Then
						gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
					End If
					gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
				End With
			Case 2
				With gobjCommDB
					If .FncGET_MSG(23, 23) Then
						gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
					End If
					gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
				End With
			Case Else
				With gobjCommDB
					If .FncGET_MSG(20, 20) Then    '書込ができません
						gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
					End If
					gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
				End With
		End Select

		subPDFFile_Out = intStatus

	End Function

#Region "メインデータ取得"
	'*************************************************************
	' Pt.Fncデータ取得実行()
	'	[機能]	データ取得（月次売上処理ルーチン実行)
	'	[戻値]	True:実行 False:実行キャンセル
	'	[機能説明]	売上集計装置を起動し、データ取得
	'	[備考]	
	'*************************************************************

	Private Function Fncデータ取得実行() As Boolean

		' Rebuilds gdtbMain for the base date in txt日付From. It clears the tables, sets the date
		' manager, optionally creates date rows from the department master, runs the monthly
		' passes, adds month-to-date totals and sorts. Returns False on a cancel or when no rows
		' result.
		Fncデータ取得実行 = True

		Dim strSortText As String
		strSortText = "TENPO , BUMON , DATE  "

		With gFrmプリント範囲

			.CntFP.mcntFPintPbar(0) = 8
			.CntFP.mcntFPintPbar(1) = 1
			.CntFP.cntsubFP_Disp(6)

			With gobjCommDB                                     'データを取得中です
				If .FncGET_MSG(37, 37) Then
					gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
				End If
			End With
			gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

			' The two checkboxes decide whether the mergers fill individual-store rows, 99999
			' total rows, or both.
			gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked           '個別店集計
			gblnAllTenpo = gFrmプリント範囲.chk1_2.Checked            '全店集計
			gdtbMain.Clear()
			gdtbkyaku.Clear()
			gdtbTenpoTotal.Clear()

			gobj日付管理.mint週開始 = gintIni週開始曜日
			gobj日付管理.mint期首 = gint期首
			gobj日付管理.mint締日 = gint締日
			' Start and end both come from the base-date box with slashes removed, e.g. 2024/03/15
			' becomes 20240315; the range routines then set the start and end dates used by every
			' pass.
			gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")
			gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")
			gobj日付管理.Fnc日付範囲取得()
			gobj日付管理.Fnc年月範囲取得()

			mdecRec_Cnt = 0                                             'レコード件数を０初期化する
			gdtbBumon_Sub.Clear()

			gdtbMain.Clear()

			'データーテーブル基本データ読込
			'部門処理

			If gudt項目Data(0).mintFlag = 1 Then
				' A title flag of 1 creates date rows for every department in the store range, and
				' 2 also limits by the department range. Any other value creates none up front, so
				' only pairs present in the results get rows.
				gobjBumon.mintKaisya = gintIni会社
				' For a fixed processing store, the store From value serves as both ends of the
				' master read.
				If gintIni処理店舗 = 99999 Then
					Call gobjBumon.FncBUMON_DataTable_Get(gdtbBumon_Sub, gblnItemTenpo, gblnAllTenpo, _
					 CInt(.txt店舗From.Text), CInt(.txt店舗To.Text))  '部門マスタデーター読込み
				Else
					Call gobjBumon.FncBUMON_DataTable_Get(gdtbBumon_Sub, gblnItemTenpo, gblnAllTenpo, _
					 CInt(.txt店舗From.Text), CInt(.txt店舗From.Text))  '部門マスタデーター読込み
				End If

				Call subBumonSub_To_Main()
			End If
			If gudt項目Data(0).mintFlag = 2 Then
				gobjBumon.mintKaisya = gintIni会社
				If gintIni処理店舗 = 99999 Then
					Call gobjBumon.FncBUMON_DataTable_Get_A(gdtbBumon_Sub, gblnItemTenpo, gblnAllTenpo, _
					 CInt(.txt店舗From.Text), CInt(.txt店舗To.Text), CInt(.txt部門From.Text), CInt(.txt部門To.Text))  '部門マスタデーター読込み
				Else
					Call gobjBumon.FncBUMON_DataTable_Get_A(gdtbBumon_Sub, gblnItemTenpo, gblnAllTenpo, _
					 CInt(.txt店舗From.Text), CInt(.txt店舗From.Text), CInt(.txt部門From.Text), CInt(.txt部門To.Text))  '部門マスタデーター読込み
				End If
				Call subBumonSub_To_Main()
			End If


			Select Case gintRbnFlag2
				Case 3	'月次

					Fncデータ取得実行 = Fnc月次ﾃﾞｰﾀ取得()

			End Select

			' Month-to-date totals are computed before sorting, while each pair's rows are still
			' contiguous in insertion order.
			If Fncデータ取得実行 = True Then
				.CntFP.mcntFPintPbar(1) = 7
				.CntFP.cntsubFP_Disp(6)
				Call SubMain_Month_Set()           '月次累計
			End If

			If Fncデータ取得実行 Then
				Dim dtvTemp As DataView
				Dim dtbTemp As DataTable
				Dim drvTemp As DataRowView        'データ行のインスタンスを宣言

				.CntFP.mcntFPintPbar(1) = 8
				.CntFP.cntsubFP_Disp(6)
				' Sorts by copying rows in view order into a clone, which keeps the schema and
				' primary key, and then replacing gdtbMain with that clone. Total rows with store
				' 99999 therefore follow the individual stores.
				dtvTemp = gdtbMain.DefaultView
				dtbTemp = gdtbMain.Clone
				dtvTemp.Sort = strSortText
				'ビューの順番にデータテーブルへ行転送する
				For Each drvTemp In dtvTemp

					dtbTemp.ImportRow(drvTemp.Row)

				Next drvTemp

				gdtbMain.Clear()
				gdtbMain = dtbTemp

				'プリント範囲の件数表示
				gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
				gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

				'最終レコードを数える
				mdecRec_Cnt = gdtbMain.Rows.Count

				If mdecRec_Cnt = 0 Then
					With gobjCommDB
						If .FncGET_MSG(15, 15) Then
							MsgBox(.mstrMsg_1)
						End If
					End With
					If .txt店舗From.Enabled Then
						.txt店舗From.Focus()
					Else
						.txt日付From.Focus()
					End If
					.CntFP.mcntFPintPbar(1) = 0
					.CntFP.cntsubFP_Disp(6)
					Fncデータ取得実行 = False
				End If
			End If


		End With
	End Function

	''' <summary>
	''' Creates the date block in gdtbMain for each TENPO and BUMON pair read from the department
	''' master.
	''' </summary>
	Private Sub subBumonSub_To_Main()
		Dim intTenpo As Integer
		Dim intBumon As Integer
		Dim intRow_Count As Integer
		Dim intI As Integer
		Dim row As DataRow

		intRow_Count = gdtbBumon_Sub.Rows.Count - 1
		For intI = 0 To intRow_Count                'データ行数
			row = gdtbBumon_Sub.Rows(intI)           'データ行のインスタンスを宣言
			intTenpo = CInt(row("TENPO"))
			intBumon = CInt(row("BUMON"))
			SubMain_Date_set(intTenpo, intBumon)
		Next intI

	End Sub

	''' <summary>
	''' Adds one row per day from the range start through its end for one store and department,
	''' filling weekday and weather. At most 32 days are created (intI 0–31); e.g. 1 to 31 March
	''' gives 31 rows and the loop stops at 1 April.
	''' </summary>
	Private Sub SubMain_Date_set(ByVal intTenpo As Integer, ByVal intBumon As Integer)
		Dim ROW As DataRow
		Dim intDate As Integer  '基準日付
		Dim dtmStart As Date
		Dim dtmTemp As Date
		Dim dtmEnd As Date
		Dim intI As Integer

		dtmStart = CDate(Format(gobj日付管理.mintStart月日付, "0000/00/00"))
		dtmEnd = CDate(Format(gobj日付管理.mintEnd月日付, "0000/00/00"))
		For intI = 0 To 31
			' The date goes through yyyyMMdd and back, so the stored key and the date compared
			' with the end are the same day.
			intDate = CInt(Format(dtmStart.AddDays(intI), "yyyyMMdd"))
			dtmTemp = CDate(Format(intDate, "0000/00/00"))

			If dtmTemp > dtmEnd Then
				Exit For
			End If
			ROW = gdtbMain.NewRow

			ROW("TENPO") = intTenpo
			ROW("BUMON") = intBumon
			ROW("DATE") = intDate

			' The weekday label is the first character of the current culture's full weekday name
			' in brackets, e.g. (月) under a Japanese culture.
			ROW("YOUBI") = "(" & dtmTemp.ToString("dddd").Substring(0, 1) & ")"
			ROW("TENKI") = FncTenki_Get(intTenpo, intDate)
			' Rows.Add enforces the primary key on TENPO, BUMON and DATE.
			gdtbMain.Rows.Add(ROW)
		Next intI
	End Sub

#End Region

	''' <summary>
	''' Structure serialised to the definition file: each public string becomes one element, and
	''' each value is a comma-separated record that subXml_to_項目Data converts.
	''' </summary>
	Public Structure XmlData              '初期データ構造体

		Public Xml名称 As String
		Public Xmlタイトル As String
		Public Xml店舗 As String
		Public Xml年月 As String
		Public Xml日付 As String
		Public Xml大分類 As String
		Public Xml分類 As String
		Public Xml部門 As String
		Public Xml仕入先 As String
		Public Xmlメーカー As String
		Public Xml商品 As String
		Public Xml得意先 As String
		Public Xml担当者 As String
		Public Xmlクラス As String
		Public Xml委託 As String
		Public Xmlレポート As String
		Public Xmlレジ As String
		Public Xml品番 As String
		Public Xmlカラー As String
		Public Xmlサイズ As String
		Public Xml季節 As String
		Public Xml年月日 As String
		Public Xml年月日２ As String
		Public Xml年月日３ As String
		Public Xml年月日４ As String

		Public Xmlチェック1 As String
		Public Xmlチェック2 As String
		Public Xmlラジオ1 As String
		Public Xmlラジオ2 As String
		Public Xmlラジオ3 As String

		Public Xml帳票ヘッダーA As String
		Public Xml帳票ヘッダーB As String
		Public Xml帳票ヘッダーC As String
		Public Xml帳票ヘッダーD As String
		Public Xmlプリンター As String

	End Structure

End Class
