' 代替: 共通ライブラリ clsTENPO (店舗マスタ tenpo) の最小限の実装
Imports Npgsql

Namespace clsTENPO

    Public Class mclsTENPO
        Public Structure Data
            Public mintKAISYA As Integer     '会社
            Public mintCD As Integer         '店舗CD
            Public mintGRUP As Integer       '店舗グループ
            Public mintBUKACD As Integer     '部課CD (1 本部, 0 店舗)
            Public mstrNM As String          '店舗名
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mudtTENPO() As Data

        Public Sub New()
            ReDim mudtTENPO(0)
        End Sub

        '店舗一覧 (CD 順): 列 CD (Integer), NM
        Public Function fncSQL_DataTable_DataGridIndex_Get(ByRef dt As DataTable) As Boolean
            Return clsCommDB.modSQL.fncCDNM_Get(dt, mcnnMate, "SELECT cd, nm FROM tenpo WHERE kaisya = @p0 ORDER BY cd", mintKAISYA)
        End Function

        '店舗取得 (キー: mudtTENPO(0).mintKAISYA, mintCD)
        Public Function fnc店舗_get() As Boolean
            Dim dtb As DataTable = clsCommDB.modSQL.fncSQL_Get(mcnnMate, "SELECT nm, grup, bukacd FROM tenpo WHERE kaisya = @p0 AND cd = @p1",
                                                               mudtTENPO(0).mintKAISYA, mudtTENPO(0).mintCD)
            With mudtTENPO(0)
                If dtb.Rows.Count = 0 Then
                    .mintGRUP = 0 : .mintBUKACD = 0 : .mstrNM = ""
                    Return False
                End If
                .mintGRUP = CInt(dtb.Rows(0)("grup"))
                .mintBUKACD = CInt(dtb.Rows(0)("bukacd"))
                .mstrNM = CStr(dtb.Rows(0)("nm"))
            End With
            Return True
        End Function
    End Class

End Namespace
