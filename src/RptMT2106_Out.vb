''' <summary>
''' Turns the shared gdtbMain table into an ActiveReports report with one detail row per store and
''' department, plus a header block listing the print-range criteria. DataInitialize registers the
''' bound fields, fills the criteria and column-heading labels through sub検索条件設定処理, and sets the
''' title, run stamps and progress-bar maximum. FetchData then hands the engine one gdtbMain row per
''' call, using sub月次ﾃﾞｰﾀ設定 for the figures. GrpHead_Format fills in store and department names and
''' restarts the row counter. Detail_Format uses that counter to shade alternate rows and works out
''' two ratio boxes from the text already printed. The row cursor mintI and the shading counter
''' mintDetailCnt are the state carried between these events.
''' </summary>
Public Class RptMT2106_Out
    ''' <summary>
    ''' Zero-based cursor into gdtbMain. FetchData reads the row at this index and then advances it,
    ''' so it must start at 0 for the first row to be printed.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Shading counter that Detail_Format tests for odd or even and then increments. GrpHead_Format
    ''' puts it back to 1 at each group start.
    ''' </summary>
    Private mintDetailCnt As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' This is read once, when the report object is built, so gdtbMain must already hold its rows
    ''' at that point. Rows added afterwards are never fetched, because FetchData stops at this
    ''' count.
    ''' </summary>
    Private mintDitailMax As Integer = gdtbMain.Rows.Count
    Private mintMaxPage As Integer                      'ページ数
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean                   '1行のみ印字
    Private mintTenpo As Integer


    ''' <summary>
    ''' Current gdtbMain row, kept as a field so that FetchData and sub月次ﾃﾞｰﾀ設定 work from the same
    ''' record.
    ''' </summary>
    Private Row As DataRow

    ''' <summary>
    ''' Runs once before any data is fetched. Every bound field must be added here, because
    ''' FetchData and sub月次ﾃﾞｰﾀ設定 assign values by field name and expect the fields to exist.
    ''' </summary>
    Private Sub RptMT2106_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        ''頁数制御
        '「Total」→「頁数」設定
        If gintIniTotalPage = 1 Then
            ' When the setting is 1, the current-page box and its label are hidden and the
            ' total-page label is moved left. The total box then counts over the whole report, so
            ' only the overall page total is shown.
            Label6.Left = 9.66
            txtTotalPage.SummaryRunning = DataDynamics.ActiveReports.SummaryRunning.All    'Control.SummaryRunningを格納
            txtPage.Visible = False
            Label5.Visible = False
        End If

        'フィールド追加
        sub検索条件設定処理()                           '条件設定
        ' These names must match the DataField of the report's text boxes. Each fetched record
        ' fills them, and Detail_Format later reads the formatted text of the D_ and M_ sales and
        ' profit boxes.
        Me.Fields.Add("PGMID")
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        Me.Fields.Add("TENPO_CD")
        Me.Fields.Add("BUMON_CD")
        Me.Fields.Add("TENPOBUMON_KEY")
        Me.Fields.Add("YYMM")
        Me.Fields.Add("YOUBI")
        Me.Fields.Add("TENKI")
        Me.Fields.Add("D_KOSU")
        Me.Fields.Add("D_KYAKU")
        Me.Fields.Add("D_UKEI")
        Me.Fields.Add("D_SORI")
        Me.Fields.Add("M_KOSU")
        Me.Fields.Add("M_KYAKU")
        Me.Fields.Add("M_UKEI")
        Me.Fields.Add("M_SORI")
        Me.Fields.Add("H_KOSU")
        Me.Fields.Add("H_KYAKU")
        Me.Fields.Add("H_UKEI")
        Me.Fields.Add("H_SORI")
        Me.Fields.Add("Y_UKEI")
        Me.Fields.Add("Y_SORI")


        ' Counters are reset at the start of each run. Each group header sets mintDetailCnt to 1
        ' again before any of its detail rows print.
        mintDetailCnt = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True                       '１行出力フラグ初期化

        ' The title is only set for selection 3. With any other value TITLE is never given a value
        ' in this class and SEQ/DATE are still set below.
        Select Case gintRbnFlag2            'ラジオボックス二番目タイトル
            Case 3                          '月
                '選択された年月を表示
                Me.Fields("TITLE").Value = gHeaderTitle & "(" & gFrmプリント範囲.txt年月From.Text.Trim & ")"
        End Select

        Me.Fields("PGMID").Value = gstrPGMID
        Me.Fields("VER").Value = gstrVER
        ' The sequence number is shown with no thousands separator, and 0 still prints as a single
        ' "0".
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The kanji and the spaces are literal characters of the format string, so the stamp
        ' prints the prefix followed by the current date and time at 24-hour precision.
        Me.Fields("DATE").Value = Format(Now(), "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Slot 0 of the progress bar holds the total row count. FetchData writes the current
        ' position into slot 1, so the bar goes from 0 up to this maximum.
        gcntFP.mcntFPintPbar(0) = mintDitailMax                     'プログレスバー
    End Sub


    ''' <summary>
    ''' Called by the engine once for each record. Setting EOF to True ends the detail band; leaving
    ''' it False tells the engine that the fields now hold a record to print.
    ''' </summary>
    Private Sub RptMT2106_Out_FetchData(ByVal sender As System.Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        '*****フィールドに値を代入*****
        If mintI > mintDitailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If

        Row = gdtbMain.Rows(mintI)

        ' Builds a single grouping key from store and department. For example, store 12 and
        ' department 345 give 12 * 10000 + 345 = 120345. Keys stay distinct as long as the
        ' department code is below 10000. Both columns must convert with CInt, so a null value
        ' would throw here.
        Me.Fields("TENPOBUMON_KEY").Value = CInt(Row.Item("TENPO")) * 10000 + CInt(Row.Item("BUMON"))
        Me.Fields("TENPO_CD").Value = Format(Row.Item("TENPO"), "####0")
        Me.Fields("BUMON_CD").Value = Format(Row.Item("BUMON"), "####0")
        ' Keeps the last four digits of DATE and prints them as two pairs. A value of 12345678
        ' gives 5678, which prints as "56/78". Values below 1000 are zero-padded, so 5 prints as
        ' "00/05".
        Me.Fields("YYMM").Value = Format(CInt(Row.Item("DATE")) Mod 10000, "00/00")
        Me.Fields("YOUBI").Value = CStr(Row.Item("YOUBI"))
        Me.Fields("TENKI").Value = CStr(Row.Item("TENKI"))


        ' The figure fields are only filled for selection 3. With any other selection the D_/M_
        ' boxes keep no value, and Detail_Format would then be converting empty text.
        Select Case gintRbnFlag2            'ラジオボックス二番目タイトル
            Case 3                          '月

                Call sub月次ﾃﾞｰﾀ設定(Row)       '帳票へ出力

        End Select

        ' The cursor must advance before returning, or the next FetchData call would fetch the
        ' same row again and the report would never reach EOF.
        mintI = mintI + 1           'インデックス＋１
        gcntFP.mcntFPintPbar(1) = mintI          'プログレスバー
        gcntFP.cntsubFP_Disp(6)                  'プログレスバー

        eArgs.EOF = False
    End Sub

    ''' <summary>
    ''' Runs once per printed detail row, after the fields are bound. It therefore reads the
    ''' formatted text boxes, not the gdtbMain row.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' The backslash splits the bookmark into a store level and a department level. The labels
        ' read here are the ones filled by the most recent GrpHead_Format.
        Detail.AddBookmark("(店舗：" & lblTenpoCD.Text & ")" & lblTenpoNM.Text & "\(部門 :" & lblbumonCD.Text & ")" & lblBumonNM.Text)

        ' Alternate rows are greyed. GrpHead_Format resets mintDetailCnt to 1, so the first row
        ' under each store and department header is always white and the second grey.
        If mintDetailCnt Mod 2 = 0 Then
            Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            Detail.BackColor = Nothing
        End If

        mintDetailCnt = mintDetailCnt + 1
        Dim H_KINGAKU As Decimal
        Dim M_KINGAKU As Decimal

        Dim RITSU As Decimal


        ' The text boxes hold strings formatted with "#,##0", for example "1,200". CDec reads the
        ' thousands separator back under the current culture, so the ratio is computed from the
        ' printed whole numbers.
        M_KINGAKU = CDec(txtD_UKEI.Text)
        H_KINGAKU = CDec(txtD_SORI.Text)
        ' A zero in either value blanks the box instead of showing 0.0% or dividing by zero. For
        ' example, daily sales 1,000 and profit 250 give 0.25, which prints as "25.0%". A negative
        ' profit prints as a negative percentage.
        If M_KINGAKU = 0 Or H_KINGAKU = 0 Then
            txtD_SRITU.Text = ""
        Else
            RITSU = H_KINGAKU / M_KINGAKU
            txtD_SRITU.Text = Format(RITSU, "#0.0%")
        End If

        ' The same calculation for the M_ sales and profit pair, written to txtH_SRITU. Its format
        ' has no leading "#", which makes no difference for values below 1000%.
        M_KINGAKU = CDec(txtM_UKEI.Text)
        H_KINGAKU = CDec(txtM_SORI.Text)

        If M_KINGAKU = 0 Or H_KINGAKU = 0 Then
            txtH_SRITU.Text = ""
        Else
            RITSU = H_KINGAKU / M_KINGAKU
            txtH_SRITU.Text = Format(RITSU, "0.0%")
        End If
    End Sub

    ''' <summary>
    ''' Runs when a new group header is printed, before its detail rows. The code labels are already
    ''' bound, so their text can be turned back into numbers for the name lookups.
    ''' </summary>
    Private Sub GrpHead_Format(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GrpHead.Format
        ' The label text converts to Integer implicitly. Code text that is not numeric would throw
        ' here.
        Dim intTenpo As Integer = lblTenpoCD.Text
        Dim intBumon As Integer = lblbumonCD.Text

        ' A store code of 99999 marks the all-store total row. The code is hidden and a fixed
        ' caption is shown in place of a looked-up store name.
        If intTenpo = 99999 Then
            lblTenpoCD.Visible = False
            lblTenpoNM.Text = "店舗合計"
        Else
            lblTenpoCD.Visible = True
            lblTenpoNM.Text = FncTenpo_Nm_Get(intTenpo)
        End If

        ' The department name is always looked up, including on the 99999 store-total group.
        lblBumonNM.Text = FncBumon_Nm_Get(intBumon)

        mintDetailCnt = 1
    End Sub

#Region "タイトル項目表示処理"

    ''' <summary>
    ''' Fills the criteria block (lbl1 to lbl10) from the print-range form, then the radio-selection
    ''' captions (lbl11 to lbl13) and the column headings from the global header arrays. It is
    ''' called from DataInitialize before any data is fetched.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        '*********** タイトル項目データＰ格納用テーブル ***********
        Dim dtbTitle As New DataTable              'タイトル項目データ格納用ＤＴＢ
        Dim dtbSORT As DataTable                　　 '印字順に並べ替え用ＤＴＢ

        '*********** タイトルテーブル設定処理 ***********
        Dim strSortText As String = " POSY "       '－－－－ソート設定 －－－－
        ' The table is given its five columns and their defaults before any row is added. intJ
        ' starts at -1, so after collection it equals the row count minus one, the last valid row
        ' index.
        Call subdtbTilet_New_Set(dtbTitle)         '－－－－ｖｖテーブルセット－－－－
        Dim intJ As Integer = -1
        Call Sub検索条件格納(dtbTitle, intJ)       '－－－－タイトル項目設定処理－－－－


        '印字順にＤＴＢ（イベントソート）
        Dim dtvSORT As DataView = dtbTitle.DefaultView
        dtbSORT = dtbTitle.Clone
        dtvSORT.Sort = strSortText
        Dim drvTgt As DataRowView
        For Each drvTgt In dtvSORT
            dtbSORT.ImportRow(drvTgt.Row)
        Next

        ' The original table is emptied, and from here dtbTitle points to the sorted copy. intJ
        ' still matches that copy's row count, because ImportRow copies every row.
        dtbTitle.Clear()
        dtbTitle = dtbSORT         'ソート後の物を使用する

        ' intJ serves as the last index. If no criterion qualified, it is -1 and no criteria label
        ' is touched.
        Call Sub検索条件設定(dtbTitle, intJ)       '－－－－項目表示処理－－－－

        dtbTitle = Nothing

        '************************
        '行間に一行追加（担当数）
        If gudtラジオボックス項目Data(2).mintFlag = 1 Then
            lbl11.Visible = True
            Select Case gintRbn2_Type           '二列目ラジオボタン選択
                Case 1      '担当数
                    lbl11.Text = gudtラジオボックス項目Data(2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(2).mstrchkNm1
                Case 2      '組数
                    lbl11.Text = gudtラジオボックス項目Data(2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(2).mstrchkNm2
                Case 3      '取扱者数
                    lbl11.Text = gudtラジオボックス項目Data(2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(2).mstrchkNm3
                Case 4      '客数
                    lbl11.Text = gudtラジオボックス項目Data(2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(2).mstrchkNm4
                Case 5      '月末上代
                    lbl11.Text = gudtラジオボックス項目Data(2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(2).mstrchkNm5
                Case 6      '有高上代
                    lbl11.Text = gudtラジオボックス項目Data(2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(2).mstrchkNm6
                Case 7      '委託売上額
                    lbl11.Text = gudtラジオボックス項目Data(2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(2).mstrchkNm7
                Case 8      '委託有高額
                    lbl11.Text = gudtラジオボックス項目Data(2).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(2).mstrchkNm8
            End Select
        End If


        '行間に一行追加（商品）1番目２列目
        If gudtラジオボックス項目Data(1).mintFlag = 1 Then
            lbl12.Visible = True
            Select Case gintRbn1_Type           '一列目ラジオボタン選択
                Case 1      '数量
                    lbl12.Text = gudtラジオボックス項目Data(1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(1).mstrchkNm1
                Case 2      '点数
                    lbl12.Text = gudtラジオボックス項目Data(1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(1).mstrchkNm2
                Case 3      '客数
                    lbl12.Text = gudtラジオボックス項目Data(1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(1).mstrchkNm3
                Case 4      '売上額
                    lbl12.Text = gudtラジオボックス項目Data(1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(1).mstrchkNm4
                Case 5      '有高数量
                    lbl12.Text = gudtラジオボックス項目Data(1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(1).mstrchkNm5
                Case 6      '有高点数
                    lbl12.Text = gudtラジオボックス項目Data(1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(1).mstrchkNm6
                Case 7      '委託売上数
                    lbl12.Text = gudtラジオボックス項目Data(1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(1).mstrchkNm7
                Case 8      '委託有高数
                    lbl12.Text = gudtラジオボックス項目Data(1).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(1).mstrchkNm8
            End Select
        End If

        '行間に一行追加（商品）2番目２列目
        If gudtラジオボックス項目Data(3).mintFlag = 1 Then
            lbl13.Visible = True
            Select Case gintRbn3_Type           '１番目の２列目ラジオボタン選択
                Case 1      '率
                    lbl13.Text = gudtラジオボックス項目Data(3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(3).mstrchkNm1
                Case 2      '対予算
                    lbl13.Text = gudtラジオボックス項目Data(3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(3).mstrchkNm2
                Case 3      '月間構成比
                    lbl13.Text = gudtラジオボックス項目Data(3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(3).mstrchkNm3
                Case 4      '累計構成比
                    lbl13.Text = gudtラジオボックス項目Data(3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(3).mstrchkNm4
                Case 5      '上代単価
                    lbl13.Text = gudtラジオボックス項目Data(3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(3).mstrchkNm5
                Case 6      '売価単価
                    lbl13.Text = gudtラジオボックス項目Data(3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(3).mstrchkNm6
                Case 7      '上代対売価率
                    lbl13.Text = gudtラジオボックス項目Data(3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(3).mstrchkNm7
                Case 8      '粗利額
                    lbl13.Text = gudtラジオボックス項目Data(3).mstrGbxNm & Space(2) & gudtラジオボックス項目Data(3).mstrchkNm8
            End Select
        End If


        '行間に一行追加（部門/売上）
        lblTenpo.Text = gudt帳票ヘッダー項目Data(1).mstrHeaderNm1 & " :"
        lblBumon.Text = gudt帳票ヘッダー項目Data(1).mstrHeaderNm2 & " : "
        '部門/売上ヘッダー
        txtH1.Text = gudt帳票ヘッダー項目Data(2).mstrHeaderNm1
        txtH2.Text = gudt帳票ヘッダー項目Data(2).mstrHeaderNm2
        txtH3.Text = gudt帳票ヘッダー項目Data(2).mstrHeaderNm3

        '行間に一行追加（月/～月）０１
        txtM01.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm1
        txtM02.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm2
        txtM03.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm3
        txtM04.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm4
        txtM05.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm5
        txtM06.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm6
        txtM07.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm7
        txtM08.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm8
        txtM09.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm9
        txtM10.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm10
        txtM11.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm11
        txtM12.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm12
        txtM13.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm13
        txtM14.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm14
        txtM15.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm15
        txtM16.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm16
        txtM17.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm17
        txtM18.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm18
        txtM19.Text = gudt帳票ヘッダー項目Data(3).mstrHeaderNm19
    End Sub

    ''' <summary>
    ''' Defines the title table used by both collection and display. The defaults matter: a row that
    ''' never sets TO or TOFLAG gets "" and 0, so CInt(TOFLAG) in Sub検索条件設定 succeeds and the "to"
    ''' part stays hidden.
    ''' </summary>
    Private Sub subdtbTilet_New_Set(ByRef dtbtitle As DataTable)

        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", GetType(String))
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        ' The column is named "To", but the code writes and reads it as "TO". DataTable column
        ' lookup falls back to a case-insensitive match when no exact name exists, so both refer
        ' to this column.
        dtbtitle.Columns.Add("To", GetType(String))
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))

        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Walks the 23 criterion slots of the print-range form in a fixed order. Each case appends at
    ''' most one row for a normal selection, and cases 1, 6, 7, 8 and 19 can add a "自由選択" row. intJ
    ''' goes up once for every row added, so it always stays at the last row index.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        Dim drTitleRow As DataRow

        Dim intI As Integer
        For intI = 1 To 23
            With gFrmプリント範囲
                Select Case intI
                    Case 1      '店舗

                        ' The store row is added when the slot is flagged or when the processing
                        ' store is a specific store, that is, not 99999. In the second case only
                        ' FROM is set and TOFLAG keeps its default 0, so a single store prints
                        ' without a range.
                        If .gudt項目Data(intI).mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                drTitleRow.Item("TO") = gFrmプリント範囲.txt店舗To.Text
                                drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                        ' Flags 10 and 11 add a row with a fixed "自由選択" caption, no range and
                        ' TOFLAG 0. This is tested independently of the flag-1 branch above.
                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = "自由選択"
                            drTitleRow.Item("TO") = ""
                            drTitleRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 2      '年月

                        ' The year-month row depends on whether the form's year-month label is
                        ' visible, not on the slot's flag. It always carries both ends of the
                        ' range.
                        If gFrmプリント範囲.lbl年月.Visible = True Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt年月From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt年月To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 3      '日付

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The end date is only recorded when the form shows its end box.
                            ' Otherwise TO and TOFLAG keep their defaults and the label line
                            ' prints a single date.
                            If gFrmプリント範囲.txt日付To.Visible = True Then
                                drTitleRow.Item("TO") = gFrmプリント範囲.txt日付To.Text
                                drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 4      '大分類

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt大分類To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 5      '分類

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt分類From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt分類To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 6      '部門

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt部門From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt部門To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = "自由選択"
                            drTitleRow.Item("TO") = ""
                            drTitleRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 7      '仕入先

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt仕入先To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = "自由選択"
                            drTitleRow.Item("TO") = ""
                            drTitleRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 8      'メーカー

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = "自由選択"
                            drTitleRow.Item("TO") = ""
                            drTitleRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 9      '商品

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt商品From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt商品To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 10     '得意先

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt得意先To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 11     '担当者

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt担当者To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 12     'クラス

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 13     '委託

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt委託From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt委託To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 14     'レポート

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 15     'レジ

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txtレジTo.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 16     '品番

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt品番From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt品番to.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 17     'カラー
                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 18     'サイズ

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 19     '季節

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt季節From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt季節To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                        If .gudt項目Data(intI).mintFlag = 10 Or .gudt項目Data(intI).mintFlag = 11 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = "自由選択"
                            drTitleRow.Item("TO") = ""
                            drTitleRow.Item("TOFLAG") = 0
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 20     '年月日

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt年月日To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 21     '年月日2

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt年月日２To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If
                    Case 22     '年月日3

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt年月日３To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                    Case 23     '年月日4

                        If .gudt項目Data(intI).mintFlag = 1 Then
                            intJ = intJ + 1
                            drTitleRow = dtbTitle.NewRow
                            drTitleRow.Item("POSY") = .gudt項目Data(intI).mintPosY
                            drTitleRow.Item("NAME") = Replace(.gudt項目Data(intI).mstrName, "*", "")
                            drTitleRow.Item("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            drTitleRow.Item("TO") = gFrmプリント範囲.txt年月日４To.Text
                            drTitleRow.Item("TOFLAG") = .gudt項目Data(intI).mintToTxtFlag
                            dtbTitle.Rows.Add(drTitleRow)
                        End If

                End Select
            End With
        Next

    End Sub

    ''' <summary>
    ''' Maps sorted row i to label group i+1 (lbl1 to lbl10). The name and "from" value are always
    ''' shown. The "から" label (Kara) and the "to" value appear only when TOFLAG is 1. intmax must
    ''' not be above the last row index, because Rows(intI) is read before the Case is chosen.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim drRow As DataRow
        Dim intI As Integer

        ' Indexes above 9 fall through the Select without effect, so at most ten criteria print.
        ' Any further rows in POSY order are dropped.
        For intI = 0 To intmax
            drRow = dtbTitle.Rows(intI)

            Select Case intI

                Case 0

                    ' CInt works here even for rows that never set TOFLAG, because the column
                    ' default is 0.
                    If CInt(drRow.Item("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = drRow.Item("TO")
                    End If
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = drRow.Item("NAME")
                    lbl1From.Text = drRow.Item("FROM")

                Case 1

                    If CInt(drRow.Item("TOFLAG")) = 1 Then

                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = drRow.Item("TO")
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = drRow.Item("NAME")
                    lbl2From.Text = drRow.Item("FROM")

                Case 2

                    If CInt(drRow.Item("TOFLAG")) = 1 Then

                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = drRow.Item("TO")
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = drRow.Item("NAME")
                    lbl3From.Text = drRow.Item("FROM")

                Case 3

                    If CInt(drRow.Item("TOFLAG")) = 1 Then

                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = drRow.Item("TO")
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = drRow.Item("NAME")
                    lbl4From.Text = drRow.Item("FROM")

                Case 4

                    If CInt(drRow.Item("TOFLAG")) = 1 Then

                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = drRow.Item("TO")
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = drRow.Item("NAME")
                    lbl5From.Text = drRow.Item("FROM")

                Case 5

                    If CInt(drRow.Item("TOFLAG")) = 1 Then

                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = drRow.Item("TO")
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = drRow.Item("NAME")
                    lbl6From.Text = drRow.Item("FROM")
                Case 6

                    If CInt(drRow.Item("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = drRow.Item("TO")
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = drRow.Item("NAME")
                    lbl7From.Text = drRow.Item("FROM")
                Case 7

                    If CInt(drRow.Item("TOFLAG")) = 1 Then

                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = drRow.Item("TO")
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = drRow.Item("NAME")
                    lbl8From.Text = drRow.Item("FROM")
                Case 8

                    If CInt(drRow.Item("TOFLAG")) = 1 Then

                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = drRow.Item("TO")
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = drRow.Item("NAME")
                    lbl9From.Text = drRow.Item("FROM")
                Case 9

                    If CInt(drRow.Item("TOFLAG")) = 1 Then

                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = drRow.Item("TO")
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = drRow.Item("NAME")
                    lbl10From.Text = drRow.Item("FROM")
            End Select
        Next
    End Sub

#End Region

    '//２－２月次ﾃﾞｰﾀ設定
    Public Sub sub月次ﾃﾞｰﾀ設定(ByVal ROW As System.Data.DataRow)

        ' D_ and M_ figures are converted to whole numbers with CInt and printed with thousands
        ' separators, so 1234567 becomes "1,234,567". CInt rounds fractional values and throws on
        ' a null or on a value outside the Integer range. The source columns use URKEI while the
        ' fields use UKEI.
        Me.Fields("D_KOSU").Value = Format(CInt(ROW.Item("D_KOSU")), "#,##0")          '組数
        Me.Fields("D_KYAKU").Value = Format(CInt(ROW.Item("D_KYAKU")), "#,##0")         '客数
        Me.Fields("D_UKEI").Value = Format(CInt(ROW.Item("D_URKEI")), "#,##0")   '売上
        Me.Fields("D_SORI").Value = Format(CInt(ROW.Item("D_SORI")), "#,##0")  '粗利

        Me.Fields("M_KOSU").Value = Format(CInt(ROW.Item("M_KOSU")), "#,##0")          '組数
        Me.Fields("M_KYAKU").Value = Format(CInt(ROW.Item("M_KYAKU")), "#,##0")         '客数
        Me.Fields("M_UKEI").Value = Format(CInt(ROW.Item("M_URKEI")), "#,##0")   '売上
        Me.Fields("M_SORI").Value = Format(CInt(ROW.Item("M_SORI")), "#,##0")  '粗利

        ' The H_ fields compare each M_ figure with its ZM_ counterpart. A zero on either side
        ' leaves the field blank. For example, M_KOSU 45 against ZM_KOSU 50 gives 0.9, which
        ' prints as "90.0%".
        If CInt(ROW.Item("M_KOSU")) = 0 Or CInt(ROW.Item("ZM_KOSU")) = 0 Then
            Me.Fields("H_KOSU").Value = ""
        Else
            Me.Fields("H_KOSU").Value = Format(CInt(ROW.Item("M_KOSU")) / CInt(ROW.Item("ZM_KOSU")), "#0.0%")
        End If

        If CInt(ROW.Item("M_KYAKU")) = 0 Or CInt(ROW.Item("ZM_KYAKU")) = 0 Then
            Me.Fields("H_KYAKU").Value = ""
        Else
            Me.Fields("H_KYAKU").Value = Format(CInt(ROW.Item("M_KYAKU")) / CInt(ROW.Item("ZM_KYAKU")), "#0.0%")
        End If

        If CInt(ROW.Item("M_URKEI")) = 0 Or CInt(ROW.Item("ZM_URKEI")) = 0 Then
            Me.Fields("H_UKEI").Value = ""
        Else

            Me.Fields("H_UKEI").Value = Format(CInt(ROW.Item("M_URKEI")) / CInt(ROW.Item("ZM_URKEI")), "#0.0%")
        End If

        If CInt(ROW.Item("M_SORI")) = 0 Or CInt(ROW.Item("ZM_SORI")) = 0 Then
            Me.Fields("H_SORI").Value = ""
        Else
            Me.Fields("H_SORI").Value = Format(CInt(ROW.Item("M_SORI")) / CInt(ROW.Item("ZM_SORI")), "#0.0%")
        End If

        ' The Y_ fields compare M_ sales and profit with the M_YOSAN_ amounts, with the same
        ' blank-on-zero rule. For example, sales of 1,200 against 1,000 give 1.2, which prints as
        ' "120.0%".
        If CInt(ROW.Item("M_URKEI")) = 0 Or CInt(ROW.Item("M_YOSAN_URKEI")) = 0 Then
            Me.Fields("Y_UKEI").Value = ""
        Else
            Me.Fields("Y_UKEI").Value = Format(CInt(ROW.Item("M_URKEI")) / CInt(ROW.Item("M_YOSAN_URKEI")), "#0.0%")
        End If

        If CInt(ROW.Item("M_SORI")) = 0 Or CInt(ROW.Item("M_YOSAN_SORI")) = 0 Then
            Me.Fields("Y_SORI").Value = ""
        Else
            Me.Fields("Y_SORI").Value = Format(CInt(ROW.Item("M_SORI")) / CInt(ROW.Item("M_YOSAN_SORI")), "#0.0%")
        End If

    End Sub


End Class
