' Shows, for the one product row handed in through ProSelRow, a per-store grid of sales, purchase
' and stock quantities split into color and size column groups, plus a one-row summary copied from
' that row. Load lays out the controls from gudt項目Data and builds the store rows, a ＴＴＬ row first
' and then the stores of the chosen groups. Shown sets up the function keys and calls fnc明細集計.
' That function runs the aggregation form twice: the first run creates the color/size column
' groups in sorted order, and the second adds each store's values into those columns. It calls
' subAddColumns to grow the grid template and mdtb明細 together. ProSelRow and mint基準日 must be set
' before the form is shown, and the 中止 and 表示 keys zero the values and rerun the aggregation.
Option Explicit On

Imports System.Data.OracleClient

Public Class Frm店別SKU別売上在庫数

    '----------------------------------------------------------------------------------------
    'Fキー定義
    '----------------------------------------------------------------------------------------
    Private Const F終了 As Integer = 1
    ''' <summary>
    ''' Each constant is both the index into the CntFP function-key arrays filled in Shown and the
    ''' key number compared in CntFP_cntFkey_Down; F終了 above is 1.
    ''' </summary>
    Private Const F中止 As Integer = 3
    Private Const F印刷 As Integer = 5
    Private Const F即印刷 As Integer = 6
    Private Const FＰＤＦ As Integer = 7
    Private Const FＣＳＶ As Integer = 8
    Private Const F在庫ﾌｫﾛｰ As Integer = 10
    Private Const F店間移動 As Integer = 11
    Private Const F表示 As Integer = 12

    '----------------------------------------------------------------------------------------
    '   モジュール変数定義
    '----------------------------------------------------------------------------------------
    Dim mdtb合計 As New DataTable
    ''' <summary>
    ''' Bound to mrs表7明細. Column 0 is 店舗CD (made primary key by subAddColumns), column 1 is 店舗名,
    ''' then Decimal columns named 売, 仕 or 在 plus an eight-digit color-size code. Row 0 is the ＴＴＬ
    ''' row with code 0; store rows follow in mdtb店舗 order.
    ''' </summary>
    Dim mdtb明細 As New DataTable
    ''' <summary>
    ''' Work table for the first aggregation pass, keyed on 店舗, カラー and サイズ; the store key is always
    ''' 0 there, so it totals across stores per color and size.
    ''' </summary>
    Dim mdtbTTL As New DataTable
    ''' <summary>
    ''' Product row supplied through ProSelRow; fnc明細集計 reads its 品番 and copies every column into
    ''' mdtb合計, so it must be set before Shown runs.
    ''' </summary>
    Dim SelRow As DataRow
    ''' <summary>
    ''' Aggregation form driven only through its public parameters and run with ShowDialog while
    ''' minimized; its output tables gudtOutTable_1 and gudtOutTable_2 feed the two passes of
    ''' fnc明細集計.
    ''' </summary>
    Dim mFrm集計明細 As New Frm集計明細.mFrm集計明細

    '＜項目の追加に必要な項目＞-----------
    Dim mobjTemplate As New GrapeCity.Win.ElTabelle.Template
    ''' <summary>
    ''' Editor of template cell (0,0), captured in Load and assigned to every column group added by
    ''' subAddColumns.
    ''' </summary>
    Dim mobjEditor As GrapeCity.Win.ElTabelle.Editors.GridEditor
    ''' <summary>
    ''' mintColor holds the color of the last group added and mintCol the template column where that
    ''' color's header merge starts, so all sizes of one color share one merged color caption.
    ''' </summary>
    Dim mintColor As Integer
    Dim mintCol As Integer
    '-------------------------------------
    Dim mdtb店舗 As New DataTable
    ''' <summary>
    ''' mdtb明細 row indexes of stores with 部課CD 1; Shown paints these rows with gColB本店.
    ''' </summary>
    Dim mintJigyobu() As Integer
    ''' <summary>
    ''' Group codes whose stores are listed; if it stays Nothing, Load adds no store rows.
    ''' </summary>
    Dim mintGroup() As Integer
    ''' <summary>
    ''' Base date as an eight-digit integer, set by the caller before showing; it seeds txt基準日 and
    ''' the period of the first aggregation pass.
    ''' </summary>
    Public mint基準日 As Integer

    ''' <summary>
    ''' Write-only entry point for the product row; the same row is passed on to the follow-up and
    ''' store-transfer dialogs.
    ''' </summary>
    Public WriteOnly Property ProSelRow() As DataRow
        Set(ByVal value As DataRow)
            SelRow = value
        End Set
    End Property

    ''' <summary>
    ''' Shift down switches CntFP to display mode 2 (KeyUp restores 1). F1 to F24 are mapped to 1 to
    ''' 24 by subtracting Keys.F1 and adding 1, so F10 gives 10, the value of F在庫ﾌｫﾛｰ. That number
    ''' is passed to cntFkey_Down_Chk.
    ''' </summary>
    Private Sub Frm店別SKU別売上在庫数_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '------------------------------------------------------------------------------------------------------------------------------
        '   キー制御
        '       Parameters：　sender,e  : Object, EventArgs
        '       戻り値　　　：
        '------------------------------------------------------------------------------------------------------------------------------
        If e.KeyCode = Keys.ShiftKey Then                           'SHIFT

            '－－－キー制御（ファンクション）－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            Me.CntFP.cntsubFP_Disp(2)
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－

        ElseIf e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F24 Then  'ファンクション

            '－－－－ファンクションキー制御－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            Me.CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        ElseIf e.KeyCode = Keys.Home Then
            ' Home opens the calendar for txt基準日 only while that box is enabled; gintTag 95 is set
            ' before calling subｶﾚﾝﾀﾞｰ処理.
            If txt基準日.Enabled = True Then
                gintTag = 95
                mFrmSK5006.subｶﾚﾝﾀﾞｰ処理(txt基準日)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Marks every key-up as handled, not only Shift.
    ''' </summary>
    Private Sub Frm店別SKU別売上在庫数_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        '------------------------------------------------------------------------------------------------------------------------------
        '   キー制御
        '       Parameters：　sender,e  : Object, EventArgs
        '       戻り値　　　：
        '------------------------------------------------------------------------------------------------------------------------------
        If e.KeyCode = Keys.ShiftKey Then   'SHIFT
            '－－－キー制御（ファンクション）－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            Me.CntFP.cntsubFP_Disp(1)
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Runs before Shown. It places controls from gudt項目Data, cuts the detail grid template to one
    ''' column, and builds mdtb明細 and mdtb店舗 with the ＴＴＬ row and the stores of the selected groups.
    ''' Redraw of mrs表7明細 and the wait cursor are switched off here and restored only at the end of
    ''' Shown.
    ''' </summary>
    Private Sub Frm店別SKU別売上在庫数_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '---------------------------------------------------------------------------
        '   明細シート初期化～
        '---------------------------------------------------------------------------
        Dim objAction(0) As GrapeCity.Win.ElTabelle.MKeyAction
        Dim intCount As Integer
        Dim intI As Integer
        Dim drowNew As DataRow

        Me.Cursor = Cursors.WaitCursor
        Me.mrs表7明細.Redraw = False
        ' Reset so the first subAddColumns call treats its color as new and starts the merge at
        ' column 0.
        mintColor = 0
        mintCol = 0
        '＜uklistからの設定部分＞------------------------------------------------------------------------------------
        'lbl基準日表示
        Me.lbl基準日.Visible = False
        Me.txt基準日.Visible = False
        Me.cbo基準日.Visible = False

        ' Items 95, 96 and 97 of gudt項目Data drive the base-date controls, the summary grid and the
        ' detail grid. A nonzero flag shows the control at the stored position; otherwise it stays
        ' hidden.
        If gudt項目Data(95).mintFlag <> 0 Then
            Me.lbl基準日.Visible = True
            Me.txt基準日.Visible = True
            Me.cbo基準日.Visible = True
            Me.lbl基準日.Top = gudt項目Data(95).mintPosY
            Me.lbl基準日.Left = gudt項目Data(95).mintPosX
            Me.txt基準日.Top = gudt項目Data(95).mintPosY
            ' The text box and the calendar combo are chained to the right of the label with a
            ' one-pixel gap, so only the label uses the stored X.
            Me.txt基準日.Left = Me.lbl基準日.Left + Me.lbl基準日.Width + 1
            Me.cbo基準日.Top = gudt項目Data(95).mintPosY
            Me.cbo基準日.Left = Me.txt基準日.Left + Me.txt基準日.Width + 1
        End If

        '合計表示
        mrs表7合計.Visible = False
        If gudt項目Data(96).mintFlag <> 0 Then
            mrs表7合計.Visible = True
            mrs表7合計.Top = gudt項目Data(96).mintPosY
            mrs表7合計.Left = gudt項目Data(96).mintPosX
        End If

        '明細表示
        mrs表7明細.Visible = False
        If gudt項目Data(97).mintFlag <> 0 Then
            mrs表7明細.Visible = True
            mrs表7明細.Top = gudt項目Data(97).mintPosY
            mrs表7明細.Left = gudt項目Data(97).mintPosX
        End If

        '並びを変える
        '項目幅
        mrs表7合計.CornerHeaders.SetColumnWidth(0, 130)    '未使用用空白

        ' Summary columns 0 to 18 take their widths from items 46 to 64 scaled to 80 percent; CInt
        ' rounds, so a stored width of 101 gives 81.
        mrs表7合計.ColumnHeaders.SetColumnWidth(0, CInt(gudt項目Data(46).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(1, CInt(gudt項目Data(47).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(2, CInt(gudt項目Data(48).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(3, CInt(gudt項目Data(49).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(4, CInt(gudt項目Data(50).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(5, CInt(gudt項目Data(51).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(6, CInt(gudt項目Data(52).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(7, CInt(gudt項目Data(53).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(8, CInt(gudt項目Data(54).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(9, CInt(gudt項目Data(55).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(10, CInt(gudt項目Data(56).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(11, CInt(gudt項目Data(57).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(12, CInt(gudt項目Data(58).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(13, CInt(gudt項目Data(59).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(14, CInt(gudt項目Data(60).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(15, CInt(gudt項目Data(61).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(16, CInt(gudt項目Data(62).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(17, CInt(gudt項目Data(63).mintPosX * 0.8))
        mrs表7合計.ColumnHeaders.SetColumnWidth(18, CInt(gudt項目Data(64).mintPosX * 0.8))
        '名前
        mrs表7合計.ColumnHeaders(0, 0).Value = gudt項目Data(46).mstrName.Trim
        mrs表7合計.ColumnHeaders(1, 0).Value = gudt項目Data(47).mstrName.Trim
        mrs表7合計.ColumnHeaders(2, 0).Value = gudt項目Data(48).mstrName.Trim
        mrs表7合計.ColumnHeaders(3, 0).Value = gudt項目Data(49).mstrName.Trim
        mrs表7合計.ColumnHeaders(4, 0).Value = gudt項目Data(50).mstrName.Trim
        mrs表7合計.ColumnHeaders(5, 0).Value = gudt項目Data(51).mstrName.Trim
        mrs表7合計.ColumnHeaders(6, 0).Value = gudt項目Data(52).mstrName.Trim
        mrs表7合計.ColumnHeaders(7, 0).Value = gudt項目Data(53).mstrName.Trim
        mrs表7合計.ColumnHeaders(8, 0).Value = gudt項目Data(54).mstrName.Trim
        mrs表7合計.ColumnHeaders(9, 0).Value = gudt項目Data(55).mstrName.Trim
        mrs表7合計.ColumnHeaders(10, 0).Value = gudt項目Data(56).mstrName.Trim
        mrs表7合計.ColumnHeaders(11, 0).Value = gudt項目Data(57).mstrName.Trim
        mrs表7合計.ColumnHeaders(12, 0).Value = gudt項目Data(58).mstrName.Trim
        mrs表7合計.ColumnHeaders(13, 0).Value = gudt項目Data(59).mstrName.Trim
        mrs表7合計.ColumnHeaders(14, 0).Value = gudt項目Data(60).mstrName.Trim
        mrs表7合計.ColumnHeaders(15, 0).Value = gudt項目Data(61).mstrName.Trim
        mrs表7合計.ColumnHeaders(16, 0).Value = gudt項目Data(62).mstrName.Trim
        mrs表7合計.ColumnHeaders(17, 0).Value = gudt項目Data(63).mstrName.Trim
        mrs表7合計.ColumnHeaders(18, 0).Value = gudt項目Data(64).mstrName.Trim
        '項目幅
        mrs表7明細.CornerHeaders.SetColumnWidth(0, 100)

        'テンプレートを取得します。
        mobjTemplate = Me.mrs表7明細.Template

        'テキストボックスのエディタ・クラスのインスタンスを取得します。
        mobjEditor = Me.mrs表7明細.Template.Cells(0, 0).Editor

        'なぜかテンプレートが　"C"　で始まる記号が付いた状態で使ってとなり列が作成されてしまう（原因不明）
        mobjTemplate.ColumnHeaders.MaxColumns = 1
        ' Leaves only the placeholder column that subAddColumns later overwrites, because it
        ' treats any template narrower than 3 columns as empty and starts at column 0.
        mobjTemplate.Cells.MaxColumns = 1

        ' Writing the template back applies the one-column limit to the grid itself.
        Me.mrs表7明細.Template = mobjTemplate  'テンプレートをテーブルに設定します。

        ' Rows are cleared and every column removed, from the last index down, leaving a table
        ' that gets only the two store columns below.
        mdtb明細.Clear()
        If mdtb明細.Columns.Count <> 0 Then
            For intCount = mdtb明細.Columns.Count - 1 To 0 Step -1
                mdtb明細.Columns.Remove(mdtb明細.Columns(intCount).ColumnName)
            Next
        End If

        mdtb明細.Columns.Add("店舗CD", Type.GetType("System.Int32"))
        mdtb明細.Columns.Add("店舗名", Type.GetType("System.String"))

        ' Row 0 is the ＴＴＬ row with store code 0; fnc明細集計 overwrites its value columns with the
        ' sums of all other rows.
        drowNew = mdtb明細.NewRow()
        drowNew.Item("店舗CD") = 0
        drowNew.Item("店舗名") = "ＴＴＬ"
        mdtb明細.Rows.Add(drowNew)

        ' mdtb店舗 is a form field, so its columns are added only once.
        If mdtb店舗.Columns.Count = 0 Then
            mdtb店舗.Columns.Add("店舗CD", Type.GetType("System.Int32"))
            mdtb店舗.Columns.Add("ｸﾞﾙｰﾌﾟ", Type.GetType("System.Int32"))
            mdtb店舗.Columns.Add("部課CD", Type.GetType("System.Int32"))
            mdtb店舗.Columns.Add("店舗名", Type.GetType("System.String"))
        End If

        'ｸﾞﾙｰﾌﾟ・店舗取得
        If gudt項目Data(1).mintFlag = 10 Then
            ' When item 1's flag is 10, the groups ticked in the store selection dialog are
            ' collected. Otherwise the group of the single store in txt店舗From is used, and if that
            ' store is not found mintGroup stays Nothing.
            For intI = 0 To gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET.Length - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(intI).blnGSEL = True Then
                    If mintGroup Is Nothing Then
                        ReDim mintGroup(0)
                    Else
                        ' ReDim Preserve to the current length grows the array by one, so the new
                        ' group goes into the last slot.
                        ReDim Preserve mintGroup(mintGroup.Length)
                    End If
                    mintGroup(mintGroup.Length - 1) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(intI).intGroup
                End If
            Next
        Else
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            ' CInt throws if txt店舗From holds non-numeric text.
            gobjTenpo.mudtTENPO(0).mintCD = CInt(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text)
            If gobjTenpo.fnc店舗_get = True Then
                ReDim mintGroup(0)
                mintGroup(0) = gobjTenpo.mudtTENPO(0).mintGRUP
            End If
        End If

        '条件に合う店舗をシートに追加
        For intI = 0 To gdtb店舗.Rows.Count - 1

            ' Each store of the global list is looked up through gobjTenpo, which takes its key in
            ' element 0; a store that is not found is skipped.
            gobjTenpo.mudtTENPO(0).mintKAISYA = gintIni会社
            gobjTenpo.mudtTENPO(0).mintCD = CInt(gdtb店舗.Rows(intI)("CD"))
            If gobjTenpo.fnc店舗_get = True Then
                If mintGroup Is Nothing Then
                    ' With no group list the loop ends at the first store found, so only the ＴＴＬ
                    ' row remains.
                    Exit For
                Else
                    ' The GoTo reaches CheckOK only on a group match; without a match Continue For
                    ' skips the store.
                    For intCount = 0 To mintGroup.Length - 1
                        If gobjTenpo.mudtTENPO(0).mintGRUP = mintGroup(intCount) Then
                            GoTo CheckOK
                        End If
                    Next
                    Continue For
CheckOK:
                    '事業部・本部
                    If gobjTenpo.mudtTENPO(0).mintBUKACD = 1 Then
                        '対象事業部・本部ｲﾝﾃﾞｯｸｽ取得（フォーマットの設定を行う際に使用）
                        If mintJigyobu Is Nothing Then
                            ReDim mintJigyobu(0)
                        Else
                            ReDim Preserve mintJigyobu(mintJigyobu.Length)
                        End If
                        ' The index is mdtb店舗's count plus one, which is the store's row in mdtb明細
                        ' because ＴＴＬ sits at row 0. For example, a store added after two others
                        ' lands at row 3.
                        mintJigyobu(mintJigyobu.Length - 1) = mdtb店舗.Rows.Count + 1

                    End If

                    ' Each store goes into both tables in the same order; subAddColumns finds
                    ' every mdtb店舗 code in mdtb明細, so the two must stay in step.
                    drowNew = mdtb店舗.NewRow()
                    drowNew.Item("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                    drowNew.Item("ｸﾞﾙｰﾌﾟ") = gobjTenpo.mudtTENPO(0).mintGRUP
                    drowNew.Item("部課CD") = gobjTenpo.mudtTENPO(0).mintBUKACD
                    drowNew.Item("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                    mdtb店舗.Rows.Add(drowNew)

                    drowNew = mdtb明細.NewRow()
                    drowNew.Item("店舗CD") = gobjTenpo.mudtTENPO(0).mintCD
                    drowNew.Item("店舗名") = gobjTenpo.mudtTENPO(0).mstrNM
                    mdtb明細.Rows.Add(drowNew)

                End If
            End If
        Next

        'Enterキー押下時に下の行へ行くように設定
        objAction(0) = GrapeCity.Win.ElTabelle.MKeyAction.[Next]
        ' Enter moves to the next cell of the detail grid.
        mrs表7明細.Shortcuts.Add(Keys.Return, objAction)

    End Sub
    ''' <summary>
    ''' Fills the header and function-key bar, shows the base date and runs the first aggregation.
    ''' Redraw, row colors and the cursor are restored only when the aggregation returns True.
    ''' </summary>
    Private Sub Frm店別SKU別売上在庫数_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        '---------------------------------------------------------------------------
        '   機能：画面表示処理
        '
        '   引数  ：なし
        '   戻り値：なし
        '---------------------------------------------------------------------------
        Dim intI As Integer

        ' The screen title comes from item 96's memo text.
        gHeaderTitle = gudt項目Data(96).mstrMemo1.TrimEnd()

        'ﾀｲﾄﾙ表示
        Me.CntHP.mcntHP_Init()
        Me.CntHP.mcntHP_NAME(0) = gHeaderTitle
        ' Header slots 1 to 9 are copied from the print range form; slot 11 gets the printer name
        ' only when one is defined.
        For intI = 1 To 9
            Me.CntHP.mcntHP_NAME(intI) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(intI)
        Next
        If Len(mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
            Me.CntHP.mcntHP_NAME(11) = mFrmSK5006.mXml画面定義.Xmlプリンター
        End If
        Me.CntHP.mcntHP_Disp()
        '＜uklistからの設定部分＞------------------------------------------------------------------------------------
        '--初期処理開始--------------------------------------------
        Me.CntFP.mcntFP_Init()
        '印刷・終了ファンクション

        '－－－キー制御（ファンクション）－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        Me.CntFP.mcntFPintF_FUNC(0) = True

        ' 戻る, フォロー and 店間移動 are always enabled, while print, immediate print, PDF and CSV follow
        ' gblnPrint. 中止 and 表示 start disabled.
        Me.CntFP.mcntFPintF_FUNC(F終了) = True                         '終了
        Me.CntFP.mcntFPstrL_NAME(F終了) = "F" & F終了
        Me.CntFP.mcntFPstrB_NAME(F終了) = "戻る"
        Me.CntFP.mcntFPcolBColor(F終了) = System.Drawing.Color.LightCoral
        Me.CntFP.mcntFPcolFColor(F終了) = System.Drawing.Color.Black

        Me.CntFP.mcntFPintF_FUNC(F中止) = False                         '中止
        Me.CntFP.mcntFPstrL_NAME(F中止) = "F" & F中止
        Me.CntFP.mcntFPstrB_NAME(F中止) = "中止"
        Me.CntFP.mcntFPcolBColor(F中止) = System.Drawing.Color.LightPink
        Me.CntFP.mcntFPcolFColor(F中止) = System.Drawing.Color.Red

        Me.CntFP.mcntFPintF_FUNC(F印刷) = gblnPrint                     '印刷
        Me.CntFP.mcntFPstrL_NAME(F印刷) = "F" & F印刷
        Me.CntFP.mcntFPstrB_NAME(F印刷) = "印刷"
        Me.CntFP.mcntFPcolBColor(F印刷) = gcolB表示
        Me.CntFP.mcntFPcolFColor(F印刷) = gcolF表示

        Me.CntFP.mcntFPintF_FUNC(F即印刷) = gblnPrint                   '即印刷
        Me.CntFP.mcntFPstrL_NAME(F即印刷) = "F" & F即印刷
        Me.CntFP.mcntFPstrB_NAME(F即印刷) = "即印刷"
        Me.CntFP.mcntFPcolBColor(F即印刷) = gcolB即印字
        Me.CntFP.mcntFPcolFColor(F即印刷) = gcolF即印字

        Me.CntFP.mcntFPintF_FUNC(FＰＤＦ) = gblnPrint                   'PDF
        Me.CntFP.mcntFPstrL_NAME(FＰＤＦ) = "F" & FＰＤＦ
        Me.CntFP.mcntFPstrB_NAME(FＰＤＦ) = "ＰＤＦ"
        Me.CntFP.mcntFPcolBColor(FＰＤＦ) = gcolBＰＤＦ
        Me.CntFP.mcntFPcolFColor(FＰＤＦ) = gcolFＰＤＦ

        Me.CntFP.mcntFPintF_FUNC(FＣＳＶ) = gblnPrint                   'CSV
        Me.CntFP.mcntFPstrL_NAME(FＣＳＶ) = "F" & FＣＳＶ
        Me.CntFP.mcntFPstrB_NAME(FＣＳＶ) = "ＣＳＶ"
        Me.CntFP.mcntFPcolBColor(FＣＳＶ) = gcolBＣＳＶ
        Me.CntFP.mcntFPcolFColor(FＣＳＶ) = gcolFＣＳＶ

        Me.CntFP.mcntFPintF_FUNC(F在庫ﾌｫﾛｰ) = True
        Me.CntFP.mcntFPstrL_NAME(F在庫ﾌｫﾛｰ) = "F" & F在庫ﾌｫﾛｰ
        Me.CntFP.mcntFPstrB_NAME(F在庫ﾌｫﾛｰ) = "フォロー"
        Me.CntFP.mcntFPcolBColor(F在庫ﾌｫﾛｰ) = gcolB在庫ﾌｫﾛｰ
        Me.CntFP.mcntFPcolFColor(F在庫ﾌｫﾛｰ) = gcolF在庫ﾌｫﾛｰ

        Me.CntFP.mcntFPintF_FUNC(F店間移動) = True
        Me.CntFP.mcntFPstrL_NAME(F店間移動) = "F" & F店間移動
        Me.CntFP.mcntFPstrB_NAME(F店間移動) = "店間移動"
        Me.CntFP.mcntFPcolBColor(F店間移動) = gcolB店間移動
        Me.CntFP.mcntFPcolFColor(F店間移動) = gcolF店間移動

        Me.CntFP.mcntFPintF_FUNC(F表示) = False
        Me.CntFP.mcntFPstrL_NAME(F表示) = "F" & F表示
        Me.CntFP.mcntFPstrB_NAME(F表示) = "表示"
        Me.CntFP.mcntFPcolBColor(F表示) = gcolB表示
        Me.CntFP.mcntFPcolFColor(F表示) = gcolF表示

        ' The base date cannot be edited here; the box and combo are disabled.
        Me.txt基準日.Enabled = False
        Me.cbo基準日.Enabled = False
        Me.CntFP.cntsubFP_Disp(1)
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        '入力項目の初期値を設定する。

        Me.txt基準日.Text = Format(mint基準日, "0000/00/00")

        ' Stores and the ＴＴＬ row already exist from Load. Columns are added during the
        ' aggregation. With no data the form is already closed.
        If fnc明細集計() = False Then Exit Sub

        Dim intCnt As Integer

        ' Colors are applied after fnc明細集計 has bound the DataSource: row 0 gets the ＴＴＬ color and
        ' the mintJigyobu rows the 本店 color.
        mrs表7明細.MRows(0).BackColor = gColBTTL
        If mintJigyobu IsNot Nothing Then
            For intCnt = 0 To mintJigyobu.Length - 1
                mrs表7明細.MRows(mintJigyobu(intCnt)).BackColor = gColB本店
            Next
        End If

        mrs表7明細.Redraw = True
        Me.mrs表7明細.Focus()

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Handles keys in two groups. The first Select handles closing and 中止. Unless gblnErr_On is
    ''' raised, the second Select opens the follow-up dialogs or reloads for 表示.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
        '－－－ファンクションキーダウン－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        'パラメータ　e　：　キーコード
        '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
        Dim intCount As Integer
        Dim intI As Integer
        Dim frmダイアログ As Frm本部SKU在庫ﾌｫﾛｰ表
        Dim frmダイアログ2 As Frm店間SKU移動表

        Me.Cursor = Cursors.WaitCursor

        Select Case e
            Case F終了
                'ﾒﾆｭｰへ
                Me.Close()

            Case F中止
                ' 中止 restores the base date text from the print range form, detaches the grid and
                ' zeroes every value column (index 2 up) of every row. This is needed because
                ' fnc明細集計 adds onto existing values; the column groups themselves remain.
                Me.txt基準日.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text

                Me.mrs表7明細.Redraw = False
                Me.mrs表7明細.DataSource = Nothing
                For intCount = 0 To mdtb明細.Rows.Count - 1
                    For intI = 2 To mdtb明細.Columns.Count - 1
                        mdtb明細.Rows(intCount)(intI) = 0
                    Next
                Next

                ' The return value is ignored; with no data the form has already been closed.
                fnc明細集計()

                mrs表7明細.MRows(0).BackColor = gColBTTL

                mrs表7明細.Redraw = True

        End Select

        ' When the global error flag is raised it is cleared, focus returns to the grid and the
        ' second group of actions is skipped.
        If gblnErr_On = True Then
            gblnErr_On = False
            Me.mrs表7明細.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Select Case e
            Case F印刷

            Case F即印刷

            Case FＰＤＦ

            Case FＣＳＶ

            Case F在庫ﾌｫﾛｰ
                ' Message 37 goes into the function bar while the dialog opens; DoEvents lets that
                ' text paint before ShowDialog blocks.
                Dim mMSG As clsCommDB.mclsCommDB = gobjCommDB
                If mMSG.FncGET_MSG(37, 37) = True Then
                    Me.CntFP.mcntFPstrMsg = mMSG.mstrMsg_1
                End If
                Me.CntFP.cntsubFP_Disp(5)
                mMSG = Nothing

                System.Windows.Forms.Application.DoEvents()
                frmダイアログ = New Frm本部SKU在庫ﾌｫﾛｰ表
                frmダイアログ.ProSelRow = SelRow
                ' The dialog gets the same product row and the base date as an integer made by
                ' removing the slashes from txt基準日; CInt throws if the text is not numeric.
                frmダイアログ.mint基準日 = CInt(Replace(txt基準日.Text, "/", ""))
                frmダイアログ.ShowDialog()
                frmダイアログ.Dispose()
                Me.CntFP.mcntFPstrMsg = ""
                Me.CntFP.cntsubFP_Disp(5)

            Case F店間移動
                Dim mMSG As clsCommDB.mclsCommDB = gobjCommDB
                If mMSG.FncGET_MSG(37, 37) = True Then
                    Me.CntFP.mcntFPstrMsg = mMSG.mstrMsg_1
                End If
                Me.CntFP.cntsubFP_Disp(5)
                mMSG = Nothing

                System.Windows.Forms.Application.DoEvents()
                frmダイアログ2 = New Frm店間SKU移動表
                frmダイアログ2.ProSelRow = SelRow
                frmダイアログ2.mint基準日 = CInt(Replace(txt基準日.Text, "/", ""))
                frmダイアログ2.ShowDialog()
                frmダイアログ2.Dispose()
                Me.CntFP.mcntFPstrMsg = ""
                Me.CntFP.cntsubFP_Disp(5)

            ' Same reload as 中止, but it keeps the base date currently in the text box.
            Case F表示
                Me.mrs表7明細.Redraw = False
                Me.mrs表7明細.DataSource = Nothing
                For intCount = 0 To mdtb明細.Rows.Count - 1
                    For intI = 2 To mdtb明細.Columns.Count - 1
                        mdtb明細.Rows(intCount)(intI) = 0
                    Next
                Next

                fnc明細集計()

                mrs表7明細.MRows(0).BackColor = gColBTTL

                Me.mrs表7明細.Redraw = True

                Me.mrs表7明細.Focus()

        End Select
        Me.mrs表7明細.Focus()
        Me.Cursor = Cursors.Default

        ' Assigning e only changes the local ByVal copy.
        e = 0
    End Sub

    ''' <summary>
    ''' Builds the summary row and all detail values for SelRow's 品番. Pass 1 runs table 1 over the
    ''' period derived from mint基準日 and adds the column groups in color, then size, order. Pass 2
    ''' runs table 2 over the period from txt基準日 and adds each store's quantities into its row.
    ''' Returns False after a message and closing the form when pass 1 yields nothing; otherwise it
    ''' returns True.
    ''' </summary>
    Private Function fnc明細集計() As Boolean
        Dim strBuff As String
        Dim decData As Decimal
        Dim decTan As Decimal
        Dim DRow As DataRow
        Dim intPbar As Integer
        Dim intSDate As Integer
        Dim intEDate As Integer
        Dim intColor As Integer
        Dim intSize As Integer
        Dim findColumn(2) As DataColumn
        Dim findKeys(2) As Object
        Dim lngWRK_SYOCD As Long
        Dim intWRK_TENCD As Integer
        Dim dataFlag As Boolean
        Dim intI As Integer
        Dim intK As Integer
        Dim colName As String

        '店間移動在庫表
        intWRK_TENCD = 0
        lngWRK_SYOCD = 0

        ' Progress bar: element 0 is the maximum (20) and element 1 the current position, redrawn
        ' with display mode 6.
        Me.CntFP.mcntFPintPbar(0) = 20
        Me.CntFP.mcntFPintPbar(1) = 1
        Me.CntFP.cntsubFP_Disp(6)

        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                Me.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
            Me.CntFP.cntsubFP_Disp(5)
        End With

        ' mdtb合計 keeps its columns between calls. The loop starts at the current column count, so
        ' the first call adds all of SelRow's columns and later calls add only columns beyond that
        ' count.
        mdtb合計.Clear()
        For intI = mdtb合計.Columns.Count To SelRow.Table.Columns.Count - 1
            mdtb合計.Columns.Add(SelRow.Table.Columns(intI).ColumnName, SelRow.Table.Columns(intI).DataType)
        Next

        ' One row copying every column of SelRow by name.
        DRow = mdtb合計.NewRow

        For intI = 0 To SelRow.Table.Columns.Count - 1
            strBuff = SelRow.Table.Columns(intI).ColumnName
            DRow(strBuff) = SelRow.Item(strBuff)
        Next
        mdtb合計.Rows.Add(DRow)

        'DBアクセス用変数の設定
        mFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        ' The aggregation form uses this form's database connection and common DB object.
        mFrm集計明細.gobjCommDB = gobjCommDB

        With mFrm集計明細
            'モジュール変数（パラメータ）を初期設定する
            .subPara_new()

            'メイン変数クリア
            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gintTanaDate = 0

            '非表示
            .WindowState = FormWindowState.Minimized
            '基本ｸﾞﾙｰﾌﾟ選択
            .gPara基本(1).intGroup = 7
            ' Group numbers are set for basic items 1, 3, 6, 8, 10, 26, 27 and 28 after
            ' subPara_new. The form then runs minimized, with only these public parameters as
            ' input.
            .gPara基本(3).intGroup = 4
            .gPara基本(6).intGroup = 5
            .gPara基本(8).intGroup = 6
            .gPara基本(10).intGroup = 3
            .gPara基本(26).intGroup = 2
            .gPara基本(27).intGroup = 0
            .gPara基本(28).intGroup = 1


            'データ項目設定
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

            '＜その他項目＞
            .gPara取得(14).blnGetFlag = True
            .gPara取得(14).intTotal41 = 1
            .gPara取得(14).intTotal42 = 1 'VALUEの数を取得
            .gPara取得(15).blnGetFlag = True
            .gPara取得(15).intTotal41 = 1
            .gPara取得(15).intTotal42 = 1 'VALUEの数を取得
            .gPara取得(17).blnGetFlag = True
            .gPara取得(17).intTotal41 = 1
            .gPara取得(18).blnGetFlag = True
            .gPara取得(18).intTotal41 = 1

            '値引き・割戻
            .gPara取得(23).blnGetFlag = True
            .gPara取得(23).intTotal41 = -1
            .gPara取得(23).intTotal43 = 1
            .gPara取得(24).blnGetFlag = True
            .gPara取得(24).intTotal41 = -1
            .gPara取得(24).intTotal43 = 1

            'データソート項目設定
            .gPara明細(1).blnGetFlag = True
            '抽出条件設定
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "      '｢売上｣
            ' Oracle optimizer hint text naming the index to use for the 売上, 仕入, 移動 and 在庫 tables.
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "      '｢仕入｣
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "      '｢移動｣
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ "     '｢在庫｣

            '＜品番項目開始終了＞
            '商品
            .gPara基本(26).blnWhereFlag = True
            ' From and To are both the selected row's 品番, so the aggregation covers just that
            ' product number.
            .gstrHINBANFrom = SelRow.Item("品番").ToString
            .gstrHINBANTo = SelRow.Item("品番").ToString
            '日付設定
            gobj日付管理.mintStartDate = mint基準日          'FROM日付
            ' Start and end are the same day; Fnc日付範囲取得 then fills the week and month bounds from
            ' it.
            gobj日付管理.mintEndDate = gobj日付管理.mintStartDate          'END日付
            gobj日付管理.Fnc日付範囲取得()

            ' The radio buttons on the print range form choose a day, week or month period; if
            ' none is checked, intSDate and intEDate stay 0.
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
                intSDate = gobj日付管理.mintStartDate
                intEDate = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
                intSDate = gobj日付管理.mintStart週日付
                intEDate = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
                intSDate = gobj日付管理.mintStart月日付
                intEDate = gobj日付管理.mintEnd月日付
            End If


            ' Basic item 1 filters on the chosen period, and table 1 selects the aggregated
            ' values.
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intSDate
            .gPara基本(1).lngTo = intEDate
            .gintDataTableNo = 1  '集計の値を使用する
            '出力データ確定
            .ShowDialog()


            Me.CntFP.mcntFPintPbar(1) += 1
            Me.CntFP.cntsubFP_Disp(6)      '画面

            mdtbTTL.Clear()

            If mdtbTTL.Columns.Count = 0 Then
                mdtbTTL.Columns.Add("店舗", Type.GetType("System.Int32"))
                mdtbTTL.Columns.Add("カラー", Type.GetType("System.Int32"))
                mdtbTTL.Columns.Add("サイズ", Type.GetType("System.Int32"))
                mdtbTTL.Columns.Add("売上数", Type.GetType("System.Decimal"))
                mdtbTTL.Columns.Add("仕入数", Type.GetType("System.Decimal"))
                mdtbTTL.Columns.Add("在庫数", Type.GetType("System.Decimal"))
            End If

            findColumn(0) = mdtbTTL.Columns("店舗")
            findColumn(1) = mdtbTTL.Columns("カラー")
            findColumn(2) = mdtbTTL.Columns("サイズ")
            ' A composite primary key on store, color and size lets Rows.Find locate the row to
            ' add into.
            mdtbTTL.PrimaryKey = findColumn

            ' The value from fncSetPBar is added back to the bar in halves, after this loop and
            ' after the column pass.
            intPbar = fncSetPBar(10, mFrm集計明細.gudtOutTable_1.Rows.Count, Me.CntFP.mcntFPintPbar(0), Me.CntFP.mcntFPintPbar(1), 10)
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            'プログレスバー設定
            Me.CntFP.cntsubFP_Disp(6)      '画面
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－

            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}

            ' gobjSyohn works on a one-element array. dataFlag keeps the last lookup result, so an
            ' output row that repeats the previous product and store reuses it without calling
            ' fnc商品_get again.
            dataFlag = False
            For intI = 0 To mFrm集計明細.gudtOutTable_1.Rows.Count - 1

                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                'プログレスバー設定
                Me.CntFP.mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)      '画面
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("GTENPO"))
                gobjSyohn.mudtSYOHN(0).mlngCD = CLng(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("GSYOHN"))

                If lngWRK_SYOCD <> gobjSyohn.mudtSYOHN(0).mlngCD Or intWRK_TENCD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    dataFlag = gobjSyohn.fnc商品_get()
                End If

                If dataFlag = True Then
                    ' The store key is fixed at 0, so this pass totals each color and size over
                    ' all stores. Color and size come from the product master, not from the output
                    ' row.
                    findKeys(0) = 0
                    findKeys(1) = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    findKeys(2) = gobjSyohn.mudtSYOHN(0).mintSIZENO

                    DRow = mdtbTTL.Rows.Find(findKeys)
                    If DRow Is Nothing Then

                        DRow = mdtbTTL.NewRow()
                        DRow.Item("店舗") = CInt(findKeys(0))
                        DRow.Item("カラー") = CInt(findKeys(1))
                        DRow.Item("サイズ") = CInt(findKeys(2))

                        ' Sales (TOT3_KOSU) and purchases (TOT2_KOSU) count only when GDATE is on
                        ' or after the product's mintSSDATE; earlier rows add 0 but still create
                        ' the key row.
                        If CInt(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            DRow("売上数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("TOT3_KOSU"))
                        Else
                            DRow("売上数") = 0D
                        End If

                        If CInt(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            DRow("仕入数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("TOT2_KOSU"))
                        Else
                            DRow("仕入数") = 0D
                        End If
                        ' Stock comes from the product's mdecZKOSU, not from the output row, and
                        ' is added once for each output row of that color and size.
                        DRow("在庫数") = gobjSyohn.mudtSYOHN(0).mdecZKOSU

                        mdtbTTL.Rows.Add(DRow)
                    Else

                        If CInt(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            DRow("売上数") = CDec(DRow("売上数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("TOT3_KOSU"))
                        End If

                        If CInt(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            DRow("仕入数") = CDec(DRow("仕入数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(intI).Item("TOT2_KOSU"))
                        End If

                        DRow("在庫数") = CDec(DRow("在庫数")) + gobjSyohn.mudtSYOHN(0).mdecZKOSU
                    End If
                End If

                intWRK_TENCD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngWRK_SYOCD = gobjSyohn.mudtSYOHN(0).mlngCD

            Next
            ' The one-element lookup array is replaced by an empty one after each pass.
            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data() {}

            Me.CntFP.mcntFPintPbar(1) += (intPbar \ 2)

            Me.CntFP.cntsubFP_Disp(6)      '画面

            ' With no rows, message 15 is shown and the form closes. Callers must stop on False,
            ' since neither grid has been bound.
            If mdtbTTL.Rows.Count = 0 Then
                '該当データがありません。
                gobjCommDB.FncGET_MSG(15, 0)
                MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly, "確認")
                Me.Close()
                Return False
            End If

            ' Rows are copied through a view sorted by color, size and store into a clone, so
            ' column groups are created in ascending color, then size, order. mdtbTTL then refers
            ' to the sorted copy.
            Dim dvTTL As DataView = mdtbTTL.DefaultView
            Dim newDT As DataTable = mdtbTTL.Clone
            'カラー / サイズ / 店舗 で並び替えをかける
            Dim objSortStr As String = "カラー, サイズ, 店舗"   '行を並び替える条件式。
            dvTTL.Sort = objSortStr
            For Each drv As DataRowView In dvTTL
                newDT.ImportRow(drv.Row)
            Next

            mdtbTTL.Clear()
            mdtbTTL = newDT

            intPbar = fncSetPBar(30, mdtbTTL.Rows.Count, Me.CntFP.mcntFPintPbar(0), Me.CntFP.mcntFPintPbar(1), 10)
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            'プログレスバー設定
            Me.CntFP.cntsubFP_Disp(6)      '画面
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－

            '
            '列の追加
            '
            colName = Nothing
            ' The -1 values make the first row count as a new color and size.
            intColor = -1
            intSize = -1
            intK = 0

            ' On each color-size change, subAddColumns builds the column group and returns its
            ' eight-digit code in colName. Values go into row intK, which stays 0 (the ＴＴＬ row)
            ' and is later replaced by the sums of the store rows.
            For intI = 0 To mdtbTTL.Rows.Count - 1
                Me.CntFP.mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)      '画面

                If intColor <> CInt(mdtbTTL.Rows(intI)("カラー")) Or _
                    intSize <> CInt(mdtbTTL.Rows(intI)("サイズ")) Then
                    intColor = CInt(mdtbTTL.Rows(intI)("カラー"))
                    intSize = CInt(mdtbTTL.Rows(intI)("サイズ"))

                    Call subAddColumns(intColor, intSize, colName)

                End If

                '
                '列に値を設定する
                '
                decTan = CDec(mdtbTTL.Rows(intI)("仕入数"))

                ' Values are added onto the current cell; subAddColumns set new columns to 0 for
                ' every row.
                decData = CDec(mdtb明細.Rows(intK)("仕" & colName)) + decTan
                mdtb明細.Rows(intK)("仕" & colName) = decData

                decTan = CDec(mdtbTTL.Rows(intI)("売上数"))

                decData = CDec(mdtb明細.Rows(intK)("売" & colName)) + decTan
                mdtb明細.Rows(intK)("売" & colName) = decData

                decTan = CDec(mdtbTTL.Rows(intI)("在庫数"))

                decData = CDec(mdtb明細.Rows(intK)("在" & colName)) + decTan
                mdtb明細.Rows(intK)("在" & colName) = decData

            Next

            Me.CntFP.mcntFPintPbar(1) += (intPbar \ 2)

            Me.CntFP.cntsubFP_Disp(6)      '画面

            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            gobj日付管理.mintStartDate = CInt(Replace(txt基準日.Text, "/", ""))
            gobj日付管理.mintEndDate = gobj日付管理.mintStartDate          'END日付

            gobj日付管理.Fnc日付範囲取得()
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked Then
                intSDate = gobj日付管理.mintStartDate
                intEDate = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked Then
                intSDate = gobj日付管理.mintStart週日付
                intEDate = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked Then
                gobj日付管理.Fnc年月範囲取得()

                intSDate = gobj日付管理.mintStart月日付
                intEDate = gobj日付管理.mintEnd月日付
            End If
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intSDate
            .gPara基本(1).lngTo = intEDate

            ' Runs the aggregation again on the same parameters, now with table 2 and the new
            ' period.
            .gintDataTableNo = 2  '売上POSの値を使用する
            .ShowDialog()

            intPbar = fncSetPBar(50, .gudtOutTable_2.Rows.Count, Me.CntFP.mcntFPintPbar(0), Me.CntFP.mcntFPintPbar(1), 30)
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
            'プログレスバー設定
            Me.CntFP.cntsubFP_Disp(6)      '画面
            '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－

            findKeys = New Object(0) {}
            ' findKeys is cut to one element because mdtb明細's primary key is the store code alone.
            ' Pass 1 always calls subAddColumns at least once, so that key exists before Find.
            colName = Nothing
            '列の追加
            intColor = -1
            intSize = -1
            '売上POSの仕入れ数、仕入、移動
            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}
            ' The lookup cache is reset so the first row calls fnc商品_get.
            intWRK_TENCD = 0
            lngWRK_SYOCD = 0
            For intK = 0 To mFrm集計明細.gudtOutTable_2.Rows.Count - 1
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
                'プログレスバー設定
                Me.CntFP.mcntFPintPbar(1) += 1
                Me.CntFP.cntsubFP_Disp(6)      '画面
                '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(mFrm集計明細.gudtOutTable_2.Rows(intK).Item("GTENPO"))
                gobjSyohn.mudtSYOHN(0).mlngCD = CLng(mFrm集計明細.gudtOutTable_2.Rows(intK).Item("GSYOHN"))

                If lngWRK_SYOCD <> gobjSyohn.mudtSYOHN(0).mlngCD Or intWRK_TENCD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then

                    dataFlag = gobjSyohn.fnc商品_get()
                End If

                If dataFlag = True Then
                    ' Columns are also created here for color-size pairs that pass 1 did not
                    ' produce. For pairs already present, subAddColumns returns at once but still
                    ' sets colName.
                    If intColor <> gobjSyohn.mudtSYOHN(0).mintCOLONO Or _
                        intSize <> gobjSyohn.mudtSYOHN(0).mintSIZENO Then

                        intColor = gobjSyohn.mudtSYOHN(0).mintCOLONO
                        intSize = gobjSyohn.mudtSYOHN(0).mintSIZENO

                        Call subAddColumns(intColor, intSize, colName)

                    End If

                    '
                    '列に値を設定する
                    '
                    ' Only rows whose GTENPO is a listed store are added. Stores outside the
                    ' chosen groups still cause columns to be created but add no values.
                    findKeys(0) = CInt(mFrm集計明細.gudtOutTable_2.Rows(intK).Item("GTENPO"))
                    DRow = mdtb明細.Rows.Find(findKeys)
                    If Not DRow Is Nothing Then

                        ' Store rows get TOT2_KOSU as purchases, TOT3_KOSU as sales and TOT1_KOSU
                        ' as stock, each added to the existing value; this pass applies no GDATE
                        ' check.
                        decTan = CDec(mFrm集計明細.gudtOutTable_2.Rows(intK).Item("TOT2_KOSU"))
                        decData = CDec(DRow("仕" & colName)) + decTan
                        DRow("仕" & colName) = decData

                        decTan = CDec(mFrm集計明細.gudtOutTable_2.Rows(intK).Item("TOT3_KOSU"))
                        decData = CDec(DRow("売" & colName)) + decTan
                        DRow("売" & colName) = decData

                        decTan = CDec(mFrm集計明細.gudtOutTable_2.Rows(intK).Item("TOT1_KOSU"))
                        decData = CDec(DRow("在" & colName)) + decTan
                        DRow("在" & colName) = decData

                    End If
                End If

                intWRK_TENCD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngWRK_SYOCD = gobjSyohn.mudtSYOHN(0).mlngCD

            Next

            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data() {}

        End With

        Me.CntFP.mcntFPintPbar(1) += (intPbar \ 3)

        Me.CntFP.cntsubFP_Disp(6)      '画面

        ' The summary grid shows the one-row copy of SelRow.
        Me.mrs表7合計.DataSource = mdtb合計

        ' For each value column, the ＴＴＬ row gets the sum of rows 1 to the end; for example, two
        ' stores with 売 values 3 and 5 give 8.
        For intI = 2 To mdtb明細.Columns.Count - 1
            decData = 0
            For intK = 1 To mdtb明細.Rows.Count - 1
                decData = decData + CDec(mdtb明細.Rows(intK).Item(intI))
            Next
            mdtb明細.Rows(0)(intI) = decData
        Next

        Me.CntFP.mcntFPintPbar(1) += (intPbar \ 3)

        Me.CntFP.cntsubFP_Disp(6)      '画面

        ' Binding after the totals lets the grid show the final values; the active cell starts on
        ' row 1, the first store.
        Me.mrs表7明細.DataSource = mdtb明細

        Me.mrs表7明細.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(1, 0, 0)
        Me.CntFP.mcntFPstrMsg = ""
        Me.CntFP.cntsubFP_Disp(5)

        ' The bar is set to its maximum at the end, whatever the increments added up to.
        Me.CntFP.mcntFPintPbar(1) = Me.CntFP.mcntFPintPbar(0)
        Me.CntFP.cntsubFP_Disp(6)      '画面

        Return True
    End Function
    ''' <summary>
    ''' Copies the store codes ticked in the store selection dialog into gFrm集計明細 (not the mFrm集計明細
    ''' instance used above) and sets basic item 3's where flag. ReDim to -1 empties the array, and
    ''' each ticked entry grows it by one: ticks at positions 0 and 3 give two codes and
    ''' mintTENPO_Free_MAX 2.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim intI As Integer
        Dim incount As Integer
        Dim intTENPOFREE_MAX As Integer
        intTENPOFREE_MAX = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max
        With gFrm集計明細
            incount = -1
            .gPara基本(3).blnWhereFlag = True
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For intI = 0 To intTENPOFREE_MAX - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(intI).blnTSEL = True Then
                    incount = incount + 1
                    .mintTENPO_Free_MAX = incount + 1
                    ReDim Preserve .mudtTENPO_SET(0 To incount)
                    .mudtTENPO_SET(incount) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(intI).intCd
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Same pattern for the departments ticked in the department selection dialog: the codes go
    ''' into gFrm集計明細's department set, and basic item 6's where flag is set.
    ''' </summary>
    Private Sub subｱｲﾃﾑ_範囲_To_集計()
        Dim intI As Integer
        Dim incount As Integer
        Dim intITEMFREE_MAX As Integer

        intITEMFREE_MAX = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mintBumon_Max
        With gFrm集計明細
            incount = -1
            .gPara基本(6).blnWhereFlag = True
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            For intI = 0 To intITEMFREE_MAX - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True Then
                    incount = incount + 1
                    .mintBUMON_Free_MAX = incount + 1
                    ReDim Preserve .mudtBUMON_SET(0 To incount)
                    .mudtBUMON_SET(incount) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' gintTag 65 is set before the calendar fills txt基準日.
    ''' </summary>
    Private Sub cbo基準日_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo基準日.Click
        '-------------------------------------------------------------------------------
        '   機能：カレンダーキー制御
        '       Parameters：sender,e  : Object, EventArgs
        '       戻り値　　：なし
        '
        '   備考：
        '-------------------------------------------------------------------------------
        gintTag = 65
        mFrmSK5006.subｶﾚﾝﾀﾞｰ処理(txt基準日)
        ' Focus then moves to the next control in tab order after txt基準日, wrapping at the end.
        Me.SelectNextControl(txt基準日, True, True, True, True)
    End Sub
    ''' <summary>
    ''' Adds a three-column group (売, 仕, 在) for one color and size to the grid template, plus
    ''' matching Decimal columns in mdtb明細, and returns the group's code in ColName. The code is the
    ''' color and the size, each padded to four digits: color 12 and size 3 give 00120003. If the
    ''' group already exists, it returns early with ColName set.
    ''' </summary>
    Private Sub subAddColumns(ByVal inColor As Integer, ByVal inSize As Integer, ByRef ColName As String)

        Dim intI As Integer        'ﾙｰﾌﾟｶｳﾝﾀ
        Dim drowNew As DataRow      '店舗ﾃｰﾌﾞﾙ行クラス
        Dim findColumn(0) As DataColumn
        Dim findKeys(0) As Object               '読込みキー(店舗)
        Dim intK As Integer
        Dim strField As String
        '
        ColName = Format(inColor, "0000") & Format(inSize, "0000")
        '
        '列が存在している場合は追加しない
        '
        For intI = 2 To mdtb明細.Columns.Count - 1
            If mdtb明細.Columns(intI).ColumnName = "仕" & ColName Then
                Return
            End If
        Next

        ' On a new color, the merge start moves to the current end of the template, or to 0 while
        ' only Load's placeholder column exists. Further sizes of the same color keep that start,
        ' so the color caption spans them.
        If mintColor <> inColor Then
            mintColor = inColor
            mintCol = mrs表7明細.Template.ColumnHeaders.MaxColumns
            If mintCol < 3 Then mintCol = 0
        End If

        'テンプレートを取得します。
        mobjTemplate = Me.mrs表7明細.Template
        With mobjTemplate
            '
            '項目追加 -----------------------------------------------------------------------
            '
            intI = .ColumnHeaders.MaxColumns
            If intI < 3 Then
                intI = 0
                .ColumnHeaders.MaxColumns = 3
            Else
                .ColumnHeaders.MaxColumns += 3
            End If

            'キャプションの書式設定
            .ColumnHeaders(intI, 0, intI + 2, 2).BackColor = Color.RoyalBlue    '背景色
            .ColumnHeaders(intI, 0, intI + 2, 2).ForeColor = Color.White    '文字色
            .ColumnHeaders(intI, 0, intI + 2, 2).Font = New Font("ＭＳ ゴシック", 9)
            'カラー
            .ColumnHeaders.Merge(New GrapeCity.Win.ElTabelle.TRange(mintCol, 0, intI + 2, 0))
            ' Color names come from gdtbカラー by CD, with the primary key set on each call so that
            ' Rows.Find works. An unknown code shows as 未登録 followed by its four-digit code.
            findColumn(0) = gdtbカラー.Columns("CD")
            gdtbカラー.PrimaryKey = findColumn
            findKeys(0) = inColor

            drowNew = gdtbカラー.Rows.Find(findKeys)

            If drowNew Is Nothing Then

                .ColumnHeaders(intI, 0).Caption = "* 未登録(" & Format(findKeys(0), "0000") & ") *"

            Else

                .ColumnHeaders(intI, 0).Caption = drowNew("NM").ToString.Trim
            End If

            'サイズ
            .ColumnHeaders.Merge(New GrapeCity.Win.ElTabelle.TRange(intI, 1, intI + 2, 1))
            findColumn(0) = gdtbサイズ.Columns("CD")
            gdtbサイズ.PrimaryKey = findColumn
            findKeys(0) = inSize
            drowNew = gdtbサイズ.Rows.Find(findKeys)

            If drowNew Is Nothing Then
                .ColumnHeaders(intI, 1).Caption = "* 未登録(" & Format(findKeys(0), "0000") & ") *"
            Else
                .ColumnHeaders(intI, 1).Caption = drowNew("NM").ToString.Trim

            End If

            '項目
            .ColumnHeaders(intI, 2).Caption = gudt項目Data(99).mstrName.Trim
            .ColumnHeaders(intI + 1, 2).Caption = gudt項目Data(98).mstrName.Trim
            .ColumnHeaders(intI + 2, 2).Caption = gudt項目Data(100).mstrName.Trim

            '列の幅を設定します。
            .ColumnHeaders.SetColumnWidth(intI, gudt項目Data(99).mintPosX)
            .ColumnHeaders.SetColumnWidth(intI + 1, gudt項目Data(98).mintPosX)
            .ColumnHeaders.SetColumnWidth(intI + 2, gudt項目Data(100).mintPosX)
            .Cells(intI, 0).DataField = "売" & ColName
            .Cells(intI + 1, 0).DataField = "仕" & ColName
            .Cells(intI + 2, 0).DataField = "在" & ColName

            .Cells(intI, 0, intI + 2, 0).Font = New Font("ＭＳ ゴシック", 9)
            '書式の設定
            .Cells(intI, 0, intI + 2, 0).Editor = mobjEditor
            ' The cells are read-only. The sales column shows in blue, and the other two in the
            ' control text color.
            .Cells(intI, 0, intI + 2, 0).Enabled = False                        '入力禁止の項目にする
            .Cells(intI, 0, intI + 2, 0).DisabledForeColor = SystemColors.ControlText
            .Cells(intI, 0).DisabledForeColor = Color.Blue
            '罫線
            .Cells(intI, 0, intI + 2, 0).SetBorder(New GrapeCity.Win.ElTabelle.BorderLine(SystemColors.ControlText, GrapeCity.Win.ElTabelle.BorderLineStyle.HairLine), GrapeCity.Win.ElTabelle.Borders.All)
        End With
        '
        'テーブルにテンプレートを設定
        '
        Me.mrs表7明細.Template = mobjTemplate
        '
        'column追加
        '
        For intI = mdtb明細.Columns.Count To mrs表7明細.Template.Cells.MaxColumns + 1
            'columnを追加する
            strField = mrs表7明細.Template.Cells(intI - 2, 0).DataField
            ' One DataTable column is added for each template cell column that does not yet have
            ' one, offset by 2 for 店舗CD and 店舗名. With the table at 2 columns and a 3-column
            ' template, indexes 2 to 4 read template columns 0 to 2.
            mdtb明細.Columns.Add(strField, Type.GetType("System.Decimal"))
        Next

        '
        '列に初期値を設定する
        '
        findColumn(0) = mdtb明細.Columns("店舗CD")
        ' The primary key on 店舗CD set here is used by Find below and in pass 2 of fnc明細集計.
        mdtb明細.PrimaryKey = findColumn

        ' New Decimal columns start as DBNull, so the ＴＴＬ row and every store row get 0 here for
        ' the CDec additions in fnc明細集計. Store rows are reached through the mdtb店舗 codes, which
        ' Load added to both tables in step.
        mdtb明細.Rows(0)("売" & ColName) = 0
        mdtb明細.Rows(0)("仕" & ColName) = 0
        mdtb明細.Rows(0)("在" & ColName) = 0

        For intK = 0 To mdtb店舗.Rows.Count - 1

            findKeys(0) = CInt(mdtb店舗.Rows(intK)("店舗CD"))

            drowNew = mdtb明細.Rows.Find(findKeys)
            drowNew("売" & ColName) = 0
            drowNew("仕" & ColName) = 0
            drowNew("在" & ColName) = 0
        Next
    End Sub

End Class
