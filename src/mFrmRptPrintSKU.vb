''' <summary>
''' 週間SKU売上数の印刷フォーム（RptSK5006SKU_Out）。処理は mFrmRptPrint と同じ。
''' </summary>
Public Class mFrmRptPrintSKU
    Inherits mFrmRptPrint

    Protected Overrides Function fnc帳票作成() As DataDynamics.ActiveReports.ActiveReport
        ' Only the report differs, and the base form's Shown creates and outputs it.
        Return New RptSK5006SKU_Out
    End Function

End Class
