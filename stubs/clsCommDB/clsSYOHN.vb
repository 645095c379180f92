' 代替: 共通ライブラリ clsSYOHN (商品マスタ syohn と店舗在庫) の最小限の実装
Imports Npgsql

Namespace clsSYOHN

    Public Class mclsSYOHN
        Public Structure Data
            Public mintKAISYA As Integer     '会社 (キー)
            Public mintTENPO As Integer      '店舗 (キー、在庫の店舗。0 = 全店)
            Public mlngCD As Long            '商品CD = JAN (キー)
            Public mstrNM As String          '商品名
            Public mintCOLONO As Integer     'カラーNO
            Public mintSIZENO As Integer     'サイズNO (0 = サイズなし)
            Public mdecUKIN As Decimal       '上代
            Public mdecDKIN As Decimal       '下代
            Public mintSSDATE As Integer     '最初仕入日 yyyymmdd
            Public mintESDATE As Integer     '最終仕入日 yyyymmdd
            Public mdecZKOSU As Decimal      '現在庫数
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYOHN() As Data = New Data(0) {}

        Private Const cSQL As String =
            "SELECT s.nm, s.colono, s.sizeno, s.ukin, s.dkin, s.ssdate, s.esdate," &
            " COALESCE((SELECT sum(kosu) FROM zaiko z WHERE z.kaisya = s.kaisya AND z.cd = s.cd AND (@p2 = 0 OR z.tenpo = @p2)), 0)" &
            " + COALESCE((SELECT sum(CASE WHEN i.kbn = 1 THEN -i.kosu ELSE i.kosu END) FROM siire i WHERE i.kaisya = s.kaisya AND i.cd = s.cd AND (@p2 = 0 OR i.tenpo = @p2)), 0)" &
            " - COALESCE((SELECT sum(kosu) FROM uriage u WHERE u.kaisya = s.kaisya AND u.cd = s.cd AND (@p2 = 0 OR u.tenpo = @p2)), 0)" &
            " + COALESCE((SELECT sum(kosu) FROM idou d WHERE d.kaisya = s.kaisya AND d.cd = s.cd AND (@p2 = 0 OR d.to_tenpo = @p2)), 0)" &
            " - COALESCE((SELECT sum(kosu) FROM idou d WHERE d.kaisya = s.kaisya AND d.cd = s.cd AND (@p2 = 0 OR d.from_tenpo = @p2)), 0) AS zkosu" &
            " FROM syohn s WHERE s.kaisya = @p0 AND s.cd = @p1"

        '商品取得 (キー: mudtSYOHN(0).mintKAISYA, mintTENPO, mlngCD。キーはそのまま残す)
        Public Function fnc商品_get() As Boolean
            If mudtSYOHN Is Nothing OrElse mudtSYOHN.Length = 0 Then Return False
            Dim dtb As DataTable = clsCommDB.modSQL.fncSQL_Get(mcnnMate, cSQL, mudtSYOHN(0).mintKAISYA, mudtSYOHN(0).mlngCD, mudtSYOHN(0).mintTENPO)
            With mudtSYOHN(0)
                If dtb.Rows.Count = 0 Then
                    .mstrNM = "" : .mintCOLONO = 0 : .mintSIZENO = 0 : .mdecUKIN = 0 : .mdecDKIN = 0
                    .mintSSDATE = 0 : .mintESDATE = 0 : .mdecZKOSU = 0
                    Return False
                End If
                Dim dr As DataRow = dtb.Rows(0)
                .mstrNM = CStr(dr("nm"))
                .mintCOLONO = CInt(dr("colono"))
                .mintSIZENO = CInt(dr("sizeno"))
                .mdecUKIN = CDec(dr("ukin"))
                .mdecDKIN = CDec(dr("dkin"))
                .mintSSDATE = CInt(dr("ssdate"))
                .mintESDATE = CInt(dr("esdate"))
                .mdecZKOSU = CDec(dr("zkosu"))
            End With
            Return True
        End Function
    End Class

End Namespace
