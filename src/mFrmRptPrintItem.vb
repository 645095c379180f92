''' <summary>
''' アイテム別ベスト品番一覧の印刷フォーム（RptSK5006Item_Out）。処理は mFrmRptPrint と同じ。
''' </summary>
Public Class mFrmRptPrintItem
    Inherits mFrmRptPrint

    Protected Overrides Function fnc帳票作成() As DataDynamics.ActiveReports.ActiveReport
        ' Only the report differs, and the base form's Shown creates and outputs it.
        Return New RptSK5006Item_Out
    End Function

End Class
