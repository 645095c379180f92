' 代替: 共通ライブラリ clsMAKER (メーカー・ブランドマスタ maker) の最小限の実装
Imports Npgsql

Namespace clsMAKER

    Public Class mclsMAKER
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintCd As Integer
        Public mstrMaker_Name As String = ""

        'メーカー名取得 (無ければ "")
        Public Function fncMaker_Check() As Boolean
            Dim dtb As DataTable = clsCommDB.modSQL.fncSQL_Get(mcnnMate, "SELECT nm FROM maker WHERE kaisya = @p0 AND cd = @p1", mintKaisya, mintCd)
            mstrMaker_Name = If(dtb.Rows.Count = 0, "", CStr(dtb.Rows(0)("nm")))
            Return dtb.Rows.Count > 0
        End Function
    End Class

End Namespace
