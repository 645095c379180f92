' 代替: 共通ライブラリ clsBUMON (部門マスタ bumon) の最小限の実装
Imports Npgsql

Namespace clsBUMON

    Public Class mclsBUMON
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintCd As Integer
        Public mstrBumon_Name As String = ""

        '部門名取得 (無ければ "")
        Public Function fncBumon_Check() As Boolean
            Dim dtb As DataTable = clsCommDB.modSQL.fncSQL_Get(mcnnMate, "SELECT nm FROM bumon WHERE kaisya = @p0 AND cd = @p1", mintKaisya, mintCd)
            mstrBumon_Name = If(dtb.Rows.Count = 0, "", CStr(dtb.Rows(0)("nm")))
            Return dtb.Rows.Count > 0
        End Function
    End Class

End Namespace
