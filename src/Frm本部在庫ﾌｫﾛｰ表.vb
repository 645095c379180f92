' Builds a head-office stock follow-up grid for one product (the row given through ProSelRow) and
' lets the user allocate head-office stock, color by color, to the other stores, then writes those
' allocations out through mclsBUNPAI. Load builds the store list (mdtb店舗) and a matching detail
' table (mdtb明細); row 0 of the detail table is the total, and row i+1 belongs to store row i.
' Shown sets up the function keys and runs fnc明細集計, which drives the aggregation form twice and
' adds one 売/在/Ｆ column triple per color through subAddColumns. The grid's change events keep the
' head-office and total Ｆ values in step with the quantities typed into store rows, and F12 turns
' each store's Ｆ value into an insert, update or delete of an allocation record. ProSelRow and
' mint基準日 must be set before the form is shown, because Shown reads both.
Option Explicit On

Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Imports clsBUNPAI

Public Class Frm本部在庫ﾌｫﾛｰ表

  '------------------------------------------------
  'ファンクション
  '------------------------------------------------

#Region "メニューアイテム定義部"
  ''' <summary>
  ''' Function key numbers: KeyDown maps F1 to 1 and F12 to 12, so these values choose the branch in
  ''' CntFP_cntFkey_Down and the slot each button uses in the CntFP arrays.
  ''' </summary>
  Private Const F終了 As Integer = 1
  Private Const F中止 As Integer = 3
  Private Const F印刷 As Integer = 5
  Private Const F即印刷 As Integer = 6
  Private Const FＰＤＦ As Integer = 7
  Private Const FＣＳＶ As Integer = 8
  Private Const F配分印字 As Integer = 11
  Private Const F実行 As Integer = 12
#End Region

#Region "変数宣言部"

  ''' <summary>
  ''' Single-row source for the total grid: a copy of the selected row, with the selected row's own
  ''' columns.
  ''' </summary>
  Private mdtb合計 As New DataTable
  ''' <summary>
  ''' Detail grid source: columns 0 and 1 hold the store code and name, and from column 2 on there
  ''' is one 売/在/Ｆ triple per color; row 0 is the ＴＴＬ row (store 0), and row i+1 corresponds to
  ''' mdtb店舗 row i.
  ''' </summary>
  Private mdtb明細 As New DataTable
  ''' <summary>
  ''' Per-color totals keyed on (店舗, カラー, サイズ); fnc明細集計 only ever keys it with store 0 and size 0,
  ''' so it holds one row per color.
  ''' </summary>
  Private mdtbTTL As New DataTable
  ''' <summary>
  ''' First product code seen for each (store, color, size 0), used as the JAN on allocation
  ''' records.
  ''' </summary>
  Private mdtbJAN As New DataTable

  ''' <summary>
  ''' Document number per (store, color, size) for allocations; it lives as long as the form, so
  ''' pressing F12 again reuses the number taken by the earlier run instead of drawing a new one.
  ''' </summary>
  Private mdtbDENP As New DataTable
  Private mobjBunpai As New mclsBUNPAI

  ''' <summary>
  ''' Row chosen by the caller; it supplies 品番 for the aggregation and the contents of the total
  ''' grid.
  ''' </summary>
  Private SelRow As DataRow

  Private mFrm集計明細 As New Frm集計明細.mFrm集計明細
  Private mobjTemplate As New GrapeCity.Win.ElTabelle.Template
  Private mobjEditor As GrapeCity.Win.ElTabelle.Editors.GridEditor
  ''' <summary>
  ''' Stores of the chosen groups in gdtb店舗 order; 部課CD 1 marks head-office rows, and 行番号 equals the
  ''' index of the matching mdtb明細 row.
  ''' </summary>
  Private mdtb店舗 As New DataTable
  ''' <summary>
  ''' Codes of the head-office stores, grown one element at a time in step with mintJLine.
  ''' </summary>
  Private mintJigyobu() As Integer
  ''' <summary>
  ''' mdtb明細 row indexes of the head-office stores; mintJLine(0) is the row that allocations are
  ''' drawn from and checked against.
  ''' </summary>
  Private mintJLine() As Integer
  ''' <summary>
  ''' Groups whose stores are listed; it stays Nothing when no group is found, and then no store
  ''' rows are added.
  ''' </summary>
  Private mintGroup() As Integer
  ''' <summary>
  ''' Set while the change handlers write derived values into mdtb明細, so that both handlers ignore
  ''' value changes raised during that write.
  ''' </summary>
  Private mblnCheckCancel As Boolean = False
  ''' <summary>
  ''' Reference date for the aggregation; fnc明細集計 passes it as both start and end to the date
  ''' manager.
  ''' </summary>
  Public mint基準日 As Integer

  ''' <summary>
  ''' Must be set before the form is shown, since fnc明細集計 reads 品番 and every column of this row.
  ''' </summary>
  Public WriteOnly Property ProSelRow() As DataRow
    Set(ByVal atmp As DataRow)
      SelRow = atmp
    End Set
  End Property

#End Region

#Region "Frm本部在庫ﾌｫﾛｰ表_KeyDown"
  ''' <summary>
  ''' While Shift is held the function-key panel switches to display mode 2, and KeyUp restores mode
  ''' 1; keys F1 to F24 are passed on to CntFP by number.
  ''' </summary>
  Private Sub Frm本部色別在庫ﾌｫﾛｰ表_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.ShiftKey Then
      CntFP.cntsubFP_Disp(2)
    ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then
      ' Keys.F1 is 112, so F1 becomes 1 and F12 becomes 12, which are the values of the
      ' F-constants above.
      CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
    End If

  End Sub
#End Region
#Region "Frm本部色別在庫ﾌｫﾛｰ表_KeyUp"
  Private Sub Frm本部色別在庫ﾌｫﾛｰ表_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
    If e.KeyCode = Keys.ShiftKey Then
      CntFP.cntsubFP_Disp(1)
    End If
    ' Every key-up is marked handled, not only Shift.
    e.Handled = True
  End Sub
#End Region
#Region "Frm本部色別在庫ﾌｫﾛｰ表_Load"
  ''' <summary>
  ''' Lays out both grids from gudt項目Data settings, resets mdtb明細 to the two store columns plus the
  ''' ＴＴＬ row, and fills mdtb店舗 and mdtb明細 with the stores of the selected groups.
  ''' </summary>
  Private Sub Frm本部色別在庫ﾌｫﾛｰ表_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    '---------------------------------------------------------------------------------------------------------------------
    '　機能      :メイン
    '　返り値    :なし
    '　機能説明  :
    '　備考      :
    '　更新履歴  :        2010.10.08(Mon) 

    Dim nintCount1 As Integer
    Dim mcurAct(0) As MKeyAction
    Dim PrimaryKeys(0) As DataColumn


    ' The wait cursor stays on through Shown and is reset only after the aggregation there
    ' succeeds.
    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

    'タイトル作成
    mrs表4明細.Redraw = False

    ' Each grid stays hidden unless its gudt項目Data flag is set, and in that case the same entry
    ' gives its position.
    mrs表4合計.Visible = False
    '再表示
    If gudt項目Data(77).mintFlag <> 0 Then
      Me.mrs表4合計.Visible = True
      Me.mrs表4合計.Top = gudt項目Data(77).mintPosY
      Me.mrs表4合計.Left = gudt項目Data(77).mintPosX
    End If
    mrs表4明細.Visible = False
    '再表示
    If gudt項目Data(78).mintFlag <> 0 Then
      Me.mrs表4明細.Visible = True
      Me.mrs表4明細.Top = gudt項目Data(78).mintPosY
      Me.mrs表4明細.Left = gudt項目Data(78).mintPosX
    End If

    '------------------------------------------------
    ' 明細・列タイトル設定
    '------------------------------------------------
    Me.mrs表4合計.CornerHeaders.SetColumnWidth(0, 130)

    ' Widths come from gudt項目Data entries 46 to 64 scaled to 80 percent; for example, a stored
    ' width of 150 gives CInt(120.0) = 120.
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(0, CInt(gudt項目Data(46).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(1, CInt(gudt項目Data(47).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(2, CInt(gudt項目Data(48).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(3, CInt(gudt項目Data(49).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(4, CInt(gudt項目Data(50).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(5, CInt(gudt項目Data(51).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(6, CInt(gudt項目Data(52).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(7, CInt(gudt項目Data(53).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(8, CInt(gudt項目Data(54).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(9, CInt(gudt項目Data(55).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(10, CInt(gudt項目Data(56).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(11, CInt(gudt項目Data(57).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(12, CInt(gudt項目Data(58).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(13, CInt(gudt項目Data(59).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(14, CInt(gudt項目Data(60).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(15, CInt(gudt項目Data(61).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(16, CInt(gudt項目Data(62).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(17, CInt(gudt項目Data(63).mintPosX * 0.8))
    Me.mrs表4合計.ColumnHeaders.SetColumnWidth(18, CInt(gudt項目Data(64).mintPosX * 0.8))

    ' Header texts come from the same entries as the widths, trimmed.
    Me.mrs表4合計.ColumnHeaders(0, 0).Value = gudt項目Data(46).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(1, 0).Value = gudt項目Data(47).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(2, 0).Value = gudt項目Data(48).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(3, 0).Value = gudt項目Data(49).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(4, 0).Value = gudt項目Data(50).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(5, 0).Value = gudt項目Data(51).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(6, 0).Value = gudt項目Data(52).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(7, 0).Value = gudt項目Data(53).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(8, 0).Value = gudt項目Data(54).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(9, 0).Value = gudt項目Data(55).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(10, 0).Value = gudt項目Data(56).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(11, 0).Value = gudt項目Data(57).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(12, 0).Value = gudt項目Data(58).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(13, 0).Value = gudt項目Data(59).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(14, 0).Value = gudt項目Data(60).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(15, 0).Value = gudt項目Data(61).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(16, 0).Value = gudt項目Data(62).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(17, 0).Value = gudt項目Data(63).mstrName.Trim
    Me.mrs表4合計.ColumnHeaders(18, 0).Value = gudt項目Data(64).mstrName.Trim

    Me.mrs表4明細.CornerHeaders.SetColumnWidth(0, 100)

    ' The detail template is cut back to one column; subAddColumns later grows it by three columns
    ' per color, and mobjEditor is kept so that each new cell triple reuses the first cell's
    ' editor.
    mobjTemplate = Me.mrs表4明細.Template
    mobjEditor = Me.mrs表4明細.Template.Cells(0, 0).Editor
    mobjTemplate.ColumnHeaders.MaxColumns = 1
    mobjTemplate.Cells.MaxColumns = 1
    Me.mrs表4明細.Template = mobjTemplate

    Me.mrs表4明細.HighlightEditText = True

    ' Columns are removed from the last index down, so that removing one does not shift the
    ' indexes still to be visited.
    mdtb明細.Clear()
    For nintCount1 = mdtb明細.Columns.Count - 1 To 0 Step -1
      mdtb明細.Columns.Remove(mdtb明細.Columns(nintCount1).ColumnName)
    Next

    mdtb明細.Columns.Add("店舗CD", GetType(Integer))
    mdtb明細.Columns.Add("店舗名", GetType(String))

    ' Row 0 is the total row with store code 0; fnc明細集計, F3 and the change handlers address it by
    ' index 0.
    Dim mDataRow As DataRow
    mDataRow = mdtb明細.NewRow
    mDataRow("店舗CD") = 0
    mDataRow("店舗名") = "ＴＴＬ"
    mdtb明細.Rows.Add(mDataRow)

    ' mdtb店舗 gets its schema only once; its primary key on 店舗CD lets later code find a store row
    ' by its code.
    If mdtb店舗.Columns.Count = 0 Then
      mdtb店舗.Columns.Add("店舗CD", GetType(Integer))
      mdtb店舗.Columns.Add("ｸﾞﾙｰﾌﾟ", GetType(Integer))
      mdtb店舗.Columns.Add("部課CD", GetType(Integer))
      mdtb店舗.Columns.Add("店舗名", GetType(String))
      mdtb店舗.Columns.Add("行番号", GetType(Integer))
      PrimaryKeys(0) = mdtb店舗.Columns("店舗CD")
      mdtb店舗.PrimaryKey = PrimaryKeys
    End If

    Dim nintC As Integer, nintG As Integer

    '店舗_範囲_To_集計
    If gudt項目Data(1).mintFlag = 10 Then

      ' When gudt項目Data(1).mintFlag is 10, every group ticked in the store selection form is
      ' appended to mintGroup; otherwise the single store typed in txt店舗From is read and its own
      ' group is used.
      For nintG = 0 To gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET.Length - 1

        If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(nintG).blnGSEL = True Then
          If mintGroup Is Nothing Then
            ReDim mintGroup(0)
          Else
            ' ReDim Preserve to the current Length grows the array by one element and keeps the
            ' earlier entries.
            ReDim Preserve mintGroup(mintGroup.Length)
          End If
          mintGroup(mintGroup.Length - 1) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(nintG).intGroup
        End If
      Next

    Else

      gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
      gobjTenpo.mudtTENPO(0).mintCD = CInt(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text)

      ' If the typed store is not found, mintGroup stays Nothing and the scan below adds no
      ' stores.
      If gobjTenpo.fnc店舗_get = True Then
        ReDim mintGroup(0)
        mintGroup(0) = gobjTenpo.mudtTENPO(0).mintGRUP
      End If

    End If

    ' Walks every store in gdtb店舗 and keeps only those whose group is in mintGroup.
    For nintCount1 = 0 To gdtb店舗.Rows.Count - 1

      gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
      gobjTenpo.mudtTENPO(0).mintCD = CInt(gdtb店舗.Rows(nintCount1)("CD"))

      If gobjTenpo.fnc店舗_get = True Then

        If mintGroup Is Nothing Then
          ' With no group there is nothing to match, so the scan ends at once.
          Exit For
        End If
        ' Linear search: when no group matches, the loop ends with nintC equal to
        ' mintGroup.Length, and the next test treats that store as out of scope.
        For nintC = 0 To mintGroup.Length - 1
          If gobjTenpo.mudtTENPO(0).mintGRUP = mintGroup(nintC) Then
            Exit For
          End If
        Next
        '対象外
        If nintC > mintGroup.Length - 1 Then
          Continue For
        End If

        ' BUKACD 1 marks a head-office store, whose code and detail row are recorded. Rows.Count +
        ' 1 is taken before the store row is added, so with two stores already listed the head
        ' office lands at detail row 3, because row 0 is ＴＴＬ.
        If gobjTenpo.mudtTENPO(0).mintBUKACD = 1 Then

          If mintJigyobu Is Nothing Then
            ReDim mintJigyobu(0)
            ReDim mintJLine(0)
          Else
            ReDim Preserve mintJigyobu(mintJigyobu.Length)
            ReDim Preserve mintJLine(mintJLine.Length)
          End If
          mintJigyobu(mintJigyobu.Length - 1) = gobjTenpo.mudtTENPO(0).mintCD
          mintJLine(mintJLine.Length - 1) = mdtb店舗.Rows.Count + 1

        End If

        ' The store row and its detail row are added together, so mdtb店舗 row i and mdtb明細 row i+1
        ' always describe the same store; the change handlers and F12 depend on this offset.
        mDataRow = mdtb店舗.NewRow
        mDataRow("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
        mDataRow("ｸﾞﾙｰﾌﾟ") = gobjTenpo.mudtTENPO(0).mintGRUP
        mDataRow("部課CD") = gobjTenpo.mudtTENPO(0).mintBUKACD
        mDataRow("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
        mDataRow("行番号") = mdtb店舗.Rows.Count + 1
        mdtb店舗.Rows.Add(mDataRow)

        mDataRow = mdtb明細.NewRow
        mDataRow("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
        mDataRow("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
        mdtb明細.Rows.Add(mDataRow)

      End If

    Next

    ' 配分データテーブルの表示／非表示
    For nintCount1 = 0 To mobjBunpai.mbln有効.Length - 1
      ' Every entry of the allocation object's mbln有効 array is switched on.
      mobjBunpai.mbln有効(nintCount1) = True
    Next

    'ファンクションキー設定.ActionにREturnのキーを設定
    mcurAct(0) = MKeyAction.Enter
    ' The Return key is mapped to the grid's Enter action.
    mrs表4明細.Shortcuts.Add(Keys.Return, mcurAct)

  End Sub
#End Region

#Region "Frm本部在庫ﾌｫﾛｰ表_Shown"
  Private Sub Frm本部在庫ﾌｫﾛｰ表_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

    Dim nintCount1 As Integer

    ' The title comes from the memo of gudt項目Data(77); header slots 1 to 9 are copied from the
    ' print-range form, and slot 11 (F配分印字) shows the configured printer when one is set.
    gHeaderTitle = gudt項目Data(77).mstrMemo1.TrimEnd
    'ヘッダ情報表示
    CntHP.mcntHP_Init()
    CntHP.mcntHP_NAME(0) = gHeaderTitle  'タイトル
    For nintCount1 = 1 To 9
      CntHP.mcntHP_NAME(nintCount1) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(nintCount1)
    Next
    If Len(mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
      CntHP.mcntHP_NAME(F配分印字) = mFrmSK5006.mXml画面定義.Xmlプリンター
    End If

    CntHP.mcntHP_Disp()

    'ファンクションキー表示
    CntFP.mcntFP_Init()
    CntFP.mcntFPintF_FUNC(0) = True
    CntFP.mcntFPintF_FUNC(F終了) = True
    CntFP.mcntFPstrL_NAME(F終了) = "F" & F終了
    CntFP.mcntFPstrB_NAME(F終了) = "戻る"
    CntFP.mcntFPcolBColor(F終了) = Color.LightCoral
    CntFP.mcntFPcolFColor(F終了) = Color.Black

    CntFP.mcntFPintF_FUNC(F中止) = True
    CntFP.mcntFPstrL_NAME(F中止) = "F" & F中止
    CntFP.mcntFPstrB_NAME(F中止) = "中止"
    CntFP.mcntFPcolBColor(F中止) = Color.LightPink
    CntFP.mcntFPcolFColor(F中止) = Color.Red

    ' The print, instant print, PDF and CSV keys are enabled only when gblnPrint is set; the other
    ' keys are always enabled.
    CntFP.mcntFPintF_FUNC(F印刷) = gblnPrint
    CntFP.mcntFPstrL_NAME(F印刷) = "F" & F印刷
    CntFP.mcntFPstrB_NAME(F印刷) = "印刷"
    CntFP.mcntFPcolBColor(F印刷) = gcolB表示
    CntFP.mcntFPcolFColor(F印刷) = gcolF表示

    CntFP.mcntFPintF_FUNC(F即印刷) = gblnPrint
    CntFP.mcntFPstrL_NAME(F即印刷) = "F" & F即印刷
    CntFP.mcntFPstrB_NAME(F即印刷) = "即印刷"
    CntFP.mcntFPcolBColor(F即印刷) = gcolB即印字
    CntFP.mcntFPcolFColor(F即印刷) = gcolF即印字

    CntFP.mcntFPintF_FUNC(FＰＤＦ) = gblnPrint
    CntFP.mcntFPstrL_NAME(FＰＤＦ) = "F" & FＰＤＦ
    CntFP.mcntFPstrB_NAME(FＰＤＦ) = "ＰＤＦ"
    CntFP.mcntFPcolBColor(FＰＤＦ) = gcolBＰＤＦ
    CntFP.mcntFPcolFColor(FＰＤＦ) = gcolFＰＤＦ

    CntFP.mcntFPintF_FUNC(FＣＳＶ) = gblnPrint
    CntFP.mcntFPstrL_NAME(FＣＳＶ) = "F" & FＣＳＶ
    CntFP.mcntFPstrB_NAME(FＣＳＶ) = "ＣＳＶ"
    CntFP.mcntFPcolBColor(FＣＳＶ) = gcolBＣＳＶ
    CntFP.mcntFPcolFColor(FＣＳＶ) = gcolFＣＳＶ

    CntFP.mcntFPintF_FUNC(F配分印字) = True
    CntFP.mcntFPstrL_NAME(F配分印字) = "F" & F配分印字
    CntFP.mcntFPstrB_NAME(F配分印字) = "配分印字"
    CntFP.mcntFPcolBColor(F配分印字) = gcolB配分印字
    CntFP.mcntFPcolFColor(F配分印字) = gcolF配分印字

    CntFP.mcntFPintF_FUNC(F実行) = True
    CntFP.mcntFPstrL_NAME(F実行) = "F" & F実行
    CntFP.mcntFPstrB_NAME(F実行) = "実行"
    CntFP.mcntFPcolBColor(F実行) = gcolB実行
    CntFP.mcntFPcolFColor(F実行) = gcolF実行

    CntFP.cntsubFP_Disp(1)

    ' fnc明細集計 closes the form and returns False when there is no data or no head-office store;
    ' stopping here avoids reading mintJLine, which would be Nothing in the second case.
    If fnc明細集計() = False Then Exit Sub

    ' Row 0 and every head-office row are disabled, so allocations can be typed only on the other
    ' stores' rows.
    mrs表4明細.MRows(0).BackColor = gColBTTL
    For nintCount1 = 0 To mintJLine.Length - 1
      mrs表4明細.MRows(mintJLine(nintCount1)).BackColor = gColB本店
      mrs表4明細.MRows(mintJLine(nintCount1)).Enabled = False
    Next

    mrs表4明細.Redraw = True
    mrs表4明細.Focus()
    Me.Cursor = System.Windows.Forms.Cursors.Default


  End Sub
#End Region

#Region "CntFP_cntFkey_Down"
  ''' <summary>
  ''' Handles function keys passed by number from CntFP: F3 clears the allocations, and after the
  ''' common error check F12 writes the allocations through mobjBunpai and F11 runs the allocation
  ''' print program.
  ''' </summary>
  Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
    '---------------------------------------------------------------------------------------------------------------------
    '　機能      :ポップアップ画面表示
    '　返り値    :なし
    '　機能説明  :
    '　備考      :
    '　更新履歴  :      2010.09.25(Sat)
    '　          　　 2010.09.29 再実行確認
    '---------------------------------------------------------------------------------------------------------------------
    Dim mFLAG As Boolean
    Dim mFLAG_EXIST As Boolean
    Dim mint配分_ｶﾗｰ As Integer
    Dim mdr配分 As DataRow
    Dim PrimaryKeys(2) As DataColumn
    Dim mobjData(2) As Object
    Dim mintﾘﾀｰﾝ As Integer
    Dim nintCount1, nintCount2, nintMax As Integer

    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

    Select Case e
      Case F終了      '終了
        Me.Close()

      Case F中止      '中止
        mrs表4明細.Redraw = False
        '実績クリア
        For nintCount1 = 1 To mdtb明細.Rows.Count - 1
          For nintCount2 = 4 To mdtb明細.Columns.Count - 1 Step 3
            mdtb明細.Rows(nintCount1)(nintCount2) = 0
          Next
        Next
        ' With nothing allocated the TTL Ｆ is again the first head-office row's 在.
        For nintCount2 = 4 To mdtb明細.Columns.Count - 1 Step 3
          mdtb明細.Rows(0)(nintCount2) = mdtb明細.Rows(mintJLine(0))(nintCount2 - 1)
        Next

        mrs表4明細.Redraw = True
    End Select

    'エラーがある場合
    If gblnErr_On = True Then
      'エラーフラグを初期化
      gblnErr_On = False
      ' A pending error flag is cleared here and ends the key handling, so F12 and F11 do not run
      ' on that key press.
      mrs表4明細.Focus()
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Exit Sub
    End If

    Select Case e
      Case F印刷    '印刷
      Case F即印刷  '即印刷

      Case FＰＤＦ    'ＰＤＦ

      Case FＣＳＶ    'ＣＳＶ

      Case F実行      '再実行

        ' FncGET_MSG loads the confirmation text into mstrMsg_1 and mstrMsg_2 for the Yes/No box;
        ' any answer other than Yes leaves the data untouched.
        mintﾘﾀｰﾝ = gobjCommDB.FncGET_MSG(157, 14)
        If MsgBox(gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2, MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes Then

          mintﾘﾀｰﾝ = gobjCommDB.FncGET_MSG(157, 38)

          ' The allocation object gets the shared connection, command object, terminal and program
          ' id before any read or write.
          mobjBunpai.mcnnMate = gobjCommDB.mcnnMate
          mobjBunpai.mobjcommDB = gobjCommDB
          mobjBunpai.mintTNMTNO = gintIni端末
          mobjBunpai.mstrPGMID = gstrPGMID

          '' 配分データテーブルの更新(削除、更新・追加)
          nintMax = 0

          ' The outer loop visits each color's 売 column (2, 5, 8 and so on), where nintCount2 + 2
          ' is that color's Ｆ column; rows from 1 onward are the stores.
          For nintCount2 = 2 To mdtb明細.Columns.Count - 1 Step 3
            For nintCount1 = 1 To mdtb明細.Rows.Count - 1

              ' Only rows that are not head office carry allocations; mdtb店舗 is indexed one lower
              ' than mdtb明細 because of the ＴＴＬ row.
              If CInt(mdtb店舗.Rows(nintCount1 - 1)("部課CD")) = 0 Then

                ' An empty Ｆ cell counts as 0, which means any existing allocation for this store
                ' and color is deleted.
                If mdtb明細.Rows(nintCount1)(nintCount2 + 2) Is DBNull.Value Then
                  mint配分_ｶﾗｰ = 0
                Else
                  mint配分_ｶﾗｰ = CInt(mdtb明細.Rows(nintCount1)(nintCount2 + 2))
                End If

                mobjBunpai.mintKAISYA = gintIni会社  '会社
                mobjBunpai.mintBFLAG = 3             'フラグ
                mobjBunpai.mintSDATE = gobjCommDB.mintSYSDATE    '処理年月日 

                ' The document-number table gets its schema and its key on (店舗, カラー, サイズ) the
                ' first time it is needed.
                If mdtbDENP.Columns.Count = 0 Then
                  mdtbDENP.Columns.Add("店舗", GetType(Integer))
                  mdtbDENP.Columns.Add("カラー", GetType(Integer))
                  mdtbDENP.Columns.Add("サイズ", GetType(Integer))
                  mdtbDENP.Columns.Add("DENP", GetType(Integer))
                  PrimaryKeys(0) = mdtbDENP.Columns("店舗")
                  PrimaryKeys(1) = mdtbDENP.Columns("カラー")
                  PrimaryKeys(2) = mdtbDENP.Columns("サイズ")
                  mdtbDENP.PrimaryKey = PrimaryKeys
                End If

                mobjBunpai.mintDENP = 0
                mobjData(0) = CInt(mdtb明細.Rows(nintCount1)(0))       '店舗CD
                ' The color number is read back from the column name: for 売0012, Mid from position
                ' 2 for 4 characters gives 0012, which converts to 12.
                mobjData(1) = CInt(Mid(mdtb明細.Columns(nintCount2).ColumnName, 2, 4))    'カラーNO
                mobjData(2) = 0
                ' An existing document number for this store and color is reused; a new (store,
                ' color) pair gets a row with number 0 only when a quantity is allocated.
                mdr配分 = mdtbDENP.Rows.Find(mobjData)
                If mdr配分 Is Nothing Then
                  If mint配分_ｶﾗｰ <> 0 Then
                    mdr配分 = mdtbDENP.NewRow
                    mdr配分.Item("店舗") = mobjData(0)
                    mdr配分.Item("カラー") = mobjData(1)
                    mdr配分.Item("サイズ") = mobjData(2)
                    mdr配分.Item("DENP") = 0
                    mdtbDENP.Rows.Add(mdr配分)
                  End If
                Else
                  mobjBunpai.mintDENP = CInt(mdr配分.Item("DENP"))
                End If
                ' A new number is drawn from fnc移動連番取得 only when the pair has none and the
                ' quantity is not zero, and it is stored back so that later runs find it.
                If mobjBunpai.mintDENP = 0 And mint配分_ｶﾗｰ <> 0 Then
                  mobjBunpai.mintDENP = fnc移動連番取得()
                  mdr配分("DENP") = mobjBunpai.mintDENP
                End If

                '   '配分数の格納
                mFLAG_EXIST = mobjBunpai.Fnc分配_Read("")
                ' The result of Fnc分配_Read, called with the key fields set above, chooses the
                ' action: zero quantity with an existing record deletes it, zero with no record
                ' does nothing and is not counted, and a non-zero quantity updates or inserts.
                If mint配分_ｶﾗｰ = 0 Then
                  If mFLAG_EXIST = True Then
                    mFLAG = mobjBunpai.fnc分配_削除()
                  End If
                Else

                  ' One allocation line goes from the first head-office store (mintJLine(0)) to
                  ' this store, for the selected product, this color and size 0.
                  ReDim mobjBunpai.mudtBUNPAI(0)

                  mobjBunpai.mudtBUNPAI(0).mintTENPO = CInt(mdtb明細.Rows(mintJLine(0))(0))
                  mobjBunpai.mudtBUNPAI(0).mintMGYO = 0
                  mobjBunpai.mudtBUNPAI(0).mintGYO = 1
                  mobjBunpai.mudtBUNPAI(0).mstrHINBAN = SelRow.Item("品番").ToString
                  mobjBunpai.mudtBUNPAI(0).mintCOLONO = CInt(mobjData(1))
                  mobjBunpai.mudtBUNPAI(0).mintSIZENO = CInt(mobjData(2))

                  ' The JAN is looked up under the head-office store, color and size 0 by reusing
                  ' mobjData with its first key replaced; if nothing is found, JAN 0 is used.
                  mobjData(0) = CInt(mdtb明細.Rows(mintJLine(0))(0))
                  mdr配分 = mdtbJAN.Rows.Find(mobjData)
                  If mdr配分 Is Nothing Then
                    mobjBunpai.mudtBUNPAI(0).mlngJAN = 0
                  Else
                    mobjBunpai.mudtBUNPAI(0).mlngJAN = CLng(mdr配分.Item("JAN"))
                  End If

                  mobjBunpai.mudtBUNPAI(0).mintOUTTENPO = CInt(mdtb明細.Rows(nintCount1)(0))
                  mobjBunpai.mudtBUNPAI(0).mintKOSU = mint配分_ｶﾗｰ
                  mobjBunpai.mudtBUNPAI(0).mintPRDATE = 0
                  ' With a single line prepared, the record count passed is 1.
                  mobjBunpai.mintBUNPAI_Max = mobjBunpai.mudtBUNPAI.Length   '配分データの件数

                  ' An existing record is updated and a missing one is inserted; nintMax counts
                  ' both kinds for the completion message.
                  If mFLAG_EXIST = True Then
                    mFLAG = mobjBunpai.fnc分配_変更()
                    nintMax = nintMax + 1
                  Else
                    mFLAG = mobjBunpai.fnc分配_新規()
                    nintMax = nintMax + 1
                  End If

                  ' On the first failed write an error message is shown, and Exit Select leaves
                  ' both loops and the whole F12 branch, so the completion message is not shown.
                  If mFLAG = False Then
                    mintﾘﾀｰﾝ = gobjCommDB.FncGET_MSG(157, 20)
                    CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                    CntFP.cntsubFP_Disp(5)
                    Exit Select
                  End If

                End If

              End If

            Next nintCount1

          Next nintCount2

          ' ReDim to -1 leaves an empty array, so no allocation line stays behind in the shared
          ' object.
          ReDim mobjBunpai.mudtBUNPAI(-1)

          ' mFLAG holds the result of the last write or delete, and it stays False when nothing
          ' was written or deleted, in which case no message appears; with three records written
          ' the message reads mstrMsg_1 & "3" & mstrMsg_2.
          If mFLAG = True Then
            mintﾘﾀｰﾝ = gobjCommDB.FncGET_MSG(157, 84)
            CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & Format(nintMax, "#0") & gobjCommDB.mstrMsg_2
            CntFP.cntsubFP_Disp(5)
          End If

          ReDim mobjBunpai.mudtBUNPAI(-1)

        End If

      Case F配分印字 '配分印字

        ' Shell with Wait set to True blocks until SK5009.exe, taken from the application's
        ' startup folder, exits.
        Shell(Application.StartupPath & "\SK5009.exe", AppWinStyle.NormalFocus, True)
    End Select

    mrs表4明細.Focus()
    Me.Cursor = System.Windows.Forms.Cursors.Default
    e = 0

  End Sub
#End Region

#Region "fnc明細集計"
  ''' <summary>
  ''' Runs the aggregation form twice for the selected product and date range. The first pass builds
  ''' per-color totals for the headers and the ＴＴＬ row, and the second fills each listed store's 売
  ''' and 在 per color. The function then derives the ＴＴＬ 在 and Ｆ values, binds both grids and puts
  ''' the cursor on the first cell that can be allocated. It returns False, after closing the form,
  ''' when there is nothing to show.
  ''' </summary>
  Private Function fnc明細集計() As Boolean
    '---------------------------------------------------------------------------------------------------------------------
    '　機能      :明細集計処理 　              
    '　返り値    :True/False
    '　機能説明  :
    '　備考      :
    '　更新履歴  :        
    '---------------------------------------------------------------------------------------------------------------------
    Dim nintCount1, nintCount2 As Integer

    Dim mstrColName1 As String
    Dim mdec仕入数 As Decimal
    Dim mdec金額, mdec数量 As Decimal
    Dim mintTMP As Integer
    Dim mdtv As DataView
    Dim mdrv As DataRowView

    Dim mintGyo As Integer
    Dim mint色NO As Integer

    Dim mdrW As DataRow
    Dim PrimaryKeys(2) As DataColumn
    Dim objData(2) As Object

    Dim mblnFind_jan As Boolean

    Dim mlngJAN As Long = 0               'JANコード
    Dim mint店舗 As Integer = 0           '店舗番号
    Dim mintTENPO As Integer

    Dim mdtb As DataTable
    Dim mstrSort As String
    Dim mintFrom_Date, mintTo_Date As Integer

    '---------------------------------------
    ' 印刷対象データ件数集計表示
    '---------------------------------------
    With gobjCommDB
      ' The "counting" status message is shown before the first aggregation starts.
      If .FncGET_MSG(37, 37) Then
        CntFP.mcntFPstrMsg = .mstrMsg_1
      End If
      CntFP.cntsubFP_Disp(5)
    End With

    ' The progress bar maximum is 20 and the position starts at 1; later steps advance it, and the
    ' end of the function sets it to the maximum.
    CntFP.mcntFPintPbar(0) = 20
    CntFP.mcntFPintPbar(1) = 1
    CntFP.cntsubFP_Disp(6)
    '-----------------------------------------------------------
    '　項目毎にWhere条件を設定
    '---------------------------------------------------------
    mdtb合計.Clear()
    ' Only columns not yet in mdtb合計 are added, starting at its current column count, so a
    ' repeated call does not add the same columns twice; the selected row is then copied into it
    ' field by field.
    For nintCount1 = mdtb合計.Columns.Count To SelRow.Table.Columns.Count - 1
      mdtb合計.Columns.Add(SelRow.Table.Columns(nintCount1).ColumnName, SelRow.Table.Columns(nintCount1).DataType)
    Next

    mdrW = mdtb合計.NewRow

    For nintCount1 = 0 To SelRow.Table.Columns.Count - 1
      mstrColName1 = SelRow.Table.Columns(nintCount1).ColumnName
      mdrW(mstrColName1) = SelRow(mstrColName1)
    Next
    mdtb合計.Rows.Add(mdrW)

    'DBまわり引き継ぎ
    mFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
    mFrm集計明細.gobjCommDB = gobjCommDB
    ' The aggregation form is set up and shown modally while minimized; after the run with table
    ' number 1 the code reads gudtOutTable_1.
    With mFrm集計明細
      ' 基本項目パラメータ
      .subPara_new()

      .gintDataTableNo = 1
      .gintBaraType = 0
      .gblnFrmDisp = True
      .gintTanaDate = 0
      .WindowState = System.Windows.Forms.FormWindowState.Minimized

      '初期化後に追加するデータを指定する
      .gPara基本(1).intGroup = 5
      .gPara基本(3).intGroup = 4
      .gPara基本(6).intGroup = 0
      .gPara基本(8).intGroup = 1
      .gPara基本(10).intGroup = 3
      .gPara基本(26).intGroup = 2
      .gPara基本(29).intGroup = 99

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

      ' ヒントの設定
      .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
      .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "
      .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "
      .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ "

      ' The product range is limited to the single 品番 of the selected row.
      .gPara基本(26).blnWhereFlag = True
      .gstrHINBANFrom = SelRow.Item("品番").ToString
      .gstrHINBANTo = SelRow.Item("品番").ToString

      ' Start and end are both mint基準日; Fnc日付範囲取得 then fills the day, week and month bounds read
      ' below, and the radio buttons on the print-range form choose which one is used.
      gobj日付管理.mintStartDate = mint基準日
      gobj日付管理.mintEndDate = gobj日付管理.mintStartDate
      gobj日付管理.Fnc日付範囲取得()

      ' If none of the three buttons is checked, both dates stay 0.
      If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
        mintFrom_Date = gobj日付管理.mintStartDate
        mintTo_Date = gobj日付管理.mintEndDate
      ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
        mintFrom_Date = gobj日付管理.mintStart週日付
        mintTo_Date = gobj日付管理.mintEnd週日付
      ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
        mintFrom_Date = gobj日付管理.mintStart月日付
        mintTo_Date = gobj日付管理.mintEnd月日付
      End If

      .gPara基本(1).blnWhereFlag = True
      .gPara基本(1).lngFrom = mintFrom_Date
      .gPara基本(1).lngTo = mintTo_Date
      .gintDataTableNo = 1

      .ShowDialog()

    End With
    '------------------------------------------------------------------------
    '　抽出件数の取得
    '-------------------------------------------------------------
    CntFP.mcntFPintPbar(1) += 1
    CntFP.cntsubFP_Disp(6)

    mdtbTTL.Clear()
    ' The totals table is emptied on every call, and its columns are created only the first time.
    If mdtbTTL.Columns.Count = 0 Then
      mdtbTTL.Columns.Add("店舗", GetType(Integer))
      mdtbTTL.Columns.Add("カラー", GetType(Integer))
      mdtbTTL.Columns.Add("サイズ", GetType(Integer))
      mdtbTTL.Columns.Add("売上数", GetType(Decimal))
      mdtbTTL.Columns.Add("仕入数", GetType(Decimal))
      mdtbTTL.Columns.Add("在庫数", GetType(Decimal))
    End If
    ' The key on (店舗, カラー, サイズ) lets each output row be folded into an existing total with Find.
    PrimaryKeys(0) = mdtbTTL.Columns("店舗")
    PrimaryKeys(1) = mdtbTTL.Columns("カラー")
    PrimaryKeys(2) = mdtbTTL.Columns("サイズ")
    mdtbTTL.PrimaryKey = PrimaryKeys

    mintTMP = fncSetPBar(10, mFrm集計明細.gudtOutTable_1.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 10)

    CntFP.cntsubFP_Disp(6)

    'JANコードの取得
    ReDim gobjSyohn.mudtSYOHN(0)

    ' One progress step is taken per output row of the first pass.
    For nintCount1 = 0 To mFrm集計明細.gudtOutTable_1.Rows.Count - 1

      CntFP.mcntFPintPbar(1) += 1
      CntFP.cntsubFP_Disp(6)

      gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
      gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("GTENPO"))
      gobjSyohn.mudtSYOHN(0).mlngCD = CLng(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("GSYOHN"))

      ' The product record is fetched only when the store or product code differs from the
      ' previous row; otherwise mblnFind_jan and gobjSyohn keep the previous result, so
      ' consecutive rows for the same product and store need a single lookup.
      If (mlngJAN <> gobjSyohn.mudtSYOHN(0).mlngCD) Or _
         (mint店舗 <> gobjSyohn.mudtSYOHN(0).mintTENPO) Then
        mblnFind_jan = gobjSyohn.fnc商品_get()
      End If

      If mblnFind_jan Then
        objData(0) = CInt(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("GTENPO"))    '店舗
        objData(1) = gobjSyohn.mudtSYOHN(0).mintCOLONO   'カラー
        objData(2) = 0                     'サイズ

        ' The JAN table gets its schema and key the first time a product is found.
        If mdtbJAN.Columns.Count = 0 Then
          mdtbJAN.Columns.Add("店舗", GetType(Integer))
          mdtbJAN.Columns.Add("カラー", GetType(Integer))
          mdtbJAN.Columns.Add("サイズ", GetType(Integer))
          mdtbJAN.Columns.Add("JAN", GetType(Long))
          PrimaryKeys(0) = mdtbJAN.Columns("店舗")
          PrimaryKeys(1) = mdtbJAN.Columns("カラー")
          PrimaryKeys(2) = mdtbJAN.Columns("サイズ")
          mdtbJAN.PrimaryKey = PrimaryKeys
        End If

        ' Only the first product code per (store, color) is kept.
        mdrW = mdtbJAN.Rows.Find(objData)
        If mdrW Is Nothing Then
          mdrW = mdtbJAN.NewRow
          mdrW("店舗") = CInt(objData(0))
          mdrW("カラー") = CInt(objData(1))
          mdrW("サイズ") = CInt(objData(2))
          mdrW("JAN") = gobjSyohn.mudtSYOHN(0).mlngCD
          mdtbJAN.Rows.Add(mdrW)
        End If


        ' The store key is set to 0 before totalling, so every store's quantities fold into one
        ' row per color.
        objData(0) = 0
        mdrW = mdtbTTL.Rows.Find(objData)
        If mdrW Is Nothing Then
          mdrW = mdtbTTL.NewRow
          mdrW("店舗") = CInt(objData(0))
          mdrW("カラー") = CInt(objData(1))
          mdrW("サイズ") = CInt(objData(2))
          mdrW("売上数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("TOT3_KOSU"))
          ' Purchases count only for rows whose GDATE is on or after the product's SSDATE; an
          ' earlier row still adds its sales and stock.
          If CInt(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
            mdrW("仕入数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("TOT2_KOSU"))
          Else
            mdrW("仕入数") = 0D
          End If
          mdrW("在庫数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("TOT1_KOSU"))
          mdtbTTL.Rows.Add(mdrW)
        Else
          mdrW("売上数") = CDec(mdrW("売上数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("TOT3_KOSU"))
          If CInt(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
            mdrW("仕入数") = CDec(mdrW("仕入数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("TOT2_KOSU"))
          End If
          mdrW("在庫数") = CDec(mdrW("在庫数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(nintCount1)("TOT1_KOSU"))
        End If

      End If

      ' These values are kept for the change test at the top of the next iteration.
      mint店舗 = gobjSyohn.mudtSYOHN(0).mintTENPO
      mlngJAN = gobjSyohn.mudtSYOHN(0).mlngCD

    Next

    ReDim gobjSyohn.mudtSYOHN(-1)

    CntFP.mcntFPintPbar(1) += (mintTMP \ 2)
    CntFP.cntsubFP_Disp(6)

    ' With no data, or no head-office row to allocate from, a message is shown, the form closes and
    ' False is returned.
    If mdtbTTL.Rows.Count = 0 OrElse mintJLine Is Nothing Then
      gobjCommDB.FncGET_MSG(15, 0)
      MsgBox(gobjCommDB.mstrMsg_1, , "確認")
      Me.Close()
      Return False
    End If

    ' The totals are sorted by color, size and store through the default view and copied into a
    ' clone, so color columns are created in ascending color order.
    mdtv = mdtbTTL.DefaultView
    mdtb = mdtbTTL.Clone
    mstrSort = "カラー, サイズ, 店舗"
    mdtv.Sort = mstrSort
    For Each mdrv In mdtv
      mdtb.ImportRow(mdrv.Row)
    Next
    mdtbTTL.Clear()
    mdtbTTL = mdtb

    mintTMP = fncSetPBar(30, mdtbTTL.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 10)

    CntFP.cntsubFP_Disp(6)

    mstrColName1 = Nothing
    mintGyo = 0

    For nintCount1 = 0 To mdtbTTL.Rows.Count - 1
      '-----------------------------------------------------
      'プログレスバー表示
      '----------------------------------------------------------------
      CntFP.mcntFPintPbar(1) += 1
      CntFP.cntsubFP_Disp(6)

      ' Each color's purchase total is shown in header row 1 of its column triple when that triple
      ' is first created.
      mint色NO = CInt(mdtbTTL.Rows(nintCount1)("カラー"))
      mdec仕入数 = CDec(mdtbTTL.Rows(nintCount1)("仕入数"))
      ' subAddColumns shows mdec仕入数 in header row 1.
      subAddColumns(mint色NO, mstrColName1, mdec仕入数)

      '------------------------------------------------
      ' データセット
      '------------------------------------------------
      mdec数量 = CDec(mdtbTTL.Rows(nintCount1)("売上数"))
      ' mintGyo stays 0, so sales and stock totals are added onto the ＴＴＬ row; the ＴＴＬ 在 written
      ' here is replaced later by the sum of the store rows.
      mdec金額 = CDec(mdtb明細.Rows(mintGyo)("売" & mstrColName1)) + mdec数量
      mdtb明細.Rows(mintGyo)("売" & mstrColName1) = mdec金額

      mdec数量 = CDec(mdtbTTL.Rows(nintCount1)("在庫数"))
      mdec金額 = CDec(mdtb明細.Rows(mintGyo)("在" & mstrColName1)) + mdec数量
      mdtb明細.Rows(mintGyo)("在" & mstrColName1) = mdec金額

    Next

    CntFP.mcntFPintPbar(1) += (mintTMP \ 2)
    CntFP.cntsubFP_Disp(6)

    '-----------------------------------------------------------
    '　項目毎にWhere条件を設定
    '---------------------------------------------------------

    If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
      mintFrom_Date = gobj日付管理.mintStartDate
      mintTo_Date = gobj日付管理.mintEndDate
    ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
      mintFrom_Date = gobj日付管理.mintStart週日付
      mintTo_Date = gobj日付管理.mintEnd週日付
    ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
      mintFrom_Date = gobj日付管理.mintStart月日付
      mintTo_Date = gobj日付管理.mintEnd月日付
    End If

    ' The second pass uses the same date range, selected again from the radio buttons, and reads
    ' gudtOutTable_2.
    With mFrm集計明細
      .gPara基本(1).blnWhereFlag = True
      .gPara基本(1).lngFrom = mintFrom_Date
      .gPara基本(1).lngTo = mintTo_Date
      .gintDataTableNo = 2

      .ShowDialog()

    End With

    mintTMP = fncSetPBar(50, mFrm集計明細.gudtOutTable_2.Rows.Count, CntFP.mcntFPintPbar(0), CntFP.mcntFPintPbar(1), 40)

    CntFP.cntsubFP_Disp(6)

    ' mdtb明細 is keyed on 店舗CD so that each output row can be matched to its store; rows for stores
    ' that are not listed are skipped.
    ReDim PrimaryKeys(0)
    ReDim objData(0)
    PrimaryKeys(0) = mdtb明細.Columns("店舗CD")
    mdtb明細.PrimaryKey = PrimaryKeys
    mstrColName1 = Nothing

    ' The product lookup cache is reset, so the first row of this pass always triggers a lookup.
    ReDim gobjSyohn.mudtSYOHN(0)
    mint店舗 = 0
    mlngJAN = 0

    For nintCount1 = 0 To mFrm集計明細.gudtOutTable_2.Rows.Count - 1
      '-----------------------------------------------------
      'プログレスバー表示
      '----------------------------------------------------------------
      CntFP.mcntFPintPbar(1) += 1
      CntFP.cntsubFP_Disp(6)

      mintTENPO = CInt(mFrm集計明細.gudtOutTable_2.Rows(nintCount1)("GTENPO"))
      objData(0) = mintTENPO
      mdrW = mdtb明細.Rows.Find(objData)

      If mdrW IsNot Nothing Then

        gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
        gobjSyohn.mudtSYOHN(0).mintTENPO = mintTENPO
        gobjSyohn.mudtSYOHN(0).mlngCD = CLng(mFrm集計明細.gudtOutTable_2.Rows(nintCount1)("GSYOHN"))

        If (mlngJAN <> gobjSyohn.mudtSYOHN(0).mlngCD) Or _
           (mint店舗 <> gobjSyohn.mudtSYOHN(0).mintTENPO) Then
          mblnFind_jan = gobjSyohn.fnc商品_get()
        End If

        If mblnFind_jan Then

          mint色NO = gobjSyohn.mudtSYOHN(0).mintCOLONO
          ' Makes sure the color has a column triple, with a header count of 0 when the color
          ' first appears in this pass, and returns its four-digit name.
          subAddColumns(mint色NO, mstrColName1)
          '------------------------------------------------
          ' データセット
          '------------------------------------------------
          mdec数量 = CDec(mFrm集計明細.gudtOutTable_2.Rows(nintCount1)("URI_KOSU"))

          ' Sales (URI_KOSU) and stock (TOT1_KOSU) are added onto the store's row for that color.
          mdec金額 = CDec(mdrW("売" & mstrColName1)) + mdec数量

          mdrW("売" & mstrColName1) = mdec金額

          mdec数量 = CDec(mFrm集計明細.gudtOutTable_2.Rows(nintCount1)("TOT1_KOSU"))

          mdec金額 = CDec(mdrW("在" & mstrColName1)) + mdec数量
          mdrW("在" & mstrColName1) = mdec金額

          ' Ｆ starts at 0 for every store and color seen in this pass.
          mdrW("Ｆ" & mstrColName1) = 0

        End If

      End If

      mint店舗 = gobjSyohn.mudtSYOHN(0).mintTENPO
      mlngJAN = gobjSyohn.mudtSYOHN(0).mlngCD

    Next

    ReDim gobjSyohn.mudtSYOHN(-1)

    CntFP.mcntFPintPbar(1) += (mintTMP \ 4)
    CntFP.cntsubFP_Disp(6)

    ' The total grid shows the one-row copy of the selected row.
    mrs表4合計.DataSource = mdtb合計
    ' Columns 3, 6, 9 and so on are the 在 columns; the ＴＴＬ 在 becomes the sum over all store rows,
    ' head office included, and replaces the value from the first pass.
    For nintCount2 = 3 To mdtb明細.Columns.Count - 1 Step 3
      mdec金額 = 0
      For nintCount1 = 1 To mdtb明細.Rows.Count - 1
        mdec金額 += CDec(mdtb明細.Rows(nintCount1)(nintCount2))
      Next
      mdtb明細.Rows(0)(nintCount2) = mdec金額
    Next

    CntFP.mcntFPintPbar(1) += (mintTMP \ 4)
    CntFP.cntsubFP_Disp(6)

    ' The ＴＴＬ Ｆ starts from the total stock of all head-office rows: with one head office holding
    ' 40 of a color, ＴＴＬ Ｆ is 40 before any allocation.
    For nintCount2 = 2 To mdtb明細.Columns.Count - 1 Step 3
      mdtb明細.Rows(0)(nintCount2 + 2) = 0D
    Next

    For nintCount1 = 0 To mintJLine.Length - 1
      mdrW = mdtb明細.Rows(mintJLine(nintCount1))

      For nintCount2 = 2 To mdtb明細.Columns.Count - 1 Step 3
        mdec金額 = CDec(mdtb明細.Rows(0)(nintCount2 + 2)) + CDec(mdrW(nintCount2 + 1))
        mdtb明細.Rows(0)(nintCount2 + 2) = mdec金額
      Next

    Next

    CntFP.mcntFPintPbar(1) += (mintTMP \ 4)
    CntFP.cntsubFP_Disp(6)

    mrs表4明細.DataSource = mdtb明細
    ' The ＴＴＬ row cannot be edited.
    mrs表4明細.MRows(0).Enabled = False

    ' The active cell goes to the first store that is not head office; template column 2 is the Ｆ
    ' cell of the first color and is used when at least one color triple exists, otherwise column
    ' 0 is used.
    For nintCount1 = 0 To mdtb店舗.Rows.Count - 1

      If CInt(mdtb店舗.Rows(nintCount1)("部課CD")) = 0 Then
        If mrs表4明細.Template.Cells.MaxColumns > 2 Then
          mrs表4明細.ActivePosition = New MPosition(nintCount1 + 1, 2, 0)
        Else
          mrs表4明細.ActivePosition = New MPosition(nintCount1 + 1, 0, 0)
        End If
        Exit For
      End If

    Next

    ' The status message is cleared and the progress bar is filled.
    CntFP.mcntFPstrMsg = ""
    CntFP.cntsubFP_Disp(5)
    CntFP.mcntFPintPbar(1) = CntFP.mcntFPintPbar(0)
    CntFP.cntsubFP_Disp(6)

    Return True
  End Function
#End Region
#Region "sub店舗_範囲_To_集計"
  ''' <summary>
  ''' Copies the codes of the stores ticked in the store selection form into gFrm集計明細's free store
  ''' list and switches on its store condition (gPara基本(3)).
  ''' </summary>
  Private Sub sub店舗_範囲_To_集計()
    '----------------------------------------------------------
    '　機能      :「店舗範囲を集計部へ」処理
    '　返り値    :なし
    '　機能説明  :
    '　備考      :mstr印刷範囲.txt店舗From.Textに値が設定されている
    '              前提ですが？
    '　更新履歴  :2010.03.10(水) 
    '           
    '----------------------------------------------------------
    Dim nintCount1, nintCnt1, nintX As Integer

    nintCount1 = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max
    With gFrm集計明細
      nintX = -1
      .gPara基本(3).blnWhereFlag = True
      ' ReDim to -1 empties the list, and each ticked store grows it by one while
      ' mintTENPO_Free_MAX follows the count; ticks at positions 0 and 3 give two codes and a
      ' maximum of 2.
      ReDim .mudtTENPO_SET(nintX)
      .mintTENPO_Free_MAX = 0
      .mblnTenpoFree = True

      For nintCnt1 = 0 To nintCount1 - 1
        '　選択されている店舗を対象とする
        If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(nintCnt1).blnTSEL = True Then
          nintX += 1
          .mintTENPO_Free_MAX = nintX + 1

          ReDim Preserve .mudtTENPO_SET(nintX)
          .mudtTENPO_SET(nintX) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(nintCnt1).intCd
        End If
      Next
    End With
  End Sub
#End Region
#Region "subｱｲﾃﾑ_範囲_To_集計"
  ''' <summary>
  ''' Copies the codes of the departments ticked in the department selection form into gFrm集計明細's
  ''' free department list and switches on its department condition (gPara基本(6)).
  ''' </summary>
  Private Sub subｱｲﾃﾑ_範囲_To_集計()
    '----------------------------------------------------------
    '　機能      :「部門範囲を集計部へ」処理
    '　返り値    :なし
    '　機能説明  :
    '　備考      :
    '　更新履歴  :2010.03.10(水) 
    '           
    '----------------------------------------------------------
    Dim nintCount1, nintCnt1, nintX As Integer

    nintCount1 = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mintBumon_Max
    With gFrm集計明細
      nintX = -1
      .gPara基本(6).blnWhereFlag = True
      ' The list starts empty, and mintBUMON_Free_MAX ends equal to the number of ticked
      ' departments.
      ReDim .mudtBUMON_SET(nintX)
      .mintBUMON_Free_MAX = 0
      .mblnBumonFree = True

      For nintCnt1 = 0 To nintCount1 - 1
        '　選択されている部門を対象とする
        If gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(nintCnt1).blnBSEL = True Then
          nintX += 1
          .mintBUMON_Free_MAX = nintX + 1

          ReDim Preserve .mudtBUMON_SET(nintX)
          .mudtBUMON_SET(nintX) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(nintCnt1).intCd
        End If
      Next
    End With
  End Sub
#End Region

#Region "subAddColumns"
  ''' <summary>
  ''' Makes sure a 売/在/Ｆ column triple exists for a color. It adds three template columns with
  ''' headers (color name, the given count and three captions), adds the matching Decimal columns to
  ''' mdtb明細, and zeros them for the ＴＴＬ row and every store row. ColName always returns the
  ''' four-digit color name, even when the triple already exists.
  ''' </summary>
  Private Sub subAddColumns(ByVal inColor As Integer, ByRef ColName As String, Optional ByVal inKosu As Decimal = 0)
    '----------------------------------------------------------
    '　機能      : カラムの動的追加
    '　返り値    :なし
    '　機能説明  :
    '　備考      :
    '　更新履歴  :2010.03.10(水) 
    '           
    '----------------------------------------------------------
    Dim nintCount1 As Integer
    Dim mstrColName As String
    Dim mdrData As DataRow
    Dim mArray(0) As DataColumn

    Dim PrimaryKeys(0) As DataColumn
    Dim objData(0) As Object
    '同一カラーは追加しない

    ColName = Format(inColor, "0000")

    ' Colors are padded to four digits (color 12 gives 0012, so the columns are 売0012, 在0012 and
    ' Ｆ0012); when a 売 column with that name is found among columns 2, 5, 8 and so on, nothing
    ' else changes, so the header count from the first call stays.
    For nintCount1 = 2 To mdtb明細.Columns.Count - 1 Step 3
      If mdtb明細.Columns(nintCount1).ColumnName = "売" & ColName Then
        Exit Sub
      End If
    Next

    mobjTemplate = Me.mrs表4明細.Template
    With mobjTemplate

      ' The new triple starts at the current header column count; a template still at its first
      ' single column is reset so the first triple fills template columns 0 to 2, and each later
      ' triple appends three more.
      nintCount1 = .ColumnHeaders.MaxColumns

      If nintCount1 < 3 Then
        nintCount1 = 0
        .ColumnHeaders.MaxColumns = 3                  ' 3列 あらかじめ'
      Else
        .ColumnHeaders.MaxColumns += 3
      End If

      .ColumnHeaders(nintCount1, 0, nintCount1 + 2, 2).BackColor = Color.RoyalBlue
      .ColumnHeaders(nintCount1, 0, nintCount1 + 2, 2).ForeColor = Color.White
      .ColumnHeaders(nintCount1, 0, nintCount1 + 2, 2).Font = New Font("ＭＳ ゴシック", 9)
      ' Header row 0 spans the three columns for the color name, and header row 1 spans them for
      ' the count.
      .ColumnHeaders.Merge(New TRange(nintCount1, 0, nintCount1 + 2, 0))  ' 0行目　列結合
      .ColumnHeaders(nintCount1, 1, nintCount1 + 2, 1).BackColor = SystemColors.Window
      .ColumnHeaders(nintCount1, 1, nintCount1 + 2, 1).ForeColor = SystemColors.ControlText
      .ColumnHeaders.Merge(New TRange(nintCount1, 1, nintCount1 + 2, 1))  ' 1行目　列結合

      .ColumnHeaders(nintCount1, 1).AlignHorizontal = AlignHorizontal.Right
      ' Header row 1 shows the count with thousands separators, so 1234 is shown as 1,234.
      .ColumnHeaders(nintCount1, 1).Value = Format(inKosu, "#,##0")

      ' gdtbカラー is keyed on CD here so the color name can be found; an unknown code is shown as *
      ' 未登録(0012) *.
      PrimaryKeys(0) = gdtbカラー.Columns("CD")
      gdtbカラー.PrimaryKey = PrimaryKeys
      objData(0) = inColor
      mdrData = gdtbカラー.Rows.Find(objData)

      If mdrData Is Nothing Then
        .ColumnHeaders(nintCount1, 0).Caption = "* 未登録(" & Format(objData(0), "0000") & ") *"
      Else
        .ColumnHeaders(nintCount1, 0).Caption = mdrData("NM").ToString.Trim
      End If
      .ColumnHeaders.Merge(New TRange(nintCount1, 0, nintCount1 + 2, 0))  ' 0行目　行結合

      .ColumnHeaders(nintCount1, 2).Caption = gudt項目Data(79).mstrName.Trim
      .ColumnHeaders(nintCount1 + 1, 2).Caption = gudt項目Data(80).mstrName.Trim
      .ColumnHeaders(nintCount1 + 2, 2).Caption = gudt項目Data(81).mstrName.Trim

      '列幅の設定
      .ColumnHeaders.SetColumnWidth(nintCount1, gudt項目Data(79).mintPosX)
      .ColumnHeaders.SetColumnWidth(nintCount1 + 1, gudt項目Data(80).mintPosX)
      .ColumnHeaders.SetColumnWidth(nintCount1 + 2, gudt項目Data(81).mintPosX)
      .Cells(nintCount1, 0).DataField = "売" & ColName
      .Cells(nintCount1 + 1, 0).DataField = "在" & ColName
      .Cells(nintCount1 + 2, 0).DataField = "Ｆ" & ColName
      .Cells(nintCount1, 0, nintCount1 + 2, 0).Font = New Font("ＭＳ ゴシック", 9)
      .Cells(nintCount1, 0, nintCount1 + 2, 0).Editor = mobjEditor

      '編集不可にする　枠の色と前景色

      .Cells(nintCount1, 0, nintCount1 + 2, 0).Enabled = False
      .Cells(nintCount1, 0, nintCount1 + 2, 0).DisabledForeColor = SystemColors.ControlText
      ' All three cells are locked first and then only the Ｆ cell is unlocked, so only allocation
      ' quantities can be edited; the locked 売 text is shown in blue.
      .Cells(nintCount1 + 2, 0).Enabled = True

      .Cells(nintCount1, 0).DisabledForeColor = Color.Blue
      .Cells(nintCount1, 0, nintCount1 + 2, 0).SetBorder(New BorderLine(SystemColors.ControlText, BorderLineStyle.Dotted), Borders.All)

    End With

    Me.mrs表4明細.Template = mobjTemplate

    '列追加
    For nintCount1 = mdtb明細.Columns.Count To Me.mrs表4明細.Template.Cells.MaxColumns + 1
      ' Data columns follow the template with an offset of two, because store code and name come
      ' first: template column k is bound to mdtb明細 column k + 2, so the first triple adds data
      ' columns 2 to 4 from template columns 0 to 2.
      mstrColName = Me.mrs表4明細.Template.Cells(nintCount1 - 2, 0).DataField
      mdtb明細.Columns.Add(mstrColName, GetType(Decimal))

    Next

    ' The key on 店舗CD is set again after the columns are added, so Find by store code keeps
    ' working.
    mArray(0) = mdtb明細.Columns("店舗CD")
    mdtb明細.PrimaryKey = mArray

    '------------------------
    ' 追加カラムを0で埋める
    '------------------------
    mdtb明細.Rows(0)("売" & ColName) = 0
    mdtb明細.Rows(0)("在" & ColName) = 0
    mdtb明細.Rows(0)("Ｆ" & ColName) = 0

    ' New columns start as DBNull, so the ＴＴＬ row and every store row get 0, which lets the CDec
    ' additions in fnc明細集計 work on them; each mdtb店舗 store has a detail row with the same code
    ' because Load adds both together.
    For nintCount1 = 0 To mdtb店舗.Rows.Count - 1
      objData(0) = CInt(mdtb店舗.Rows(nintCount1)("店舗CD"))
      mdrData = mdtb明細.Rows.Find(objData)
      mdrData("売" & ColName) = 0
      mdrData("在" & ColName) = 0
      mdrData("Ｆ" & ColName) = 0
    Next

  End Sub
#End Region


#Region "mrs表4明細_CellValueChanged"
  ''' <summary>
  ''' After an accepted edit of a store's Ｆ cell, this handler sets the ＴＴＬ Ｆ to head-office stock
  ''' minus the allocated total: head-office 在 100 with Ｆ 30 (written by CellValueChanging) gives a
  ''' ＴＴＬ Ｆ of 70.
  ''' </summary>
  Private Sub mrs表4明細_CellValueChanged(sender As Object, e As GrapeCity.Win.ElTabelle.MCellValueChangedEventArgs) Handles mrs表4明細.CellValueChanged

    Dim mdrData As DataRow
    Dim objData(0) As Object
    Dim nintColumn As Integer

    ' This handler ignores changes made while the form itself is writing derived values.
    If mblnCheckCancel Then Exit Sub

    nintColumn = e.Position.Column

    ' Template columns 2, 5, 8 and so on are the Ｆ cells; template column c maps to data column c
    ' + 2, so c + 1 and c + 2 below are the 在 and Ｆ of the same color in mdtb明細.
    If nintColumn Mod 3 <> 2 Then
      Exit Sub
    End If

    ' Row 0 (ＴＴＬ) and head-office rows are ignored; grid row r belongs to mdtb店舗 row r − 1.
    If e.Position.MRow < 1 Then Exit Sub

    If CInt(mdtb店舗.Rows(e.Position.MRow - 1)("部課CD")) = 1 Then Exit Sub

    objData(0) = CInt(mdtb店舗.Rows(e.Position.MRow - 1)("店舗CD"))

    ' The store's detail row is looked up only to confirm that it exists before the total is
    ' rewritten.
    mdrData = mdtb明細.Rows.Find(objData)

    If Not mdrData Is Nothing Then
      ' The guard stays set while the ＴＴＬ row is written, so both change handlers ignore that
      ' write.
      mblnCheckCancel = True
      mdtb明細.Rows(0)(nintColumn + 2) = CDec(mdtb明細.Rows(mintJLine(0))(nintColumn + 1)) - CDec(mdtb明細.Rows(mintJLine(0))(nintColumn + 2))
      mblnCheckCancel = False
    End If

  End Sub
#End Region
#Region "mrs表4明細_CellValueChanging"
  ''' <summary>
  ''' Before a store's Ｆ value changes, this handler totals the allocations of all stores that are
  ''' not head office, using the new value in place of the active row's value. It rejects the edit
  ''' when the running total exceeds the first head-office store's 在, and otherwise stores the total
  ''' as the head-office Ｆ.
  ''' </summary>
  Private Sub mrs表4明細_CellValueChanging(sender As Object, e As GrapeCity.Win.ElTabelle.MCellValueChangingEventArgs) Handles mrs表4明細.CellValueChanging

    Dim mdrData As DataRow
    Dim objData(0) As Object
    Dim nintColumn As Integer
    Dim nintCount1 As Integer
    Dim nintZaiko As Integer = 0

    If mblnCheckCancel Then Exit Sub

    nintColumn = e.Position.Column

    If nintColumn Mod 3 <> 2 Then
      Exit Sub
    End If

    If e.Position.MRow < 1 Then Exit Sub
    If CInt(mdtb店舗.Rows(e.Position.MRow - 1)("部課CD")) = 1 Then Exit Sub

    objData(0) = CInt(mdtb店舗.Rows(e.Position.MRow - 1)("店舗CD"))
    ' The first head-office row is the only one the allocations are checked against.
    mdrData = mdtb明細.Rows(mintJLine(0))

    If Not mdrData Is Nothing Then

      ' The check runs after each row, so with head-office 在 50 and other stores at 20 and 15,
      ' entering 20 brings the total to 55 and the edit is cancelled with a message.
      For nintCount1 = 1 To mdtb明細.Rows.Count - 1
        If CInt(mdtb店舗.Rows(nintCount1 - 1)("部課CD")) = 0 Then
          ' The grid's active row is the one being edited, so its incoming value replaces the
          ' stored one.
          If nintCount1 = mrs表4明細.ActiveMRowIndex Then
            nintZaiko += CInt(e.Value)
          Else
            ' Empty Ｆ cells add nothing to the total.
            If mdtb明細.Rows(nintCount1)(nintColumn + 2) IsNot DBNull.Value Then
              nintZaiko += CInt(mdtb明細.Rows(nintCount1)(nintColumn + 2))
            End If
          End If
        End If
        If nintZaiko > CInt(mdrData(nintColumn + 1)) Then
          MsgBox("本部在庫数オーバー", MsgBoxStyle.OkOnly, "確認")
          e.Cancel = True
          Exit Sub
        End If
      Next

      ' The guard stays set while the head-office Ｆ is written; CellValueChanged later reads that
      ' value to compute the ＴＴＬ Ｆ.
      mblnCheckCancel = True
      mdrData(nintColumn + 2) = nintZaiko
      mblnCheckCancel = False
    End If

  End Sub
#End Region

End Class
