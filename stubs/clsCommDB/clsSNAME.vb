' 代替: 共通ライブラリ clsSNAME (名称マスタ sname: 8 カラー, 6 サイズ) の最小限の実装
Imports Npgsql

Namespace clsSNAME

    Public Class mclsSNAME
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintMain As Integer           '大区分 (8 カラー, 6 サイズ)

        '名称一覧 (CD 順): 列 CD (Int32), NM
        Public Function fncSNAME_DataTable_Get_NM(ByRef dt As DataTable) As Boolean
            Return clsCommDB.modSQL.fncCDNM_Get(dt, mcnnMate, "SELECT cd, nm FROM sname WHERE kaisya = @p0 AND main = @p1 ORDER BY cd", mintKaisya, mintMain)
        End Function
    End Class

End Namespace
