' Shows a weekly breakdown of sales, purchases and stock by color and size for the one product in
' SelRow: a one-row summary grid sits above a detail grid with one row per week. Shown calls
' fnc明細集計, which runs the minimized aggregation form mFrm集計明細 once for the whole selected range
' and then once for each of five weeks, adding the results into mdtb明細. As new color/size pairs
' appear, subAddColumns grows the grid template and the table together. Function keys run the
' aggregation again, pass both tables through globals to the report form, or write them as CSV.
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Editors
Partial Public Class Frm週間SKU売上数

    ' ''
    ' ''定数宣言
    ' ''

#Region "定数宣言"
    ''' <summary>
    ''' Function key numbers. The same values index the footer button arrays set up in Shown, and
    ''' they are what CntFP_cntFkey_Down receives, because KeyDown turns F1 to F24 into 1 to 24.
    ''' </summary>
    Private Const F終了 As Integer = 1
    Private Const F中止 As Integer = 3
    Private Const F印刷 As Integer = 5
    Private Const F即印刷 As Integer = 6
    Private Const FＰＤＦ As Integer = 7
    Private Const FＣＳＶ As Integer = 8
    Private Const F表示 As Integer = 12

#End Region

    ''
    '' モジュール変数宣言部
    ''

#Region "モジュール変数宣言"

    ''' <summary>
    ''' One-row copy of SelRow. It is bound to the summary grid and written as the CSV summary line;
    ''' its columns are copied from SelRow's table only once and kept across re-runs.
    ''' </summary>
    Private mdtb合計 As New DataTable
    ''' <summary>
    ''' Detail table. It has six fixed rows (TTL, current week, then 1 to 4 weeks back), addressed
    ''' by index. Column 0 holds the row title, columns 1 to 3 hold the TTL triple, and each
    ''' color/size adds a 売/仕/在 triple after that.
    ''' </summary>
    Private mdtb明細 As New DataTable
    ''' <summary>
    ''' Scratch table for the first aggregation pass, keyed by store, color and size. Before its
    ''' rows are added into row 0 of mdtb明細, it is replaced by a sorted copy of itself.
    ''' </summary>
    Private mdtbTTL As New DataTable
    ''' <summary>
    ''' Product row chosen on the calling screen. It supplies the 品番 filter and the summary values,
    ''' so ProSelRow must be set before the form is shown.
    ''' </summary>
    Private SelRow As DataRow
    ''' <summary>
    ''' Aggregation form reused for every query pass. Each pass shows it modally while it is
    ''' minimized, and the results are then read from gudtOutTable_1 or gudtOutTable_2.
    ''' </summary>
    Private mFrm集計明細 As New Frm集計明細.mFrm集計明細
    ''' <summary>
    ''' Editor taken in Load from the template's first cell; subAddColumns assigns it to every cell
    ''' it creates.
    ''' </summary>
    Private mobjEditor As GridEditor
    Private mobjTemplate As New Template
    ''' <summary>
    ''' Color of the last triple subAddColumns added. It starts at 0 and is compared with the next
    ''' color to decide whether a new color header run begins.
    ''' </summary>
    Private mintColor As Integer
    ''' <summary>
    ''' Template column where the current color's header run starts, so the merged color caption can
    ''' stretch over all of that color's sizes.
    ''' </summary>
    Private mintCol As Integer

#End Region


#Region "プロパティ"
    ''' <summary>
    ''' Must be assigned before Show, because Shown aggregates from SelRow straight away.
    ''' </summary>
    Public WriteOnly Property ProSelRow() As DataRow
        Set(ByVal value As DataRow)
            SelRow = value
        End Set
    End Property
#End Region

    ''
    '' フォーム関連コントロール関数
    ''

#Region "キー制御（F1:終了等）"
    '---------------------------------------------------------------------------------------
    ' Procedure 名 : Frm_KeyDown
    ' 機能      : フォームキーダウンアクション
    ' 返            : なし
    ' 引            : Sender   : オブジェクト
    '               : e        : イベントパラメータ
    '---------------------------------------------------------------------------------------
    '
    Private Sub Frm週間SKU売上数_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown


        ' Holding Shift switches the footer to display 2 until KeyUp restores display 1. Key codes
        ' 112 to 135 are F1 to F24, so subtracting 111 gives the key number: F5 (116) becomes 5,
        ' the print key.
        If e.KeyCode = System.Windows.Forms.Keys.ShiftKey Then

            '----------SHIFT押下げ---------
            Me.CntFP.cntsubFP_Disp(2)

        ElseIf 112 <= e.KeyCode And e.KeyCode <= 135 Then

            '------- Function キー -------
            Me.CntFP.cntFkey_Down_Chk(e.KeyCode - 111)

        ElseIf e.KeyCode = Keys.Home AndAlso Me.txt基準日.Enabled Then
            '基準日選択
            gintTag = 89
            ' Home opens the calendar for txt基準日 only while that box is enabled. The tag 89 set
            ' just before it is the same index as the layout entry that places the 基準日 controls.
            mFrmSK5006.subｶﾚﾝﾀﾞｰ処理(Me.txt基準日)

        End If
    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure 名 : Frm_KeyUp
    ' 機能      : フォームキーアップアクション
    ' 返            : なし
    ' 引            : Sender   : オブジェクト
    '               : e        : イベントパラメータ
    '---------------------------------------------------------------------------------------
    '
    Private Sub Frm週間SKU売上数_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        ' Returns the footer to its normal display once Shift is released.
        If e.KeyCode = System.Windows.Forms.Keys.ShiftKey Then
            Me.CntFP.cntsubFP_Disp(1)
        End If
        ' Every key-up is marked handled, not only Shift.
        e.Handled = True

    End Sub
#End Region

#Region "体裁関連（Shown,Load）処理"
    '---------------------------------------------------------------------------------------
    ' Procedure 名 : Frm_Load
    ' 機能      : フォームロードアクション
    ' 返            : なし
    ' 引            : Sender   : オブジェクト
    '               : e        : イベントパラメータ
    '---------------------------------------------------------------------------------------
    '
    Private Sub Frm週間SKU売上数_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' One-action list that the end of Load binds to Enter, so that Enter moves to the next
        ' cell in the detail grid.
        Dim Shortcuts(0) As MKeyAction

        ' The wait cursor and suspended redraw stay in place until Shown has finished the first
        ' aggregation and restores them.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.mrs表6明細.Redraw = False

        ' Resets the color-run tracking used by subAddColumns before any column exists.
        Me.mintColor = 0
        Me.mintCol = 0

        '基準日
        Me.lbl基準日.Visible = False
        Me.txt基準日.Visible = False
        Me.cbo基準日.Visible = False
        ' Layout entry 89 controls the 基準日 label, text box and calendar button. All three stay
        ' hidden when its flag is 0; otherwise they share one line, each placed 1 pixel to the
        ' right of the previous control's right edge.
        If gudt項目Data(89).mintFlag <> 0 Then
            Me.lbl基準日.Visible = True
            Me.txt基準日.Visible = True
            Me.cbo基準日.Visible = True

            Me.lbl基準日.Top = gudt項目Data(89).mintPosY
            Me.lbl基準日.Left = gudt項目Data(89).mintPosX
            Me.txt基準日.Top = gudt項目Data(89).mintPosY
            Me.txt基準日.Left = Me.lbl基準日.Left + Me.lbl基準日.Width + 1
            Me.cbo基準日.Top = gudt項目Data(89).mintPosY
            Me.cbo基準日.Left = Me.txt基準日.Left + Me.txt基準日.Width + 1

        End If

        '合計部
        Me.mrs表6合計.Visible = False
        ' Layout entry 90 gives the summary grid's visibility and position; entry 91 does the same
        ' for the detail grid.
        If gudt項目Data(90).mintFlag <> 0 Then
            Me.mrs表6合計.Visible = True
            Me.mrs表6合計.Top = gudt項目Data(90).mintPosY
            Me.mrs表6合計.Left = gudt項目Data(90).mintPosX
        End If


        '明細部
        Me.mrs表6明細.Visible = False
        If gudt項目Data(91).mintFlag <> 0 Then
            Me.mrs表6明細.Visible = True
            Me.mrs表6明細.Top = gudt項目Data(91).mintPosY
            Me.mrs表6明細.Left = gudt項目Data(91).mintPosX
        End If

        'MultiRowSheet(合計部)初期処理

        Me.mrs表6合計.CornerHeaders.SetColumnWidth(0, 50)

        ' Summary grid columns 0 to 18 take their width from mintPosX and their caption from
        ' mstrName of layout entries 46 to 64, so column n uses entry n + 46. fncCSV_Write_Title
        ' writes the same entries in the same order.
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(0, gudt項目Data(46).mintPosX)   'ｱｲﾃﾑ
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(1, gudt項目Data(47).mintPosX)   'ﾌﾞﾗﾝﾄﾞ
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(2, gudt項目Data(48).mintPosX)   '品番
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(3, gudt項目Data(49).mintPosX)   '商品名
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(4, gudt項目Data(50).mintPosX)   '上代
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(5, gudt項目Data(51).mintPosX)   '仕入数
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(6, gudt項目Data(52).mintPosX)   '売数
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(7, gudt項目Data(53).mintPosX)   '在庫数
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(8, gudt項目Data(54).mintPosX)   '返品数
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(9, gudt項目Data(55).mintPosX)   '下代率
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(10, gudt項目Data(56).mintPosX)   '在庫日数
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(11, gudt項目Data(57).mintPosX)   'ロス率
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(12, gudt項目Data(58).mintPosX)   '粗利率
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(13, gudt項目Data(59).mintPosX)   '仕入高
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(14, gudt項目Data(60).mintPosX)   '実売
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(15, gudt項目Data(61).mintPosX)   '粗利高
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(16, gudt項目Data(62).mintPosX)   '回転日数1
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(17, gudt項目Data(63).mintPosX)   '回転日数2
        Me.mrs表6合計.ColumnHeaders.SetColumnWidth(18, gudt項目Data(64).mintPosX)   '消化率


        Me.mrs表6合計.ColumnHeaders(0, 0).Value = gudt項目Data(46).mstrName.Trim()   'ｱｲﾃﾑ
        Me.mrs表6合計.ColumnHeaders(1, 0).Value = gudt項目Data(47).mstrName.Trim()   'ﾌﾞﾗﾝﾄﾞ
        Me.mrs表6合計.ColumnHeaders(2, 0).Value = gudt項目Data(48).mstrName.Trim()   '品番
        Me.mrs表6合計.ColumnHeaders(3, 0).Value = gudt項目Data(49).mstrName.Trim()   '商品名
        Me.mrs表6合計.ColumnHeaders(4, 0).Value = gudt項目Data(50).mstrName.Trim()   '上代
        Me.mrs表6合計.ColumnHeaders(5, 0).Value = gudt項目Data(51).mstrName.Trim()   '仕入数
        Me.mrs表6合計.ColumnHeaders(6, 0).Value = gudt項目Data(52).mstrName.Trim()   '売数
        Me.mrs表6合計.ColumnHeaders(7, 0).Value = gudt項目Data(53).mstrName.Trim()   '在庫数
        Me.mrs表6合計.ColumnHeaders(8, 0).Value = gudt項目Data(54).mstrName.Trim()   '返品数
        Me.mrs表6合計.ColumnHeaders(9, 0).Value = gudt項目Data(55).mstrName.Trim()   '下代率
        Me.mrs表6合計.ColumnHeaders(10, 0).Value = gudt項目Data(56).mstrName.Trim()   '在庫日数
        Me.mrs表6合計.ColumnHeaders(11, 0).Value = gudt項目Data(57).mstrName.Trim()   'ロス率
        Me.mrs表6合計.ColumnHeaders(12, 0).Value = gudt項目Data(58).mstrName.Trim()   '粗利率
        Me.mrs表6合計.ColumnHeaders(13, 0).Value = gudt項目Data(59).mstrName.Trim()   '仕入高
        Me.mrs表6合計.ColumnHeaders(14, 0).Value = gudt項目Data(60).mstrName.Trim()   '実売
        Me.mrs表6合計.ColumnHeaders(15, 0).Value = gudt項目Data(61).mstrName.Trim()   '粗利高
        Me.mrs表6合計.ColumnHeaders(16, 0).Value = gudt項目Data(62).mstrName.Trim()   '回転日数1
        Me.mrs表6合計.ColumnHeaders(17, 0).Value = gudt項目Data(63).mstrName.Trim()   '回転日数2
        Me.mrs表6合計.ColumnHeaders(18, 0).Value = gudt項目Data(64).mstrName.Trim()   '消化率

        'MultiRowSheet(明細部)初期処理
        Me.mrs表6明細.CornerHeaders.SetColumnWidth(0, 50)

        'Template作成
        Me.mobjTemplate = mrs表6明細.Template
        ' The first cell's editor is captured before the template is cut down to one column, so
        ' the same editor can be reused for every generated cell.
        Me.mobjEditor = Me.mrs表6明細.Template.Cells(0, 0).Editor


        ' The template starts with a single column. subAddColumns appends three columns per
        ' color/size, and the TTL triple is always the first one added.
        Me.mobjTemplate.CornerHeaders.MaxColumns = 1
        Me.mobjTemplate.Cells.MaxColumns = 1
        Me.mrs表6明細.Template = Me.mobjTemplate

        'DB作成
        Me.mdtb明細.Columns.Add("ﾀｲﾄﾙ", GetType(String))

        ' The row order is fixed. fnc明細集計 writes rows 0 to 5 by index, and fncCSV_Write_Item
        ' labels rows by the same index, so inserting or reordering rows would shift every week.
        For i As Integer = 0 To 5
            Dim w_row As DataRow = Me.mdtb明細.NewRow
            Select Case i
                Case 0
                    w_row("ﾀｲﾄﾙ") = "TTL"
                Case 1
                    w_row("ﾀｲﾄﾙ") = "当週"
                Case 2
                    w_row("ﾀｲﾄﾙ") = "-1"
                Case 3
                    w_row("ﾀｲﾄﾙ") = "-2"
                Case 4
                    w_row("ﾀｲﾄﾙ") = "-3"
                Case 5
                    w_row("ﾀｲﾄﾙ") = "-4"
            End Select
            Me.mdtb明細.Rows.Add(w_row)
        Next

        Shortcuts(0) = MKeyAction.NextCell

        Me.mrs表6明細.Shortcuts.Add(Keys.Enter, Shortcuts)

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure 名 : Frm_Shown
    ' 機能      : フォーム表示処理
    ' 返            : なし
    ' 引            : Sender   : オブジェクト
    '               : e        : イベントパラメータ
    '---------------------------------------------------------------------------------------
    '
    Private Sub Frm週間SKU売上数_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'Head部の体裁設定（共通処理）
        gHeaderTitle = gudt項目Data(90).mstrMemo1.TrimEnd

        ' Header slot 0 gets the title from entry 90's memo. Slots 1 to 9 are copied from the
        ' print-range form's header, and slot 11 shows the configured printer only when that name
        ' is not blank.
        Me.CntHP.mcntHP_Init()
        Me.CntHP.mcntHP_NAME(0) = gHeaderTitle
        For i As Integer = 1 To 9
            Me.CntHP.mcntHP_NAME(i) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(i)
        Next
        If Len(mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
            Me.CntHP.mcntHP_NAME(11) = mFrmSK5006.mXml画面定義.Xmlプリンター
        End If
        Me.CntHP.mcntHP_Disp()


        'Foot部の体裁設定（共通処理）
        Me.CntFP.mcntFP_Init()
        ' Footer buttons are configured by key number. F1, F5, F6, F7 and F8 get True enable
        ' flags; F3 and F12 receive captions and colors but their flags are False.
        Me.CntFP.mcntFPintF_FUNC(0) = True
        Me.CntFP.mcntFPintF_FUNC(F終了) = True
        Me.CntFP.mcntFPstrL_NAME(F終了) = "F" & F終了
        Me.CntFP.mcntFPstrB_NAME(F終了) = "戻る"
        Me.CntFP.mcntFPcolBColor(F終了) = System.Drawing.Color.LightCoral
        Me.CntFP.mcntFPcolFColor(F終了) = System.Drawing.Color.Black
        Me.CntFP.mcntFPintF_FUNC(F中止) = False
        Me.CntFP.mcntFPstrL_NAME(F中止) = "F" & F中止
        Me.CntFP.mcntFPstrB_NAME(F中止) = "中止"
        Me.CntFP.mcntFPcolBColor(F中止) = System.Drawing.Color.LightPink
        Me.CntFP.mcntFPcolFColor(F中止) = System.Drawing.Color.Red

        Me.CntFP.mcntFPintF_FUNC(F印刷) = True
        Me.CntFP.mcntFPstrL_NAME(F印刷) = "F" & F印刷
        Me.CntFP.mcntFPstrB_NAME(F印刷) = "印刷"
        Me.CntFP.mcntFPcolBColor(F印刷) = gcolB表示
        Me.CntFP.mcntFPcolFColor(F印刷) = gcolF表示

        Me.CntFP.mcntFPintF_FUNC(F即印刷) = True
        Me.CntFP.mcntFPstrL_NAME(F即印刷) = "F" & F即印刷
        Me.CntFP.mcntFPstrB_NAME(F即印刷) = "即印刷"
        Me.CntFP.mcntFPcolBColor(F即印刷) = gcolB即印字
        Me.CntFP.mcntFPcolFColor(F即印刷) = gcolF即印字

        Me.CntFP.mcntFPintF_FUNC(FＰＤＦ) = True
        Me.CntFP.mcntFPstrL_NAME(FＰＤＦ) = "F" & FＰＤＦ
        Me.CntFP.mcntFPstrB_NAME(FＰＤＦ) = "ＰＤＦ"
        Me.CntFP.mcntFPcolBColor(FＰＤＦ) = gcolBＰＤＦ
        Me.CntFP.mcntFPcolFColor(FＰＤＦ) = gcolFＰＤＦ

        Me.CntFP.mcntFPintF_FUNC(FＣＳＶ) = True
        Me.CntFP.mcntFPstrL_NAME(FＣＳＶ) = "F" & FＣＳＶ
        Me.CntFP.mcntFPstrB_NAME(FＣＳＶ) = "ＣＳＶ"
        Me.CntFP.mcntFPcolBColor(FＣＳＶ) = gcolBＣＳＶ
        Me.CntFP.mcntFPcolFColor(FＣＳＶ) = gcolFＣＳＶ

        Me.CntFP.mcntFPintF_FUNC(F表示) = False
        Me.CntFP.mcntFPstrL_NAME(F表示) = "F" & F表示
        Me.CntFP.mcntFPstrB_NAME(F表示) = "表示"
        Me.CntFP.mcntFPcolBColor(F表示) = gcolB表示
        Me.CntFP.mcntFPcolFColor(F表示) = gcolF表示

        '基準日
        Me.txt基準日.Enabled = False
        ' The base date comes from the print-range form's From date. Because the box is disabled
        ' here, the Home-key calendar path in KeyDown is skipped.
        Me.cbo基準日.Enabled = False
        Me.CntFP.cntsubFP_Disp(1)

        Me.txt基準日.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text

        '処理集計（表示）----------------------------------------------------
        If Me.fnc明細集計() = False Then Exit Sub

        ' Reached only when the aggregation found data. On False, fnc明細集計 has already closed the
        ' form, and the wait cursor and suspended redraw are left as they are. The TTL row's
        ' background is set again after every re-run as well.
        Me.mrs表6明細.MRows(0).BackColor = gColBTTL


        Me.mrs表6明細.Redraw = True
        Me.mrs表6明細.Focus()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

#End Region

#Region "ファンクションキー"
    ''' <summary>
    ''' Handles every footer function key. The first Select acts on F1 and F3 before the shared
    ''' error flag is checked; the second handles the output keys and F12. Print, immediate print
    ''' and PDF pass mdtb合計, mdtb明細 and a print type (1, 2 or 3) to mFrmRptPrintSKU through globals,
    ''' then clear the table globals once the modal report returns.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Dim i As Integer


        ' One report form instance per key press. It is shown and disposed only in the branch that
        ' prints.
        Dim w_prevClass As New mFrmRptPrintSKU

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Refreshes the shared title, because the CSV and PDF titles and file names are built from
        ' it.
        gHeaderTitle = gudt項目Data(90).mstrMemo1.TrimEnd

        '--フォーカス設定----------------------------------------------------------
        Select Case e
            Case F終了
                Me.Close()
            Case F中止
                ' F3 restores the base date from the print-range form, detaches the grid, empties
                ' the detail rows and aggregates again.
                Me.txt基準日.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text
                Me.mrs表6明細.Redraw = False
                Me.mrs表6明細.DataSource = Nothing
                Me.mdtb明細.Clear()

                '処理集計（表示）----------------------------------------------------
                Call Me.fnc明細集計()
                Me.mrs表6明細.MRows(0).BackColor = gColBTTL
                Me.mrs表6明細.Redraw = True
                Me.mrs表6明細.Focus()

        End Select

        '--エラー時----------------------------------------------------------------
        If gblnErr_On Then
            ' A set error flag is consumed here: it is reset, and the output keys are skipped for
            ' this key press.
            gblnErr_On = False
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If


        '--終了チェック------------------------------------------------------------
        Select Case e
            Case F印刷
                ' Output runs only when the grid has rows. The warning appears above 30 detail
                ' columns: TTL plus nine color/size triples gives 4 + 27 = 31 and triggers it,
                ' while TTL plus eight gives 28 and does not. Output continues after the message
                ' in either case.
                If Me.mrs表6明細.MRows.Count > 0 Then

                    If Me.mdtb明細.Columns.Count > 30 Then
                        Call gobjCommDB.FncGET_MSG(18, 0)
                        Dim w_str1 As String = gobjCommDB.mstrMsg_1
                        Call gobjCommDB.FncGET_MSG(62, 63)
                        MsgBox(w_str1 & vbCrLf & gobjCommDB.mstrMsg_1 & "10" & gobjCommDB.mstrMsg_2, , "確認")
                    End If

                    ' Print type 1 is read by the shared report form together with the table
                    ' globals, which are reset to Nothing once it closes.
                    gintPrintType = 1  '印刷
                    gdtb合計 = Me.mdtb合計
                    gdtb明細 = Me.mdtb明細


                    w_prevClass.ShowDialog()
                    w_prevClass.Dispose()

                    gdtb合計 = Nothing
                    gdtb明細 = Nothing

                End If

            Case F即印刷
                If Me.mrs表6明細.MRows.Count > 0 Then

                    If Me.mdtb明細.Columns.Count > 30 Then
                        Call gobjCommDB.FncGET_MSG(18, 0)
                        Dim w_str1 As String = gobjCommDB.mstrMsg_1
                        Call gobjCommDB.FncGET_MSG(62, 63)
                        MsgBox(w_str1 & vbCrLf & gobjCommDB.mstrMsg_1 & "10" & gobjCommDB.mstrMsg_2, , "確認")
                    End If

                    '印刷中メッセージを表示
                    With gobjCommDB
                        ' Immediate print differs from F5 only in print type 2 and in this footer
                        ' message. Refresh makes the message paint before the modal report form
                        ' takes over.
                        If .FncGET_MSG(24, 24) = True Then
                            Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    Me.CntFP.cntsubFP_Disp(5)
                    Me.CntFP.Refresh()

                    gintPrintType = 2  '即印刷
                    gdtb合計 = Me.mdtb合計
                    gdtb明細 = Me.mdtb明細

                    w_prevClass.ShowDialog()
                    w_prevClass.Dispose()

                    gdtb合計 = Nothing
                    gdtb明細 = Nothing

                    '印刷中メッセージをクリア
                    With gobjCommDB
                        ' Replaces the printing message once the report form has returned.
                        If .FncGET_MSG(25, 25) = True Then
                            Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    Me.CntFP.cntsubFP_Disp(5)
                    Me.CntFP.Refresh()

                End If


            Case FＰＤＦ
                ' PDF first calls subPDFFile_Out to choose the target file.
                If Me.mrs表6明細.MRows.Count > 0 Then

                    If Me.mdtb明細.Columns.Count > 30 Then
                        Call gobjCommDB.FncGET_MSG(18, 0)
                        Dim w_str1 As String = gobjCommDB.mstrMsg_1
                        Call gobjCommDB.FncGET_MSG(62, 63)
                        MsgBox(w_str1 & vbCrLf & gobjCommDB.mstrMsg_1 & "10" & gobjCommDB.mstrMsg_2, , "確認")
                    End If


                    'MSG表示
                    With gobjCommDB
                        If .FncGET_MSG(28, 28) = True Then
                            Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    Me.CntFP.cntsubFP_Disp(5)
                    ' The report form runs with print type 3 only when that status is 0. Any other
                    ' status leaves only the footer message that subPDFFile_Out has already set.
                    i = subPDFFile_Out()

                    If i = 0 Then
                        gintPrintType = 3 'PDF
                        gdtb合計 = Me.mdtb合計
                        gdtb明細 = Me.mdtb明細

                        w_prevClass.ShowDialog()
                        w_prevClass.Dispose()

                        gdtb合計 = Nothing
                        gdtb明細 = Nothing
                    End If
                Else
                    ' Nothing to output, so the footer message is cleared.
                    Me.CntFP.mcntFPstrMsg = ""
                    Me.CntFP.cntsubFP_Disp(5)
                End If
            Case FＣＳＶ

                If Me.mrs表6明細.MRows.Count > 0 Then
                    ' CSV writes the same two tables through subCSV書出処理 when the grid has rows.
                    Call subCSV書出処理()
                Else
                    Me.CntFP.mcntFPstrMsg = ""
                    Me.CntFP.cntsubFP_Disp(5)
                End If

            Case F表示
                ' F12 keeps the existing color/size columns and zeroes every value cell from
                ' column 1 on (column 0 is the row title), so fnc明細集計 can add into them again.
                ' subAddColumns then finds each column already present and only returns its name.
                Me.mrs表6明細.Redraw = False
                Me.mrs表6明細.DataSource = Nothing


                For w_row As Integer = 0 To (Me.mdtb明細.Rows.Count - 1)
                    For w_col As Integer = 1 To (Me.mdtb明細.Columns.Count - 1)
                        Me.mdtb明細.Rows(w_row).Item(w_col) = 0
                    Next w_col
                Next w_row


                '処理集計（表示）----------------------------------------------------
                Call Me.fnc明細集計()
                Me.mrs表6明細.MRows(0).BackColor = gColBTTL


                Me.mrs表6明細.Redraw = True
                Me.mrs表6明細.Focus()

            Case Else

        End Select
        ' Focus and cursor are restored for every key, including keys that have no branch.
        Me.mrs表6明細.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default

        e = 0

    End Sub
#End Region

#Region "集計（明細）"
    ''' <summary>
    ''' Builds both tables for SelRow's product. Pass 1 queries the whole selected range into
    ''' gudtOutTable_1 and merges it by color/size into mdtbTTL; after sorting, it goes into row 0
    ''' of mdtb明細. Passes 2 to 6 query the current week and the weeks 7, 14, 21 and 28 days earlier
    ''' through gudtOutTable_2 and add into rows 1 to 5. Finally the TTL columns and the TTL row are
    ''' totalled and both grids are bound. Returns False, after closing the form, when pass 1 finds
    ''' nothing.
    ''' </summary>
    Private Function fnc明細集計() As Boolean
        Dim w_int As Integer

        Dim w_str明細カラムNM As String = Nothing
        Dim w_date As Date
        Dim w_kosu, w_uri, w_shi, w_zai As Decimal

        Dim w_row As DataRow

        Dim w_color As Integer, w_end月日付 As Integer, w_start月日付 As Integer
        Dim w_grow As Integer, w_size As Integer, i As Integer
        Dim w_PKEY(2) As DataColumn  '主キー
        Dim w_obj(2) As Object

        Dim w_ten_Prev As Integer = 0  '前レコード：店舗
        Dim w_syohn_prev As Long
        Dim w_flg As Boolean
        Dim w_gint As Integer

        With CntFP
            w_syohn_prev = 0  '前レコード：商品

            ' The progress bar starts with maximum 20 and position 1. The fncSetPBar calls and the
            ' per-row increments advance it, and the end sets the position to the maximum.
            .mcntFPintPbar(0) = 20 : .mcntFPintPbar(1) = 1
            .cntsubFP_Disp(6)
        End With

        '処理中表示
        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(5)

        'データセットクリア
        Me.mdtb合計.Clear()

        'データセットの列を追加

        For w_int = Me.mdtb合計.Columns.Count To Me.SelRow.Table.Columns.Count - 1
            ' Adds columns only from the current count onward, so a re-run with the same source
            ' table adds none twice.
            Me.mdtb合計.Columns.Add(Me.SelRow.Table.Columns(w_int).ColumnName, Me.SelRow.Table.Columns(w_int).DataType)
        Next w_int

        'データセットに行を追加する
        w_row = Me.mdtb合計.NewRow

        ' Copies every source column by name into the single summary row.
        For w_int = 0 To Me.SelRow.Table.Columns.Count - 1
            w_str明細カラムNM = Me.SelRow.Table.Columns(w_int).ColumnName

            w_row(w_str明細カラムNM) = Me.SelRow(w_str明細カラムNM)
        Next w_int

        Me.mdtb合計.Rows.Add(w_row)

        '部門 ＳＫＵ 売上 ----------------------------------------------------
        Me.mFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        ' The aggregation form receives this program's connection and DB helper before any of its
        ' parameters are set.
        Me.mFrm集計明細.gobjCommDB = gobjCommDB

        Me.mFrm集計明細.subPara_new()

        Me.mFrm集計明細.gintDataTableNo = 1
        Me.mFrm集計明細.gintBaraType = 0   ' single
        Me.mFrm集計明細.gblnFrmDisp = True
        Me.mFrm集計明細.gintTanaDate = 0

        Me.mFrm集計明細.WindowState = System.Windows.Forms.FormWindowState.Minimized   ' Form表示なし

        ' 日付をキー
        Me.mFrm集計明細.gPara基本(1).intGroup = 7
        ' 店舗をキー
        Me.mFrm集計明細.gPara基本(3).intGroup = 4
        ' 部門をキー
        Me.mFrm集計明細.gPara基本(6).intGroup = 5
        Me.mFrm集計明細.gPara基本(8).intGroup = 6
        Me.mFrm集計明細.gPara基本(10).intGroup = 3

        ' 品番をキー
        Me.mFrm集計明細.gPara基本(26).intGroup = 2
        Me.mFrm集計明細.gPara基本(27).intGroup = 0
        Me.mFrm集計明細.gPara基本(28).intGroup = 1
        ' The blnGetFlag entries choose which results the aggregation returns. intTotal41 is -1
        ' for entries 11, 23 and 24 and 1 for the others.
        Me.mFrm集計明細.gPara取得(41).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(42).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(43).blnGetFlag = True

        Me.mFrm集計明細.gPara取得(1).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(1).intTotal41 = 1     '商品計用指定

        Me.mFrm集計明細.gPara取得(7).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(7).intTotal41 = 1     '商品計用指定
        Me.mFrm集計明細.gPara取得(8).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(8).intTotal41 = 1     '商品計用指定

        Me.mFrm集計明細.gPara取得(10).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(10).intTotal41 = 1     '商品計用指定

        Me.mFrm集計明細.gPara取得(11).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(11).intTotal41 = -1     '商品計用指定

        Me.mFrm集計明細.gPara取得(14).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(14).intTotal41 = 1         '商品計用指定
        Me.mFrm集計明細.gPara取得(14).intTotal42 = 1          '小計用指定

        Me.mFrm集計明細.gPara取得(15).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(15).intTotal41 = 1         '商品計用指定
        Me.mFrm集計明細.gPara取得(15).intTotal42 = 1          '小計用指定

        Me.mFrm集計明細.gPara取得(17).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(17).intTotal41 = 1       '商品計用指定

        Me.mFrm集計明細.gPara取得(18).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(18).intTotal41 = 1       '商品計用指定

        Me.mFrm集計明細.gPara取得(23).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(23).intTotal41 = -1      '商品計用指定
        Me.mFrm集計明細.gPara取得(23).intTotal43 = 1        '移出計専用指定

        Me.mFrm集計明細.gPara取得(24).blnGetFlag = True
        Me.mFrm集計明細.gPara取得(24).intTotal41 = -1     '商品計用指定
        Me.mFrm集計明細.gPara取得(24).intTotal43 = 1     '移出計専用指定

        Me.mFrm集計明細.gPara明細(1).blnGetFlag = True

        ' ヒントテーブルの指定
        Me.mFrm集計明細.gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
        ' Each string is an optimizer hint that names an index for one table alias: sales,
        ' delivery slips, movements and monthly stock totals, in that order.
        Me.mFrm集計明細.gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "
        Me.mFrm集計明細.gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "
        Me.mFrm集計明細.gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ "


        'Parameter
        '品番
        Me.mFrm集計明細.gPara基本(26).blnWhereFlag = True
        ' From and To are both SelRow's 品番, so every pass covers that one product.
        Me.mFrm集計明細.gstrHINBANFrom = SelRow.Item("品番").ToString
        Me.mFrm集計明細.gstrHINBANTo = SelRow.Item("品番").ToString

        '店舗
        If gudt項目Data(1).mintFlag <> 0 Then
            ' Store filter: flags 10 and 11 pass the selection to BestItemForm. When the
            ' configured store is 99999, the print-range From/To range is used, and From 0 with To
            ' 99999 or more drops the filter: 0 to 99999 gives no store condition, 10 to 20 gives
            ' stores 10 to 20. Any other configured store sets both From and To to that store.
            If (gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11) Then
                Call BestItemForm.sub店舗_範囲_To_集計(Me.mFrm集計明細)

            ElseIf gintIni処理店舗 = 99999 Then
                If CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text) = 0 And _
                   CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗To.Text) >= 99999 Then
                    Me.mFrm集計明細.gPara基本(3).blnWhereFlag = False
                Else
                    Me.mFrm集計明細.gPara基本(3).blnWhereFlag = True
                    Me.mFrm集計明細.gPara基本(3).lngFrom = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text)
                    Me.mFrm集計明細.gPara基本(3).lngTo = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗To.Text)
                End If
            Else
                Me.mFrm集計明細.gPara基本(3).blnWhereFlag = True
                Me.mFrm集計明細.gPara基本(3).lngFrom = gintIni処理店舗
                Me.mFrm集計明細.gPara基本(3).lngTo = gintIni処理店舗

            End If
        End If

        '部門
        If (Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd) = 0 And _
             (Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text.TrimEnd) = 0 Or _
             gudt項目Data(16).mintToTxtFlag = 0)) Then

            ' The 部門 range applies only when no 品番 From was entered and the 品番 To box is blank or
            ' unused according to entry 16. Flags 10 and 11 pass the selection to
            ' BestItemForm.CollectItemRange.
            If gudt項目Data(6).mintFlag <> 0 Then
                If (gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11) Then
                    Call BestItemForm.CollectItemRange(Me.mFrm集計明細)

                Else
                    Me.mFrm集計明細.gPara基本(6).blnWhereFlag = True
                    Me.mFrm集計明細.gPara基本(6).lngFrom = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt部門From.Text)
                    Me.mFrm集計明細.gPara基本(6).lngTo = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt部門To.Text)

                End If
            End If
        End If


        '日付   1：日別 	2：週別  	3：月別
        '日付
        gobj日付管理.mintStartDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", ""))
        ' The From text loses its slashes to become a yyyyMMdd integer. Start and end are the same
        ' day, and the week bounds, or the month bounds in monthly mode, are then read back from
        ' gobj日付管理.
        gobj日付管理.mintEndDate = gobj日付管理.mintStartDate

        gobj日付管理.Fnc日付範囲取得()

        'SK0110:週間SKU売上数（週別）1：日別 	2：週別  	3：月別
        If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
            ' Pass 1 range by radio button: daily uses the single day, weekly the week around it,
            ' and monthly the range from Fnc年月範囲取得. If none is checked, both bounds stay 0,
            ' because the locals are declared fresh on each call.
            w_start月日付 = gobj日付管理.mintStartDate
            w_end月日付 = gobj日付管理.mintStartDate
        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
            w_start月日付 = gobj日付管理.mintStart週日付
            w_end月日付 = gobj日付管理.mintEnd週日付
        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
            gobj日付管理.Fnc年月範囲取得()
            w_start月日付 = gobj日付管理.mintStart月日付
            w_end月日付 = gobj日付管理.mintEnd月日付
        End If

        Me.mFrm集計明細.gPara基本(1).blnWhereFlag = True
        Me.mFrm集計明細.gPara基本(1).lngFrom = w_start月日付
        Me.mFrm集計明細.gPara基本(1).lngTo = w_end月日付

        '[P_T_URIAGE(urtzm):売上]データ件数取得
        '[P_T_SIIRE(sitzm):納品書]データ件数取得
        '[P_T_IDOU(idotz):移動]データ件数取得
        '[P_T_ZAIKO_RUIKEI(zaitz):月次在庫累計]データ件数取得

        Me.mFrm集計明細.gintDataTableNo = 1

        ' Runs pass 1; with gintDataTableNo set to 1, its rows are read from gudtOutTable_1.
        Me.mFrm集計明細.ShowDialog()

        'データテーブルにキーを作成し、合計行を入れる
        With CntFP
            .mcntFPintPbar(1) = .mcntFPintPbar(1) + 1 : .cntsubFP_Disp(6)
        End With

        ' Creates the TTL triple first (color -1), so it always takes detail columns 1 to 3 and
        ' grid columns 0 to 2.
        Call subAddColumns(-1, -1, w_str明細カラムNM)

        Me.mdtbTTL.Clear()
        ' mdtbTTL's columns are created once and survive Clear, so re-runs reuse them. The primary
        ' key on store, color and size lets Rows.Find find the row to merge into.
        If Me.mdtbTTL.Columns.Count = 0 Then
            Me.mdtbTTL.Columns.Add("店舗", GetType(String))
            Me.mdtbTTL.Columns.Add("カラー", GetType(Integer))
            Me.mdtbTTL.Columns.Add("サイズ", GetType(Integer))
            Me.mdtbTTL.Columns.Add("売上数", GetType(Decimal))
            Me.mdtbTTL.Columns.Add("仕入数", GetType(Decimal))
            Me.mdtbTTL.Columns.Add("在庫数", GetType(Decimal))
        End If

        w_PKEY(0) = Me.mdtbTTL.Columns("店舗")
        w_PKEY(1) = Me.mdtbTTL.Columns("カラー")
        w_PKEY(2) = Me.mdtbTTL.Columns("サイズ")
        Me.mdtbTTL.PrimaryKey = w_PKEY

        w_grow = fncSetPBar(10, Me.mFrm集計明細.gudtOutTable_1.Rows.Count, _
                                                            Me.CntFP.mcntFPintPbar(0), _
                                                            Me.CntFP.mcntFPintPbar(1), 10)
        Me.CntFP.cntsubFP_Disp(6)

        '商品データリセット----------------------------------------------------------
        ReDim gobjSyohn.mudtSYOHN(0)

        ' Each output row is matched to its product's color and size. The product record is
        ' fetched only when the store or product code differs from the previous row, so
        ' consecutive rows of the same product reuse the last lookup and its w_flg. Rows whose
        ' lookup returned False are skipped.
        For w_int = 0 To Me.mFrm集計明細.gudtOutTable_1.Rows.Count - 1

            With CntFP
                .mcntFPintPbar(1) = .mcntFPintPbar(1) + 1 : .cntsubFP_Disp(6)
            End With

            gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
            gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(Me.mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("GTENPO"))
            gobjSyohn.mudtSYOHN(0).mlngCD = CLng(Me.mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("GSYOHN"))

            If w_syohn_prev <> gobjSyohn.mudtSYOHN(0).mlngCD Or w_ten_Prev <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                w_flg = gobjSyohn.fnc商品_get()
            End If

            ' The store part of the key is always 0, so rows from all stores collapse into one
            ' entry per color/size.
            If w_flg = True Then
                '抽出パラメータ設定
                w_obj(0) = 0 : w_obj(1) = gobjSyohn.mudtSYOHN(0).mintCOLONO : w_obj(2) = gobjSyohn.mudtSYOHN(0).mintSIZENO

                '検索キーで存在確認、なければ追加
                w_row = Me.mdtbTTL.Rows.Find(w_obj)

                If w_row Is Nothing Then
                    w_row = Me.mdtbTTL.NewRow
                    w_row("店舗") = CType(w_obj(0), Integer)
                    w_row("カラー") = CType(w_obj(1), Integer)
                    w_row("サイズ") = CType(w_obj(2), Integer)
                    ' Sales and purchases count only when the row's date is on or after the
                    ' product's mintSSDATE; stock always counts. For example, a row dated before
                    ' mintSSDATE with 5 sold, 3 bought and 8 in stock adds only the 8.
                    If CInt(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                        w_row("売上数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("TOT3_KOSU"))
                    Else
                        w_row("売上数") = 0D
                    End If
                    If CInt(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                        w_row("仕入数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("TOT2_KOSU"))
                    Else
                        w_row("仕入数") = 0D
                    End If
                    w_row("在庫数") = CDec(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("TOT1_KOSU"))

                    Me.mdtbTTL.Rows.Add(w_row)
                Else
                    '在庫時期以降
                    If CInt(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                        ' For an existing key, the same date rule applies when adding to the
                        ' running totals.
                        w_row("売上数") = CDec(w_row("売上数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("TOT3_KOSU"))
                    End If
                    '在庫時期以降
                    If CInt(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                        w_row("仕入数") = CDec(w_row("仕入数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("TOT2_KOSU"))
                    End If
                    w_row("在庫数") = CDec(w_row("在庫数")) + CDec(mFrm集計明細.gudtOutTable_1.Rows(w_int).Item("TOT1_KOSU"))

                End If
            End If

            ' Remembers the store and product so the next row can skip the lookup.
            w_ten_Prev = gobjSyohn.mudtSYOHN(0).mintTENPO
            w_syohn_prev = gobjSyohn.mudtSYOHN(0).mlngCD
        Next

        '商品データリセット----------------------------------------------------------
        ReDim gobjSyohn.mudtSYOHN(-1)

        '集計が０件
        If Me.mdtbTTL.Rows.Count = 0 Then
            ' No color/size was found: a message is shown, the form closes and False is returned,
            ' so Shown stops without binding the grids.
            gobjCommDB.FncGET_MSG(15, 0)
            MsgBox(gobjCommDB.mstrMsg_1, , "確認")
            Me.Close()
            Return False
        End If

        '集計データをソートする
        Dim view1 As DataView = Me.mdtbTTL.DefaultView
        ' The default view sorts the rows and ImportRow copies them into a clone in that order.
        ' Because the loop below creates columns in row order, the color/size triples end up
        ' ordered by color, then size.
        Dim wk_mdtbTTL As DataTable = Me.mdtbTTL.Clone()

        Dim sortString As String = "カラー, サイズ, 店舗"
        view1.Sort = sortString

        For Each drv As DataRowView In view1
            wk_mdtbTTL.ImportRow(drv.Row)
        Next

        Me.mdtbTTL.Clear()
        Me.mdtbTTL = wk_mdtbTTL

        ' -1 never equals a real color or size, so the first sorted row always creates its triple.
        w_color = -1 : w_size = -1

        w_str明細カラムNM = Nothing

        '集計済
        i = 0
        w_grow = fncSetPBar(20, Me.mdtbTTL.Rows.Count, _
                                            Me.CntFP.mcntFPintPbar(0), _
                                            Me.CntFP.mcntFPintPbar(1), 10)
        Me.CntFP.cntsubFP_Disp(6)

        ' Row 0 takes each mdtbTTL row in turn. ColName, returned ByRef by subAddColumns, names
        ' the triple and is refreshed only when color or size changes; the sort keeps equal pairs
        ' next to each other.
        For w_gint = 0 To Me.mdtbTTL.Rows.Count - 1

            With CntFP
                .mcntFPintPbar(1) = .mcntFPintPbar(1) + 1 : .cntsubFP_Disp(6)
            End With

            If CInt(Me.mdtbTTL.Rows(w_gint).Item("カラー")) <> w_color Or _
               CInt(Me.mdtbTTL.Rows(w_gint).Item("サイズ")) <> w_size Then

                w_color = CInt(Me.mdtbTTL.Rows(w_gint).Item("カラー"))
                w_size = CInt(Me.mdtbTTL.Rows(w_gint).Item("サイズ"))

                Call subAddColumns(w_color, w_size, w_str明細カラムNM)
            End If

            w_kosu = Me.mdtbTTL.Rows(w_gint).Item("仕入数")
            ' A new cell starts at 0, set when subAddColumns creates the column or when F12 zeroes
            ' it, so adding gives the total.
            w_shi = CDec(Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM)) + w_kosu
            Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM) = w_shi

            w_kosu = Me.mdtbTTL.Rows(w_gint).Item("売上数")
            w_uri = CDec(Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM)) + w_kosu
            Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM) = w_uri

            w_kosu = Me.mdtbTTL.Rows(w_gint).Item("在庫数")
            w_zai = CDec(Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM)) + w_kosu
            Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM) = w_zai
        Next

        With CntFP
            'プログレスバーの表示
            .mcntFPintPbar(1) = .mcntFPintPbar(1) + w_grow \ 2 : .cntsubFP_Disp(6)
        End With

        '当週
        gobj日付管理.mintStartDate = CInt(Replace(Me.txt基準日.Text, "/", ""))
        ' Pass 2 is anchored on the base-date box rather than the print-range From date. Shown and
        ' F3 fill both from the same text.
        gobj日付管理.mintEndDate = gobj日付管理.mintStartDate

        gobj日付管理.Fnc日付範囲取得()

        'SK0110:週間SKU売上数（週別）1：日別 	2：週別  	3：月別
        If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
            ' Daily and weekly modes mirror pass 1. Monthly mode takes mintEnd月日付 as the anchor,
            ' works out the week around it again, and queries from that week's start to
            ' mintEnd月日付.
            w_start月日付 = gobj日付管理.mintStartDate
            w_end月日付 = gobj日付管理.mintStartDate
        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
            w_start月日付 = gobj日付管理.mintStart週日付
            w_end月日付 = gobj日付管理.mintEnd週日付
        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
            gobj日付管理.mintStartDate = gobj日付管理.mintEnd月日付
            gobj日付管理.mintEndDate = gobj日付管理.mintEnd月日付

            gobj日付管理.Fnc日付範囲取得()
            w_start月日付 = gobj日付管理.mintStart週日付
            w_end月日付 = gobj日付管理.mintEnd月日付
        End If

        Me.mFrm集計明細.gPara基本(1).blnWhereFlag = True
        Me.mFrm集計明細.gPara基本(1).lngFrom = w_start月日付
        Me.mFrm集計明細.gPara基本(1).lngTo = w_end月日付

        ' With gintDataTableNo set to 2, this pass and every later one are read from
        ' gudtOutTable_2 after each ShowDialog.
        Me.mFrm集計明細.gintDataTableNo = 2
        Me.mFrm集計明細.ShowDialog()

        '集計済

        w_grow = fncSetPBar(40, Me.mFrm集計明細.gudtOutTable_2.Rows.Count, _
                                                            Me.CntFP.mcntFPintPbar(0), _
                                                            Me.CntFP.mcntFPintPbar(1), 10)
        Me.CntFP.cntsubFP_Disp(6)

        ' -1 forces a ColName lookup on the first row. Row 1 is the current week.
        w_color = -1 : w_size = -1
        i = 1

        '商品データリセット----------------------------------------------------------
        ReDim gobjSyohn.mudtSYOHN(0)
        ' Clearing the previous store and product makes this pass fetch the first row's product
        ' again.
        w_ten_Prev = 0
        w_syohn_prev = 0

        For w_gint = 0 To Me.mFrm集計明細.gudtOutTable_2.Rows.Count - 1

            With CntFP
                .mcntFPintPbar(1) = .mcntFPintPbar(1) + 1 : .cntsubFP_Disp(6)
            End With

            gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
            gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GTENPO"))
            gobjSyohn.mudtSYOHN(0).mlngCD = CLng(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GSYOHN"))

            If w_syohn_prev <> gobjSyohn.mudtSYOHN(0).mlngCD Or w_ten_Prev <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                w_flg = gobjSyohn.fnc商品_get()
            End If

            If w_flg = True Then
                ' Unlike pass 1, there is no date cut-off and no store merge: every row adds its
                ' 仕, 売 and 在 into row i. A color/size not seen in pass 1 gets a new triple at the
                ' right end, set to 0 in all six rows.
                If w_color <> gobjSyohn.mudtSYOHN(0).mintCOLONO Or w_size <> gobjSyohn.mudtSYOHN(0).mintSIZENO Then
                    w_color = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    w_size = gobjSyohn.mudtSYOHN(0).mintSIZENO
                    Call subAddColumns(w_color, w_size, w_str明細カラムNM)
                End If
                Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT2_KOSU"))
                Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT3_KOSU"))
                Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT1_KOSU"))
            End If

            w_ten_Prev = gobjSyohn.mudtSYOHN(0).mintTENPO
            w_syohn_prev = gobjSyohn.mudtSYOHN(0).mlngCD
        Next

        '他週
        gobj日付管理.Fnc日付範囲取得()

        ' Earlier weeks move the current week's bounds back 7 days per row, whatever the radio
        ' mode. The integer is formatted with slashes, converted to Date, moved back with AddDays,
        ' and formatted as yyyyMMdd again, so month and year boundaries come out correctly.
        w_date = Format(gobj日付管理.mintStart週日付, "0000/00/00")
        w_start月日付 = Format(w_date.AddDays(-1 * 7), "yyyyMMdd")

        w_date = Format(gobj日付管理.mintEnd週日付, "0000/00/00")
        w_end月日付 = Format(w_date.AddDays(-1 * 7), "yyyyMMdd")

        Me.mFrm集計明細.gPara基本(1).blnWhereFlag = True
        Me.mFrm集計明細.gPara基本(1).lngFrom = w_start月日付
        Me.mFrm集計明細.gPara基本(1).lngTo = w_end月日付

        ' Same query with only the date range changed; the results are read from gudtOutTable_2
        ' again.
        Me.mFrm集計明細.ShowDialog()

        '集計済

        w_grow = fncSetPBar(50, Me.mFrm集計明細.gudtOutTable_2.Rows.Count, _
                                                            Me.CntFP.mcntFPintPbar(0), _
                                                            Me.CntFP.mcntFPintPbar(1), 10)
        Me.CntFP.cntsubFP_Disp(6)

        w_color = -1 : w_size = -1
        ' Row 2 is the week before the current one.
        i = 2

        w_ten_Prev = 0
        w_syohn_prev = 0

        For w_gint = 0 To Me.mFrm集計明細.gudtOutTable_2.Rows.Count - 1

            With CntFP
                .mcntFPintPbar(1) = .mcntFPintPbar(1) + 1 : .cntsubFP_Disp(6)
            End With

            gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
            gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GTENPO"))
            gobjSyohn.mudtSYOHN(0).mlngCD = CLng(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GSYOHN"))

            If w_syohn_prev <> gobjSyohn.mudtSYOHN(0).mlngCD Or w_ten_Prev <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                w_flg = gobjSyohn.fnc商品_get()
            End If

            If w_flg = True Then
                If w_color <> gobjSyohn.mudtSYOHN(0).mintCOLONO Or w_size <> gobjSyohn.mudtSYOHN(0).mintSIZENO Then

                    w_color = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    w_size = gobjSyohn.mudtSYOHN(0).mintSIZENO
                    Call subAddColumns(w_color, w_size, w_str明細カラムNM)
                End If
                Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT2_KOSU"))
                Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT3_KOSU"))
                Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT1_KOSU"))
            End If

            w_ten_Prev = gobjSyohn.mudtSYOHN(0).mintTENPO
            w_syohn_prev = gobjSyohn.mudtSYOHN(0).mlngCD
        Next

        ' Same steps as row 2, shifted 14 days back; the blocks below use 21 and 28. Each pass
        ' clears the previous store and product but keeps the one-element product buffer.
        w_date = Format(gobj日付管理.mintStart週日付, "0000/00/00")
        w_start月日付 = Format(w_date.AddDays(-1 * 14), "yyyyMMdd")

        w_date = Format(gobj日付管理.mintEnd週日付, "0000/00/00")
        w_end月日付 = Format(w_date.AddDays(-1 * 14), "yyyyMMdd")

        Me.mFrm集計明細.gPara基本(1).blnWhereFlag = True
        Me.mFrm集計明細.gPara基本(1).lngFrom = w_start月日付
        Me.mFrm集計明細.gPara基本(1).lngTo = w_end月日付

        Me.mFrm集計明細.ShowDialog()

        '集計済

        w_grow = fncSetPBar(60, Me.mFrm集計明細.gudtOutTable_2.Rows.Count, _
                                                            Me.CntFP.mcntFPintPbar(0), _
                                                            Me.CntFP.mcntFPintPbar(1), 10)
        Me.CntFP.cntsubFP_Disp(6)

        w_color = -1 : w_size = -1
        ' Row 3 is two weeks back.
        i = 3

        w_ten_Prev = 0
        w_syohn_prev = 0

        For w_gint = 0 To Me.mFrm集計明細.gudtOutTable_2.Rows.Count - 1

            With CntFP
                .mcntFPintPbar(1) = .mcntFPintPbar(1) + 1 : .cntsubFP_Disp(6)
            End With

            gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
            gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GTENPO"))
            gobjSyohn.mudtSYOHN(0).mlngCD = CLng(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GSYOHN"))

            If w_syohn_prev <> gobjSyohn.mudtSYOHN(0).mlngCD Or w_ten_Prev <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                w_flg = gobjSyohn.fnc商品_get()
            End If

            If w_flg = True Then
                If w_color <> gobjSyohn.mudtSYOHN(0).mintCOLONO Or w_size <> gobjSyohn.mudtSYOHN(0).mintSIZENO Then

                    w_color = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    w_size = gobjSyohn.mudtSYOHN(0).mintSIZENO
                    Call subAddColumns(w_color, w_size, w_str明細カラムNM)
                End If
                Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT2_KOSU"))
                Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT3_KOSU"))
                Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT1_KOSU"))
            End If

            w_ten_Prev = gobjSyohn.mudtSYOHN(0).mintTENPO
            w_syohn_prev = gobjSyohn.mudtSYOHN(0).mlngCD
        Next


        w_date = Format(gobj日付管理.mintStart週日付, "0000/00/00")
        w_start月日付 = Format(w_date.AddDays(-1 * 21), "yyyyMMdd")

        w_date = Format(gobj日付管理.mintEnd週日付, "0000/00/00")
        w_end月日付 = Format(w_date.AddDays(-1 * 21), "yyyyMMdd")

        Me.mFrm集計明細.gPara基本(1).blnWhereFlag = True
        Me.mFrm集計明細.gPara基本(1).lngFrom = w_start月日付
        Me.mFrm集計明細.gPara基本(1).lngTo = w_end月日付

        Me.mFrm集計明細.ShowDialog()

        '集計済

        w_grow = fncSetPBar(70, Me.mFrm集計明細.gudtOutTable_2.Rows.Count, _
                                                            Me.CntFP.mcntFPintPbar(0), _
                                                            Me.CntFP.mcntFPintPbar(1), 10)
        Me.CntFP.cntsubFP_Disp(6)

        w_color = -1 : w_size = -1
        ' Row 4 is three weeks back.
        i = 4

        w_ten_Prev = 0
        w_syohn_prev = 0

        For w_gint = 0 To Me.mFrm集計明細.gudtOutTable_2.Rows.Count - 1

            With CntFP
                .mcntFPintPbar(1) = .mcntFPintPbar(1) + 1 : .cntsubFP_Disp(6)
            End With

            gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
            gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GTENPO"))
            gobjSyohn.mudtSYOHN(0).mlngCD = CLng(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GSYOHN"))

            If w_syohn_prev <> gobjSyohn.mudtSYOHN(0).mlngCD Or w_ten_Prev <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                w_flg = gobjSyohn.fnc商品_get()
            End If

            If w_flg = True Then

                If w_color <> gobjSyohn.mudtSYOHN(0).mintCOLONO Or w_size <> gobjSyohn.mudtSYOHN(0).mintSIZENO Then

                    w_color = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    w_size = gobjSyohn.mudtSYOHN(0).mintSIZENO
                    Call subAddColumns(w_color, w_size, w_str明細カラムNM)
                End If
                Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT2_KOSU"))
                Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT3_KOSU"))
                Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT1_KOSU"))

            End If

            w_ten_Prev = gobjSyohn.mudtSYOHN(0).mintTENPO
            w_syohn_prev = gobjSyohn.mudtSYOHN(0).mlngCD
        Next

        w_date = Format(gobj日付管理.mintStart週日付, "0000/00/00")
        w_start月日付 = Format(w_date.AddDays(-1 * 28), "yyyyMMdd")

        w_date = Format(gobj日付管理.mintEnd週日付, "0000/00/00")
        w_end月日付 = Format(w_date.AddDays(-1 * 28), "yyyyMMdd")

        Me.mFrm集計明細.gPara基本(1).blnWhereFlag = True
        Me.mFrm集計明細.gPara基本(1).lngFrom = w_start月日付
        Me.mFrm集計明細.gPara基本(1).lngTo = w_end月日付

        Me.mFrm集計明細.ShowDialog()

        '集計済

        w_grow = fncSetPBar(80, Me.mFrm集計明細.gudtOutTable_2.Rows.Count, _
                                                            Me.CntFP.mcntFPintPbar(0), _
                                                            Me.CntFP.mcntFPintPbar(1), 10)
        Me.CntFP.cntsubFP_Disp(6)

        w_color = -1 : w_size = -1
        ' Row 5 is four weeks back.
        i = 5

        w_ten_Prev = 0
        w_syohn_prev = 0

        For w_gint = 0 To Me.mFrm集計明細.gudtOutTable_2.Rows.Count - 1

            With CntFP
                .mcntFPintPbar(1) = .mcntFPintPbar(1) + 1 : .cntsubFP_Disp(6)
            End With

            gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
            gobjSyohn.mudtSYOHN(0).mintTENPO = CInt(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GTENPO"))
            gobjSyohn.mudtSYOHN(0).mlngCD = CLng(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("GSYOHN"))

            If w_syohn_prev <> gobjSyohn.mudtSYOHN(0).mlngCD Or w_ten_Prev <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                w_flg = gobjSyohn.fnc商品_get()
            End If

            If w_flg = True Then
                If w_color <> gobjSyohn.mudtSYOHN(0).mintCOLONO Or w_size <> gobjSyohn.mudtSYOHN(0).mintSIZENO Then

                    w_color = gobjSyohn.mudtSYOHN(0).mintCOLONO
                    w_size = gobjSyohn.mudtSYOHN(0).mintSIZENO
                    Call subAddColumns(w_color, w_size, w_str明細カラムNM)
                End If
                Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("仕" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT2_KOSU"))
                Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("売" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT3_KOSU"))
                Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM) = _
                    CDec(Me.mdtb明細.Rows(i).Item("在" & w_str明細カラムNM)) + CDec(Me.mFrm集計明細.gudtOutTable_2.Rows(w_gint).Item("TOT1_KOSU"))
            End If

            w_ten_Prev = gobjSyohn.mudtSYOHN(0).mintTENPO
            w_syohn_prev = gobjSyohn.mudtSYOHN(0).mlngCD
        Next

        '商品データリセット----------------------------------------------------------
        ReDim gobjSyohn.mudtSYOHN(-1)


        ' The summary grid is bound only now, after all passes.
        Me.mrs表6合計.DataSource = Me.mdtb合計

        With CntFP
            'プログレスバーの表示
            .mcntFPintPbar(1) = .mcntFPintPbar(1) + w_grow \ 2 : .cntsubFP_Disp(6)
        End With

        '列の計を行を追加する
        For i = 0 To Me.mdtb明細.Rows.Count - 1
            ' In every row, columns 1 to 3 (the TTL triple) become the sum of every color/size
            ' triple from column 4 onward, in steps of 3. For example, triples at columns 4 to 6
            ' and 7 to 9 with 売 values 5 and 2 give column 1 = 7.
            w_uri = 0
            w_shi = 0
            w_zai = 0
            For w_int = 4 To Me.mdtb明細.Columns.Count - 1 Step 3
                w_uri += CDec(Me.mdtb明細.Rows(i).Item(w_int))
                w_shi += CDec(Me.mdtb明細.Rows(i).Item(w_int + 1))
                w_zai += CDec(Me.mdtb明細.Rows(i).Item(w_int + 2))
            Next
            Me.mdtb明細.Rows(i).Item(1) = w_uri
            Me.mdtb明細.Rows(i).Item(2) = w_shi
            Me.mdtb明細.Rows(i).Item(3) = w_zai
        Next

        For w_int = 1 To Me.mdtb明細.Columns.Count - 1
            ' Rebuilds row 0 from rows 1 to 5, replacing what pass 1 put there; pass 1 still
            ' decided the first column order. Stock columns, whose index is a multiple of 3 (3, 6,
            ' 9…), take the current week's value, while 売 and 仕 are summed. For example, 売 of 3,
            ' 2, 0, 1 and 4 gives 10, while a current-week 在 of 7 gives 7 rather than a five-week
            ' sum.
            If w_int Mod 3 = 0 Then
                Me.mdtb明細.Rows(0).Item(w_int) = CDec(Me.mdtb明細.Rows(1).Item(w_int))
            Else
                Me.mdtb明細.Rows(0).Item(w_int) = CDec(Me.mdtb明細.Rows(1).Item(w_int)) + CDec(Me.mdtb明細.Rows(2).Item(w_int)) + CDec(Me.mdtb明細.Rows(3).Item(w_int)) + CDec(Me.mdtb明細.Rows(4).Item(w_int)) + CDec(Me.mdtb明細.Rows(5).Item(w_int))
            End If

        Next

        ' The detail grid is bound again only after the table has all its columns, each matching a
        ' template cell.
        Me.mrs表6明細.DataSource = Me.mdtb明細
        Me.mrs表6明細.ActivePosition = New MPosition(1, 0, 0)

        ' The progress bar is forced to full and the footer message cleared before returning True.
        With CntFP
            '[Msg:処理中・・・]を消す
            .mcntFPstrMsg = "" : .cntsubFP_Disp(5)
            'プログレスバーの表示
            .mcntFPintPbar(1) = .mcntFPintPbar(0) : .cntsubFP_Disp(6)

        End With
        Return True
    End Function
#End Region

    ''
    '' 画面固有関数
    ''

#Region "デフォルト設定（基準日）"
    '---------------------------------------------------------------------------------------
    ' Procedure 名 : 店舗_範囲_To_集計
    ' 機能      : 店舗範囲（To）を集計（売上、納品書、月次在庫累計書）クラスにセット
    '           : 但し、フリー選択は個別選択とする
    ' 返            : なし
    ' 引            : なし
    '---------------------------------------------------------------------------------------
    '

    Private Sub sub店舗_範囲_To_集計()

        ' Copies the stores ticked on the print-range form's store picker into the shared gFrm集計明細
        ' instance as an explicit list. The array starts empty and grows by one per ticked entry,
        ' and mintTENPO_Free_MAX ends as the count. For example, ticks at indices 0 and 3 give a
        ' two-element array and a count of 2; with no ticks the array stays empty and the count is
        ' 0, while the store condition flag is still set.
        Dim w_int01 As Integer
        Dim w_ten_cnt As Integer = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mintTenpo_Max
        Dim w_cnt As Integer = -1

        With gFrm集計明細
            .gPara基本(3).blnWhereFlag = True
            ReDim .mudtTENPO_SET(-1)  '店舗設定バッファー [店舗数]
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True
            For w_int01 = 0 To w_ten_cnt - 1
                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(w_int01).blnTSEL = True Then

                    w_cnt = w_cnt + 1
                    .mintTENPO_Free_MAX = w_cnt + 1 '個別選択数
                    ReDim Preserve .mudtTENPO_SET(w_cnt)

                    .mudtTENPO_SET(w_cnt) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtTENPO_SET(w_int01).intCd
                End If
            Next w_int01

        End With

    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure 名 : ｱｲﾃﾑ_範囲_To_集計
    ' 機能      : ｱｲﾃﾑ範囲（To）を集計（売上、納品書、月次在庫累計書）クラスにセット
    '           : 但し、フリー選択は個別選択とする
    ' 返            : なし
    ' 引            : なし
    '---------------------------------------------------------------------------------------
    '
    Private Sub subｱｲﾃﾑ_範囲_To_集計()
        ' Same method as the store list, for the 部門 picker: each ticked code is appended to
        ' gFrm集計明細.mudtBUMON_SET, and mintBUMON_Free_MAX ends as the number appended.
        Dim w_int01 As Integer
        Dim w_item_cnt As Integer = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mintBumon_Max
        Dim w_cnt As Integer

        With gFrm集計明細
            w_cnt = -1

            .gPara基本(6).blnWhereFlag = True

            ReDim .mudtBUMON_SET(-1)  'ｱｲﾃﾑ設定バッファー [ｱｲﾃﾑ数]
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            For w_int01 = 0 To w_item_cnt - 1

                If gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(w_int01).blnBSEL = True Then

                    w_cnt = w_cnt + 1
                    .mintBUMON_Free_MAX = w_cnt + 1 '個別選択数
                    ReDim Preserve .mudtBUMON_SET(w_cnt)

                    .mudtBUMON_SET(w_cnt) = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.mudtBUMON_SET(w_int01).intCd
                End If
            Next w_int01
        End With
    End Sub
    ''' <summary>
    ''' Calendar button: opens the same calendar as the Home key, then moves focus to the control
    ''' after txt基準日.
    ''' </summary>
    Private Sub cbo基準日_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo基準日.Click

        gintTag = 89
        mFrmSK5006.subｶﾚﾝﾀﾞｰ処理(Me.txt基準日)
        Call Me.SelectNextControl(Me.txt基準日, True, True, True, True)
    End Sub

#End Region

#Region "選択画面からチェックした選択したRowを返す"
    Private Sub mrs表6明細_CellClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles mrs表6明細.CellClick

        ' The drill-down form receives the same product row and the base date as a yyyyMMdd
        ' integer.
        Dim w_Frm224 As New Frm店別SKU別売上在庫数

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                Me.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        Me.CntFP.cntsubFP_Disp(5)


        ' DoEvents lets the footer message paint before the modal drill-down form starts.
        System.Windows.Forms.Application.DoEvents()

        w_Frm224.ProSelRow = Me.SelRow
        w_Frm224.mint基準日 = CInt(Replace(Me.txt基準日.Text, "/", ""))

        w_Frm224.ShowDialog()

        w_Frm224.Dispose()


        With CntFP
            '[Msg:処理中・・・]を消す
            .mcntFPstrMsg = "" : .cntsubFP_Disp(5)
        End With

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
#End Region


    '---------------------------------------------------------------------------------------
    ' Procedure 名 : subAddColumns
    ' 機能      : da明細にカラムを追加する
    ' 返            :
    ' 引            : inColor    : カラムのカラー
    '           : inSize     : カラムのサイズ
    '           : ColName    : 追加列名（カラムのカラー、サイズ）
    '---------------------------------------------------------------------------------------
    '
    Private Sub subAddColumns(ByVal inColor As Integer, ByVal inSize As Integer, ByRef ColName As String)

        ' Makes sure a 売/仕/在 triple exists for a color/size and always returns its name suffix
        ' through ColName. The suffix is TTL for color -1, otherwise color and size as four digits
        ' each: color 12 and size 3 give 00120003, so the columns are 売00120003, 仕00120003 and
        ' 在00120003. A new triple adds three template columns with three header rows, plus three
        ' Decimal table columns.
        Dim i As Integer
        Dim w_drow As DataRow
        Dim w_DKEY(0) As DataColumn
        Dim w_刈(0) As Object

        If inColor = -1 Then
            ColName = "TTL"
        Else
            ColName = Format(inColor, "0000") & Format(inSize, "0000")
        End If

        ''同一カラム名チェック
        For i = 1 To Me.mdtb明細.Columns.Count - 1 Step 3
            ' The duplicate check looks only at each triple's 売 column (1, 4, 7…). ColName is
            ' already set when it exits, and callers use it in that case too.
            If Me.mdtb明細.Columns(i).ColumnName = "売" & ColName Then
                Exit Sub
            End If
        Next

        ' A color change starts a new header run at the current column count, or at 0 before any
        ' triple exists. While the color stays the same, each new size widens the merge in header
        ' row 0 from mintCol onward. For example, color 5 with sizes 1 and 2 added after TTL
        ' merges columns 3 to 5, then 3 to 8.
        If Me.mintColor <> inColor Then
            Me.mintColor = inColor
            Me.mintCol = Me.mrs表6明細.Template.ColumnHeaders.MaxColumns
            If Me.mintCol < 3 Then Me.mintCol = 0
        End If


        '
        Me.mobjTemplate = Me.mrs表6明細.Template


        With Me.mobjTemplate
            'Format作成

            'ヘッダー設定＆マージ１段目（カラー）
            i = .ColumnHeaders.MaxColumns
            ' i is the first column of the new triple. Fewer than 3 header columns means only the
            ' initial single column exists, so the triple starts at 0.
            If i < 3 Then
                i = 0
                .ColumnHeaders.MaxColumns = 3
            Else
                .ColumnHeaders.MaxColumns = .ColumnHeaders.MaxColumns + 3
            End If

            .ColumnHeaders(i, 0, i + 2, 2).BackColor = System.Drawing.Color.RoyalBlue
            .ColumnHeaders(i, 0, i + 2, 2).ForeColor = System.Drawing.Color.White
            .ColumnHeaders(i, 0, i + 2, 2).Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!)

            .ColumnHeaders.Merge(New TRange(Me.mintCol, 0, i + 2, 0))


            'ヘッダー設定＆マージ２段目（サイズ）

            If inColor < 0 Then

                ' TTL gets one caption merged over the first two header rows.
                .ColumnHeaders(i, 0).Caption = "ＴＴＬ"
                .ColumnHeaders(i, 1).Caption = Nothing
                .ColumnHeaders.Merge(New TRange(i, 0, i + 2, 1))

            Else

                ' Color and size names come from gdtbカラー and gdtbサイズ, looked up by CD. A code that
                ' is not found gets a marked 未登録 caption with the 4-digit code. fncCSV_Write_Title
                ' later calls Rows.Find on the same tables.
                w_DKEY(0) = gdtbカラー.Columns("CD")
                gdtbカラー.PrimaryKey = w_DKEY
                w_刈(0) = inColor
                w_drow = gdtbカラー.Rows.Find(w_刈)

                If w_drow Is Nothing Then '{不明コード} 
                    .ColumnHeaders(i, 0).Caption = "* 未登録(" & Format(w_刈(0), "0000") & ") *"
                Else
                    .ColumnHeaders(i, 0).Caption = w_drow("NM").ToString.Trim
                End If

                ' Header row 1 is merged over the triple, so the size caption spans its three
                ' columns.
                .ColumnHeaders.Merge(New TRange(i, 1, i + 2, 1))

                w_DKEY(0) = gdtbサイズ.Columns("CD")
                gdtbサイズ.PrimaryKey = w_DKEY
                w_刈(0) = inSize
                w_drow = gdtbサイズ.Rows.Find(w_刈)

                If w_drow Is Nothing Then
                    .ColumnHeaders(i, 1).Caption = "* 未登録(" & Format(w_刈(0), "0000") & ") *"
                Else
                    .ColumnHeaders(i, 1).Caption = w_drow("NM").ToString.Trim
                End If

            End If


            ' The third header row names the three value columns from entries 93, 92 and 94, which
            ' also give their widths. The cells are bound to 売, 仕 and 在 in that order.
            .ColumnHeaders(i, 2).Caption = gudt項目Data(93).mstrName.Trim()
            .ColumnHeaders(i + 1, 2).Caption = gudt項目Data(92).mstrName.Trim()
            .ColumnHeaders(i + 2, 2).Caption = gudt項目Data(94).mstrName.Trim()

            .ColumnHeaders.SetColumnWidth(i, gudt項目Data(93).mintPosX)
            .ColumnHeaders.SetColumnWidth(i + 1, gudt項目Data(92).mintPosX)
            .ColumnHeaders.SetColumnWidth(i + 2, gudt項目Data(94).mintPosX)

            .Cells(i, 0).DataField = "売" & ColName
            .Cells(i + 1, 0).DataField = "仕" & ColName
            .Cells(i + 2, 0).DataField = "在" & ColName

            .Cells(i, 0, i + 2, 0).Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!)
            .Cells(i, 0, i + 2, 0).Editor = Me.mobjEditor
            ' Cells are disabled for display only. The disabled fore color keeps the text
            ' readable, and the 売 column is shown in blue.
            .Cells(i, 0, i + 2, 0).Enabled = False
            .Cells(i, 0, i + 2, 0).DisabledForeColor = System.Drawing.SystemColors.ControlText
            .Cells(i, 0).DisabledForeColor = System.Drawing.Color.Blue
            .Cells(i, 0, i + 2, 0).SetBorder(New BorderLine(System.Drawing.SystemColors.ControlText, BorderLineStyle.Solid), Borders.All)

        End With

        Me.mrs表6明細.Template = Me.mobjTemplate

        ' Each template cell beyond the table's current column count becomes a Decimal column
        ' named by its DataField, so table column k matches grid cell k − 1. New columns are set
        ' to 0 in all six rows, so the CDec additions in fnc明細集計 never meet DBNull.
        Dim Indx As Integer = Me.mdtb明細.Columns.Count
        Dim w_int As Integer
        Dim w_Name As String

        For i = Indx To Me.mrs表6明細.Template.Cells.MaxColumns
            w_Name = Me.mrs表6明細.Template.Cells(i - 1, 0).DataField
            Me.mdtb明細.Columns.Add(w_Name, GetType(Decimal))
            For w_int = 0 To Me.mdtb明細.Rows.Count - 1
                Me.mdtb明細.Rows(w_int).Item(w_Name) = 0
            Next
        Next

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure 名 : subCSV書出処理
    ' 機能      : データセットをCSVファイル出力する処理（ファイル名取得し）
    ' 返            : なし
    ' 引            : なし
    '---------------------------------------------------------------------------------------
    '
    Private Sub subCSV書出処理()
        ' Writes the CSV through the shared helper. Title and file name drop full- and half-width
        ' spaces from gHeaderTitle; for example, a title of 週間 SKU gives a file name of 週間SKU_,
        ' then the program id, then .csv.
        Dim w_FileName As String
        Dim w_Status As Integer

        'MSG設定＆表示
        With gobjCommDB
            If .FncGET_MSG(26, 26) = True Then
                Me.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        Me.CntFP.cntsubFP_Disp(5)


        '
        'データセットの形式を望みのcsvに変換する
        '------------------------------------------------------------------------------------------
        '部品（CSVファイルパス＆名をセット、実行）を使って上記ファイルを書き込む
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        'CSVパス取得
        If (gintIniCSV_WRITE_Last = 1) Then
            ' The start folder is the last-used folder when the INI flag is 1. That folder is
            ' updated only after a complete write.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        ' The helper uses these fields and reports back the chosen file name and a status code.
        gobjCommDB.pfcCSV_Write_Main()

        w_FileName = gobjCommDB.mstrCSV_Write_File_Name
        w_Status = gobjCommDB.mintCSV_Write_Status

        ' Status 0 writes the header and item lines. Statuses 1 and 2, and any other value, each
        ' show a different footer message and write nothing.
        If w_Status = 0 Then

            ' ヘッダー書き込み処理 (共通処理)
            If fncCSV_Write_Head() = False Then Exit Sub

            ' 項目書き込み処理 (個別処理)
            If fncCSV_Write_Item() = False Then Exit Sub

            '終了メッセージ
            With gobjCommDB
                If .FncGET_MSG(27, 27) = True Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Me.CntFP.cntsubFP_Disp(5)

            'CSVパスの保管
            gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path

        ElseIf w_Status = 1 Then

            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Me.CntFP.cntsubFP_Disp(5)

        ElseIf w_Status = 2 Then

            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Me.CntFP.cntsubFP_Disp(5)

        Else

            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Me.CntFP.cntsubFP_Disp(5)

        End If

    End Sub

    '---------------------------------------------------------------------------------------
    ' Function名 : fncCSV_Write_Head
    ' 機能      : ファイルヘッダの書き込み
    ' 返            : 0=err 0以外=正常
    ' 引            : 無し
    '---------------------------------------------------------------------------------------
    '
    Private Function fncCSV_Write_Head() As Boolean
        Dim str_text As String

        ' Title line with the program id in parentheses. It is the only write that passes False;
        ' every later line passes True. Any failed write shows a message and ends the export.
        str_text = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        'ＣＳＶタイトルとシステム名等を書き込み
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, str_text) = True Then

            'ＣＳＶタイトルを書き込み
            If fncCSV_Write_Title() = False Then
                Return False
            End If

        Else

            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False

        End If

        Return True

    End Function

    '---------------------------------------------------------------------------------------
    ' Function名 : fncCSV_Write_Title
    ' 機能      : 合計部と項目タイトル行の書き込み
    ' 返            : False=err True=正常
    ' 引            : 無し
    '---------------------------------------------------------------------------------------
    '
    Private Function fncCSV_Write_Title() As Boolean
        ' Writes six lines ahead of the data: summary captions, the summary values from mdtb合計 row
        ' 0, an empty line, the color line, the size line and the item names. The values are read
        ' by column name, so those columns must exist in SelRow's table. Any failed write returns
        ' False.
        Dim i As Integer
        Dim w_row As DataRow
        Dim w_刈(0) As Object
        Dim w_strBody As String

        '合計部のタイトル
        w_strBody = gudt項目Data(46).mstrName.TrimEnd & "," & _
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

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, w_strBody) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        '合計部のデータ
        w_strBody = Me.mdtb合計.Rows(0).Item("ｱｲﾃﾑ").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("ﾌﾞﾗﾝﾄﾞ").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("品番").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("商品名").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("上代").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("仕入数").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("売数").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("在庫数").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("返品数").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("下代率").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("在庫日数").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("ロス率").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("粗利率").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("仕入高").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("実売").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("粗利高").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("回転日数1").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("回転日数2").ToString.TrimEnd & "," & _
                    Me.mdtb合計.Rows(0).Item("消化率").ToString.TrimEnd

        ' Summary values follow the same column order as the captions line above.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, w_strBody) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        '空行
        w_strBody = Nothing
        ' An empty body writes the blank line between the summary and the detail header.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, w_strBody) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        'カラー行
        w_strBody = "週,"
        ' Color line: the first cell is 週 and TTL heads the first triple. A color name is written
        ' only where the color part of the 売 column name (characters 2 to 5 of 売CCCCSSSS) differs
        ' from the previous triple's; otherwise the cells stay empty, matching the merged grid
        ' header.
        For i = 1 To Me.mdtb明細.Columns.Count - 1 Step 3
            If i = 1 Then
                w_strBody &= "ＴＴＬ,,,"
            ElseIf Mid(Me.mdtb明細.Columns(i).ColumnName, 2, 4) <> Mid(Me.mdtb明細.Columns(i - 3).ColumnName, 2, 4) Then
                w_刈(0) = Mid(Me.mdtb明細.Columns(i).ColumnName, 2, 4)
                w_row = gdtbカラー.Rows.Find(w_刈)
                If w_row Is Nothing Then
                    w_strBody = w_strBody & "* 未定義(" & Format(w_刈(0), "0000") & ") *,,,"
                Else
                    w_strBody = w_strBody & w_row("NM").ToString.TrimEnd & ",,,"
                End If
            Else
                w_strBody &= ",,,"
            End If
        Next

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, w_strBody) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        'サイズ行
        w_strBody = ",,,,"
        ' The size line starts with four empty cells (row label plus the TTL triple), then the
        ' size part (characters 6 to 9) of each color/size triple's 売 column.
        For i = 4 To Me.mdtb明細.Columns.Count - 1 Step 3
            w_刈(0) = Mid(Me.mdtb明細.Columns(i).ColumnName, 6, 4)
            w_row = gdtbサイズ.Rows.Find(w_刈)
            If w_row Is Nothing Then
                w_strBody = w_strBody & "* 未定義(" & Format(w_刈(0), "0000") & ") *,,,"
            Else
                w_strBody = w_strBody & w_row("NM").ToString.TrimEnd & ",,,"
            End If
        Next

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, w_strBody) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        '項目名行
        w_strBody = ","
        ' Item-name line: one leading empty cell, then three names per triple, with no separator
        ' after the last triple. With 7 columns, i = 2 appends and adds a comma (3 < 6), and i = 5
        ' appends without one (6 < 6 is false).
        For i = 2 To Me.mdtb明細.Columns.Count - 1 Step 3
            w_strBody = w_strBody & gudt項目Data(69).mstrName.TrimEnd & "," & gudt項目Data(68).mstrName.TrimEnd & "," & gudt項目Data(70).mstrName.TrimEnd
            If i + 1 < Me.mdtb明細.Columns.Count - 1 Then
                w_strBody &= ","
            End If
        Next

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, w_strBody) = False Then
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        Return True

    End Function

    '---------------------------------------------------------------------------------------
    ' Function名 : fncCSV_Write_Item
    ' 機能      : 明細行の書き込み
    ' 返            : False=err True=正常
    ' 引            : 無し
    '---------------------------------------------------------------------------------------
    '
    Private Function fncCSV_Write_Item() As Boolean

        Dim i As Integer
        Dim j As Integer

        Dim mintCsvLen As Integer = Me.mdtb明細.Columns.Count

        Dim w_strBody As String

        i = 0

        'バーの表示
        CntFP.mcntFPintPbar(0) = Me.mdtb明細.Rows.Count
        ' The progress bar runs from 0 up to the number of detail rows.
        CntFP.mcntFPintPbar(1) = i

        For j = 0 To Me.mdtb明細.Rows.Count - 1

            CntFP.mcntFPintPbar(1) = CntFP.mcntFPintPbar(1) + 1
            Me.CntFP.cntsubFP_Disp(6)

            ' Row labels follow the fixed row order set in Load, written here with full-width
            ' digits; Case Else covers row 5.
            Select Case j
                Case 0
                    w_strBody = "ＴＴＬ,"
                Case 1
                    w_strBody = "当週,"
                Case 2
                    w_strBody = "－１,"
                Case 3
                    w_strBody = "－２,"
                Case 4
                    w_strBody = "－３,"
                Case Else
                    w_strBody = "－４,"
            End Select
            ' Every value column from 1 on, joined by commas with no trailing comma.
            For i = 1 To Me.mdtb明細.Columns.Count - 1
                w_strBody = w_strBody & Me.mdtb明細.Rows(j).Item(i).ToString.TrimEnd
                If (i < Me.mdtb明細.Columns.Count - 1) Then
                    w_strBody = w_strBody & ","
                End If
            Next

            ' ＣＳＶファイルに書き込み行
            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, w_strBody) = False Then

                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                Return False

            End If
        Next

        Return True

    End Function

    '---------------------------------------------------------------------------------------
    ' Function名 : subPDFFile_Out
    ' 機能      : 表示のデータセットをPDFファイル出力する
    ' 返            : 0=正常 0以外=err
    ' 引            : 無し
    '---------------------------------------------------------------------------------------
    '
    Private Function subPDFFile_Out() As Integer

        ' Only chooses the PDF file, using the same helper as the CSV export (title, start folder,
        ' name ending in .PDF, filter), and returns the helper's status. The caller produces the
        ' report afterwards with print type 3 when the status is 0.
        Dim w_FileName As String
        Dim w_Status As Integer

        'データセットの形式を望みのPDFに変換する
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        'CSVパス取得
        If (gintIniCSV_WRITE_Last = 1) Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        gobjCommDB.pfcCSV_Write_Main()

        w_FileName = gobjCommDB.mstrCSV_Write_File_Name
        w_Status = gobjCommDB.mintCSV_Write_Status

        If w_Status = 0 Then

            'MSG設定＆表示
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Me.CntFP.cntsubFP_Disp(5)


        ElseIf w_Status = 1 Then

            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Me.CntFP.cntsubFP_Disp(5)

        ElseIf w_Status = 2 Then

            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Me.CntFP.cntsubFP_Disp(5)
        Else

            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    Me.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            Me.CntFP.cntsubFP_Disp(5)

        End If

        ' The caller goes ahead only on 0. Every other status has already set its footer message.
        Return w_Status

    End Function

End Class
