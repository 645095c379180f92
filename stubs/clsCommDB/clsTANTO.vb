' 代替: 共通ライブラリ clsTANTO (担当者マスタ) の最小限の実装 (このプログラムは接続と共通クラスを渡すだけ)
Imports Npgsql

Namespace clsTANTO

    Public Class mclsTANTO
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
