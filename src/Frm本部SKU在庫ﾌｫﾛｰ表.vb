' Shows one product's stock by colour and size (SKU) for the head-office store and the other
' stores of the chosen groups, and lets the user enter quantities to move from head office to each
' store, saved as allocation records. Load builds the store list mdtb店舗 and a matching row
' skeleton in mdtb明細 (TTL row first, so mdtb店舗 row i is mdtb明細 row i+1). Shown then runs fnc明細集計,
' which runs the aggregation form twice and calls subAddColumns to add a three-column block (売, 在,
' Ｆ) per SKU to both the grid template and the table. The two cell events keep the head-office Ｆ
' equal to the allocated sum and the TTL Ｆ equal to what is left. F3 resets the entries and F12
' writes them through mobjBunpai. ProSelRow and mint基準日 must be set before the form is shown.
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors

Public Class Frm本部SKU在庫ﾌｫﾛｰ表

#Region "メンバー定数宣言"
    '
    '******************************************************************************
    'メンバー定数定義
    '******************************************************************************
    '
    ''=== 共通ボタン
    Const F終了 As Integer = 1
    ''' <summary>
    ''' Each key number equals the value KeyDown passes on (key code minus 111), so the F3 key
    ''' arrives as 3.
    ''' </summary>
    Const F中止 As Integer = 3
    Const F印刷 As Integer = 5
    Const F即印刷 As Integer = 6
    Const FＰＤＦ As Integer = 7
    Const FＣＳＶ As Integer = 8

    ''=== 固有ボタン
    Const F配分印字 As Integer = 11
    ''' <summary>
    ''' 11 and 12 are also used as plain column and item indexes in Load, Shown and fnc明細集計.
    ''' </summary>
    Const F実行 As Integer = 12

    '******************************************************************************
    'メンバー変数定義
    '******************************************************************************
    Dim mdtb合計 As New DataTable
    ''' <summary>
    ''' Grid source for mrs表8明細. Column 0 is 店舗CD and column 1 is 店舗名, then each SKU adds three
    ''' Decimal columns 売, 在 and Ｆ named with an 8-digit colour/size key. Row 0 is the TTL row (店舗CD
    ''' 0).
    ''' </summary>
    Dim mdtb明細 As New DataTable
    ''' <summary>
    ''' Per colour/size totals of the first aggregation pass. The store key is always 0, so each SKU
    ''' has exactly one row.
    ''' </summary>
    Dim mdtbTTL As New DataTable
    ''' <summary>
    ''' Maps store, colour and size to the product code from the first pass. F12 reads the
    ''' head-office entry as the JAN of an allocation record.
    ''' </summary>
    Dim mdtbJAN As New DataTable
    ''' <summary>
    ''' Caches the 移動連番 from fnc移動連番取得 per destination store, colour and size, so repeated F12 runs
    ''' on this form reuse one serial for each key.
    ''' </summary>
    Dim mdtbDENP As New DataTable

    ''' <summary>
    ''' Allocation-record object driven by F12. Load sets every entry of its mbln有効 to True.
    ''' </summary>
    Dim mobjBunpai As New clsBUNPAI.mclsBUNPAI

    ''' <summary>
    ''' Product row set through ProSelRow. Its table's columns fill mdtb合計, and its 品番 limits the
    ''' aggregation and goes into each allocation record.
    ''' </summary>
    Dim SelRow As DataRow
    ''' <summary>
    ''' Aggregation form that fnc明細集計 configures and runs twice, minimized, reading gudtOutTable_1
    ''' and gudtOutTable_2 afterwards.
    ''' </summary>
    Dim mFrm集計明細 As New Frm集計明細.mFrm集計明細

    ''' <summary>
    ''' Working copy of the detail grid's template. It is edited and then assigned back so the grid
    ''' takes the change.
    ''' </summary>
    Dim mobjTemplate As New Template  'Templateオブジェクト
    ''' <summary>
    ''' Editor of template cell (0,0), taken in Load and given to the cells of every SKU block.
    ''' </summary>
    Dim mobjEditor As GridEditor  'Editorオブジェクト
    ''' <summary>
    ''' Colour of the SKU block added last.
    ''' </summary>
    Dim mintColor As Integer   'カラーNo
    ''' <summary>
    ''' Template column where the current colour's blocks begin; subAddColumns merges header row 0
    ''' from here.
    ''' </summary>
    Dim mintCol As Integer    'カラーの基点行位置

    ''' <summary>
    ''' Listed stores in grid order, keyed by 店舗CD. 行番号 holds the row's index in mdtb明細.
    ''' </summary>
    Dim mdtb店舗 As New DataTable
    ''' <summary>
    ''' Filled with the same indexes as mintJLine.
    ''' </summary>
    Dim mintJigyobu() As Integer
    ''' <summary>
    ''' mdtb明細 row indexes of the stores with 部課CD 1 (head office). Only mintJLine(0) is used for
    ''' the stock limit and the allocation records. Several places index it without a check, so the
    ''' aggregation closes the form when no such store is listed.
    ''' </summary>
    Dim mintJLine() As Integer
    ''' <summary>
    ''' Group codes whose stores are listed. While it is Nothing, no store row is added.
    ''' </summary>
    Dim mintGroup() As Integer

    ''' <summary>
    ''' Set while a cell handler writes to mdtb明細, so both cell handlers return at once instead of
    ''' re-entering.
    ''' </summary>
    Dim mblnCheckCancel As Boolean = False

#End Region

#Region "パブリックメンバー"

    '------------------------------------------------------------------------------
    '   基準日
    '------------------------------------------------------------------------------
    Public mint基準日 As Integer

#End Region

#Region "終了処理"
    ''' <summary>
    ''' SubForm状態設定のプロパティ
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property ProSelRow() As DataRow
        Set(ByVal value As DataRow)
            ' Must be set before Shown runs fnc明細集計, which reads SelRow.Table and SelRow("品番").
            SelRow = value
        End Set
    End Property

#End Region


#Region "キーイベント"
    '
    '------------------------------------------------------------------------------
    '   [キー処理]　KeyDownイベント
    '------------------------------------------------------------------------------
    Private Sub Frm本部SKU在庫ﾌｫﾛｰ表_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' While Shift is held, 2 is passed to cntsubFP_Disp; KeyUp on Shift passes 1 back.
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2)
        ElseIf (e.KeyCode >= Keys.F1) And (e.KeyCode <= Keys.F24) Then
            ' F1 to F24 map to 1 to 24 because Keys.F1 is 112. For example, F12 (123) becomes 12,
            ' which is F実行.
            CntFP.cntFkey_Down_Chk((e.KeyCode - 111))
        End If
    End Sub

    '------------------------------------------------------------------------------
    '   [キー処理]　Keyupイベント
    '------------------------------------------------------------------------------
    Private Sub Frm本部SKU在庫ﾌｫﾛｰ表_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If
        ' Every key release is marked handled, not only Shift.
        e.Handled = True
    End Sub


#End Region

#Region "データセット"
    '
    '------------------------------------------------------------------------------
    '   データセット
    '------------------------------------------------------------------------------
    '
    '------------------------------------------------------------------------------
    '   Form_ロード処理
    '------------------------------------------------------------------------------
    Private Sub Frm本部SKU在庫ﾌｫﾛｰ表_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim defV(0) As MKeyAction
        Dim keyC(0) As DataColumn

        '===================================================================
        '   処理①：画面レイアウトの作成
        '===================================================================
        '--------------------------------------------------
        ' マウスカーソルをビジー状態にする
        '--------------------------------------------------
        Me.Cursor = Cursors.WaitCursor

        '＊＊＊再表示を停止する＊＊＊
        Me.mrs表8明細.Redraw = False

        '＊＊＊初期化＊＊＊
        mintColor = 0   '初期化
        ' Both are reset so the colour-block tracking in subAddColumns starts from the first
        ' template column.
        mintCol = 0   '初期化

        '==================================================
        '   項目の可視設定
        '==================================================
        ''='/--------------------------------------------/
        ''=　名称設定
        ''=　表示位置
        ''=　転送位置
        ''=　表示文字をセット
        ''=　引数をセット　
        '' 0:名称,1:表示位置X,2:表示位置Y,3:転送位置X,4:転送位置Y,5:表示文字
        ''='/--------------------------------------------/
        Me.mrs表8合計.Visible = False
        ' Items 101 and 102 of gudt項目Data switch each grid on and give its position. A grid whose
        ' flag is 0 stays hidden.
        If gudt項目Data(101).mintFlag Then
            Me.mrs表8合計.Visible = True
            Me.mrs表8合計.Top = gudt項目Data(101).mintPosY
            Me.mrs表8合計.Left = gudt項目Data(101).mintPosX
        End If
        Me.mrs表8明細.Visible = False
        If gudt項目Data(102).mintFlag Then
            Me.mrs表8明細.Visible = True
            Me.mrs表8明細.Top = gudt項目Data(102).mintPosY
            Me.mrs表8明細.Left = gudt項目Data(102).mintPosX
        End If

        ' 列幅の設定
        Me.mrs表8合計.CornerHeaders.SetColumnWidth(0, 130)
        ' Summary-grid columns 0 to 18 take their widths from items 46 to 64, scaled to 80%. F配分印字
        ' and F実行 stand here only as the numbers 11 and 12.
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(0, gudt項目Data(46).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(1, gudt項目Data(47).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(2, gudt項目Data(48).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(3, gudt項目Data(49).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(4, gudt項目Data(50).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(5, gudt項目Data(51).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(6, gudt項目Data(52).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(7, gudt項目Data(53).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(8, gudt項目Data(54).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(9, gudt項目Data(55).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(10, gudt項目Data(56).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(F配分印字, gudt項目Data(57).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(F実行, gudt項目Data(58).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(13, gudt項目Data(59).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(14, gudt項目Data(60).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(15, gudt項目Data(61).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(16, gudt項目Data(62).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(17, gudt項目Data(63).mintPosX * 0.8)
        Me.mrs表8合計.ColumnHeaders.SetColumnWidth(18, gudt項目Data(64).mintPosX * 0.8)
        ' ヘッダーの設定
        Me.mrs表8合計.ColumnHeaders(0, 0).Value = gudt項目Data(46).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(1, 0).Value = gudt項目Data(47).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(2, 0).Value = gudt項目Data(48).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(3, 0).Value = gudt項目Data(49).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(4, 0).Value = gudt項目Data(50).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(5, 0).Value = gudt項目Data(51).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(6, 0).Value = gudt項目Data(52).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(7, 0).Value = gudt項目Data(53).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(8, 0).Value = gudt項目Data(54).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(9, 0).Value = gudt項目Data(55).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(10, 0).Value = gudt項目Data(56).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(F配分印字, 0).Value = gudt項目Data(57).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(F実行, 0).Value = gudt項目Data(58).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(13, 0).Value = gudt項目Data(59).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(14, 0).Value = gudt項目Data(60).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(15, 0).Value = gudt項目Data(61).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(16, 0).Value = gudt項目Data(62).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(17, 0).Value = gudt項目Data(63).mstrName.Trim
        Me.mrs表8合計.ColumnHeaders(18, 0).Value = gudt項目Data(64).mstrName.Trim

        ' 列幅の設定
        Me.mrs表8明細.CornerHeaders.SetColumnWidth(0, 100)

        ' エディットテキストのセットアップ
        Me.mobjTemplate = Me.mrs表8明細.Template

        ' 列数を1にする
        Me.mobjEditor = Me.mrs表8明細.Template.Cells(0, 0).Editor
        ' The detail template starts with one column. subAddColumns grows it by three columns per
        ' SKU and reuses the editor kept in mobjEditor.
        Me.mobjTemplate.ColumnHeaders.MaxColumns = 1
        Me.mobjTemplate.Cells.MaxColumns = 1

        ' 更新
        Me.mrs表8明細.Template = mobjTemplate


        ''-- 編集テキストを強調表示する
        Me.mrs表8明細.HighlightEditText = True

        '-----------------------------------
        'テーブルスキーマ定義
        '明細表
        '-----------------------------------
        Me.mdtb明細.Clear()
        ' Columns are removed from the last index down, so the indexes still to be removed stay
        ' valid.
        For intwk As Integer = Me.mdtb明細.Columns.Count - 1 To 0 Step -1
            Me.mdtb明細.Columns.Remove(Me.mdtb明細.Columns(intwk).ColumnName)
        Next intwk

        Me.mdtb明細.Columns.Add("店舗CD", GetType(Integer))
        Me.mdtb明細.Columns.Add("店舗名", GetType(String))

        ' Row 0 is the TTL row with 店舗CD 0. fnc明細集計 later writes the column totals and the free
        ' head-office stock into it.
        Dim drwNew As DataRow = Me.mdtb明細.NewRow
        drwNew.Item("店舗CD") = 0
        drwNew.Item("店舗名") = "ＴＴＬ"
        Me.mdtb明細.Rows.Add(drwNew)

        Dim intLp As Integer
        ' gobjTenpo works on a one-element array: element 0 gets company and store code, fnc店舗_get
        ' returns whether the store was found, and the group, 部課CD and name are then read from
        ' that element.
        ReDim gobjTenpo.mudtTENPO(0)

        ' The schema is built once with 店舗CD as primary key, so a store code listed twice in
        ' gdtb店舗 raises a constraint error on Rows.Add.
        If mdtb店舗.Columns.Count = 0 Then
            mdtb店舗.Columns.Add("店舗CD", GetType(Integer))
            mdtb店舗.Columns.Add("ｸﾞﾙｰﾌﾟ", GetType(Integer))
            mdtb店舗.Columns.Add("部課CD", GetType(Integer))
            mdtb店舗.Columns.Add("店舗名", GetType(String))
            mdtb店舗.Columns.Add("行番号", GetType(Integer))

            keyC(0) = mdtb店舗.Columns("店舗CD")
            mdtb店舗.PrimaryKey = keyC
        End If

        ' Flag 10 on item 1 means group selection: every group ticked in the store selection form
        ' is kept. Otherwise only the group of the single store typed in txt店舗From is kept, and
        ' mintGroup stays Nothing when that store is not found.
        If gudt項目Data(1).mintFlag = 10 Then
            '部門別_店舗選択（グループ選択）
            For intLp = 0 To gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET.Length - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(intLp).blnGSEL = True Then
                    If mintGroup Is Nothing Then
                        ReDim mintGroup(0)
                    Else
                        ' Preserving to the old length adds one slot at the end, which the next
                        ' line fills.
                        ReDim Preserve mintGroup(mintGroup.Length)
                    End If
                    mintGroup(mintGroup.Length - 1) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(intLp).intGroup
                End If
            Next intLp
        Else
            '個別店指定
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text
            If gobjTenpo.fnc店舗_get() = True Then
                ReDim mintGroup(0)
                mintGroup(0) = gobjTenpo.mudtTENPO(0).mintGRUP
            End If
        End If

        ' Each store in gdtb店舗 is looked up and kept, in gdtb店舗 order, when its group is in
        ' mintGroup.
        For intRowC As Integer = 0 To gdtb店舗.Rows.Count - 1
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = gdtb店舗.Rows(intRowC).Item("CD")

            '店舗情報取得
            If gobjTenpo.fnc店舗_get() = True Then
                If mintGroup Is Nothing = False Then
                    For ic As Integer = 0 To mintGroup.Length - 1
                        If gobjTenpo.mudtTENPO(0).mintGRUP = mintGroup(ic) Then
                            ' 部課CD 1 marks a head-office store. Its index is taken before the row
                            ' is added, so Rows.Count + 1 is the mdtb明細 index the store is about
                            ' to get. Example: with two stores already listed, this one lands at
                            ' mdtb明細 row 3, after TTL and those two.
                            If gobjTenpo.mudtTENPO(0).mintBUKACD = 1 Then
                                '事業部ラインキー更新
                                If mintJigyobu Is Nothing Then
                                    ReDim mintJigyobu(0)
                                    ReDim mintJLine(0)
                                Else
                                    ReDim Preserve mintJigyobu(mintJigyobu.Length)
                                    ReDim Preserve mintJLine(mintJLine.Length)
                                End If
                                mintJigyobu(mintJigyobu.Length - 1) = mdtb店舗.Rows.Count + 1
                                mintJLine(mintJLine.Length - 1) = mdtb店舗.Rows.Count + 1
                            End If
                            ''店舗データテーブル生成
                            drwNew = mdtb店舗.NewRow
                            drwNew.Item("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                            drwNew.Item("ｸﾞﾙｰﾌﾟ") = gobjTenpo.mudtTENPO(0).mintGRUP
                            drwNew.Item("部課CD") = gobjTenpo.mudtTENPO(0).mintBUKACD
                            drwNew.Item("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                            ' 行番号 is computed the same way, so mdtb店舗 row n always records n + 1.
                            drwNew.Item("行番号") = mdtb店舗.Rows.Count + 1
                            mdtb店舗.Rows.Add(drwNew)

                            '雛形テーブル生成
                            drwNew = Me.mdtb明細.NewRow
                            drwNew.Item("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                            drwNew.Item("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                            Me.mdtb明細.Rows.Add(drwNew)
                            ' Leaves only the group loop and moves on to the next store.
                            Exit For
                        End If
                    Next ic
                Else
                    ' With no group chosen, the whole store loop ends at the first store found.
                    ' Only the TTL row remains, and fnc明細集計 later closes the form for lack of a
                    ' head-office row.
                    Exit For
                End If
            End If
        Next intRowC
        ' 全て再表示可に設定
        For intX As Integer = 0 To Me.mobjBunpai.mbln有効.Length - 1
            Me.mobjBunpai.mbln有効(intX) = True
        Next intX

        ' Enterキーで次のセルへ移動する
        defV(0) = MKeyAction.NextCellCurrentMRowNoWrap
        ' Enter moves to the next cell of the same multi-row without wrapping to the next one.
        Me.mrs表8明細.Shortcuts.Add(Keys.Return, defV)
    End Sub

    '------------------------------------------------------------------------------
    '   Form_初期処理
    '------------------------------------------------------------------------------
    Private Sub Frm本部SKU在庫ﾌｫﾛｰ表_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        '===================================================================
        '   処理②：ヘッダー、フファンクション設定
        '===================================================================
        gHeaderTitle = gudt項目Data(101).mstrMemo1.TrimEnd  'TrimEndはスペース・タブ・改行などの空白

        ''ヘッダータイトル
        CntHP.mcntHP_Init()

        ''表題(１行目):枠黒反転
        CntHP.mcntHP_NAME(0) = gHeaderTitle
        ''|項目(０行目）:枠無し,背景色前色無し
        For intH As Integer = 1 To 9
            ' Header items 1 to 9 are copied from the range form's header.
            CntHP.mcntHP_NAME(intH) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(intH)
        Next intH

        ' A printer name in the screen definition goes into header item 11, the value of F配分印字.
        If Len(mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
            CntHP.mcntHP_NAME(F配分印字) = mFrmSK5006.mXml画面定義.Xmlプリンター
        End If
        ''~Set HeaderTitleDisp
        CntHP.mcntHP_Disp()

        ''フアンクションキー表示
        CntFP.mcntFP_Init()

        CntFP.mcntFPintF_FUNC(0) = True

        '   F1
        CntFP.mcntFPintF_FUNC(Me.F終了) = True
        CntFP.mcntFPstrL_NAME(Me.F終了) = "F" & Me.F終了
        CntFP.mcntFPstrB_NAME(Me.F終了) = "戻る"

        CntFP.mcntFPcolBColor(Me.F終了) = Color.LightCoral
        CntFP.mcntFPcolFColor(Me.F終了) = Color.Black

        '   F3
        CntFP.mcntFPintF_FUNC(Me.F中止) = True
        CntFP.mcntFPstrL_NAME(Me.F中止) = "F" & Me.F中止
        CntFP.mcntFPstrB_NAME(Me.F中止) = "中止"

        CntFP.mcntFPcolBColor(Me.F中止) = Color.LightPink
        CntFP.mcntFPcolFColor(Me.F中止) = Color.Red

        '   F5
        CntFP.mcntFPintF_FUNC(Me.F印刷) = gblnPrint
        CntFP.mcntFPstrL_NAME(Me.F印刷) = "F" & Me.F印刷
        CntFP.mcntFPstrB_NAME(Me.F印刷) = "印刷"

        CntFP.mcntFPcolBColor(Me.F印刷) = gcolB表示
        CntFP.mcntFPcolFColor(Me.F印刷) = gcolF表示

        '   F6
        CntFP.mcntFPintF_FUNC(Me.F即印刷) = gblnPrint
        CntFP.mcntFPstrL_NAME(Me.F即印刷) = "F" & Me.F即印刷
        CntFP.mcntFPstrB_NAME(Me.F即印刷) = "即印刷"

        CntFP.mcntFPcolBColor(Me.F即印刷) = gcolB即印字
        CntFP.mcntFPcolFColor(Me.F即印刷) = gcolF即印字

        '   F7
        CntFP.mcntFPintF_FUNC(Me.FＰＤＦ) = gblnPrint
        CntFP.mcntFPstrL_NAME(Me.FＰＤＦ) = "F" & Me.FＰＤＦ
        CntFP.mcntFPstrB_NAME(Me.FＰＤＦ) = "ＰＤＦ"

        CntFP.mcntFPcolBColor(Me.FＰＤＦ) = gcolBＰＤＦ
        CntFP.mcntFPcolFColor(Me.FＰＤＦ) = gcolFＰＤＦ

        '   F8
        CntFP.mcntFPintF_FUNC(Me.FＣＳＶ) = gblnPrint
        CntFP.mcntFPstrL_NAME(Me.FＣＳＶ) = "F" & Me.FＣＳＶ
        CntFP.mcntFPstrB_NAME(Me.FＣＳＶ) = "ＣＳＶ"

        CntFP.mcntFPcolBColor(Me.FＣＳＶ) = gcolBＣＳＶ
        CntFP.mcntFPcolFColor(Me.FＣＳＶ) = gcolFＣＳＶ

        ' F11 '配分印字
        CntFP.mcntFPintF_FUNC(F配分印字) = True
        CntFP.mcntFPstrL_NAME(F配分印字) = "F" & F配分印字
        CntFP.mcntFPstrB_NAME(F配分印字) = "配分印字"
        CntFP.mcntFPcolBColor(F配分印字) = gcolB配分印字
        CntFP.mcntFPcolFColor(F配分印字) = gcolF配分印字

        ' F12 '実行
        CntFP.mcntFPintF_FUNC(F実行) = True
        CntFP.mcntFPstrL_NAME(F実行) = "F" & F実行
        CntFP.mcntFPstrB_NAME(F実行) = "実行"
        CntFP.mcntFPcolBColor(F実行) = gcolB実行
        CntFP.mcntFPcolFColor(F実行) = gcolF実行

        ' [F1]:F表示,[F3],[F5]:F表示
        CntFP.cntsubFP_Disp(1)
        ' Runs after the key panel is set up, since it drives the panel's message and progress
        ' bar. It must also run before the row colouring below, which needs the bound rows. With no
        ' data the form is already closed and nothing is left to colour.
        If fnc明細集計() = False Then Exit Sub

        ' mdtb明細 indexes serve as grid rows here, which holds because fnc明細集計 binds the grid to
        ' mdtb明細. Head-office rows are disabled, so their Ｆ is changed only by CellValueChanging.
        Me.mrs表8明細.MRows(0).BackColor = gColBTTL
        For intI As Integer = 0 To mintJLine.Length - 1
            Me.mrs表8明細.MRows(mintJLine(intI)).BackColor = gColB本店
            Me.mrs表8明細.MRows(mintJLine(intI)).Enabled = False
        Next intI

        ''再表示許可
        Me.mrs表8明細.Redraw = True

        ' フォーカス
        Me.mrs表8明細.Focus()
        ' マウスカーソルを元に戻す
        Me.Cursor = Cursors.Default  ''HourGlass時生じる[終了後のエラー]

    End Sub

#End Region

#Region "フアンクション処理実装"
    '
    '------------------------------------------------------------------------------
    '[フアンクション処理]
    '------------------------------------------------------------------------------
    ''' <summary>
    ''' FunctionKey処理実行
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        Dim wkblnFound, wkblnResult As Boolean
        Dim intCol As Integer
        Dim DenpDR As DataRow
        Dim intCount, intWork As Integer
        ' Three-part keys (store, colour, size) used for lookups in mdtbDENP and mdtbJAN.
        Dim KeyC(2) As DataColumn
        Dim KeyV(2) As Object
        intCount = 0

        ' マウスカーソルをビジー状態にする
        Me.Cursor = Cursors.WaitCursor

        Select Case (e)

            Case F終了
                ''終了処理(F1)
                ''――非表示

                Call Me.Close()
                Exit Select

            Case F中止
                ''中止(F3)

                ''＊＊＊再表示を停止する＊＊＊
                Me.mrs表8明細.Redraw = False

                ' Clears every Ｆ entry (table columns 4, 7, 10…, the third column of each SKU
                ' block) in all store rows, head-office rows included.
                For intI As Integer = 1 To mdtb明細.Rows.Count - 1
                    For intCol = 4 To mdtb明細.Columns.Count - 1 Step 3
                        mdtb明細.Rows(intI).Item(intCol) = 0
                    Next
                Next
                ' With nothing allocated the TTL Ｆ is again the first head-office row's 在.
                For intCol = 4 To mdtb明細.Columns.Count - 1 Step 3
                    mdtb明細.Rows(0).Item(intCol) = mdtb明細.Rows(mintJLine(0)).Item(intCol - 1)
                Next

                Me.mrs表8明細.Redraw = True

        End Select

        '共通エラー時処理
        If (gblnErr_On = True) Then
            ' A pending common error is cleared and the handler returns here, so F12 and F11 do
            ' not run on that key press.
            gblnErr_On = False

            Me.mrs表8明細.Focus()

            ' マウスカーソルを元に戻す
            Me.Cursor = Cursors.Default

            Exit Sub
        End If

        Select Case (e)
            Case Me.F印刷
                '印刷(F5)

            Case Me.F即印刷
                '即印刷(F6)

            Case Me.FＰＤＦ
                ''ＰＤＦ印刷

            Case Me.FＣＳＶ
                ''ＣＳＶ印刷


            Case Me.F実行
                ''実行(F12)
                ''--- " & vbCrLf の改行にてMsgBox処理
                gobjCommDB.FncGET_MSG(157, 14)
                ' Nothing is written unless the user answers Yes to message 157/14.
                If MsgBox(gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2, MsgBoxStyle.YesNo, "確認") = MsgBoxResult.Yes Then
                    gobjCommDB.FncGET_MSG(157, 38)
                    mobjBunpai.mcnnMate = gobjCommDB.mcnnMate
                    mobjBunpai.mobjcommDB = gobjCommDB
                    mobjBunpai.mintTNMTNO = gintIni端末
                    mobjBunpai.mstrPGMID = gstrPGMID
                    intCount = 0
                    ' intCol steps through the 売 column of each SKU block (2, 5, 8…), so intCol +
                    ' 2 is that block's Ｆ, the quantity to move.
                    For intCol = 2 To mdtb明細.Columns.Count - 1 Step 3
                        ''店舗分処理
                        For intI As Integer = 1 To mdtb明細.Rows.Count - 1
                            ' mdtb店舗 row intI-1 describes mdtb明細 row intI. Only stores with 部課CD 0
                            ' receive allocations, and an empty Ｆ counts as 0.
                            If CInt(mdtb店舗.Rows(intI - 1).Item("部課CD")) = 0 Then
                                '分配表更新
                                If mdtb明細.Rows(intI).Item(intCol + 2) Is DBNull.Value Then
                                    intWork = 0
                                Else
                                    intWork = mdtb明細.Rows(intI).Item(intCol + 2)
                                End If

                                mobjBunpai.mintKAISYA = gintIni会社
                                mobjBunpai.mintBFLAG = 3

                                mobjBunpai.mintSDATE = gobjCommDB.mintSYSDATE

                                ''移動連番のデータをテーブルに作成
                                If mdtbDENP.Columns.Count = 0 Then
                                    mdtbDENP.Columns.Add("店舗", GetType(Integer))
                                    mdtbDENP.Columns.Add("カラー", GetType(Integer))
                                    mdtbDENP.Columns.Add("サイズ", GetType(Integer))
                                    mdtbDENP.Columns.Add("DENP", GetType(Integer))
                                    KeyC(0) = mdtbDENP.Columns("店舗")
                                    KeyC(1) = mdtbDENP.Columns("カラー")
                                    KeyC(2) = mdtbDENP.Columns("サイズ")
                                    mdtbDENP.PrimaryKey = KeyC
                                End If
                                mobjBunpai.mintDENP = 0
                                KeyV(0) = CInt(mdtb明細.Rows(intI).Item(0))
                                ' Colour and size are read back from the column name, '売' followed
                                ' by two 4-digit fields. For example, '売00120003' gives colour 12
                                ' and size 3.
                                KeyV(1) = CInt(Mid(mdtb明細.Columns(intCol).ColumnName, 2, 4))
                                KeyV(2) = CInt(Mid(mdtb明細.Columns(intCol).ColumnName, 6, 4))
                                ' A new mdtbDENP row with DENP 0 is added only for a nonzero
                                ' quantity. With quantity 0 and no cached row, DenpDR stays
                                ' Nothing and the next block skips it.
                                DenpDR = Me.mdtbDENP.Rows.Find(KeyV)
                                If DenpDR Is Nothing Then
                                    If intWork = 0 Then
                                    Else
                                        DenpDR = Me.mdtbDENP.NewRow
                                        DenpDR.Item("店舗") = KeyV(0)
                                        DenpDR.Item("カラー") = KeyV(1)
                                        DenpDR.Item("サイズ") = KeyV(2)
                                        DenpDR.Item("DENP") = 0
                                        Me.mdtbDENP.Rows.Add(DenpDR)
                                    End If
                                Else
                                    mobjBunpai.mintDENP = DenpDR.Item("DENP")
                                End If

                                ' A serial is fetched only when none is cached for this store,
                                ' colour and size. It is then stored in the row so later runs
                                ' reuse it.
                                If mobjBunpai.mintDENP = 0 And intWork <> 0 Then
                                    '+++++++++++++++++++++++++++++++
                                    '   移動連番の取得
                                    '+++++++++++++++++++++++++++++++
                                    mobjBunpai.mintDENP = fnc移動連番取得()
                                    DenpDR.Item("DENP") = mobjBunpai.mintDENP
                                End If

                                '分配情報取得
                                wkblnFound = mobjBunpai.Fnc分配_Read("")

                                ' A quantity of 0 only deletes an existing record. A nonzero
                                ' quantity updates the record Fnc分配_Read found or inserts a new
                                ' one, and either path adds one to intCount.
                                If intWork = 0 Then
                                    If wkblnFound Then
                                        '分配情報削除
                                        wkblnResult = mobjBunpai.fnc分配_削除()
                                    End If
                                Else
                                    ReDim mobjBunpai.mudtBUNPAI(0)
                                    ' The record moves intWork pieces of this SKU from the first
                                    ' head-office store, mintJLine(0), to store intI.
                                    mobjBunpai.mudtBUNPAI(0).mintTENPO = mdtb明細.Rows(mintJLine(0)).Item(0)
                                    mobjBunpai.mudtBUNPAI(0).mintMGYO = 0
                                    mobjBunpai.mudtBUNPAI(0).mintGYO = 1
                                    mobjBunpai.mudtBUNPAI(0).mstrHINBAN = SelRow("品番").ToString
                                    mobjBunpai.mudtBUNPAI(0).mintCOLONO = KeyV(1)
                                    mobjBunpai.mudtBUNPAI(0).mintSIZENO = KeyV(2)
                                    ' KeyV(0) switches to the head-office store only after the
                                    ' mdtbDENP work, so the serial cache stays keyed by
                                    ' destination store while the JAN comes from the head-office
                                    ' entry.
                                    KeyV(0) = CInt(mdtb明細.Rows(mintJLine(0)).Item(0))
                                    DenpDR = Me.mdtbJAN.Rows.Find(KeyV)
                                    If DenpDR Is Nothing Then
                                        mobjBunpai.mudtBUNPAI(0).mlngJAN = 0
                                    Else
                                        mobjBunpai.mudtBUNPAI(0).mlngJAN = DenpDR.Item("JAN")
                                    End If
                                    mobjBunpai.mudtBUNPAI(0).mintOUTTENPO = mdtb明細.Rows(intI).Item(0)
                                    mobjBunpai.mudtBUNPAI(0).mintKOSU = intWork
                                    mobjBunpai.mudtBUNPAI(0).mintPRDATE = 0
                                    mobjBunpai.mintBUNPAI_Max = mobjBunpai.mudtBUNPAI.Length
                                    If wkblnFound Then
                                        wkblnResult = mobjBunpai.fnc分配_変更()
                                        intCount += 1
                                    Else
                                        '分配情報新規
                                        wkblnResult = mobjBunpai.fnc分配_新規()
                                        intCount += 1
                                    End If
                                    If wkblnResult = False Then
                                        gobjCommDB.FncGET_MSG(157, 20)
                                        Me.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                                        Me.CntFP.cntsubFP_Disp(5)
                                        ' Leaves both loops, so the error stays shown and no later
                                        ' SKU block is written.
                                        Exit Select
                                    End If
                                End If
                            End If
                        Next
                    Next
                    ' The record array is emptied. The count message appears only when the last
                    ' write or delete returned True, so a run that touched nothing shows no
                    ' message.
                    ReDim mobjBunpai.mudtBUNPAI(-1)
                    If wkblnResult = True Then
                        gobjCommDB.FncGET_MSG(157, 84)
                        Me.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & Format(intCount, "#0") & gobjCommDB.mstrMsg_2
                        Me.CntFP.cntsubFP_Disp(5)
                    End If
                End If
            Case F配分印字
                ' Starts SK5009.exe from the application folder and waits until it exits (Wait
                ' True, Timeout -1) before focus returns to the grid.
                Shell(Application.StartupPath & "\SK5009.exe", AppWinStyle.NormalFocus, True, -1)
        End Select
        'フォーカス
        Me.mrs表8明細.Focus()

        ' マウスカーソルを元に戻す
        Me.Cursor = Cursors.Default

        'Function Key 初期化
        e = 0

    End Sub

#End Region

#Region "集計処理"

    ''' <summary>
    ''' Fills mdtb合計 from SelRow and mdtb明細 from two aggregation passes, then sets the TTL row and
    ''' binds both grids. Pass 1 (gintDataTableNo 1) gives per-SKU totals over all stores, fixes the
    ''' SKU block order and supplies each block's 仕入数 header. Pass 2 (gintDataTableNo 2) adds each
    ''' listed store's 売 and 在 and zeroes its Ｆ. Returns True when the grid is ready.
    ''' </summary>
    Private Function fnc明細集計() As Boolean
        Dim intI As Integer
        Dim strKey As String
        Dim decKosu, decZaikosu As Decimal
        Dim DR As DataRow
        Dim intPbar, intColor, intEdDate, intSize, intStDate, intTENPO As Integer
        Dim keyC(2) As DataColumn
        Dim keyV(2) As Object
        Dim lngOldSyohn As Long
        Dim intOldTENPO As Integer = 0
        lngOldSyohn = 0

        ''進捗状況バー表示
        Me.CntFP.mcntFPintPbar(0) = 20
        Me.CntFP.mcntFPintPbar(1) = 1
        Me.CntFP.cntsubFP_Disp(6)

        Dim blnResult As Boolean
        Dim intLoopC, intLoopC2 As Integer
        Dim intCol As Integer

        '品番マスタ有り無しチェック
        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                Me.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            Me.CntFP.cntsubFP_Disp(5)
        End With

        '合計テーブルの列を作成
        Me.mdtb合計.Clear()
        ' Only columns beyond those already present are added, so a repeated call adds none. The
        ' single row then copies every SelRow value by column name.
        For intI = Me.mdtb合計.Columns.Count To SelRow.Table.Columns.Count - 1
            Me.mdtb合計.Columns.Add(SelRow.Table.Columns(intI).ColumnName, SelRow.Table.Columns(intI).DataType)
        Next intI

        ''データセット
        DR = Me.mdtb合計.NewRow
        For intI = 0 To SelRow.Table.Columns.Count - 1
            strKey = SelRow.Table.Columns(intI).ColumnName
            DR.Item(strKey) = SelRow.Item(strKey)
        Next
        Me.mdtb合計.Rows.Add(DR)

        mFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        mFrm集計明細.gobjCommDB = gobjCommDB
        With mFrm集計明細
            '((集計設定))
            '==============================================
            '各パラメータセット初期設定
            '==============================================
            .subPara_new()
            '出力テーブル指定（指定可能・必須）　
            '1=G_サイズ内訳集計_集計テーブルＡ/2=G_サイズ内訳集計_集計テーブルＢ
            .gintDataTableNo = 1
            '２．ばらタイプフラグ　【１】　指定可能（※初期値：０）
            '   ０＝ばら指定無し
            '   １＝ばら(1)：サイズカラー(1日単位（売仕在）)
            '   ２＝ばら(2)：サイズカラー（日付無し）
            '   ３＝ばら(3)：シーズン（月単位コード）
            .gintBaraType = 0

            '４．ＳＫＵ表示フラグ　【１】　指定可能  （※初期値：ＳＫＵ非表示）
            '   ０、１＝ＳＫＵ非表示
            '   ２＝　　ＳＫＵ表示
            .gblnFrmDisp = True

            .gintTanaDate = 0

            '*****上記初期設定以外のパラメータ

            .WindowState = System.Windows.Forms.FormWindowState.Minimized
            '集計項目パラメータ　ParaItems
            .gPara基本(1).intGroup = 7         '表頭①指定可能
            .gPara基本(3).intGroup = 4         '表頭②指定可能
            .gPara基本(6).intGroup = 5         '表頭③指定可能
            .gPara基本(8).intGroup = 6         '表頭④指定可能
            .gPara基本(10).intGroup = 3         '累計年データ指定フラグ
            .gPara基本(26).intGroup = 2         '集計キー
            .gPara基本(27).intGroup = 0
            .gPara基本(28).intGroup = 1

            '出力項目パラメータ　ParaItems
            .gPara取得(41).blnGetFlag = True      '	期首在庫金額
            .gPara取得(42).blnGetFlag = True      '	売上消費税額計
            .gPara取得(43).blnGetFlag = True      '	売変対象額

            .gPara取得(1).blnGetFlag = True      '	売上数
            .gPara取得(1).intTotal41 = 1
            .gPara取得(7).blnGetFlag = True      '	仕入数
            .gPara取得(7).intTotal41 = 1
            .gPara取得(8).blnGetFlag = True      '	在庫数
            .gPara取得(8).intTotal41 = 1
            .gPara取得(10).blnGetFlag = True      '	累計売上数
            .gPara取得(10).intTotal41 = 1

            ''配分印字戻り値が無い為、ダミーとして入れます
            .gPara取得(F配分印字).blnGetFlag = True      '	配分印字
            .gPara取得(F配分印字).intTotal41 = (-1)

            ''実行戻り値が無い為、ダミーとして入れます
            .gPara取得(F実行).blnGetFlag = True      '	実行
            .gPara取得(F実行).intTotal41 = 1

            .gPara取得(14).blnGetFlag = True      '	表頭①期末在庫
            .gPara取得(14).intTotal41 = 1
            .gPara取得(14).intTotal42 = 1
            .gPara取得(15).blnGetFlag = True      '	　　②期末在庫
            .gPara取得(15).intTotal41 = 1
            .gPara取得(15).intTotal42 = 1
            .gPara取得(17).blnGetFlag = True      '	累計売上数
            .gPara取得(17).intTotal41 = 1
            .gPara取得(18).blnGetFlag = True      '	初年度累計売上数
            .gPara取得(18).intTotal41 = 1

            .gPara取得(23).blnGetFlag = True      '	当年調整数
            .gPara取得(23).intTotal41 = (-1)
            .gPara取得(23).intTotal43 = 1
            .gPara取得(24).blnGetFlag = True      '	累計調整数
            .gPara取得(24).intTotal41 = (-1)
            .gPara取得(24).intTotal43 = 1

            '明細出力用パラメータ
            .gPara明細(1).blnGetFlag = True      '	売上数

            '集計ヒントの初期化
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "        '売上累積
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "  '累計売上累積
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "            '仮納品累積
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ " '期間別在庫累積

            '項目YYY　パラメータ ParaItems
            .gPara基本(26).blnWhereFlag = True
            ' Both ends of the 品番 range are SelRow's 品番, so both passes cover this one product.
            .gstrHINBANFrom = SelRow("品番").ToString
            .gstrHINBANTo = SelRow("品番").ToString

            ''''●●● 日付管理クラス　＊＊＊
            With gobj日付管理

                ''２－１．開始日付
                .mintStartDate = Me.mint基準日

                ''２－２．終了日付（初期値：同月時　前月３月後　同日付：　異月時　当月末日付）
                .mintEndDate = .mintStartDate

                ''日付管理の初期化
                .Fnc日付範囲取得()
            End With

            ''２－３．抽出範囲設定用　日付管理 開始日付
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
                ' The range radio buttons pick the plain, 週 or 月 start and end from gobj日付管理,
                ' which was given mint基準日 as both start and end. With none checked, both dates
                ' stay 0.
                intStDate = gobj日付管理.mintStartDate
                intEdDate = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
                intStDate = gobj日付管理.mintStart週日付
                intEdDate = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
                intStDate = gobj日付管理.mintStart月日付
                intEdDate = gobj日付管理.mintEnd月日付
            End If

            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intStDate
            .gPara基本(1).lngTo = intEdDate

            .gintDataTableNo = 1

            '**************************************************************
            '   単項目集計処理
            '**************************************************************
            .ShowDialog()

            Me.CntFP.mcntFPintPbar(1) += 1
            Me.CntFP.cntsubFP_Disp(6)

            Me.mdtbTTL.Clear()
            ' mdtbTTL keeps its columns across calls and is keyed by store, colour and size.
            If mdtbTTL.Columns.Count = 0 Then
                mdtbTTL.Columns.Add("店舗", GetType(Integer))
                mdtbTTL.Columns.Add("カラー", GetType(Integer))
                mdtbTTL.Columns.Add("サイズ", GetType(Integer))
                mdtbTTL.Columns.Add("売上数", GetType(Decimal))
                mdtbTTL.Columns.Add("仕入数", GetType(Decimal))
                mdtbTTL.Columns.Add("在庫数", GetType(Decimal))
            End If
            keyC(0) = mdtbTTL.Columns("店舗")
            keyC(1) = mdtbTTL.Columns("カラー")
            keyC(2) = mdtbTTL.Columns("サイズ")
            mdtbTTL.PrimaryKey = keyC

            '進捗率セット
            intPbar = fncSetPBar(10, .gudtOutTable_1.Rows.Count, Me.CntFP.mcntFPintPbar(0), Me.CntFP.mcntFPintPbar(1), 10)
            Me.CntFP.cntsubFP_Disp(6)

            ''２－２．本社
            ReDim gobjSyohn.mudtSYOHN(0)

            ' The product master is looked up only when store or product code differs from the
            ' previous row. Otherwise blnResult and the entry from that earlier lookup are reused,
            ' so a failed lookup also skips the following rows with the same key.
            For intLoopC = 0 To .gudtOutTable_1.Rows.Count - 1

                Me.CntFP.mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)

                '初期化
                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_1.Rows(intLoopC).Item("GTENPO")
                gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_1.Rows(intLoopC).Item("GSYOHN")

                ''前レコードとコードが異なるとき
                If lngOldSyohn <> gobjSyohn.mudtSYOHN(0).mlngCD Or intOldTENPO <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    ''商品マスター検索
                    blnResult = gobjSyohn.fnc商品_get()
                End If
                If blnResult = True Then
                    ''データセット
                    '---------------------------------------------------------------
                    '  (1)前レコード数がゼロ
                    '       デフォルトのレコードをセット
                    '  (2)前レコードとコードが異なる場合
                    '       デフォルトのレコードをセット
                    '       新規レコードを追加
                    '  (3)前レコードとコードが同じ場合
                    '       既存のレコードを更新
                    '---------------------------------------------------------------
                    keyV(0) = gobjSyohn.mudtSYOHN(0).mintTENPO
                    ' Colour and size come from the product master entry, not from the aggregation
                    ' row.
                    keyV(1) = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    keyV(2) = gobjSyohn.mudtSYOHN(0).mintSIZENO

                    ''JAN情報用
                    If mdtbJAN.Columns.Count = 0 Then
                        mdtbJAN.Columns.Add("店舗", GetType(Integer))
                        mdtbJAN.Columns.Add("カラー", GetType(Integer))
                        mdtbJAN.Columns.Add("サイズ", GetType(Integer))
                        mdtbJAN.Columns.Add("JAN", GetType(Long))
                        keyC(0) = mdtbJAN.Columns("店舗")
                        keyC(1) = mdtbJAN.Columns("カラー")
                        keyC(2) = mdtbJAN.Columns("サイズ")

                        mdtbJAN.PrimaryKey = keyC
                    End If
                    ' mdtbJAN keeps the first product code seen for each store, colour and size.
                    DR = mdtbJAN.Rows.Find(keyV)
                    If DR Is Nothing Then
                        DR = mdtbJAN.NewRow
                        DR.Item("店舗") = CInt(keyV(0))
                        DR.Item("カラー") = CInt(keyV(1))
                        DR.Item("サイズ") = CInt(keyV(2))
                        DR.Item("JAN") = gobjSyohn.mudtSYOHN(0).mlngCD
                        mdtbJAN.Rows.Add(DR)
                    End If

                    ' The store is forced to 0, so mdtbTTL sums all stores into one row per colour
                    ' and size.
                    keyV(0) = 0

                    '   SKU別数量集計
                    DR = mdtbTTL.Rows.Find(keyV)
                    If DR Is Nothing Then
                        DR = mdtbTTL.NewRow
                        DR.Item("店舗") = CInt(keyV(0))
                        DR.Item("カラー") = CInt(keyV(1))
                        DR.Item("サイズ") = CInt(keyV(2))
                        DR.Item("売上数") = CDec(.gudtOutTable_1.Rows(intLoopC).Item("TOT3_KOSU"))

                        '仕入月
                        If CInt(.gudtOutTable_1.Rows(intLoopC).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            ' 仕入数 counts only rows whose GDATE is on or after the product's
                            ' mintSSDATE. Earlier rows add 0.
                            DR.Item("仕入数") = CDec(.gudtOutTable_1.Rows(intLoopC).Item("TOT2_KOSU"))
                        Else
                            DR.Item("仕入数") = 0D
                        End If

                        DR.Item("在庫数") = CDec(.gudtOutTable_1.Rows(intLoopC).Item("TOT1_KOSU"))

                        mdtbTTL.Rows.Add(DR)
                    Else
                        DR.Item("売上数") = CDec(DR.Item("売上数")) + CDec(.gudtOutTable_1.Rows(intLoopC).Item("TOT3_KOSU"))

                        '仕入月
                        If CInt(.gudtOutTable_1.Rows(intLoopC).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            DR.Item("仕入数") = CDec(DR.Item("仕入数")) + CDec(.gudtOutTable_1.Rows(intLoopC).Item("TOT2_KOSU"))
                        End If

                        DR.Item("在庫数") = CDec(DR.Item("在庫数")) + CDec(.gudtOutTable_1.Rows(intLoopC).Item("TOT1_KOSU"))
                    End If
                End If
                'キー更新
                intOldTENPO = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngOldSyohn = gobjSyohn.mudtSYOHN(0).mlngCD
            Next intLoopC

            ReDim gobjSyohn.mudtSYOHN(-1)

            Me.CntFP.mcntFPintPbar(1) += intPbar \ 2
            Me.CntFP.cntsubFP_Disp(6)

            ' With no data, or no head-office row to allocate from, a message is shown, the form is
            ' closed and False is returned.
            If mdtbTTL.Rows.Count = 0 OrElse mintJLine Is Nothing Then
                gobjCommDB.FncGET_MSG(15, 0)
                MsgBox(gobjCommDB.mstrMsg_1, , "確認")
                Me.Close()
                Return False
            End If

            ' The view sorted by colour, size and store is copied into a clone that replaces
            ' mdtbTTL. SKU blocks are therefore added colour by colour with ascending sizes, which
            ' keeps each colour's blocks adjacent for the row-0 merge in subAddColumns.
            Dim dvwTable As DataView = mdtbTTL.DefaultView  'DataView取得
            Dim dtbSheetview As DataTable = mdtbTTL.Clone   'DataView用の空テーブルコピー
            Dim strSortProperty As String = "カラー, サイズ, 店舗"     'ソート項目
            dvwTable.Sort = strSortProperty
            For Each drv As DataRowView In dvwTable
                dtbSheetview.ImportRow(drv.Row) 'ソート後のデータをコピー
            Next drv
            mdtbTTL.Clear()
            mdtbTTL = dtbSheetview

            intPbar = fncSetPBar(30, mdtbTTL.Rows.Count, Me.CntFP.mcntFPintPbar(0), Me.CntFP.mcntFPintPbar(1), 10)
            Me.CntFP.cntsubFP_Disp(6)

            strKey = Nothing

            intColor = -1
            intSize = -1

            ' intLoopC2 stays 0, so pass-1 amounts go to the TTL row.
            intLoopC2 = 0

            For intLoopC = 0 To mdtbTTL.Rows.Count - 1
                Me.CntFP.mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)

                ' subAddColumns returns the 8-digit key in strKey even when the block already
                ' exists. The 仕入数 of the SKU's row becomes the block's header figure.
                If intColor <> CInt(mdtbTTL.Rows(intLoopC).Item("カラー")) Or intSize <> CInt(mdtbTTL.Rows(intLoopC).Item("サイズ")) Then

                    intColor = mdtbTTL.Rows(intLoopC).Item("カラー")
                    intSize = mdtbTTL.Rows(intLoopC).Item("サイズ")
                    '   仕入数（本部のみ取得）
                    decKosu = mdtbTTL.Rows(intLoopC).Item("仕入数")
                    subAddColumns(intColor, intSize, strKey, decKosu)
                End If

                '--- 売上
                decKosu = mdtbTTL.Rows(intLoopC).Item("売上数")

                ' subAddColumns starts every new cell at 0, so these additions never meet DBNull.
                ' For 在 the TTL value is later replaced by the store subtotal, while 売 keeps the
                ' pass-1 total.
                decZaikosu = CDec(mdtb明細.Rows(intLoopC2).Item("売" & strKey)) + decKosu
                mdtb明細.Rows(intLoopC2).Item("売" & strKey) = decZaikosu

                '--- 在庫
                decKosu = mdtbTTL.Rows(intLoopC).Item("在庫数")
                decZaikosu = CDec(mdtb明細.Rows(intLoopC2).Item("在" & strKey)) + decKosu
                mdtb明細.Rows(intLoopC2).Item("在" & strKey) = decZaikosu
            Next intLoopC

            Me.CntFP.mcntFPintPbar(1) += intPbar \ 2
            Me.CntFP.cntsubFP_Disp(6)

            '================================SKUフラグ設定７
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
                intStDate = gobj日付管理.mintStartDate
                intEdDate = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
                intStDate = gobj日付管理.mintStart週日付
                intEdDate = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
                intStDate = gobj日付管理.mintStart月日付
                intEdDate = gobj日付管理.mintEnd月日付
            End If

            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intStDate
            .gPara基本(1).lngTo = intEdDate

            ' Pass 2 output, gudtOutTable_2, is read per store.
            .gintDataTableNo = 2

            '**************************************************************
            '   単項目集計処理
            '**************************************************************
            .ShowDialog()

            intPbar = fncSetPBar(50, .gudtOutTable_2.Rows.Count, Me.CntFP.mcntFPintPbar(0), Me.CntFP.mcntFPintPbar(1), 40)
            Me.CntFP.cntsubFP_Disp(6)

            ' The key arrays shrink to one part because mdtb明細 is now searched by 店舗CD alone.
            ReDim keyC(0)
            ReDim keyV(0)

            keyC(0) = mdtb明細.Columns("店舗CD")
            mdtb明細.PrimaryKey = keyC

            strKey = Nothing
            intColor = -1
            intSize = -1

            ReDim gobjSyohn.mudtSYOHN(0)
            intOldTENPO = 0
            lngOldSyohn = 0

            For intLoopC = 0 To .gudtOutTable_2.Rows.Count - 1

                Me.CntFP.mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)

                '取得レコードの店舗コードを取得
                intTENPO = .gudtOutTable_2.Rows(intLoopC).Item("GTENPO")

                keyV(0) = intTENPO
                ' Rows for stores that are not listed are skipped.
                DR = mdtb明細.Rows.Find(keyV)
                If Not DR Is Nothing Then
                    '初期化
                    gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                    gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_2.Rows(intLoopC).Item("GTENPO")
                    gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_2.Rows(intLoopC).Item("GSYOHN")

                    ''前レコードとコードが異なるとき
                    If lngOldSyohn <> gobjSyohn.mudtSYOHN(0).mlngCD Or intOldTENPO <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                        ''商品マスター検索
                        blnResult = gobjSyohn.fnc商品_get()
                    End If
                    If blnResult = True Then
                        ' A SKU that appears only in pass 2 gets a new block whose header figure
                        ' is 0, the default of inKosu.
                        If intColor <> gobjSyohn.mudtSYOHN(0).mintCOLONO Or intSize <> gobjSyohn.mudtSYOHN(0).mintSIZENO Then
                            intColor = gobjSyohn.mudtSYOHN(0).mintCOLONO
                            intSize = gobjSyohn.mudtSYOHN(0).mintSIZENO
                            subAddColumns(intColor, intSize, strKey)
                        End If

                        '--- 売上
                        decKosu = .gudtOutTable_2.Rows(intLoopC).Item("TOT3_KOSU")
                        decZaikosu = CDec(DR.Item("売" & strKey)) + decKosu
                        DR.Item("売" & strKey) = decZaikosu

                        '--- 在庫
                        decKosu = .gudtOutTable_2.Rows(intLoopC).Item("TOT1_KOSU")
                        decZaikosu = CDec(DR.Item("在" & strKey)) + decKosu
                        DR.Item("在" & strKey) = decZaikosu

                        '--- ｸﾞﾚｰ有フラグ
                        DR.Item("Ｆ" & strKey) = 0

                    End If
                End If
                'キー更新
                intOldTENPO = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngOldSyohn = gobjSyohn.mudtSYOHN(0).mlngCD
            Next

            ReDim gobjSyohn.mudtSYOHN(-1)

        End With

        Me.CntFP.mcntFPintPbar(1) += intPbar \ 4
        Me.CntFP.cntsubFP_Disp(6)


        ' The summary grid shows the one-row copy of SelRow.
        Me.mrs表8合計.DataSource = Me.mdtb合計
        ''■■■小計設定■■■
        For intCol = 3 To mdtb明細.Columns.Count - 1 Step 3
            decZaikosu = 0
            For intLoopC = 1 To Me.mdtb明細.Rows.Count - 1
                decZaikosu = decZaikosu + CDec(Me.mdtb明細.Rows(intLoopC).Item(intCol))
            Next intLoopC

            mdtb明細.Rows(0).Item(intCol) = decZaikosu
        Next intCol

        Me.CntFP.mcntFPintPbar(1) += intPbar \ 4
        Me.CntFP.cntsubFP_Disp(6)

        ' TTL Ｆ is reset, then built as the sum of 在 over the head-office rows in mintJLine.
        ' Because every Ｆ starts at 0, this is the stock still free to allocate.
        For intCol = 2 To mdtb明細.Columns.Count - 1 Step 3
            mdtb明細.Rows(0).Item(intCol + 2) = 0D
        Next intCol

        For intI = 0 To mintJLine.Length - 1
            DR = mdtb明細.Rows(mintJLine(intI))
            For intCol = 2 To mdtb明細.Columns.Count - 1 Step 3
                ''本部分セット　無ければ０
                decZaikosu = CDec(mdtb明細.Rows(0).Item(intCol + 2)) + CDec(DR.Item(intCol + 1))
                mdtb明細.Rows(0).Item(intCol + 2) = decZaikosu
            Next intCol
        Next intI

        Me.CntFP.mcntFPintPbar(1) += intPbar \ 4
        Me.CntFP.cntsubFP_Disp(6)


        ''ＭｕｌｔｉＲｏｗｓheetにデータソースのセット
        Me.mrs表8明細.DataSource = Me.mdtb明細
        ' The TTL row is read-only.
        Me.mrs表8明細.MRows(0).Enabled = False

        ' The cursor starts on the first SKU's Ｆ cell (template column 2) in the row of the first
        ' store with 部課CD 0. mdtb店舗 row intI is grid row intI + 1. Before any SKU block exists, it
        ' falls back to column 0.
        For intI = 0 To Me.mdtb店舗.Rows.Count - 1
            If CInt(Me.mdtb店舗.Rows(intI).Item("部課CD")) = 0 Then
                If Me.mrs表8明細.Template.Cells.MaxColumns > 2 Then
                    Me.mrs表8明細.ActivePosition = New MPosition(intI + 1, 2, 0)
                Else
                    Me.mrs表8明細.ActivePosition = New MPosition(intI + 1, 0, 0)
                End If
                Exit For
            End If
        Next intI

        Me.CntFP.mcntFPstrMsg = ""
        Me.CntFP.cntsubFP_Disp(5)
        ' The bar is filled to its maximum.
        Me.CntFP.mcntFPintPbar(1) = Me.CntFP.mcntFPintPbar(0)
        Me.CntFP.cntsubFP_Disp(6)

        Return True

    End Function


#Region "明細項目追加処理"
    '
    '------------------------------------------------------------------------------
    '   項目追加処理
    '------------------------------------------------------------------------------
    Private Sub sub店舗_範囲_To_集計()
        ' Copies the codes of the stores ticked in the store selection form into
        ' gFrm集計明細.mudtTENPO_SET, packed from index 0 with mintTENPO_Free_MAX as their count, and
        ' turns on the 基本(3) filter. Example: ticks at entries 0 and 3 give a two-element array of
        ' those codes and a count of 2. No ticks leave an empty array and 0.
        Dim intMeisai_Max As Integer
        Dim intX As Integer
        Dim intF As Integer

        ''------------　店舗選択を集計に渡す
        intMeisai_Max = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max
        With gFrm集計明細
            intF = -1
            .gPara基本(3).blnWhereFlag = True
            .mudtTENPO_SET = New Integer(-1) {}
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            For intX = 0 To intMeisai_Max - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(intX).blnTSEL = True Then
                    intF = intF + 1
                    .mintTENPO_Free_MAX = intF + 1
                    ReDim Preserve .mudtTENPO_SET(intF)
                    .mudtTENPO_SET(intF) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(intX).intCd
                End If
            Next intX
        End With
    End Sub

    ''' <summary>
    ''' Works like the store version for the departments ticked in the department selection form: it
    ''' fills mudtBUMON_SET and mintBUMON_Free_MAX and turns on the 基本(6) filter.
    ''' </summary>
    Private Sub subｱｲﾃﾑ_範囲_To_集計()
        Dim intMeisai_Max As Integer
        Dim intX As Integer
        Dim intF As Integer

        ''------------　部門選択を集計に渡す
        intMeisai_Max = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mintBumon_Max
        With gFrm集計明細
            intF = -1
            .gPara基本(6).blnWhereFlag = True
            .mudtBUMON_SET = New Integer(-1) {}
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True
            For intX = 0 To intMeisai_Max - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(intX).blnBSEL = True Then
                    intF = intF + 1
                    .mintBUMON_Free_MAX = intF + 1
                    ReDim Preserve .mudtBUMON_SET(intF)
                    .mudtBUMON_SET(intF) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(intX).intCd
                End If
            Next intX
        End With
    End Sub


    ''' <summary>
    ''' Adds the three-column block (売, 在, Ｆ) for one colour and size to the grid template and to
    ''' mdtb明細, unless it exists. ColName always comes back as the 8-digit key, so colour 12 and
    ''' size 3 give '00120003', and callers reach the cells as '売', '在' or 'Ｆ' plus that key. inKosu
    ''' is shown in header row 2 only when the block is created.
    ''' </summary>
    Private Sub subAddColumns(ByVal inColor As Integer, ByVal inSize As Integer, ByRef ColName As String, Optional ByVal inKosu As Decimal = 0)
        Dim intCol As Integer
        Dim DR As DataRow
        Dim wkKeyC(0) As DataColumn
        Dim wkKeyV(0) As Object
        Dim inI As Integer
        Dim strField As String

        ColName = Format(inColor, "0000") & Format(inSize, "0000")

        ''すでに登録済みの時はリターン
        For intCol = 2 To Me.mdtb明細.Columns.Count - 1
            If Me.mdtb明細.Columns(intCol).ColumnName = "売" & ColName Then
                Exit Sub
            End If
        Next intCol

        ''カラーが変わった時のみカラーの基点行位置をセットする
        If Me.mintColor <> inColor Then
            Me.mintColor = inColor
            ''カラーの基点行位置をセット
            Me.mintCol = Me.mrs表8明細.Template.ColumnHeaders.MaxColumns
            ''３列未満の時は先頭列から
            If Me.mintCol < 3 Then
                Me.mintCol = 0
            End If
        End If

        Me.mobjTemplate = Me.mrs表8明細.Template

        With Me.mobjTemplate

            ''列数を３列追加
            intCol = .ColumnHeaders.MaxColumns
            ' The first block takes template columns 0–2, replacing the single starting column.
            ' Each later block is appended after the current last column.
            If intCol < 3 Then
                intCol = 0
                .ColumnHeaders.MaxColumns = 3
            Else
                .ColumnHeaders.MaxColumns = .ColumnHeaders.MaxColumns + 3
            End If

            ' Header rows 0 to 3 get the block colours. Row 2 then returns to window colours to
            ' show the figure.
            .ColumnHeaders(intCol, 0, intCol + 2, 3).BackColor = Color.RoyalBlue
            .ColumnHeaders(intCol, 0, intCol + 2, 3).ForeColor = Color.White
            .ColumnHeaders(intCol, 0, intCol + 2, 3).Font = New Font("ＭＳ ゴシック", 9)

            .ColumnHeaders.Merge(New TRange(Me.mintCol, 0, intCol + 2, 0))


            .ColumnHeaders(intCol, 2, intCol + 2, 2).BackColor = SystemColors.Window       ''"Window"
            .ColumnHeaders(intCol, 2, intCol + 2, 2).ForeColor = SystemColors.ControlText  ' "ControlText"

            .ColumnHeaders.Merge(New TRange(intCol, 2, intCol + 2, 2))
            .ColumnHeaders(intCol, 2).AlignHorizontal = AlignHorizontal.Right
            .ColumnHeaders(intCol, 2).Value = Format(inKosu, "#,##0")

            ' Colour and size names are looked up by CD, and each call sets the primary key of the
            ' shared tables gdtbカラー and gdtbサイズ. An unknown code shows '* 未登録(code) *'.
            wkKeyC(0) = gdtbカラー.Columns("CD")
            gdtbカラー.PrimaryKey = wkKeyC

            wkKeyV(0) = inColor

            DR = gdtbカラー.Rows.Find(wkKeyV)
            If DR Is Nothing Then
                .ColumnHeaders(intCol, 0).Caption = "* 未登録(" & Format(wkKeyV(0), "0000") & ") *"
            Else
                .ColumnHeaders(intCol, 0).Caption = DR("NM").ToString.Trim
            End If
            .ColumnHeaders.Merge(New TRange(intCol, 1, intCol + 2, 1))

            wkKeyC(0) = gdtbサイズ.Columns("CD")
            gdtbサイズ.PrimaryKey = wkKeyC

            wkKeyV(0) = inSize

            DR = gdtbサイズ.Rows.Find(wkKeyV)
            If DR Is Nothing Then
                .ColumnHeaders(intCol, 1).Caption = "* 未登録(" & Format(wkKeyV(0), "0000") & ") *"
            Else
                .ColumnHeaders(intCol, 1).Caption = DR("NM").ToString.Trim
            End If

            ' Row-3 captions and column widths come from items 103 to 105.
            .ColumnHeaders(intCol, 3).Caption = gudt項目Data(103).mstrName.Trim
            .ColumnHeaders(intCol + 1, 3).Caption = gudt項目Data(104).mstrName.Trim
            .ColumnHeaders(intCol + 2, 3).Caption = gudt項目Data(105).mstrName.Trim

            ' 列幅の設定
            .ColumnHeaders.SetColumnWidth(intCol, gudt項目Data(103).mintPosX)
            .ColumnHeaders.SetColumnWidth(intCol + 1, gudt項目Data(104).mintPosX)
            .ColumnHeaders.SetColumnWidth(intCol + 2, gudt項目Data(105).mintPosX)


            ''行のデータ・フィールドとカラムを関連付け
            .Cells(intCol, 0).DataField = "売" & ColName
            .Cells(intCol + 1, 0).DataField = "在" & ColName
            .Cells(intCol + 2, 0).DataField = "Ｆ" & ColName

            ' エディットテキストのセットアップ
            .Cells(intCol, 0, intCol + 2, 0).Font = New Font("ＭＳ ゴシック", 9)
            .Cells(intCol, 0, intCol + 2, 0).Editor = mobjEditor
            ' All three cells are read-only except Ｆ, the only entry cell. 売 is shown in blue.
            .Cells(intCol, 0, intCol + 2, 0).Enabled = False

            .Cells(intCol, 0, intCol + 2, 0).DisabledForeColor = SystemColors.ControlText    '"ControlText"
            .Cells(intCol + 2, 0).Enabled = True

            .Cells(intCol, 0).DisabledForeColor = Color.Blue
            .Cells(intCol, 0, intCol + 2, 0).SetBorder(New BorderLine(SystemColors.ControlText, BorderLineStyle.Thin), Borders.All)
        End With

        Me.mrs表8明細.Template = Me.mobjTemplate


        ''列の展開
        For intCol = Me.mdtb明細.Columns.Count To Me.mrs表8明細.Template.Cells.MaxColumns + 1
            strField = Me.mrs表8明細.Template.Cells(intCol - 2, 0).DataField
            Me.mdtb明細.Columns.Add(strField, GetType(Decimal))
        Next intCol

        ' The table is re-keyed by 店舗CD and the new cells are zeroed in the TTL row and every
        ' listed store row, so later CDec sums never meet DBNull.
        wkKeyC(0) = Me.mdtb明細.Columns("店舗CD")
        Me.mdtb明細.PrimaryKey = wkKeyC

        Me.mdtb明細.Rows(0).Item("売" & ColName) = 0
        Me.mdtb明細.Rows(0).Item("在" & ColName) = 0
        Me.mdtb明細.Rows(0).Item("Ｆ" & ColName) = 0

        For inI = 0 To Me.mdtb店舗.Rows.Count - 1
            wkKeyV(0) = CInt(mdtb店舗.Rows(inI).Item("店舗CD"))
            DR = Me.mdtb明細.Rows.Find(wkKeyV)
            DR.Item("売" & ColName) = 0
            DR.Item("在" & ColName) = 0
            DR.Item("Ｆ" & ColName) = 0
        Next inI

    End Sub

    ''' <summary>
    ''' After an Ｆ entry is accepted, sets that SKU's TTL Ｆ to head-office 在 minus head-office Ｆ,
    ''' the stock still free. Example: 在 10 with 7 allocated leaves 3.
    ''' </summary>
    Private Sub mrs表8明細_CellValueChanged(sender As Object, e As GrapeCity.Win.ElTabelle.MCellValueChangedEventArgs) Handles mrs表8明細.CellValueChanged
        Dim intColumn As Integer
        Dim DR As DataRow
        Dim wkKeyV(0) As Object

        If mblnCheckCancel = True Then
            Exit Sub
        End If

        intColumn = e.Position.Column
        ' Only grid columns 2, 5, 8… (each block's Ｆ) are handled. Grid column c is table column c
        ' + 2, so c + 1 is 在 and c + 2 is Ｆ.
        If intColumn Mod 3 <> 2 Then
            Exit Sub
        End If

        ' The TTL row and head-office rows are ignored.
        If e.Position.MRow < 1 Then
            Exit Sub
        End If

        If CInt(mdtb店舗.Rows(e.Position.MRow - 1).Item("部課CD")) = 1 Then
            Exit Sub
        End If

        wkKeyV(0) = CInt(mdtb店舗.Rows(e.Position.MRow - 1).Item("店舗CD"))

        DR = mdtb明細.Rows.Find(wkKeyV)
        If DR Is Nothing = False Then
            ' The flag stops this write from re-entering the cell handlers.
            mblnCheckCancel = True
            mdtb明細.Rows(0).Item(intColumn + 2) = CDec(mdtb明細.Rows(mintJLine(0)).Item(intColumn + 1)) - CDec(mdtb明細.Rows(mintJLine(0)).Item(intColumn + 2))
            mblnCheckCancel = False
        End If


    End Sub

    ''' <summary>
    ''' Before an Ｆ entry is stored, adds up Ｆ over every store with 部課CD 0, using the new value for
    ''' the active row. Once the sum passes the first head-office store's 在, it shows a message and
    ''' cancels the edit; otherwise the sum goes into the head-office Ｆ. Example: with 在 10 and
    ''' another store already at 3, entering 8 gives 11 and is refused, while entering 4 gives 7 and
    ''' is kept.
    ''' </summary>
    Private Sub mrs表8明細_CellValueChanging(sender As Object, e As GrapeCity.Win.ElTabelle.MCellValueChangingEventArgs) Handles mrs表8明細.CellValueChanging
        Dim intColumn As Integer
        Dim DR As DataRow
        Dim intRs As Integer = 0
        Dim intJi As Integer = 0

        If mblnCheckCancel = True Then
            Exit Sub
        End If

        intColumn = e.Position.Column
        If intColumn Mod 3 <> 2 Then
            Exit Sub
        End If

        If e.Position.MRow < 1 Then
            Exit Sub
        End If

        If CInt(mdtb店舗.Rows(e.Position.MRow - 1).Item("部課CD")) = 1 Then
            Exit Sub
        End If

        '本部在庫数超の確認
        DR = mdtb明細.Rows(mintJLine(0))
        If DR Is Nothing = False Then
            For intJi = 1 To mdtb明細.Rows.Count - 1
                If CInt(mdtb店舗.Rows(intJi - 1).Item("部課CD")) = 0 Then
                    ' The active row's stored Ｆ still holds the old value, so e.Value takes its
                    ' place. Empty Ｆ cells count as 0.
                    If intJi = mrs表8明細.ActiveMRowIndex Then
                        intRs += CInt(e.Value)
                    Else
                        If mdtb明細.Rows(intJi).Item(intColumn + 2) Is DBNull.Value = False Then
                            intRs += CInt(mdtb明細.Rows(intJi).Item(intColumn + 2))
                        End If
                    End If
                End If
                ' The check runs after each row, so the message appears as soon as the running sum
                ' passes the stock.
                If intRs > CInt(DR(intColumn + 1)) Then
                    MsgBox("本部在庫数オーバー", , "確認")
                    e.Cancel = True
                    Exit Sub
                End If
            Next
            mblnCheckCancel = True
            DR(intColumn + 2) = intRs
            mblnCheckCancel = False
        End If
    End Sub
#End Region
#End Region
End Class
