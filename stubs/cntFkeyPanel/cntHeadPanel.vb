' 代替: 共通部品 cntHaedPanel.cntHeadPanel (画面ヘッダーパネル) の最小限の実装
Namespace cntHaedPanel

    '**********************************************************************
    '*　機能:　タイトル、Ver、店舗・端末・担当者、プリンター名の表示
    '*　　　　 mcntHP_NAME 0 タイトル, 1 名称, 2 Ver, 3/4 店舗, 5/6 端末, 7/8 担当者, 9/10 予備, 11 プリンター
    '**********************************************************************
    Public Class cntHeadPanel
        Inherits System.Windows.Forms.UserControl

        Public mcntHP_NAME(11) As String
        Private mlbl(11) As Label

        Public Sub New()
            '表示位置 (X, Y, 幅)
            Dim intPos(,) As Integer = {{10, 8, 640}, {10, 52, 400}, {10, 74, 200}, {700, 6, 90}, {790, 6, 210},
                                        {700, 28, 90}, {790, 28, 210}, {700, 50, 90}, {790, 50, 210},
                                        {420, 52, 270}, {420, 74, 270}, {700, 74, 300}}
            Me.Size = New Size(1014, 101)
            Me.BackColor = Color.LightSteelBlue
            For intI As Integer = 0 To 11
                mlbl(intI) = New Label
                mlbl(intI).SetBounds(intPos(intI, 0), intPos(intI, 1), intPos(intI, 2), If(intI = 0, 40, 20))
                mlbl(intI).AutoEllipsis = True
                Me.Controls.Add(mlbl(intI))
            Next
            mlbl(0).Font = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)
            mcntHP_Init()
        End Sub

        '初期化 (プリンターは既定のプリンター)
        Public Sub mcntHP_Init()
            For intI As Integer = 0 To 11
                mcntHP_NAME(intI) = ""
            Next
            Try
                mcntHP_NAME(11) = New System.Drawing.Printing.PrinterSettings().PrinterName
            Catch
            End Try
            mcntHP_Disp()
        End Sub

        Public Sub mcntHP_Disp()
            For intI As Integer = 0 To 11
                mlbl(intI).Text = mcntHP_NAME(intI)
            Next
        End Sub
    End Class

End Namespace
