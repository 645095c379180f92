' 代替: 共通ライブラリ clsSYSTM (システムマスタ systm: 期首月・締日) の最小限の実装
Imports Npgsql

Namespace clsSYSTM

    Public Class mclsSYSTM
        Public Structure Data
            Public mintKAISYA As Integer     '会社
            Public mintHAJIME As Integer     '期首月
            Public mintSIME As Integer       '締日 (0 = 月末)
        End Structure

        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mbln有効(15) As Boolean
        Public mudtSYSTM() As Data = New Data(0) {}

        'レコードの初期化 (会社キーも含む)
        Public Sub subシステム_Clear_All()
            mudtSYSTM = New Data(0) {}
        End Sub

        'システムマスタ取得 (キー: mudtSYSTM(0).mintKAISYA)
        Public Function fncシステム_get() As Boolean
            Dim dtb As DataTable = clsCommDB.modSQL.fncSQL_Get(mcnnMate, "SELECT hajime, sime FROM systm WHERE kaisya = @p0", mudtSYSTM(0).mintKAISYA)
            If dtb.Rows.Count = 0 Then Return False
            mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("hajime"))
            mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("sime"))
            Return True
        End Function
    End Class

End Namespace
