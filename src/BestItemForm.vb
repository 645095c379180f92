' Builds a ranked product report screen from the conditions on the print-range form. It configures
' and runs the shared aggregation form, sorts the result by department, maker and product number,
' and folds rows with equal keys into one row per product number. It then ranks those rows within
' each department into mdtb明細 while summing them into the one-row mdtb合計. Load turns redraw off
' and lays out labels and sheets from gudt項目Data; Shown sets up the header and footer panels,
' fills the condition labels and runs the first aggregation. Function keys then return,
' re-aggregate, print, print immediately, write a PDF or write a CSV, all from the same two
' tables, and clicking a detail row opens a weekly breakdown for that row.
Option Explicit On

Imports GrapeCity.Win.ElTabelle

Public Class BestItemForm

    ''' <summary>
    ''' Function-key numbers. Each value is both the number that CntFP.cntFkey_Down reports and the
    ''' index into the footer panel's per-key arrays, so F5 is 5 in both places.
    ''' </summary>
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F印刷 As Integer = 5
    Private Const F即印刷 As Integer = 6
    Private Const FＰＤＦ As Integer = 7
    Private Const FＣＳＶ As Integer = 8

    ''' <summary>
    ''' One-row total table. fnc明細集計 creates it with zeroes, adds every ranked product row into it
    ''' and then recomputes its rates from the sums; it is bound to mrs表1合計 and written as the TTL
    ''' line of the CSV.
    ''' </summary>
    Private mdtb合計 As New DataTable
    ''' <summary>
    ''' Detail table with one row per product number that passed the rank limit. The sheet, the
    ''' print and PDF report and the CSV writer all read it, and the cell-click handler indexes it
    ''' by the sheet's active row.
    ''' </summary>
    Private mdtb明細 As New DataTable
    ''' <summary>
    ''' Intermediate totals per department, maker and product number. Each aggregation rebuilds it,
    ''' then replaces it with a sorted copy before the detail rows are derived from it.
    ''' </summary>
    Private mdtb品番計 As New DataTable

    ''' <summary>
    ''' Keyboard route to the same handler the footer panel raises, so pressing a key and clicking
    ''' its footer button behave alike.
    ''' </summary>
    Private Sub BestItemForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1 To Keys.F24
                ' The offset from Keys.F1 turns F1..F24 into 1..24; for example, F5 minus F1 plus
                ' 1 gives 5.
                CntFP_cntFkey_Down(e.KeyCode - Keys.F1 + 1)
                ' Lets pending paint and input messages run once the handler has returned.
                System.Windows.Forms.Application.DoEvents()
        End Select
    End Sub

    ''' <summary>
    ''' Runs before Shown. It registers Enter as move-into-cell on the detail sheet and freezes its
    ''' redraw, so nothing repaints until Shown has loaded the data and sets Redraw back to True.
    ''' </summary>
    Private Sub BestItemForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Action(0) As MKeyAction
        Me.Cursor = Cursors.WaitCursor
        Action(0) = MKeyAction.EnterCell
        mrs表1明細.Shortcuts.Add(Keys.Enter, Action)
        mrs表1明細.Redraw = False
        '------------------------------
        'MultiRowSheet画面定義を設定
        '------------------------------
        Call sub表1画面定義設定()
    End Sub

    ''' <summary>
    ''' Does the visible setup once the form appears, in this order: header panel, footer keys,
    ''' condition labels, then the first aggregation, which reads the same range form that the
    ''' labels are copied from.
    ''' </summary>
    Private Sub BestItemForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The report title is the memo of item entry 24 with trailing blanks removed. The CSV and
        ' PDF dialog titles and default file names are built from it.
        gHeaderTitle = gudt項目Data(24).mstrMemo1.TrimEnd
        'ヘッダーパネルメソッド定義
        Me.CntHP.mcntHP_Init()
        'ヘッダー項目にデータを出力
        Me.CntHP.mcntHP_NAME(0) = gHeaderTitle
        ' Header slots 1 to 9 are copied from the print-range form's header, so this screen
        ' repeats the conditions shown there.
        For i As Integer = 1 To 9
            Me.CntHP.mcntHP_NAME(i) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(i)
        Next
        ' 印刷範囲設定
        If Len(My.Forms.mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
            ' Slot 11 is overwritten only when a printer name is configured; a blank name leaves
            ' the value set by mcntHP_Init.
            Me.CntHP.mcntHP_NAME(11) = My.Forms.mFrmSK5006.mXml画面定義.Xmlプリンター
        End If

        Me.CntHP.mcntHP_Disp()

        'フッダーパネルメソッド定義
        Me.CntFP.mcntFP_Init()
        'フッダー項目にデータを出力
        Me.CntFP.mcntFPintF_FUNC(0) = True
        '台帳のF1機能は「戻る」
        Me.CntFP.mcntFPintF_FUNC(F終了) = True
        ' Each key gets an on flag, the label "F" plus its number, a caption, and a back and fore
        ' colour. F3 is configured here but its flag starts off.
        Me.CntFP.mcntFPstrL_NAME(F終了) = "F" & F終了
        Me.CntFP.mcntFPstrB_NAME(F終了) = "戻る"
        Me.CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        Me.CntFP.mcntFPcolFColor(F終了) = Color.Black

        '台帳のF3機能は「中止」
        Me.CntFP.mcntFPintF_FUNC(F中止) = False
        Me.CntFP.mcntFPstrL_NAME(F中止) = "F" & F中止
        Me.CntFP.mcntFPstrB_NAME(F中止) = "中止"
        Me.CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        Me.CntFP.mcntFPcolFColor(F中止) = Color.Red

        '台帳のF5機能は「印刷」
        Me.CntFP.mcntFPintF_FUNC(F印刷) = True
        Me.CntFP.mcntFPstrL_NAME(F印刷) = "F" & F印刷
        Me.CntFP.mcntFPstrB_NAME(F印刷) = "印刷"
        Me.CntFP.mcntFPcolBColor(F印刷) = gcolB表示
        Me.CntFP.mcntFPcolFColor(F印刷) = gcolF表示

        '台帳のF6機能は「即印刷」
        Me.CntFP.mcntFPintF_FUNC(F即印刷) = True
        Me.CntFP.mcntFPstrL_NAME(F即印刷) = "F" & F即印刷
        Me.CntFP.mcntFPstrB_NAME(F即印刷) = "即印刷"
        Me.CntFP.mcntFPcolBColor(F即印刷) = gcolB即印字
        Me.CntFP.mcntFPcolFColor(F即印刷) = gcolF即印字

        '台帳のF7機能は「PDF」
        Me.CntFP.mcntFPintF_FUNC(FＰＤＦ) = True
        Me.CntFP.mcntFPstrL_NAME(FＰＤＦ) = "F" & FＰＤＦ
        Me.CntFP.mcntFPstrB_NAME(FＰＤＦ) = "ＰＤＦ"
        Me.CntFP.mcntFPcolBColor(FＰＤＦ) = gcolBＰＤＦ
        Me.CntFP.mcntFPcolFColor(FＰＤＦ) = gcolFＰＤＦ

        '台帳のF8機能は「ＣＳＶ」
        Me.CntFP.mcntFPintF_FUNC(FＣＳＶ) = True
        Me.CntFP.mcntFPstrL_NAME(FＣＳＶ) = "F" & FＣＳＶ
        Me.CntFP.mcntFPstrB_NAME(FＣＳＶ) = "ＣＳＶ"
        Me.CntFP.mcntFPcolBColor(FＣＳＶ) = gcolBＣＳＶ
        Me.CntFP.mcntFPcolFColor(FＣＳＶ) = gcolFＣＳＶ

        ' Across this file the mode passed to cntsubFP_Disp pairs as follows: 1 after the key
        ' setup, 5 after mcntFPstrMsg is set, and 6 after the progress-bar values change.
        Me.CntFP.cntsubFP_Disp(1)

        '画面初期化
        Call sub画面初期化()

        'データ集計
        Call fnc明細集計()

        ' Redraw comes back only after fnc明細集計 has bound both tables, so the sheet paints once
        ' with data.
        mrs表1明細.Redraw = True
        mrs表1明細.Focus()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Receives a key number from the footer panel or from KeyDown. The first Select handles return
    ''' and refresh. If gblnErr_On is set afterwards, the flag is cleared and the output keys are
    ''' skipped. The second Select handles print, immediate print, PDF and CSV, each acting only
    ''' when the detail sheet has rows.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        ' A new report form is created on every call, but only the print and PDF branches show and
        ' dispose it.
        Dim cFrmRptPrintItem As New mFrmRptPrintItem

        Me.Cursor = Cursors.WaitCursor

        ' Re-reads the title so that CSV and PDF names built later in this call use the current
        ' memo of entry 24.
        gHeaderTitle = gudt項目Data(24).mstrMemo1.TrimEnd

        Select Case e
            Case F終了  '戻る
                ' After Close, the second Select still runs with e = 1 and matches none of its
                ' cases.
                Me.Close()

            Case F中止 '中止

                '再表示
                mrs表1合計.Redraw = False
                ' Both sheets are frozen and detached from their tables before re-aggregating.
                ' fnc明細集計 clears and refills mdtb合計 and mdtb明細 and rebinds both sheets itself.
                mrs表1明細.Redraw = False

                mrs表1合計.DataSource = Nothing
                mrs表1明細.DataSource = Nothing

                Call fnc明細集計()

                ' Redraw is turned back on only after the rebinding, so each sheet repaints once
                ' with the new rows.
                mrs表1合計.Redraw = True
                mrs表1明細.Redraw = True
                mrs表1明細.Focus()

        End Select

        ' gblnErr_On is a global flag. When set, it is consumed here and none of the output
        ' branches below run for this key.
        If gblnErr_On Then
            gblnErr_On = False
            Exit Sub
        End If

        Select Case e
            Case F印刷   'F5:印刷

                If mrs表1明細.MRows.Count > 0 Then
                    ' gintPrintType tells the report form the mode: 1 for the F5 print, 2 for the
                    ' F6 immediate print and 3 for PDF.
                    gintPrintType = 1   'Print
                    ' The report form reads the tables through these globals, so they are set just
                    ' before ShowDialog and set back to Nothing right after. They hold references
                    ' to mdtb合計 and mdtb明細, not copies.
                    gdtb合計 = mdtb合計
                    gdtb明細 = mdtb明細

                    cFrmRptPrintItem.ShowDialog()
                    cFrmRptPrintItem.Dispose()

                    gdtb合計 = Nothing
                    gdtb明細 = Nothing
                End If

            Case F即印刷   'F6:即印刷

                If mrs表1明細.MRows.Count > 0 Then
                    ' Messages 24 and 25 bracket the immediate print. Refresh forces the footer to
                    ' repaint before the modal report form blocks this thread.
                    If gobjCommDB.FncGET_MSG(24, 24) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    '再表示
                    CntFP.Refresh()

                    gintPrintType = 2   'Print
                    gdtb合計 = mdtb合計
                    gdtb明細 = mdtb明細
                    cFrmRptPrintItem.ShowDialog()
                    cFrmRptPrintItem.Dispose()
                    gdtb合計 = Nothing
                    gdtb明細 = Nothing

                    If gobjCommDB.FncGET_MSG(25, 25) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    '再表示
                    CntFP.Refresh()
                End If

            Case FＰＤＦ  'ＰＤＦ

                If mrs表1明細.MRows.Count > 0 Then
                    ' Message 28 is shown and then the file dialog runs. The report form opens
                    ' only when subPDFFile_Out returns 0, so a cancelled, refused or failed file
                    ' choice prints nothing.
                    If gobjCommDB.FncGET_MSG(28, 28) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)
                    If Me.subPDFFile_Out = 0 Then
                        gintPrintType = 3   'PDF
                        gdtb合計 = mdtb合計
                        gdtb明細 = mdtb明細
                        cFrmRptPrintItem.ShowDialog()
                        cFrmRptPrintItem.Dispose()
                        gdtb合計 = Nothing
                        gdtb明細 = Nothing
                    End If
                Else

                    ' With no detail rows, the footer message is blanked instead of showing an
                    ' output message.
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                End If

            Case FＣＳＶ   'ＣＳＶ

                If mrs表1明細.MRows.Count > 0 Then
                    ' The CSV path writes straight from mdtb合計 and mdtb明細 and does not use the
                    ' report form or the gdtb globals.
                    Call subCSV書出処理()

                Else
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)

                End If

        End Select

        ' Focus returns to the detail sheet after every key that reaches this point, including F1
        ' and F3.
        mrs表1明細.Focus()

        Me.Cursor = Cursors.Default

        e = 0

    End Sub

    '-----------------------------------------------------------------------------
    '[ 処理概要 ]フォームの一覧を作成
    '[ 引数説明 ]
    '-----------------------------------------------------------------------------
    Private Function fnc明細集計() As Boolean
        ' Returns True after binding both sheets, or False after showing message 15 and closing
        ' the form. Steps: configure and run the aggregation form, sort its output, fold equal
        ' keys into mdtb品番計, sort that by department and the chosen measure, then rank within each
        ' department into mdtb明細 while summing into mdtb合計.
        Dim dtb最速発注 As DateTime
        Dim dtb最遅発注 As DateTime
        Dim dec仕入数 As Decimal
        Dim dec仕入下代 As Decimal
        Dim dec仕入上代 As Decimal
        Dim dec仕入高 As Decimal
        Dim dec在庫上代 As Decimal
        Dim dec在庫数 As Decimal
        Dim dec売数 As Decimal
        Dim dec返品数 As Decimal
        Dim dec売価 As Decimal
        Dim dec売上額 As Decimal
        Dim dec原価額 As Decimal
        Dim dec粗利額 As Decimal
        Dim decロス高 As Decimal
        Dim decロス数 As Decimal
        Dim dec実売 As Decimal

        ' Despite their names, these hold integer dates in yyyymmdd form. They are used twice: in
        ' the grouping loop for one group's range, and in the ranking loop for the range over all
        ' groups.
        Dim dtb最速発生 As Integer
        Dim dtb最遅発生 As Integer

        Dim intPbar As Integer
        Dim intDate As Integer
        Dim intBumon As Integer
        Dim intKosu As Integer
        Dim strHINBAN As String
        ' Keys of the previous source row. They let the loop skip a product-master lookup when
        ' consecutive rows share both store and product code.
        Dim mintPrevTenpoCD As Integer = 0
        Dim mlngPrevSyohnCD As Long = 0
        ' Result of the latest product lookup. Rows whose store and product code match the
        ' previous row reuse it without looking up again.
        Dim mblnSyohn_get As Boolean
        Dim intMaker As Integer

        Dim intI As Integer
        Dim dr明細 As DataRow
        Dim dv明細 As DataView
        Dim dtb品番 As DataTable
        Dim strs品番Sort As String
        Dim dv品番 As DataView
        Dim drv明細 As DataRowView
        Dim drv品番 As DataRowView

        'データ取得
        If gobjCommDB.FncGET_MSG(37, 37) Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        CntFP.cntsubFP_Disp(5)

        'プログレスバー表示
        CntFP.mcntFPintPbar(0) = 50
        CntFP.mcntFPintPbar(1) = 1
        CntFP.cntsubFP_Disp(6)

        ' gFrm集計明細 is a shared form. It is reset, told to write into output table 1, given its
        ' grouping, fetch and detail flags, and then its ShowDialog runs the query.
        With ModSK5006_Main.gFrm集計明細
            ' Frmの値を初期化
            .subPara_new()
            .gintDataTableNo = 1 '出力先（１：明細，２：品番計)
            .gintBaraType = 0 '1:バラ混在 0:バラ単独
            .gblnFrmDisp = True
            .gintTanaDate = 0
            ' The form stays minimised while ShowDialog runs the query.
            .WindowState = FormWindowState.Minimized

            ' 集計及び出力項目の設定
            .gPara基本(1).intGroup = 7               '日付
            .gPara基本(3).intGroup = 6               '店舗
            .gPara基本(6).intGroup = 0
            .gPara基本(8).intGroup = 1               ' ﾒｰｶｰ
            .gPara基本(10).intGroup = 3 ' 別棚集約 
            .gPara基本(26).intGroup = 2 ' 品番
            .gPara基本(27).intGroup = 4 ' 最速発注日 or 最速発生日
            .gPara基本(28).intGroup = 5 '最遅発注日 or 最遅発生日

            ' 項目指定
            .gPara取得(41).blnGetFlag = True '発注日 or 発生日
            .gPara取得(42).blnGetFlag = True ' 最速発注日 or 最速発生日
            .gPara取得(43).blnGetFlag = True '最遅発注日 or 最遅発生日
            .gPara取得(1).blnGetFlag = True         '_仕入数
            .gPara取得(1).intTotal41 = 1
            .gPara取得(3).blnGetFlag = True       '_仕入下代
            .gPara取得(7).blnGetFlag = True         '_仕入上代
            .gPara取得(7).intTotal41 = 1
            .gPara取得(8).blnGetFlag = True         '_仕入高
            .gPara取得(8).intTotal41 = 1
            .gPara取得(9).blnGetFlag = True         '_実売
            .gPara取得(9).intTotal41 = 1
            .gPara取得(10).blnGetFlag = True        '_ロス高
            .gPara取得(10).intTotal41 = 1
            .gPara取得(11).blnGetFlag = True        '_売価
            .gPara取得(11).intTotal41 = -1
            .gPara取得(12).blnGetFlag = True    '_税抜売上額
            .gPara取得(12).intTotal41 = 1
            .gPara取得(14).blnGetFlag = True        '_在庫上代
            .gPara取得(14).intTotal41 = 1
            .gPara取得(14).intTotal42 = 1
            .gPara取得(15).blnGetFlag = True        '_在庫数
            .gPara取得(15).intTotal41 = 1
            .gPara取得(15).intTotal42 = 1
            .gPara取得(17).blnGetFlag = True        '_売数
            .gPara取得(17).intTotal41 = 1
            .gPara取得(18).blnGetFlag = True        '_ロス数
            .gPara取得(18).intTotal41 = 1
            .gPara取得(23).blnGetFlag = True       ' ﾀﾞﾐｰ1
            .gPara取得(23).intTotal41 = -1
            .gPara取得(23).intTotal43 = 1
            .gPara取得(24).blnGetFlag = True    '_総売上数
            .gPara取得(24).intTotal41 = -1
            .gPara取得(24).intTotal43 = 1
            .gPara取得(25).blnGetFlag = True        '_返品数
            ' 明細項目
            .gPara明細(1).blnGetFlag = True             '部門
            .gPara明細(2).blnGetFlag = True             'ﾒｰｶ
            .gPara明細(3).blnGetFlag = True             '品番
            .gPara明細(4).blnGetFlag = True             '商品CD
            .gPara明細(11).blnGetFlag = True            '売価
            .gPara明細(14).blnGetFlag = True            '月列NO
            .gPara明細(15).blnGetFlag = True            'Color
            ' ヒント句用
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ "

            '店舗
            If gudt項目Data(1).mintFlag <> 0 Then

                ' With flag 10 or 11, the stores ticked in the store picker are copied as a code
                ' list instead of being given as a range.
                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                    '範囲を To 形式に変換
                    Call sub店舗_範囲_To_集計(gFrm集計明細)

                ElseIf gintIni処理店舗 = 99999 Then '99999:全て指定
                    ' Under the all-stores setting, a range of 0 to 99999 or wider applies no
                    ' store filter. A narrower range such as 100 to 200 filters on it. Both boxes
                    ' must hold numbers, because CLng raises on other text.
                    If CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text) = 0 And _
                       CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text)
                        .gPara基本(3).lngTo = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗To.Text)
                    End If
                Else
                    ' Otherwise the query is limited to the configured processing store, given as
                    ' a one-store range.
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗 ' 処理対象店舗
                    .gPara基本(3).lngTo = gintIni処理店舗    ' 処理対象店舗
                End If
            End If

            'アイテム 
            If Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd) = 0 And _
             (Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text.TrimEnd) = 0 Or gudt項目Data(16).mintToTxtFlag = 0) Then
                '品番指定がない場合
                If gudt項目Data(6).mintFlag <> 0 Then
                    ' The department filter applies only while the product-number From box is
                    ' blank and its To box is blank or not in use. Flag 10 or 11 copies the ticked
                    ' departments as a list.
                    If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                        '範囲を To 形式に変換
                        Call CollectItemRange(gFrm集計明細)

                    Else
                        ' Any other nonzero flag filters a department range read from the From and
                        ' To text boxes.
                        .gPara基本(6).blnWhereFlag = True
                        .gPara基本(6).lngFrom = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt部門From.Text)
                        .gPara基本(6).lngTo = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt部門To.Text)
                    End If
                End If
            End If

            'レポートの日付指定
            If gudt項目Data(3).mintFlag <> 0 Then
                ' The date manager needs the fiscal-year start, closing day and week start before
                ' it can derive week or month ranges.
                gobj日付管理.mint期首 = gint期首
                gobj日付管理.mint締日 = gint締日
                gobj日付管理.mint週開始 = gintIni週開始曜日
                If gudt項目Data(3).mintToTxtFlag = 0 Then
                    ' A single-date entry uses the From text for both ends. Slashes are removed,
                    ' so yyyy/mm/dd becomes the integer yyyymmdd.
                    gobj日付管理.mintStartDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", ""))
                    gobj日付管理.mintEndDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", ""))
                Else
                    gobj日付管理.mintStartDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", ""))
                    gobj日付管理.mintEndDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付To.Text, "/", ""))
                End If

                ' rbn2_1 limits the query to the start date alone, rbn2_2 to the week range and
                ' rbn2_3 to the month range, both derived by the date manager. The month case also
                ' calls Fnc年月範囲取得.
                .gPara基本(1).blnWhereFlag = True
                If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
                    gobj日付管理.Fnc日付範囲取得()
                    .gPara基本(1).lngFrom = gobj日付管理.mintStartDate
                    .gPara基本(1).lngTo = gobj日付管理.mintStartDate
                ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
                    gobj日付管理.Fnc日付範囲取得()
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付
                ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
                    gobj日付管理.Fnc日付範囲取得()
                    gobj日付管理.Fnc年月範囲取得()
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
                End If
            End If

            'シーズン
            If Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd) = 0 And _
             (Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text.TrimEnd) = 0 Or gudt項目Data(16).mintToTxtFlag = 0) Then
                '品番指定がない場合
                If gudt項目Data(19).mintFlag <> 0 Then
                    ' The season filter follows the same rule as the department filter. It applies
                    ' only without a product number and is a single value or a From..To range,
                    ' depending on entry 19's To flag.
                    .gPara基本(29).blnWhereFlag = True
                    If gudt項目Data(19).mintToTxtFlag = 0 Then
                        .gPara基本(29).lngFrom = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt季節From.Text)
                        .gPara基本(29).lngTo = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt季節From.Text)
                    Else
                        .gPara基本(29).lngFrom = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt季節From.Text)
                        .gPara基本(29).lngTo = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt季節To.Text)
                    End If
                End If
            End If

            '品番指定
            If Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd) <> 0 Or _
               Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text.TrimEnd) <> 0 Then
                ' Text in either product-number box turns the filter on. If entry 16 takes a
                ' single value, From is used for both ends; otherwise From and To are passed as
                ' typed, so a blank From with a typed To gives a blank lower bound.
                .gPara基本(26).blnWhereFlag = True

                If gudt項目Data(16).mintToTxtFlag = 0 Then
                    .gstrHINBANFrom = gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd
                    .gstrHINBANTo = .gstrHINBANFrom
                Else
                    .gstrHINBANFrom = gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd
                    .gstrHINBANTo = gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text.TrimEnd
                End If
            End If

            Me.CntFP.mcntFPintPbar(1) += 1
            Me.CntFP.cntsubFP_Disp(6)
            'クエリー実行(集計処理)
            .ShowDialog()
            '存在チェック
            If .gudtOutTable_1.Rows.Count = 0 Then
                ' An empty query result shows message 15 and closes the form. The function returns
                ' False before any table is built or bound.
                gobjCommDB.FncGET_MSG(15, 0)
                MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly, "確認")
                Me.Close()
                Return False
            End If

            ' Sorting the default view and importing its rows into an empty clone fixes the order.
            ' The grouping loop can then index rows by position and rely on equal department,
            ' maker and product-number keys being adjacent.
            dv明細 = .gudtOutTable_1.DefaultView
            dtb品番 = .gudtOutTable_1.Clone
            strs品番Sort = "GBUMON , GMAKER , GHINBAN "
            dv明細.Sort = strs品番Sort
            For Each drv明細 In dv明細
                dtb品番.ImportRow(drv明細.Row)
            Next
            ' The unsorted table on the aggregation form is emptied and replaced by the sorted
            ' copy.
            .gudtOutTable_1.Clear()
            .gudtOutTable_1 = dtb品番
            With Me.CntFP
                .mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)
            End With

            mdtb合計.Clear()
            ' Columns are added only on the first run. A later F3 re-aggregation clears the rows
            ' but keeps the schema, so columns are never duplicated.
            If mdtb合計.Columns.Count = 0 Then
                With mdtb合計.Columns
                    .Add("ｱｲﾃﾑ区分", GetType(String))
                    .Add("仕入数", GetType(Integer))
                    .Add("仕入上代", GetType(Decimal))
                    .Add("仕入下代", GetType(Decimal))
                    .Add("売数", GetType(Decimal))
                    .Add("在庫数", GetType(Decimal))
                    .Add("在庫上代", GetType(Decimal))
                    .Add("返品数", GetType(Decimal))
                    .Add("下代率", GetType(Decimal))
                    .Add("ロス高", GetType(Decimal))
                    .Add("売価", GetType(Decimal))
                    .Add("ロス率", GetType(Decimal))
                    .Add("ロス数", GetType(Decimal))
                    .Add("粗利率", GetType(Decimal))
                    .Add("仕入高", GetType(Decimal))
                    .Add("実売", GetType(Decimal))
                    .Add("粗利高", GetType(Decimal))
                    .Add("回転日数1", GetType(Decimal))
                    .Add("回転日数2", GetType(Decimal))
                    .Add("消化率", GetType(Decimal))
                End With
            End If

            ' A single total row is added with every value at zero. The ranking loop adds into it,
            ' and its rates are computed from the sums at the end.
            dr明細 = mdtb合計.NewRow
            dr明細("ｱｲﾃﾑ区分") = 0
            dr明細("仕入数") = 0
            dr明細("仕入上代") = 0
            dr明細("仕入下代") = 0
            dr明細("売数") = 0
            dr明細("在庫数") = 0
            dr明細("在庫上代") = 0
            dr明細("返品数") = 0
            dr明細("下代率") = 0
            dr明細("ロス高") = 0
            dr明細("売価") = 0
            dr明細("ロス率") = 0
            dr明細("ロス数") = 0
            dr明細("粗利率") = 0
            dr明細("仕入高") = 0
            dr明細("実売") = 0
            dr明細("粗利高") = 0
            dr明細("回転日数1") = 0
            dr明細("回転日数2") = 0
            dr明細("消化率") = 0
            mdtb合計.Rows.Add(dr明細)

            Me.CntFP.mcntFPintPbar(1) += 1
            Me.CntFP.cntsubFP_Disp(6)

            mdtb明細.Clear()
            If mdtb明細.Columns.Count = 0 Then
                With mdtb明細.Columns
                    .Add("ｱｲﾃﾑ", GetType(String))
                    .Add("店舗CD", GetType(Integer))
                    .Add("ﾒｰｶｰCD", GetType(Integer))
                    .Add("ﾌﾞﾗﾝﾄﾞ", GetType(String))
                    .Add("品番", GetType(String))
                    .Add("商品CD", GetType(Long))
                    .Add("商品名", GetType(String))
                    .Add("順位", GetType(Integer))
                    .Add("ｻｲｽﾞ", GetType(Integer))
                    .Add("上代", GetType(Decimal))
                    .Add("仕入数", GetType(Decimal))
                    .Add("売数", GetType(Decimal))
                    .Add("在庫数", GetType(Decimal))
                    .Add("返品数", GetType(Decimal))
                    .Add("下代率", GetType(Decimal))
                    .Add("在庫日数", GetType(Decimal))
                    .Add("ロス率", GetType(Decimal))
                    .Add("粗利率", GetType(Decimal))
                    .Add("仕入高", GetType(Decimal))
                    .Add("実売", GetType(Decimal))
                    .Add("粗利高", GetType(Decimal))
                    .Add("回転日数1", GetType(Decimal))
                    .Add("回転日数2", GetType(Decimal))
                    .Add("消化率", GetType(Decimal))
                    .Add("最初仕入日", GetType(Integer))
                    .Add("初回投入日", GetType(Integer))
                End With
            End If

            mdtb品番計.Clear()
            With mdtb品番計.Columns
                ' Same first-run guard for the intermediate table.
                If mdtb品番計.Columns.Count = 0 Then
                    .Add("ｱｲﾃﾑ", GetType(Integer))
                    .Add("店舗CD", GetType(Integer))
                    .Add("ﾒｰｶｰCD", GetType(Integer))
                    .Add("品番", GetType(String))
                    .Add("商品CD", GetType(Long))
                    .Add("商品名", GetType(String))
                    .Add("ｻｲｽﾞ", GetType(Integer))
                    .Add("仕入数", GetType(Decimal))
                    .Add("仕入下代", GetType(Decimal))
                    .Add("仕入上代", GetType(Decimal))
                    .Add("仕入高", GetType(Decimal))
                    .Add("実売", GetType(Decimal))
                    .Add("ロス高", GetType(Decimal))
                    .Add("売価", GetType(Decimal))
                    .Add("税抜売上額", GetType(Decimal))
                    .Add("税抜売上原価", GetType(Decimal))
                    .Add("在庫上代", GetType(Decimal))
                    .Add("在庫数", GetType(Decimal))
                    .Add("売数", GetType(Decimal))
                    .Add("ロス数", GetType(Decimal))
                    .Add("返品数", GetType(Decimal))
                    .Add("MinSSDATE", GetType(Integer))
                    .Add("MaxESDATE", GetType(Integer))
                    ' In this table, 在庫日数 temporarily holds the earliest qualifying start date as
                    ' yyyymmdd, or 0 if none was found. It becomes a day count only in the detail
                    ' table.
                    .Add("在庫日数", GetType(Integer))
                End If
            End With

            ' fncSetPBar receives the row count and the bar's current maximum and position. Its
            ' return value sets the extra jumps made after the loops.
            intPbar = fncSetPBar(10, .gudtOutTable_1.Rows.Count, Me.CntFP.mcntFPintPbar(0), Me.CntFP.mcntFPintPbar(1), 60)
            Me.CntFP.cntsubFP_Disp(6)

            intMaker = 0
            strHINBAN = Nothing
            dr明細 = Nothing
            ' A one-element product buffer is used for the lookups: the code fills the keys in
            ' element 0 and reads the master fields from the same element after fnc商品_get.
            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
            For intI = 0 To .gudtOutTable_1.Rows.Count - 1

                Me.CntFP.mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_1.Rows(intI).Item("GTENPO")
                gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_1.Rows(intI).Item("GSYOHN")
                ' The master lookup runs only when the store or product code differs from the
                ' previous row. Otherwise the earlier result and the contents of element 0 are
                ' reused unchanged.
                If mlngPrevSyohnCD <> gobjSyohn.mudtSYOHN(0).mlngCD Or _
                   mintPrevTenpoCD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    mblnSyohn_get = gobjSyohn.fnc商品_get()
                End If

                ' Rows whose product was not found, or whose master start date lies outside the
                ' year-month-day From..To range, add nothing to any group.
                If mblnSyohn_get Then
                    '日付判断
                    If CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt年月日From.Text, "/", "")) <= gobjSyohn.mudtSYOHN(0).mintSSDATE And _
                       CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt年月日To.Text, "/", "")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then

                        ' Consecutive rows with the same department, maker and product number are
                        ' summed into the open row. Different product codes under one product
                        ' number therefore fold into a single line.
                        If CInt(.gudtOutTable_1.Rows(intI).Item("GBUMON")) = intBumon And _
                           CInt(.gudtOutTable_1.Rows(intI).Item("GMAKER")) = intMaker And _
                           .gudtOutTable_1.Rows(intI).Item("GHINBAN").ToString = strHINBAN Then
                            ' Within a group, dtb最速発生 keeps the smallest mintSSDATE and dtb最遅発生
                            ' the largest mintESDATE. They are written to MinSSDATE and MaxESDATE
                            ' when the group is flushed.
                            If dtb最速発生 > gobjSyohn.mudtSYOHN(0).mintSSDATE Then dtb最速発生 = gobjSyohn.mudtSYOHN(0).mintSSDATE
                            If dtb最遅発生 < gobjSyohn.mudtSYOHN(0).mintESDATE Then dtb最遅発生 = gobjSyohn.mudtSYOHN(0).mintESDATE
                            ' Every measure is accumulated. However, 仕入上代, 仕入下代, 商品名, 商品CD, 店舗CD
                            ' and ｻｲｽﾞ keep the values from the group's first qualifying row.
                            dr明細("仕入数") = CDec(dr明細("仕入数")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT2_KOSU"))
                            dr明細("仕入高") = CDec(dr明細("仕入高")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT2_UKEI"))
                            dr明細("実売") = CDec(dr明細("実売")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_URKEI"))
                            dr明細("ロス高") = CDec(dr明細("ロス高")) + CDec(.gudtOutTable_1.Rows(intI).Item("URI_N_UNEBIK"))
                            dr明細("売価") = CDec(dr明細("売価")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_UKEI"))
                            ' 税抜売上額 and 実売 both add TOT3_URKEI, so the two columns stay equal.
                            dr明細("税抜売上額") = CDec(dr明細("税抜売上額")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_URKEI"))
                            dr明細("税抜売上原価") = CDec(dr明細("税抜売上原価")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_DKEI"))
                            dr明細("在庫上代") = CDec(dr明細("在庫上代")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT1_UKEI"))
                            dr明細("在庫数") = CDec(dr明細("在庫数")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT1_KOSU"))
                            dr明細("売数") = CDec(dr明細("売数")) + CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_KOSU"))
                            dr明細("ロス数") = CDec(dr明細("ロス数")) + CDec(.gudtOutTable_1.Rows(intI).Item("ZAI_R_KOSU"))
                            dr明細("返品数") = CDec(dr明細("返品数")) + CDec(.gudtOutTable_1.Rows(intI).Item("SIR_H_KOSU"))
                        Else
                            ' A key change first stores the open group with its earliest and
                            ' latest dates. Before the first group exists, dr明細 is still Nothing
                            ' and nothing is stored.
                            If Not dr明細 Is Nothing Then
                                dr明細("MinSSDATE") = dtb最速発生
                                dr明細("MaxESDATE") = dtb最遅発生
                                mdtb品番計.Rows.Add(dr明細)
                            End If

                            ' The new group's date range starts from this row's master dates.
                            dtb最速発生 = gobjSyohn.mudtSYOHN(0).mintSSDATE
                            dtb最遅発生 = gobjSyohn.mudtSYOHN(0).mintESDATE
                            intBumon = CInt(.gudtOutTable_1.Rows(intI).Item("GBUMON"))
                            intMaker = CInt(.gudtOutTable_1.Rows(intI).Item("GMAKER"))
                            strHINBAN = .gudtOutTable_1.Rows(intI).Item("GHINBAN").ToString
                            ' The new group row takes its identity fields, name, size and master
                            ' prices from this row, and its measures from this row's totals.
                            dr明細 = mdtb品番計.NewRow
                            dr明細("ｱｲﾃﾑ") = CInt(.gudtOutTable_1.Rows(intI).Item("GBUMON"))
                            dr明細("店舗CD") = CInt(.gudtOutTable_1.Rows(intI).Item("GTENPO"))
                            dr明細("ﾒｰｶｰCD") = CInt(.gudtOutTable_1.Rows(intI).Item("GMAKER"))
                            dr明細("品番") = .gudtOutTable_1.Rows(intI).Item("GHINBAN").ToString
                            dr明細("商品CD") = CLng(.gudtOutTable_1.Rows(intI).Item("GSYOHN"))
                            dr明細("商品名") = gobjSyohn.mudtSYOHN(0).mstrNM
                            dr明細("仕入数") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT2_KOSU"))
                            dr明細("ｻｲｽﾞ") = gobjSyohn.mudtSYOHN(0).mintSIZENO
                            dr明細("仕入上代") = gobjSyohn.mudtSYOHN(0).mdecUKIN
                            dr明細("仕入高") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT2_UKEI"))
                            dr明細("仕入下代") = gobjSyohn.mudtSYOHN(0).mdecDKIN
                            dr明細("実売") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_URKEI"))
                            dr明細("ロス高") = CDec(.gudtOutTable_1.Rows(intI).Item("URI_N_UNEBIK"))
                            dr明細("売価") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_UKEI"))
                            dr明細("税抜売上額") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_URKEI"))
                            dr明細("税抜売上原価") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_DKEI"))
                            dr明細("在庫上代") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT1_UKEI"))
                            dr明細("在庫数") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT1_KOSU"))
                            dr明細("売数") = CDec(.gudtOutTable_1.Rows(intI).Item("TOT3_KOSU"))
                            dr明細("ロス数") = CDec(.gudtOutTable_1.Rows(intI).Item("ZAI_R_KOSU"))
                            dr明細("返品数") = CDec(.gudtOutTable_1.Rows(intI).Item("SIR_H_KOSU"))
                            ' 0 means no start date on or before the report From date has been
                            ' found yet for this group.
                            dr明細("在庫日数") = 0
                        End If
                        '在庫日数
                        If (CInt(dr明細("在庫日数")) = 0 Or _
                            CInt(dr明細("在庫日数")) > gobjSyohn.mudtSYOHN(0).mintSSDATE) AndAlso _
                           gobjSyohn.mudtSYOHN(0).mintSSDATE <= CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", "")) Then
                            ' Keeps the earliest master start date that is on or before the report
                            ' From date. The value is replaced while it is 0 or later, so start
                            ' dates A < B, both on or before From, leave A.
                            dr明細("在庫日数") = gobjSyohn.mudtSYOHN(0).mintSSDATE

                        End If
                    End If

                End If
                ' The previous keys are recorded for every row, including rows that were skipped,
                ' so the next row's lookup decision compares against this one.
                mintPrevTenpoCD = gobjSyohn.mudtSYOHN(0).mintTENPO
                mlngPrevSyohnCD = gobjSyohn.mudtSYOHN(0).mlngCD
            Next

            With Me.CntFP
                ' The bar advances by half of the jump that fncSetPBar returned.
                .mcntFPintPbar(1) += intPbar \ 2
                Me.CntFP.cntsubFP_Disp(6)
            End With

            ' The loop never stores its last open group, so it is added here.
            If Not dr明細 Is Nothing Then
                dr明細("MinSSDATE") = dtb最速発生
                dr明細("MaxESDATE") = dtb最遅発生
                mdtb品番計.Rows.Add(dr明細)
            End If

            dv品番 = mdtb品番計.DefaultView
            dtb品番 = mdtb品番計.Clone
            ' The sort measure is 実売, or 売数 when rbn3_2 is chosen. DESC attaches only to the
            ' measure, so "ｱｲﾃﾑ, 実売 DESC" keeps departments ascending and ranks the highest sales
            ' first within each department.
            strs品番Sort = "ｱｲﾃﾑ, 実売"
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn3_2.Checked Then
                strs品番Sort = "ｱｲﾃﾑ, 売数"
            End If
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn1_1.Checked Then
                strs品番Sort = strs品番Sort & " DESC"
            End If
            dv品番.Sort = strs品番Sort
            ' The same clone-and-import step fixes the order, so row positions below follow the
            ' ranking.
            For Each drv品番 In dv品番
                dtb品番.ImportRow(drv品番.Row)
            Next
            mdtb品番計.Clear()
            ' The intermediate field now points at the sorted copy, and the old table was emptied
            ' first.
            mdtb品番計 = dtb品番

            intPbar = fncSetPBar(80, .gudtOutTable_1.Rows.Count, Me.CntFP.mcntFPintPbar(0), Me.CntFP.mcntFPintPbar(1), 10)
            Me.CntFP.cntsubFP_Disp(6)

            ' intBumon now tracks the department being ranked. Any change of department resets the
            ' rank counter.
            intBumon = 0
            ' Across all product numbers, dtb最速発生 starts at the start date and moves down to the
            ' smallest MinSSDATE. dtb最遅発生 starts at the end date and moves up to the largest
            ' MaxESDATE.
            dtb最速発生 = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", ""))
            dtb最遅発生 = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付To.Text, "/", ""))
            For intI = 0 To mdtb品番計.Rows.Count - 1

                Me.CntFP.mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)
                ' Rank numbering restarts at 1 for each department.
                If intBumon <> CInt(mdtb品番計.Rows(intI).Item("ｱｲﾃﾑ")) Then
                    intKosu = 0
                    intBumon = CInt(mdtb品番計.Rows(intI).Item("ｱｲﾃﾑ"))
                End If
                With mdtb品番計.Rows(intI)
                    ' These keep the smallest MinSSDATE and the largest MaxESDATE over all groups,
                    ' starting from the report From and To dates.
                    If dtb最速発生 > CInt(.Item("MinSSDATE")) Then dtb最速発生 = CInt(.Item("MinSSDATE"))
                    If dtb最遅発生 < CInt(.Item("MaxESDATE")) Then dtb最遅発生 = CInt(.Item("MaxESDATE"))

                    dec仕入数 = CDec(.Item("仕入数"))
                    dec仕入下代 = CDec(.Item("仕入下代"))
                    dec仕入上代 = CDec(.Item("仕入上代"))
                    dec仕入高 = CDec(.Item("仕入高"))
                    dec実売 = CDec(.Item("実売"))
                    decロス高 = CDec(.Item("ロス高"))
                    dec売価 = CDec(.Item("売価"))
                    dec売上額 = CDec(.Item("税抜売上額"))
                    dec原価額 = CDec(.Item("税抜売上原価"))
                    ' Gross profit is tax-excluded sales minus their cost, e.g. 10000 − 6000 =
                    ' 4000.
                    dec粗利額 = dec売上額 - dec原価額
                    dec在庫上代 = CDec(.Item("在庫上代"))
                    dec在庫数 = CDec(.Item("在庫数"))
                    dec売数 = CDec(.Item("売数"))
                    dec返品数 = CDec(.Item("返品数"))
                    decロス数 = CDec(.Item("ロス数"))

                    ' The earliest and latest dates are formatted from the group's values. If a
                    ' value is not taken as a date, they fall back to the year-month-day From and
                    ' To text: a From of 0 uses a fixed default, and a To of 99999999 uses the
                    ' report From date.
                    If IsDate(.Item("MinSSDATE")) Then
                        dtb最速発注 = Format(.Item("MinSSDATE"), "0000/00/00")
                    Else
                        intDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt年月日From.Text, "/", ""))
                        If intDate = 0 Then
                            dtb最速発注 = "2007/10/01"
                        Else
                            dtb最速発注 = Format(intDate, "0000/00/00")
                        End If
                    End If
                    If IsDate(.Item("MaxESDATE")) Then
                        dtb最遅発注 = Format(.Item("MaxESDATE"), "0000/00/00")
                    Else
                        intDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt年月日To.Text, "/", ""))
                        If intDate = 99999999 Then
                            dtb最遅発注 = Format(CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", "")), "0000/00/00")
                        Else
                            dtb最遅発注 = Format(intDate, "0000/00/00")
                        End If
                    End If

                End With
                ' intKosu is the 1-based rank of this row within its department.
                intKosu += 1
                ' The rank limit is read with thousands commas removed. 0 keeps every row, and 10
                ' keeps ranks 1 to 10 in each department.
                If CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txtレポートFrom.Text, ",", "")) = 0 Or _
                   CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txtレポートFrom.Text, ",", "")) >= intKosu Then
                    dr明細 = mdtb明細.NewRow
                    With mdtb品番計.Rows(intI)
                        ' Department and maker names come from lookups by code. The detail row
                        ' stores these names in ｱｲﾃﾑ and ﾌﾞﾗﾝﾄﾞ.
                        gobjBumon.mintKaisya = gintIni会社
                        gobjBumon.mintCd = CInt(.Item("ｱｲﾃﾑ"))
                        gobjBumon.fncBumon_Check()
                        dr明細("ｱｲﾃﾑ") = gobjBumon.mstrBumon_Name

                        gobjMaker.mintKaisya = gintIni会社
                        gobjMaker.mintCd = CInt(.Item("ﾒｰｶｰCD"))
                        gobjMaker.fncMaker_Check()
                        dr明細("ﾌﾞﾗﾝﾄﾞ") = gobjMaker.mstrMaker_Name

                        dr明細("品番") = .Item("品番").ToString
                        dr明細("商品CD") = CLng(.Item("商品CD"))
                        dr明細("商品名") = .Item("商品名").ToString
                        dr明細("順位") = intKosu

                        dr明細("ｻｲｽﾞ") = CInt(.Item("ｻｲｽﾞ"))

                        dr明細("上代") = dec仕入上代
                        dr明細("仕入数") = dec仕入数
                        dr明細("売数") = dec売数
                        dr明細("在庫数") = dec在庫数
                        dr明細("返品数") = CDec(.Item("返品数"))
                        ' 下代率 is 仕入下代 as a percentage of 仕入上代, e.g. 600 of 1000 gives 60. A zero
                        ' 仕入上代 gives 0 rather than a division.
                        If dec仕入上代 = 0 Then
                            dr明細("下代率") = 0
                        Else
                            dr明細("下代率") = (dec仕入下代 / dec仕入上代) * 100
                        End If
                        ' A stored start date becomes an inclusive day count up to the report From
                        ' date, so a start nine days earlier gives 10. A stored 0 stays 0.
                        If CInt(.Item("在庫日数")) = 0 Then
                            dr明細("在庫日数") = 0
                        Else
                            dtb最速発注 = Format(CInt(.Item("在庫日数")), "0000/00/00")
                            dtb最遅発注 = Format(CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", "")), "0000/00/00")
                            dr明細("在庫日数") = Math.Abs(DateDiff(DateInterval.DayOfYear, dtb最速発注, dtb最遅発注)) + 1
                        End If
                        If dec売価 = 0 Then
                            dr明細("ロス率") = 0
                        Else
                            ' ロス率 is the loss amount as a percentage of 売価, taken as an absolute
                            ' value: a loss of −500 on 10000 gives 5.
                            dr明細("ロス率") = Math.Abs((decロス高 / dec売価) * 100)
                        End If
                        If dec実売 = 0 Then
                            dr明細("粗利率") = 0
                        Else
                            ' 粗利率 is gross profit over 実売, e.g. 4000 of 10000 gives 40. A zero 実売
                            ' gives 0.
                            dr明細("粗利率") = (dec粗利額 / dec実売) * 100
                        End If

                        dr明細("仕入高") = dec仕入高
                        dr明細("実売") = dec実売
                        dr明細("粗利高") = dec粗利額

                        ' 回転日数1 is stock value over 売価, scaled by the period length: ×1 for a day,
                        ' ×7 for a week, and for a month by the day part of the month-end yyyymmdd
                        ' (characters 7 and 8), so a month ending on the 30th gives ×30. Example:
                        ' 50000 / 10000 weekly gives 35.
                        If dec売価 = 0 Then
                            dr明細("回転日数1") = 0
                        Else
                            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
                                dr明細("回転日数1") = dec在庫上代 / dec売価
                            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
                                dr明細("回転日数1") = (dec在庫上代 / dec売価) * 7
                            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
                                dr明細("回転日数1") = (dec在庫上代 / dec売価) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString, 7, 2))
                            End If
                        End If
                        ' 回転日数2 applies the same scaling to quantities, stock over sold plus lost:
                        ' 40 / (15 + 5) for a day gives 2. A zero denominator gives 0.
                        If dec売数 + decロス数 = 0 Then
                            dr明細("回転日数2") = 0
                        Else
                            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
                                dr明細("回転日数2") = dec在庫数 / (dec売数 + decロス数)
                            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
                                dr明細("回転日数2") = (dec在庫数 / (dec売数 + decロス数)) * 7
                            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
                                dr明細("回転日数2") = (dec在庫数 / (dec売数 + decロス数)) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString, 7, 2))
                            End If
                        End If

                        ' 消化率 is 売価 as a share of 売価 plus stock value, e.g. 30000 / (30000 +
                        ' 70000) gives 30.
                        If dec売価 + dec在庫上代 = 0 Then
                            dr明細("消化率") = 0
                        Else
                            dr明細("消化率") = (dec売価 / (dec売価 + dec在庫上代)) * 100
                        End If
                    End With

                    ' Both first-date columns are always written as 0 by this loop.
                    dr明細("最初仕入日") = 0
                    dr明細("初回投入日") = 0

                    mdtb明細.Rows.Add(dr明細)

                End If

                ' The totals add every product row, including rows beyond the rank limit, so the
                ' TTL line covers the whole selection rather than just the visible ranks.
                With mdtb合計.Rows(0)
                    .Item("仕入数") = CDec(.Item("仕入数")) + dec仕入数
                    .Item("売数") = CDec(.Item("売数")) + dec売数
                    .Item("在庫数") = CDec(.Item("在庫数")) + dec在庫数
                    .Item("返品数") = CDec(.Item("返品数")) + dec返品数
                    .Item("仕入上代") = CDec(.Item("仕入上代")) + dec仕入上代
                    .Item("仕入下代") = CDec(.Item("仕入下代")) + dec仕入下代
                    .Item("仕入高") = CDec(.Item("仕入高")) + dec仕入高
                    .Item("実売") = CDec(.Item("実売")) + dec実売
                    .Item("粗利高") = CDec(.Item("粗利高")) + dec粗利額
                    .Item("ロス高") = CDec(.Item("ロス高")) + decロス高
                    .Item("売価") = CDec(.Item("売価")) + dec売価
                    .Item("在庫上代") = CDec(.Item("在庫上代")) + dec在庫上代
                    .Item("ロス数") = CDec(.Item("ロス数")) + decロス数
                End With
            Next
            ' The product buffer is set to an empty array once all lookups are done.
            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(-1) {}
            With Me.CntFP
                .mcntFPintPbar(1) += intPbar \ 3
                Me.CntFP.cntsubFP_Disp(6)
            End With

            With mdtb合計.Rows(0)
                ' The TTL label is the department-name text shown on the range form.
                .Item("ｱｲﾃﾑ区分") = ModSK5006_Main.gFrmﾌﾟﾘﾝﾄ範囲.lbl部門NmFrom.Text
                .Item("仕入高") = CDec(.Item("仕入高"))
                ' The total row's rates are recomputed from the summed amounts with the same
                ' formulas and zero guards, not averaged from the detail rates.
                If CDec(.Item("仕入上代")) = CDec(0) Then
                    .Item("下代率") = 0
                Else
                    .Item("下代率") = (CDec(.Item("仕入下代")) / CDec(.Item("仕入上代")) * 100)
                End If
                If (CDec(.Item("売価"))) = CDec(0) Then
                    .Item("ロス率") = 0
                Else
                    .Item("ロス率") = Math.Abs((CDec(.Item("ロス高")) / CDec(.Item("売価"))) * 100)
                End If
                If (CDec(.Item("実売"))) = CDec(0) Then
                    .Item("粗利率") = 0
                Else
                    .Item("粗利率") = (CDec(.Item("粗利高")) / CDec(.Item("実売"))) * 100
                End If
                ' Same date fallback as in the ranking loop, applied to the overall earliest and
                ' latest dates.
                If IsDate(dtb最速発生) Then
                    dtb最速発注 = Format(dtb最速発生, "0000/00/00")
                Else
                    intDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt年月日From.Text, "/", ""))
                    If intDate = 0 Then
                        dtb最速発注 = "2007/10/01"
                    Else
                        dtb最速発注 = Format(intDate, "0000/00/00")
                    End If
                End If
                If IsDate(dtb最遅発生) Then
                    dtb最遅発注 = Format(dtb最遅発生, "0000/00/00")
                Else
                    intDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt年月日To.Text, "/", ""))
                    If intDate = 99999999 Then
                        dtb最遅発注 = Format(CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", "")), "0000/00/00")
                    Else
                        dtb最遅発注 = Format(intDate, "0000/00/00")
                    End If
                End If

                ' Same turnover scaling as the detail rows, applied to the summed stock value, 売価
                ' and quantities.
                If CDec(.Item("売価")) = CDec(0) Then
                    .Item("回転日数1") = 0
                Else
                    If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
                        .Item("回転日数1") = CDec(.Item("在庫上代")) / CDec(.Item("売価"))
                    ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
                        .Item("回転日数1") = (CDec(.Item("在庫上代")) / CDec(.Item("売価"))) * 7
                    ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
                        .Item("回転日数1") = (CDec(.Item("在庫上代")) / CDec(.Item("売価"))) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString, 7, 2))
                    End If
                End If
                If CDec(.Item("売数")) + CDec(.Item("ロス数")) = CDec(0) Then
                    .Item("回転日数2") = 0
                Else
                    If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
                        .Item("回転日数2") = CDec(.Item("在庫数")) / (CDec(.Item("売数")) + CDec(.Item("ロス数")))
                    ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
                        .Item("回転日数2") = (CDec(.Item("在庫数")) / (CDec(.Item("売数")) + CDec(.Item("ロス数")))) * 7
                    ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
                        .Item("回転日数2") = ((CDec(.Item("在庫数"))) / (CDec(.Item("売数")) + CDec(.Item("ロス数")))) * CDec(Mid(gobj日付管理.mintEnd月日付.ToString, 7, 2))
                    End If
                End If

                If CDec(.Item("売価")) + CDec(.Item("在庫上代")) = CDec(0) Then
                    .Item("消化率") = 0
                Else
                    .Item("消化率") = (CDec(.Item("売価")) / (CDec(.Item("売価")) + CDec(.Item("在庫上代")))) * 100
                End If
            End With

        End With

        With Me.CntFP
            .mcntFPintPbar(1) += intPbar \ 3
            Me.CntFP.cntsubFP_Disp(6)
        End With

        ' The date check or the rank limit can drop every row. An empty detail table also shows
        ' message 15, closes the form and returns False.
        If mdtb明細.Rows.Count = 0 Then
            gobjCommDB.FncGET_MSG(15, 0)
            MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly, "確認")
            Me.Close()
            Return False
        End If

        '-----------------------------
        mrs表1合計.DataSource = mdtb合計
        ' The single total row's header shows ＴＴＬ.
        mrs表1合計.RowHeaders.Cells(0, 0, 0).Value = "ＴＴＬ"

        '-----------------------------
        mrs表1明細.DataSource = mdtb明細
        '-----------------------------
        For intI = 0 To mdtb明細.Rows.Count - 1
            ' Row headers are numbered from 1 in table order.
            mrs表1明細.RowHeaders.Cells(intI, 0, 0).Value = intI + 1
        Next
        ' The selection starts on the first cell of the first detail row.
        mrs表1明細.ActivePosition = New MPosition(0, 0, 0)
        mrs表1明細.Redraw = True

        ' Once the data is shown, the bar is filled to its maximum and the footer message is
        ' cleared.
        CntFP.mcntFPintPbar(1) = CntFP.mcntFPintPbar(0)
        CntFP.cntsubFP_Disp(6)
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        Return True
    End Function

    ''' <summary>
    ''' Copies the stores ticked in the store picker into the aggregation form as a compact code
    ''' list. The list is emptied, each ticked code is appended, and mintTENPO_Free_MAX ends as the
    ''' count, so ticks at positions 0 and 2 of 3 give two codes and a count of 2.
    ''' </summary>
    Public Sub sub店舗_範囲_To_集計(ByVal Frm集計明細 As Frm集計明細.mFrm集計明細)
        Dim i As Integer
        Dim intTable As Integer
        Dim i最大 As Integer

        i最大 = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max
        With Frm集計明細
            intTable = -1
            .gPara基本(3).blnWhereFlag = True
            ' ReDim to −1 leaves an empty array, so codes from an earlier run do not remain.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For i = 0 To i最大 - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = True Then
                    intTable += 1
                    .mintTENPO_Free_MAX = intTable + 1
                    ' ReDim Preserve grows the list by one element per ticked entry and keeps the
                    ' codes already stored.
                    ReDim Preserve .mudtTENPO_SET(intTable)
                    .mudtTENPO_SET(intTable) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(i).intCd
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Department counterpart of the store copy. Ticked entries in the department picker become the
    ''' list on the aggregation form, mintBUMON_Free_MAX holds their count, and the department
    ''' filter flag is turned on.
    ''' </summary>
    Public Sub CollectItemRange(ByVal Frm集計明細 As Frm集計明細.mFrm集計明細)
        Dim i As Integer
        Dim intTable As Integer
        Dim i最大 As Integer

        i最大 = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mintBumon_Max
        With Frm集計明細
            intTable = -1
            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For i = 0 To i最大 - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(i).blnBSEL = True Then
                    intTable += 1
                    .mintBUMON_Free_MAX = intTable + 1
                    ReDim Preserve .mudtBUMON_SET(intTable)
                    .mudtBUMON_SET(intTable) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(i).intCd
                End If
            Next
        End With

    End Sub

    ''' <summary>
    ''' Opens a weekly breakdown for the clicked detail row, with message 37 shown while it is open.
    ''' </summary>
    Private Sub mrs表1明細_CellClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles mrs表1明細.CellClick

        Me.Cursor = Cursors.WaitCursor

        '明細のクリックイベント

        If gobjCommDB.FncGET_MSG(37, 37) Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        CntFP.cntsubFP_Disp(5)

        System.Windows.Forms.Application.DoEvents()

        Dim intRow As Integer

        ' The sheet's active row index is used directly as the row index into mdtb明細. This matches
        ' while the sheet shows the bound table in its own order.
        intRow = Me.mrs表1明細.ActiveMRowIndex
        ' A size number of 0 opens the colour-based weekly sales form; any other size opens the
        ' SKU form. Both receive the DataRow itself through ProSelRow.
        If CInt(mdtb明細.Rows(intRow).Item("ｻｲｽﾞ")) = 0 Then

            Dim cFrmSKU As New Frm週間色別売上数

            'フォームに選択行を渡す
            cFrmSKU.ProSelRow = mdtb明細.Rows(intRow)
            'フォーム表示

            cFrmSKU.ShowDialog()
            ' The modal form is disposed as soon as it closes, and a new one is created on the
            ' next click.
            cFrmSKU.Dispose()
        Else
            Dim cFrmSKU As New Frm週間SKU売上数

            'フォームに選択行を渡す

            cFrmSKU.ProSelRow = mdtb明細.Rows(intRow)

            'フォーム表示

            cFrmSKU.ShowDialog()
            cFrmSKU.Dispose()
        End If

        ' The footer message is cleared after the breakdown closes.
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes the CSV. It shows message 26, asks for a file through the shared gobjCommDB dialog,
    ''' then writes the header block and the detail lines. Status 0 proceeds, 1 is a cancel, 2 a
    ''' refused overwrite and any other value an error, each with its own footer message.
    ''' </summary>
    Private Sub subCSV書出処理()
        Dim strPATH As String
        Dim int返り As Integer

        If gobjCommDB.FncGET_MSG(26, 26) Then
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
        End If
        CntFP.cntsubFP_Disp(5)

        ' The dialog title and default name drop both full-width and half-width spaces from the
        ' title. The name adds "_", the program ID and ".csv".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' When gintIniCSV_WRITE_Last is 1, the dialog starts in the last-used folder; otherwise it
        ' starts in the configured default folder.
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        gobjCommDB.pfcCSV_Write_Main()

        strPATH = gobjCommDB.mstrCSV_Write_File_Name
        int返り = gobjCommDB.mintCSV_Write_Status

        If int返り = 0 Then     '正常終了
            ' Lines are written in order. The detail lines follow only when every header line
            ' succeeded, and the success message 27 follows only when all detail lines succeeded.
            If fncCSV_Write_Head() = True Then     'ＣＳＶファイルへの書き込み
                If fncCSV_Write_Item() Then

                    If gobjCommDB.FncGET_MSG(27, 27) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                    End If
                    CntFP.cntsubFP_Disp(5)

                    ' Only a completed CSV write records the folder as last used; the PDF path
                    ' does not update it.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If

        ElseIf int返り = 1 Then    'ユーザーキャンセル
            If gobjCommDB.FncGET_MSG(21, 21) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        ElseIf int返り = 2 Then   '上書き不許可
            If gobjCommDB.FncGET_MSG(22, 22) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        End If

    End Sub

    ''' <summary>
    ''' Writes the first line, the title and program ID in brackets, then the title block. This is
    ''' the only write that passes False as the second argument; every later line passes True.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strTITLE As String
        Dim blnFlag As Boolean

        strTITLE = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf
        '-- 値の設定 --'
        blnFlag = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strTITLE)

        'ＣＳＶタイトル
        If blnFlag = True Then
            blnFlag = fncCSV_Write_Title()
        End If

        ' On failure, message 20 is shown in a box and False is returned, so no detail lines are
        ' written.
        If blnFlag = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
        End If

        Return blnFlag

    End Function

    ''' <summary>
    ''' Writes the condition lines, the total header, the TTL line, a blank line and the detail
    ''' header. Each step runs only if the previous write succeeded.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strWork As String
        Dim blnFlag As Boolean

        'タイトル部
        strWork = gudt項目Data(24).mstrName.TrimEnd & Replace(lbl選択店舗.Text.TrimEnd, ",", "､")
        blnFlag = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork)

        If blnFlag Then
            strWork = gudt項目Data(25).mstrName.TrimEnd & lblシーズンFrom.Text.TrimEnd
            ' The To part of the season is added only when entry 25 allows a To value. Sort order,
            ' period and rank limit share the same line.
            If gudt項目Data(25).mintToTxtFlag <> 0 Then
                strWork = strWork & gudt項目Data(25).mstrName.TrimEnd & "～" & lblシーズンTo.Text.TrimEnd & ","
            Else
                strWork = strWork & ","
            End If
            strWork = strWork & gudt項目Data(27).mstrName.TrimEnd & lbl表示順内容.Text.TrimEnd & "," & _
                                gudt項目Data(28).mstrName.TrimEnd & lbl選択期間.Text.TrimEnd & "," & _
                                gudt項目Data(29).mstrName.TrimEnd & lbl指定順位.Text.TrimEnd & vbCrLf
            blnFlag = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork)
        End If

        If blnFlag Then
            '見出し部
            strWork = "ＴＴＬ," & gudt項目Data(31).mstrName.TrimEnd & ",,,,," & _
                                  gudt項目Data(32).mstrName.TrimEnd & "," & _
                                  gudt項目Data(33).mstrName.TrimEnd & "," & _
                                  gudt項目Data(34).mstrName.TrimEnd & "," & _
                                  gudt項目Data(35).mstrName.TrimEnd & "," & _
                                  gudt項目Data(36).mstrName.TrimEnd & ",," & _
                                  gudt項目Data(37).mstrName.TrimEnd & "," & _
                                  gudt項目Data(38).mstrName.TrimEnd & "," & _
                                  gudt項目Data(39).mstrName.TrimEnd & "," & _
                                  gudt項目Data(40).mstrName.TrimEnd & "," & _
                                  gudt項目Data(41).mstrName.TrimEnd & "," & _
                                  gudt項目Data(42).mstrName.TrimEnd & "," & _
                                  gudt項目Data(43).mstrName.TrimEnd & "," & _
                                  gudt項目Data(44).mstrName.TrimEnd
            ' The total header puts ＴＴＬ before the first name and leaves empty fields, so the
            ' names line up with the TTL values written next.
            blnFlag = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork)
        End If

        If blnFlag Then
            'ＴＴＬ
            strWork = "," & Replace(mdtb合計.Rows(0)("ｱｲﾃﾑ区分").ToString.TrimEnd, ",", "､") & ",,,,,"
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("仕入数")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("売数")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("在庫数")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("返品数")), "#0") & ","
            ' The double comma leaves one field empty, matching the double comma after entry 36 in
            ' the header.
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("下代率")), "#0.00") & ",,"
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("ロス率")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("粗利率")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("仕入高")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("実売")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("粗利高")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("回転日数1")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("回転日数2")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb合計.Rows(0)("消化率")), "#0.00")
            blnFlag = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork)
        End If

        If blnFlag Then
            ' An extra vbCrLf is written between the total block and the detail block.
            strWork = vbCrLf
            blnFlag = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork)
        End If

        If blnFlag Then
            '見出し部
            strWork = "順位," & gudt項目Data(46).mstrName.TrimEnd & "," & _
                                gudt項目Data(47).mstrName.TrimEnd & "," & _
                                gudt項目Data(48).mstrName.TrimEnd & "," & _
                                gudt項目Data(49).mstrName.TrimEnd & "," & _
                                gudt項目Data(50).mstrName.TrimEnd & "," & _
                                gudt項目Data(51).mstrName.TrimEnd & "," & _
                                gudt項目Data(52).mstrName.TrimEnd & "," & _
                                gudt項目Data(53).mstrName.TrimEnd & "," & _
                                gudt項目Data(54).mstrName.TrimEnd & "," & _
                                gudt項目Data(55).mstrName.TrimEnd & "," & _
                                gudt項目Data(56).mstrName.TrimEnd & "," & _
                                gudt項目Data(57).mstrName.TrimEnd & "," & _
                                gudt項目Data(58).mstrName.TrimEnd & "," & _
                                gudt項目Data(59).mstrName.TrimEnd & "," & _
                                gudt項目Data(60).mstrName.TrimEnd & "," & _
                                gudt項目Data(61).mstrName.TrimEnd & "," & _
                                gudt項目Data(62).mstrName.TrimEnd & "," & _
                                gudt項目Data(63).mstrName.TrimEnd & "," & _
                                gudt項目Data(64).mstrName.TrimEnd
            blnFlag = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork)
        End If

        If blnFlag = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
        End If

        Return blnFlag

    End Function

    ''' <summary>
    ''' Writes one line per detail row in table order, 20 fields starting with the rank, while the
    ''' bar counts rows. The first failed write shows message 20 and stops the loop. With no rows,
    ''' blnFlag stays False and False is returned; F8 calls this path only when the sheet has rows.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim strWork As String
        Dim intAllCol As Integer
        Dim objMsgData(0) As Object
        Dim objTitleData(0) As Object
        Dim lngPbar As Integer
        Dim blnFlag As Boolean

        '全体の列数設定
        intAllCol = mdtb明細.Columns.Count

        '値の設定
        lngPbar = 0
        ' The bar is re-based to the detail row count for this loop.
        CntFP.mcntFPintPbar(0) = mdtb明細.Rows.Count
        CntFP.mcntFPintPbar(1) = lngPbar
        For i As Integer = 0 To mdtb明細.Rows.Count - 1
            CntFP.mcntFPintPbar(1) += 1
            Me.CntFP.cntsubFP_Disp(6)

            strWork = Nothing
            ' Text fields are written as stored. Numbers use the same #0 and #0.00 formats as the
            ' TTL line, and each line ends with a comma after 消化率.
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("順位")), "#0") & ","
            strWork = strWork & CStr(mdtb明細.Rows(i)("ｱｲﾃﾑ")) & ","
            strWork = strWork & CStr(mdtb明細.Rows(i)("ﾌﾞﾗﾝﾄﾞ")) & ","
            strWork = strWork & CStr(mdtb明細.Rows(i)("品番")) & ","
            strWork = strWork & CStr(mdtb明細.Rows(i)("商品名")) & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("上代")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("仕入数")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("売数")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("在庫数")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("返品数")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("下代率")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("在庫日数")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("ロス率")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("粗利率")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("仕入高")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("実売")), "#0") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("粗利高")), "#0") & ","

            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("回転日数1")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("回転日数2")), "#0.00") & ","
            strWork = strWork & Format(CDec(mdtb明細.Rows(i)("消化率")), "#0.00") & ","

            blnFlag = gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork)

            If blnFlag = False Then
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Exit For
            End If

        Next

        Return blnFlag

    End Function

    ''' <summary>
    ''' Runs the shared file dialog for a PDF, using the same title, folder and name rules as the
    ''' CSV path but a .PDF filter. It shows the message for the outcome and returns the status: 0
    ''' chosen, 1 cancelled, 2 overwrite refused, other values errors. The caller prints only on 0.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer
        Dim strPATH As String
        Dim int返り As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()

        strPATH = gobjCommDB.mstrCSV_Write_File_Name
        int返り = gobjCommDB.mintCSV_Write_Status

        If int返り = 0 Then     '正常終了
            If gobjCommDB.FncGET_MSG(29, 29) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        ElseIf int返り = 1 Then    'ユーザーキャンセル
            If gobjCommDB.FncGET_MSG(21, 21) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        ElseIf int返り = 2 Then   '上書き不許可
            ' A refused overwrite shows message 23 here, where the CSV path shows 22.
            If gobjCommDB.FncGET_MSG(23, 23) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        Else
            If gobjCommDB.FncGET_MSG(20, 20) Then
                CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)

        End If

        Return int返り

    End Function

    '-----------------------------------------------------------------------------
    '[ 処理概要 ]画面初期化
    '[ 引数説明 ]
    '-----------------------------------------------------------------------------
    Private Sub sub画面初期化()
        ' Copies the range form's choices into the condition labels: store names, item names with
        ' 合計, season From and To, sort order and measure joined by ／, the period, and the rank
        ' limit.
        Dim strNAME As String

        strNAME = gFrmﾌﾟﾘﾝﾄ範囲.lbl店舗NmFrom.Text
        ' A trailing comma is trimmed, so "A,B," becomes "A,B".
        If Mid(strNAME, Len(strNAME), 1) = "," Then
            lbl選択店舗.Text = Mid(strNAME, 1, Len(strNAME) - 1)
        Else
            lbl選択店舗.Text = strNAME
        End If

        strNAME = gFrmﾌﾟﾘﾝﾄ範囲.lbl部門NmFrom.Text
        ' The item label is filled only when no product number was typed, using the same test as
        ' the aggregation. A name ending in a comma gets 合計 and any other gets ,合計, so "X" becomes
        ' "X,合計".
        If Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd) = 0 And _
           (Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text.TrimEnd) = 0 Or gudt項目Data(16).mintToTxtFlag = 0) Then
            If Mid(strNAME, Len(strNAME), 1) = "," Then
                lbl選択アイテム.Text = strNAME & "合計"
            Else
                lbl選択アイテム.Text = strNAME & ",合計"
            End If
        End If

        lblシーズンFrom.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt季節From.Text
        lblシーズンTo.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt季節To.Text

        If gFrmﾌﾟﾘﾝﾄ範囲.rbn1_1.Checked Then
            lbl表示順内容.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn1_1.Text.Trim
        Else
            lbl表示順内容.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn1_2.Text.Trim
        End If
        If gFrmﾌﾟﾘﾝﾄ範囲.rbn3_1.Checked Then
            lbl表示順内容.Text &= "／" & gFrmﾌﾟﾘﾝﾄ範囲.rbn3_1.Text.Trim
        Else
            lbl表示順内容.Text &= "／" & gFrmﾌﾟﾘﾝﾄ範囲.rbn3_2.Text.Trim
        End If

        If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
            lbl選択期間.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Text.Trim
        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
            lbl選択期間.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Text.Trim
        Else
            lbl選択期間.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Text.Trim
        End If

        ' Val reads non-numeric text as 0, which shows なし; a value of 15 shows 15位まで表示.
        If CInt(Val(gFrmﾌﾟﾘﾝﾄ範囲.txtレポートFrom.Text)) = 0 Then
            lbl指定順位.Text = "なし"
        Else
            lbl指定順位.Text = gFrmﾌﾟﾘﾝﾄ範囲.txtレポートFrom.Text & "位まで表示"
        End If
    End Sub

    '-----------------------------------------------------------------------------
    '[ 処理概要 ]Multi_Rowシートの画面定義の設定
    '[ 引数説明 ]
    '-----------------------------------------------------------------------------
    Private Sub sub表1画面定義設定()
        '-----------------------------------------------------------------------------
        '店舗
        '-----------------------------------------------------------------------------
        Me.lbl店舗.Visible = False
        ' Each condition label pair is hidden first and shown only when its item entry has a
        ' nonzero mintFlag. The caption goes at the entry's mintPosX and mintPosY, and the value
        ' label sits 1 pixel to the right of the caption's width.
        Me.lbl選択店舗.Visible = False
        If gudt項目Data(24).mintFlag <> 0 Then

            Me.lbl店舗.Visible = True
            Me.lbl選択店舗.Visible = True

            Me.lbl店舗.Top = gudt項目Data(24).mintPosY
            Me.lbl店舗.Left = gudt項目Data(24).mintPosX
            Me.lbl選択店舗.Top = gudt項目Data(24).mintPosY
            Me.lbl選択店舗.Left = Me.lbl店舗.Left + Me.lbl店舗.Width + 1
            Me.lbl店舗.Text = gudt項目Data(24).mstrName.TrimEnd
        End If

        '-----------------------------------------------------------------------------
        'シーズン 
        '-----------------------------------------------------------------------------
        Me.lblシーズン.Visible = False
        Me.lblシーズンFrom.Visible = False
        Me.lblシーズンから.Visible = False
        Me.lblシーズンTo.Visible = False
        ' Season visibility follows entry 19, the same entry the aggregation checks, while
        ' position and caption come from entry 25. The From-To labels appear only when entry 19
        ' allows a To value.
        If gudt項目Data(19).mintFlag <> 0 Then
            Me.lblシーズン.Visible = True
            Me.lblシーズンFrom.Visible = True

            Me.lblシーズン.Top = gudt項目Data(25).mintPosY
            Me.lblシーズン.Left = gudt項目Data(25).mintPosX
            Me.lblシーズンFrom.Top = gudt項目Data(25).mintPosY
            Me.lblシーズンFrom.Left = Me.lblシーズン.Left + Me.lblシーズン.Width + 1
            Me.lblシーズン.Text = gudt項目Data(25).mstrName.TrimEnd
            If gudt項目Data(19).mintToTxtFlag <> 0 Then
                Me.lblシーズンから.Visible = True
                Me.lblシーズンTo.Visible = True
                Me.lblシーズンから.Top = gudt項目Data(25).mintPosY
                Me.lblシーズンから.Left = Me.lblシーズンFrom.Left + Me.lblシーズンFrom.Width + 1
                Me.lblシーズンTo.Top = gudt項目Data(25).mintPosY
                Me.lblシーズンTo.Left = Me.lblシーズンから.Left + Me.lblシーズンから.Width + 1
            End If
        End If

        '-----------------------------------------------------------------------------
        'アイテム区分
        '-----------------------------------------------------------------------------
        Me.lblアイテム区分.Visible = False
        Me.lbl選択アイテム.Visible = False
        If gudt項目Data(26).mintFlag <> 0 Then
            Me.lblアイテム区分.Visible = True
            Me.lbl選択アイテム.Visible = True

            Me.lblアイテム区分.Top = gudt項目Data(26).mintPosY
            Me.lblアイテム区分.Left = gudt項目Data(26).mintPosX
            Me.lbl選択アイテム.Top = gudt項目Data(26).mintPosY
            Me.lbl選択アイテム.Left = Me.lblアイテム区分.Left + Me.lblアイテム区分.Width + 1
            Me.lblアイテム区分.Text = gudt項目Data(26).mstrName.TrimEnd
        End If

        '-----------------------------------------------------------------------------
        '表示順指定
        '-----------------------------------------------------------------------------
        Me.lbl表示順.Visible = False
        Me.lbl表示順内容.Visible = False
        If gudt項目Data(27).mintFlag <> 0 Then
            Me.lbl表示順.Visible = True
            Me.lbl表示順内容.Visible = True

            Me.lbl表示順.Top = gudt項目Data(27).mintPosY
            Me.lbl表示順.Left = gudt項目Data(27).mintPosX
            Me.lbl表示順内容.Top = gudt項目Data(27).mintPosY
            Me.lbl表示順内容.Left = Me.lbl表示順.Left + Me.lbl表示順.Width + 1
            Me.lbl表示順.Text = gudt項目Data(27).mstrName.TrimEnd
        End If

        '-------------------------------------------------------------------------------
        '売上期間 
        '-------------------------------------------------------------------------------
        Me.lbl売上期間.Visible = False
        Me.lbl選択期間.Visible = False
        If gudt項目Data(28).mintFlag <> 0 Then
            Me.lbl売上期間.Visible = True
            Me.lbl選択期間.Visible = True

            Me.lbl売上期間.Top = gudt項目Data(28).mintPosY
            Me.lbl売上期間.Left = gudt項目Data(28).mintPosX
            Me.lbl選択期間.Top = gudt項目Data(28).mintPosY
            Me.lbl選択期間.Left = Me.lbl売上期間.Left + Me.lbl売上期間.Width + 1
            Me.lbl売上期間.Text = gudt項目Data(28).mstrName.TrimEnd
        End If

        '-----------------------------------------------------------------------------
        '順位
        '-----------------------------------------------------------------------------
        Me.lbl順位.Visible = False
        Me.lbl指定順位.Visible = False
        If gudt項目Data(29).mintFlag <> 0 Then
            Me.lbl順位.Visible = True
            Me.lbl指定順位.Visible = True

            Me.lbl順位.Top = gudt項目Data(29).mintPosY
            Me.lbl順位.Left = gudt項目Data(29).mintPosX
            Me.lbl指定順位.Top = gudt項目Data(29).mintPosY
            Me.lbl指定順位.Left = Me.lbl順位.Left + Me.lbl順位.Width + 1
            Me.lbl順位.Text = gudt項目Data(29).mstrName.TrimEnd
        End If

        '-----------------------------------------------------------------------------
        'MULTI_ROW_SHEET1.1 合計
        '-----------------------------------------------------------------------------
        Me.mrs表1合計.Visible = False
        ' Each sheet is shown and placed only when its entry's flag is nonzero: entry 30 for the
        ' total sheet and entry 45 for the detail sheet.
        If gudt項目Data(30).mintFlag <> 0 Then
            Me.mrs表1合計.Visible = True
            Me.mrs表1合計.Top = gudt項目Data(30).mintPosY
            Me.mrs表1合計.Left = gudt項目Data(30).mintPosX
        End If

        '-----------------------------------------------------------------------------
        'MULTI_ROW_SHEET1.1 明細
        '-----------------------------------------------------------------------------
        Me.mrs表1明細.Visible = False
        If gudt項目Data(45).mintFlag <> 0 Then
            Me.mrs表1明細.Visible = True
            Me.mrs表1明細.Top = gudt項目Data(45).mintPosY
            Me.mrs表1明細.Left = gudt項目Data(45).mintPosX
        End If

        'Multi_Rowシートの項目名と幅設定
        Me.mrs表1合計.CornerHeaders.SetColumnWidth(CDbl(0), CDbl(50))
        With Me.mrs表1合計.ColumnHeaders
            .SetColumnWidth(CDbl(0), gudt項目Data(31).mintPosX)
            .SetColumnWidth(CDbl(1), gudt項目Data(32).mintPosX)
            .SetColumnWidth(CDbl(2), gudt項目Data(33).mintPosX)
            .SetColumnWidth(CDbl(3), gudt項目Data(34).mintPosX)
            .SetColumnWidth(CDbl(4), gudt項目Data(35).mintPosX)
            .SetColumnWidth(CDbl(5), gudt項目Data(36).mintPosX)
            .SetColumnWidth(CDbl(6), gudt項目Data(37).mintPosX)
            .SetColumnWidth(CDbl(7), gudt項目Data(38).mintPosX)
            .SetColumnWidth(CDbl(8), gudt項目Data(39).mintPosX)
            .SetColumnWidth(CDbl(9), gudt項目Data(40).mintPosX)
            .SetColumnWidth(CDbl(10), gudt項目Data(41).mintPosX)
            .SetColumnWidth(CDbl(11), gudt項目Data(42).mintPosX)
            .SetColumnWidth(CDbl(12), gudt項目Data(43).mintPosX)
            .SetColumnWidth(CDbl(13), gudt項目Data(44).mintPosX)
            .Cells(0, 0).Value = gudt項目Data(31).mstrName.Trim
            .Cells(1, 0).Value = gudt項目Data(32).mstrName.Trim
            .Cells(2, 0).Value = gudt項目Data(33).mstrName.Trim
            .Cells(3, 0).Value = gudt項目Data(34).mstrName.Trim
            .Cells(4, 0).Value = gudt項目Data(35).mstrName.Trim
            .Cells(5, 0).Value = gudt項目Data(36).mstrName.Trim
            .Cells(6, 0).Value = gudt項目Data(37).mstrName.Trim
            .Cells(7, 0).Value = gudt項目Data(38).mstrName.Trim
            .Cells(8, 0).Value = gudt項目Data(39).mstrName.Trim
            .Cells(9, 0).Value = gudt項目Data(40).mstrName.Trim
            .Cells(10, 0).Value = gudt項目Data(41).mstrName.Trim
            .Cells(11, 0).Value = gudt項目Data(42).mstrName.Trim
            .Cells(12, 0).Value = gudt項目Data(43).mstrName.Trim
            .Cells(13, 0).Value = gudt項目Data(44).mstrName.Trim
        End With

        ' The corner header is 50 wide on both sheets.
        Me.mrs表1明細.CornerHeaders.SetColumnWidth(CDbl(0), CDbl(50))
        With Me.mrs表1明細.ColumnHeaders
            .SetColumnWidth(CDbl(0), gudt項目Data(46).mintPosX)
            .SetColumnWidth(CDbl(1), gudt項目Data(47).mintPosX)
            .SetColumnWidth(CDbl(2), gudt項目Data(48).mintPosX)
            .SetColumnWidth(CDbl(3), gudt項目Data(49).mintPosX)
            .SetColumnWidth(CDbl(4), gudt項目Data(50).mintPosX)
            .SetColumnWidth(CDbl(5), gudt項目Data(51).mintPosX)
            .SetColumnWidth(CDbl(6), gudt項目Data(52).mintPosX)
            .SetColumnWidth(CDbl(7), gudt項目Data(53).mintPosX)
            .SetColumnWidth(CDbl(8), gudt項目Data(54).mintPosX)
            .SetColumnWidth(CDbl(9), gudt項目Data(55).mintPosX)
            .SetColumnWidth(CDbl(10), gudt項目Data(56).mintPosX)
            .SetColumnWidth(CDbl(11), gudt項目Data(57).mintPosX)
            .SetColumnWidth(CDbl(12), gudt項目Data(58).mintPosX)
            .SetColumnWidth(CDbl(13), gudt項目Data(59).mintPosX)
            .SetColumnWidth(CDbl(14), gudt項目Data(60).mintPosX)
            .SetColumnWidth(CDbl(15), gudt項目Data(61).mintPosX)
            .SetColumnWidth(CDbl(16), gudt項目Data(62).mintPosX)
            .SetColumnWidth(CDbl(17), gudt項目Data(63).mintPosX)
            .SetColumnWidth(CDbl(18), gudt項目Data(64).mintPosX)
            .Cells(0, 0).Value = gudt項目Data(46).mstrName.Trim
            .Cells(1, 0).Value = gudt項目Data(47).mstrName.Trim
            .Cells(2, 0).Value = gudt項目Data(48).mstrName.Trim
            .Cells(3, 0).Value = gudt項目Data(49).mstrName.Trim
            .Cells(4, 0).Value = gudt項目Data(50).mstrName.Trim
            .Cells(5, 0).Value = gudt項目Data(51).mstrName.Trim
            .Cells(6, 0).Value = gudt項目Data(52).mstrName.Trim
            .Cells(7, 0).Value = gudt項目Data(53).mstrName.Trim
            .Cells(8, 0).Value = gudt項目Data(54).mstrName.Trim
            .Cells(9, 0).Value = gudt項目Data(55).mstrName.Trim
            .Cells(10, 0).Value = gudt項目Data(56).mstrName.Trim
            .Cells(11, 0).Value = gudt項目Data(57).mstrName.Trim
            .Cells(12, 0).Value = gudt項目Data(58).mstrName.Trim
            .Cells(13, 0).Value = gudt項目Data(59).mstrName.Trim
            .Cells(14, 0).Value = gudt項目Data(60).mstrName.Trim
            .Cells(15, 0).Value = gudt項目Data(61).mstrName.Trim
            .Cells(16, 0).Value = gudt項目Data(62).mstrName.Trim
            .Cells(17, 0).Value = gudt項目Data(63).mstrName.Trim
            .Cells(18, 0).Value = gudt項目Data(64).mstrName.Trim
        End With

    End Sub

End Class
