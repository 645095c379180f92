' Shows sales, purchase and stock quantities for one product row handed in by the caller, as a
' one-row total grid and a detail grid with one row per store and a three-column block per color.
' Load places the controls from the gudt項目Data screen definition, keeps the stores whose group
' matches the chosen groups and seeds the detail table with a TTL row plus one row per kept store.
' Shown sets up the function-key panel and calls fnc明細集計. That function runs mFrm集計明細 twice, first
' for table 1 and then for table 2, grows the color columns through subAddColumns and finally
' writes column totals into the TTL row. F3 and F12 zero the numeric detail cells and rerun the
' aggregation, while F10 and F11 pass the same product row and date to other report forms.
Imports GrapeCity.Win.ElTabelle.Editors
Imports GrapeCity.Win.ElTabelle

Public Class Frm店別色別売上在庫数
    '-------------------------------------------------------------
    'ファンクションキー定数
    '-------------------------------------------------------------
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F印刷 As Integer = 5
    Private Const F即印刷 As Integer = 6
    Private Const FＰＤＦ As Integer = 7
    Private Const FＣＳＶ As Integer = 8
    Private Const F在庫ﾌｫﾛｰ As Integer = 10
    Private Const F店間移動 As Integer = 11
    Private Const F表示 As Integer = 12

#Region "フォーム変数"

    '-------------------------------------------------------------
    'テーブル定義
    '-------------------------------------------------------------
    Private mdtb合計 As New DataTable
    ''' <summary>
    ''' mdtb明細 holds the TTL row and one row per kept store: 店舗CD and 店舗名, then 売/仕/在 columns for
    ''' each color. mdtb合計, above, holds a single copy of SelRow for the total grid.
    ''' </summary>
    Private mdtb明細 As New DataTable
    ''' <summary>
    ''' Per-color work table of the first query pass; each aggregation replaces it with a sorted
    ''' copy.
    ''' </summary>
    Private mdtbTTL As New DataTable


    '-------------------------------------------------------------
    '選択行（レコード）
    '-------------------------------------------------------------
    Private SelRow As DataRow

    '集計
    Private mFrm集計明細 As New Frm集計明細.mFrm集計明細

    ''' <summary>
    ''' Editor taken from the detail template's first cell in Load and assigned to every color cell
    ''' that subAddColumns creates.
    ''' </summary>
    Private mobjEditor As GridEditor
    ''' <summary>
    ''' Working copy of the detail grid template: it is read from the grid, changed, and assigned
    ''' back to the grid.
    ''' </summary>
    Private mobjTemplate As New Template

    ''' <summary>
    ''' Stores kept by Load, with code, group, 部課CD and name; subAddColumns walks this table to zero
    ''' each new column for every store.
    ''' </summary>
    Private mdtb店舗 As New DataTable
    ''' <summary>
    ''' Detail-grid row numbers of kept stores whose 部課CD is 1; Shown tints these rows.
    ''' </summary>
    Private mintJigyobu() As Integer
    ''' <summary>
    ''' Groups whose stores are listed; filled in Load.
    ''' </summary>
    Private mintGroup() As Integer

    ''' <summary>
    ''' Reference date as an eight-digit integer, set by the caller before the form is shown; it
    ''' drives the first query and the displayed date.
    ''' </summary>
    Public mint基準日 As Integer

#End Region

#Region "プロパティ"

    ' 選択行（レコード）を受取る
    Public WriteOnly Property ProSelRow() As DataRow
        Set(value As DataRow)
            ' SelRow must be set before the form is shown, because fnc明細集計 copies its table into
            ' the total grid and reads its 品番 column.
            SelRow = value
        End Set
    End Property

#End Region

#Region "画面共通処理"

    '------------------------------------------------------------------------------------
    '　機能：キーダウンイベント
    '　引数：sender     : コントロール
    '　　　：e          : キー情報
    '　戻値：無し
    '------------------------------------------------------------------------------------
    Private Sub Frm店別色別売上在庫数_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Holding Shift switches the function-key panel to display state 2, and KeyUp switches it
        ' back to 1.
        If e.KeyCode = System.Windows.Forms.Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2) ' ファンクションキーパネルに反映
        ElseIf e.KeyCode >= System.Windows.Forms.Keys.F1 And e.KeyCode <= System.Windows.Forms.Keys.F24 Then
            ' F1..F24 become 1..24 (F5 gives 5), the same numbering as the constants tested in
            ' CntFP_cntFkey_Down.
            CntFP.cntFkey_Down_Chk(e.KeyCode - System.Windows.Forms.Keys.F1 + 1)
        Else
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.Home
                    ' Home opens the calendar only while the date box is enabled. gintTag 71 is
                    ' the same item number Load uses to place the date controls.
                    If txt基準日.Enabled Then
                        gintTag = 71
                        mFrmSK5006.subｶﾚﾝﾀﾞｰ処理(txt基準日)

                    End If
            End Select
        End If
    End Sub

    '------------------------------------------------------------------------------------
    '　機能：キーアップイベント
    '　引数：sender     : コントロール
    '　　　：e          : キー情報
    '　戻値：無し
    '------------------------------------------------------------------------------------
    Private Sub Frm店別色別売上在庫数_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = System.Windows.Forms.Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1) ' ファンクションキーパネルに反映
        End If
        ' Every key-up is marked handled, not only Shift.
        e.Handled = True


    End Sub


    '------------------------------------------------------------------------------------
    '　処理概要：フォームロード
    '　引　　数：sender     コントロール
    '　　　　　：e          イベント
    '　戻り　値：無し
    '------------------------------------------------------------------------------------
    Private Sub Frm店別色別売上在庫数_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Dim objAction(0) As MKeyAction
        Me.Cursor = Cursors.WaitCursor
        ' Grid painting stays off through Load and is turned back on only in Shown, after the data
        ' is bound and the rows are colored.
        mrs表3明細.Redraw = False

        '-------------------------------------------------------------
        '各項目の位置、サイズを設定
        '-------------------------------------------------------------
        '基準日
        lbl基準日.Visible = False
        txt基準日.Visible = False
        cbo基準日.Visible = False
        ' Items 71, 72 and 73 control the date controls, the total grid and the detail grid. A
        ' zero mintFlag hides them; otherwise they go to the item's position, with the date box
        ' and calendar button chained to the right of the label with a 1-pixel gap.
        If gudt項目Data(71).mintFlag <> 0 Then
            lbl基準日.Visible = True
            txt基準日.Visible = True
            cbo基準日.Visible = True

            lbl基準日.Top() = gudt項目Data(71).mintPosY
            lbl基準日.Left() = gudt項目Data(71).mintPosX

            txt基準日.Top() = gudt項目Data(71).mintPosY
            txt基準日.Left() = lbl基準日.Left + lbl基準日.Width + 1
            cbo基準日.Top() = gudt項目Data(71).mintPosY
            cbo基準日.Left() = txt基準日.Left + txt基準日.Width + 1
        End If

        mrs表3合計.Visible = False
        If gudt項目Data(72).mintFlag <> 0 Then
            mrs表3合計.Visible = True
            mrs表3合計.Top() = gudt項目Data(72).mintPosY
            mrs表3合計.Left() = gudt項目Data(72).mintPosX

        End If

        mrs表3明細.Visible = False
        If gudt項目Data(73).mintFlag <> 0 Then
            mrs表3明細.Visible = True
            mrs表3明細.Top() = gudt項目Data(73).mintPosY
            mrs表3明細.Left() = gudt項目Data(73).mintPosX

        End If
        mrs表3合計.CornerHeaders.SetColumnWidth(0, 130)
        ' Column n of the total grid takes its width and caption from item n+46, for columns 0 to
        ' 18. Widths are scaled to 80 percent, so an item width of 100 becomes 80.
        mrs表3合計.ColumnHeaders.SetColumnWidth(0, CInt(gudt項目Data(46).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(1, CInt(gudt項目Data(47).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(2, CInt(gudt項目Data(48).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(3, CInt(gudt項目Data(49).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(4, CInt(gudt項目Data(50).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(5, CInt(gudt項目Data(51).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(6, CInt(gudt項目Data(52).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(7, CInt(gudt項目Data(53).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(8, CInt(gudt項目Data(54).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(9, CInt(gudt項目Data(55).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(10, CInt(gudt項目Data(56).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(11, CInt(gudt項目Data(57).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(12, CInt(gudt項目Data(58).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(13, CInt(gudt項目Data(59).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(14, CInt(gudt項目Data(60).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(15, CInt(gudt項目Data(61).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(16, CInt(gudt項目Data(62).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(17, CInt(gudt項目Data(63).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders.SetColumnWidth(18, CInt(gudt項目Data(64).mintPosX * 0.8))
        mrs表3合計.ColumnHeaders(0, 0).Value = gudt項目Data(46).mstrName.Trim
        mrs表3合計.ColumnHeaders(1, 0).Value = gudt項目Data(47).mstrName.Trim
        mrs表3合計.ColumnHeaders(2, 0).Value = gudt項目Data(48).mstrName.Trim
        mrs表3合計.ColumnHeaders(3, 0).Value = gudt項目Data(49).mstrName.Trim
        mrs表3合計.ColumnHeaders(4, 0).Value = gudt項目Data(50).mstrName.Trim
        mrs表3合計.ColumnHeaders(5, 0).Value = gudt項目Data(51).mstrName.Trim
        mrs表3合計.ColumnHeaders(6, 0).Value = gudt項目Data(52).mstrName.Trim
        mrs表3合計.ColumnHeaders(7, 0).Value = gudt項目Data(53).mstrName.Trim
        mrs表3合計.ColumnHeaders(8, 0).Value = gudt項目Data(54).mstrName.Trim
        mrs表3合計.ColumnHeaders(9, 0).Value = gudt項目Data(55).mstrName.Trim
        mrs表3合計.ColumnHeaders(10, 0).Value = gudt項目Data(56).mstrName.Trim
        mrs表3合計.ColumnHeaders(11, 0).Value = gudt項目Data(57).mstrName.Trim
        mrs表3合計.ColumnHeaders(12, 0).Value = gudt項目Data(58).mstrName.Trim
        mrs表3合計.ColumnHeaders(13, 0).Value = gudt項目Data(59).mstrName.Trim
        mrs表3合計.ColumnHeaders(14, 0).Value = gudt項目Data(60).mstrName.Trim
        mrs表3合計.ColumnHeaders(15, 0).Value = gudt項目Data(61).mstrName.Trim
        mrs表3合計.ColumnHeaders(16, 0).Value = gudt項目Data(62).mstrName.Trim
        mrs表3合計.ColumnHeaders(17, 0).Value = gudt項目Data(63).mstrName.Trim
        mrs表3合計.ColumnHeaders(18, 0).Value = gudt項目Data(64).mstrName.Trim

        mrs表3明細.CornerHeaders.SetColumnWidth(0, 100)

        ' The editor of the first template cell is kept so that subAddColumns can reuse it for
        ' every color column.
        mobjTemplate = mrs表3明細.Template
        mobjEditor = mrs表3明細.Template.Cells(0, 0).Editor
        '---------------------------------------------------------------
        '変数の初期化
        '---------------------------------------------------------------

        mobjTemplate.ColumnHeaders.MaxColumns = 1
        ' Shrinking the template to one column drops any color columns. subAddColumns treats a
        ' header count below 3 as empty and starts its first block at column 0.
        mobjTemplate.Cells.MaxColumns = 1
        mrs表3明細.Template = mobjTemplate

        ' The detail table is rebuilt from scratch: columns are removed from last to first and
        ' only 店舗CD and 店舗名 are added back; subAddColumns appends the numeric color columns later.
        mdtb明細.Clear()
        For ii = mdtb明細.Columns.Count - 1 To 0 Step -1
            mdtb明細.Columns.Remove(mdtb明細.Columns(ii).ColumnName)
        Next
        mdtb明細.Columns.Add("店舗CD", GetType(Integer))
        mdtb明細.Columns.Add("店舗名", GetType(String))
        ' Row 0 is the TTL row with store code 0. fnc明細集計 overwrites its numbers with the sum of
        ' all other rows, and Shown colors it with gColBTTL.
        Dim mrData As DataRow = mdtb明細.NewRow
        mrData("店舗CD") = 0
        mrData("店舗名") = "ＴＴＬ"
        mdtb明細.Rows.Add(mrData)
        ' The store work table keeps its columns between uses, so columns are added only when it
        ' has none.
        If mdtb店舗.Columns.Count = 0 Then
            mdtb店舗.Columns.Add("店舗CD", GetType(Integer))
            mdtb店舗.Columns.Add("ｸﾞﾙｰﾌﾟ", GetType(Integer))
            mdtb店舗.Columns.Add("部課CD", GetType(Integer))
            mdtb店舗.Columns.Add("店舗名", GetType(String))
        End If
        ' When item 1 has mintFlag 10, every group ticked in the store selection form is used.
        ' Otherwise the group of the single store in txt店舗From is used, and mintGroup stays
        ' Nothing if that store is not found.
        If gudt項目Data(1).mintFlag = 10 Then
            For i = 0 To gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET.Length - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(i).blnGSEL Then
                    If mintGroup Is Nothing Then
                        ReDim mintGroup(0)
                    Else
                        ' ReDim Preserve to the current length grows the array by one slot, which
                        ' the next line fills.
                        ReDim Preserve mintGroup(mintGroup.Length)
                    End If
                    mintGroup(mintGroup.Length - 1) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(i).intGroup
                End If
            Next i
        Else
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = CInt(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text)
            If gobjTenpo.fnc店舗_get Then
                ReDim mintGroup(0)
                mintGroup(0) = gobjTenpo.mudtTENPO(0).mintGRUP
            End If

        End If


        ' Each store in gdtb店舗 is read from the store master and kept only when its group is in
        ' mintGroup. Stores missing from the master are skipped, and if no group was resolved the
        ' loop stops at the first store found, leaving only the TTL row.
        For i = 0 To gdtb店舗.Rows.Count - 1
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = CInt(gdtb店舗.Rows(i).Item("CD"))
            If gobjTenpo.fnc店舗_get Then
                If mintGroup Is Nothing Then
                    Exit For
                End If
                For grp As Integer = 0 To mintGroup.Length - 1
                    If gobjTenpo.mudtTENPO(0).mintGRUP = mintGroup(grp) Then
                        ' GoTo ADD_TENPO acts as a found flag for the inner group loop; falling
                        ' out of that loop reaches GoTo NEXT_TENPO and skips the store.
                        GoTo ADD_TENPO
                    End If
                Next grp
                GoTo NEXT_TENPO
ADD_TENPO:
                ' For a store with 部課CD 1, its future grid row is recorded. The index is taken
                ' before the row is added, and the +1 allows for the TTL row, so the first kept
                ' store gets row 1.
                If gobjTenpo.mudtTENPO(0).mintBUKACD = 1 Then
                    If mintJigyobu Is Nothing Then
                        ReDim mintJigyobu(0)
                    Else
                        ReDim Preserve mintJigyobu(mintJigyobu.Length)
                    End If
                    mintJigyobu(mintJigyobu.Length - 1) = mdtb店舗.Rows.Count + 1
                End If
                ' Each kept store gets a row in both mdtb店舗 and mdtb明細, so every mdtb店舗 code has a
                ' matching detail row, which subAddColumns depends on when it finds and zeros
                ' them.
                mrData = mdtb店舗.NewRow
                mrData("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                mrData("ｸﾞﾙｰﾌﾟ") = gobjTenpo.mudtTENPO(0).mintGRUP
                mrData("部課CD") = gobjTenpo.mudtTENPO(0).mintBUKACD
                mrData("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                mdtb店舗.Rows.Add(mrData)

                mrData = mdtb明細.NewRow
                mrData("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                mrData("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                mdtb明細.Rows.Add(mrData)

            End If
NEXT_TENPO:
        Next

        objAction(0) = MKeyAction.Stop     'カーソルを指定された移動方向のセル書式の最後に移動
        mrs表3明細.Shortcuts.Add( _
                    Keys.Enter, objAction)

    End Sub

    '------------------------------------------------------------------------------------
    '　処理概要：フォーム表示
    '　引　　数：sender     コントロール
    '　　　　　：e          イベント
    '　戻り　値：無し
    '------------------------------------------------------------------------------------
    Private Sub Frm店別色別売上在庫数_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown

        ' The header title comes from the memo of item 72. Header slots 1 to 9 are copied from the
        ' print-range form, and slot 11 shows the printer only when one is configured.
        gHeaderTitle = gudt項目Data(72).mstrMemo1.TrimEnd ' ヘッダータイトル設定
        ' タイトルバーの設定
        CntHP.mcntHP_Init()
        CntHP.mcntHP_NAME(0) = gHeaderTitle
        For i = 1 To 9
            CntHP.mcntHP_NAME(i) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(i)
        Next
        If Len(mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
            CntHP.mcntHP_NAME(11) = mFrmSK5006.mXml画面定義.Xmlプリンター
        End If
        CntHP.mcntHP_Disp()


        ' ファンクションキー初期化
        CntFP.mcntFP_Init()
        ' Each key slot gets an enabled flag, label, caption and colors. F3 and F12 start
        ' disabled, and F5 to F8 follow gblnPrint.
        CntFP.mcntFPintF_FUNC(0) = True
        ' F1:戻る
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F" & F終了
        CntFP.mcntFPstrB_NAME(F終了) = "戻る"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(F終了) = Color.Black
        ' F3:中止
        CntFP.mcntFPintF_FUNC(F中止) = False
        CntFP.mcntFPstrL_NAME(F中止) = "F" & F中止
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(F中止) = Color.Red
        ' F5:印刷
        CntFP.mcntFPintF_FUNC(F印刷) = gblnPrint
        CntFP.mcntFPstrL_NAME(F印刷) = "F" & F印刷
        CntFP.mcntFPstrB_NAME(F印刷) = "印刷"
        CntFP.mcntFPcolBColor(F印刷) = gcolB表示
        CntFP.mcntFPcolFColor(F印刷) = gcolF表示
        ' F6:即印刷
        CntFP.mcntFPintF_FUNC(F即印刷) = gblnPrint
        CntFP.mcntFPstrL_NAME(F即印刷) = "F" & F即印刷
        CntFP.mcntFPstrB_NAME(F即印刷) = "即印刷"
        CntFP.mcntFPcolBColor(F即印刷) = gcolB即印字
        CntFP.mcntFPcolFColor(F即印刷) = gcolF即印字
        ' F7:ＰＤＦ
        CntFP.mcntFPintF_FUNC(FＰＤＦ) = gblnPrint
        CntFP.mcntFPstrL_NAME(FＰＤＦ) = "F" & FＰＤＦ
        CntFP.mcntFPstrB_NAME(FＰＤＦ) = "ＰＤＦ"
        CntFP.mcntFPcolBColor(FＰＤＦ) = gcolBＰＤＦ
        CntFP.mcntFPcolFColor(FＰＤＦ) = gcolFＰＤＦ
        ' F8:ＣＳＶ
        CntFP.mcntFPintF_FUNC(FＣＳＶ) = gblnPrint
        CntFP.mcntFPstrL_NAME(FＣＳＶ) = "F" & FＣＳＶ
        CntFP.mcntFPstrB_NAME(FＣＳＶ) = "ＣＳＶ"
        CntFP.mcntFPcolBColor(FＣＳＶ) = gcolBＣＳＶ
        CntFP.mcntFPcolFColor(FＣＳＶ) = gcolFＣＳＶ
        'F10 フォロー
        CntFP.mcntFPintF_FUNC(F在庫ﾌｫﾛｰ) = True
        CntFP.mcntFPstrL_NAME(F在庫ﾌｫﾛｰ) = "F" & F在庫ﾌｫﾛｰ
        CntFP.mcntFPstrB_NAME(F在庫ﾌｫﾛｰ) = "フォロー"
        CntFP.mcntFPcolBColor(F在庫ﾌｫﾛｰ) = gcolB在庫ﾌｫﾛｰ
        CntFP.mcntFPcolFColor(F在庫ﾌｫﾛｰ) = gcolF在庫ﾌｫﾛｰ
        'F11 店間移動
        CntFP.mcntFPintF_FUNC(F店間移動) = True
        CntFP.mcntFPstrL_NAME(F店間移動) = "F" & F店間移動
        CntFP.mcntFPstrB_NAME(F店間移動) = "店間移動"
        CntFP.mcntFPcolBColor(F店間移動) = gcolB店間移動
        CntFP.mcntFPcolFColor(F店間移動) = gcolF店間移動

        'F12表示
        CntFP.mcntFPintF_FUNC(F表示) = False
        CntFP.mcntFPstrL_NAME(F表示) = "F" & F表示
        CntFP.mcntFPstrB_NAME(F表示) = "表示"
        CntFP.mcntFPcolBColor(F表示) = gcolB表示
        CntFP.mcntFPcolFColor(F表示) = gcolF表示

        ' The date box and calendar button are disabled here, so the Home-key and calendar paths
        ' do nothing on this screen.
        txt基準日.Enabled = False
        cbo基準日.Enabled = False


        '---------------------------------------------------------------
        ' ファンクションキーパネル操作の設定
        '---------------------------------------------------------------
        ' 設定適用
        CntFP.cntsubFP_Disp(1) ' ファンクションキーパネルに反映

        ' The 0000/00/00 pattern inserts slashes after the fourth and sixth digits of the
        ' eight-digit date; later code removes them with Replace to get the integer back.
        txt基準日.Text = Format(mint基準日, "0000/00/00")
        ' When the aggregation finds nothing, it has already shown a message and asked the form to
        ' close, so the row coloring below is skipped.
        If fnc明細集計() = False Then Exit Sub

        mrs表3明細.MRows(0).BackColor = gColBTTL
        ' Rows recorded in mintJigyobu during Load are tinted gColB本店; the indices match
        ' detail-table positions because row 0 is TTL.
        If mintJigyobu IsNot Nothing Then
            For l集合 = 0 To mintJigyobu.Length - 1
                mrs表3明細.MRows(mintJigyobu(l集合)).BackColor = gColB本店
            Next
        End If
        mrs表3明細.Redraw = True
        mrs表3明細.Focus()

        Me.Cursor = Cursors.Default

    End Sub

#End Region

#Region "ファンクションキー処理"
    '------------------------------------------------------------------------------------
    '　機能：ファンクションキーダウンイベント
    '　引数：e     : ファンクションキーの番号
    '　戻値：無し
    '------------------------------------------------------------------------------------
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Dim frmP As Frm本部在庫ﾌｫﾛｰ表
        Dim frmP2 As Frm店間移動表

        '---------------------------------------------------------------
        '各ファンクションキーのクリック処理をジャンプ
        '---------------------------------------------------------------
        Me.Cursor = Cursors.WaitCursor
        ' The first Select handles closing and F3. F3 restores the date text from mint基準日, zeros
        ' every numeric cell (from column 2, after 店舗CD and 店舗名) and reruns the aggregation. The
        ' zeroing is needed because fnc明細集計 adds onto existing values instead of overwriting them.
        Select Case e
            Case F終了
                ' 閉じる
                Me.Close()
            Case F中止
                'ファンクションキーを元に戻す
                txt基準日.Text = Format(mint基準日, "0000/00/00")
                mrs表3明細.Redraw = False
                ' The grid is unbound before the table is changed; fnc明細集計 binds it again at its
                ' end.
                mrs表3明細.DataSource = Nothing
                For row = 0 To mdtb明細.Rows.Count - 1
                    For cl As Integer = 2 To mdtb明細.Columns.Count - 1
                        mdtb明細.Rows(row).Item(cl) = 0
                    Next
                Next
                fnc明細集計()

                mrs表3明細.MRows(0).BackColor = gColBTTL
                mrs表3明細.Redraw = True

                mrs表3明細.Focus()
        End Select
        ' gblnErr_On is a shared error flag: when it is set, it is cleared and the rest of the
        ' handling for this key is skipped.
        If gblnErr_On Then
            gblnErr_On = False
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        '---------------------------------------------------------------
        '各ファンクションキーのクリック処理をジャンプ
        '---------------------------------------------------------------
        Select Case e
            Case F印刷
            Case F即印刷
            Case FＰＤＦ
            Case FＣＳＶ
                '---------------------------------------------------------------
                'フォロー表示
                '---------------------------------------------------------------
            Case F在庫ﾌｫﾛｰ
                ' A panel message from message master 37 is shown while the report form is built,
                ' and DoEvents lets the panel repaint. The same product row and the displayed
                ' date, as an integer, are then passed before the modal dialog opens, and the
                ' message is cleared after the dialog closes.
                With gobjCommDB
                    If .FncGET_MSG(37, 37) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)
                System.Windows.Forms.Application.DoEvents()
                frmP = New Frm本部在庫ﾌｫﾛｰ表
                frmP.ProSelRow = SelRow ' 選択行（レコード）を受渡し
                frmP.mint基準日 = CInt(Replace(txt基準日.Text, "/", ""))
                frmP.ShowDialog()
                frmP.Dispose()
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            Case F店間移動
                With gobjCommDB
                    If .FncGET_MSG(37, 37) Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                CntFP.cntsubFP_Disp(5)
                System.Windows.Forms.Application.DoEvents()
                frmP2 = New Frm店間移動表
                frmP2.ProSelRow = SelRow ' 選択行（レコード）を受渡し
                frmP2.mint基準日 = CInt(Replace(txt基準日.Text, "/", ""))
                frmP2.ShowDialog()
                frmP2.Dispose()
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            ' F12 repeats the F3 reload, except that the displayed date is kept.
            Case F表示
                mrs表3明細.Redraw = False
                mrs表3明細.DataSource = Nothing
                For row = 0 To mdtb明細.Rows.Count - 1
                    For cl As Integer = 2 To mdtb明細.Columns.Count - 1
                        mdtb明細.Rows(row).Item(cl) = 0
                    Next
                Next
                fnc明細集計()

                mrs表3明細.MRows(0).BackColor = gColBTTL
                mrs表3明細.Redraw = True

                mrs表3明細.Focus()
        End Select
        mrs表3明細.Focus()
        Me.Cursor = Cursors.Default
        e = 0

    End Sub
    '------------------------------------------------------------------------------------
    '　 機能：明細集計
    '　引数：
    '　戻値：
    '------------------------------------------------------------------------------------
    Private Function fnc明細集計() As Boolean

        ' Returns True once both grids are bound, or False after telling the user there is no data
        ' and asking the form to close. Progress uses CntFP.mcntFPintPbar: element 1 is advanced
        ' step by step and finally set equal to element 0.
        Dim ii As Integer, colName As String
        Dim wsum As Decimal, val As Decimal
        Dim dr As DataRow
        Dim i As Integer, N As Integer, Fcell As Integer
        Dim Keys(2) As DataColumn
        Dim FindKey(2) As Object
        Dim buf As Long
        Dim buf2 As Integer = 0
        Dim sbef As Integer
        Dim ebef As Integer
        Dim shop As Integer
        Dim synohn0 As Boolean
        Dim rtn As Integer
        Dim dt As DataTable
        Dim s並び順 As String
        Dim dv As DataView
        Dim drv As DataRowView

        With gobjCommDB
            If .FncGET_MSG(37, 37) Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(5)
        '--------------------
        '項目を追加
        '--------------------
        CntFP.mcntFPintPbar(0) = 20
        CntFP.mcntFPintPbar(1) = 1
        CntFP.cntsubFP_Disp(6)
        mdtb合計.Clear()
        ' mdtb合計 mirrors the caller's columns. Columns are added only from its current count
        ' onward, so the first call copies the whole schema and later calls add none. A single row
        ' then copies SelRow value by value under the same names.
        For ii = mdtb合計.Columns.Count To SelRow.Table.Columns.Count - 1
            mdtb合計.Columns.Add(SelRow.Table.Columns(ii).ColumnName, SelRow.Table.Columns(ii).DataType)
        Next
        dr = mdtb合計.NewRow
        For ii = 0 To SelRow.Table.Columns.Count - 1
            colName = SelRow.Table.Columns(ii).ColumnName
            dr.Item(colName) = SelRow(colName)
        Next
        mdtb合計.Rows.Add(dr)

        ' mFrm集計明細 is the query engine. gPara基本 entries get grouping orders, gPara取得 entries
        ' choose the figures to fetch with intTotal41..43 weights of 1 or -1, index hints are set,
        ' and the product range is narrowed to the single 品番 of SelRow.
        With mFrm集計明細
            .gcnnMate = gobjCommDB.mcnnMate
            .gobjCommDB = gobjCommDB
            .subPara_new()
            .gintDataTableNo = 1        ' データテーブルNo設定 1:合計 2:単品
            .gintBaraType = 0         ' 0:ｶﾗｰ・ｻｲｽﾞあり 1:バラ品番デ
            .gblnFrmDisp = True         ' フォーム表示
            .gintTanaDate = 0
            .WindowState = System.Windows.Forms.FormWindowState.Minimized
            '---------------------------------------------------------------
            '基本
            '---------------------------------------------------------------
            .gPara基本(1).intGroup = 7
            .gPara基本(3).intGroup = 4
            .gPara基本(6).intGroup = 5
            .gPara基本(8).intGroup = 6
            .gPara基本(10).intGroup = 3
            .gPara基本(26).intGroup = 2
            .gPara基本(27).intGroup = 0
            .gPara基本(28).intGroup = 1


            '---------------------------------------------------------------
            '取得
            '---------------------------------------------------------------
            .gPara取得(41).blnGetFlag = True
            .gPara取得(42).blnGetFlag = True
            .gPara取得(43).blnGetFlag = True

            .gPara取得(1).blnGetFlag = True
            .gPara取得(1).intTotal41 = 1
            .gPara取得(7).blnGetFlag = True
            .gPara取得(7).intTotal41 = 1
            .gPara取得(8).blnGetFlag = True
            .gPara取得(8).intTotal41 = 1
            .gPara取得(10).blnGetFlag = True
            .gPara取得(10).intTotal41 = 1
            .gPara取得(11).blnGetFlag = True
            .gPara取得(11).intTotal41 = -1
            .gPara取得(14).blnGetFlag = True
            .gPara取得(14).intTotal41 = 1
            .gPara取得(14).intTotal42 = 1
            .gPara取得(15).blnGetFlag = True
            .gPara取得(15).intTotal41 = 1
            .gPara取得(15).intTotal42 = 1
            .gPara取得(17).blnGetFlag = True
            .gPara取得(17).intTotal41 = 1
            .gPara取得(18).blnGetFlag = True
            .gPara取得(18).intTotal41 = 1
            .gPara取得(23).blnGetFlag = True
            .gPara取得(23).intTotal41 = -1
            .gPara取得(23).intTotal43 = 1
            .gPara取得(24).blnGetFlag = True
            .gPara取得(24).intTotal41 = -1
            .gPara取得(24).intTotal43 = 1
            .gPara明細(1).blnGetFlag = True  'F5用...........単品

            '---------------------------------------------------------------
            'ヒント句
            '---------------------------------------------------------------
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ "

            '---------------------------------------------------------------
            'ｶﾗｰ・ｻｲｽﾞの選択・範囲
            '---------------------------------------------------------------
            .gPara基本(26).blnWhereFlag = True

            '---------------------------------------------------------------
            '品番の範囲指定
            '---------------------------------------------------------------
            .gstrHINBANFrom = SelRow.Item("品番").ToString
            .gstrHINBANTo = SelRow.Item("品番").ToString

            '---------------------------------------------------------------
            '週、月、日付から抽出日付を求める
            '---------------------------------------------------------------
            gobj日付管理.mintStartDate = mint基準日
            gobj日付管理.mintEndDate = gobj日付管理.mintStartDate
            gobj日付管理.Fnc日付範囲取得()
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
                sbef = gobj日付管理.mintStartDate
                ebef = gobj日付管理.mintEndDate

            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
                sbef = gobj日付管理.mintStart週日付
                ebef = gobj日付管理.mintEnd週日付

            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
                gobj日付管理.Fnc年月範囲取得()
                sbef = gobj日付管理.mintStart月日付
                ebef = gobj日付管理.mintEnd月日付
            End If
            '---------------------------------------------------------------
            '出力日付の範囲指定
            '---------------------------------------------------------------
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = sbef
            .gPara基本(1).lngTo = ebef

            '------------
            'SQL実行
            '------------
            .gintDataTableNo = 1
            .ShowDialog()
        End With

        CntFP.mcntFPintPbar(1) += 1
        CntFP.cntsubFP_Disp(6)

        ' mdtbTTL collects table-1 rows keyed by store, color and size. Store and size are always
        ' written as 0, so rows merge by color alone.
        mdtbTTL.Clear()
        If mdtbTTL.Columns.Count = 0 Then
            mdtbTTL.Columns.Add("店舗", GetType(Integer))
            mdtbTTL.Columns.Add("カラー", GetType(Integer))
            mdtbTTL.Columns.Add("サイズ", GetType(Integer))
            mdtbTTL.Columns.Add("売上数", GetType(Decimal))
            mdtbTTL.Columns.Add("仕入数", GetType(Decimal))
            mdtbTTL.Columns.Add("在庫数", GetType(Decimal))
        End If

        Keys(0) = mdtbTTL.Columns("店舗")
        Keys(1) = mdtbTTL.Columns("カラー")
        Keys(2) = mdtbTTL.Columns("サイズ")
        mdtbTTL.PrimaryKey = Keys

        rtn = fncSetPBar(10, mFrm集計明細.gudtOutTable_1.Rows.Count, _
                                CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 10)
        CntFP.cntsubFP_Disp(6)

        ' A single product slot is used for lookups and is released with ReDim (-1) after the
        ' loop.
        ReDim gobjSyohn.mudtSYOHN(0)
        For ii = 0 To mFrm集計明細.gudtOutTable_1.Rows.Count - 1
            CntFP.mcntFPintPbar(1) += 1
            CntFP.cntsubFP_Disp(6)
            '商品マスタ検索
            gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社       ' 会社コード
            gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("GTENPO"))    ' 店舗コード
            gobjSyohn.mudtSYOHN(0).mlngCD = CLng(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("GSYOHN"))     ' コード
            ' The product master is read only when the product code or the store differs from the
            ' previous row; otherwise synohn0 and the slot keep the last lookup. buf and buf2
            ' start at 0, so the first row triggers a read unless both of its keys are 0.
            If buf <> gobjSyohn.mudtSYOHN(0).mlngCD Or buf2 <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                synohn0 = gobjSyohn.fnc商品_get
            End If
            ' Rows whose product is not found are ignored. Sales and purchases count only when
            ' GDATE is on or after the product's mintSSDATE, while stock always counts: two rows
            ' for color 12 with stock 3 and 4 give one row with 在庫数 7.
            If synohn0 Then
                FindKey(0) = 0
                FindKey(1) = gobjSyohn.mudtSYOHN(0).mintCOLONO
                FindKey(2) = 0
                dr = mdtbTTL.Rows.Find(FindKey)
                If dr Is Nothing Then
                    dr = mdtbTTL.NewRow
                    dr("店舗") = CInt(FindKey(0))
                    dr("カラー") = CInt(FindKey(1))
                    dr("サイズ") = CInt(FindKey(2))
                    If CInt(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                        dr("売上数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("TOT3_KOSU"))
                    Else
                        dr("売上数") = 0D
                    End If
                    If CInt(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                        dr("仕入数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("TOT2_KOSU"))
                    Else
                        dr("仕入数") = 0D
                    End If
                    dr("在庫数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("TOT1_KOSU"))
                    mdtbTTL.Rows.Add(dr)
                Else
                    If CInt(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                        dr("売上数") = CDec(dr("売上数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("TOT3_KOSU"))
                    End If
                    If CInt(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                        dr("仕入数") = CDec(dr("仕入数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("TOT2_KOSU"))
                    End If
                    dr("在庫数") = CDec(dr("在庫数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(ii).Item("TOT1_KOSU"))

                End If
            End If
            buf2 = gobjSyohn.mudtSYOHN(0).mintTENPO
            buf = gobjSyohn.mudtSYOHN(0).mlngCD
        Next
        ReDim gobjSyohn.mudtSYOHN(-1)
        CntFP.mcntFPintPbar(1) += rtn \ 2
        CntFP.cntsubFP_Disp(6)

        ' Me.Close only requests closing; the caller stops on False.
        If mdtbTTL.Rows.Count = 0 Then
            ' The table is empty both when the query returned no rows and when none of its
            ' products were found.
            gobjCommDB.FncGET_MSG(15, 0)
            MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly, "確認")
            Me.Close()
            Return False
        End If

        ' Rows are copied, through a view sorted by color, size and store, into a clone with the
        ' same schema, and the clone replaces mdtbTTL, so the next loop sees colors in ascending
        ' order.
        dv = mdtbTTL.DefaultView
        dt = mdtbTTL.Clone()
        s並び順 = "カラー, サイズ, 店舗"
        dv.Sort = s並び順

        For Each drv In dv
            dt.ImportRow(drv.Row)
        Next

        mdtbTTL.Clear()
        mdtbTTL = dt
        rtn = fncSetPBar(30, mFrm集計明細.gudtOutTable_1.Rows.Count, _
                                 CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 30)
        CntFP.cntsubFP_Disp(6)
        colName = Nothing
        ' This pass only adds into row 0, since ii stays 0. Its main effect is to create the color
        ' blocks in ascending color order; its row-0 values are overwritten later by the column
        ' totals.
        i = -1
        ii = 0
        For N = 0 To mdtbTTL.Rows.Count - 1
            CntFP.mcntFPintPbar(1) += 1
            CntFP.cntsubFP_Disp(6)
            ' i starts at -1, so the first row always calls subAddColumns and sets colName.
            If i <> CInt(mdtbTTL.Rows(N).Item("カラー")) Then
                i = CInt(mdtbTTL.Rows(N).Item("カラー"))
                subAddColumns(i, colName)
            End If
            ' Each figure is added to the current cell value, which subAddColumns set to 0, so
            ' repeated colors accumulate.
            val = CDec(mdtbTTL.Rows(N).Item("仕入数"))
            wsum = CDec(mdtb明細.Rows(ii).Item("仕" & colName)) + val
            mdtb明細.Rows(ii).Item("仕" & colName) = wsum

            val = CDec(mdtbTTL.Rows(N).Item("売上数"))
            wsum = CDec(mdtb明細.Rows(ii).Item("売" & colName)) + val
            mdtb明細.Rows(ii).Item("売" & colName) = wsum

            val = CDec(mdtbTTL.Rows(N).Item("在庫数"))
            wsum = CDec(mdtb明細.Rows(ii).Item("在" & colName)) + val
            mdtb明細.Rows(ii).Item("在" & colName) = wsum

        Next
        CntFP.mcntFPintPbar(1) += rtn \ 2
        CntFP.cntsubFP_Disp(6)
        '-------------------
        '③　取引数量を読む
        '-------------------
        gobj日付管理.mintStartDate = CInt(Replace(txt基準日.Text, "/", ""))
        gobj日付管理.mintEndDate = gobj日付管理.mintStartDate
        gobj日付管理.Fnc日付範囲取得()
        If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
            sbef = gobj日付管理.mintStartDate
            ebef = gobj日付管理.mintEndDate

        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
            sbef = gobj日付管理.mintStart週日付
            ebef = gobj日付管理.mintEnd週日付

        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then

            sbef = gobj日付管理.mintStart月日付
            ebef = gobj日付管理.mintEnd月日付
        End If
        '---------------------------------------------------------------
        '出力日付の範囲指定
        '---------------------------------------------------------------
        mFrm集計明細.gPara基本(1).blnWhereFlag = True
        mFrm集計明細.gPara基本(1).lngFrom = sbef
        mFrm集計明細.gPara基本(1).lngTo = ebef
        ' Table number 2 makes the aggregation form fill gudtOutTable_2, which is read below row
        ' by row and placed per store.
        mFrm集計明細.gintDataTableNo = 2
        mFrm集計明細.ShowDialog()
        rtn = fncSetPBar(70, mFrm集計明細.gudtOutTable_2.Rows.Count, _
                         CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 20)
        CntFP.cntsubFP_Disp(6)

        ' Keys and FindKey are cut to one element so that detail rows can be found by 店舗CD alone.
        ReDim Keys(0)
        ReDim FindKey(0)
        Keys(0) = mdtb明細.Columns("店舗CD")
        mdtb明細.PrimaryKey = Keys
        colName = Nothing
        ' i is reset to -1 so the first found product always calls subAddColumns. Later calls
        ' happen when the color differs from the previous found product; subAddColumns always sets
        ' colName and returns early if the block already exists.
        i = -1
        ReDim gobjSyohn.mudtSYOHN(0)

        buf2 = 0
        buf = 0
        For ii = 0 To mFrm集計明細.gudtOutTable_2.Rows.Count - 1
            CntFP.mcntFPintPbar(1) += 1
            CntFP.cntsubFP_Disp(6)
            shop = CInt(mFrm集計明細.gudtOutTable_2.Rows(ii).Item("GTENPO"))
            FindKey(0) = shop
            ' Rows for stores without a detail row are skipped, but the cache keys are still
            ' updated from the slot's current values.
            dr = mdtb明細.Rows.Find(FindKey)
            If dr IsNot Nothing Then
                '商品マスタ検索
                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社       ' 会社コード
                gobjSyohn.mudtSYOHN(0).mintTENPO = shop  ' 店舗コード
                gobjSyohn.mudtSYOHN(0).mlngCD = CLng(mFrm集計明細.gudtOutTable_2.Rows(ii).Item("GSYOHN"))   ' コード
                If buf <> gobjSyohn.mudtSYOHN(0).mlngCD Or buf2 <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    synohn0 = gobjSyohn.fnc商品_get
                End If
                If synohn0 Then
                    If i <> gobjSyohn.mudtSYOHN(0).mintCOLONO Then
                        i = gobjSyohn.mudtSYOHN(0).mintCOLONO
                        subAddColumns(i, colName)
                    End If

                    ' TOT2, TOT3 and TOT1 quantities go to the 仕, 売 and 在 columns of the store's
                    ' row: TOT3_KOSU 5 added to 売0012 holding 2 gives 7.
                    val = CDec(mFrm集計明細.gudtOutTable_2.Rows(ii).Item("TOT2_KOSU"))
                    wsum = CDec(dr("仕" & colName)) + val
                    dr("仕" & colName) = wsum

                    val = CDec(mFrm集計明細.gudtOutTable_2.Rows(ii).Item("TOT3_KOSU"))
                    wsum = CDec(dr("売" & colName)) + val
                    dr("売" & colName) = wsum

                    val = CDec(mFrm集計明細.gudtOutTable_2.Rows(ii).Item("TOT1_KOSU"))
                    wsum = CDec(dr("在" & colName)) + val
                    dr("在" & colName) = wsum
                End If
            End If
            buf2 = gobjSyohn.mudtSYOHN(0).mintTENPO
            buf = gobjSyohn.mudtSYOHN(0).mlngCD
        Next
        ReDim gobjSyohn.mudtSYOHN(-1)
        CntFP.mcntFPintPbar(1) += rtn \ 2
        CntFP.cntsubFP_Disp(6)
        '----------
        '合計行を表示
        '----------
        mrs表3合計.DataSource = mdtb合計
        '-----------------
        '列合計
        '-----------------
        For Fcell = 2 To mdtb明細.Columns.Count - 1
            ' For each numeric column, row 0 becomes the sum of rows 1 onward: stores with 3 and 4
            ' in 在0012 give 7 in TTL. Whatever the first pass left in row 0 is discarded here.
            wsum = 0
            For N = 1 To mdtb明細.Rows.Count - 1
                wsum += CDec(mdtb明細.Rows(N).Item(Fcell))
            Next
            mdtb明細.Rows(0).Item(Fcell) = wsum
        Next
        mrs表3明細.DataSource = mdtb明細
        ' The cursor starts on row 1, the first store, rather than on the TTL row.
        mrs表3明細.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(1, 0, 0)
        CntFP.mcntFPintPbar(1) = CntFP.mcntFPintPbar(0)
        CntFP.cntsubFP_Disp(6)
        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)
        Return True

    End Function

    Private Sub sub店舗_範囲_To_集計()
        ' Copies every store ticked on the store selection form into gFrm集計明細, not mFrm集計明細, and
        ' turns on the store condition of gPara基本(3). mintTENPO_Free_MAX ends as the number
        ' copied; with none ticked, the list stays empty and the count is 0.
        Dim cnt As Integer
        Dim wCount As Integer
        Dim i As Integer
        wCount = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細
            cnt = -1
            .gPara基本(3).blnWhereFlag = True
            .mudtTENPO_SET = New Integer() {}
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            For i = 0 To wCount - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = True Then
                    cnt = cnt + 1
                    .mintTENPO_Free_MAX = cnt + 1
                    ' The list grows by one per ticked store, so it keeps selection order.
                    ReDim Preserve .mudtTENPO_SET(cnt)
                    .mudtTENPO_SET(cnt) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(i).intCd
                End If
            Next
        End With
    End Sub
    Private Sub subｱｲﾃﾑ_範囲_To_集計()
        ' Same pattern as the store copy, for departments ticked on the department selection form;
        ' it turns on gPara基本(6).
        Dim cnt As Integer
        Dim wCount As Integer
        Dim i As Integer
        wCount = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細
            cnt = -1
            .gPara基本(6).blnWhereFlag = True
            .mudtBUMON_SET = New Integer() {}
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For i = 0 To wCount - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(i).blnBSEL = True Then
                    cnt = cnt + 1
                    .mintBUMON_Free_MAX = cnt + 1
                    ReDim Preserve .mudtBUMON_SET(cnt)
                    .mudtBUMON_SET(cnt) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(i).intCd
                End If
            Next
        End With
    End Sub

    '----------------------------------------------------------
    ' 処理概要  ：カレンダ
    '----------------------------------------------------------
    Private Sub cbo基準日_Click(sender As Object, e As System.EventArgs) Handles cbo基準日.Click

        ' Opens the calendar for the date box under item 71, then moves focus to the control after
        ' the date box.
        gintTag = 71
        mFrmSK5006.subｶﾚﾝﾀﾞｰ処理(txt基準日)
        SelectNextControl(txt基準日, True, True, True, True)

    End Sub

    Private Sub subAddColumns(inColor As Integer, ByRef ColName As String)
        ' Makes sure the detail grid and table have a three-column block for a color and returns
        ' its four-digit suffix in ColName: color 12 gives "0012" and the fields 売0012, 仕0012 and
        ' 在0012. ColName is set before the existence check, so callers get it even when the block
        ' already exists.
        Dim ix As Integer
        Dim dr As DataRow
        Dim Keys(0) As DataColumn
        Dim FindKey(0) As Object
        Dim strField As String
        ColName = Format(inColor, "0000")
        '   明細に既にあれば何もしない。
        For i = 2 To mdtb明細.Columns.Count - 1
            If mdtb明細.Columns(i).ColumnName = "仕" & ColName Then
                Exit Sub
            End If
        Next
        mobjTemplate = mrs表3明細.Template

        With mobjTemplate

            ' Load leaves the header with one column, so a count below 3 means there is no block
            ' yet. The first block starts at 0 and replaces that column; later blocks are appended
            ' at the old count, 3 and then 6.
            ix = .ColumnHeaders.MaxColumns
            If ix < 3 Then
                ix = 0
                .ColumnHeaders.MaxColumns = 3
            Else
                .ColumnHeaders.MaxColumns += 3
            End If

            ' Header rows 0 and 1 are styled, and row 0 is merged across the three columns to hold
            ' the color name.
            .ColumnHeaders(ix, 0, ix + 2, 1).BackColor = Color.RoyalBlue
            .ColumnHeaders(ix, 0, ix + 2, 1).ForeColor = Color.White
            .ColumnHeaders(ix, 0, ix + 2, 1).Font = New Font("ＭＳ ゴシック", 9)

            .ColumnHeaders.Merge(New TRange(ix, 0, ix + 2, 0))

            ' The color name comes from gdtbカラー, looked up by CD. An unknown code shows a
            ' placeholder containing the code in four digits.
            Keys(0) = gdtbカラー.Columns("CD")
            gdtbカラー.PrimaryKey = Keys
            FindKey(0) = inColor
            dr = gdtbカラー.Rows.Find(FindKey)
            If dr Is Nothing Then
                .ColumnHeaders(ix, 0).Caption = "* 未登録(" & Format(inColor, "0000") & ") *"
            Else
                .ColumnHeaders(ix, 0).Caption = dr("NM").ToString.Trim
            End If
            ' Row 1 captions and widths use items 75, 74 and 76 for the sales, purchase and stock
            ' columns, in the same order as the DataFields below.
            .ColumnHeaders(ix, 1).Caption = gudt項目Data(75).mstrName.Trim
            .ColumnHeaders(ix + 1, 1).Caption = gudt項目Data(74).mstrName.Trim
            .ColumnHeaders(ix + 2, 1).Caption = gudt項目Data(76).mstrName.Trim

            .ColumnHeaders.SetColumnWidth(ix, gudt項目Data(75).mintPosX)
            .ColumnHeaders.SetColumnWidth(ix + 1, gudt項目Data(74).mintPosX)
            .ColumnHeaders.SetColumnWidth(ix + 2, gudt項目Data(76).mintPosX)

            '明細定義
            .Cells(ix, 0).DataField = "売" & ColName
            .Cells(ix + 1, 0).DataField = "仕" & ColName
            .Cells(ix + 2, 0).DataField = "在" & ColName
            .Cells(ix, 0, ix + 2, 0).Font = New Font("ＭＳ ゴシック", 9)

            ' Cells reuse the editor from Load and are disabled with normal text color; the sales
            ' cell is drawn in blue.
            .Cells(ix, 0, ix + 2, 0).Editor = mobjEditor
            .Cells(ix, 0, ix + 2, 0).Enabled = False
            .Cells(ix, 0, ix + 2, 0).DisabledForeColor = SystemColors.ControlText

            .Cells(ix, 0).DisabledForeColor = Color.Blue

            .Cells(ix, 0, ix + 2, 0).SetBorder(New BorderLine(SystemColors.ControlText, BorderLineStyle.Thin), Borders.All)

        End With
        mrs表3明細.Template = mobjTemplate

        '-----------------------------
        '明細行にカラムを追加
        '------------------------------
        For ix = mdtb明細.Columns.Count To mrs表3明細.Template.Cells.MaxColumns + 1
            strField = mrs表3明細.Template.Cells(ix - 2, 0).DataField
            mdtb明細.Columns.Add(strField, GetType(Decimal))
        Next ix
        Keys(0) = mdtb明細.Columns("店舗CD")
        mdtb明細.PrimaryKey = Keys
        '--------------------------
        'TTL行に値を設定
        '--------------------------
        mdtb明細.Rows(0).Item("売" & ColName) = 0
        mdtb明細.Rows(0).Item("仕" & ColName) = 0
        mdtb明細.Rows(0).Item("在" & ColName) = 0
        '--------------------------------
        '当日の明細行に値を表示
        '--------------------------------
        For i = 0 To mdtb店舗.Rows.Count - 1
            ' Every store in mdtb店舗 was also added to mdtb明細 in Load, which is why Find is
            ' expected to return a row here.
            FindKey(0) = CInt(mdtb店舗.Rows(i).Item("店舗CD"))
            dr = mdtb明細.Rows.Find(FindKey)
            dr.Item("売" & ColName) = 0
            dr.Item("仕" & ColName) = 0
            dr.Item("在" & ColName) = 0

        Next
    End Sub


#End Region

End Class
