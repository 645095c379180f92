' 代替: DataDynamics.ActiveReports のプレビュー画面 (外部製品の代わりに最小限を実装)
Namespace DataDynamics.ActiveReports

    ''' <summary>印刷プレビュー (頁送りと印刷ボタン)</summary>
    Friend Class FrmPreview
        Inherits Form

        Private mrpt As ActiveReport
        Private mstrPrinter As String
        Private mintPage As Integer
        Private WithEvents btn前頁 As New Button With {.Text = "◀ 前頁", .Width = 90}
        Private WithEvents btn次頁 As New Button With {.Text = "次頁 ▶", .Width = 90}
        Private WithEvents btn印刷 As New Button With {.Text = "印刷", .Width = 90}
        Private WithEvents btn閉じる As New Button With {.Text = "閉じる", .Width = 90}
        Private lblPage As New System.Windows.Forms.Label With {.AutoSize = True, .Padding = New Padding(6)}
        Private picPage As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.DimGray}

        Public Sub New(ByVal rpt As ActiveReport, ByVal strPrinter As String)
            mrpt = rpt
            mstrPrinter = strPrinter
            Me.Text = "印刷プレビュー"
            Me.Font = New Font(TextControl.fncFamily(), 9)
            Me.Size = New Size(1200, 900)
            Me.StartPosition = FormStartPosition.CenterScreen
            Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Top, .Height = 34}
            pnl.Controls.AddRange(New Control() {btn前頁, btn次頁, lblPage, btn印刷, btn閉じる})
            Me.Controls.Add(picPage)
            Me.Controls.Add(pnl)
            subShow(0)
        End Sub

        ''' <summary>指定ページを表示</summary>
        Private Sub subShow(ByVal intPage As Integer)
            Dim intCount As Integer = mrpt.Document.Pages.Count
            mintPage = Math.Max(0, Math.Min(intPage, intCount - 1))
            Dim imgOld As Image = picPage.Image
            picPage.Image = mrpt.Document.fncRender(mintPage, 120)
            If imgOld IsNot Nothing Then imgOld.Dispose()
            lblPage.Text = (mintPage + 1) & " / " & intCount
            btn前頁.Enabled = mintPage > 0
            btn次頁.Enabled = mintPage < intCount - 1
        End Sub

        Private Sub btn前頁_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn前頁.Click
            subShow(mintPage - 1)
        End Sub

        Private Sub btn次頁_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn次頁.Click
            subShow(mintPage + 1)
        End Sub

        Private Sub btn印刷_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn印刷.Click
            mrpt.Print(mstrPrinter)
        End Sub

        Private Sub btn閉じる_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn閉じる.Click
            '呼出し元もモーダルのとき Close は閉じない (Mono) ので、DialogResult で閉じる
            Me.DialogResult = DialogResult.Cancel
        End Sub

        Private Sub FrmPreview_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
            If picPage.Image IsNot Nothing Then picPage.Image.Dispose()
        End Sub
    End Class

End Namespace
