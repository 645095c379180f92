' Tests for the head-office allocation forms and the store-to-store transfer forms. Each test
' drives the form's private handlers through reflection on the UI thread, then reads the bunpai
' table back to check what F12 saved. fncOpen opens the form the way the store screen does.
' fncInput and subMove replay a cell edit and the destination dialog. subFkey presses function
' keys while fncAnswer keeps confirming message boxes. subDbError adds a PostgreSQL trigger that
' makes chosen writes fail, so every test that sets one removes it again in Finally; otherwise
' later tests would inherit the failure.
Option Explicit On

Imports System.Reflection
Imports GrapeCity.Win.ElTabelle
Imports Xunit

'本部配分 (本部在庫ﾌｫﾛｰ表・本部SKU在庫ﾌｫﾛｰ表) と店間移動 (店間移動表・店間SKU移動表): 基準日 2026/12/01、
'店舗グループ 東京 (本部 1, 店舗 11 12 13)、週
Public Class TransferTests

    '店舗画面の F10 / F11 と同じく選択行と基準日を渡して開く
    Private Function fncOpen(ByVal typ As Type, ByVal strHinban As String, Optional ByVal intGroup As Integer = 0) As Form
        Dim frm As Form = Nothing
        subUI(Sub()
                  ' The group chosen here is the store group the form loads, so intGroup picks
                  ' which stores appear; the default 0 is the Tokyo group.
                  gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True
                  With gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択
                      .sub読込(gobjCommDB.mcnnMate, gintIni会社)
                      .sub選択解除()
                      .mudtGROUP_SET(intGroup).blnGSEL = True
                  End With
                  Dim dtb As New DataTable
                  dtb.Columns.Add("品番", GetType(String))
                  ' The form is created and set up inside subUI, so that it belongs to the UI
                  ' thread that later runs the handlers.
                  frm = CType(Activator.CreateInstance(typ), Form)
                  ' ProSelRow gets a one-column row holding only the part number, like the
                  ' selected row on the store screen.
                  typ.GetProperty("ProSelRow").SetValue(frm, dtb.Rows.Add(strHinban))
                  ' The base date is set before subShow, so the form loads its data for
                  ' 2026/12/01.
                  typ.GetField("mint基準日").SetValue(frm, 20261201)
                  subShow(frm)
              End Sub)
        Return frm
    End Function

    'WithEvents の表はプロパティ
    Private Function fncGrid(ByVal frm As Form, ByVal strGrid As String) As MultiRowSheet
        ' The grids are non-public instance properties, so BindingFlags.Instance and NonPublic are
        ' both needed; a wrong name makes GetProperty return Nothing and the call fail.
        Return CType(frm.GetType.GetProperty(strGrid, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), MultiRowSheet)
    End Function

    Private Function fncRow(ByVal dtb As DataTable, ByVal intTenpo As Integer) As Integer
        ' Find searches by primary key, so the detail table must be keyed on the store number; an
        ' absent store yields -1.
        Return dtb.Rows.IndexOf(dtb.Rows.Find(intTenpo))
    End Function

    'メッセージボックスが出たら、文言 (Mono は描くだけでコントロールに持たない) を記録して「はい」か OK で閉じる
    '(呼び出し元が止める)
    Private Function fncAnswer(ByVal lst As List(Of String)) As System.Windows.Forms.Timer
        ' Ticks every 50 ms until the caller disposes it, which the callers do through Using.
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' The open forms are copied to a list first, because closing a
                                 ' box inside the loop changes Application.OpenForms.
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToList.Where(Function(x) x.GetType.Name.Contains("MessageBox"))
                                     ' Joins every string field of the box with spaces, so a test
                                     ' can check the message with Contains rather than an exact
                                     ' match.
                                     lst.Add(String.Join(" ", f.GetType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) fi.GetValue(f))))
                                     ' "Yes" is preferred to "No", so confirmations go ahead; a
                                     ' box with neither button is just closed.
                                     Dim btn As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Contains("Yes") Or b.Text.Contains("OK"))
                                     If btn IsNot Nothing Then btn.PerformClick() Else f.Close()
                                 Next
                             End Sub
        tmr.Start()
        Return tmr
    End Function

    'F キー (確認には「はい」)
    Private Sub subFkey(ByVal frm As Form, ByVal intKey As Integer)
        ' The list of messages is thrown away; only the automatic answers matter here.
        Using tmr As System.Windows.Forms.Timer = fncAnswer(New List(Of String))
            fncCall(frm, "CntFP_cntFkey_Down", intKey)
        End Using
    End Sub

    'Ｆ セルへの入力: 表と同じく CellValueChanging (取消可) → 結んだ表へ書込み → CellValueChanged
    Private Function fncInput(ByVal frm As Form, ByVal strGrid As String, ByVal intRow As Integer, ByVal intCol As Integer, ByVal decValue As Decimal) As Boolean
        Dim mrs As MultiRowSheet = fncGrid(frm, strGrid)
        ' Callers pass the grid column, which is two less than the matching DataTable column (see
        ' the write below).
        Dim pos As New MPosition(intRow, intCol, 0)
        mrs.ActivePosition = pos
        Dim ea As New MCellValueChangingEventArgs(pos, decValue)
        ' The form's CellValueChanging handler may cancel the edit or replace ea.Value, as the
        ' over-stock check does.
        fncCall(frm, strGrid & "_CellValueChanging", mrs, ea)
        ' A cancelled edit writes nothing, so the table keeps its old value and the caller sees
        ' False.
        If ea.Cancel Then Return False
        ' Writes ea.Value, not decValue, so a value changed by the handler is what lands in the
        ' table.
        CType(mrs.DataSource, DataTable).Rows(intRow)(intCol + 2) = ea.Value
        fncCall(frm, strGrid & "_CellValueChanged", mrs, New MCellValueChangedEventArgs(pos))
        Return True
    End Function

    '出 セルのクリックで移動先設定を開き、(移動先, 数) を入れて確定する
    Private Sub subMove(ByVal frm As Form, ByVal strGrid As String, ByVal intRow As Integer, ByVal intCol As Integer, ByVal ParamArray aryQty() As Integer)
        Dim mrs As MultiRowSheet = fncGrid(frm, strGrid)
        ' The form keeps one destination dialog in a field; the test fills that same instance when
        ' it appears.
        Dim dlg As Frm移動先設定 = CType(fncField(frm, "mobj移動先設定"), Frm移動先設定)
        mrs.ActivePosition = New MPosition(intRow, intCol, 0)
        ' Registered before the click that opens the dialog, so the callback runs once the dialog
        ' is shown.
        subWhenShown(dlg, Sub()
                              For Each row As DataGridViewRow In dlg.dgv移動先店舗.Rows
                                  ' aryQty holds pairs (store, quantity); for example 12, 3, 13, 1
                                  ' puts 3 against store 12 and 1 against store 13.
                                  For i As Integer = 0 To aryQty.Length - 1 Step 2
                                      If CInt(row.Cells(0).Value) = aryQty(i) Then row.Cells(2).Value = aryQty(i + 1)
                                  Next
                              Next
                              CType(fncField(dlg, "_btnOK"), Button).PerformClick()
                          End Sub)
        ' The grid Click handler opens the dialog at the active cell; the callback has already
        ' pressed OK by the time it returns.
        fncCall(frm, strGrid & "_Click", mrs, New MClickEventArgs)
    End Sub

    '分配の strEvent (INSERT か DELETE) を strWhen に合う行でデータベースのエラーにする。Nothing なら戻す
    Private Sub subDbError(Optional ByVal strEvent As String = Nothing, Optional ByVal strWhen As String = Nothing)
        ' Always drops any earlier trigger first, so calling with no arguments just restores
        ' normal writes.
        subSQL("DROP TRIGGER IF EXISTS 書込エラー ON bunpai")
        If strEvent Is Nothing Then Return
        ' strWhen is pasted into the WHEN clause as raw SQL using NEW or OLD; the trigger fires
        ' before each matching row and aborts that statement.
        subSQL("CREATE OR REPLACE FUNCTION 書込エラー() RETURNS trigger LANGUAGE plpgsql AS $$BEGIN RAISE EXCEPTION '書込エラー'; END$$;" &
               "CREATE TRIGGER 書込エラー BEFORE " & strEvent & " ON bunpai FOR EACH ROW WHEN (" & strWhen & ") EXECUTE FUNCTION 書込エラー()")
    End Sub

    Private Function fncMsg(ByVal frm As Form) As String
        ' Reads the message the F-key panel shows, which is where the form reports save errors.
        Return CType(frm.GetType.GetProperty("CntFP", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(frm), cntFkeyPanel.cntFkeyPanel).mcntFPstrMsg
    End Function

    Private Function fncBunpai(ByVal intBflag As Integer) As String
        ' One line per bflag row, ordered by destination store; for example "1>11:1/0=3
        ' 1>12:1/0=2". COALESCE returns "" when there are no rows.
        Return CStr(fncScalar("SELECT COALESCE(string_agg(tenpo || '>' || outtenpo || ':' || colono || '/' || sizeno || '=' || kosu, ' ' ORDER BY outtenpo), '') FROM bunpai WHERE bflag = " & intBflag))
    End Function

    <Theory>
    <InlineData(GetType(Frm本部在庫ﾌｫﾛｰ表), "A100", "mrs表4明細", "Ｆ0001", "1/0")>
    <InlineData(GetType(Frm本部SKU在庫ﾌｫﾛｰ表), "B200", "mrs表8明細", "Ｆ00010001", "1/1")>
    Public Sub 本部在庫ﾌｫﾛｰ_配分をF12で種別3に保存し0にして削除(ByVal typ As Type, ByVal strHinban As String, ByVal strGrid As String, ByVal strCol As String, ByVal strSKU As String)
        subStart()
        Dim frm As Form = fncOpen(typ, strHinban)
        Dim dtb As DataTable = CType(fncField(frm, "mdtb明細"), DataTable)
        Dim intCol As Integer = dtb.Columns.IndexOf(strCol)
        ' Head-office stock for this column, read from the column just left of Ｆ on store 1's row.
        Dim decStock As Decimal = CDec(dtb.Rows(fncRow(dtb, 1))(intCol - 1))
        subUI(Sub()
                  Assert.True(fncInput(frm, strGrid, fncRow(dtb, 11), intCol - 2, 3))
                  Assert.True(fncInput(frm, strGrid, fncRow(dtb, 12), intCol - 2, 2))
                  ' Entering 3 and 2 lowers row 0 in the Ｆ column by 5 from that stock.
                  Assert.Equal(decStock - 5, CDec(dtb.Rows(0)(intCol)))
                  subFkey(frm, 12)
              End Sub)
        Assert.Equal("1>11:" & strSKU & "=3 1>12:" & strSKU & "=2", fncBunpai(3))
        subUI(Sub()
                  ' Setting store 12 back to 0 and pressing F12 must delete its saved row and
                  ' leave store 11's row.
                  Assert.True(fncInput(frm, strGrid, fncRow(dtb, 12), intCol - 2, 0))
                  subFkey(frm, 12)
                  frm.Close()
              End Sub)
        Assert.Equal("1>11:" & strSKU & "=3", fncBunpai(3))
    End Sub

    '選んだグループ (大阪) に本部がなければ、配分元がないので該当データなしで閉じる
    <Theory>
    <InlineData(GetType(Frm本部在庫ﾌｫﾛｰ表))>
    <InlineData(GetType(Frm本部SKU在庫ﾌｫﾛｰ表))>
    Public Sub 本部在庫ﾌｫﾛｰ_本部のないグループは該当データなしで閉じる(ByVal typ As Type)
        subStart()
        Dim lstMsg As New List(Of String)
        Dim frm As Form
        Using tmr As System.Windows.Forms.Timer = fncAnswer(lstMsg)
            ' The timer must already be running while the form opens, because the no-data message
            ' appears during loading.
            frm = fncOpen(typ, "D400", 1)
        End Using
        Assert.Contains(lstMsg, Function(s) s.Contains("該当するデータがありません。"))
        Assert.False(frm.Visible)
    End Sub

    '一つ目のカラーの書込みがエラーなら、後のカラーは書かず、エラーの文言を残す
    <Theory>
    <InlineData(GetType(Frm本部在庫ﾌｫﾛｰ表), "A100", "mrs表4明細", "Ｆ0001", "Ｆ0002")>
    <InlineData(GetType(Frm本部SKU在庫ﾌｫﾛｰ表), "B200", "mrs表8明細", "Ｆ00010001", "Ｆ00020001")>
    Public Sub 本部在庫ﾌｫﾛｰ_書込エラーで後のカラーは書かない(ByVal typ As Type, ByVal strHinban As String, ByVal strGrid As String, ByVal strCol1 As String, ByVal strCol2 As String)
        subStart()
        Dim frm As Form = fncOpen(typ, strHinban)
        Dim dtb As DataTable = CType(fncField(frm, "mdtb明細"), DataTable)
        Try
            ' Only inserts of colour 1 fail; colour 2 would succeed, so an empty result shows the
            ' form stopped after the first error.
            subDbError("INSERT", "NEW.colono = 1")
            subUI(Sub()
                      Assert.True(fncInput(frm, strGrid, fncRow(dtb, 11), dtb.Columns.IndexOf(strCol1) - 2, 3))
                      Assert.True(fncInput(frm, strGrid, fncRow(dtb, 11), dtb.Columns.IndexOf(strCol2) - 2, 2))
                      subFkey(frm, 12)
                  End Sub)
            Assert.Equal("", fncBunpai(3))
            Assert.Equal("配分・移動データ：書き込み中にエラーが発生しました。", fncMsg(frm))
        Finally
            ' Removed even if an assert fails, so the trigger does not break later tests.
            subDbError()
            subUI(Sub() frm.Close())
        End Try
    End Sub

    '本部在庫 30 (ブルー) に 20 を配分済みで、別の店へ 11 は断り、元の値と本部・TTL の Ｆ を残す
    <Fact>
    Public Sub 本部在庫ﾌｫﾛｰ表_本部在庫を超える配分は断る()
        subStart()
        Dim frm As Form = fncOpen(GetType(Frm本部在庫ﾌｫﾛｰ表), "A100")
        Dim dtb As DataTable = CType(fncField(frm, "mdtb明細"), DataTable)
        Dim intCol As Integer = dtb.Columns.IndexOf("Ｆ0002")
        subUI(Sub()
                  Assert.True(fncInput(frm, "mrs表4明細", fncRow(dtb, 11), intCol - 2, 20))
                  Dim lstMsg As New List(Of String)
                  Using tmr As System.Windows.Forms.Timer = fncAnswer(lstMsg)
                      ' 30 in stock minus 20 already allocated leaves 10, so 11 is cancelled and
                      ' fncInput returns False.
                      Assert.False(fncInput(frm, "mrs表4明細", fncRow(dtb, 12), intCol - 2, 11))
                  End Using
                  Assert.Contains(lstMsg, Function(s) s.Contains("本部在庫数オーバー"))
                  ' Rows 0, head office, 11 and 12 must read 10, 20, 20 and 0; the refused 11 must
                  ' leave no trace.
                  Assert.Equal(New Decimal() {10, 20, 20, 0}, {0, 1, 11, 12}.Select(Function(t) CDec(dtb.Rows(If(t = 0, 0, fncRow(dtb, t)))(intCol))).ToArray)
                  frm.Close()
              End Sub)
    End Sub

    <Theory>
    <InlineData(GetType(Frm店間移動表), "A100", "mrs表5明細", "出0001", "1/0")>
    <InlineData(GetType(Frm店間SKU移動表), "B200", "mrs表9明細", "出00010001", "1/1")>
    Public Sub 店間移動_移動をF12で種別4に保存しF3とF12で削除(ByVal typ As Type, ByVal strHinban As String, ByVal strGrid As String, ByVal strCol As String, ByVal strSKU As String)
        subStart()
        Dim frm As Form = fncOpen(typ, strHinban)
        Dim dtb As DataTable = CType(fncField(frm, "mdtb明細"), DataTable)
        Dim intCol As Integer = dtb.Columns.IndexOf(strCol)
        subUI(Sub()
                  ' Moves 3 to store 12 and 1 to store 13 out of head office, store 1.
                  subMove(frm, strGrid, fncRow(dtb, 1), intCol - 2, 12, 3, 13, 1)
                  ' The 出 column on the source row holds the total moved, 3 + 1 = 4.
                  Assert.Equal(4D, CDec(dtb.Rows(fncRow(dtb, 1))(intCol)))
                  subFkey(frm, 12)
              End Sub)
        Assert.Equal("1>12:" & strSKU & "=3 1>13:" & strSKU & "=1", fncBunpai(4))
        subUI(Sub()
                  ' F3 and then F12 must leave no bflag 4 rows.
                  subFkey(frm, 3)
                  subFkey(frm, 12)
                  frm.Close()
              End Sub)
        Assert.Equal("", fncBunpai(4))
    End Sub

    '移動を 0 にした F12 で削除がエラーなら、その行と後の行を残し、次の F12 で削除する
    <Fact>
    Public Sub 店間SKU移動表_削除エラーの移動は残して次のF12で削除()
        subStart()
        Dim frm As Form = fncOpen(GetType(Frm店間SKU移動表), "B200")
        Dim dtb As DataTable = CType(fncField(frm, "mdtb明細"), DataTable)
        Dim intCol As Integer = dtb.Columns.IndexOf("出00010001")
        Try
            subUI(Sub()
                      subMove(frm, "mrs表9明細", fncRow(dtb, 1), intCol - 2, 12, 3, 13, 1)
                      subFkey(frm, 12)
                      subFkey(frm, 3)
                  End Sub)
            ' Deleting the row for store 12 now fails; it is ordered before store 13.
            subDbError("DELETE", "OLD.outtenpo = 12")
            subUI(Sub() subFkey(frm, 12))
            ' After the failure, store 13's row is still there as well as store 12's.
            Assert.Equal("1>12:1/1=3 1>13:1/1=1", fncBunpai(4))
            subDbError()
            ' With the trigger gone, the same F12 deletes both rows.
            subUI(Sub() subFkey(frm, 12))
            Assert.Equal("", fncBunpai(4))
        Finally
            subDbError()
            subUI(Sub() frm.Close())
        End Try
    End Sub

    '渋谷店 (前 6) から 新宿店 3・池袋店 1 を、もう一度 1・2 に直す: 移動先と TTL は差分だけ動く
    <Fact>
    Public Sub 店間移動表_同じ移動元の再設定は差分だけ反映()
        subStart()
        Dim frm As Form = fncOpen(GetType(Frm店間移動表), "A100")
        Dim dtb As DataTable = CType(fncField(frm, "mdtb明細"), DataTable)
        Dim intCol As Integer = dtb.Columns.IndexOf("出0001")
        subUI(Sub()
                  subMove(frm, "mrs表5明細", fncRow(dtb, 11), intCol - 2, 12, 3, 13, 1)
                  subMove(frm, "mrs表5明細", fncRow(dtb, 11), intCol - 2, 12, 1, 13, 2)
                  frm.Close()
              End Sub)
        '前, 出, 入, 後
        Dim fnc As Func(Of Integer, Decimal()) = Function(r) dtb.Rows(r).ItemArray.Skip(intCol - 1).Take(4).Select(Function(o) CDec(o)).ToArray
        ' Re-setting replaces the first move: 出 becomes 1 + 2 = 3, not 4 + 3, and 後 = 6 − 3.
        Assert.Equal(New Decimal() {6, 3, 0, 3}, fnc(fncRow(dtb, 11)))
        Assert.Equal(New Decimal() {2, 0, 1, 3}, fnc(fncRow(dtb, 12)))
        Assert.Equal(New Decimal() {2, 0, 2, 4}, fnc(fncRow(dtb, 13)))
        ' Row 0 totals: the total moved out and the total moved in are both 3, so the total stock
        ' stays at 40.
        Assert.Equal(New Decimal() {40, 3, 3, 40}, fnc(0))
    End Sub

End Class
