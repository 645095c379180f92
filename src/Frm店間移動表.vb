' Shows one product's sales, stock and planned transfers between stores, with one row per store
' and one five-column block per colour, and writes those transfers through the distribution
' object. SelRow (set through ProSelRow) and mint基準日 must be assigned before the form is shown.
' Load builds the store list and the empty detail table. Shown sets up the header and function
' keys, then calls fnc明細集計, which runs the aggregation form twice, fills mdtb明細 and adds colour
' blocks through subAddColumns. Clicking an outgoing cell opens the destination dialog, whose
' gdtb移動 table is shared with the F3 reset and the F12 write-back.
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors

Public Class Frm店間移動表

    '共通クラス
    Dim mdtb合計 As New DataTable
    ''' <summary>
    ''' Detail grid source. Column 0 is 店舗CD and column 1 is 店舗名. Each colour then adds five Decimal
    ''' columns named 売, 前, 出, 入 and 後 followed by the four-digit colour code, so the blocks start
    ''' at data columns 2, 7, 12 and so on. Row 0 is the TTL row with store code 0, and each later
    ''' row matches a row of mdtb店舗 in the same order.
    ''' </summary>
    Dim mdtb明細 As New DataTable
    ''' <summary>
    ''' Per-colour totals from the first aggregation. The table is keyed on store, colour and size,
    ''' but store and size are both stored as 0, so it holds one row per colour.
    ''' </summary>
    Dim mdtbTTL As New DataTable
    ''' <summary>
    ''' Holds the first product code found for each store and colour, with the size key always 0.
    ''' F12 looks it up as the JAN when writing transfers.
    ''' </summary>
    Dim mdtbJAN As New DataTable
    ''' <summary>
    ''' Row of the caller's list that this form reports on. Its 品番 filters both aggregations, and
    ''' all its columns are copied into mdtb合計.
    ''' </summary>
    Dim SelRow As DataRow
    ''' <summary>
    ''' Aggregation form run twice by fnc明細集計. Its parameters are set before each ShowDialog, and
    ''' its results are read from gudtOutTable_1 and gudtOutTable_2 afterwards.
    ''' </summary>
    Dim mFrm集計明細 As New Frm集計明細.mFrm集計明細
    ''' <summary>
    ''' Destination dialog. Its gdtb移動 table keeps every transfer entered while this form is open,
    ''' keyed on source store, destination store, colour and size.
    ''' </summary>
    Dim mobj移動先設定 As New Frm移動先設定
    ''' <summary>
    ''' Working copy of the detail grid template, edited in Load and subAddColumns and then assigned
    ''' back to the grid.
    ''' </summary>
    Dim mobjTemplate As New Template
    ''' <summary>
    ''' Editor taken from the template's first cell in Load and reused for the cells of every colour
    ''' block.
    ''' </summary>
    Dim mobjEditor As GridEditor
    ''' <summary>
    ''' True while the form is loading and while grid data is rewritten in bulk by F3 or a transfer
    ''' edit; each of those sets it back to False when done.
    ''' </summary>
    Dim mblnCalcCancel As Boolean = True
    ''' <summary>
    ''' Stores that passed the group filter in Load, in the same order as rows 1 onward of mdtb明細.
    ''' The table is handed to the destination dialog.
    ''' </summary>
    Dim mdtb店舗 As New DataTable
    ''' <summary>
    ''' Indexes in mdtb明細 of the rows for stores whose 部課CD is 1. Shown paints those rows with
    ''' gColB本店.
    ''' </summary>
    Dim mintJigyobu() As Integer
    ''' <summary>
    ''' Group codes a store must belong to in order to be listed. It stays Nothing when no group was
    ''' ticked or the single store was not found, and then no store rows are added.
    ''' </summary>
    Dim mintGroup() As Integer
    ''' <summary>
    ''' Distribution record object that F12 uses to read, insert, update and delete one transfer at
    ''' a time.
    ''' </summary>
    Dim mobjBunpai As New clsBUNPAI.mclsBUNPAI

    '初期表示抽出日付
    Public mint基準日 As Integer


#Region "共通処理群（マルチレポート不可）"


#Region "F-KEY処理定数（マルチレポート不可）"

    'ﾌｧﾝｸｼｮﾝID
    Const F終了 As Integer = 1
    Const F中止 As Integer = 3
    Const F印刷 As Integer = 5
    Const F即印刷 As Integer = 6
    Const FＰＤＦ As Integer = 7
    Const FＣＳＶ As Integer = 8
    Const F配分印字 As Integer = 11
    Const F実行 As Integer = 12

#End Region

    ''' <summary>
    ''' Sets SelRow. It must be called before the form is shown, because fnc明細集計 reads the row's 品番
    ''' and its table columns during Shown.
    ''' </summary>
    Public WriteOnly Property ProSelRow() As DataRow
        Set(ByVal value As DataRow)
            SelRow = value
        End Set
    End Property


#Region " Form Events "

    '---------------------------------------------------------------------
    '   処理概要/KeyDown イベント処理 
    '   
    '   機能説明    : Shiftキーのkeydown、Fkeyのdown処理を行う      
    '               : 
    '               : 
    '   
    '   備考        : 
    '               :              
    '---------------------------------------------------------------------
    Private Sub Frm店間移動表_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'shiftKeyDown
        If e.KeyCode = Keys.ShiftKey Then
            ' Holding Shift switches the function-key bar to display mode 2; KeyUp restores mode
            ' 1.
            CntFP.cntsubFP_Disp(2)
        ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
            ' F1 to F24 are passed on as 1 to 24, so the F-key constants of this form are plain
            ' key numbers; for example, F12 gives 12, which is F実行.
            CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
        End If

    End Sub

    '---------------------------------------------------------------------
    '   処理概要/KeyUp イベント処理 
    '   
    '   機能説明    : Shiftキーのkeyup処理を行う     
    '               : 
    '               : 
    '   
    '   備考        : 
    '               :              
    '---------------------------------------------------------------------
    Private Sub Frm店間移動表_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        'shiftKeyDown
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If
        ' Every key-up is marked handled, not only Shift.
        e.Handled = True
    End Sub

    '---------------------------------------------------------------------
    '   処理概要/Formロード時処理
    '   
    '   機能説明    :    
    '               : 
    '               : 
    '   
    '   備考        : 
    '               :              
    '---------------------------------------------------------------------
    Private Sub Frm店間移動表_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Key action array that is bound to the Return key at the end of Load.
        Dim KAC(0) As MKeyAction

        ' The wait cursor and suspended redraw stay on until Shown finishes the aggregation. When
        ' the aggregation finds no data, the form is closed without restoring them.
        Me.Cursor = Cursors.WaitCursor
        mrs表5明細.Redraw = False


        '項目開始位置・使用フラグ適用
        mrs表5合計.Visible = False
        ' Each grid appears only when its layout entry's flag is non-zero, and it is then placed
        ' at that entry's coordinates.
        If gudt項目Data(82).mintFlag <> 0 Then
            mrs表5合計.Visible = True
            mrs表5合計.Top = gudt項目Data(82).mintPosY
            mrs表5合計.Left = gudt項目Data(82).mintPosX
        End If
        mrs表5明細.Visible = False
        If gudt項目Data(83).mintFlag <> 0 Then
            mrs表5明細.Visible = True
            mrs表5明細.Top = gudt項目Data(83).mintPosY
            mrs表5明細.Left = gudt項目Data(83).mintPosX
        End If


        '項目幅の縮小
        mrs表5合計.CornerHeaders.SetColumnWidth(0, 130)
        ' Header columns 0 to 18 take 80% of the widths of layout entries 46 to 64; for example, a
        ' width of 100 becomes 80. Their captions below come from the same entries.
        mrs表5合計.ColumnHeaders.SetColumnWidth(0, CInt(gudt項目Data(46).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(1, CInt(gudt項目Data(47).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(2, CInt(gudt項目Data(48).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(3, CInt(gudt項目Data(49).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(4, CInt(gudt項目Data(50).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(5, CInt(gudt項目Data(51).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(6, CInt(gudt項目Data(52).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(7, CInt(gudt項目Data(53).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(8, CInt(gudt項目Data(54).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(9, CInt(gudt項目Data(55).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(10, CInt(gudt項目Data(56).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(11, CInt(gudt項目Data(57).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(12, CInt(gudt項目Data(58).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(13, CInt(gudt項目Data(59).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(14, CInt(gudt項目Data(60).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(15, CInt(gudt項目Data(61).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(16, CInt(gudt項目Data(62).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(17, CInt(gudt項目Data(63).mintPosX * 0.8))
        mrs表5合計.ColumnHeaders.SetColumnWidth(18, CInt(gudt項目Data(64).mintPosX * 0.8))

        '項目名
        mrs表5合計.ColumnHeaders(0, 0).Value = gudt項目Data(46).mstrName.Trim
        mrs表5合計.ColumnHeaders(1, 0).Value = gudt項目Data(47).mstrName.Trim
        mrs表5合計.ColumnHeaders(2, 0).Value = gudt項目Data(48).mstrName.Trim
        mrs表5合計.ColumnHeaders(3, 0).Value = gudt項目Data(49).mstrName.Trim
        mrs表5合計.ColumnHeaders(4, 0).Value = gudt項目Data(50).mstrName.Trim
        mrs表5合計.ColumnHeaders(5, 0).Value = gudt項目Data(51).mstrName.Trim
        mrs表5合計.ColumnHeaders(6, 0).Value = gudt項目Data(52).mstrName.Trim
        mrs表5合計.ColumnHeaders(7, 0).Value = gudt項目Data(53).mstrName.Trim
        mrs表5合計.ColumnHeaders(8, 0).Value = gudt項目Data(54).mstrName.Trim
        mrs表5合計.ColumnHeaders(9, 0).Value = gudt項目Data(55).mstrName.Trim
        mrs表5合計.ColumnHeaders(10, 0).Value = gudt項目Data(56).mstrName.Trim
        mrs表5合計.ColumnHeaders(11, 0).Value = gudt項目Data(57).mstrName.Trim
        mrs表5合計.ColumnHeaders(12, 0).Value = gudt項目Data(58).mstrName.Trim
        mrs表5合計.ColumnHeaders(13, 0).Value = gudt項目Data(59).mstrName.Trim
        mrs表5合計.ColumnHeaders(14, 0).Value = gudt項目Data(60).mstrName.Trim
        mrs表5合計.ColumnHeaders(15, 0).Value = gudt項目Data(61).mstrName.Trim
        mrs表5合計.ColumnHeaders(16, 0).Value = gudt項目Data(62).mstrName.Trim
        mrs表5合計.ColumnHeaders(17, 0).Value = gudt項目Data(63).mstrName.Trim
        mrs表5合計.ColumnHeaders(18, 0).Value = gudt項目Data(64).mstrName.Trim

        mrs表5明細.CornerHeaders.SetColumnWidth(0, 100)

        ' The detail template is cut down to one cell column. subAddColumns later grows it by five
        ' columns per colour, and the editor of the original first cell is kept for those new
        ' cells.
        mobjTemplate = mrs表5明細.Template
        mobjEditor = mrs表5明細.Template.Cells(0, 0).Editor
        mobjTemplate.CornerHeaders.MaxColumns = 1
        mobjTemplate.Cells.MaxColumns = 1
        mrs表5明細.Template = mobjTemplate

        mdtb明細.Clear()
        ' Columns are removed from last to first, so removing one does not shift the indexes still
        ' to be visited.
        For intCol As Integer = mdtb明細.Columns.Count - 1 To 0 Step -1
            mdtb明細.Columns.Remove(mdtb明細.Columns(intCol).ColumnName)
        Next

        ' Row 0, with store code 0, is the TTL row. The store rows added below follow it in mdtb店舗
        ' order.
        mdtb明細.Columns.Add("店舗CD", GetType(System.Int32))
        mdtb明細.Columns.Add("店舗名", GetType(System.String))
        Dim drAdd As DataRow
        drAdd = mdtb明細.NewRow
        drAdd("店舗CD") = 0
        drAdd("店舗名") = "ＴＴＬ"
        mdtb明細.Rows.Add(drAdd)


        ' The store table's columns are created only when the table has none.
        If mdtb店舗.Columns.Count = 0 Then
            mdtb店舗.Columns.Add("店舗CD", GetType(System.Int32))
            mdtb店舗.Columns.Add("ｸﾞﾙｰﾌﾟ", GetType(System.Int32))
            mdtb店舗.Columns.Add("部課CD", GetType(System.Int32))
            mdtb店舗.Columns.Add("店舗名", GetType(System.String))
        End If


        ' When layout entry 1's flag is 10, the allowed groups are all groups ticked in the store
        ' selection form. Otherwise the group of the single store typed in txt店舗From is used, and
        ' CInt raises an error if that text is not a number.
        If gudt項目Data(1).mintFlag = 10 Then
            For i As Integer = 0 To gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET.Length - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(i).blnGSEL = True Then
                    If mintGroup Is Nothing Then
                        ReDim mintGroup(0)
                    Else
                        ReDim Preserve mintGroup(mintGroup.Length)
                    End If
                    mintGroup(mintGroup.Length - 1) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(i).intGroup
                End If
            Next
        Else
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = CInt(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text)
            If gobjTenpo.fnc店舗_get() Then
                ReDim mintGroup(0)
                mintGroup(0) = gobjTenpo.mudtTENPO(0).mintGRUP
            End If
        End If

        ' Each store from gdtb店舗 is looked up. Stores that are not found or lie outside the
        ' allowed groups are skipped, and no store is listed at all when no group was collected.
        For i As Integer = 0 To gdtb店舗.Rows.Count - 1
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = CInt(gdtb店舗.Rows(i)("CD"))
            If gobjTenpo.fnc店舗_get() Then
                If mintGroup Is Nothing Then
                    Exit For
                End If
                Dim blnGroup As Boolean = False
                For j As Integer = 0 To mintGroup.Length - 1
                    If gobjTenpo.mudtTENPO(0).mintGRUP = mintGroup(j) Then
                        blnGroup = True
                        Exit For
                    End If
                Next
                If Not blnGroup Then
                    Continue For
                End If

                ' The index stored is the row the store will take in mdtb明細. It is one more than
                ' its index in mdtb店舗 because of the TTL row, so the third store added (count 2)
                ' lands in row 3.
                If gobjTenpo.mudtTENPO(0).mintBUKACD = 1 Then
                    If mintJigyobu Is Nothing Then
                        ReDim mintJigyobu(0)
                    Else
                        ReDim Preserve mintJigyobu(mintJigyobu.Length)
                    End If
                    mintJigyobu(mintJigyobu.Length - 1) = mdtb店舗.Rows.Count + 1
                End If

                ' Both tables receive the store together. subAddColumns relies on this when it
                ' looks up each mdtb店舗 store in mdtb明細.
                drAdd = mdtb店舗.NewRow
                drAdd("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                drAdd("ｸﾞﾙｰﾌﾟ") = gobjTenpo.mudtTENPO(0).mintGRUP
                drAdd("部課CD") = gobjTenpo.mudtTENPO(0).mintBUKACD
                drAdd("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                mdtb店舗.Rows.Add(drAdd)

                drAdd = mdtb明細.NewRow
                drAdd("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                drAdd("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                mdtb明細.Rows.Add(drAdd)


            End If
        Next

        ' Every entry of the distribution object's mbln有効 array is set to True.
        For i As Integer = 0 To mobjBunpai.mbln有効.Length - 1
            mobjBunpai.mbln有効(i) = True
        Next

        ' The Return key in the detail grid is bound to the single key action held in KAC.
        KAC(0) = CType(15, GrapeCity.Win.ElTabelle.MKeyAction)
        mrs表5明細.Shortcuts.Add(Keys.Return, KAC)

    End Sub

    '---------------------------------------------------------------------
    '   処理概要/shown処理
    '   
    '   機能説明    : ファンクションキーイベント処理〔印刷〕   
    '               : 
    '               : 
    '   
    '   備考        : 
    '               :              
    '---------------------------------------------------------------------
    Private Sub Frm店間移動表_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'ヘッダー
        gHeaderTitle = gudt項目Data(82).mstrMemo1.TrimEnd
        ' Header names 1 to 9 are copied from the range form's header. Slot F配分印字 (11) is then
        ' overwritten with the screen definition's printer name when that name is not blank.
        CntHP.mcntHP_Init()
        CntHP.mcntHP_NAME(0) = gHeaderTitle
        For i As Integer = 1 To 9
            CntHP.mcntHP_NAME(i) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(i)
        Next
        If Len(mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
            CntHP.mcntHP_NAME(F配分印字) = mFrmSK5006.mXml画面定義.Xmlプリンター
        End If
        CntHP.mcntHP_Disp()

        'ファンクションキー初期
        CntFP.mcntFP_Init()
        CntFP.mcntFPintF_FUNC(0) = True

        'F1:終了
        CntFP.mcntFPintF_FUNC(Frm店間移動表.F終了) = True
        CntFP.mcntFPstrL_NAME(Frm店間移動表.F終了) = "F" & Frm店間移動表.F終了
        CntFP.mcntFPstrB_NAME(Frm店間移動表.F終了) = "戻る"
        CntFP.mcntFPcolBColor(Frm店間移動表.F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(Frm店間移動表.F終了) = Color.Black

        'F3:中止画面
        CntFP.mcntFPintF_FUNC(Frm店間移動表.F中止) = True
        CntFP.mcntFPstrL_NAME(Frm店間移動表.F中止) = "F" & Frm店間移動表.F中止
        CntFP.mcntFPstrB_NAME(Frm店間移動表.F中止) = "中止"
        CntFP.mcntFPcolBColor(Frm店間移動表.F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(Frm店間移動表.F中止) = Color.Red

        'F5：印刷
        CntFP.mcntFPintF_FUNC(Frm店間移動表.F印刷) = gblnPrint
        ' F5 to F8 are enabled only when gblnPrint is set, while F1, F3, F11 and F12 are always
        ' enabled.
        CntFP.mcntFPstrL_NAME(Frm店間移動表.F印刷) = "F" & Frm店間移動表.F印刷
        CntFP.mcntFPstrB_NAME(Frm店間移動表.F印刷) = "印刷"
        CntFP.mcntFPcolBColor(Frm店間移動表.F印刷) = gcolB表示
        CntFP.mcntFPcolFColor(Frm店間移動表.F印刷) = gcolF表示

        'F6：即印
        CntFP.mcntFPintF_FUNC(Frm店間移動表.F即印刷) = gblnPrint
        CntFP.mcntFPstrL_NAME(Frm店間移動表.F即印刷) = "F" & Frm店間移動表.F即印刷
        CntFP.mcntFPstrB_NAME(Frm店間移動表.F即印刷) = "即印刷"
        CntFP.mcntFPcolBColor(Frm店間移動表.F即印刷) = gcolB即印字
        CntFP.mcntFPcolFColor(Frm店間移動表.F即印刷) = gcolF即印字

        'F7：PDF
        CntFP.mcntFPintF_FUNC(Frm店間移動表.FＰＤＦ) = gblnPrint
        CntFP.mcntFPstrL_NAME(Frm店間移動表.FＰＤＦ) = "F" & Frm店間移動表.FＰＤＦ
        CntFP.mcntFPstrB_NAME(Frm店間移動表.FＰＤＦ) = "ＰＤＦ"
        CntFP.mcntFPcolBColor(Frm店間移動表.FＰＤＦ) = gcolBＰＤＦ
        CntFP.mcntFPcolFColor(Frm店間移動表.FＰＤＦ) = gcolFＰＤＦ


        'F8：CSV
        CntFP.mcntFPintF_FUNC(Frm店間移動表.FＣＳＶ) = gblnPrint
        CntFP.mcntFPstrL_NAME(Frm店間移動表.FＣＳＶ) = "F" & Frm店間移動表.FＣＳＶ
        CntFP.mcntFPstrB_NAME(Frm店間移動表.FＣＳＶ) = "ＣＳＶ"
        CntFP.mcntFPcolBColor(Frm店間移動表.FＣＳＶ) = gcolBＣＳＶ
        CntFP.mcntFPcolFColor(Frm店間移動表.FＣＳＶ) = gcolFＣＳＶ

        '11：配分印字
        CntFP.mcntFPintF_FUNC(Frm店間移動表.F配分印字) = True
        CntFP.mcntFPstrL_NAME(Frm店間移動表.F配分印字) = "F" & Frm店間移動表.F配分印字
        CntFP.mcntFPstrB_NAME(Frm店間移動表.F配分印字) = "配分印字"
        CntFP.mcntFPcolBColor(Frm店間移動表.F配分印字) = gcolB配分印字
        CntFP.mcntFPcolFColor(Frm店間移動表.F配分印字) = gcolF配分印字

        '12：実行 
        CntFP.mcntFPintF_FUNC(Frm店間移動表.F実行) = True
        CntFP.mcntFPstrL_NAME(Frm店間移動表.F実行) = "F" & Frm店間移動表.F実行
        CntFP.mcntFPstrB_NAME(Frm店間移動表.F実行) = "実行"
        CntFP.mcntFPcolBColor(Frm店間移動表.F実行) = gcolB実行
        CntFP.mcntFPcolFColor(Frm店間移動表.F実行) = gcolF実行

        CntFP.cntsubFP_Disp(1)

        'データ取得 (データなしはフォームを閉じて終了)
        If fnc明細集計() = False Then Exit Sub

        ' Reached only when the aggregation found data. The TTL row and the rows listed in
        ' mintJigyobu get their own back colours, then redraw, the cursor and mblnCalcCancel are
        ' restored.
        mrs表5明細.MRows(0).BackColor = gColBTTL
        If mintJigyobu IsNot Nothing Then
            For i As Integer = 0 To mintJigyobu.Length - 1
                mrs表5明細.MRows(mintJigyobu(i)).BackColor = gColB本店
            Next
        End If

        mrs表5明細.SelectableArea = CType(0, GrapeCity.Win.ElTabelle.SelectableArea)
        mrs表5明細.Redraw = True
        mrs表5明細.Focus()
        Me.Cursor = Cursors.Default
        mblnCalcCancel = False

    End Sub

    '---------------------------------------------------------------------
    '   処理概要/CntFKey_Down処理
    '   
    '   機能説明    : ファンクションキーイベント処理   
    '               : 
    '               : 
    '   
    '   備考        : 
    '               :              
    '---------------------------------------------------------------------
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Me.Cursor = Cursors.WaitCursor

        '処理開始
        Select Case e
            ' F1 and F3 are handled in this first Select. The error-flag check that follows can
            ' return early, so the keys in the second Select run only when gblnErr_On was not set.
            Case F終了
                Me.Close()
            Case F中止
                ' F3 discards every transfer entered. In each row and colour block, outgoing and
                ' incoming are zeroed and 後 is reset to 前. Every 移動入 is set to 0, so the next F12
                ' deletes the transfers that already exist in the database.
                mblnCalcCancel = True
                mrs表5明細.Redraw = False
                For i As Integer = 0 To mdtb明細.Rows.Count - 1
                    ' j starts at data column 4, the 出 column of the first block, and steps by 5.
                    ' So j-1, j+1 and j+2 are the 前, 入 and 後 columns of the same block.
                    For j As Integer = 4 To mdtb明細.Columns.Count - 1 Step 5
                        mdtb明細.Rows(i)(j) = 0
                        mdtb明細.Rows(i)(j + 1) = 0
                        mdtb明細.Rows(i)(j + 2) = mdtb明細.Rows(i)(j - 1)
                    Next
                Next
                For i As Integer = 0 To mobj移動先設定.gdtb移動.Rows.Count - 1
                    mobj移動先設定.gdtb移動.Rows(i)("移動入") = 0
                Next
                mrs表5明細.Redraw = True

                mblnCalcCancel = False
        End Select

        ' gblnErr_On is cleared here, and the remaining keys are skipped for this press.
        If gblnErr_On Then
            gblnErr_On = False
            mrs表5明細.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Select Case e
            Case F印刷
            Case F即印刷
            Case FＰＤＦ
            Case FＣＳＶ

            Case F実行
                ' Nothing is written unless the user answers Yes to message 157/14.
                gobjCommDB.FncGET_MSG(157, 14)
                If MsgBox(gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2, MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes Then

                    gobjCommDB.FncGET_MSG(157, 38)
                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                    CntFP.cntsubFP_Disp(5)


                    With mobjBunpai
                        .mcnnMate = gobjCommDB.mcnnMate
                        .mobjcommDB = gobjCommDB

                        Dim blnExistence As Boolean '存在チェック用
                        Dim blnResult As Boolean    '処理結果
                        Dim i As Integer            '処理行

                        ' Each transfer row becomes one distribution record with flag 4, dated
                        ' with the system date and identified by its 移動連番. A row whose number is 0
                        ' gets a new one from fnc移動連番取得, which is stored back into the row so a
                        ' later run finds the same record.
                        For i = 0 To mobj移動先設定.gdtb移動.Rows.Count - 1
                            .mintKAISYA = gintIni会社
                            .mintBFLAG = 4
                            .mintSDATE = gobjCommDB.mintSYSDATE
                            .mintDENP = CInt(mobj移動先設定.gdtb移動.Rows(i)("移動連番"))

                            If .mintDENP = 0 Then
                                .mintDENP = fnc移動連番取得()
                                mobj移動先設定.gdtb移動.Rows(i)("移動連番") = .mintDENP
                            End If

                            ' Fnc分配_Read reports whether the record already exists, which decides
                            ' between delete, update and insert below.
                            blnExistence = .Fnc分配_Read("")

                            '入数=0の場合：削除
                            If CInt(mobj移動先設定.gdtb移動.Rows(i)("移動入")) = 0 Then
                                '存在あり→削除
                                If blnExistence Then
                                    blnResult = .fnc分配_削除
                                    ' A failed database call shows message 157/20 and stops the
                                    ' loop, leaving the failing row and all later rows as they
                                    ' are.
                                    If Not blnResult Then
                                        gobjCommDB.FncGET_MSG(157, 20)
                                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                                        CntFP.cntsubFP_Disp(5)
                                        Exit For
                                    End If
                                End If
                                '入数!=0の場合：登録or変更
                            Else

                                .mintTNMTNO = gintIni端末
                                .mstrPGMID = gstrPGMID

                                ' Exactly one detail line is sent: source store from column 0,
                                ' destination from column 1, colour from column 2, size from
                                ' column 3 and quantity from column 4 of the transfer row, with 品番
                                ' taken from SelRow.
                                ReDim .mudtBUNPAI(0)
                                .mintBUNPAI_Max = .mudtBUNPAI.Length
                                .mudtBUNPAI(0).mintTENPO = CInt(mobj移動先設定.gdtb移動.Rows(i)(0))
                                .mudtBUNPAI(0).mintMGYO = 0
                                .mudtBUNPAI(0).mintGYO = 1
                                .mudtBUNPAI(0).mstrHINBAN = SelRow("品番").ToString
                                .mudtBUNPAI(0).mintCOLONO = CInt(mobj移動先設定.gdtb移動.Rows(i)(2))
                                .mudtBUNPAI(0).mintSIZENO = CInt(mobj移動先設定.gdtb移動.Rows(i)(3))

                                Dim aryKEY(2) As Object
                                Dim drJAN As DataRow
                                aryKEY(0) = .mudtBUNPAI(0).mintTENPO '店舗CDキー
                                aryKEY(1) = .mudtBUNPAI(0).mintCOLONO 'カラーNOキー
                                aryKEY(2) = .mudtBUNPAI(0).mintSIZENO 'サイズNOキー

                                ' The JAN is the product code that fnc明細集計 stored for this store,
                                ' colour and size. 0 is sent when no entry matches.
                                drJAN = mdtbJAN.Rows.Find(aryKEY)
                                If drJAN Is Nothing Then
                                    .mudtBUNPAI(0).mlngJAN = 0
                                Else
                                    .mudtBUNPAI(0).mlngJAN = CLng(drJAN("JAN"))
                                End If

                                .mudtBUNPAI(0).mintOUTTENPO = CInt(mobj移動先設定.gdtb移動.Rows(i)(1))
                                .mudtBUNPAI(0).mintKOSU = CInt(mobj移動先設定.gdtb移動.Rows(i)(4))

                                If blnExistence Then
                                    '存在あり→更新
                                    blnResult = .fnc分配_変更()
                                Else
                                    '存在なし→登録
                                    blnResult = .fnc分配_新規()
                                End If

                                If Not blnResult Then
                                    gobjCommDB.FncGET_MSG(157, 20)
                                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                                    CntFP.cntsubFP_Disp(5)
                                    Exit For
                                End If

                            End If
                        Next i
                        'データ再表示
                        For i = i - 1 To 0 Step -1
                            ' Rows with quantity 0 up to the last row handled (a failed row and
                            ' those after it stay) are dropped. The loop walks backwards so a
                            ' removal does not shift rows still to be visited.
                            If CInt(mobj移動先設定.gdtb移動.Rows(i)("移動入")) = 0 Then
                                Dim dataDR As DataRow
                                dataDR = mobj移動先設定.gdtb移動.Rows(i)
                                mobj移動先設定.gdtb移動.Rows.Remove(dataDR)
                            End If
                        Next
                        ' blnResult holds the outcome of the last delete, update or insert
                        ' actually made. The completion message, which shows how many transfer
                        ' rows remain, appears only if that call succeeded.
                        If blnResult Then
                            gobjCommDB.FncGET_MSG(157, 84)
                            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & Format(mobj移動先設定.gdtb移動.Rows.Count, "#0") & gobjCommDB.mstrMsg_2
                            CntFP.cntsubFP_Disp(5)
                        End If
                        ' The detail array is emptied after each run.
                        .mudtBUNPAI = New clsBUNPAI.mclsBUNPAI.Data() {}
                    End With

                End If
            Case F配分印字

                ' Starts SK5009.exe from the application folder and waits for it to exit before
                ' the handler continues.
                Shell(Application.StartupPath & "\SK5009.exe", AppWinStyle.NormalFocus, True)

        End Select
        mrs表5明細.Focus()
        Me.Cursor = Cursors.Default
        e = 0

    End Sub

#End Region

#Region "明細集計"
    ''' <summary>
    ''' Returns False, after closing the form, when the first aggregation yields no rows; otherwise
    ''' it binds both grids and returns True. The first pass builds one column block per colour in
    ''' colour order, puts that colour's purchase total in the block header and fills mdtbJAN. The
    ''' second pass fills the per-store figures, and the TTL row is then recomputed from the store
    ''' rows.
    ''' </summary>
    Private Function fnc明細集計() As Boolean

        Dim intDate_From As Integer = 0
        Dim intDate_To As Integer = 0
        Dim intGyo As Integer
        Dim strColName As String

        Dim intCol As Integer
        Dim intRow As Integer

        Dim lngrCNT As Integer
        Dim intTemp As Integer

        Dim intWork As Decimal

        Dim drSyohn As DataRow
        Dim aryKEY(2) As DataColumn
        Dim aryKEY_DATA(2) As Object

        Dim i As Integer
        Dim i1 As Integer
        Dim i2 As Integer
        Dim j As Integer

        Dim strCol当日 As String
        Dim decWORK As Decimal

        Dim lngSaveSyohnCD As Long = 0
        Dim intSaveTenpoCD As Integer = 0
        Dim flgSyohn_Get As Boolean

        Dim drTTL As DataRow
        Dim dtbWork As DataTable
        Dim strORDER_BY As String
        Dim dvWork As DataView
        Dim drvWork As DataRowView

        '内部変数初期化
        fnc明細集計 = False

        'CNT F-KEY BarReset
        With gobjCommDB
            If .FncGET_MSG(37, 37) Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        End With

        ' Progress bar: element 0 is set to 20 and element 1 starts at 1. Each phase below raises
        ' element 1, and the end sets it equal to element 0.
        CntFP.mcntFPintPbar(0) = 20
        CntFP.mcntFPintPbar(1) = 1
        CntFP.cntsubFP_Disp(6)

        '見出しデータテーブルの作成
        mdtb合計.Clear()

        ' Only columns beyond those already present are added, so a repeated call keeps existing
        ' columns. The single row then copies every value of SelRow by column name.
        For i = mdtb合計.Columns.Count To SelRow.Table.Columns.Count - 1
            mdtb合計.Columns.Add(SelRow.Table.Columns(i).ColumnName, SelRow.Table.Columns(i).DataType)
        Next

        Dim dartb合計 As DataRow

        dartb合計 = mdtb合計.NewRow()

        For i = 0 To SelRow.Table.Columns.Count - 1
            strCol当日 = SelRow.Table.Columns(i).ColumnName
            dartb合計(strCol当日) = SelRow(strCol当日)
        Next

        mdtb合計.Rows.Add(dartb合計)


        '集計条件の設定
        '店舗・部門
        mFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        mFrm集計明細.gobjCommDB = gobjCommDB
        With mFrm集計明細
            .subPara_new()

            .gintDataTableNo = 1

            '２重起動禁止
            .gintBaraType = 0
            'フォームロード後、表示
            .gblnFrmDisp = True

            .gintTanaDate = 0

            ' The aggregation form is shown minimised as a modal dialog, and its results are read
            ' once ShowDialog returns.
            .WindowState = System.Windows.Forms.FormWindowState.Minimized

            '基本条件設定
            .gPara基本(1).intGroup = 7  '日付
            .gPara基本(3).intGroup = 4  '店舗
            .gPara基本(6).intGroup = 5  '部課
            .gPara基本(8).intGroup = 6  '商コード
            .gPara基本(10).intGroup = 3 '色
            .gPara基本(26).intGroup = 2 '品番
            .gPara基本(27).intGroup = 0 '店舗CD
            .gPara基本(28).intGroup = 1 '商品CD

            '2010/07/28 --- start
            .gPara取得(41).blnGetFlag = True '総個数
            .gPara取得(42).blnGetFlag = True '総個数（在庫）
            .gPara取得(43).blnGetFlag = True '総個数（売上）
            '2010/07/28 --- end

            .gPara取得(1).blnGetFlag = True    '総個数
            .gPara取得(1).intTotal41 = 1
            .gPara取得(7).blnGetFlag = True    '総個数
            .gPara取得(7).intTotal41 = 1

            .gPara取得(8).blnGetFlag = True    '総個数
            .gPara取得(8).intTotal41 = 1

            .gPara取得(10).blnGetFlag = True        '合計単価
            .gPara取得(10).intTotal41 = 1

            .gPara取得(11).blnGetFlag = True  '前売
            .gPara取得(11).intTotal41 = -1

            .gPara取得(14).blnGetFlag = True   '前予総数量
            .gPara取得(14).intTotal41 = 1      '前予総数量（発）
            .gPara取得(14).intTotal42 = 1      '前予総数量（当）

            .gPara取得(15).blnGetFlag = True   '当予総数量
            .gPara取得(15).intTotal41 = 1      '当予総数量（発）
            .gPara取得(15).intTotal42 = 1      '当予総数量（当）

            .gPara取得(17).blnGetFlag = True   '前残総数量
            .gPara取得(17).intTotal41 = 1
            .gPara取得(18).blnGetFlag = True   '当残総数量
            .gPara取得(18).intTotal41 = 1

            .gPara取得(23).blnGetFlag = True   '当入荷数量
            .gPara取得(23).intTotal41 = -1     '当入荷数量（発）
            .gPara取得(23).intTotal43 = 1      '当入荷数量（当）

            .gPara取得(24).blnGetFlag = True    '当売上数量
            .gPara取得(24).intTotal41 = -1      '当売上数量（発）
            .gPara取得(24).intTotal43 = 1       '当売上数量（当）

            '値取得（明細）
            .gPara明細(1).blnGetFlag = True     '商品CD

            'ヒントセット
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ "

            .gPara基本(26).blnWhereFlag = True  '品番
            ' Both bounds equal SelRow's 品番, so only that product number is aggregated.
            .gstrHINBANFrom = SelRow("品番").ToString
            .gstrHINBANTo = SelRow("品番").ToString

            ' The base date is expanded into day, week and month ranges, and the radio button
            ' checked on the range form picks which one becomes the date filter. If none is
            ' checked, both bounds stay 0 in this first run.
            gobj日付管理.mintStartDate = mint基準日
            gobj日付管理.mintEndDate = gobj日付管理.mintStartDate
            gobj日付管理.Fnc日付範囲取得()

            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
                intDate_From = gobj日付管理.mintStartDate
                intDate_To = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
                intDate_From = gobj日付管理.mintStart週日付
                intDate_To = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
                intDate_From = gobj日付管理.mintStart月日付
                intDate_To = gobj日付管理.mintEnd月日付
            End If

            .gPara基本(1).blnWhereFlag = True    '発生日付
            .gPara基本(1).lngFrom = intDate_From
            .gPara基本(1).lngTo = intDate_To

            .gintDataTableNo = 1
            .ShowDialog()

            CntFP.mcntFPintPbar(1) += 1
            CntFP.cntsubFP_Disp(6)

            mdtbTTL.Clear()

            If mdtbTTL.Columns.Count = 0 Then
                mdtbTTL.Columns.Add("店舗", GetType(System.Int32))
                mdtbTTL.Columns.Add("カラー", GetType(System.Int32))
                mdtbTTL.Columns.Add("サイズ", GetType(System.Int32))
                mdtbTTL.Columns.Add("売上数", GetType(System.Decimal))
                mdtbTTL.Columns.Add("仕入数", GetType(System.Decimal))
                mdtbTTL.Columns.Add("在庫数", GetType(System.Decimal))

            End If

            aryKEY(0) = mdtbTTL.Columns("店舗")
            aryKEY(1) = mdtbTTL.Columns("カラー")
            aryKEY(2) = mdtbTTL.Columns("サイズ")
            mdtbTTL.PrimaryKey = aryKEY

            intRow = fncSetPBar(10, .gudtOutTable_1.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 10)

            CntFP.cntsubFP_Disp(6)

            ' gobjSyohn is used with a single slot for lookups and is reset to an empty array
            ' after each pass.
            ReDim gobjSyohn.mudtSYOHN(0)

            For lngrCNT = 0 To .gudtOutTable_1.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)

                '商品テーブルセット
                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(.gudtOutTable_1.Rows(lngrCNT).Item("GTENPO"))
                gobjSyohn.mudtSYOHN(0).mlngCD = CLng(.gudtOutTable_1.Rows(lngrCNT).Item("GSYOHN"))

                ' The product lookup runs only when the store or product code differs from the
                ' previous row. For a repeated pair the previous row's result is reused, so
                ' consecutive rows with the same pair cost one lookup.
                If (lngSaveSyohnCD <> gobjSyohn.mudtSYOHN(0).mlngCD) Or _
                    (intSaveTenpoCD <> gobjSyohn.mudtSYOHN(0).mintTENPO) Then

                    flgSyohn_Get = gobjSyohn.fnc商品_get()
                End If

                If flgSyohn_Get Then
                    aryKEY_DATA(0) = gobjSyohn.mudtSYOHN(0).mintTENPO
                    aryKEY_DATA(1) = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    ' Size is always keyed as 0, so figures are kept per colour.
                    aryKEY_DATA(2) = 0

                    If mdtbJAN.Columns.Count = 0 Then
                        mdtbJAN.Columns.Add("店舗", GetType(System.Int32))
                        mdtbJAN.Columns.Add("カラー", GetType(System.Int32))
                        mdtbJAN.Columns.Add("サイズ", GetType(System.Int32))
                        mdtbJAN.Columns.Add("JAN", GetType(System.Int64))
                        aryKEY(0) = mdtbJAN.Columns("店舗")
                        aryKEY(1) = mdtbJAN.Columns("カラー")
                        aryKEY(2) = mdtbJAN.Columns("サイズ")
                        mdtbJAN.PrimaryKey = aryKEY
                    End If

                    ' The first product code met for a store and colour is kept; later rows with
                    ' the same key do not replace it.
                    drSyohn = mdtbJAN.Rows.Find(aryKEY_DATA)
                    If drSyohn Is Nothing Then
                        drSyohn = mdtbJAN.NewRow()
                        drSyohn("店舗") = CInt(aryKEY_DATA(0))
                        drSyohn("カラー") = CInt(aryKEY_DATA(1))
                        drSyohn("サイズ") = CInt(aryKEY_DATA(2))
                        drSyohn("JAN") = gobjSyohn.mudtSYOHN(0).mlngCD
                        mdtbJAN.Rows.Add(drSyohn)
                    End If

                    ' The store key is then set to 0, so mdtbTTL collapses all stores. For
                    ' example, two rows of colour 12 with TOT3_KOSU 3 and 5 give one row (0, 12,
                    ' 0) with 売上数 8.
                    aryKEY_DATA(0) = 0

                    drTTL = mdtbTTL.Rows.Find(aryKEY_DATA)

                    If drTTL Is Nothing Then
                        drTTL = mdtbTTL.NewRow()
                        drTTL("店舗") = CInt(aryKEY_DATA(0))
                        drTTL("カラー") = CInt(aryKEY_DATA(1))
                        drTTL("サイズ") = CInt(aryKEY_DATA(2))
                        drTTL("売上数") = CDec(.gudtOutTable_1.Rows(lngrCNT).Item("TOT3_KOSU"))
                        ' Purchases count only when the row's date is on or after the product's
                        ' mintSSDATE, while sales and stock always count.
                        If CInt(.gudtOutTable_1.Rows(lngrCNT).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            drTTL("仕入数") = CDec(.gudtOutTable_1.Rows(lngrCNT).Item("TOT2_KOSU"))
                        Else
                            drTTL("仕入数") = 0D
                        End If
                        drTTL("在庫数") = CDec(.gudtOutTable_1.Rows(lngrCNT).Item("TOT1_KOSU"))

                        mdtbTTL.Rows.Add(drTTL)
                    Else
                        drTTL("売上数") = CDec(drTTL("売上数")) + CDec(.gudtOutTable_1.Rows(lngrCNT).Item("TOT3_KOSU"))
                        If CInt(.gudtOutTable_1.Rows(lngrCNT).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            drTTL("仕入数") = CDec(drTTL("仕入数")) + CDec(.gudtOutTable_1.Rows(lngrCNT).Item("TOT2_KOSU"))
                        End If
                        drTTL("在庫数") = CDec(drTTL("在庫数")) + CDec(.gudtOutTable_1.Rows(lngrCNT).Item("TOT1_KOSU"))
                    End If

                End If

                intSaveTenpoCD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngSaveSyohnCD = gobjSyohn.mudtSYOHN(0).mlngCD

            Next lngrCNT

            ReDim gobjSyohn.mudtSYOHN(-1)

            CntFP.mcntFPintPbar(1) += intRow \ 2
            CntFP.cntsubFP_Disp(6)

            ' No totals means no data: message 15/0 is shown, the form is closed and False is
            ' returned, so Shown stops before touching the grid.
            If mdtbTTL.Rows.Count = 0 Then
                gobjCommDB.FncGET_MSG(15, 0)
                MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly, "確認")
                Me.Close()
                Return False
            End If


            '色、サイズ、店舗の順で並び替える
            dvWork = mdtbTTL.DefaultView
            dtbWork = mdtbTTL.Clone
            strORDER_BY = "カラー, サイズ, 店舗"

            dvWork.Sort = strORDER_BY

            For Each drvWork In dvWork
                dtbWork.ImportRow(drvWork.Row)
            Next

            mdtbTTL.Clear()
            mdtbTTL = dtbWork

            intRow = fncSetPBar(30, mdtbTTL.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 10)

            CntFP.cntsubFP_Disp(6)

            strColName = Nothing

            intGyo = 0

            ' intGyo stays 0, so this pass writes only into the TTL row. Because mdtbTTL holds one
            ' row per colour, each subAddColumns call here creates that colour's block with its
            ' purchase total in the header.
            For i1 = 0 To mdtbTTL.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)

                intCol = CInt(mdtbTTL.Rows(i1)("カラー"))

                decWORK = CDec(mdtbTTL.Rows(i1)("仕入数"))
                subAddColumns(intCol, strColName, decWORK)
                decWORK = CDec(mdtbTTL.Rows(i1)("売上数"))
                ' subAddColumns has set strColName to the four-digit code, so 売 plus that code
                ' names this colour's sales column. Stock goes into both 前 and 後.
                intWork = CDec(mdtb明細.Rows(intGyo)("売" & strColName)) + decWORK
                mdtb明細.Rows(intGyo)("売" & strColName) = intWork

                decWORK = CDec(mdtbTTL.Rows(i1)("在庫数"))
                intWork = CDec(mdtb明細.Rows(intGyo)("前" & strColName)) + decWORK
                mdtb明細.Rows(intGyo)("前" & strColName) = intWork
                intWork = CDec(mdtb明細.Rows(intGyo)("後" & strColName)) + decWORK
                mdtb明細.Rows(intGyo)("後" & strColName) = intWork

            Next


            CntFP.mcntFPintPbar(1) += intRow \ 2
            CntFP.cntsubFP_Disp(6)
            '日付(範囲移送 to 集計明細)
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
                intDate_From = gobj日付管理.mintStartDate
                intDate_To = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
                intDate_From = gobj日付管理.mintStart週日付
                intDate_To = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
                intDate_From = gobj日付管理.mintStart月日付
                intDate_To = gobj日付管理.mintEnd月日付
            End If

            .gPara基本(1).blnWhereFlag = True    '発生日付
            .gPara基本(1).lngFrom = intDate_From
            .gPara基本(1).lngTo = intDate_To

            .gintDataTableNo = 2
            .ShowDialog()

            intRow = fncSetPBar(50, .gudtOutTable_2.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 20)

            CntFP.cntsubFP_Disp(6)

            ReDim aryKEY(0)
            ReDim aryKEY_DATA(0)
            ' Rows are found by store code, and output rows for stores not listed in mdtb明細 are
            ' skipped.
            aryKEY(0) = mdtb明細.Columns("店舗CD")
            mdtb明細.PrimaryKey = aryKEY
            strColName = Nothing

            ReDim gobjSyohn.mudtSYOHN(0)

            ' Setting the cache keys to Nothing makes them 0, so the first row triggers a lookup
            ' unless its store and product codes are both 0.
            intSaveTenpoCD = Nothing
            lngSaveSyohnCD = Nothing

            For i2 = 0 To .gudtOutTable_2.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)

                intTemp = CInt(.gudtOutTable_2.Rows(i2).Item("GTENPO"))
                aryKEY_DATA(0) = intTemp
                drTTL = mdtb明細.Rows.Find(aryKEY_DATA)
                If drTTL IsNot Nothing Then
                    '商品テーブルセット
                    gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                    gobjSyohn.mudtSYOHN(0).mintTENPO = intTemp
                    gobjSyohn.mudtSYOHN(0).mlngCD = CLng(.gudtOutTable_2.Rows(i2).Item("GSYOHN"))

                    If (lngSaveSyohnCD <> gobjSyohn.mudtSYOHN(0).mlngCD) Or _
                        (intSaveTenpoCD <> gobjSyohn.mudtSYOHN(0).mintTENPO) Then
                        flgSyohn_Get = gobjSyohn.fnc商品_get()
                    End If

                    If flgSyohn_Get Then
                        ' Colour comes from the product master here. A colour missing from the
                        ' first pass gets a new block whose header purchase figure shows 0.
                        intCol = gobjSyohn.mudtSYOHN(0).mintCOLONO

                        subAddColumns(intCol, strColName)

                        decWORK = CDec(.gudtOutTable_2.Rows(i2).Item("TOT3_KOSU"))
                        intWork = CDec(drTTL("売" & strColName)) + decWORK
                        drTTL("売" & strColName) = intWork

                        decWORK = CDec(.gudtOutTable_2.Rows(i2).Item("TOT1_KOSU"))
                        intWork = CDec(drTTL("前" & strColName)) + decWORK
                        drTTL("前" & strColName) = intWork

                        ' Outgoing and incoming start at 0, and 後 equals 前 until transfers are
                        ' entered. 売 and 前 add up over rows for the same store and colour, while
                        ' 出, 入 and 後 are overwritten each time.
                        drTTL("出" & strColName) = 0
                        drTTL("入" & strColName) = 0

                        drTTL("後" & strColName) = CDec(drTTL("前" & strColName))
                    End If
                End If

                intSaveTenpoCD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngSaveSyohnCD = gobjSyohn.mudtSYOHN(0).mlngCD
            Next i2
            ReDim gobjSyohn.mudtSYOHN(-1)

        End With


        CntFP.mcntFPintPbar(1) += intRow \ 2
        CntFP.cntsubFP_Disp(6)

        mrs表5合計.DataSource = mdtb合計

        ' The TTL row's 売, 前 and 後 columns (data columns 2, 3 and 6, then every fifth column after
        ' each) are replaced by the sums of rows 1 onward, overwriting what the first pass put
        ' there. 出 and 入 keep the zeros set earlier.
        For i = 2 To mdtb明細.Columns.Count - 1 Step 5
            intWork = 0
            For j = 1 To mdtb明細.Rows.Count - 1
                intWork = intWork + CDec(mdtb明細.Rows(j)(i))
            Next j
            mdtb明細.Rows(0)(i) = intWork
        Next

        CntFP.mcntFPintPbar(1) += intRow \ 2
        CntFP.cntsubFP_Disp(6)

        For i = 3 To mdtb明細.Columns.Count - 1 Step 5
            intWork = 0
            For j = 1 To mdtb明細.Rows.Count - 1
                intWork = intWork + CDec(mdtb明細.Rows(j)(i))
            Next j
            mdtb明細.Rows(0)(i) = intWork
        Next

        CntFP.mcntFPintPbar(1) += intRow \ 2
        CntFP.cntsubFP_Disp(6)

        For i = 6 To mdtb明細.Columns.Count - 1 Step 5
            intWork = 0
            For j = 1 To mdtb明細.Rows.Count - 1
                intWork = intWork + CDec(mdtb明細.Rows(j)(i))
            Next j
            mdtb明細.Rows(0)(i) = intWork
        Next

        CntFP.mcntFPintPbar(1) += intRow \ 2
        CntFP.cntsubFP_Disp(6)

        mrs表5明細.DataSource = mdtb明細
        mrs表5明細.MRows(0).Enabled = False

        ' The first position is used only when the template has more than three cell columns.
        If mrs表5明細.Template.Cells.MaxColumns > 3 Then
            mrs表5明細.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(1, 3, 0)
        Else
            mrs表5明細.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(1, 0, 0)
        End If


        CntFP.mcntFPintPbar(1) = CntFP.mcntFPintPbar(0)
        CntFP.cntsubFP_Disp(6)

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        '内部変数初期化
        fnc明細集計 = True

    End Function
#End Region

#Region " 範囲の選択項目を集計明細に転送 "

    '---------------------------------------------------------------------
    '   機能 :
    '   引数 :
    '   機能説明   : 
    '   備考       : 
    '---------------------------------------------------------------------
    Private Sub sub店舗_範囲_To_集計()

        ' Copies the codes of the stores ticked in the store selection form into the free store
        ' list of the shared gFrm集計明細, growing the array by one per ticked store. With none
        ' ticked, the list is empty and the count is 0, while the store filter flag is still set.
        Dim W_idx As Integer
        Dim W_idx2 As Integer
        Dim W_MAX As Integer

        W_MAX = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max
        With gFrm集計明細
            W_idx = -1

            .gPara基本(3).blnWhereFlag = True     '店舗From-To

            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            For W_idx2 = 0 To W_MAX - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(W_idx2).blnTSEL = True Then
                    W_idx = W_idx + 1
                    .mintTENPO_Free_MAX = W_idx + 1
                    ReDim Preserve .mudtTENPO_SET(W_idx)
                    .mudtTENPO_SET(W_idx) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(W_idx2).intCd
                End If
            Next

        End With

    End Sub

    '---------------------------------------------------------------------
    '   機能     : 
    '   
    '   機能説明 : 
    '   
    '   備考     : 
    '---------------------------------------------------------------------
    Private Sub subｱｲﾃﾑ_範囲_To_集計()

        ' Does the same as the store version, but for the department selection form: ticked
        ' department codes go to mudtBUMON_SET and their count to mintBUMON_Free_MAX.
        Dim W_idx As Integer
        Dim W_idx2 As Integer
        Dim W_MAX As Integer

        W_MAX = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mintBumon_Max
        With gFrm集計明細
            W_idx = -1

            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For W_idx2 = 0 To W_MAX - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(W_idx2).blnBSEL = True Then
                    W_idx = W_idx + 1
                    .mintBUMON_Free_MAX = W_idx + 1
                    ReDim Preserve .mudtBUMON_SET(W_idx)
                    .mudtBUMON_SET(W_idx) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(W_idx2).intCd
                End If
            Next

        End With

    End Sub

#End Region

    ''' <summary>
    ''' Ensures a five-column block exists for a colour, and always returns the colour's four-digit
    ''' name in ColName; for example, 12 gives 0012. If a 売 column with that name exists it returns
    ''' at once. Otherwise it extends the grid template, binds the new cells to 売, 前, 出, 入 and 後
    ''' plus the name, adds matching data columns and zeroes them in every row.
    ''' </summary>
    Private Sub subAddColumns(ByVal inColor As Integer, ByRef ColName As String, Optional ByVal inKosu As Decimal = 0)
        Dim idxCol As Integer
        Dim WorkStr As String
        Dim idxRow As Integer
        Dim drGet As DataRow
        Dim aryKEY(0) As DataColumn
        Dim aryKEY_DATA(0) As Object

        ' ColName is set before the early exit, so callers can build column names even when the
        ' block already exists.
        ColName = Format(inColor, "0000")

        For idxCol = 2 To mdtb明細.Columns.Count - 1
            If mdtb明細.Columns(idxCol).ColumnName = "売" & ColName Then
                Exit Sub
            End If
        Next

        mobjTemplate = mrs表5明細.Template
        With mobjTemplate
            ' A header with fewer than five columns is the one-column template left by Load, so
            ' the first block starts at column 0. Later blocks start at the old column count, that
            ' is 5, 10 and so on.
            idxCol = .ColumnHeaders.MaxColumns
            If idxCol < 5 Then
                idxCol = 0
                .ColumnHeaders.MaxColumns = 5
            Else
                .ColumnHeaders.MaxColumns += 5
            End If

            ' Header row 0 is merged across the block for the colour name and row 1 for the
            ' quantity. Row 2 carries the five captions and widths from layout entries 84 to 88.
            .ColumnHeaders(idxCol, 0, idxCol + 4, 2).BackColor = Color.RoyalBlue
            .ColumnHeaders(idxCol, 0, idxCol + 4, 2).ForeColor = Color.White
            .ColumnHeaders(idxCol, 0, idxCol + 4, 2).Font = New Font("ＭＳ ゴシック", 9)

            .ColumnHeaders.Merge(New TRange(idxCol, 0, idxCol + 4, 0))
            .ColumnHeaders(idxCol, 1, idxCol + 4, 1).BackColor = SystemColors.Window
            .ColumnHeaders(idxCol, 1, idxCol + 4, 1).ForeColor = SystemColors.ControlText
            .ColumnHeaders.Merge(New TRange(idxCol, 1, idxCol + 4, 1))
            .ColumnHeaders(idxCol, 1).AlignHorizontal = CType(1, GrapeCity.Win.ElTabelle.AlignHorizontal)
            ' inKosu is shown with thousands separators; for example, 1234 shows as 1,234.
            .ColumnHeaders(idxCol, 1).Value = Format(inKosu, "#,##0")

            ' gdtbカラー's primary key is set to CD on every call. An unknown colour is captioned
            ' with its code, for example * 未登録(0012) *.
            aryKEY(0) = gdtbカラー.Columns("CD")
            gdtbカラー.PrimaryKey = aryKEY
            aryKEY_DATA(0) = inColor
            drGet = gdtbカラー.Rows.Find(aryKEY_DATA)
            If drGet Is Nothing Then
                .ColumnHeaders(idxCol, 0).Caption = "* 未登録(" & Format(aryKEY_DATA(0), "0000") & ") *"
            Else
                .ColumnHeaders(idxCol, 0).Caption = drGet("NM").ToString.Trim
            End If

            .ColumnHeaders.Merge(New TRange(idxCol, 0, idxCol + 4, 0))

            .ColumnHeaders(idxCol, 2).Caption = gudt項目Data(84).mstrName.Trim
            .ColumnHeaders(idxCol + 1, 2).Caption = gudt項目Data(85).mstrName.Trim
            .ColumnHeaders(idxCol + 2, 2).Caption = gudt項目Data(86).mstrName.Trim
            .ColumnHeaders(idxCol + 3, 2).Caption = gudt項目Data(87).mstrName.Trim
            .ColumnHeaders(idxCol + 4, 2).Caption = gudt項目Data(88).mstrName.Trim

            .ColumnHeaders.SetColumnWidth(idxCol, gudt項目Data(84).mintPosX)
            .ColumnHeaders.SetColumnWidth(idxCol + 1, gudt項目Data(85).mintPosX)
            .ColumnHeaders.SetColumnWidth(idxCol + 2, gudt項目Data(86).mintPosX)
            .ColumnHeaders.SetColumnWidth(idxCol + 3, gudt項目Data(87).mintPosX)
            .ColumnHeaders.SetColumnWidth(idxCol + 4, gudt項目Data(88).mintPosX)

            .Cells(idxCol, 0).DataField = "売" & ColName
            .Cells(idxCol + 1, 0).DataField = "前" & ColName
            .Cells(idxCol + 2, 0).DataField = "出" & ColName
            .Cells(idxCol + 3, 0).DataField = "入" & ColName
            .Cells(idxCol + 4, 0).DataField = "後" & ColName

            .Cells(idxCol, 0, idxCol + 4, 0).Font = New Font("ＭＳ ゴシック", 9)
            .Cells(idxCol, 0, idxCol + 4, 0).Editor = mobjEditor
            ' All cells of the block are disabled, and only the 売 cell shows its disabled text in
            ' blue.
            .Cells(idxCol, 0, idxCol + 4, 0).Enabled = False
            .Cells(idxCol, 0, idxCol + 4, 0).DisabledForeColor = SystemColors.ControlText
            .Cells(idxCol, 0).DisabledForeColor = Color.Blue

            .Cells(idxCol, 0, idxCol + 4, 0).SetBorder(New BorderLine(SystemColors.ControlText, CType(7, GrapeCity.Win.ElTabelle.BorderLineStyle)), CType(63, GrapeCity.Win.ElTabelle.Borders))

        End With


        mrs表5明細.Template = mobjTemplate


        ' Grid cell column c is bound to data column c + 2, after 店舗CD and 店舗名. This loop adds one
        ' Decimal column per new cell, named after that cell's DataField. When the template has
        ' five cell columns, it adds data columns 2 to 6.
        For idxCol = mdtb明細.Columns.Count To mrs表5明細.Template.Cells.MaxColumns + 1
            WorkStr = mrs表5明細.Template.Cells(idxCol - 2, 0).DataField
            mdtb明細.Columns.Add(WorkStr, GetType(Decimal))
        Next

        aryKEY(0) = mdtb明細.Columns("店舗CD")
        mdtb明細.PrimaryKey = aryKEY
        ' New columns start as DBNull, which CDec cannot convert, so the TTL row and each store
        ' row are zeroed before the sums made later. Every mdtb店舗 store has a row in mdtb明細
        ' because Load added both together.
        mdtb明細.Rows(0)("売" & ColName) = 0
        mdtb明細.Rows(0)("前" & ColName) = 0
        mdtb明細.Rows(0)("出" & ColName) = 0
        mdtb明細.Rows(0)("入" & ColName) = 0
        mdtb明細.Rows(0)("後" & ColName) = 0

        For idxRow = 0 To mdtb店舗.Rows.Count - 1
            aryKEY_DATA(0) = CInt(mdtb店舗.Rows(idxRow)("店舗CD"))
            drGet = mdtb明細.Rows.Find(aryKEY_DATA)

            drGet("売" & ColName) = 0
            drGet("前" & ColName) = 0
            drGet("出" & ColName) = 0
            drGet("入" & ColName) = 0
            drGet("後" & ColName) = 0

        Next
    End Sub

#End Region

    ''' <summary>
    ''' Opens the destination dialog for a store's outgoing cell and applies the result. Grid column
    ''' c maps to data column c + 2, so clicks on grid columns 2, 7, 12 and so on (c Mod 5 = 2) hit
    ''' the 出 cell. In the data table, c+1 to c+4 are then 前, 出, 入 and 後. Clicks on the TTL row, on
    ''' other columns, or where 前 is 0 or less do nothing.
    ''' </summary>
    Private Sub mrs表5明細_Click(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles mrs表5明細.CellClick
        Dim i行 As Integer
        Dim i列 As Integer
        Dim StrWork As String
        Dim dr明細 As DataRow
        Dim dr移動 As DataRow
        Dim aryKEY(3) As DataColumn
        Dim aryKEY_DATA(0) As Object
        Dim aryMoveKEY_DATA(3) As Object

        i行 = mrs表5明細.ActiveMRowIndex
        If i行 < 1 Then
            Exit Sub
        End If

        i列 = mrs表5明細.ActivePosition.Column
        If (i列 Mod 5) <> 2 Then
            Exit Sub
        End If
        If CInt(mdtb明細.Rows(i行)(i列 + 1)) <= 0 Then
            Exit Sub
        End If

        ' The transfer table's columns and its four-part key are created on the first click only.
        If mobj移動先設定.gdtb移動.Columns.Count = 0 Then

            mobj移動先設定.gdtb移動.Columns.Add("移動元", GetType(String))
            mobj移動先設定.gdtb移動.Columns.Add("移動先", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("カラー", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("サイズ", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("移動入", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("変更前", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("移動連番", GetType(Integer))

            aryKEY(0) = mobj移動先設定.gdtb移動.Columns("移動元")
            aryKEY(1) = mobj移動先設定.gdtb移動.Columns("移動先")
            aryKEY(2) = mobj移動先設定.gdtb移動.Columns("カラー")
            aryKEY(3) = mobj移動先設定.gdtb移動.Columns("サイズ")
            mobj移動先設定.gdtb移動.PrimaryKey = aryKEY

        End If

        ' The colour code is the four characters after the prefix of the 前 column's name; for
        ' example, 前0012 gives 0012.
        StrWork = Mid(mdtb明細.Columns(i列 + 1).ColumnName, 2, 4)

        mobj移動先設定.gintColor = CInt(StrWork)
        mobj移動先設定.gintSize = 0

        mobj移動先設定.dgv移動先店舗.Rows.Clear()
        mobj移動先設定.txt移動元店舗.Text = mdtb明細.Rows(i行)(0).ToString
        mobj移動先設定.lbl移動元店舗名.Text = mdtb明細.Rows(i行)(1).ToString
        mobj移動先設定.txt移動元在庫.Text = Format(CDec(mdtb明細.Rows(i行)(i列 + 1)), "#0")
        mobj移動先設定.lblカラー.Text = mrs表5明細.ColumnHeaders(i列 + 2, 0).Caption
        mobj移動先設定.lblサイズ.Text = Nothing

        ' Before the dialog opens, each existing transfer from this store in this colour with size
        ' 0 has its current 移動入 copied to 変更前, so the difference can be applied afterwards.
        For i As Integer = 0 To mdtb明細.Rows.Count - 1
            For j As Integer = 0 To mdtb明細.Rows.Count - 1

                aryMoveKEY_DATA(0) = CInt(mdtb明細.Rows(i行)(0))
                aryMoveKEY_DATA(1) = CInt(mdtb明細.Rows(j)(0))
                aryMoveKEY_DATA(2) = CInt(StrWork)
                aryMoveKEY_DATA(3) = 0

                dr移動 = mobj移動先設定.gdtb移動.Rows.Find(aryMoveKEY_DATA)
                If dr移動 IsNot Nothing Then
                    dr移動(5) = dr移動(4)
                End If
            Next
        Next

        mobj移動先設定.pmdtb店舗 = mdtb店舗
        mobj移動先設定.ShowDialog()


        ' Nothing changes unless the dialog reports gblnRet.
        If Not mobj移動先設定.gblnRet Then
            Exit Sub
        End If

        mblnCalcCancel = True
        mrs表5明細.Redraw = False
        ' The grid is unbound while the table is rewritten and rebound at the end.
        mrs表5明細.DataSource = Nothing
        ' The source row's 出 becomes the dialog's destination total, and 後 = 前 + 入 − 出. For
        ' example, stock 10, incoming 2 and outgoing 5 give 7.
        mdtb明細.Rows(i行)(i列 + 2) = CDec(mobj移動先設定.txt移動先合計.Text)
        mdtb明細.Rows(i行)(i列 + 4) = CDec(mdtb明細.Rows(i行)(i列 + 1)) + CDec(mdtb明細.Rows(i行)(i列 + 3)) - CDec(mobj移動先設定.txt移動先合計.Text)
        aryMoveKEY_DATA(0) = CInt(mdtb明細.Rows(i行)("店舗CD"))
        For i As Integer = 0 To mobj移動先設定.gdtb移動.Rows.Count - 1
            dr移動 = mobj移動先設定.gdtb移動.Rows(i)
            ' For each transfer from this store in this colour, the destination row's 入 and 後 move
            ' by the change since the dialog opened. For example, 変更前 3 and 移動入 5 add 2.
            If CDec(dr移動(0)) = CDec(aryMoveKEY_DATA(0)) And CInt(dr移動(2)) = CInt(Mid(StrWork, 1, 4)) Then
                aryKEY_DATA(0) = CInt(dr移動(1))
                dr明細 = mdtb明細.Rows.Find(aryKEY_DATA)
                If dr明細 IsNot Nothing Then
                    dr明細("入" & StrWork) = CDec(dr明細("入" & StrWork)) - CDec(dr移動(5)) + CDec(dr移動(4))
                    dr明細("後" & StrWork) = CDec(dr明細("後" & StrWork)) - CDec(dr移動(5)) + CDec(dr移動(4))
                End If
            End If

        Next i

        ' The TTL row's 出, 入 and 後 for this colour are zeroed at i = 0 and then summed from every
        ' store row.
        For i As Integer = 0 To mdtb明細.Rows.Count - 1
            If i = 0 Then
                mdtb明細.Rows(0)(i列 + 2) = 0
                mdtb明細.Rows(0)(i列 + 3) = 0
                mdtb明細.Rows(0)(i列 + 4) = 0
            Else
                mdtb明細.Rows(0)(i列 + 2) = CDec(mdtb明細.Rows(0)(i列 + 2)) + CDec(mdtb明細.Rows(i)(i列 + 2))
                mdtb明細.Rows(0)(i列 + 3) = CDec(mdtb明細.Rows(0)(i列 + 3)) + CDec(mdtb明細.Rows(i)(i列 + 3))
                mdtb明細.Rows(0)(i列 + 4) = CDec(mdtb明細.Rows(0)(i列 + 4)) + CDec(mdtb明細.Rows(i)(i列 + 4))
            End If
        Next


        mrs表5明細.DataSource = mdtb明細
        mrs表5明細.Redraw = True
        ' The active row moves down one, unless it is already the last row.
        If mrs表5明細.ActiveMRowIndex < mrs表5明細.MRows.Count - 1 Then
            mrs表5明細.ActiveMRowIndex += 1
        End If

        mblnCalcCancel = False
    End Sub

End Class
