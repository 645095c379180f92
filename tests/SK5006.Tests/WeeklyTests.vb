Option Explicit On

Imports System.IO
Imports System.Text
Imports DataDynamics.ActiveReports
Imports Xunit

'週間色別売上数・週間SKU売上数 (ベスト品番一覧のセルクリックで開く週別の画面) と、その CSV・帳票
Public Class WeeklyTests

    '帳票の印刷フォームが作った帳票を取っておく (作る帳票は印刷フォームのまま)
    Private Class Cap色 : Inherits mFrmRptPrint
        ''' <summary>
        ''' Holds the report that the base print form builds, so the test can read its pages after
        ''' ShowDialog returns. fncPDF looks this field up by the name "rpt", so renaming it breaks
        ''' fncPDF.
        ''' </summary>
        Public rpt As ActiveReport
        Protected Overrides Function fnc帳票作成() As ActiveReport
            rpt = MyBase.fnc帳票作成()
            Return rpt
        End Function
    End Class

    ''' <summary>
    ''' Captures the report the same way as Cap色, but for the SKU print form. The field must also be
    ''' named rpt for fncPDF to find it.
    ''' </summary>
    Private Class CapSKU : Inherits mFrmRptPrintSKU
        Public rpt As ActiveReport
        Protected Overrides Function fnc帳票作成() As ActiveReport
            rpt = MyBase.fnc帳票作成()
            Return rpt
        End Function
    End Class

    ''' <summary>
    ''' Kept from fncOpen to subClose, so that the best-item list opened first is closed together
    ''' with the weekly form.
    ''' </summary>
    Private mfrmBest As BestItemForm

    '範囲画面を 基準日 2026/12/01・全店舗・全アイテム区分 にしてベスト品番一覧を出し、
    'CellClick と同じくその一覧の行 (strHinban) を ProSelRow に渡して週間画面を開く
    Private Function fncOpen(Of T As {Form, New})(ByVal strHinban As String, ByVal rbn As Func(Of RadioButton)) As T
        ' Assigned inside the subUI callback and returned after it, so the caller gets the weekly
        ' form only once the whole setup has run.
        Dim frm As T = Nothing
        subUI(Sub()
                  ' The date manager takes its period start, closing day and week-start values
                  ' from gint期首, gint締日 and gintIni週開始曜日 before the range screen's date is filled
                  ' in.
                  gobj日付管理.mint期首 = gint期首
                  gobj日付管理.mint締日 = gint締日
                  gobj日付管理.mint週開始 = gintIni週開始曜日
                  gFrmﾌﾟﾘﾝﾄ範囲.txt日付From.Text = "2026/12/01"
                  gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text = ""
                  gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text = ""
                  ' rbn is a Func, so the radio button is looked up inside the callback rather
                  ' than when the test calls fncOpen. The tests pass rbn2_2 or rbn2_1.
                  rbn().Checked = True
                  With gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択
                      .sub読込(gobjCommDB.mcnnMate, gintIni会社)
                      ' Marks every store that sub読込 loaded as selected, indices 0 to
                      ' mintTenpo_Max - 1.
                      For i As Integer = 0 To .mintTenpo_Max - 1
                          .mudtTENPO_SET(i).blnTSEL = True
                      Next
                  End With
                  With gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択
                      .sub読込(gobjCommDB.mcnnMate, gintIni会社)
                      ' Marks every loaded department as selected, in the same way as the stores.
                      For i As Integer = 0 To .mintBumon_Max - 1
                          .mudtBUMON_SET(i).blnBSEL = True
                      Next
                  End With
                  ' The name labels are filled only after both selection loops, so they reflect
                  ' the full selection.
                  gFrmﾌﾟﾘﾝﾄ範囲.lbl店舗NmFrom.Text = gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.fnc選択名称()
                  gFrmﾌﾟﾘﾝﾄ範囲.lbl部門NmFrom.Text = gFrmﾌﾟﾘﾝﾄ範囲.gFrm部門選択.fnc選択名称()
                  mfrmBest = New BestItemForm
                  subShow(mfrmBest)
                  Dim dtb As DataTable = CType(fncField(mfrmBest, "mdtb明細"), DataTable)
                  frm = New T
                  ' ProSelRow is set by reflection because T is generic, and it is set before
                  ' subShow. Select(...)(0) throws if the list has no row for strHinban, so the
                  ' item number must appear in the best-item list.
                  frm.GetType.GetProperty("ProSelRow").SetValue(frm, dtb.Select("品番 = '" & strHinban & "'")(0))
                  subShow(frm)
              End Sub)
        Return frm
    End Function

    Private Sub subClose(ByVal frm As Form)
        subUI(Sub()
                  ' Closes the weekly form first, then the list that fncOpen opened.
                  frm.Close()
                  mfrmBest.Close()
              End Sub)
    End Sub

    '明細の各行を "ﾀｲﾄﾙ:列1以降の値" にする
    Private Shared Function fncRows(ByVal frm As Form) As String()
        Dim dtb As DataTable = CType(fncField(frm, "mdtb明細"), DataTable)
        ' Column 0 is the title. Each later value goes through CDec and the format "0", so a stock
        ' of 45.0 becomes "45" and a row reads like "当週:2,0,45,...".
        Return dtb.Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString & ":" &
                   String.Join(",", r.ItemArray.Skip(1).Select(Function(v) CDec(v).ToString("0")))).ToArray
    End Function

    'F8 で書いた CSV の行 (保存ダイアログ (Mono の DialogForm) は既定のファイル名のまま Save を押す。フォルダーは前回のフォルダー)
    Private Shared Function fncCSV(ByVal frm As Form) As String()
        '(フォルダーは消さない: Mono の保存ダイアログは最後のフォルダーを覚えていて、次に開くとき無いと止まる)
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "sk5006-weekly")
        Directory.CreateDirectory(strDir)
        ' Empties the kept folder so that Single further down sees only the file written by this
        ' F8.
        Array.ForEach(Directory.GetFiles(strDir), Sub(f) File.Delete(f))
        subUI(Sub()
                  gintIniCSV_WRITE_Last = 1
                  ' Points the last CSV folder at strDir before F8, so the save dialog opens
                  ' there.
                  gstrIniCSV_WRITE_PATHLast = strDir
                  ' The Windows Forms timer ticks on the UI message loop while the modal dialog is
                  ' up. Every 50 ms it searches the open forms for one whose type name is
                  ' DialogForm and that has a Save button anywhere in its control tree.
                  Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
                  AddHandler tmr.Tick, Sub()
                                           For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                               Dim btn = fncButtons(f).FirstOrDefault(Function(b) b.Text = "Save")
                                               If f.GetType.Name = "DialogForm" AndAlso btn IsNot Nothing Then
                                                   ' Stopped before the click, so later ticks cannot
                                                   ' press Save on another dialog.
                                                   tmr.Stop()
                                                   btn.PerformClick()
                                               End If
                                           Next
                                       End Sub
                  tmr.Start()
                  fncCall(frm, "CntFP_cntFkey_Down", 8)
              End Sub)
        ' Single fails the test unless exactly one file was written.
        Dim strFile As String = Directory.GetFiles(strDir).Single
        Assert.EndsWith("_SK5006.csv", strFile)
        Dim str() As String = File.ReadAllLines(strFile, Encoding.GetEncoding("Shift_JIS"))
        File.Delete(strFile)
        Return str
    End Function

    Private Shared Function fncButtons(ByVal ctl As Control) As IEnumerable(Of Button)
        ' Recursive search: first the control's own buttons, then the buttons of each child, depth
        ' first.
        Return ctl.Controls.OfType(Of Button).Concat(ctl.Controls.Cast(Of Control).SelectMany(Function(c) fncButtons(c)))
    End Function

    '画面の表を渡して印刷フォームを PDF (gintPrintType 3) で開き、PDF と帳票 1 ページ目の各セクションの文字を返す
    Private Shared Function fncPDF(ByVal frm As Form, ByVal frmPrint As Form, ByVal act As Action(Of DataTable)) As List(Of Dictionary(Of String, String))
        ' A Guid in the name keeps runs apart. The print form receives this path through
        ' mstrCSV_Write_File_Name.
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "sk5006-weekly-" & Guid.NewGuid.ToString("N") & ".PDF")
        Dim rpt As ActiveReport = Nothing
        subUI(Sub()
                  gintPrintType = 3
                  ' The total table is copied, so act's edits (the rotation days in the SKU test)
                  ' reach only the print form and not the screen's table. The detail table is
                  ' passed uncopied.
                  gdtb合計 = CType(fncField(frm, "mdtb合計"), DataTable).Copy
                  If act IsNot Nothing Then act(gdtb合計)
                  gdtb明細 = CType(fncField(frm, "mdtb明細"), DataTable)
                  gobjCommDB.mstrCSV_Write_File_Name = strFile
                  frmPrint.ShowDialog()
                  rpt = CType(fncField(frmPrint, "rpt"), ActiveReport)
              End Sub)
        ' The first four bytes must be the PDF signature "%PDF".
        Assert.Equal("%PDF", Encoding.ASCII.GetString(File.ReadAllBytes(strFile), 0, 4))
        File.Delete(strFile)
        Assert.Equal(1, rpt.Document.Pages.Count)
        Dim lst As New List(Of Dictionary(Of String, String))
        ' Each section of page 1 becomes one dictionary. Text controls are keyed by DataField, or
        ' by Name when DataField is empty, and on a duplicate key the last control wins.
        For Each ps As Object In CType(fncField(rpt.Document.Pages(0), "Sections"), IEnumerable)
            Dim dic As New Dictionary(Of String, String)
            For Each c As TextControl In CType(fncField(ps, "Controls"), List(Of ReportControl)).OfType(Of TextControl)()
                dic(If(c.DataField <> "", c.DataField, c.Name)) = c.Text
            Next
            lst.Add(dic)
        Next
        Return lst
    End Function

    '明細セクションを "週:売数01,仕入01,在庫01,売数02,..." にする (空のグループは出さない)
    Private Shared Function fncRptRows(ByVal lst As List(Of Dictionary(Of String, String))) As String()
        ' Only sections with a WEEK field count as detail rows. Keys run 売数01, 仕入01, 在庫01 up to
        ' 在庫11, and empty texts are skipped, so three filled groups leave nine values. d(s) throws
        ' if a section lacks any of the 33 keys.
        Return lst.Where(Function(d) d.ContainsKey("WEEK")).Select(Function(d) d("WEEK") & ":" & String.Join(",",
                   From n In Enumerable.Range(1, 11) From k In {"売数", "仕入", "在庫"} Let s = k & n.ToString("00")
                   Where d(s) <> "" Select d(s))).ToArray
    End Function

    'A100 の週 (基準日 2026/12/01): TTL, 当週, -1～-4 の 売仕在 (TTL, レッド, ブルー)
    Private Shared ReadOnly mstr色週() As String = {
        "8,27,78,5,16,40,3,11,38", "2,0,78,-1,0,40,3,0,38", "3,-2,81,3,-2,40,0,0,41",
        "1,6,86,1,0,45,0,6,41", "0,0,81,0,0,46,0,0,35", "2,23,81,2,18,46,0,5,35"}

    'CSV と帳票の週の見出し
    Private Shared ReadOnly mstr週() As String = {"ＴＴＬ", "当週", "－１", "－２", "－３", "－４"}

    Private Shared Function fnc色週(ByVal str週() As String, ByVal strSep As String) As String()
        ' Joins by index: with ":" the first element becomes "TTL:8,27,78,5,16,40,3,11,38". str週
        ' needs at least six entries.
        Return mstr色週.Select(Function(s, i) str週(i) & strSep & s).ToArray
    End Function

    <Fact>
    Public Sub 週間色別売上数_週で当週と4週前までの色別売仕在とTTL()
        subStart()
        Dim frm = fncOpen(Of Frm週間色別売上数)("A100", Function() gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2)
        Try
            Assert.Equal("A100", CType(fncField(frm, "mdtb合計"), DataTable).Rows(0)("品番"))
            ' One title column, then three columns for TTL and three for each color code.
            Assert.Equal("ﾀｲﾄﾙ,売TTL,仕TTL,在TTL,売0001,仕0001,在0001,売0002,仕0002,在0002",
                         String.Join(",", CType(fncField(frm, "mdtb明細"), DataTable).Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
            Assert.Equal(fnc色週({"TTL", "当週", "-1", "-2", "-3", "-4"}, ":"), fncRows(frm))
        Finally
            subClose(frm)
        End Try
    End Sub

    <Fact>
    Public Sub 週間SKU売上数_日次は当週が基準日だけで前週からは週単位()
        subStart()
        '基準日の週の中 (基準日の後) の売上は日次の当週に入らない
        subSQL("INSERT INTO uriage (kaisya, tenpo, udate, cd, kosu, urkin, nebiki) VALUES (1, 12, 20261203, 4900000002012, 1, 2000, 0)")
        Dim frm = fncOpen(Of Frm週間SKU売上数)("B200", Function() gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1)
        Try
            ' Fifteen values are three each for TTL, red S, red M, blue S and blue M. For example,
            ' the 当週 sell of 2 is 1 + 0 + 0 + 1.
            Assert.Equal({"TTL:2,7,45,1,4,13,0,0,10,0,0,10,1,3,12", "当週:2,0,45,1,0,13,0,0,10,0,0,10,1,0,12",
                          "-1:0,0,47,0,0,14,0,0,10,0,0,10,0,0,13", "-2:0,0,47,0,0,14,0,0,10,0,0,10,0,0,13",
                          "-3:0,0,47,0,0,14,0,0,10,0,0,10,0,0,13", "-4:0,7,47,0,4,14,0,0,10,0,0,10,0,3,13"}, fncRows(frm))
        Finally
            subClose(frm)
        End Try
    End Sub

    <Fact>
    Public Sub 週間色別売上数_F8のCSVはTTLとカラー名の見出しと6行()
        subStart()
        Dim frm = fncOpen(Of Frm週間色別売上数)("A100", Function() gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2)
        Try
            Dim str() As String = fncCSV(frm)
            Assert.Equal("週間色別売上数(SK5006)", str(0))
            Assert.StartsWith("トップス,ブランドＡ,A100,ニットＡ,", str(3))
            ' Color names sit on the first heading row, one per three columns, with 売仕在 repeated
            ' on the row below.
            Assert.Equal({"週,ＴＴＬ,,,レッド,,,ブルー,,,", ",売,仕,在,売,仕,在,売,仕,在"}, str.Skip(5).Take(2))
            ' Rows from index 7 onward are the six week rows, with full-width headings.
            Assert.Equal(fnc色週(mstr週, ","), str.Skip(7).ToArray)
        Finally
            subClose(frm)
        End Try
    End Sub

    <Fact>
    Public Sub 週間SKU売上数_F8のCSVはカラーとサイズの見出しの下に列をそろえた6行()
        subStart()
        Dim frm = fncOpen(Of Frm週間SKU売上数)("B200", Function() gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2)
        Try
            Dim str() As String = fncCSV(frm)
            ' Each SKU color spans six columns (two sizes), and the sizes get their own heading
            ' row.
            Assert.Equal({"週,ＴＴＬ,,,レッド,,,,,,ブルー,,,,,,", ",,,,Ｓ,,,Ｍ,,,Ｓ,,,Ｍ,,,", ",売,仕,在,売,仕,在,売,仕,在,売,仕,在,売,仕,在",
                          "ＴＴＬ,2,7,45,1,4,13,0,0,10,0,0,10,1,3,12", "当週,2,0,45,1,0,13,0,0,10,0,0,10,1,0,12"}, str.Skip(5).Take(5).ToArray)
            ' Skip(13) leaves only the -4 row. The rows for -1 to -3 are not checked here.
            Assert.Equal({"－４,0,7,47,0,4,14,0,0,10,0,0,10,0,3,13"}, str.Skip(13))
        Finally
            subClose(frm)
        End Try
    End Sub

    <Fact>
    Public Sub 週間色別の帳票_PDFにカラー名の見出しと6行()
        subStart()
        Dim frm = fncOpen(Of Frm週間色別売上数)("A100", Function() gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2)
        Try
            Dim lst = fncPDF(frm, New Cap色, Nothing)
            Assert.Equal("A100", lst(0)("品番"))
            ' & "" turns a Nothing text into "". The fourth color label is blank because A100 has
            ' only two colors.
            Assert.Equal({"ＴＴＬ", "レッド", "ブルー", ""}, {"lblColor01", "lblColor02", "lblColor03", "lblColor04"}.Select(Function(s) lst(0)(s) & ""))
            Assert.Equal(fnc色週(mstr週, ":"), fncRptRows(lst))
        Finally
            subClose(frm)
        End Try
    End Sub

    <Fact>
    Public Sub 週間SKUの帳票_PDFにカラーとサイズの見出しと回転日数()
        subStart()
        Dim frm = fncOpen(Of Frm週間SKU売上数)("B200", Function() gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2)
        Try
            Dim lst = fncPDF(frm, New CapSKU, Sub(dtb)
                                                  ' Edits only the copied total table. The report
                                                  ' shows these values with two decimals, as 12.50 and
                                                  ' 34.00.
                                                  dtb.Rows(0)("回転日数1") = 12.5D
                                                  dtb.Rows(0)("回転日数2") = 34D
                                              End Sub)
            Assert.Equal({"12.50", "34.00"}, {lst(0)("回転日数1"), lst(0)("回転日数2")})
            ' The color name is printed over the first size column only, and the second is left
            ' blank.
            Assert.Equal({"ＴＴＬ", "レッド", "", "ブルー", ""}, {"lblColor01", "lblColor02", "lblColor03", "lblColor04", "lblColor05"}.Select(Function(s) lst(0)(s) & ""))
            Assert.Equal({"", "Ｓ", "Ｍ", "Ｓ", "Ｍ"}, {"lblSize01", "lblSize02", "lblSize03", "lblSize04", "lblSize05"}.Select(Function(s) lst(0)(s) & ""))
            Assert.Equal({"ＴＴＬ:2,7,45,1,4,13,0,0,10,0,0,10,1,3,12", "当週:2,0,45,1,0,13,0,0,10,0,0,10,1,0,12"}, fncRptRows(lst).Take(2))
            ' Index 5 is the sixth detail section, the -4 week.
            Assert.Equal("－４:0,7,47,0,4,14,0,0,10,0,0,10,0,3,13", fncRptRows(lst)(5))
        Finally
            subClose(frm)
        End Try
    End Sub

End Class
