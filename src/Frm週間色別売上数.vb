' Shows, for one selected product row, a one-row summary grid and a six-row grid of sales,
' purchase and stock quantities by color: a total row, the current period, and each of the four
' preceding weeks. Load places the controls from the gudt項目Data settings and builds the fixed
' six-row detail table. Shown sets up the header and function keys, then calls fnc明細集計. That
' function runs mFrm集計明細 once for the current period and five more times for weekly ranges,
' resolves each product's color through gobjSyohn, and lets subAddColumns grow both the grid
' template and the table by one sales/purchase/stock triplet per color. SelRow must be set through
' ProSelRow before Shown, because both the summary row and the 品番 filter come from it. The
' function-key handler either re-runs the aggregation, hands the two tables to mFrmRptPrint
' through the gdtb合計/gdtb明細 globals for print and PDF, or writes them to CSV through subCSV書出処理
' and its helpers.
Imports SK5006.ModSK5006_Main
Public Class Frm週間色別売上数

    ''' <summary>
    ''' Function-key numbers used as indexes into the CntFP arrays. KeyDown turns F1–F24 (key codes
    ''' 112–135) into 1–24 by subtracting 111, so F5 arrives as 5 and matches F印刷.
    ''' </summary>
    Private Const F終了 = 1
    Private Const F中止 = 3
    Private Const F印刷 = 5
    Private Const F即印刷 = 6
    Private Const FＰＤＦ = 7
    Private Const FＣＳＶ = 8
    Private Const F表示 = 12

    '-- 2013/06/03 add
    Private mdtb合計 As New DataTable
    ''' <summary>
    ''' Detail table bound to mrs表2明細. Column 0 holds the row title and the rest are Decimal
    ''' triplets 売/仕/在 with a name suffix: first "TTL", then one four-digit color code per color.
    ''' Columns 1–3 are therefore the totals and each color starts at column 4, 7, 10 and so on. Its
    ''' six rows are created once in Load and reused by every aggregation.
    ''' </summary>
    Private mdtb明細 As New DataTable
    ''' <summary>
    ''' Work table for the current-period pass, keyed by 店舗 and カラー. fnc明細集計 clears it on each run
    ''' and then replaces it with a color-sorted clone.
    ''' </summary>
    Private mdtbTTL As New DataTable
    ''' <summary>
    ''' Source row of the product being analysed, supplied by the caller through ProSelRow. fnc明細集計
    ''' reads it for the summary columns and its 品番, and the cell-click handler passes it on.
    ''' </summary>
    Private SelRow As DataRow

    ''' <summary>
    ''' Aggregation form reused for every query. Its parameters persist between ShowDialog calls, so
    ''' after the first full setup fnc明細集計 only changes the date range and the result table number.
    ''' </summary>
    Private mFrm集計明細 As New Frm集計明細.mFrm集計明細
    ''' <summary>
    ''' Editor taken from the template's first cell in Load and assigned to every cell that
    ''' subAddColumns creates.
    ''' </summary>
    Private mobjEditor As GrapeCity.Win.ElTabelle.Editors.GridEditor
    ''' <summary>
    ''' Working copy of the detail grid's template: it is read from the grid, changed, and assigned
    ''' back so the grid picks up new columns.
    ''' </summary>
    Private mobjTemplate As New GrapeCity.Win.ElTabelle.Template


    ''' <summary>
    ''' Must be assigned before the form is shown, since Shown starts the aggregation that reads
    ''' SelRow at once.
    ''' </summary>
    Public WriteOnly Property ProSelRow() As DataRow
        Set(ByVal value As DataRow)  'SET
            SelRow = value   'フィールドに格納
        End Set
    End Property

    ''' <summary>
    ''' Holding Shift shows the alternate function-key captions (mode 2) until KeyUp restores mode
    ''' 1. F1–F24 are forwarded to CntFP, which raises cntFkey_Down with the key number. Home opens
    ''' the shared calendar for txt基準日 with gintTag 65, the same item number the box is positioned
    ''' from. Shown disables the box, so Home has an effect only once it is enabled again.
    ''' </summary>
    Private Sub Frm週間色別売上数_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(2)
        ElseIf e.KeyCode >= 112 And e.KeyCode <= 135 Then
            CntFP.cntFkey_Down_Chk(e.KeyCode - 111)
        ElseIf e.KeyCode = Keys.Home Then            'ホームキー押下時（テキストカレンダー起動）
            If txt基準日.Enabled = True Then
                gintTag = 65
                mFrmSK5006.subｶﾚﾝﾀﾞｰ処理(txt基準日)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Every key-up is marked handled, not only Shift.
    ''' </summary>
    Private Sub Frm週間色別売上数_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If
        e.Handled = True
    End Sub

    Private Sub Frm週間色別売上数_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' One-element action list for the Enter shortcut registered at the end of Load.
        Dim wmrsFuncKeys(0) As GrapeCity.Win.ElTabelle.MKeyAction

        Me.Cursor = Cursors.WaitCursor          'カーソル 砂時計
        ' Drawing of the detail grid stays off while fnc明細集計 builds its columns; Shown turns it
        ' back on after a successful run.
        mrs表2明細.Redraw = False

        ' A control whose gudt項目Data flag is zero stays hidden; otherwise its top and left come
        ' from that item's mintPosY and mintPosX. Items 65, 66 and 67 drive the base-date group,
        ' the summary grid and the detail grid.
        lbl基準日.Visible = False
        txt基準日.Visible = False
        cbo基準日.Visible = False
        If gudt項目Data(65).mintFlag <> 0 Then
            lbl基準日.Visible = True
            txt基準日.Visible = True
            cbo基準日.Visible = True
            lbl基準日.Top = gudt項目Data(65).mintPosY
            lbl基準日.Left = gudt項目Data(65).mintPosX
            txt基準日.Top = gudt項目Data(65).mintPosY
            ' The date box and the calendar button are chained 1 pixel to the right of the control
            ' before them, so only the label's position is configured.
            txt基準日.Left = lbl基準日.Left + lbl基準日.Width + 1
            cbo基準日.Top = gudt項目Data(65).mintPosY
            cbo基準日.Left = txt基準日.Left + txt基準日.Width + 1
        End If

        mrs表2合計.Visible = False                           '表2
        If gudt項目Data(66).mintFlag <> 0 Then
            mrs表2合計.Visible = True                           '表2
            mrs表2合計.Top = gudt項目Data(66).mintPosY      '表2
            mrs表2合計.Left = gudt項目Data(66).mintPosX     '表2
        End If

        mrs表2明細.Visible = False                           '表2
        If gudt項目Data(67).mintFlag <> 0 Then
            mrs表2明細.Visible = True                           '表2
            mrs表2明細.Top = gudt項目Data(67).mintPosY      '表2
            mrs表2明細.Left = gudt項目Data(67).mintPosX      '表2
        End If

        ' The summary grid has 19 columns whose widths (mintPosX) and captions come from items 46
        ' to 64, one item per column. fncCSV_Write_Title writes the same captions as the CSV
        ' summary header.
        mrs表2合計.CornerHeaders.SetColumnWidth(0, 50)   '表2
        mrs表2合計.ColumnHeaders.SetColumnWidth(0, gudt項目Data(46).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(1, gudt項目Data(47).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(2, gudt項目Data(48).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(3, gudt項目Data(49).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(4, gudt項目Data(50).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(5, gudt項目Data(51).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(6, gudt項目Data(52).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(7, gudt項目Data(53).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(8, gudt項目Data(54).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(9, gudt項目Data(55).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(10, gudt項目Data(56).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(11, gudt項目Data(57).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(12, gudt項目Data(58).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(13, gudt項目Data(59).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(14, gudt項目Data(60).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(15, gudt項目Data(61).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(16, gudt項目Data(62).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(17, gudt項目Data(63).mintPosX)
        mrs表2合計.ColumnHeaders.SetColumnWidth(18, gudt項目Data(64).mintPosX)
        mrs表2合計.ColumnHeaders(0, 0).Value = gudt項目Data(46).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(1, 0).Value = gudt項目Data(47).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(2, 0).Value = gudt項目Data(48).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(3, 0).Value = gudt項目Data(49).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(4, 0).Value = gudt項目Data(50).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(5, 0).Value = gudt項目Data(51).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(6, 0).Value = gudt項目Data(52).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(7, 0).Value = gudt項目Data(53).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(8, 0).Value = gudt項目Data(54).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(9, 0).Value = gudt項目Data(55).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(10, 0).Value = gudt項目Data(56).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(11, 0).Value = gudt項目Data(57).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(12, 0).Value = gudt項目Data(58).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(13, 0).Value = gudt項目Data(59).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(14, 0).Value = gudt項目Data(60).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(15, 0).Value = gudt項目Data(61).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(16, 0).Value = gudt項目Data(62).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(17, 0).Value = gudt項目Data(63).mstrName.Trim  '表2
        mrs表2合計.ColumnHeaders(18, 0).Value = gudt項目Data(64).mstrName.Trim  '表2

        mrs表2明細.CornerHeaders.SetColumnWidth(0, 50)   '表2
        ' The detail template is cut back to a single cell column. subAddColumns later widens it
        ' three columns at a time, and the DataTable columns are derived from the template's cell
        ' DataFields.
        mobjTemplate = mrs表2明細.Template
        mobjEditor = mrs表2明細.Template.Cells(0, 0).Editor
        mobjTemplate.CornerHeaders.MaxColumns = 1 'コーナー初期表示数
        mobjTemplate.Cells.MaxColumns = 1 'セル初期表示数
        mrs表2明細.Template = mobjTemplate
        '-- 合計表示用
        mdtb明細.Columns.Add("ﾀｲﾄﾙ", GetType(String))
        ' The title column is the only non-numeric column. Load runs once, so the column is added
        ' once and F3/F12 reruns keep it.
        Dim wmdata As DataRow

        '-- データ入力
        For intii As Integer = 0 To 5
            ' Row order is fixed: index 0 is the total, 1 the current week, and 2 to 5 are one to
            ' four weeks back. fnc明細集計 writes each pass to its row by index, and fncCSV_Write_Item
            ' labels rows by the same index.
            wmdata = mdtb明細.NewRow
            Select Case intii
                Case 0
                    wmdata("ﾀｲﾄﾙ") = "TTL"
                Case 1
                    wmdata("ﾀｲﾄﾙ") = "当週"
                Case 2
                    wmdata("ﾀｲﾄﾙ") = "-1"
                Case 3
                    wmdata("ﾀｲﾄﾙ") = "-2"
                Case 4
                    wmdata("ﾀｲﾄﾙ") = "-3"
                Case 5
                    wmdata("ﾀｲﾄﾙ") = "-4"
            End Select
            mdtb明細.Rows.Add(wmdata)
        Next

        '-- ｼｮｰﾄｶｯﾄキー設定
        wmrsFuncKeys(0) = GrapeCity.Win.ElTabelle.MKeyAction.NextCell  ' TAB ENTERキー
        ' Enter is mapped to NextCell, so it moves across the grid instead of leaving it.
        mrs表2明細.Shortcuts.Add(Keys.Enter, wmrsFuncKeys)             'ｷｰ 右
    End Sub

    Private Sub Frm週間色別売上数_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'Frmプリント範囲の起動が確定した地点でHeader情報を表示する
        gHeaderTitle = gudt項目Data(66).mstrMemo1.TrimEnd     '表2
        ' The header title comes from item 66's memo. Header slots 1–9 are copied from the
        ' print-range form's header, so both screens show the same conditions. Slot 11 gets the
        ' configured printer name only when one is set.
        CntHP.mcntHP_Init()
        CntHP.mcntHP_NAME(0) = gHeaderTitle
        Dim ｲﾝｸﾘﾒﾝﾄ As Integer
        For ｲﾝｸﾘﾒﾝﾄ = 1 To 9
            CntHP.mcntHP_NAME(ｲﾝｸﾘﾒﾝﾄ) = gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(ｲﾝｸﾘﾒﾝﾄ)
        Next

        If Len(mFrmSK5006.mXml画面定義.Xmlプリンター.Trim) > 0 Then
            CntHP.mcntHP_NAME(11) = mFrmSK5006.mXml画面定義.Xmlプリンター
        End If

        CntHP.mcntHP_Disp()

        ' F1, F5, F6, F7 and F8 are enabled. F3 and F12 get captions and colors here but start
        ' disabled.
        CntFP.mcntFP_Init()
        CntFP.mcntFPintF_FUNC(0) = True
        CntFP.mcntFPintF_FUNC(F終了) = True
        CntFP.mcntFPstrL_NAME(F終了) = "F" & F終了
        CntFP.mcntFPstrB_NAME(F終了) = "戻る"
        CntFP.mcntFPcolBColor(F終了) = Color.LightCoral 'Dark Red
        CntFP.mcntFPcolFColor(F終了) = Color.Black
        CntFP.mcntFPintF_FUNC(F中止) = False
        CntFP.mcntFPstrL_NAME(F中止) = "F" & F中止
        CntFP.mcntFPstrB_NAME(F中止) = "中止"
        CntFP.mcntFPcolBColor(F中止) = Color.LightPink 'Red
        CntFP.mcntFPcolFColor(F中止) = Color.Red

        '---- fromてすと　2011/09/01 ----
        CntFP.mcntFPintF_FUNC(F印刷) = True
        CntFP.mcntFPstrL_NAME(F印刷) = "F" & F印刷
        CntFP.mcntFPstrB_NAME(F印刷) = "印刷"
        CntFP.mcntFPcolBColor(F印刷) = gcolB表示
        CntFP.mcntFPcolFColor(F印刷) = gcolF表示

        CntFP.mcntFPintF_FUNC(F即印刷) = True
        CntFP.mcntFPstrL_NAME(F即印刷) = "F" & F即印刷
        CntFP.mcntFPstrB_NAME(F即印刷) = "即印刷"
        CntFP.mcntFPcolBColor(F即印刷) = gcolB即印字
        CntFP.mcntFPcolFColor(F即印刷) = gcolF即印字
        '---- end  2011/09/01 ----

        CntFP.mcntFPintF_FUNC(FＰＤＦ) = True
        CntFP.mcntFPstrL_NAME(FＰＤＦ) = "F" & FＰＤＦ
        CntFP.mcntFPstrB_NAME(FＰＤＦ) = "ＰＤＦ"
        CntFP.mcntFPcolBColor(FＰＤＦ) = gcolBＰＤＦ
        CntFP.mcntFPcolFColor(FＰＤＦ) = gcolFＰＤＦ

        CntFP.mcntFPintF_FUNC(FＣＳＶ) = True
        CntFP.mcntFPstrL_NAME(FＣＳＶ) = "F" & FＣＳＶ
        CntFP.mcntFPstrB_NAME(FＣＳＶ) = "ＣＳＶ"
        CntFP.mcntFPcolBColor(FＣＳＶ) = gcolBＣＳＶ
        CntFP.mcntFPcolFColor(FＣＳＶ) = gcolFＣＳＶ

        CntFP.mcntFPintF_FUNC(F表示) = False
        CntFP.mcntFPstrL_NAME(F表示) = "F" & F表示
        CntFP.mcntFPstrB_NAME(F表示) = "表示"
        CntFP.mcntFPcolBColor(F表示) = gcolB表示
        CntFP.mcntFPcolFColor(F表示) = gcolF表示

        txt基準日.Enabled = False
        cbo基準日.Enabled = False

        CntFP.cntsubFP_Disp(1)              'F ｷｰ表示(1:MAIN)

        ' The current-period pass reads the print-range From date directly, while the four weekly
        ' passes read txt基準日, so both start from the same date here.
        txt基準日.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text

        ' On no data the form has already been closed.
        If fnc明細集計() = False Then
            Exit Sub
        End If

        ' Row 0 is the total row, colored with the shared total color once the table is bound.
        mrs表2明細.MRows(0).BackColor = gColBTTL

        mrs表2明細.Redraw = True
        mrs表2明細.Focus()

        '-- 2013/06/03 add end
        Me.Cursor = Cursors.Default             'カーソル 元に戻し
    End Sub

    ''' <summary>
    ''' Works in two Select blocks. The first handles F1 (close) and F3 (reset and re-aggregate).
    ''' After that, a raised gblnErr_On aborts the handler and clears itself. The second block
    ''' handles the output keys and F12. Any other key number passes through both blocks and only
    ''' resets focus and cursor.
    ''' </summary>
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Dim mFrmRptPrint As New mFrmRptPrint
        Dim strMsg As String      'ﾒｯｾｰｼﾞ
        Dim intRtn As Integer
        '-- 2013/06/03 add end
        Dim ii As Integer
        Dim jj As Integer

        Me.Cursor = Cursors.WaitCursor          'カーソル 砂時計

        ' Refreshed on every key, because the CSV and PDF titles and default file names below are
        ' built from gHeaderTitle.
        gHeaderTitle = gudt項目Data(66).mstrMemo1.TrimEnd     '表2

        Select Case e
            Case F終了      'F01 終了
                Me.Close()
            Case F中止      'F03 中止
                '-- 2013/06/03 add 
                txt基準日.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text
                mrs表2明細.Redraw = False
                mrs表2明細.DataSource = Nothing
                For ii = 0 To mdtb明細.Rows.Count - 1
                    For jj = 1 To mdtb明細.Columns.Count - 1
                        mdtb明細.Rows(ii).Item(jj) = 0
                    Next
                Next
                If fnc明細集計() = False Then
                End If
                mrs表2明細.MRows(0).BackColor = gColBTTL
                mrs表2明細.Redraw = True
                mrs表2明細.Focus()
        End Select


        ' A raised gblnErr_On flag is cleared and skips every output branch below for this key
        ' press.
        If gblnErr_On = True Then
            gblnErr_On = False
            Me.Cursor = Cursors.Default             'カーソル 元に戻し
            Exit Sub
        End If


        Select Case e
            Case F印刷
                ' Output needs rows in the grid; after a successful aggregation the grid is bound
                ' to the six-row detail table.
                If mrs表2明細.MRows.Count > 0 Then
                    '-- 2013/06/03 add
                    If mdtb明細.Columns.Count > 30 Then
                        gobjCommDB.FncGET_MSG(18, 0)
                        strMsg = gobjCommDB.mstrMsg_1
                        gobjCommDB.FncGET_MSG(62, 63)
                        MsgBox(strMsg & vbCrLf & gobjCommDB.mstrMsg_1 & "10" & gobjCommDB.mstrMsg_2, MsgBoxStyle.OkOnly, "確認")
                    End If
                    ' gintPrintType tells mFrmRptPrint which output to produce: 1 here, 2 for F6,
                    ' 3 for PDF. The two tables are handed over through globals and set back to
                    ' Nothing after the dialog closes.
                    gintPrintType = 1
                    gdtb合計 = mdtb合計
                    gdtb明細 = mdtb明細
                    '-- end
                    mFrmRptPrint.ShowDialog()
                    ' mFrmRptPrint is created once per key press and disposed after its single use.
                    mFrmRptPrint.Dispose()
                    '-- 2013/06/03 add
                    gdtb合計 = Nothing
                    gdtb明細 = Nothing
                    '-- end
                End If

            Case F即印刷
                If mrs表2明細.MRows.Count > 0 Then
                    If mdtb明細.Columns.Count > 30 Then
                        gobjCommDB.FncGET_MSG(18, 0)
                        strMsg = gobjCommDB.mstrMsg_1
                        gobjCommDB.FncGET_MSG(62, 63)
                        MsgBox(strMsg & vbCrLf & gobjCommDB.mstrMsg_1 & "10" & gobjCommDB.mstrMsg_2, MsgBoxStyle.OkOnly, "確認")
                    End If
                    ' Same flow as F5 with type 2, wrapped in status message 24 before the dialog
                    ' and message 25 after it.
                    With gobjCommDB
                        If .FncGET_MSG(24, 24) = True Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    CntFP.cntsubFP_Disp(5)
                    ' Refresh forces the function-key panel to paint the message before the modal
                    ' dialog blocks the UI thread.
                    CntFP.Refresh()
                    gintPrintType = 2
                    gdtb合計 = mdtb合計
                    gdtb明細 = mdtb明細
                    '------------------------
                    mFrmRptPrint.ShowDialog()
                    mFrmRptPrint.Dispose()
                    gdtb合計 = Nothing
                    gdtb明細 = Nothing

                    With gobjCommDB
                        If .FncGET_MSG(25, 25) = True Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    CntFP.cntsubFP_Disp(5)
                    CntFP.Refresh()
                End If

            Case FＰＤＦ
                If mrs表2明細.MRows.Count > 0 Then
                    If mdtb明細.Columns.Count > 30 Then
                        gobjCommDB.FncGET_MSG(18, 0)
                        strMsg = gobjCommDB.mstrMsg_1
                        gobjCommDB.FncGET_MSG(62, 63)
                        MsgBox(strMsg & vbCrLf & gobjCommDB.mstrMsg_1 & "10" & gobjCommDB.mstrMsg_2, MsgBoxStyle.OkOnly, "確認")
                    End If
                    '---------------------------------
                    With gobjCommDB
                        '---------------------------------
                        If .FncGET_MSG(28, 28) = True Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    CntFP.cntsubFP_Disp(5)
                    ' subPDFFile_Out only collects the target file through the shared save dialog
                    ' and returns its status. The report is produced by mFrmRptPrint with type 3
                    ' only when that status is 0, so a cancel (1) or an error prints nothing.
                    intRtn = subPDFFile_Out()           'PDFﾌｧｲﾙの作成処理
                    If intRtn = 0 Then

                        '------------------------
                        gintPrintType = 3
                        gdtb合計 = mdtb合計
                        gdtb明細 = mdtb明細
                        mFrmRptPrint.ShowDialog()
                        mFrmRptPrint.Dispose()
                        gdtb合計 = Nothing
                        gdtb明細 = Nothing
                    End If
                Else
                    ' With no rows, the status message is cleared instead.
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                End If

            Case FＣＳＶ

                If mrs表2明細.MRows.Count > 0 Then
                    ' CSV output writes mdtb合計 and mdtb明細 as they are currently shown; nothing is
                    ' re-aggregated.
                    Call subCSV書出処理()
                Else
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                End If

            Case F表示
                '-- 2013/06/03 add 
                mrs表2明細.Redraw = False
                ' F12 repeats the F3 reset but keeps the current txt基準日, so the weekly rows are
                ' recomputed from whatever base date the box holds.
                mrs表2明細.DataSource = Nothing
                For ii = 0 To mdtb明細.Rows.Count - 1
                    For jj = 1 To mdtb明細.Columns.Count - 1
                        mdtb明細.Rows(ii).Item(jj) = 0
                    Next
                Next
                If fnc明細集計() = False Then
                End If
                mrs表2明細.MRows(0).BackColor = gColBTTL
                mrs表2明細.Redraw = True
                mrs表2明細.Focus()
                '-- end

        End Select

        ' Focus returns to the detail grid after every key, including output keys that opened a
        ' dialog.
        mrs表2明細.Focus()
        Me.Cursor = Cursors.Default             'カーソル 元に戻し
        e = 0

    End Sub

    '----------------------------------------------------------------------------------------
    'モジュール名       : fnc明細集計
    'モジュール説明     : 明細データの集計を行う
    '戻り値             : True  = 正常
    '                  : False = ｴﾗｰ
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Function fnc明細集計() As Boolean

        ' Works in three stages. It copies SelRow into the one-row summary table, then aggregates
        ' the current period into mdtbTTL and spreads it by color. Finally it queries five weekly
        ' ranges into rows 1–5 and computes row and column totals. The only False return is when
        ' the current-period pass matches no known product, after the form has been closed.
        Dim i As Integer
        Dim strName As String = Nothing
        Dim dtmWork As Date
        Dim decval As Decimal
        Dim decurit As Decimal
        Dim decloss As Decimal
        Dim decgaku As Decimal
        Dim dec在庫 As Decimal
        Dim drwork As DataRow
        Dim intii As Integer
        Dim intjj As Integer
        Dim intStartdate As Integer
        Dim intEndDate As Integer
        Dim arrColumn(1) As DataColumn
        Dim arrRec(1) As Object

        Dim lngOLD商品CD As Long = 0
        Dim intOLD店舗CD As Integer = 0
        Dim blnExist As Boolean
        Dim intStartPos As Integer
        Dim intEndPos As Integer
        Dim dtborg As DataTable
        Dim strSortKey As String
        Dim dvwData As DataView
        Dim drvwData As DataRowView

        '*************
        '初期処理
        '*************
        '-- 画面メッセージ設定
        With gobjCommDB
            ' Shows status message 37 and a progress bar that starts at 1 of 20. fncSetPBar
            ' rescales the bar at each stage, and it is set full at the end.
            If .FncGET_MSG(37, 37) = True Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(5)              'F ｷｰ表示(5:ﾒｯｾｰｼﾞ)
        '-- PG
        CntFP.mcntFPintPbar(0) = 20
        CntFP.mcntFPintPbar(1) = 1
        CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

        '****************
        ' 合計集計
        '****************
        mdtb合計.Clear()
        '-- 列作成
        For i = mdtb合計.Columns.Count To SelRow.Table.Columns.Count - 1
            ' Columns are added only from the current count upward. The first run copies every
            ' column of SelRow's table, and later runs add none, so the summary table keeps the
            ' source table's column layout by position.
            mdtb合計.Columns.Add(SelRow.Table.Columns(i).ColumnName, SelRow.Table.Columns(i).DataType)
        Next
        '-- 集計
        drwork = mdtb合計.NewRow         '行ｵﾌﾞｼﾞｪｸﾄ

        ' Copies every value by column name. Because the table was cleared above, it holds exactly
        ' this one row, which the summary grid, the printout and the CSV summary line all read.
        For i = 0 To SelRow.Table.Columns.Count - 1
            strName = SelRow.Table.Columns(i).ColumnName
            drwork(strName) = SelRow(strName)
        Next
        mdtb合計.Rows.Add(drwork)


        '*************
        'Frm集計明細
        '*************

        mFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        ' The aggregation form shares this screen's connection and DB object.
        mFrm集計明細.gobjCommDB = gobjCommDB

        With mFrm集計明細
            ' subPara_new resets the parameters first, so the settings below are the full set for
            ' this run. They then stay in place for every later ShowDialog in this function.
            .subPara_new()
            .gintDataTableNo = 1
            .gintBaraType = 0   '' 1をセットすると丸め、2を切り捨てます
            .gblnFrmDisp = True
            .gintTanaDate = 0    ''棚卸日（0:在庫処理を行わない 1:棚卸日から在庫の逆算を行う）
            ' The aggregation form runs minimized each time ShowDialog is called below.
            .WindowState = FormWindowState.Minimized
            .gPara基本(1).intGroup = 7
            .gPara基本(3).intGroup = 4
            .gPara基本(6).intGroup = 5
            .gPara基本(8).intGroup = 6
            .gPara基本(10).intGroup = 3

            .gPara基本(26).intGroup = 2
            .gPara基本(27).intGroup = 0
            .gPara基本(28).intGroup = 1

            '-- 取得項目
            .gPara取得(41).blnGetFlag = True     '粗利高(
            .gPara取得(42).blnGetFlag = True     '粗利高(
            .gPara取得(43).blnGetFlag = True     '粗利高(
            .gPara取得(1).blnGetFlag = True          '売上数量
            .gPara取得(1).intTotal41 = 1           'ﾄｰﾀﾙ

            .gPara取得(7).blnGetFlag = True          '仕入数量
            .gPara取得(7).intTotal41 = 1           'ﾄｰﾀﾙ
            .gPara取得(8).blnGetFlag = True          '返品数量
            .gPara取得(8).intTotal41 = 1           'ﾄｰﾀﾙ
            .gPara取得(10).blnGetFlag = True         '棚卸数量
            .gPara取得(10).intTotal41 = 1          'ﾄｰﾀﾙ
            .gPara取得(11).blnGetFlag = True         '移動数量
            .gPara取得(11).intTotal41 = -1          'ﾄｰﾀﾙ
            .gPara取得(14).blnGetFlag = True         '仕入単価(
            .gPara取得(14).intTotal41 = 1          'ﾄｰﾀﾙ
            .gPara取得(14).intTotal42 = 1          'ﾄｰﾀﾙ
            .gPara取得(15).blnGetFlag = True         '仕入高(
            .gPara取得(15).intTotal41 = 1          'ﾄｰﾀﾙ
            .gPara取得(15).intTotal42 = 1          'ﾄｰﾀﾙ
            .gPara取得(17).blnGetFlag = True         '売変高(値引)
            .gPara取得(17).intTotal41 = 1          'ﾄｰﾀﾙ
            .gPara取得(18).blnGetFlag = True         '売変高(特値)
            .gPara取得(18).intTotal41 = 1          'ﾄｰﾀﾙ
            .gPara取得(23).blnGetFlag = True         '値引点数(特値)
            .gPara取得(23).intTotal41 = -1         'ﾄｰﾀﾙ
            .gPara取得(23).intTotal43 = 1          'ﾄｰﾀﾙ
            .gPara取得(24).blnGetFlag = True         '値引点数(特値)
            .gPara取得(24).intTotal41 = -1         'ﾄｰﾀﾙ
            .gPara取得(24).intTotal43 = 1          'ﾄｰﾀﾙ

            .gPara明細(1).blnGetFlag = True          '品番

            ' Optimizer hint text passed into the queries for four of the source tables.
            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            .gParaヒント(6).strHinto = " /*+ INDEX(sitzm sitzm_idx_1) */ "
            .gParaヒント(8).strHinto = " /*+ INDEX(idotz idotz_idx_1) */ "
            .gParaヒント(10).strHinto = " /*+ INDEX(zaitz zaitz_idx_1) */ "


            '-- 店舗指定をする場合 2008/03/07
            If gudt項目Data(1).mintFlag <> 0 Then
                ' Flags 10 and 11 hand store selection to BestItemForm instead of a From/To
                ' range.
                If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                    BestItemForm.sub店舗_範囲_To_集計(mFrm集計明細)
                Else
                    '--------------------
                    If gintIni処理店舗 = 99999 Then
                        ' With no fixed store (99999), a From of 0 together with a To of 99999 or
                        ' more means every store, so no store condition is set. Any narrower range
                        ' is applied as typed. A fixed store restricts both ends to that store.
                        ' CLng needs numeric text in both boxes and raises an exception otherwise.
                        If CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text) = 0 And CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            .gPara基本(3).lngFrom = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt店舗To.Text)
                        End If
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = gintIni処理店舗
                        .gPara基本(3).lngTo = gintIni処理店舗
                    End If
                End If
            End If

            '-- 範囲指定品番に入力がなく　可変項目件数があり 部門にも データを選択していない場合
            If Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd) = 0 And (Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text.TrimEnd) = 0 Or gudt項目Data(16).mintToTxtFlag = 0) Then
                ' When the product-code boxes do not constrain the run (From empty, and To empty
                ' or its To field turned off by item 16), the department range applies instead.
                ' Item 6 flags 10 and 11 let BestItemForm supply it. The CLng conversions need
                ' numeric department text.
                If gudt項目Data(6).mintFlag <> 0 Then
                    If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                        BestItemForm.CollectItemRange(mFrm集計明細)
                    Else
                        .gPara基本(6).blnWhereFlag = True
                        .gPara基本(6).lngFrom = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt部門From.Text)
                        .gPara基本(6).lngTo = CLng(gFrmﾌﾟﾘﾝﾄ範囲.txt部門To.Text)
                    End If
                End If
            End If

            ' Both ends of the product filter are the selected row's 品番, so every query covers
            ' just that 品番 within the store and department limits above.
            .gPara基本(26).blnWhereFlag = True
            .gstrHINBANFrom = SelRow("品番").ToString
            .gstrHINBANTo = SelRow("品番").ToString

            '*************
            'Frm集計明細
            '-- 今週
            gobj日付管理.mintStartDate = CInt(Replace(gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text, "/", ""))
            ' The print-range From text loses its slashes to become an eight-digit yyyyMMdd
            ' integer. Start and end are the same day, and Fnc日付範囲取得 then fills the week fields
            ' around it.
            gobj日付管理.mintEndDate = gobj日付管理.mintStartDate

            gobj日付管理.Fnc日付範囲取得()
            ' The period radio buttons choose the current-period range: rbn2_1 the day itself,
            ' rbn2_2 its week bounds, rbn2_3 its month bounds after Fnc年月範囲取得. If none is checked,
            ' both bounds keep their initial 0.
            If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
                intStartdate = gobj日付管理.mintStartDate
                intEndDate = gobj日付管理.mintEndDate
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
                intStartdate = gobj日付管理.mintStart週日付
                intEndDate = gobj日付管理.mintEnd週日付
            ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
                gobj日付管理.Fnc年月範囲取得()
                intStartdate = gobj日付管理.mintStart月日付
                intEndDate = gobj日付管理.mintEnd月日付
            End If
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intStartdate
            .gPara基本(1).lngTo = intEndDate

            ' Table number 1 makes the results land in gudtOutTable_1.
            .gintDataTableNo = 1
            .ShowDialog()


            '*************
            '初期処理
            '*************
            '-- PG
            CntFP.mcntFPintPbar(1) += 1
            ' The subAddColumns call that follows passes color −1. On the first run it adds the
            ' TTL triplet (table columns 1–3), and it returns "TTL" in strName.
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)
            '-- ワークテーブルに列を追加　ただし商品単位のみで追加される
            subAddColumns(-1, strName)
            '-- ワーク データセット
            mdtbTTL.Clear()
            ' Clear keeps the schema, so the columns are created only on the first run. After the
            ' sort below, mdtbTTL is a clone that already has them.
            If mdtbTTL.Columns.Count = 0 Then
                mdtbTTL.Columns.Add("店舗", GetType(String))
                mdtbTTL.Columns.Add("カラー", GetType(Integer))
                mdtbTTL.Columns.Add("売上数", GetType(Decimal))
                mdtbTTL.Columns.Add("仕入数", GetType(Decimal))
                mdtbTTL.Columns.Add("在庫数", GetType(Decimal))
            End If


            ' The composite key 店舗 + カラー lets Rows.Find locate the running row for a pair.
            arrColumn(0) = mdtbTTL.Columns("店舗")
            arrColumn(1) = mdtbTTL.Columns("カラー")
            mdtbTTL.PrimaryKey = arrColumn  '主キーの自動設定
            '----------------
            intii = fncSetPBar(10, .gudtOutTable_1.Rows.Count, _
                                        CntFP.mcntFPintPbar(0), _
                                        CntFP.mcntFPintPbar(1), 10)
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

            ' One-slot lookup buffer for fnc商品_get. The key fields are filled per row, and the
            ' result (color number, mintSSDATE) is read back from the same slot.
            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}

            For i = 0 To .gudtOutTable_1.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_1.Rows(i)("GTENPO")
                gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_1.Rows(i)("GSYOHN")

                ' The product lookup runs only when the store or product differs from the previous
                ' row. Consecutive rows for one pair share one lookup and its blnExist result.
                If lngOLD商品CD <> gobjSyohn.mudtSYOHN(0).mlngCD Or _
                intOLD店舗CD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    blnExist = gobjSyohn.fnc商品_get()
                End If
                ' A row whose product lookup fails adds nothing, but it still becomes the previous
                ' pair below.
                If blnExist = True Then
                    ' Store is forced to 0, so all stores merge into one row per color. Rows for
                    ' color 12 from stores 3 and 5 both accumulate under the key (0, 12).
                    arrRec(0) = 0
                    arrRec(1) = gobjSyohn.mudtSYOHN(0).mintCOLONO

                    drwork = mdtbTTL.Rows.Find(arrRec)
                    ' No running row for this color yet, so a new one starts from this row's
                    ' values.
                    If drwork Is Nothing Then
                        drwork = mdtbTTL.NewRow
                        drwork("店舗") = CInt(arrRec(0))
                        drwork("カラー") = CInt(arrRec(1))
                        ' Sales (TOT3_KOSU) and purchases (TOT2_KOSU) count only when the row's
                        ' GDATE is on or after the product's mintSSDATE. Stock (TOT1_KOSU) is
                        ' taken regardless.
                        If CInt(.gudtOutTable_1.Rows(i)("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            drwork("売上数") = CDec(.gudtOutTable_1.Rows(i)("TOT3_KOSU"))
                        Else
                            drwork("売上数") = 0D
                        End If
                        If CInt(.gudtOutTable_1.Rows(i)("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            drwork("仕入数") = CDec(.gudtOutTable_1.Rows(i)("TOT2_KOSU"))
                        Else
                            drwork("仕入数") = 0D
                        End If
                        drwork("在庫数") = CDec(.gudtOutTable_1.Rows(i)("TOT1_KOSU"))
                        mdtbTTL.Rows.Add(drwork)
                    Else
                        If CInt(.gudtOutTable_1.Rows(i)("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            drwork("売上数") = CDec(drwork("売上数")) + CDec(.gudtOutTable_1.Rows(i)("TOT3_KOSU"))
                        End If
                        If CInt(.gudtOutTable_1.Rows(i)("GDATE")) >= gobjSyohn.mudtSYOHN(0).mintSSDATE Then
                            drwork("仕入数") = CDec(drwork("仕入数")) + CDec(.gudtOutTable_1.Rows(i)("TOT2_KOSU"))
                        End If
                        ' Stock is added to an existing color row only when the store/product pair
                        ' has changed, so repeated consecutive rows for one pair add stock once.
                        ' Example, all in one color: two rows for (store 1, product P) with stock
                        ' 4 each give 4; a following row for (store 2, product Q) with stock 6
                        ' brings the total to 10.
                        If intOLD店舗CD <> gobjSyohn.mudtSYOHN(0).mintTENPO Or _
                        lngOLD商品CD <> gobjSyohn.mudtSYOHN(0).mlngCD Then
                            drwork("在庫数") = CDec(drwork("在庫数")) + CDec(.gudtOutTable_1.Rows(i)("TOT1_KOSU"))
                        End If
                    End If
                End If

                intOLD店舗CD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngOLD商品CD = gobjSyohn.mudtSYOHN(0).mlngCD

            Next
            ' The shared lookup buffer is emptied after the loop.
            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(-1) {}
            '-- データ無しのメッセージ
            If mdtbTTL.Rows.Count = 0 Then
                ' No row matched a known product. The form is closed and False is returned;
                ' nothing below runs, so mdtb明細 is not rebound. Shown stops on the result; F3 and F表示 ignore it.
                gobjCommDB.FncGET_MSG(15, 0)
                MsgBox(gobjCommDB.mstrMsg_1, MsgBoxStyle.OkOnly, "確認")
                Me.Close()
                Return False
            End If
        End With
        '******************
        'ワーク データセットの色/店舗のソート
        '******************
        dvwData = mdtbTTL.DefaultView
        ' The default view, sorted by カラー then 店舗, is copied row by row into a clone. mdtbTTL thus
        ' ends up stored in color order with the same schema and key, so the loop below meets each
        ' color in one contiguous run.
        dtborg = mdtbTTL.Clone()

        strSortKey = "カラー, 店舗"
        dvwData.Sort = strSortKey

        For Each drvwData In dvwData
            dtborg.ImportRow(drvwData.Row)
        Next drvwData

        mdtbTTL.Clear()
        mdtbTTL = dtborg

        '******************
        'ワーク データセットを表形式の配列へ展開
        '******************
        intii = fncSetPBar(20, mdtbTTL.Rows.Count, _
                                    CntFP.mcntFPintPbar(0), _
                                    CntFP.mcntFPintPbar(1), 10)
        CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

        ' Spreads mdtbTTL into row 0 (intStartPos 0). Because intjj starts at −1, the first row
        ' always calls subAddColumns, which returns the color's suffix in strName; color 7 gives
        ' 売0007, 仕0007 and 在0007. The totals loop at the end overwrites row 0 for every column
        ' from 1 on. What this pass leaves behind is the set and order of color columns.
        strName = Nothing
        intjj = -1
        intStartPos = 0
        For i = 0 To mdtbTTL.Rows.Count - 1
            CntFP.mcntFPintPbar(1) += 1
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

            If intjj <> CInt(mdtbTTL.Rows(i)("カラー")) Then
                intjj = CInt(mdtbTTL.Rows(i)("カラー"))
                subAddColumns(intjj, strName)
            End If

            ' Each quantity is added to whatever the cell already holds; the cells start at 0 from
            ' the zero-fill in subAddColumns or the reset in F3/F12.
            decval = CDec(mdtbTTL.Rows(i)("仕入数"))
            decgaku = CDec(mdtb明細.Rows(intStartPos).Item("仕" & strName)) + decval
            mdtb明細.Rows(intStartPos).Item("仕" & strName) = decgaku

            decval = CDec(mdtbTTL.Rows(i)("売上数"))
            decgaku = CDec(mdtb明細.Rows(intStartPos).Item("売" & strName)) + decval
            mdtb明細.Rows(intStartPos).Item("売" & strName) = decgaku

            decval = CDec(mdtbTTL.Rows(i)("在庫数"))
            decgaku = CDec(mdtb明細.Rows(intStartPos).Item("在" & strName)) + decval
            mdtb明細.Rows(intStartPos).Item("在" & strName) = decgaku

        Next
        CntFP.mcntFPintPbar(1) += intii \ 2
        CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

        '-- 2013/06/03 add ---------------------------------------------------------------------------
        '*************
        'Frm集計明細
        '-- 前週
        gobj日付管理.mintStartDate = CInt(Replace(txt基準日.Text, "/", ""))
        ' The weekly passes start from txt基準日, converted the same way, instead of the print-range
        ' date.
        gobj日付管理.mintEndDate = gobj日付管理.mintStartDate

        gobj日付管理.Fnc日付範囲取得()
        ' In day mode the 当週 row covers the base day only, and in week mode its week. In month
        ' mode the date moves to the month end held in gobj日付管理, so 当週 runs from the start of the
        ' week containing the month end to the month end itself.
        If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
            intStartdate = gobj日付管理.mintStartDate
            intEndDate = gobj日付管理.mintEndDate
        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
            intStartdate = gobj日付管理.mintStart週日付
            intEndDate = gobj日付管理.mintEnd週日付
        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Checked = True Then
            gobj日付管理.mintStartDate = gobj日付管理.mintEnd月日付
            gobj日付管理.mintEndDate = gobj日付管理.mintEnd月日付

            gobj日付管理.Fnc日付範囲取得()
            intStartdate = gobj日付管理.mintStart週日付
            intEndDate = gobj日付管理.mintEnd月日付
        End If
        With mFrm集計明細
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intStartdate
            .gPara基本(1).lngTo = intEndDate

            ' Table number 2 routes the results to gudtOutTable_2. Each later ShowDialog here
            ' keeps this setting and changes only the date range.
            .gintDataTableNo = 2
            .ShowDialog()

            '*************
            '初期処理
            '*************
            '-- PG
            intii = fncSetPBar(40, .gudtOutTable_2.Rows.Count, _
                                            CntFP.mcntFPintPbar(0), _
                                            CntFP.mcntFPintPbar(1), 10)
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

            ' Row 1 (当週). The previous-pair trackers are reset so the first row always looks its
            ' product up.
            intjj = -1
            intStartPos = 1
            intOLD店舗CD = 0
            lngOLD商品CD = 0

            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(0) {}

            For i = 0 To .gudtOutTable_2.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_2.Rows(i)("GTENPO")
                gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_2.Rows(i)("GSYOHN")

                If lngOLD商品CD <> gobjSyohn.mudtSYOHN(0).mlngCD Or _
                intOLD店舗CD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    blnExist = gobjSyohn.fnc商品_get()
                End If
                If blnExist = True Then

                    ' gudtOutTable_2 is not re-sorted, so a color can come back after another one;
                    ' subAddColumns then finds the existing columns and only resets strName.
                    ' Unlike the current-period pass, each matched row adds sales, purchases and
                    ' stock with no mintSSDATE check and no per-pair stock guard.
                    If intjj <> gobjSyohn.mudtSYOHN(0).mintCOLONO Then
                        intjj = gobjSyohn.mudtSYOHN(0).mintCOLONO
                        subAddColumns(intjj, strName)
                    End If

                    ' Same mapping as the current-period pass: TOT2_KOSU to 仕, TOT3_KOSU to 売,
                    ' TOT1_KOSU to 在.
                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT2_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("仕" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("仕" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT3_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("売" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("売" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT1_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("在" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("在" & strName) = decgaku

                End If
                intOLD店舗CD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngOLD商品CD = gobjSyohn.mudtSYOHN(0).mlngCD
            Next

            '****************
            ' 前週
            gobj日付管理.Fnc日付範囲取得()
            ' Weekly rows shift the base week by whole weeks. The yyyyMMdd integer is formatted as
            ' 0000/00/00, converted to Date, moved back 7 days and formatted back, so a week from
            ' the 15th to the 21st becomes the 8th to the 14th. The base week is whatever gobj日付管理
            ' holds after the call above; in month mode that is the week containing the month end.
            dtmWork = Format(gobj日付管理.mintStart週日付, "0000/00/00")
            intStartdate = CInt(Format(dtmWork.AddDays(-7), "yyyyMMdd"))
            dtmWork = Format(gobj日付管理.mintEnd週日付, "0000/00/00")
            intEndDate = CInt(Format(dtmWork.AddDays(-7), "yyyyMMdd"))
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intStartdate
            .gPara基本(1).lngTo = intEndDate

            ' Re-runs the aggregation with only the date range changed; gudtOutTable_2 is then
            ' read again.
            .ShowDialog()

            intii = fncSetPBar(50, .gudtOutTable_2.Rows.Count, _
                                            CntFP.mcntFPintPbar(0), _
                                            CntFP.mcntFPintPbar(1), 10)
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

            intjj = -1
            ' Row 2 (one week back); the trackers are reset as for row 1.
            intStartPos = 2
            intOLD店舗CD = 0
            lngOLD商品CD = 0
            For i = 0 To .gudtOutTable_2.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_2.Rows(i)("GTENPO")
                gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_2.Rows(i)("GSYOHN")

                If lngOLD商品CD <> gobjSyohn.mudtSYOHN(0).mlngCD Or _
                intOLD店舗CD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    blnExist = gobjSyohn.fnc商品_get()
                End If
                If blnExist = True Then

                    If intjj <> gobjSyohn.mudtSYOHN(0).mintCOLONO Then
                        intjj = gobjSyohn.mudtSYOHN(0).mintCOLONO
                        subAddColumns(intjj, strName)
                    End If

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT2_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("仕" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("仕" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT3_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("売" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("売" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT1_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("在" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("在" & strName) = decgaku

                End If
                intOLD店舗CD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngOLD商品CD = gobjSyohn.mudtSYOHN(0).mlngCD
            Next

            '****************
            ' ２週前
            dtmWork = Format(gobj日付管理.mintStart週日付, "0000/00/00")
            ' Two weeks back: a −14-day offset, written to row 3.
            intStartdate = CInt(Format(dtmWork.AddDays(-14), "yyyyMMdd"))
            dtmWork = Format(gobj日付管理.mintEnd週日付, "0000/00/00")
            intEndDate = CInt(Format(dtmWork.AddDays(-14), "yyyyMMdd"))
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intStartdate
            .gPara基本(1).lngTo = intEndDate

            .ShowDialog()

            intii = fncSetPBar(60, .gudtOutTable_2.Rows.Count, _
                                            CntFP.mcntFPintPbar(0), _
                                            CntFP.mcntFPintPbar(1), 10)
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

            intjj = -1
            intStartPos = 3
            intOLD店舗CD = 0
            lngOLD商品CD = 0
            For i = 0 To .gudtOutTable_2.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_2.Rows(i)("GTENPO")
                gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_2.Rows(i)("GSYOHN")

                If lngOLD商品CD <> gobjSyohn.mudtSYOHN(0).mlngCD Or _
                intOLD店舗CD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    blnExist = gobjSyohn.fnc商品_get()
                End If
                If blnExist = True Then

                    If intjj <> gobjSyohn.mudtSYOHN(0).mintCOLONO Then
                        intjj = gobjSyohn.mudtSYOHN(0).mintCOLONO
                        subAddColumns(intjj, strName)
                    End If

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT2_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("仕" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("仕" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT3_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("売" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("売" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT1_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("在" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("在" & strName) = decgaku

                End If
                intOLD店舗CD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngOLD商品CD = gobjSyohn.mudtSYOHN(0).mlngCD
            Next

            '****************
            ' ３週前
            dtmWork = Format(gobj日付管理.mintStart週日付, "0000/00/00")
            ' Three weeks back: a −21-day offset, written to row 4.
            intStartdate = CInt(Format(dtmWork.AddDays(-21), "yyyyMMdd"))
            dtmWork = Format(gobj日付管理.mintEnd週日付, "0000/00/00")
            intEndDate = CInt(Format(dtmWork.AddDays(-21), "yyyyMMdd"))
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intStartdate
            .gPara基本(1).lngTo = intEndDate

            .ShowDialog()

            intii = fncSetPBar(70, .gudtOutTable_2.Rows.Count, _
                                            CntFP.mcntFPintPbar(0), _
                                            CntFP.mcntFPintPbar(1), 10)
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

            intjj = -1
            intStartPos = 4
            intOLD店舗CD = 0
            lngOLD商品CD = 0
            For i = 0 To .gudtOutTable_2.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_2.Rows(i)("GTENPO")
                gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_2.Rows(i)("GSYOHN")

                If lngOLD商品CD <> gobjSyohn.mudtSYOHN(0).mlngCD Or _
                intOLD店舗CD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    blnExist = gobjSyohn.fnc商品_get()
                End If
                If blnExist = True Then

                    If intjj <> gobjSyohn.mudtSYOHN(0).mintCOLONO Then
                        intjj = gobjSyohn.mudtSYOHN(0).mintCOLONO
                        subAddColumns(intjj, strName)
                    End If

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT2_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("仕" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("仕" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT3_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("売" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("売" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT1_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("在" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("在" & strName) = decgaku

                End If
                intOLD店舗CD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngOLD商品CD = gobjSyohn.mudtSYOHN(0).mlngCD
            Next
            '****************
            ' ４週前
            dtmWork = Format(gobj日付管理.mintStart週日付, "0000/00/00")
            ' Four weeks back: a −28-day offset, written to row 5.
            intStartdate = CInt(Format(dtmWork.AddDays(-28), "yyyyMMdd"))
            dtmWork = Format(gobj日付管理.mintEnd週日付, "0000/00/00")
            intEndDate = CInt(Format(dtmWork.AddDays(-28), "yyyyMMdd"))
            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = intStartdate
            .gPara基本(1).lngTo = intEndDate

            .ShowDialog()

            intii = fncSetPBar(80, .gudtOutTable_2.Rows.Count, _
                                            CntFP.mcntFPintPbar(0), _
                                            CntFP.mcntFPintPbar(1), 10)
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

            intjj = -1
            intStartPos = 5
            intOLD店舗CD = 0
            lngOLD商品CD = 0
            For i = 0 To .gudtOutTable_2.Rows.Count - 1
                CntFP.mcntFPintPbar(1) += 1
                CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

                gobjSyohn.mudtSYOHN(0).mintKAISYA = gintIni会社
                gobjSyohn.mudtSYOHN(0).mintTENPO = .gudtOutTable_2.Rows(i)("GTENPO")
                gobjSyohn.mudtSYOHN(0).mlngCD = .gudtOutTable_2.Rows(i)("GSYOHN")

                If lngOLD商品CD <> gobjSyohn.mudtSYOHN(0).mlngCD Or _
                intOLD店舗CD <> gobjSyohn.mudtSYOHN(0).mintTENPO Then
                    blnExist = gobjSyohn.fnc商品_get()
                End If
                If blnExist = True Then

                    If intjj <> gobjSyohn.mudtSYOHN(0).mintCOLONO Then
                        intjj = gobjSyohn.mudtSYOHN(0).mintCOLONO
                        subAddColumns(intjj, strName)
                    End If

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT2_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("仕" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("仕" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT3_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("売" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("売" & strName) = decgaku

                    decval = CDec(.gudtOutTable_2.Rows(i)("TOT1_KOSU"))
                    decgaku = CDec(mdtb明細.Rows(intStartPos).Item("在" & strName)) + decval
                    mdtb明細.Rows(intStartPos).Item("在" & strName) = decgaku

                End If
                intOLD店舗CD = gobjSyohn.mudtSYOHN(0).mintTENPO
                lngOLD商品CD = gobjSyohn.mudtSYOHN(0).mlngCD
            Next
            ' The lookup buffer is emptied again after the last weekly pass.
            gobjSyohn.mudtSYOHN = New clsSYOHN.mclsSYOHN.Data(-1) {}
        End With
        '-- end ---------------------------------------------------------------------------------

        '-- PG
        CntFP.mcntFPintPbar(1) += intii \ 2
        CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

        '************
        '表2の集計　合計
        '************
        mrs表2合計.DataSource = mdtb合計
        '************
        '表2の集計　明細
        '************
        '-- 項目出力
        For intii = 0 To mdtb明細.Rows.Count - 1
            ' Row totals: for each row, the color triplets from column 4 in steps of 3 are summed
            ' into the TTL columns 1–3 (売, 仕, 在). Example: 売0003=2, 仕0003=5, 在0003=1 and 売0007=4,
            ' 仕0007=0, 在0007=3 give 6, 5, 4.
            decgaku = 0
            decval = 0
            dec在庫 = 0
            For intjj = 4 To mdtb明細.Columns.Count - 1 Step 3
                decgaku += CDec(mdtb明細.Rows(intii)(intjj))
                decval += CDec(mdtb明細.Rows(intii)(intjj + 1))
                dec在庫 += CDec(mdtb明細.Rows(intii)(intjj + 2))
            Next

            mdtb明細.Rows(intii)(1) = decgaku
            mdtb明細.Rows(intii)(2) = decval
            mdtb明細.Rows(intii)(3) = dec在庫
        Next

        ' Total row: indexes divisible by 3 are the 在 columns (3, 6, 9, …), which take the
        ' current-week stock from row 1 rather than a sum. The 売 and 仕 columns add rows 1–5; for
        ' example, a 売 column holding 2, 1, 0, 3, 1 in rows 1–5 shows 7 in row 0.
        For intii = 1 To mdtb明細.Columns.Count - 1
            If intii Mod 3 = 0 Then
                mdtb明細.Rows(0).Item(intii) = CDec(mdtb明細.Rows(1).Item(intii))
            Else
                mdtb明細.Rows(0).Item(intii) = CDec(mdtb明細.Rows(1).Item(intii)) + _
                                               CDec(mdtb明細.Rows(2).Item(intii)) + _
                                               CDec(mdtb明細.Rows(3).Item(intii)) + _
                                               CDec(mdtb明細.Rows(4).Item(intii)) + _
                                               CDec(mdtb明細.Rows(5).Item(intii))
            End If
        Next
        ' Binding comes last, after every color column exists, so the grid shows the finished
        ' table.
        mrs表2明細.DataSource = mdtb明細
        mrs表2明細.ActivePosition = New GrapeCity.Win.ElTabelle.MPosition(1, 0, 0)  'フォーカスセット

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)


        ' The bar is set to its maximum to show completion.
        CntFP.mcntFPintPbar(1) = CntFP.mcntFPintPbar(0)
        CntFP.cntsubFP_Disp(6)

        Return True
    End Function

    '----------------------------------------------------------------------------------------
    'モジュール名       : cbo基準日_Click
    'モジュール説明     : 
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Sub cbo基準日_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbo基準日.Click
        '----------------------------------------------------------------------------------------
        'ｶﾚﾝﾀﾞｰボタン押下時（ｶｰｿﾙ位置がｺﾝﾎﾞﾎﾞｯｸｽだと例え表示されていてもカレンダーを起動出来ないため）
        gintTag = 65
        Call mFrmSK5006.subｶﾚﾝﾀﾞｰ処理(txt基準日)
        ' Focus then moves to the control after txt基準日 in tab order.
        Me.SelectNextControl(txt基準日, True, True, True, True)

    End Sub

    '----------------------------------------------------------------------------------------
    'モジュール名       : mrs表2明細_CellClick
    'モジュール説明     : 
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Sub mrs表2明細_CellClick(ByVal sender As Object, ByVal e As GrapeCity.Win.ElTabelle.MClickEventArgs) Handles mrs表2明細.CellClick
        ' Any cell click opens the per-store color screen for the same SelRow; the clicked cell
        ' itself is not passed on.
        Dim Frm店別色別売上在庫数 As New Frm店別色別売上在庫数


        Me.Cursor = Cursors.WaitCursor          'カーソル 砂時計

        '-- 画面メッセージ設定
        With gobjCommDB
            If .FncGET_MSG(37, 37) = True Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(5)              'F ｷｰ表示(5:ﾒｯｾｰｼﾞ)

        '-- 処理を吐き出す
        Application.DoEvents()

        Frm店別色別売上在庫数.ProSelRow = SelRow
        ' The base date is passed as a yyyyMMdd integer with its slashes removed; CInt needs a
        ' date in the box and raises an exception on empty text.
        Frm店別色別売上在庫数.mint基準日 = CInt(Replace(txt基準日.Text, "/", ""))  '2013/0903 追加
        Frm店別色別売上在庫数.ShowDialog()
        Frm店別色別売上在庫数.Dispose()

        CntFP.mcntFPstrMsg = ""
        CntFP.cntsubFP_Disp(5)

        Me.Cursor = Cursors.Default             'カーソル 元に戻し
    End Sub

    '----------------------------------------------------------------------------------------
    'モジュール名       : subAddColumns
    'モジュール説明     : マルチテーブルに列とデータテーブルの列を追加する
    '引き数             : inColor      [IN ]:このカラーを追加する
    '                  : ColName      [i/O]:追加した列名を返す
    '
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Sub subAddColumns(ByVal inColor As Integer, ByRef ColName As String)
        ' Ensures one triplet of grid and table columns exists for a color, and always returns the
        ' triplet's suffix in ColName, whether it was added now or found. New header columns are
        ' appended at the template's end. The DataTable columns are then created from the cells'
        ' DataFields, which keeps table column i paired with grid cell i−1.
        Dim drwork As DataRow
        Dim intCount As Integer
        Dim arrColumn(0) As DataColumn
        Dim arrRec(0) As Object
        Dim ii As Integer
        Dim strField As String


        ' A negative color means the total triplet "TTL". Otherwise the color is zero-padded to
        ' four digits, so 12 becomes "0012".
        If inColor < 0 Then
            ColName = "TTL"
        Else
            ColName = Format(inColor, "0000")
        End If

        '-- 既に同じカラーの列が存在したら終了
        For intCount = 1 To mdtb明細.Columns.Count - 1 Step 3
            ' Columns 1, 4, 7, … are the 売 column of each triplet, so one name check per triplet
            ' decides whether the color already exists. The early exit leaves both the template
            ' and the table untouched.
            If mdtb明細.Columns(intCount).ColumnName = "売" & ColName Then
                Exit Sub
            End If
        Next
        mobjTemplate = mrs表2明細.Template
        With mobjTemplate
            '-- 列追加
            intCount = .ColumnHeaders.MaxColumns
            ' The first triplet takes header columns 0–2 when fewer than 3 exist. Each later
            ' triplet is appended after the current last column; a count of 3 becomes 6, placing
            ' it at 3–5.
            If intCount < 3 Then
                intCount = 0
                .ColumnHeaders.MaxColumns = 3
            Else
                .ColumnHeaders.MaxColumns += 3
            End If

            ' Two header rows: row 0 is merged across the triplet for the color caption, and row 1
            ' holds the three item captions.
            .ColumnHeaders(intCount, 0, intCount + 2, 1).BackColor = Color.RoyalBlue
            .ColumnHeaders(intCount, 0, intCount + 2, 1).ForeColor = Color.White
            .ColumnHeaders(intCount, 0, intCount + 2, 1).Font = New Font("ＭＳ ゴシック", 11.25)
            .ColumnHeaders.Merge(New GrapeCity.Win.ElTabelle.TRange(intCount, 0, intCount + 2, 0))

            If inColor < 0 Then
                .ColumnHeaders(intCount, 0).Caption = "ＴＴＬ"
            Else
                ' The color master is keyed on CD before Find, and fncCSV_Write_Title's Find on
                ' the same table uses this key. An unknown color gets a 未登録 caption showing its
                ' code instead of failing.
                arrColumn(0) = gdtbカラー.Columns("CD")
                gdtbカラー.PrimaryKey = arrColumn
                arrRec(0) = inColor
                drwork = gdtbカラー.Rows.Find(arrRec)
                If drwork Is Nothing Then
                    .ColumnHeaders(intCount, 0).Caption = "* 未登録(" & Format(arrRec(0), "0000") & ") *"
                Else
                    .ColumnHeaders(intCount, 0).Caption = drwork("NM").ToString.Trim
                End If
            End If
            ' Items 69, 68 and 70 give the captions and widths of the 売, 仕 and 在 cells, in the
            ' same order as the DataFields below.
            .ColumnHeaders(intCount, 1).Caption = gudt項目Data(69).mstrName.Trim
            .ColumnHeaders(intCount + 1, 1).Caption = gudt項目Data(68).mstrName.Trim
            .ColumnHeaders(intCount + 2, 1).Caption = gudt項目Data(70).mstrName.Trim

            .ColumnHeaders.SetColumnWidth(intCount + 0, gudt項目Data(69).mintPosX)
            .ColumnHeaders.SetColumnWidth(intCount + 1, gudt項目Data(68).mintPosX)
            .ColumnHeaders.SetColumnWidth(intCount + 2, gudt項目Data(70).mintPosX)

            .Cells(intCount + 0, 0).DataField = "売" & ColName
            .Cells(intCount + 1, 0).DataField = "仕" & ColName
            .Cells(intCount + 2, 0).DataField = "在" & ColName
            .Cells(intCount, 0, intCount + 2, 0).Font = New Font("ＭＳ ゴシック", 11.25)
            .Cells(intCount, 0, intCount + 2, 0).Editor = mobjEditor
            ' Cells are disabled so the grid is display-only. DisabledForeColor keeps the text
            ' readable, with the 売 cell shown in blue.
            .Cells(intCount, 0, intCount + 2, 0).Enabled = False
            .Cells(intCount, 0, intCount + 2, 0).DisabledForeColor = SystemColors.ControlText
            .Cells(intCount, 0).DisabledForeColor = Color.Blue
            .Cells(intCount, 0, intCount + 2, 0).SetBorder( _
           New GrapeCity.Win.ElTabelle.BorderLine(SystemColors.ControlText, GrapeCity.Win.ElTabelle.BorderLineStyle.Hair), _
           GrapeCity.Win.ElTabelle.Borders.All)

        End With
        ' Reassigning the template makes the grid apply the new columns.
        mrs表2明細.Template = mobjTemplate


        '-- データテーブルの列を追加
        For intCount = mdtb明細.Columns.Count To mrs表2明細.Template.Cells.MaxColumns
            ' Adds a DataTable column for every template cell not yet backed by one. With the
            ' table at count c and the template at m cells, table columns c to m take the
            ' DataFields of cells c−1 to m−1. On the first call the table has only ﾀｲﾄﾙ and the
            ' template 3 cells, so 売TTL, 仕TTL and 在TTL become columns 1–3.
            strField = mrs表2明細.Template.Cells(intCount - 1, 0).DataField
            mdtb明細.Columns.Add(strField, GetType(Decimal))
            ' New columns are zero-filled in all six rows, so the CDec reads in the aggregation
            ' never meet DBNull.
            For ii = 0 To mdtb明細.Rows.Count - 1
                mdtb明細.Rows(ii).Item(strField) = 0
            Next ii
        Next intCount


    End Sub


    '----------------------------------------------------------------------------------------
    'モジュール名       : subCSV書出処理
    'モジュール説明     : ＣＳＶ書出し処理
    '
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Sub subCSV書出処理()
        Dim strCSVFileName As String
        Dim intMsgNo As Integer

        '---------------------------------------------
        'CSV書き出し処理（メイン）
        'C00に共通処理１年度展開処理が有るので使用するか否かは  
        '移植時に各自判断する事
        With gobjCommDB
            ' Status message 26 shows while the save dialog and the writing run.
            If .FncGET_MSG(26, 26) = True Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(5)
        'キャプションタイトル
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"     'PGから設定
        '初期フォルダーを求める
        If gintIniCSV_WRITE_Last = 1 Then
            'まえｒの印刷ボタン-が押された時のフォルダーを表示する
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            '初期のフォルダー
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        'デフォルトファイル名（省略可）
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        'ファイル拡張子
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        ' The dialog title and default name strip full-width and half-width spaces from
        ' gHeaderTitle; the name ends in an underscore, the program id and .csv. The starting
        ' folder is the last successful one when gintIniCSV_WRITE_Last is 1, otherwise the
        ' configured default.
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        'ＣＳＶファイル書き出し処理
        'CSV書き出し（メイン）
        gobjCommDB.pfcCSV_Write_Main()
        '書き出しファイルを求める
        strCSVFileName = gobjCommDB.mstrCSV_Write_File_Name
        ' pfcCSV_Write_Main runs the save dialog. Its status is 0 for a chosen file, 1 for cancel,
        ' 2 for a write error and anything else for other failures, and each status maps to its
        ' own status message.
        intMsgNo = gobjCommDB.mintCSV_Write_Status
        '++++++++++++++++++++++++++++++++++++
        'ＣＳＶファイル書き出し処理成功
        If intMsgNo = 0 Then
            'ＣＳＶファイル書き出し処理ヘッダー行作成
            If fncCSV_Write_Head() = True Then
                ' Detail rows are written only after the heading block has succeeded; a failing
                ' helper has already shown its own message box. The done message and the
                ' remembered folder are set only when both helpers succeed.
                If fncCSV_Write_Item() = True Then
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    CntFP.cntsubFP_Disp(5)
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                End If
            End If
            'ＣＳＶファイル書き出し処理キャンセル
        ElseIf intMsgNo = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)
            'ＣＳＶファイル書き出し処理ファイル書き込みエラー
        ElseIf intMsgNo = 2 Then
            With gobjCommDB
                If .FncGET_MSG(22, 22) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)
            'その他
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)
        End If
        '++++++++++++++++++++++++++++++++++++

    End Sub

    '----------------------------------------------------------------------------------------
    'モジュール名       : fncCSV_Write_Head
    'モジュール説明     : ＣＳＶ書き込みヘッダー
    '
    '戻り値             : True  = 正常
    '                  : False = ｴﾗｰ
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Function fncCSV_Write_Head() As Boolean

        Dim strWrite As String

        'ヘッダー行追加処理    　
        strWrite = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        ' The program heading line goes first, passing False as the second argument where every
        ' later write passes True. The title block follows only if this write succeeded.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWrite) = True Then
            If fncCSV_Write_Title() = True Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            'エラーメッセージ表示
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function

    '----------------------------------------------------------------------------------------
    'モジュール名       : fncCSV_Write_Title
    'モジュール説明     : ＣＳＶ書き込みタイトル
    '
    '戻り値             : True  = 正常
    '                  : False = ｴﾗｰ
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Function fncCSV_Write_Title() As Boolean

        Dim intCol As Integer
        Dim drwork As DataRow
        Dim arrRec(0) As Object
        Dim strWrite As String

        ' The summary header repeats the captions of items 46–64, the same 19 the summary grid
        ' uses.
        strWrite = gudt項目Data(46).mstrName.TrimEnd & "," & _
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
                   gudt項目Data(64).mstrName.TrimEnd '表2

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWrite) = False Then
            'エラーメッセージ表示
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        ' Summary values are read by column name from the single summary row, so SelRow's table
        ' must contain all 19 names; a missing one raises an exception.
        strWrite = mdtb合計.Rows(0)("ｱｲﾃﾑ").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("ﾌﾞﾗﾝﾄﾞ").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("品番").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("商品名").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("上代").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("仕入数").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("売数").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("在庫数").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("返品数").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("下代率").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("在庫日数").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("ロス率").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("粗利率").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("仕入高").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("実売").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("粗利高").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("回転日数1").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("回転日数2").ToString.TrimEnd & "," & _
                mdtb合計.Rows(0)("消化率").ToString.TrimEnd
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWrite) = False Then
            'エラーメッセージ表示
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If


        ' A write with Nothing separates the summary block from the detail headings.
        strWrite = Nothing
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWrite) = False Then
            'エラーメッセージ表示
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        ' Color heading line: "週,ＴＴＬ,,," followed by each color's name and three commas, so each
        ' name sits over its three value columns. The code comes from the four characters after
        ' the one-letter prefix of each 売 column (4, 7, …); 売0007 gives 0007, which is looked up
        ' in the color master.
        strWrite = "週,ＴＴＬ,,,"
        '-- 2013/06/03
        For intCol = 4 To mdtb明細.Columns.Count - 1 Step 3

            arrRec(0) = Mid(mdtb明細.Columns(intCol).ColumnName, 2, 4)
            drwork = gdtbカラー.Rows.Find(arrRec)
            If drwork Is Nothing Then
                strWrite = strWrite & "* 未定義(" & Format(arrRec(0), "0000") & ") *,,,"
            Else
                strWrite = strWrite & drwork("NM").ToString.TrimEnd & ",,,"
            End If
        Next intCol
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWrite) = False Then
            'エラーメッセージ表示
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        ' Item-caption line: a leading comma sits under 週, then the 69/68/70 captions appear for
        ' the TTL triplet and every color triplet. Triplets are separated by commas, with none
        ' after the last. With 7 columns, intCol 1 adds a comma (3 < 6) and intCol 4 does not (6 <
        ' 6 is false).
        strWrite = ","
        '-- 2013/06/03
        For intCol = 1 To mdtb明細.Columns.Count - 1 Step 3

            strWrite = strWrite & gudt項目Data(69).mstrName.TrimEnd & "," & _
                                  gudt項目Data(68).mstrName.TrimEnd & "," & _
                                  gudt項目Data(70).mstrName.TrimEnd
            If intCol + 2 < mdtb明細.Columns.Count - 1 Then
                strWrite = strWrite & ","
            End If
        Next intCol

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWrite) = False Then
            'エラーメッセージ表示
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If

        Return True
    End Function

    '----------------------------------------------------------------------------------------
    'モジュール名       : fncCSV_Write_Item
    'モジュール説明     : ＣＳＶ書き込み 明細行
    '
    '戻り値             : True  = 正常
    '                  : False = ｴﾗｰ
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Function fncCSV_Write_Item() As Boolean

        Dim col As Integer
        Dim arrRec(0) As Object
        Dim drTENPO As DataRow
        Dim arrTENPO(0) As DataColumn
        Dim rw As Integer

        Dim drwork As DataRow      'データ受け取り用
        Dim strwork As String

        'ﾒｲﾝ件数取得
        '-- ﾌﾟﾛｸﾞﾚｽﾊﾞｰ％変更 
        CntFP.mcntFPintPbar(0) = mdtb明細.Rows.Count
        ' rw is still 0 here, so the bar starts at 0 of Rows.Count.
        CntFP.mcntFPintPbar(1) = rw

        '明細行
        For rw = 0 To mdtb明細.Rows.Count - 1

            '-- CSV書出し中　表示
            CntFP.mcntFPintPbar(1) += 1
            CntFP.cntsubFP_Disp(6)              'Pﾊﾞｰ表示(1:0%)

            ' Row labels follow the fixed row order using full-width text; Case Else covers row 5
            ' (four weeks back).
            Select Case rw
                Case 0
                    strwork = "ＴＴＬ,"
                Case 1
                    strwork = "当週,"
                Case 2
                    strwork = "－１,"
                Case 3
                    strwork = "－２,"
                Case 4
                    strwork = "－３,"
                Case Else
                    strwork = "－４,"

            End Select

            ' Every value column from 1 onward is written, comma-separated with no comma after the
            ' last. Column 0 is replaced by the label above.
            For col = 1 To mdtb明細.Columns.Count - 1
                strwork += mdtb明細.Rows(rw)(col).ToString.TrimEnd
                If col < mdtb明細.Columns.Count - 1 Then
                    strwork += ","
                End If
            Next


            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strwork) = False Then
                'エラーメッセージ表示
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

    '----------------------------------------------------------------------------------------
    'モジュール名       : subPDFFile_Out
    'モジュール説明     : ＰＤＦ書出し処理
    '
    '戻り値             : 書出し処理の状態番号
    '機能               : 
    'ﾃｰﾌﾞﾙ             : 
    '備考               :
    '----------------------------------------------------------------------------------------
    Private Function subPDFFile_Out() As Integer

        Dim strCSVFileName As String
        Dim intMsgNo As Integer

        'キャプションタイトル
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"     'PGから設定
        '初期フォルダーを求める
        If gintIniCSV_WRITE_Last = 1 Then
            'まえｒの印刷ボタン-が押された時のフォルダーを表示する
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            '初期のフォルダー
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        'デフォルトファイル名（省略可）
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        'ファイル拡張子
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        ' Uses the same save-dialog routine as CSV, with a PDF name and filter. Nothing is written
        ' here; the status is returned so the caller can decide whether to print.
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"
        'ＣＳＶファイル書き出し処理
        'CSV書き出し（メイン）
        gobjCommDB.pfcCSV_Write_Main()
        '書き出しファイルを求める
        strCSVFileName = gobjCommDB.mstrCSV_Write_File_Name
        intMsgNo = gobjCommDB.mintCSV_Write_Status
        '++++++++++++++++++++++++++++++++++++
        'ＰＤＦファイル書き出し処理成功
        If intMsgNo = 0 Then
            ' Status 0 shows message 29, 1 (cancel) message 21, 2 message 23, and anything else
            ' message 20. Unlike the CSV path, the chosen folder is not stored as the last-used
            ' one.
            With gobjCommDB
                If .FncGET_MSG(29, 29) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)
            'ＰＤＦファイル書き出し処理キャンセル
        ElseIf intMsgNo = 1 Then
            With gobjCommDB
                If .FncGET_MSG(21, 21) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)
        ElseIf intMsgNo = 2 Then
            With gobjCommDB
                If .FncGET_MSG(23, 23) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)

        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            CntFP.cntsubFP_Disp(5)
        End If
        '++++++++++++++++++++++++++++++++++++
        subPDFFile_Out = intMsgNo
    End Function

End Class
