' 代替: 共通ライブラリ clsHINBAN (品番マスタ) の最小限の実装 (このプログラムは接続と共通クラスを渡すだけ)
Imports Npgsql

Namespace clsHINBAN

    Public Class mclsHINBAN
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
    End Class

End Namespace
