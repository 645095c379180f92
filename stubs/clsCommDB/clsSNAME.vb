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
            If dt Is Nothing Then dt = New DataTable
            dt.Clear()
            If dt.Columns.Count = 0 Then
                dt.Columns.Add("CD", GetType(Integer))
                dt.Columns.Add("NM", GetType(String))
            End If
            For Each dr As DataRow In clsCommDB.modSQL.fncSQL_Get(mcnnMate, "SELECT cd, nm FROM sname WHERE kaisya = @p0 AND main = @p1 ORDER BY cd",
                                                                  mintKaisya, mintMain).Rows
                dt.Rows.Add(CInt(dr("cd")), CStr(dr("nm")))
            Next
            Return dt.Rows.Count > 0
        End Function
    End Class

End Namespace
