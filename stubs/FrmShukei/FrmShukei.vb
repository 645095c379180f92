' 代替: 共通集計フォーム Frm集計明細.mFrm集計明細 (外部の共通部品の代わりに、呼出し側が使う分だけを実装)
' ShowDialog のたびに、その時点の条件で売上・仕入・移動・在庫を集計して gudtOutTable_1/_2 に出力し、画面を出さずに閉じる。
' 条件は subPara_new を呼ぶまで残る。
Imports Npgsql

Namespace Frm集計明細

    Public Class mFrm集計明細
        Inherits Form

        '集計キー・条件
        Public Structure udt基本
            Public intGroup As Integer          '集計・並び順 (0～、-1:集計しない)
            Public blnWhereFlag As Boolean      '条件あり
            Public lngFrom As Long
            Public lngTo As Long
        End Structure
        '取得項目
        Public Structure udt取得
            Public blnGetFlag As Boolean
            Public intTotal41 As Integer        'TOT1(在庫)への符号
            Public intTotal42 As Integer        'TOT2(仕入)への符号
            Public intTotal43 As Integer        'TOT3(売上)への符号
        End Structure
        Public Structure udt明細
            Public blnGetFlag As Boolean
        End Structure
        Public Structure udtヒント
            Public strHinto As String
        End Structure

        Public gcnnMate As NpgsqlConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public gintDataTableNo As Integer       '出力先 1:gudtOutTable_1 2:gudtOutTable_2
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gintTanaDate As Integer
        Public gPara基本() As udt基本
        Public gPara取得() As udt取得
        Public gPara明細() As udt明細
        Public gParaヒント() As udtヒント
        Public gstrHINBANFrom As String
        Public gstrHINBANTo As String
        Public mblnTenpoFree As Boolean
        Public mudtTENPO_SET() As Integer
        Public mintTENPO_Free_MAX As Integer
        Public mblnBumonFree As Boolean
        Public mudtBUMON_SET() As Integer
        Public mintBUMON_Free_MAX As Integer
        Public gudtOutTable_1 As New DataTable
        Public gudtOutTable_2 As New DataTable

        '集計キー: gPara基本の番号|出力列|式
        Private Shared ReadOnly mstrキー() As String = {"1|GDATE|x.d", "3|GTENPO|x.t", "6|GBUMON|s.bumon", "8|GMAKER|s.maker",
                                                        "10|GSYOHN|x.cd", "26|GHINBAN|s.hinban", "29|GKISETU|s.kisetu"}
        '取得項目: gPara取得の番号|列名|ヒント番号|表|日付|店舗|数量|売上額|値引額|抽出条件|在庫への符号
        Private Shared ReadOnly mstr項目() As String = {
            "24|URI|4|uriage|udate|tenpo|kosu|urkin|nebiki|true|-1",
            "10|URI_N|4|uriage|udate|tenpo|0|0|nebiki|nebiki <> 0|0",
            "14|SIR|6|siire|sdate|tenpo|CASE kbn WHEN 1 THEN -kosu ELSE kosu END|0|0|true|1",
            "25|SIR_H|6|siire|sdate|tenpo|kosu|0|0|kbn = 1|0",
            "7|IDO_I|8|idou|idate|to_tenpo|kosu|0|0|true|1",
            "11|IDO_O|8|idou|idate|from_tenpo|kosu|0|0|true|-1",
            "8|ZAI|10|zaiko|zdate|tenpo|kosu|0|0|kbn = 0|1",
            "18|ZAI_R|10|zaiko|zdate|tenpo|kosu|0|0|kbn = 1|1"}
        Private Shared ReadOnly mstr値() As String = {"KOSU|x.q", "UKEI|x.q * s.ukin", "DKEI|x.q * s.dkin", "URKEI|x.ur", "UNEBIK|x.nb"}

        Public Sub New()
            Me.ShowInTaskbar = False
            subPara_new()
        End Sub

        '条件の初期化
        Public Sub subPara_new()
            gPara基本 = New udt基本(29) {}
            For i As Integer = 0 To 29
                gPara基本(i).intGroup = -1
            Next
            gPara取得 = New udt取得(43) {}
            gPara明細 = New udt明細(15) {}
            gParaヒント = New udtヒント(10) {}
            gintDataTableNo = 1 : gintBaraType = 0 : gblnFrmDisp = False : gintTanaDate = 0
            gstrHINBANFrom = "" : gstrHINBANTo = ""
            mblnTenpoFree = False : mudtTENPO_SET = New Integer() {} : mintTENPO_Free_MAX = 0
            mblnBumonFree = False : mudtBUMON_SET = New Integer() {} : mintBUMON_Free_MAX = 0
        End Sub

        '表示時に集計して閉じる (画面は出さない)
        Private Sub mFrm集計明細_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Dim dtb As New DataTable
            Using cmd As New NpgsqlCommand("", gcnnMate)
                cmd.CommandText = fnc集計SQL(cmd.Parameters)
                Using da As New NpgsqlDataAdapter(cmd)
                    da.Fill(dtb)
                End Using
            End Using
            If gintDataTableNo = 2 Then gudtOutTable_2 = dtb Else gudtOutTable_1 = dtb
            Me.DialogResult = DialogResult.OK
        End Sub

        '集計SQL (値はすべてパラメータ)
        Private Function fnc集計SQL(ByVal prm As NpgsqlParameterCollection) As String
            Dim blnDate As Boolean = gPara基本(1).blnWhereFlag
            Dim lst元 As New List(Of String) From {"SELECT 0 AS m, 0 AS d, 0 AS t, 0::bigint AS cd, 0 AS k, 0::numeric AS q, 0::numeric AS ur, 0::numeric AS nb WHERE false"}
            Dim lst期首 As New List(Of String)
            Dim lst符号 As New List(Of String) From {"(0, 0, 0, 0)"}
            Dim lst列 As New List(Of String)
            Dim lst条件 As New List(Of String) From {"true"}
            Dim f() As String

            '項目ごとの列と TOT への符号
            Dim sub項目 = Sub(i As Integer, strP As String)
                             For Each str値 In mstr値
                                 lst列.Add(String.Format("COALESCE(SUM({0}) FILTER (WHERE x.m = {1}), 0) AS ""{2}_{3}""", str値.Split("|"c)(1), i, strP, str値.Split("|"c)(0)))
                             Next
                             lst符号.Add(String.Format("({0}, @a{0}, @b{0}, @c{0})", i))
                             prm.AddWithValue("a" & i, gPara取得(i).intTotal41)
                             prm.AddWithValue("b" & i, gPara取得(i).intTotal42)
                             prm.AddWithValue("c" & i, gPara取得(i).intTotal43)
                         End Sub

            If blnDate Then
                prm.AddWithValue("d1", CInt(gPara基本(1).lngFrom))
                prm.AddWithValue("d2", CInt(gPara基本(1).lngTo))
            End If
            For Each str項目 In mstr項目
                f = str項目.Split("|"c)
                Dim i As Integer = CInt(f(0))
                Dim strヒント As String = gParaヒント(CInt(f(2))).strHinto
                '期首在庫の元 (開始日より前の増減)
                If f(10) <> "0" Then
                    lst期首.Add(String.Format("SELECT {0} {1} AS t, cd, kaisya AS k, {2} * ({3}) AS q FROM {4} WHERE {5} AND {6} < @d1", strヒント, f(5), f(10), f(6), f(3), f(9), f(4)))
                End If
                If gPara取得(i).blnGetFlag Then
                    lst元.Add(String.Format("SELECT {0} {1}, {2}, {3}, cd, kaisya, {4}, {5}, {6} FROM {7} WHERE {8} AND {9}", strヒント, i, f(4), f(5), f(6), f(7), f(8), f(3), f(9),
                                           If(blnDate, f(4) & " BETWEEN @d1 AND @d2", "true")))
                    sub項目(i, f(1))
                End If
            Next
            '期首在庫は開始日の行に載せる
            If gPara取得(1).blnGetFlag And blnDate Then
                lst元.Add("SELECT 1, @d1, t, cd, k, SUM(q), 0, 0 FROM (" & String.Join(" UNION ALL ", lst期首) & ") o GROUP BY t, cd, k HAVING SUM(q) <> 0")
                sub項目(1, "ZAI_S")
            End If
            '合計 TOT1:在庫 TOT2:仕入 TOT3:売上
            For n As Integer = 1 To 3
                If gPara取得(40 + n).blnGetFlag Then
                    For j As Integer = 0 To 3
                        lst列.Add(String.Format("COALESCE(SUM({0} * g.s{1}), 0) AS ""TOT{1}_{2}""", mstr値(j).Split("|"c)(1), n, mstr値(j).Split("|"c)(0)))
                    Next
                End If
            Next

            '抽出条件 (店舗・部門は範囲か選択リスト)
            Dim fnc範囲 = Function(strCol As String, ByVal p As Integer, ByVal blnFree As Boolean, ByVal intSet() As Integer, ByVal intMax As Integer) As String
                             If blnFree Then
                                 prm.AddWithValue("l" & p, If(intSet, New Integer() {}).Take(intMax).ToArray)
                                 Return strCol & " = ANY(@l" & p & ")"
                             End If
                             prm.AddWithValue("f" & p, CInt(gPara基本(p).lngFrom))
                             prm.AddWithValue("t" & p, CInt(gPara基本(p).lngTo))
                             Return String.Format("{0} BETWEEN @f{1} AND @t{1}", strCol, p)
                         End Function
            If gPara基本(3).blnWhereFlag Then lst条件.Add(fnc範囲("x.t", 3, mblnTenpoFree, mudtTENPO_SET, mintTENPO_Free_MAX))
            If gPara基本(6).blnWhereFlag Then lst条件.Add(fnc範囲("s.bumon", 6, mblnBumonFree, mudtBUMON_SET, mintBUMON_Free_MAX))
            If gPara基本(29).blnWhereFlag Then lst条件.Add(fnc範囲("s.kisetu", 29, False, Nothing, 0))
            If gPara基本(26).blnWhereFlag Then
                prm.AddWithValue("h1", If(gstrHINBANFrom, ""))
                prm.AddWithValue("h2", If(gstrHINBANTo, ""))
                lst条件.Add("s.hinban COLLATE ""C"" BETWEEN @h1 AND @h2")
            End If

            '集計キーは intGroup の順
            Dim lstキー = (From str In mstrキー Let k = str.Split("|"c) Where gPara基本(CInt(k(0))).intGroup >= 0
                         Order By gPara基本(CInt(k(0))).intGroup, CInt(k(0)) Select k(2) & " AS """ & k(1) & """").ToList
            Dim str番号 As String = String.Join(", ", Enumerable.Range(1, lstキー.Count))
            Return "SELECT " & String.Join(", ", lstキー.Concat(lst列)) &
                   " FROM (" & String.Join(" UNION ALL ", lst元) & ") x JOIN syohn s ON s.kaisya = x.k AND s.cd = x.cd" &
                   " JOIN (VALUES " & String.Join(", ", lst符号) & ") g(m, s1, s2, s3) ON g.m = x.m" &
                   " WHERE " & String.Join(" AND ", lst条件) &
                   If(lstキー.Count > 0, " GROUP BY " & str番号 & " ORDER BY " & str番号, "")
        End Function

    End Class

End Namespace
