Option Explicit On

Imports Xunit

'起動 (mFrmSK5006 の Load) と F12 の入力チェック
Public Class StartTests

    <Fact>
    Public Sub 起動で設定とマスタと画面定義を読む()
        subStart()
        Assert.Equal(1, gintIni会社)
        Assert.Equal(99999, gintIni処理店舗)
        Assert.Equal(2, gintIni週開始曜日)
        Assert.Equal(3, gint期首)
        Assert.True(gintSTART_Date > 20260000)
        Assert.Equal(New Integer() {1, 11, 12, 13, 21}, gdtb店舗.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("CD"))).ToArray)
        Assert.Equal("レッド", gdtbカラー.Select("CD = 1")(0)("NM"))
        Assert.Equal("アイテム別ベスト品番", gudt項目Data(0).mstrMemo1.TrimEnd)
        Assert.Equal(10, gudt項目Data(1).mintFlag)
        Assert.True(IO.File.Exists(IO.Path.Combine(gstrAPL_PATH, "INI", "SK5006_ｱｲﾃﾑ別ﾍﾞｽﾄ品番.xml")))
        Assert.True(gFrmﾌﾟﾘﾝﾄ範囲.rbn1_1.Checked)
        Assert.True(gFrmﾌﾟﾘﾝﾄ範囲.rbn3_2.Checked)
    End Sub

End Class
