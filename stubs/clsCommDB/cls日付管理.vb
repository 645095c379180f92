' 代替: 共通ライブラリ cls日付管理 (週・締日月の日付範囲) の最小限の実装
Namespace cls日付管理

    Public Class mcls日付管理
        Public mint期首 As Integer = 1       '期首月
        Public mint締日 As Integer = 0       '締日 (0 または月末以上 = 暦月)
        Public mint週開始 As Integer = 1     '週開始曜日 1 日曜 … 7 土曜
        Public mintStartDate As Integer      '入力 yyyymmdd
        Public mintEndDate As Integer
        Public mintStart週日付 As Integer    '出力 yyyymmdd
        Public mintEnd週日付 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer

        Private Shared Function fncDate(ByVal intDate As Integer) As Date
            Return New Date(intDate \ 10000, intDate \ 100 Mod 100, intDate Mod 100)
        End Function

        Private Shared Function fncInt(ByVal dtm As Date) As Integer
            Return dtm.Year * 10000 + dtm.Month * 100 + dtm.Day
        End Function

        '週の初日 (mint週開始 の曜日)
        Private Function fnc週初日(ByVal dtm As Date) As Date
            Dim intSt As Integer = If(mint週開始 < 1 OrElse mint週開始 > 7, 1, mint週開始)
            Return dtm.AddDays(-((CInt(dtm.DayOfWeek) + 1 - intSt + 7) Mod 7))
        End Function

        'その月の締日 (締日 0 または月の日数以上なら月末)
        Private Function fnc締日(ByVal intY As Integer, ByVal intM As Integer) As Date
            Dim intLast As Integer = Date.DaysInMonth(intY, intM)
            Return New Date(intY, intM, If(mint締日 <= 0 OrElse mint締日 >= intLast, intLast, mint締日))
        End Function

        '日付を含む締め期間の末日
        Private Function fnc期間末日(ByVal dtm As Date) As Date
            Dim dtm締 As Date = fnc締日(dtm.Year, dtm.Month)
            If dtm <= dtm締 Then Return dtm締
            Dim dtmNext As Date = dtm.AddMonths(1)
            Return fnc締日(dtmNext.Year, dtmNext.Month)
        End Function

        '週の範囲 (mintStartDate を含む週 ～ mintEndDate を含む週) と月の範囲
        Public Function Fnc日付範囲取得() As Boolean
            Dim intEnd As Integer = If(mintEndDate = 0, mintStartDate, mintEndDate)
            mintStart週日付 = fncInt(fnc週初日(fncDate(mintStartDate)))
            mintEnd週日付 = fncInt(fnc週初日(fncDate(Math.Max(intEnd, mintStartDate))).AddDays(6))
            Return Fnc年月範囲取得()
        End Function

        '締日による月の範囲 (mintStartDate を含む期間の初日 ～ mintEndDate を含む期間の末日)
        Public Function Fnc年月範囲取得() As Boolean
            Dim intEnd As Integer = If(mintEndDate = 0, mintStartDate, mintEndDate)
            Dim dtm末 As Date = fnc期間末日(fncDate(mintStartDate))
            Dim dtmPrev As Date = dtm末.AddMonths(-1)
            mintStart月日付 = fncInt(fnc締日(dtmPrev.Year, dtmPrev.Month).AddDays(1))
            mintEnd月日付 = fncInt(fnc期間末日(fncDate(Math.Max(intEnd, mintStartDate))))
            Return True
        End Function
    End Class

End Namespace
