' 代替: 共通ライブラリ clsBUNPAI (分配・移動指示 bunpai の読込・登録・変更・削除) の最小限の実装
Imports Npgsql

Namespace clsBUNPAI

    Public Class mclsBUNPAI
        Public Structure Data
            Public mintTENPO As Integer      '出荷店 (本部・移動元)
            Public mintMGYO As Integer       '明細行
            Public mintGYO As Integer        '行
            Public mstrHINBAN As String      '品番
            Public mintCOLONO As Integer     'カラーNO
            Public mintSIZENO As Integer     'サイズNO
            Public mlngJAN As Long           'JAN (0 = 不明)
            Public mintOUTTENPO As Integer   '入荷店 (配分先・移動先)
            Public mintKOSU As Integer       '数量
            Public mintPRDATE As Integer     '印字日 (0 = 未印字)
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mbln有効(15) As Boolean
        'ヘッダ (キー: 会社・フラグ・伝票番号)
        Public mintKAISYA As Integer
        Public mintBFLAG As Integer          '3 本部在庫フォロー配分, 4 店間移動
        Public mintSDATE As Integer          '処理日 yyyymmdd
        Public mintDENP As Integer           '伝票番号 (移動連番)
        Public mintTNMTNO As Integer         '端末
        Public mstrPGMID As String = ""
        '明細
        Public mudtBUNPAI() As Data = New Data() {}
        Public mintBUNPAI_Max As Integer

        Private Const cKEY As String = " WHERE kaisya = @p0 AND bflag = @p1 AND denp = @p2"

        '読込 (伝票番号 0 は無し)。strWhere は呼び出し元がすべて "" で渡すので使わない
        Public Function Fnc分配_Read(ByVal strWhere As String) As Boolean
            If mintDENP = 0 Then Return False
            Dim dtb As DataTable = clsCommDB.modSQL.fncSQL_Get(mcnnMate,
                "SELECT * FROM bunpai" & cKEY & " ORDER BY mgyo, gyo",
                mintKAISYA, mintBFLAG, mintDENP)
            ReDim mudtBUNPAI(dtb.Rows.Count - 1)
            For i As Integer = 0 To dtb.Rows.Count - 1
                Dim dr As DataRow = dtb.Rows(i)
                With mudtBUNPAI(i)
                    .mintTENPO = CInt(dr("tenpo")) : .mintMGYO = CInt(dr("mgyo")) : .mintGYO = CInt(dr("gyo"))
                    .mstrHINBAN = CStr(dr("hinban")) : .mintCOLONO = CInt(dr("colono")) : .mintSIZENO = CInt(dr("sizeno"))
                    .mlngJAN = CLng(dr("jan")) : .mintOUTTENPO = CInt(dr("outtenpo")) : .mintKOSU = CInt(dr("kosu"))
                    .mintPRDATE = CInt(dr("prdate"))
                End With
                mintSDATE = CInt(dr("sdate"))
            Next
            mintBUNPAI_Max = mudtBUNPAI.Length
            Return mintBUNPAI_Max > 0
        End Function

        '登録 (mudtBUNPAI の先頭 mintBUNPAI_Max 行)
        Public Function fnc分配_新規() As Boolean
            Return fnc書込(False)
        End Function

        '変更 (その伝票の明細を入れ替える)
        Public Function fnc分配_変更() As Boolean
            Return fnc書込(True)
        End Function

        '削除
        Public Function fnc分配_削除() As Boolean
            Try
                clsCommDB.modSQL.fncSQL_Exec(mcnnMate, "DELETE FROM bunpai" & cKEY, mintKAISYA, mintBFLAG, mintDENP)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Private Function fnc書込(ByVal blnDelete As Boolean) As Boolean
            If mintDENP = 0 Then Return False
            Dim trn As NpgsqlTransaction = Nothing
            Try
                trn = mcnnMate.BeginTransaction()
                If blnDelete Then clsCommDB.modSQL.fncSQL_Exec(mcnnMate, "DELETE FROM bunpai" & cKEY, mintKAISYA, mintBFLAG, mintDENP)
                For i As Integer = 0 To Math.Min(mintBUNPAI_Max, mudtBUNPAI.Length) - 1
                    With mudtBUNPAI(i)
                        clsCommDB.modSQL.fncSQL_Exec(mcnnMate,
                            "INSERT INTO bunpai (kaisya, bflag, denp, mgyo, gyo, sdate, tenpo, outtenpo, hinban, colono, sizeno, jan, kosu, prdate, tnmtno, pgmid)" &
                            " VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13, @p14, @p15)",
                            mintKAISYA, mintBFLAG, mintDENP, .mintMGYO, .mintGYO, mintSDATE, .mintTENPO, .mintOUTTENPO,
                            If(.mstrHINBAN, ""), .mintCOLONO, .mintSIZENO, .mlngJAN, .mintKOSU, .mintPRDATE, mintTNMTNO, If(mstrPGMID, ""))
                    End With
                Next
                trn.Commit()
                Return True
            Catch ex As Exception
                If trn IsNot Nothing Then trn.Rollback()
                Return False
            End Try
        End Function
    End Class

End Namespace
