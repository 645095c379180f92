Option Explicit On

Imports System.IO
Imports System.Text
Imports Xunit

'アイテム別ベスト品番一覧 (BestItemForm): 一覧、CSV、PDF と、一覧の元になる集計・条件・期間
Public Class BestItemTests

    '画面の条件を既定に戻す (東京の店舗、全アイテム、シーズン 0～9、ベスト／売上額、週、2026/12/01)
    Private Shared Sub sub条件()
        ' The period globals come first because the expected week 11/30–12/06 for 12/01 in the
        ' tests below depends on 締日 0 and week start 2 (Monday).
        gint締日 = 0
        gintIni週開始曜日 = 2
        ' Items 1 (stores) and 6 (アイテム) start at flag 10, where the selection lists set below
        ' decide the filter; tests switch them to 1 so the From/To boxes apply instead.
        gudt項目Data(1).mintFlag = 10
        gudt項目Data(6).mintFlag = 10
        gudt項目Data(3).mintFlag = 1 : gudt項目Data(3).mintToTxtFlag = 0
        gudt項目Data(16).mintToTxtFlag = 0
        gudt項目Data(19).mintFlag = 1 : gudt項目Data(19).mintToTxtFlag = 1
        With gFrmﾌﾟﾘﾝﾄ範囲
            ' Only group 1 stores are selected, matching the 東京 label below and the 事業部/店舗指定 :東京
            ' line the CSV test expects.
            For i As Integer = 0 To .gFrm店舗選択.mintTenpo_Max - 1
                .gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = (.gFrm店舗選択.mudtTENPO_SET(i).intGroup = 1)
            Next
            For i As Integer = 0 To .gFrm部門選択.mintBumon_Max - 1
                .gFrm部門選択.mudtBUMON_SET(i).blnBSEL = True
            Next
            .lbl店舗NmFrom.Text = "東京" : .lbl部門NmFrom.Text = "トップス,ボトムス"
            ' The ranges are opened wide so that only the selections and the date narrow the data
            ' unless a test overrides them.
            .txt店舗From.Text = "0" : .txt店舗To.Text = "99999"
            .txt部門From.Text = "0" : .txt部門To.Text = "9999"
            .txt季節From.Text = "0" : .txt季節To.Text = "9"
            .txt品番From.Text = "" : .txt品番To.Text = ""
            ' 0 means no rank cutoff, printed as 順位指定 :なし in the CSV; the first test sets 1 to
            ' keep only the top 品番 of each アイテム.
            .txtレポートFrom.Text = "0"
            .txt日付From.Text = "2026/12/01" : .txt日付To.Text = "2026/12/01"
            .txt年月日From.Text = "0000/00/00" : .txt年月日To.Text = "9999/99/99"
            ' The tests show rbn1_1 is ベスト (rbn1_2 ワースト), rbn3_1 is 売上額 (rbn3_2 売上数) and rbn2_2 is
            ' the week (rbn2_1 day, rbn2_3 month).
            .rbn1_1.Checked = True : .rbn3_1.Checked = True : .rbn2_2.Checked = True
        End With
    End Sub

    '条件を変えて BestItemForm を表示する (Shown の fnc明細集計 が一覧を作る)
    Private Shared Function fnc表示(Optional ByVal act As Action = Nothing) As BestItemForm
        ' Reset, the caller's change and construction run in that order inside one subUI call, so
        ' act sees fresh defaults and the form is built from the changed globals; frm is set only
        ' in the lambda, so returning it relies on subUI having run it before returning.
        Dim frm As BestItemForm = Nothing
        subUI(Sub()
                  sub条件()
                  If act IsNot Nothing Then act()
                  frm = New BestItemForm
                  subShow(frm)
              End Sub)
        Return frm
    End Function

    '表示した一覧の 品番 (並び順) を読んで画面を閉じる
    Private Shared Function fnc品番(Optional ByVal act As Action = Nothing) As String
        Dim frm As BestItemForm = fnc表示(act)
        ' Row order is the sort the form produced, which the ordering asserts compare.
        Dim str As String = String.Join(",", CType(fncField(frm, "mdtb明細"), DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("品番").ToString))
        ' Closing here makes the next call start from a new BestItemForm.
        subUI(Sub() frm.Close())
        Return str
    End Function

    'フッダーの文言
    Private Shared Function fncMsg(ByVal frm As BestItemForm) As String
        ' CntFP is a non-public instance property, so it is read by reflection; the check is on
        ' the stored mcntFPstrMsg string, not on what the panel shows.
        Return CType(frm.GetType.GetProperty("CntFP", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(frm), cntFkeyPanel.cntFkeyPanel).mcntFPstrMsg
    End Function

    Private Shared Function fnc行(ByVal dtb As DataTable, ByVal str品番 As String) As DataRow
        ' Indexing (0) throws when no row matches, which fails the test at this point.
        Return dtb.Select("品番 = '" & str品番 & "'")(0)
    End Function

    Private Shared Sub subEqual(ByVal dr As DataRow, ByVal strCols As String, ParamArray decVal() As Decimal)
        ' Columns and expected values pair by position, so decVal needs a value for each name;
        ' actual values are rounded to two places first, so 2000 / 3800 × 100 = 52.6315… matches
        ' 52.63.
        Dim strCol() As String = strCols.Split(","c)
        For i As Integer = 0 To strCol.Length - 1
            Assert.True(decVal(i) = Math.Round(CDec(dr(strCol(i))), 2), strCol(i) & ": " & dr(strCol(i)).ToString & " <> " & decVal(i))
        Next
    End Sub

    <Fact>
    Public Sub 一覧はアイテムごとに順位を付け指定順位で切りTTLは全品番()
        subStart()
        '週 (11/30～12/06)、ベスト／売上額、1 位まで
        Dim frm As BestItemForm = fnc表示(Sub() gFrmﾌﾟﾘﾝﾄ範囲.txtレポートFrom.Text = "1")
        Dim dtb明細 As DataTable = CType(fncField(frm, "mdtb明細"), DataTable)
        Dim dtb合計 As DataTable = CType(fncField(frm, "mdtb合計"), DataTable)
        ' With cutoff 1, B200 beats A100 in トップス on 売上額 (3800 against 2100 in the CSV test), so
        ' A100 drops out of 明細.
        Assert.Equal("トップス:B200:1,ボトムス:C300:1", String.Join(",", dtb明細.Rows.Cast(Of DataRow).Select(Function(r) r("ｱｲﾃﾑ").ToString & ":" & r("品番").ToString & ":" & r("順位").ToString)))
        ' The expected 粗利率 is 粗利高 / 実売 × 100 (2000 / 3800 → 52.63), and 回転日数 157.5 equals 在庫数 45 ×
        ' 7 days / 売数 2.
        subEqual(fnc行(dtb明細, "B200"), "上代,仕入数,売数,在庫数,返品数,下代率,在庫日数,ロス率,粗利率,仕入高,実売,粗利高,回転日数1,回転日数2,消化率",
                 2000, 0, 2, 45, 0, 45, 48, 5, 52.63D, 0, 3800, 2000, 157.5D, 157.5D, 4.26D)
        Assert.Equal("ブランドＢ", fnc行(dtb明細, "B200")("ﾌﾞﾗﾝﾄﾞ"))
        '合計は順位で切った A100 も含む (下代率は単価の和の比)
        subEqual(dtb合計.Rows(0), "仕入数,売数,在庫数,返品数,下代率,ロス率,粗利率,仕入高,実売,粗利高,回転日数1,回転日数2,消化率",
                 0, 5, 147, 0, 46.67D, 2.22D, 53.93D, 0, 8900, 4800, 186.67D, 257.25D, 3.61D)
        ' The totals checked above add all three rows: 在庫数 147 = 45 + 78 + 24 and 実売 8900 = 3800 +
        ' 2100 + 3000.
        Assert.Equal("トップス,ボトムス", dtb合計.Rows(0)("ｱｲﾃﾑ区分"))
        subUI(Sub() frm.Close())

        'ワースト／売上額は少ない順、売上数は 売数 の順
        Assert.Equal("A100,B200,C300", fnc品番(Sub() gFrmﾌﾟﾘﾝﾄ範囲.rbn1_2.Checked = True))
        ' Without this change B200 and A100 both sold 2 (see the CSV rows), so the count order
        ' would rest on a tie.
        subSQL("UPDATE uriage SET kosu = 3 WHERE cd = 4900000002011 AND udate = 20261201")
        Assert.Equal("B200,A100,C300", fnc品番(Sub() gFrmﾌﾟﾘﾝﾄ範囲.rbn3_2.Checked = True))

        '範囲にデータがなければメッセージ 15 を出して閉じる
        Dim lstMsg As List(Of String) = Nothing
        ' Armed before the form is shown because the message comes up while it opens; lstMsg is
        ' checked only after fnc表示 returns.
        subUI(Sub() lstMsg = fncCloseMsgBox())
        frm = fnc表示(Sub() gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text = "2025/01/01")
        Assert.Equal({"OK確認"}, lstMsg)
        Assert.Equal("該当するデータがありません。", gobjCommDB.mstrMsg_1)
        ' The form has closed itself by the time fnc表示 returns.
        Assert.False(frm.Visible)
    End Sub

    <Fact>
    Public Sub 集計は日付と店舗とSKUで分け在庫を期間末まで繰り越す()
        subStart()
        '月次 (締日 0: 11/01～11/30)
        Dim frm As BestItemForm = fnc表示(Sub()
                                               gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text = "2026/11/15"
                                               gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True
                                           End Sub)
        Assert.Equal(20261101L, gFrm集計明細.gPara基本(1).lngFrom)
        Assert.Equal(20261130L, gFrm集計明細.gPara基本(1).lngTo)
        Dim dtb As DataTable = gFrm集計明細.gudtOutTable_1
        ' Sums one column over every row of one store for SKU 4900000001001, whatever the date, so
        ' per-day rows add up to the month.
        Dim fnc和 = Function(intTenpo As Integer, strCol As String) dtb.Select("GTENPO = " & intTenpo & " AND GSYOHN = 4900000001001").Sum(Function(r) CDec(r(strCol)))
        '渋谷店の A100 レッド: 11/02 仕入 10、11/05・11/18 売上、11/20 移動出 2 は日ごとの行
        Assert.Equal("20261102,20261105,20261118,20261120", String.Join(",", dtb.Select("GTENPO = 11 AND GSYOHN = 4900000001001", "GDATE").Select(Function(r) r("GDATE").ToString)))
        ' The sums fit stock movement in TOT1_KOSU: 仕入 10 − sold 3 − moved out 2 = 5.
        Assert.Equal(5D, fnc和(11, "TOT1_KOSU"))
        Assert.Equal(10D, fnc和(11, "TOT2_KOSU"))
        Assert.Equal(3D, fnc和(11, "TOT3_KOSU"))
        Assert.Equal(100D, fnc和(11, "URI_N_UNEBIK"))
        '本部の在庫は期首在庫として開始日の行に載る、新宿店は返品を引いた仕入
        Assert.Equal("20261101:30", String.Join(",", dtb.Select("GTENPO = 1 AND GSYOHN = 4900000001001").Select(Function(r) r("GDATE").ToString & ":" & CDec(r("TOT1_KOSU")).ToString("0"))))
        Assert.Equal(6D, fnc和(12, "TOT2_KOSU"))
        Assert.Equal(2D, fnc和(12, "SIR_H_KOSU"))
        '品番に畳むと色・店舗・日付の和 (在庫は 11/30 の在庫、月の日数 30 で回転日数)
        subEqual(fnc行(CType(fncField(frm, "mdtb明細"), DataTable), "A100"), "仕入数,返品数,仕入高,売数,在庫数,在庫日数,回転日数2",
                 27, 2, 27000, 6, 81, 46, 405)
        ' In the 品番 check above, 回転日数2 405 is 在庫数 81 × 30 / 売数 6, and 仕入高 27000 is 27 × A100's 上代
        ' 1000 in the CSV test.
        subUI(Sub() frm.Close())

        '日次: 12/02 だけ (前日までの増減が期首在庫、ロス -1 を含む)
        frm = fnc表示(Sub()
                        gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text = "2026/12/02"
                        gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True
                    End Sub)
        Assert.Equal(20261202L, gFrm集計明細.gPara基本(1).lngFrom)
        Assert.Equal(20261202L, gFrm集計明細.gPara基本(1).lngTo)
        subEqual(fnc行(CType(fncField(frm, "mdtb明細"), DataTable), "A100"), "売数,在庫数", -1, 78)
        subUI(Sub() frm.Close())
    End Sub

    <Fact>
    Public Sub 週と締日の月の範囲()
        subStart()
        Dim frm As BestItemForm
        '週の開始曜日 (2: 月曜 → 11/30～12/06、1: 日曜 → 11/29～12/05)
        For Each i As Integer() In {New Integer() {2, 20261130, 20261206}, New Integer() {1, 20261129, 20261205}}
            Dim int週 As Integer = i(0)
            frm = fnc表示(Sub() gintIni週開始曜日 = int週)
            Assert.Equal(CLng(i(1)), gFrm集計明細.gPara基本(1).lngFrom)
            Assert.Equal(CLng(i(2)), gFrm集計明細.gPara基本(1).lngTo)
            subUI(Sub() frm.Close())
        Next
        '締日 20: 12/01 を含む期間は 11/21～12/20、締日 0 は暦月
        For Each i As Integer() In {New Integer() {20, 20261121, 20261220}, New Integer() {0, 20261201, 20261231}}
            Dim int締 As Integer = i(0)
            frm = fnc表示(Sub()
                            gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True
                            gint締日 = int締
                        End Sub)
            Assert.Equal(CLng(i(1)), gFrm集計明細.gPara基本(1).lngFrom)
            Assert.Equal(CLng(i(2)), gFrm集計明細.gPara基本(1).lngTo)
            subUI(Sub() frm.Close())
        Next
    End Sub

    <Fact>
    Public Sub 店舗_アイテム_品番_シーズン_最初仕入日で絞る()
        subStart()
        '店舗の範囲 (Flag 1) と店舗の選択
        Assert.Equal("D400", fnc品番(Sub()
                                        gudt項目Data(1).mintFlag = 1
                                        gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text = "21" : gFrmﾌﾟﾘﾝﾄ範囲.txt店舗To.Text = "21"
                                    End Sub))
        ' Under the default flag 10 the selection list applies instead; selecting only store 13
        ' leaves A100.
        Assert.Equal("A100", fnc品番(Sub()
                                        For i As Integer = 0 To gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max - 1
                                            gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = (gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(i).intCd = 13)
                                        Next
                                    End Sub))
        'アイテムの選択と範囲
        Assert.Equal("C300", fnc品番(Sub() gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(0).blnBSEL = False))
        ' Clearing the first アイテム above left only the ボトムス 品番 C300; here flag 1 with 部門 10–10
        ' keeps the two トップス 品番 in best order.
        Assert.Equal("B200,A100", fnc品番(Sub()
                                             gudt項目Data(6).mintFlag = 1
                                             gFrmﾌﾟﾘﾝﾄ範囲.txt部門From.Text = "10" : gFrmﾌﾟﾘﾝﾄ範囲.txt部門To.Text = "10"
                                         End Sub))
        '品番、シーズン (梅田店を含めて 1 のみ)、最初仕入日
        Assert.Equal("B200", fnc品番(Sub() gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text = "B200"))
        ' Flag 1 widens the stores to the full 0–99999 range beyond the 東京 selection before season
        ' 1 is applied.
        Assert.Equal("D400", fnc品番(Sub()
                                        gudt項目Data(1).mintFlag = 1
                                        gFrmﾌﾟﾘﾝﾄ範囲.txt季節From.Text = "1" : gFrmﾌﾟﾘﾝﾄ範囲.txt季節To.Text = "1"
                                    End Sub))
        ' This replaces the default 0000/00/00–9999/99/99 first-purchase range.
        Assert.Equal("B200", fnc品番(Sub()
                                        gFrmﾌﾟﾘﾝﾄ範囲.txt年月日From.Text = "2026/10/10" : gFrmﾌﾟﾘﾝﾄ範囲.txt年月日To.Text = "2026/10/31"
                                    End Sub))
    End Sub

    '保存ダイアログ (clsCommDB が SaveFileDialog で出す) に答える: strFile が Nothing なら取消
    Private Shared Sub sub保存ダイアログ(ByVal strFile As String)
        ' The dialog is modal and opened inside the F8 handler, so a WinForms timer started
        ' beforehand answers it: its Tick runs in the dialog's message loop every 50 ms until a
        ' matching button shows.
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' Each open form's whole control tree is flattened by the
                                 ' recursive subAdd; the button is matched by English caption with
                                 ' the & accelerator removed.
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                     Dim lst As New List(Of Control)
                                     Dim subAdd As Action(Of Control) = Sub(c)
                                                                            lst.Add(c)
                                                                            For Each cc As Control In c.Controls : subAdd(cc) : Next
                                                                        End Sub
                                     subAdd(frm)
                                     Dim btn As Button = lst.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = If(strFile Is Nothing, "Cancel", "Save"))
                                     If btn Is Nothing OrElse Not frm.Visible Then Continue For
                                     ' Stopping first keeps a later tick from answering another
                                     ' dialog; the file name goes into the combo box whose text
                                     ' ends in .csv.
                                     tmr.Stop()
                                     If strFile IsNot Nothing Then lst.OfType(Of ComboBox).First(Function(c) c.Text.EndsWith(".csv")).Text = strFile
                                     btn.PerformClick()
                                     Return
                                 Next
                             End Sub
        tmr.Start()
    End Sub

    <Fact>
    Public Sub F8でCSVを書き出しフォルダーを覚え取消はメッセージ21()
        subStart()
        ' A unique temp folder per run lets the remembered folder be compared exactly.
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "sk5006-bestitem-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strDir)
        Dim strFile As String = Path.Combine(strDir, "best.csv")
        Dim frm As BestItemForm = fnc表示()
        ' Calls the private KeyDown handler by name with a made-up KeyEventArgs instead of sending
        ' real keys.
        Dim subKey = Sub(k As Keys) subUI(Sub() fncCall(frm, "BestItemForm_KeyDown", frm, New KeyEventArgs(k)))
        subUI(Sub() sub保存ダイアログ(strFile))
        subKey(Keys.F8)
        ' The written name may carry an added .CSV, so whichever path exists is read, as
        ' Shift_JIS.
        Dim strLine() As String = File.ReadAllLines(strFile & If(File.Exists(strFile), "", ".CSV"), Encoding.GetEncoding("Shift_JIS"))
        Assert.Equal("アイテム別ベスト品番一覧(SK5006)", strLine(0))
        Assert.Equal("事業部/店舗指定 :東京", strLine(2))
        Assert.Equal("シーズン指定 :0,表示順指定 :ベスト／売上額,売上期間指定 :週,順位指定 :なし", strLine(3))
        Assert.StartsWith("ＴＴＬ,アイテム区分,,,,,仕入数,売数,在庫数", strLine(5))
        ' Same totals as the first test; the アイテム区分 shows ､ where the data table holds a comma.
        Assert.Equal(",トップス､ボトムス,,,,,0,5,147,0,46.67,,2.22,53.93,0,8900,4800,186.67,257.25,3.61", strLine(6))
        ' Detail rows follow the caption row, blanks dropped, in 明細 order: by アイテム, then rank.
        Dim intCap As Integer = Array.FindIndex(strLine, Function(s) s.StartsWith("順位,アイテム,ブランド,品番"))
        Assert.Equal({"1,トップス,ブランドＢ,B200,シャツＢ,2000,0,2,45,0,45.00,48,5.00,52.63,0,3800,2000,157.50,157.50,4.26,",
                      "2,トップス,ブランドＡ,A100,ニットＡ,1000,0,2,78,0,40.00,62,0.00,61.90,0,2100,1300,273.00,546.00,2.50,",
                      "1,ボトムス,ブランドＡ,C300,パンツＣ,3000,0,1,24,0,50.00,31,0.00,50.00,0,3000,1500,168.00,168.00,4.00,"},
                     strLine.Skip(intCap + 1).Where(Function(s) s <> "").ToArray)
        ' The folder of the chosen file is what gets remembered.
        Assert.Equal(strDir, gstrIniCSV_WRITE_PATHLast)
        Assert.Equal("ＣＳＶファイルの書出しが終了しました。", fncMsg(frm))

        '保存ダイアログの取消はメッセージ 21、F1 で戻る
        subUI(Sub() sub保存ダイアログ(Nothing))
        subKey(Keys.F8)
        Assert.Equal("書出しを中止しました。", fncMsg(frm))
        subKey(Keys.F1)
        Assert.False(frm.Visible)
        Directory.Delete(strDir, True)
    End Sub

    <Fact>
    Public Sub 印刷フォームがPDFを書き出す()
        subStart()
        '改ページが出るように品番を 60 足す (渋谷店で 12/01 に 1 点ずつ売上)
        subSQL("INSERT INTO syohn (kaisya, cd, hinban, nm, colono, sizeno, bumon, maker, kisetu, ukin, dkin, ssdate, esdate) " &
               "SELECT 1, 4900000100000 + i, 'X' || i, '追加' || i, 1, 0, 10, 1, 2, 100, 50, 20261001, 20261001 FROM generate_series(1, 60) i;" &
               "INSERT INTO uriage (kaisya, tenpo, udate, cd, kosu, urkin, nebiki) SELECT 1, 11, 20261201, 4900000100000 + i, 1, 100, 0 FROM generate_series(1, 60) i")
        ' The 60 extra 品番 share 部門 10 and each sell 1 on 12/01 inside the default week, so the
        ' list runs past one page (intPage >= 2).
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "sk5006-bestitem-" & Guid.NewGuid.ToString("N") & ".PDF")
        Dim frm As BestItemForm = fnc表示()
        Dim intPage As Integer
        ' The form's private tables are put in gdtb合計 and gdtb明細 before the report is built and
        ' cleared afterwards.
        subUI(Sub()
                  gdtb合計 = CType(fncField(frm, "mdtb合計"), DataTable)
                  gdtb明細 = CType(fncField(frm, "mdtb明細"), DataTable)
                  gcntFP = New cntFkeyPanel.cntFkeyPanel
                  Dim rpt As New RptSK5006Item_Out
                  ' Running the report once gives the page count the PDF must match.
                  rpt.Run()
                  intPage = rpt.Document.Pages.Count
                  ' Print type 3 with the file name in mstrCSV_Write_File_Name leads
                  ' mFrmRptPrintItem to write strFile, which the asserts read.
                  gintPrintType = 3
                  gobjCommDB.mstrCSV_Write_File_Name = strFile
                  Dim frmPrint As New mFrmRptPrintItem
                  frmPrint.ShowDialog()
                  gdtb合計 = Nothing : gdtb明細 = Nothing
                  frm.Close()
              End Sub)
        Assert.True(intPage >= 2)
        Dim strPdf As String = Encoding.ASCII.GetString(File.ReadAllBytes(strFile))
        Assert.StartsWith("%PDF", strPdf)
        ' /Page followed by anything but s counts page objects and skips the /Pages node, so the
        ' count equals the rendered pages.
        Assert.Equal(intPage, Text.RegularExpressions.Regex.Matches(strPdf, "/Type\s*/Page[^s]").Count)
        File.Delete(strFile)
    End Sub

End Class
