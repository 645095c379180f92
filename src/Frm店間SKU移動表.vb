' Builds a per-store grid of one selected product's sales and stock, with five columns (売, 前, 出,
' 入, 後) for each color and size, and lets the user plan and save store-to-store transfers of it.
' Load lays out both grids from gudt項目Data and fills the store rows for the chosen groups. Shown
' sets up the function keys and calls fnc明細集計, which runs the aggregation form twice and calls
' subAddColumns for each color/size pair it meets. Clicking a store's 出 cell opens mobj移動先設定,
' whose gdtb移動 table of planned moves is shared with the function-key handler. The 実行 key then
' writes or deletes one distribution record per move row through mobjBunpai. SelRow must be set
' through ProSelRow before the form is shown, because both the aggregation and the save read its
' 品番.
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors

#Region " 更新履歴 "
'****************************************************
'   SK5006 メニューから実行されるフォーム
#End Region 

Public Class Frm店間SKU移動表
    ''' <summary>
    ''' Function key numbers as CntFP reports them: the KeyDown handler maps F1 to 1 through F12 to
    ''' 12, and CntFP_cntFkey_Down dispatches on these values.
    ''' </summary>
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F印刷 As Integer = 5
    Private Const F即印刷 As Integer = 6
    Private Const FＰＤＦ As Integer = 7
    Private Const FＣＳＶ As Integer = 8
    Private Const F配分印字 As Integer = 11
    Private Const F実行 As Integer = 12
    '
    Private mdtb合計 As New DataTable
    ''' <summary>
    ''' Detail table bound to mrs表9明細: 店舗CD and 店舗名, then five Decimal columns per color/size named
    ''' 売, 前, 出, 入, 後 plus the eight-digit color/size code. Row 0 is the ＴＴＬ row with store code 0,
    ''' and rows 1 onward follow mdtb店舗 in order.
    ''' </summary>
    Private mdtb明細 As New DataTable
    ''' <summary>
    ''' Totals per color and size from the first query, keyed on (店舗, カラー, サイズ); every row is stored
    ''' under store 0, so each pair appears once.
    ''' </summary>
    Private mdtbTTL As New DataTable
    ''' <summary>
    ''' Maps (店舗, カラー, サイズ) to the GSYOHN code first read for that key; the 実行 key looks it up to
    ''' fill mlngJAN.
    ''' </summary>
    Private mdtbJAN As New DataTable
    ''' <summary>
    ''' The product row the form reports on; fnc明細集計 copies all of its columns into mdtb合計 and reads
    ''' its 品番, so it must be set before Shown runs.
    ''' </summary>
    Private SelRow As DataRow
    Private mFrm集計明細 As New Frm集計明細.mFrm集計明細
    Private mobj移動先設定 As New Frm移動先設定
    Private mobjTemplate As New Template
    ''' <summary>
    ''' Editor taken from the template's first cell at Load and reused for every column
    ''' subAddColumns adds.
    ''' </summary>
    Private mobjEditor As GridEditor
    ''' <summary>
    ''' mintColor is the color of the last column group added, and mintCol is the template column
    ''' where that color's run of groups starts; subAddColumns merges the color caption from mintCol
    ''' onward.
    ''' </summary>
    Private mintColor As Integer
    Private mintCol As Integer
    ''' <summary>
    ''' Base date copied into gobj日付管理 before the date range is derived.
    ''' </summary>
    Public mint基準日 As Integer
    Private mblnCalcCancel As Boolean = True

    ''' <summary>
    ''' Shown stores with their group and 部課CD, in the same order as rows 1 onward of mdtb明細; it is
    ''' passed to the move dialog.
    ''' </summary>
    Private mdtb店舗 As New DataTable
    ''' <summary>
    ''' Indices of mdtb明細 rows whose store has 部課CD 1; Shown paints those rows with gColB本店.
    ''' </summary>
    Private mintJigyobu() As Integer
    ''' <summary>
    ''' Groups whose stores are listed; Nothing means no store is added at Load.
    ''' </summary>
    Private mintGroup() As Integer

    Private mobjBunpai As New clsBUNPAI.mclsBUNPAI

    ''' <summary>
    ''' Write-only setter for SelRow, the product row this form reports on.
    ''' </summary>
    Public WriteOnly Property ProSelRow() As DataRow
        Set(ByVal Value As DataRow)
            SelRow = Value
        End Set
    End Property


    ''' <summary>
    ''' Shift shows the sub function-key labels while held; F1 to F24 are passed on to CntFP for
    ''' checking.
    ''' </summary>
    Private Sub Frm店間SKU移動表_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        'shift,Fキーの設定
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2) 'subファンクションキーの表示
        ElseIf (e.KeyCode >= Keys.F1) And (e.KeyCode <= Keys.F24) Then
            ' Keys.F1 is 112, so subtracting 111 turns F1 into 1 and F12 into 12, matching the F
            ' constants.
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111) 'F1～F24キーが有効か調べる
        End If

    End Sub
    ''' <summary>
    ''' Releasing Shift restores the normal labels; every key-up is marked handled.
    ''' </summary>
    Private Sub Frm店間SKU移動表_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        'shift,Fキーの設定
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1) 'subファンクションキーの表示
        End If
        'キーイベント終了
        e.Handled = True

    End Sub
    ''' <summary>
    ''' Positions the grids, shapes the empty detail template and table, and loads the store list.
    ''' No figures are read here; fnc明細集計 fills them in Shown.
    ''' </summary>
    Private Sub Frm店間SKU移動表_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim MKA(0) As MKeyAction
        '
        Cursor = Cursors.WaitCursor

        ' Redraw stays off until Shown has bound and colored the detail grid.
        mrs表9明細.Redraw = False

        mintColor = 0
        mintCol = 0

        mrs表9合計.Visible = False
        ' Each grid is shown only when its gudt項目Data entry has a nonzero flag, and is then placed
        ' at that entry's coordinates.
        If gudt項目Data(101).mintFlag <> 0 Then
            mrs表9合計.Visible = True
            mrs表9合計.Top = gudt項目Data(101).mintPosY
            mrs表9合計.Left = gudt項目Data(101).mintPosX
        End If

        mrs表9明細.Visible = False
        If gudt項目Data(102).mintFlag <> 0 Then
            mrs表9明細.Visible = True
            mrs表9明細.Top = gudt項目Data(102).mintPosY
            mrs表9明細.Left = gudt項目Data(102).mintPosX
        End If

        mrs表9合計.CornerHeaders.SetColumnWidth(0, 130)
        ' The summary grid's columns 0 to 18 take entries 46 to 64, at 80% of the configured
        ' width; a configured 150 gives 120.
        mrs表9合計.ColumnHeaders.SetColumnWidth(0, CInt(gudt項目Data(46).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(1, CInt(gudt項目Data(47).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(2, CInt(gudt項目Data(48).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(3, CInt(gudt項目Data(49).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(4, CInt(gudt項目Data(50).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(5, CInt(gudt項目Data(51).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(6, CInt(gudt項目Data(52).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(7, CInt(gudt項目Data(53).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(8, CInt(gudt項目Data(54).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(9, CInt(gudt項目Data(55).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(10, CInt(gudt項目Data(56).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(F配分印字, CInt(gudt項目Data(57).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(F実行, CInt(gudt項目Data(58).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(13, CInt(gudt項目Data(59).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(14, CInt(gudt項目Data(60).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(15, CInt(gudt項目Data(61).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(16, CInt(gudt項目Data(62).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(17, CInt(gudt項目Data(63).mintPosX * 0.8))
        mrs表9合計.ColumnHeaders.SetColumnWidth(18, CInt(gudt項目Data(64).mintPosX * 0.8))

        ' Captions for the same 19 columns come from the names of entries 46 to 64.
        mrs表9合計.ColumnHeaders(0, 0).Value = gudt項目Data(46).mstrName.Trim
        mrs表9合計.ColumnHeaders(1, 0).Value = gudt項目Data(47).mstrName.Trim
        mrs表9合計.ColumnHeaders(2, 0).Value = gudt項目Data(48).mstrName.Trim
        mrs表9合計.ColumnHeaders(3, 0).Value = gudt項目Data(49).mstrName.Trim
        mrs表9合計.ColumnHeaders(4, 0).Value = gudt項目Data(50).mstrName.Trim
        mrs表9合計.ColumnHeaders(5, 0).Value = gudt項目Data(51).mstrName.Trim
        mrs表9合計.ColumnHeaders(6, 0).Value = gudt項目Data(52).mstrName.Trim
        mrs表9合計.ColumnHeaders(7, 0).Value = gudt項目Data(53).mstrName.Trim
        mrs表9合計.ColumnHeaders(8, 0).Value = gudt項目Data(54).mstrName.Trim
        mrs表9合計.ColumnHeaders(9, 0).Value = gudt項目Data(55).mstrName.Trim
        mrs表9合計.ColumnHeaders(10, 0).Value = gudt項目Data(56).mstrName.Trim
        mrs表9合計.ColumnHeaders(F配分印字, 0).Value = gudt項目Data(57).mstrName.Trim
        mrs表9合計.ColumnHeaders(F実行, 0).Value = gudt項目Data(58).mstrName.Trim
        mrs表9合計.ColumnHeaders(13, 0).Value = gudt項目Data(59).mstrName.Trim
        mrs表9合計.ColumnHeaders(14, 0).Value = gudt項目Data(60).mstrName.Trim
        mrs表9合計.ColumnHeaders(15, 0).Value = gudt項目Data(61).mstrName.Trim
        mrs表9合計.ColumnHeaders(16, 0).Value = gudt項目Data(62).mstrName.Trim
        mrs表9合計.ColumnHeaders(17, 0).Value = gudt項目Data(63).mstrName.Trim
        mrs表9合計.ColumnHeaders(18, 0).Value = gudt項目Data(64).mstrName.Trim

        mrs表9明細.CornerHeaders.SetColumnWidth(0, 100)

        ' The template is reduced to one column; subAddColumns later widens it five columns at a
        ' time and treats a width under 5 as empty.
        mobjTemplate = mrs表9明細.Template
        mobjEditor = mrs表9明細.Template.Cells(0, 0).Editor

        mobjTemplate.ColumnHeaders.MaxColumns = 1
        mobjTemplate.Cells.MaxColumns = 1

        mrs表9明細.Template = mobjTemplate

        Dim intWk As Integer

        Dim mdrw As DataRow

        ' Columns are removed from last to first so the indices not yet visited stay valid, then
        ' the two fixed columns are added back.
        mdtb明細.Clear()
        For intWk = mdtb明細.Columns.Count - 1 To 0 Step -1
            mdtb明細.Columns.Remove(mdtb明細.Columns(intWk).ColumnName)
        Next
        mdtb明細.Columns.Add("店舗CD", GetType(Integer))
        mdtb明細.Columns.Add("店舗名", GetType(String))

        ' Row 0 is the ＴＴＬ row; store code 0 keeps it apart from real stores once 店舗CD becomes the
        ' key.
        mdrw = mdtb明細.NewRow
        mdrw("店舗CD") = 0
        mdrw("店舗名") = "ＴＴＬ"
        mdtb明細.Rows.Add(mdrw)

        ' The 店舗 schema is added only when the table has no columns, so the layout is set up once.
        If mdtb店舗.Columns.Count = 0 Then
            mdtb店舗.Columns.Add("店舗CD", GetType(Integer))
            mdtb店舗.Columns.Add("ｸﾞﾙｰﾌﾟ", GetType(Integer))
            mdtb店舗.Columns.Add("部課CD", GetType(Integer))
            mdtb店舗.Columns.Add("店舗名", GetType(String))
        End If
        ' A flag of 10 takes every group ticked in the store-selection form. Otherwise the group
        ' is taken from the single store typed in txt店舗From, and only when that store is found.
        If gudt項目Data(1).mintFlag = 10 Then
            For intWk = 0 To gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET.Length - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(intWk).blnGSEL = True Then
                    If mintGroup Is Nothing Then
                        ReDim mintGroup(0)
                    Else
                        ' ReDim Preserve to the current length grows the array by one slot, which
                        ' the next line fills.
                        ReDim Preserve mintGroup(mintGroup.Length)
                    End If
                    mintGroup(mintGroup.Length - 1) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(intWk).intGroup
                End If
            Next
        Else
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = CInt(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text)
            If gobjTenpo.fnc店舗_get = True Then
                ReDim mintGroup(0)
                mintGroup(0) = gobjTenpo.mudtTENPO(0).mintGRUP
            End If
        End If

        ' Walks the master store list and keeps only stores found by fnc店舗_get whose group is in
        ' mintGroup.
        For intWk = 0 To gdtb店舗.Rows.Count - 1
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = CInt(gdtb店舗.Rows(intWk)("CD"))
            If gobjTenpo.fnc店舗_get = True Then
                ' Without any group nothing can match, so the loop ends and only the ＴＴＬ row
                ' remains.
                If mintGroup Is Nothing Then Exit For

                Dim intW As Integer
                ' A matching group jumps to Set_siten; stores with no match fall through to
                ' Continue For and are skipped.
                For intW = 0 To mintGroup.Length - 1
                    If gobjTenpo.mudtTENPO(0).mintGRUP = mintGroup(intW) Then
                        GoTo Set_siten
                    End If
                Next
                Continue For
Set_siten:
                If gobjTenpo.mudtTENPO(0).mintBUKACD = 1 Then
                    If mintJigyobu Is Nothing Then
                        ReDim mintJigyobu(0)
                    Else
                        ReDim Preserve mintJigyobu(mintJigyobu.Length)
                    End If
                    ' The index is counted before this store is added, and the +1 allows for the
                    ' ＴＴＬ row. The first store kept gets 1, which is its row in mdtb明細.
                    mintJigyobu(mintJigyobu.Length - 1) = mdtb店舗.Rows.Count + 1
                End If

                ' Each kept store goes into both tables in the same order, which keeps row i of
                ' mdtb店舗 at row i+1 of mdtb明細.
                mdrw = mdtb店舗.NewRow
                mdrw("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                mdrw("ｸﾞﾙｰﾌﾟ") = gobjTenpo.mudtTENPO(0).mintGRUP
                mdrw("部課CD") = gobjTenpo.mudtTENPO(0).mintBUKACD
                mdrw("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                mdtb店舗.Rows.Add(mdrw)

                mdrw = mdtb明細.NewRow
                mdrw("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                mdrw("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                mdtb明細.Rows.Add(mdrw)
            End If
        Next

        ' All mbln有効 flags of the distribution object are set to True.
        For intWk = 0 To mobjBunpai.mbln有効.Length - 1
            mobjBunpai.mbln有効(intWk) = True
        Next

        ' Enter moves down a cell in the detail grid instead of across.
        MKA(0) = MKeyAction.DownCell
        mrs表9明細.Shortcuts.Add(Keys.Enter, MKA)


    End Sub
    ''' <summary>
    ''' Sets the header and function keys, runs the aggregation and colors the special rows. If
    ''' fnc明細集計 fails, the method returns at once.
    ''' </summary>
    Private Sub Frm店間SKU移動表_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        ' The title comes from entry 106, and header slots 1 to 9 are copied from the print-range
        ' form.
        gHeaderTitle = gudt項目Data(106).mstrMemo1.TrimEnd
        'ヘッドタイトル設定
        CntHP.mcntHP_Init()
        CntHP.mcntHP_NAME(0) = gHeaderTitle
        For intWk As Integer = 1 To 9
            CntHP.mcntHP_NAME(intWk) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(intWk)
        Next
        ' Slot 11 gets the printer name only when the screen definition has a non-blank one.
        If Len(My.Forms.mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
            CntHP.mcntHP_NAME(11) = My.Forms.mFrmSK5006.mXml画面定義.Xmlプリンター
        End If
        CntHP.mcntHP_Disp()

        'ファンクションキー初期化
        CntFP.mcntFP_Init()
        CntFP.mcntFPintF_FUNC(0) = True '標準=True 個別=False
        CntFP.mcntFPintF_FUNC(F終了) = True '標準=True 個別=False
        CntFP.mcntFPstrL_NAME(F終了) = "F" & F終了 'Fキー名称
        CntFP.mcntFPstrB_NAME(F終了) = "戻る" '機能名称
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral '機能色：背景色
        CntFP.mcntFPcolFColor(F終了) = Color.Black '機能色：文字色
        CntFP.mcntFPintF_FUNC(F中止) = True '標準=True 個別=False
        CntFP.mcntFPstrL_NAME(F中止) = "F" & F中止 'Fキー名称
        CntFP.mcntFPstrB_NAME(F中止) = "中止" '機能名称
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink '機能色：背景色
        CntFP.mcntFPcolFColor(F中止) = Color.Red '機能色：文字色
        ' 印刷, 即印刷, ＰＤＦ and ＣＳＶ are enabled only when gblnPrint is True; 戻る, 中止, 配分印字 and 実行 are
        ' always on.
        CntFP.mcntFPintF_FUNC(F印刷) = gblnPrint '標準=True 個別=False
        CntFP.mcntFPstrL_NAME(F印刷) = "F" & F印刷 'Fキー名称
        CntFP.mcntFPstrB_NAME(F印刷) = "印刷" '機能名称
        CntFP.mcntFPcolBColor(F印刷) = gcolB表示 '機能色：背景色
        CntFP.mcntFPcolFColor(F印刷) = gcolF表示 '機能色：文字色
        CntFP.mcntFPintF_FUNC(F即印刷) = gblnPrint '標準=True 個別=False
        CntFP.mcntFPstrL_NAME(F即印刷) = "F" & F即印刷 'Fキー名称
        CntFP.mcntFPstrB_NAME(F即印刷) = "即印刷" '機能名称
        CntFP.mcntFPcolBColor(F即印刷) = gcolB即印字 '機能色：背景色
        CntFP.mcntFPcolFColor(F即印刷) = gcolF即印字 '機能色：文字色
        CntFP.mcntFPintF_FUNC(FＰＤＦ) = gblnPrint '標準=True 個別=False
        CntFP.mcntFPstrL_NAME(FＰＤＦ) = "F" & FＰＤＦ 'Fキー名称
        CntFP.mcntFPstrB_NAME(FＰＤＦ) = "ＰＤＦ" '機能名称
        CntFP.mcntFPcolBColor(FＰＤＦ) = gcolBＰＤＦ '機能色：背景色
        CntFP.mcntFPcolFColor(FＰＤＦ) = gcolFＰＤＦ '機能色：文字色
        CntFP.mcntFPintF_FUNC(FＣＳＶ) = gblnPrint '標準=True 個別=False
        CntFP.mcntFPstrL_NAME(FＣＳＶ) = "F" & FＣＳＶ 'Fキー名称
        CntFP.mcntFPstrB_NAME(FＣＳＶ) = "ＣＳＶ" '機能名称
        CntFP.mcntFPcolBColor(FＣＳＶ) = gcolBＣＳＶ '機能色：背景色
        CntFP.mcntFPcolFColor(FＣＳＶ) = gcolFＣＳＶ '機能色：文字色
        CntFP.mcntFPintF_FUNC(F配分印字) = True '標準=True 個別=False
        CntFP.mcntFPstrL_NAME(F配分印字) = "F" & F配分印字 'Fキー名称
        CntFP.mcntFPstrB_NAME(F配分印字) = "配分印字" '機能名称
        CntFP.mcntFPcolBColor(F配分印字) = gcolB配分印字 '機能色：背景色
        CntFP.mcntFPcolFColor(F配分印字) = gcolF配分印字 '機能色：文字色
        CntFP.mcntFPintF_FUNC(F実行) = True '標準=True 個別=False
        CntFP.mcntFPstrL_NAME(F実行) = "F" & F実行 'Fキー名称
        CntFP.mcntFPstrB_NAME(F実行) = "実行" '機能名称
        CntFP.mcntFPcolBColor(F実行) = gcolB実行 '機能色：背景色
        CntFP.mcntFPcolFColor(F実行) = gcolF実行 '機能色：文字色

        CntFP.cntsubFP_Disp(1) 'subファンクションキーの表示

        ' A False result means no data was found; fnc明細集計 has already closed the form in that
        ' case.
        If fnc明細集計() = False Then Exit Sub

        mrs表9明細.MRows(0).BackColor = gColBTTL

        ' mintJigyobu holds detail-grid row indices, so these rows line up with the stores
        ' recorded at Load.
        If mintJigyobu IsNot Nothing Then
            For intWk As Integer = 0 To mintJigyobu.Length - 1
                mrs表9明細.MRows(mintJigyobu(intWk)).BackColor = gColB本店
            Next
        End If

        mrs表9明細.Redraw = True

        mrs表9明細.Focus()

        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Receives the function key number. 終了 and 中止 run first; then any pending gblnErr_On stops the
    ''' rest, and the remaining keys are handled.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Dim intWk1 As Integer
        Dim intPage As Integer
        Dim mdrw As DataRow
        Dim blnRet As Boolean, blnTran As Boolean
        Dim wkString(2) As Object

        Cursor = Cursors.WaitCursor

        Select Case e
            Case F終了                  '終了ボタン
                Close()                 'フォーム終了
            Case F中止
                mrs表9明細.Redraw = False
                ' Resets every planned move in the grid. In each five-column group, offset 4 is 出,
                ' 5 is 入 and 6 is 後, and 後 goes back to 前 at offset 3. This includes row 0.
                For intPage = 0 To mdtb明細.Rows.Count - 1
                    For intWk1 = 4 To mdtb明細.Columns.Count - 1 Step 5
                        mdtb明細.Rows(intPage)(intWk1) = 0
                        mdtb明細.Rows(intPage)(intWk1 + 1) = 0
                        mdtb明細.Rows(intPage)(intWk1 + 2) = mdtb明細.Rows(intPage)(intWk1 - 1)
                    Next
                Next
                ' The move rows and their 移動連番 are kept with a quantity of 0. A later 実行 therefore
                ' deletes any stored record for them and then drops the rows.
                For intPage = 0 To mobj移動先設定.gdtb移動.Rows.Count - 1
                    mobj移動先設定.gdtb移動.Rows(intPage)("移動入") = 0
                Next
                mrs表9明細.Redraw = True
        End Select

        ' A pending error flag is cleared and returns focus before any other key is acted on.
        If gblnErr_On = True Then
            gblnErr_On = False
            mrs表9明細.Focus()
            Cursor = Cursors.Default
            Exit Sub
        End If

        Select Case e
            Case F印刷
            Case F即印刷

            Case FＰＤＦ
            Case FＣＳＶ
            ' After confirmation, each move row in gdtb移動 becomes one distribution record with
            ' BFLAG 4, dated by the system date.
            Case F実行
                gobjCommDB.FncGET_MSG(157, 14)
                If MsgBox(gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2, MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes Then
                    gobjCommDB.FncGET_MSG(157, 38)
                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                    CntFP.cntsubFP_Disp(5)
                    With mobjBunpai
                        .mcnnMate = gobjCommDB.mcnnMate
                        .mobjcommDB = gobjCommDB
                        For intPage = 0 To mobj移動先設定.gdtb移動.Rows.Count - 1
                            .mintKAISYA = gintIni会社
                            .mintBFLAG = 4
                            .mintSDATE = gobjCommDB.mintSYSDATE
                            .mintDENP = CInt(mobj移動先設定.gdtb移動.Rows(intPage)("移動連番"))
                            ' A row without a 移動連番 gets a new one, which is stored back in the row
                            ' so later runs update the same record.
                            If .mintDENP = 0 Then
                                .mintDENP = fnc移動連番取得()
                                mobj移動先設定.gdtb移動.Rows(intPage)("移動連番") = .mintDENP
                            End If
                            ' The Read result says whether a record already exists for this
                            ' number, and it picks between delete, update and insert below.
                            blnRet = .Fnc分配_Read("")
                            ' A zero quantity removes an existing record; when none exists,
                            ' nothing is written and blnTran keeps its earlier value.
                            If CInt(mobj移動先設定.gdtb移動.Rows(intPage)("移動入")) = 0 Then
                                If blnRet = True Then
                                    blnTran = .fnc分配_削除()
                                    If blnTran = False Then
                                        gobjCommDB.FncGET_MSG(157, 20)
                                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                                        CntFP.cntsubFP_Disp(5)
                                        Exit For
                                    End If
                                End If
                            Else

                                .mintTNMTNO = gintIni端末
                                .mstrPGMID = gstrPGMID
                                ' Each record carries exactly one entry: the 移動元 store in column 0
                                ' as mintTENPO, and 移動先 in column 1 as mintOUTTENPO.
                                ReDim .mudtBUNPAI(0)
                                .mintBUNPAI_Max = .mudtBUNPAI.Length
                                .mudtBUNPAI(0).mintTENPO = CInt(mobj移動先設定.gdtb移動.Rows(intPage).Item(0))
                                .mudtBUNPAI(0).mintMGYO = 0
                                .mudtBUNPAI(0).mintGYO = 1
                                .mudtBUNPAI(0).mstrHINBAN = SelRow.Item("品番").ToString
                                .mudtBUNPAI(0).mintCOLONO = CInt(mobj移動先設定.gdtb移動.Rows(intPage).Item(2))
                                .mudtBUNPAI(0).mintSIZENO = CInt(mobj移動先設定.gdtb移動.Rows(intPage).Item(3))

                                wkString(0) = .mudtBUNPAI(0).mintTENPO
                                wkString(1) = .mudtBUNPAI(0).mintCOLONO
                                wkString(2) = .mudtBUNPAI(0).mintSIZENO
                                ' The code is looked up by (移動元, カラー, サイズ) in mdtbJAN; without a
                                ' match 0 is written.
                                mdrw = mdtbJAN.Rows.Find(wkString)
                                If mdrw Is Nothing Then
                                    .mudtBUNPAI(0).mlngJAN = 0
                                Else
                                    .mudtBUNPAI(0).mlngJAN = CLng(mdrw("JAN"))
                                End If
                                .mudtBUNPAI(0).mintOUTTENPO = CInt(mobj移動先設定.gdtb移動.Rows(intPage).Item(1))

                                ' mintKOSU takes column 4, the 移動入 quantity entered in the dialog.
                                .mudtBUNPAI(0).mintKOSU = CInt(mobj移動先設定.gdtb移動.Rows(intPage).Item(4))
                                ' An existing record is changed and a missing one is created.
                                If blnRet = True Then
                                    blnTran = .fnc分配_変更()
                                Else
                                    blnTran = .fnc分配_新規()
                                End If
                                If blnTran = False Then
                                    gobjCommDB.FncGET_MSG(157, 20)
                                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                                    CntFP.cntsubFP_Disp(5)
                                    ' A failed write stops the loop; intPage keeps the failed row,
                                    ' and that row and those not yet reached stay for the next run.
                                    Exit For
                                End If
                            End If
                        Next

                        ' Runs backwards from the last row handled, so removing a row does not
                        ' shift rows still to be checked. Only zero-quantity rows are dropped.
                        For intPage = intPage - 1 To 0 Step -1
                            ' Rows with 移動入 0 have had their record deleted or never had one, so
                            ' they leave the plan.
                            If CInt(mobj移動先設定.gdtb移動.Rows(intPage)("移動入")) = 0 Then
                                mdrw = mobj移動先設定.gdtb移動.Rows(intPage)
                                mobj移動先設定.gdtb移動.Rows.Remove(mdrw)
                            End If
                        Next

                        ' The completion message, with the count of rows left in the plan, shows
                        ' only when the last write or delete succeeded. A run that changed nothing
                        ' shows no message.
                        If blnTran = True Then
                            gobjCommDB.FncGET_MSG(157, 84)
                            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & Format(mobj移動先設定.gdtb移動.Rows.Count, "#0") & gobjCommDB.mstrMsg_2
                            CntFP.cntsubFP_Disp(5)
                        End If

                        ' The entry array is emptied so no old entry carries into the next run.
                        ReDim .mudtBUNPAI(-1)
                    End With
                End If
            Case F配分印字
                ' Starts SK5009.exe from the program folder and waits for it to exit before this
                ' form responds again.
                Shell(Application.StartupPath & "\" & "SK5009.exe", AppWinStyle.NormalFocus, True)
        End Select

        mrs表9明細.Focus()

        Cursor = Cursors.Default

        e = 0 'ファンクションキーe初期化
    End Sub

    ''' <summary>
    ''' Returns False, after closing the form, when the first query finds nothing. Otherwise fills
    ''' the summary grid from SelRow, builds color/size columns with header totals from the first
    ''' query, and fills per-store 売/前 figures from the second.
    ''' </summary>
    Private Function fnc明細集計() As Boolean
        Dim intWk As Integer
        Dim strWk As String
        Dim curTANA As Decimal
        Dim curKOSU As Decimal
        Dim mdrw As DataRow
        Dim intI As Integer, intJ As Integer
        Dim intKeyTENPO As Integer
        Dim intStartDate As Integer
        Dim intEndDate As Integer
        Dim intPBar As Integer
        Dim intPage As Integer
        Dim wkColumns(2) As DataColumn
        Dim wkDataCells(2) As Object
        Dim lngGSYOHN As Long = 0
        Dim intGTENPO As Integer = 0

        ' The progress bar has a range of 20 and starts at 1; each phase below gets a share
        ' through fncSetPBar.
        CntFP.mcntFPintPbar(0) = 20
        CntFP.mcntFPintPbar(1) = 1
        CntFP.cntsubFP_Disp(6)

        '=== 20110420 INSERT-START =======================================================
        Dim blnGET_SYOHN As Boolean
        '=== 20110420 INSERT-END =========================================================

        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            CntFP.cntsubFP_Disp(5)
        End With

        mdtb合計.Clear()
        ' Only columns past those already present are added, so a second call adds none. The names
        ' and types copy SelRow's table, and the row below copies every value.
        For intWk = mdtb合計.Columns.Count To SelRow.Table.Columns.Count - 1
            mdtb合計.Columns.Add(SelRow.Table.Columns(intWk).ColumnName, SelRow.Table.Columns(intWk).DataType)
        Next
        mdrw = mdtb合計.NewRow
        For intWk = 0 To SelRow.Table.Columns.Count - 1
            strWk = SelRow.Table.Columns(intWk).ColumnName
            mdrw(strWk) = SelRow(strWk)
        Next
        mdtb合計.Rows.Add(mdrw)

        With mFrm集計明細
            .gcnnMate = gobjCommDB.mcnnMate
            .gobjCommDB = gobjCommDB

            ' Resets the aggregation form's parameters, then sets its grouping, the totals to
            ' fetch and the detail flag before the first run.
            Call .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gintTanaDate = 0

            ' The aggregation form runs minimized; ShowDialog blocks until it finishes, and the
            ' results are then read from its output tables.
            .WindowState = System.Windows.Forms.FormWindowState.Minimized

            .gPara基本(1).intGroup = 7
            .gPara基本(3).intGroup = 4
            .gPara基本(6).intGroup = 5
            .gPara基本(8).intGroup = 6
            .gPara基本(10).intGroup = 3
            .gPara基本(26).intGroup = 2
            .gPara基本(27).intGroup = 0
            .gPara基本(28).intGroup = 1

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

            .gPara明細(1).blnGetFlag = True

            ' Optimizer index hints handed to the aggregation form for four of its tables.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ "

            .gPara基本(26).blnWhereFlag = True
            ' Both ends of the 品番 range are SelRow's 品番, so only that product is aggregated.
            .gstrHINBANFrom = SelRow.Item("品番").ToString
            .gstrHINBANTo = SelRow.Item("品番").ToString
            gobj日付管理.mintStartDate = mint基準日
            gobj日付管理.mintEndDate = gobj日付管理.mintStartDate
            gobj日付管理.Fnc日付範囲取得()

            ' The three radio buttons choose the plain date range, the 週 range or the 月 range that
            ' Fnc日付範囲取得 derived from mint基準日.
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
                intStartDate = gobj日付管理.mintStartDate
                intEndDate = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
                intStartDate = gobj日付管理.mintStart週日付
                intEndDate = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
                intStartDate = gobj日付管理.mintStart月日付
                intEndDate = gobj日付管理.mintEnd月日付
            End If
            .gPara基本(1).blnWhereFlag = True '年月度範囲 
            .gPara基本(1).lngFrom = intStartDate
            .gPara基本(1).lngTo = intEndDate

            .gintDataTableNo = 1
            .ShowDialog()


            CntFP.mcntFPintPbar(1) += 1
            CntFP.cntsubFP_Disp(6)

            ' The table keeps its schema across calls and only its rows are cleared.
            mdtbTTL.Clear()
            If mdtbTTL.Columns.Count = 0 Then
                mdtbTTL.Columns.Add("店舗", GetType(Integer))
                mdtbTTL.Columns.Add("カラー", GetType(Integer))
                mdtbTTL.Columns.Add("サイズ", GetType(Integer))
                mdtbTTL.Columns.Add("売上数", GetType(Decimal))
                mdtbTTL.Columns.Add("仕入数", GetType(Decimal))
                mdtbTTL.Columns.Add("在庫数", GetType(Decimal))

            End If
            '店舗/カラー/サイズ
            wkColumns(0) = mdtbTTL.Columns("店舗")
            wkColumns(1) = mdtbTTL.Columns("カラー")
            wkColumns(2) = mdtbTTL.Columns("サイズ")
            mdtbTTL.PrimaryKey = wkColumns

            intPBar = fncSetPBar(10, .gudtOutTable_1.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 20)
            CntFP.cntsubFP_Disp(6)

            ' One reusable product slot; it is emptied after each loop.
            ReDim gobjSyohn.mudtSYOHN(0)

            For intI = 0 To .gudtOutTable_1.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(.gudtOutTable_1.Rows(intI)("GTENPO"))
                gobjSyohn.mudtSYOHN(0).mlngCD = CLng(.gudtOutTable_1.Rows(intI)("GSYOHN"))
                ' A product is read again only when GSYOHN or GTENPO differs from the previous
                ' row. Consecutive rows for the same product reuse the last blnGET_SYOHN.
                If (lngGSYOHN <> gobjSyohn.mudtSYOHN(0).mlngCD) Or _
                        (intGTENPO <> gobjSyohn.mudtSYOHN(0).mintTENPO) Then
                    blnGET_SYOHN = gobjSyohn.fnc商品_get()

                End If

                ' Rows whose product lookup failed add nothing.
                If blnGET_SYOHN = True Then
                    wkDataCells(0) = gobjSyohn.mudtSYOHN(0).mintTENPO
                    wkDataCells(1) = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    wkDataCells(2) = gobjSyohn.mudtSYOHN(0).mintSIZENO
                    ' The JAN table is created on first use, keyed on store, color and size; the
                    ' first code seen for a key is kept.
                    If mdtbJAN.Columns.Count = 0 Then
                        mdtbJAN.Columns.Add("店舗", GetType(Integer))
                        mdtbJAN.Columns.Add("カラー", GetType(Integer))
                        mdtbJAN.Columns.Add("サイズ", GetType(Integer))
                        mdtbJAN.Columns.Add("JAN", GetType(Long))
                        wkColumns(0) = mdtbJAN.Columns("店舗")
                        wkColumns(1) = mdtbJAN.Columns("カラー")
                        wkColumns(2) = mdtbJAN.Columns("サイズ")
                        mdtbJAN.PrimaryKey = wkColumns
                    End If
                    mdrw = mdtbJAN.Rows.Find(wkDataCells)
                    If mdrw Is Nothing Then
                        mdrw = mdtbJAN.NewRow
                        mdrw("店舗") = CInt(wkDataCells(0))
                        mdrw("カラー") = CInt(wkDataCells(1))
                        mdrw("サイズ") = CInt(wkDataCells(2))
                        mdrw("JAN") = gobjSyohn.mudtSYOHN(0).mlngCD
                        mdtbJAN.Rows.Add(mdrw)
                    End If
                    ' Setting the store key to 0 merges every store's row for a color/size into
                    ' one total.
                    wkDataCells(0) = 0
                    mdrw = mdtbTTL.Rows.Find(wkDataCells)
                    If mdrw Is Nothing Then
                        mdrw = mdtbTTL.NewRow
                        mdrw("店舗") = CInt(wkDataCells(0))
                        mdrw("カラー") = CInt(wkDataCells(1))
                        mdrw("サイズ") = CInt(wkDataCells(2))
                        mdrw("売上数") = CDec(.gudtOutTable_1.Rows(intI)("TOT3_KOSU"))
                        ' 仕入数 counts only when GDATE is not earlier than the product's mintSSDATE.
                        ' With GDATE 5 and mintSSDATE 7, the row adds 0.
                        If CInt(.gudtOutTable_1.Rows(intI)("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            mdrw("仕入数") = CDec(.gudtOutTable_1.Rows(intI)("TOT2_KOSU"))
                        Else
                            mdrw("仕入数") = 0D
                        End If
                        mdrw("在庫数") = CDec(.gudtOutTable_1.Rows(intI)("TOT1_KOSU"))
                        mdtbTTL.Rows.Add(mdrw)
                    Else
                        mdrw("売上数") = CDec(mdrw("売上数")) + CDec(.gudtOutTable_1.Rows(intI)("TOT3_KOSU"))
                        If CInt(.gudtOutTable_1.Rows(intI)("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            mdrw("仕入数") = CDec(mdrw("仕入数")) + CDec(.gudtOutTable_1.Rows(intI)("TOT2_KOSU"))
                        End If
                        mdrw("在庫数") = CDec(mdrw("在庫数")) + CDec(.gudtOutTable_1.Rows(intI)("TOT1_KOSU"))
                    End If
                End If
                intGTENPO = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngGSYOHN = gobjSyohn.mudtSYOHN(0).mlngCD

            Next intI

            ReDim gobjSyohn.mudtSYOHN(-1)

            CntFP.mcntFPintPbar(1) += (intPBar \ 2)
            CntFP.cntsubFP_Disp(6)

            ' With no totals there are no columns to show, so the user is told, the form closes
            ' and False is returned.
            If mdtbTTL.Rows.Count = 0 Then
                gobjCommDB.FncGET_MSG(15, 0)
                MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly, "確認")
                Close()
                Return False
            End If

            Dim v As DataView
            Dim t As DataTable
            Dim strSort As String
            Dim drw As DataRowView

            ' Copies the rows in カラー, サイズ, 店舗 order into a clone, so columns are added color by
            ' color and then size by size.
            v = mdtbTTL.DefaultView
            t = mdtbTTL.Clone
            strSort = "カラー, サイズ, 店舗"

            v.Sort = strSort 'ソート式
            For Each drw In v
                t.ImportRow(drw.Row)
            Next

            mdtbTTL.Clear()
            mdtbTTL = t 'テーブル返し

            intPBar = fncSetPBar(40, mdtbTTL.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 10)
            CntFP.cntsubFP_Disp(6)

            strWk = Nothing
            intI = -1
            intJ = -1
            intPage = 0
            For intWk = 0 To mdtbTTL.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)

                ' Because every key has store 0, each color/size pair starts a new group here. Its
                ' 仕入数 becomes the figure shown in header row 2 of that group.
                If (intI <> CInt(mdtbTTL.Rows(intWk)("カラー"))) Or _
                        (intJ <> CInt(mdtbTTL.Rows(intWk)("サイズ"))) Then
                    intI = CInt(mdtbTTL.Rows(intWk)("カラー"))
                    intJ = CInt(mdtbTTL.Rows(intWk)("サイズ"))
                    curKOSU = CDec(mdtbTTL.Rows(intWk)("仕入数"))
                    subAddColumns(intI, intJ, strWk, curKOSU)
                End If

                ' intPage stays 0, so these 売 and 前 sums land in the ＴＴＬ row; the later column
                ' totals replace them.
                curKOSU = CDec(mdtbTTL.Rows(intWk)("売上数"))
                curTANA = CDec(mdtb明細.Rows(intPage)("売" & strWk)) + curKOSU
                mdtb明細.Rows(intPage)("売" & strWk) = curTANA
                curKOSU = CDec(mdtbTTL.Rows(intWk)("在庫数"))
                curTANA = CDec(mdtb明細.Rows(intPage)("前" & strWk)) + curKOSU
                mdtb明細.Rows(intPage)("前" & strWk) = curTANA
            Next

            CntFP.mcntFPintPbar(1) += (intPBar \ 2)
            CntFP.cntsubFP_Disp(6)

            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
                intStartDate = gobj日付管理.mintStartDate
                intEndDate = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
                intStartDate = gobj日付管理.mintStart週日付
                intEndDate = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
                intStartDate = gobj日付管理.mintStart月日付
                intEndDate = gobj日付管理.mintEnd月日付
            End If
            .gPara基本(1).blnWhereFlag = True '年月度範囲 
            .gPara基本(1).lngFrom = intStartDate
            .gPara基本(1).lngTo = intEndDate

            ' Second run of the same query with the same date range, read from gudtOutTable_2 for
            ' per-store figures.
            .gintDataTableNo = 2
            .ShowDialog()

            intPBar = fncSetPBar(60, .gudtOutTable_2.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 20)
            CntFP.cntsubFP_Disp(6)

            ' Finding rows by 店舗CD lets each result row go straight to its store's row.
            ReDim wkColumns(0)
            ReDim wkDataCells(0)
            wkColumns(0) = mdtb明細.Columns("店舗CD")
            mdtb明細.PrimaryKey = wkColumns

            strWk = Nothing
            intI = -1
            intJ = -1
            ReDim gobjSyohn.mudtSYOHN(0)
            intGTENPO = 0
            lngGSYOHN = 0
            For intWk = 0 To .gudtOutTable_2.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)
                intKeyTENPO = CInt(.gudtOutTable_2.Rows(intWk)("GTENPO"))
                wkDataCells(0) = intKeyTENPO
                ' Results for stores not in the detail table are skipped without touching the
                ' product cache.
                mdrw = mdtb明細.Rows.Find(wkDataCells)
                If mdrw Is Nothing Then Continue For
                '商品情報と売上数を集計
                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = intKeyTENPO
                gobjSyohn.mudtSYOHN(0).mlngCD = CLng(.gudtOutTable_2.Rows(intWk)("GSYOHN"))
                If (lngGSYOHN <> gobjSyohn.mudtSYOHN(0).mlngCD) Or _
                        (intGTENPO <> gobjSyohn.mudtSYOHN(0).mintTENPO) Then
                    blnGET_SYOHN = gobjSyohn.fnc商品_get()
                End If

                If blnGET_SYOHN = True Then
                    ' subAddColumns is called only when color or size changes. It returns early
                    ' for a pair already added, yet still sets strWk, and leaves the header
                    ' quantity alone.
                    If intI <> gobjSyohn.mudtSYOHN(0).mintCOLONO Or _
                            intJ <> gobjSyohn.mudtSYOHN(0).mintSIZENO Then
                        intI = gobjSyohn.mudtSYOHN(0).mintCOLONO
                        intJ = gobjSyohn.mudtSYOHN(0).mintSIZENO
                        subAddColumns(intI, intJ, strWk)
                    End If

                    curKOSU = CDec(.gudtOutTable_2.Rows(intWk)("TOT3_KOSU"))
                    curTANA = CDec(mdrw("売" & strWk)) + curKOSU
                    mdrw("売" & strWk) = curTANA

                    ' 出 and 入 start at 0, so 後 equals 前 until moves are entered.
                    curTANA = CDec(mdrw("前" & strWk)) + CDec(.gudtOutTable_2.Rows(intWk)("TOT1_KOSU"))
                    mdrw("前" & strWk) = curTANA
                    mdrw("出" & strWk) = 0
                    mdrw("入" & strWk) = 0
                    mdrw("後" & strWk) = CDec(mdrw("前" & strWk))

                End If
                intGTENPO = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngGSYOHN = gobjSyohn.mudtSYOHN(0).mlngCD
            Next

        End With

        ReDim gobjSyohn.mudtSYOHN(-1)

        CntFP.mcntFPintPbar(1) += (intPBar \ 3)
        CntFP.cntsubFP_Disp(6)

        mrs表9合計.DataSource = mdtb合計
        ' Columns 2, 7, 12 and so on are 売. Row 0 gets the sum of rows 1 onward.
        For intWk = 2 To mdtb明細.Columns.Count - 1 Step 5
            curTANA = 0
            For intPage = 1 To mdtb明細.Rows.Count - 1
                curTANA += CDec(mdtb明細.Rows(intPage)(intWk))
            Next
            mdtb明細.Rows(0)(intWk) = curTANA
        Next

        CntFP.mcntFPintPbar(1) += (intPBar \ 3)
        CntFP.cntsubFP_Disp(6)

        ' The same total for 前 at offset 3 of each group.
        For intWk = 3 To mdtb明細.Columns.Count - 1 Step 5
            curTANA = 0
            For intPage = 1 To mdtb明細.Rows.Count - 1
                curTANA += CDec(mdtb明細.Rows(intPage)(intWk))
            Next
            mdtb明細.Rows(0)(intWk) = curTANA
        Next

        CntFP.mcntFPintPbar(1) += (intPBar \ 3)
        CntFP.cntsubFP_Disp(6)

        ' The same total for 後 at offset 6. 出 and 入 in row 0 stay at the 0 set by subAddColumns.
        For intWk = 6 To mdtb明細.Columns.Count - 1 Step 5
            curTANA = 0
            For intPage = 1 To mdtb明細.Rows.Count - 1
                curTANA += CDec(mdtb明細.Rows(intPage)(intWk))
            Next
            mdtb明細.Rows(0)(intWk) = curTANA
        Next

        CntFP.mcntFPintPbar(1) += (intPBar \ 3)
        CntFP.cntsubFP_Disp(6)

        ' Binding happens after all columns exist. Row 0 is disabled so the ＴＴＬ row cannot be
        ' edited or clicked into.
        mrs表9明細.DataSource = mdtb明細
        mrs表9明細.MRows(0).Enabled = False
        ' With at least one group the cursor starts on store row 1, template column 3; otherwise
        ' it starts in column 0.
        If mrs表9明細.Template.Cells.MaxColumns > 3 Then
            mrs表9明細.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(1, 3, 0)
        Else
            mrs表9明細.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(1, 0, 0)
        End If

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        ' Sets the bar to its maximum to show completion.
        CntFP.mcntFPintPbar(1) = CntFP.mcntFPintPbar(0)
        CntFP.cntsubFP_Disp(6)

        Return True
    End Function
    ''' <summary>
    ''' Copies the codes of the stores ticked in the store-selection form into gFrm集計明細's store set
    ''' and turns its store filter on. Ticks at positions 0 and 3 give two codes and
    ''' mintTENPO_Free_MAX 2.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim K, intChk As Integer
        Dim intTenMax As Integer

        intTenMax = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細
            intChk = -1

            .gPara基本(3).blnWhereFlag = True '店舗範囲設定
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            ' intChk is the last filled index, so the count is always intChk + 1.
            For K = 0 To intTenMax - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(K).blnTSEL = True Then
                    intChk += 1
                    .mintTENPO_Free_MAX = intChk + 1
                    ReDim Preserve .mudtTENPO_SET(intChk)
                    .mudtTENPO_SET(intChk) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(K).intCd
                End If

            Next
        End With
    End Sub
    ''' <summary>
    ''' Same pattern as the store version for ticked 部門 codes, setting gFrm集計明細's 部門 filter and
    ''' count.
    ''' </summary>
    Private Sub subｱｲﾃﾑ_範囲_To_集計()
        Dim K, intChk As Integer
        Dim intBumonMax As Integer

        intBumonMax = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細
            intChk = -1

            .gPara基本(6).blnWhereFlag = True '部門範囲設定
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For K = 0 To intBumonMax - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(K).blnBSEL = True Then
                    intChk += 1
                    .mintBUMON_Free_MAX = intChk + 1
                    ReDim Preserve .mudtBUMON_SET(intChk)
                    .mudtBUMON_SET(intChk) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(K).intCd
                End If

            Next
        End With
    End Sub
    ''' <summary>
    ''' Adds the five columns for one color/size to the grid template and to mdtb明細, fills the
    ''' header, and zeroes the new cells for the ＴＴＬ row and every store. ColName returns the
    ''' eight-digit key even when the columns already exist.
    ''' </summary>
    Private Sub subAddColumns _
            (ByVal inColor As Integer _
             , ByVal inSize As Integer _
             , ByRef ColName As String _
             , Optional ByVal inKosu As Decimal = 0)
        Dim intCol As Integer
        Dim wkColumns(0) As DataColumn
        Dim wkDataCells(0) As Object
        Dim strHanbai As String
        Dim mdrw As DataRow
        Dim mrow As Integer

        ' Color and size are padded to four digits each; color 12 with size 3 gives 00120003.
        ColName = Format(inColor, "0000") & Format(inSize, "0000")

        ' An existing 売 column for this key means the group is already there, so nothing is added
        ' twice.
        For intCol = 2 To mdtb明細.Columns.Count - 1
            If mdtb明細.Columns(intCol).ColumnName = "売" & ColName Then
                Exit Sub
            End If
        Next

        ' When the color changes, the new group's start column becomes the start of the color run.
        ' Under 5 counts as the empty one-column template and maps to 0.
        If mintColor <> inColor Then
            mintColor = inColor
            mintCol = mrs表9明細.Template.ColumnHeaders.MaxColumns
            If mintCol < 5 Then
                mintCol = 0
            End If
        End If

        mobjTemplate = mrs表9明細.Template
        With mobjTemplate

            ' The first group replaces the single initial column at 0; later groups start at the
            ' old width. Widths go 1→5, then 5→10.
            intCol = .ColumnHeaders.MaxColumns
            If intCol < 5 Then
                intCol = 0
                .ColumnHeaders.MaxColumns = 5
            Else
                .ColumnHeaders.MaxColumns += 5
            End If

            .ColumnHeaders(intCol, 0, intCol + 4, 3).BackColor = Color.RoyalBlue
            .ColumnHeaders(intCol, 0, intCol + 4, 3).ForeColor = Color.White
            .ColumnHeaders(intCol, 0, intCol + 4, 3).Font = New Font("ＭＳ ゴシック", 9)

            ' Header row 0 merges from the start of the color run, so one color caption spans all
            ' its sizes. Color 1 with sizes 1 and 2 merges 0–4, then 0–9.
            .ColumnHeaders.Merge(New TRange(mintCol, 0, intCol + 4, 0))
            .ColumnHeaders(intCol, 2, intCol + 4, 2).BackColor = SystemColors.Window
            .ColumnHeaders(intCol, 2, intCol + 4, 2).ForeColor = SystemColors.ControlText
            .ColumnHeaders.Merge(New TRange(intCol, 2, intCol + 4, 2))
            .ColumnHeaders(intCol, 2).AlignHorizontal = AlignHorizontal.Right
            .ColumnHeaders(intCol, 2).Value = Format(inKosu, "#,##0")

            ' Codes missing from the color master show as "* 未登録(code) *" with the code padded to
            ' four digits.
            wkColumns(0) = gdtbカラー.Columns("CD")
            gdtbカラー.PrimaryKey = wkColumns

            wkDataCells(0) = inColor
            mdrw = gdtbカラー.Rows.Find(wkDataCells)
            If mdrw Is Nothing Then
                .ColumnHeaders(intCol, 0).Caption = "* 未登録(" & Format(wkDataCells(0), "0000") & ") *"
            Else
                .ColumnHeaders(intCol, 0).Caption = mdrw("NM").ToString.Trim
            End If

            .ColumnHeaders.Merge(New TRange(intCol, 1, intCol + 4, 1))

            wkColumns(0) = gdtbサイズ.Columns("CD")
            gdtbサイズ.PrimaryKey = wkColumns

            wkDataCells(0) = inSize
            mdrw = gdtbサイズ.Rows.Find(wkDataCells)
            If mdrw Is Nothing Then
                .ColumnHeaders(intCol, 1).Caption = "* 未登録(" & Format(wkDataCells(0), "0000") & ") *"
            Else
                .ColumnHeaders(intCol, 1).Caption = mdrw("NM").ToString.Trim
            End If

            ' Row 3 captions and widths for the five columns come from entries 108 to 112.
            .ColumnHeaders(intCol, 3).Caption = gudt項目Data(108).mstrName.Trim

            .ColumnHeaders(intCol + 1, 3).Caption = gudt項目Data(109).mstrName.Trim
            .ColumnHeaders(intCol + 2, 3).Caption = gudt項目Data(110).mstrName.Trim
            .ColumnHeaders(intCol + 3, 3).Caption = gudt項目Data(111).mstrName.Trim
            .ColumnHeaders(intCol + 4, 3).Caption = gudt項目Data(112).mstrName.Trim
            .ColumnHeaders.SetColumnWidth(intCol, gudt項目Data(108).mintPosX)
            .ColumnHeaders.SetColumnWidth(intCol + 1, gudt項目Data(109).mintPosX)
            .ColumnHeaders.SetColumnWidth(intCol + 2, gudt項目Data(110).mintPosX)
            .ColumnHeaders.SetColumnWidth(intCol + 3, gudt項目Data(111).mintPosX)
            .ColumnHeaders.SetColumnWidth(intCol + 4, gudt項目Data(112).mintPosX)

            ' Template column c binds to data field 売/前/出/入/後 plus ColName; in mdtb明細 that field
            ' sits at index c + 2, after the two store columns.
            .Cells(intCol, 0).DataField = "売" & ColName
            .Cells(intCol + 1, 0).DataField = "前" & ColName
            .Cells(intCol + 2, 0).DataField = "出" & ColName
            .Cells(intCol + 3, 0).DataField = "入" & ColName
            .Cells(intCol + 4, 0).DataField = "後" & ColName
            .Cells(intCol, 0, intCol + 4, 0).Font = New Font("ＭＳ ゴシック", 9)
            ' All five cells are read-only and show in ControlText, with 売 in blue; edits go
            ' through the move dialog instead.
            .Cells(intCol, 0, intCol + 4, 0).Editor = mobjEditor
            .Cells(intCol, 0, intCol + 4, 0).Enabled = False
            .Cells(intCol, 0, intCol + 4, 0).DisabledForeColor = SystemColors.ControlText

            .Cells(intCol, 0).DisabledForeColor = Color.Blue
            .Cells(intCol, 0, intCol + 4, 0).SetBorder(New BorderLine(SystemColors.ControlText, BorderLineStyle.Double), Borders.All)

        End With
        mrs表9明細.Template = mobjTemplate

        ' Adds a Decimal column for each template column not yet backed by data, reading the field
        ' name two places back. For the first group, data indices 2–6 take template columns 0–4.
        For intCol = mdtb明細.Columns.Count To mrs表9明細.Template.Cells.MaxColumns + 1
            strHanbai = mrs表9明細.Template.Cells(intCol - 2, 0).DataField
            mdtb明細.Columns.Add(strHanbai, GetType(Decimal))
        Next

        wkColumns(0) = mdtb明細.Columns("店舗CD")
        mdtb明細.PrimaryKey = wkColumns
        '一旦全行に代入する

        mdtb明細.Rows(0)("売" & ColName) = 0
        mdtb明細.Rows(0)("前" & ColName) = 0
        mdtb明細.Rows(0)("出" & ColName) = 0
        mdtb明細.Rows(0)("入" & ColName) = 0
        mdtb明細.Rows(0)("後" & ColName) = 0

        ' New columns hold DBNull in existing rows, so every row is set to 0 so later CDec
        ' additions work. Each mdtb店舗 store has a row in mdtb明細, so Find returns a row.
        For mrow = 0 To mdtb店舗.Rows.Count - 1
            wkDataCells(0) = CInt(mdtb店舗.Rows(mrow)("店舗CD"))
            mdrw = mdtb明細.Rows.Find(wkDataCells)
            mdrw("売" & ColName) = 0
            mdrw("前" & ColName) = 0
            mdrw("出" & ColName) = 0
            mdrw("入" & ColName) = 0
            mdrw("後" & ColName) = 0
        Next

    End Sub

    ''' <summary>
    ''' Opens the move dialog for the clicked store and color/size, then applies the result. 出 and 後
    ''' of that store change, and 入 and 後 of each destination change by the difference from the
    ''' previous plan.
    ''' </summary>
    Private Sub mrs表9明細_Click(sender As Object, e As MClickEventArgs) Handles mrs表9明細.CellClick
        Dim inRow As Integer
        Dim inCol As Integer
        Dim strWk As String
        Dim wkMdrw As DataRow, MDRW As DataRow
        Dim wkColumns(3) As DataColumn
        Dim wkDataCells(0) As Object
        Dim wkString(3) As Object

        inRow = mrs表9明細.ActiveMRowIndex
        ' Row 0 is the ＴＴＬ row and takes no moves.
        If inRow < 1 Then Exit Sub

        inCol = mrs表9明細.ActivePosition.Column
        ' Only the 出 column of each group reacts, template columns 2, 7, 12 and so on. In mdtb明細,
        ' inCol + 1 is 前, +2 出, +3 入 and +4 後.
        If (inCol Mod 5) <> 2 Then Exit Sub

        ' A store with no positive 前 stock cannot send goods.
        If CInt(mdtb明細.Rows(inRow)(inCol + 1)) <= 0 Then Exit Sub

        ' The move table is created on the first click; its key is (移動元, 移動先, カラー, サイズ), so a pair
        ' of stores has one row per color/size.
        If mobj移動先設定.gdtb移動.Columns.Count = 0 Then
            mobj移動先設定.gdtb移動.Columns.Add("移動元", GetType(String))
            mobj移動先設定.gdtb移動.Columns.Add("移動先", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("カラー", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("サイズ", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("移動入", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("変更前", GetType(Integer))
            mobj移動先設定.gdtb移動.Columns.Add("移動連番", GetType(Integer))
            wkColumns(0) = mobj移動先設定.gdtb移動.Columns("移動元")
            wkColumns(1) = mobj移動先設定.gdtb移動.Columns("移動先")
            wkColumns(2) = mobj移動先設定.gdtb移動.Columns("カラー")
            wkColumns(3) = mobj移動先設定.gdtb移動.Columns("サイズ")
            mobj移動先設定.gdtb移動.PrimaryKey = wkColumns
        End If

        ' The 前 column name minus its first character is the eight-digit key. 前00120003 gives
        ' color 12 and size 3.
        strWk = Mid(mdtb明細.Columns(inCol + 1).ColumnName, 2, 8)
        mobj移動先設定.gintColor = CInt(Mid(strWk, 1, 4))
        mobj移動先設定.gintSize = CInt(Mid(strWk, 5, 4))
        mobj移動先設定.dgv移動先店舗.Rows.Clear()

        mobj移動先設定.txt移動元店舗.Text = mdtb明細.Rows(inRow)(0).ToString
        mobj移動先設定.lbl移動元店舗名.Text = mdtb明細.Rows(inRow)(1).ToString
        mobj移動先設定.txt移動元在庫.Text = Format(CDec(mdtb明細.Rows(inRow)(inCol + 1)), "#0")

        mobj移動先設定.lblカラー.Text = mrs表9明細.ColumnHeaders(inCol, 0).Caption
        mobj移動先設定.lblサイズ.Text = mrs表9明細.ColumnHeaders(inCol, 1).Caption

        ' For each store, any existing move from this store for this color/size has 移動入 copied to
        ' 変更前. This keeps the quantity before editing so the difference can be applied after the
        ' dialog.
        For row As Integer = 1 To mdtb明細.Rows.Count - 1
            For yukou As Integer = 1 To mdtb明細.Rows.Count - 1
                wkString(0) = CInt(mdtb明細.Rows(inRow)(0))
                wkString(1) = CInt(mdtb明細.Rows(yukou)(0))
                wkString(2) = CInt(Mid(strWk, 1, 4))
                wkString(3) = CInt(Mid(strWk, 5, 4))
                MDRW = mobj移動先設定.gdtb移動.Rows.Find(wkString)
                If MDRW IsNot Nothing Then
                    MDRW(5) = MDRW(4)
                End If
            Next
        Next

        mobj移動先設定.pmdtb店舗 = mdtb店舗
        mobj移動先設定.ShowDialog()
        ' A cancelled dialog leaves the grid and totals unchanged.
        If mobj移動先設定.gblnRet = False Then Exit Sub

        mblnCalcCancel = True
        mrs表9明細.Redraw = False
        ' The grid is unbound while several cells change and rebound afterwards.
        mrs表9明細.DataSource = Nothing

        mdtb明細.Rows(inRow)(inCol + 2) = CDec(mobj移動先設定.txt移動先合計.Text) '移動先在庫
        ' 後 = 前 + 入 − 出 for the sending store. 前 10, 入 2 and a dialog total of 5 give 後 7.
        mdtb明細.Rows(inRow)(inCol + 4) = (CDec(mdtb明細.Rows(inRow)(inCol + 1)) + CDec(mdtb明細.Rows(inRow)(inCol + 3))) - CDec(mobj移動先設定.txt移動先合計.Text)

        wkString(0) = CInt(mdtb明細.Rows(inRow)("店舗CD"))
        For i As Integer = 0 To mobj移動先設定.gdtb移動.Rows.Count - 1
            wkMdrw = mobj移動先設定.gdtb移動.Rows(i)
            ' Matches move rows from this store for this color and size; each destination row is
            ' found by its 店舗CD.
            If CDec(wkMdrw(0)) = CDec(wkString(0)) And _
               CInt(wkMdrw(2)) = CInt(Mid(strWk, 1, 4)) And _
                CInt(wkMdrw(3)) = CInt(Mid(strWk, 5, 4)) Then
                wkDataCells(0) = CInt(wkMdrw(1))
                MDRW = mdtb明細.Rows.Find(wkDataCells)
                If Not MDRW Is Nothing Then
                    ' Only the change is applied to 入 and 後. A move raised from 3 to 5 adds 2, and
                    ' one cut to 0 subtracts 3.
                    MDRW("入" & strWk) = (CDec(MDRW("入" & strWk)) - CDec(wkMdrw(5))) + CDec(wkMdrw(4))
                    MDRW("後" & strWk) = (CDec(MDRW("後" & strWk)) - CDec(wkMdrw(5))) + CDec(wkMdrw(4))
                End If
            End If
        Next

        ' Rebuilds 出, 入 and 後 of the ＴＴＬ row for this group only: pass 0 clears them and each
        ' store row is then added.
        For i As Integer = 0 To mdtb明細.Rows.Count - 1
            If i = 0 Then
                mdtb明細.Rows(0)(inCol + 2) = 0
                mdtb明細.Rows(0)(inCol + 3) = 0
                mdtb明細.Rows(0)(inCol + 4) = 0
            Else
                mdtb明細.Rows(0)(inCol + 2) = CDec(mdtb明細.Rows(0)(inCol + 2)) + CDec(mdtb明細.Rows(i)(inCol + 2))
                mdtb明細.Rows(0)(inCol + 3) = CDec(mdtb明細.Rows(0)(inCol + 3)) + CDec(mdtb明細.Rows(i)(inCol + 3))
                mdtb明細.Rows(0)(inCol + 4) = CDec(mdtb明細.Rows(0)(inCol + 4)) + CDec(mdtb明細.Rows(i)(inCol + 4))
            End If
        Next

        mrs表9明細.DataSource = mdtb明細
        mrs表9明細.Redraw = True
        ' After a change the cursor moves down one store, unless it is already on the last row.
        If mrs表9明細.ActiveMRowIndex < mrs表9明細.MRows.Count - 1 Then
            mrs表9明細.ActiveMRowIndex += 1
        End If
        mblnCalcCancel = False

    End Sub

End Class
