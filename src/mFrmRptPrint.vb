''' <summary>
''' 帳票の印刷フォーム（週間色別売上数: RptSK5006Color_Out）。mFrmRptPrintItem・mFrmRptPrintSKU はこれを
''' 継承し、fnc帳票作成 で作る帳票だけを変える。
''' 呼び出し側はキー押下ごとに New し、gintPrintType・gdtb合計・gdtb明細 を設定してから ShowDialog する。
''' 帳票は作成時に gdtb明細 を読むので、New では画面だけを作り、帳票は Shown で作る。
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    'フッダーパネル（帳票のプログレスバー: gcntFP）
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel

    Public Sub New()
        MyBase.New()

        Me.CntFP = New cntFkeyPanel.cntFkeyPanel
        Me.CntFP.Location = New System.Drawing.Point(0, 0)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1014, 99)
        Me.CntFP.TabStop = False
        Me.Controls.Add(Me.CntFP)

        ' The client area matches the footer panel, so the form shows only the progress panel.
        Me.ClientSize = New System.Drawing.Size(1014, 99)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    End Sub

    ''' <summary>印刷する帳票（継承先で変える）</summary>
    Protected Overridable Function fnc帳票作成() As DataDynamics.ActiveReports.ActiveReport
        ' Called once per Shown, and each call builds a new report, which reads gdtb明細 as it is
        ' constructed.
        Return New RptSK5006Color_Out
    End Function

    ''' <summary>
    ''' 帳票を作って実行し、gintPrintType に従って 1 プレビュー（そこから印刷）、2 即印刷、3 PDF 書出し、
    ''' それから閉じる。印字連番（SEQ）は帳票が gobjCommDB.mintPrintSEQ_999 を読むたびに次の番号になる。
    ''' </summary>
    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim rpt As DataDynamics.ActiveReports.ActiveReport
        Dim strPrinter As String = ""

        Me.Text = gHeaderTitle
        '帳票のプログレスバーはこのフォームのフッダーパネルに出す
        gcntFP = Me.CntFP
        Me.Refresh()

        'プリンター（定義ファイルの指定、無ければ既定のプリンター）
        If gstrPrinterNm IsNot Nothing Then
            strPrinter = gstrPrinterNm.Trim
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        rpt = fnc帳票作成()
        ' Run fetches every row before the output step below.
        rpt.Run()
        Me.Cursor = System.Windows.Forms.Cursors.Default

        Select Case gintPrintType
            Case 1      '印刷（プレビュー）
                rpt.ShowPreview(Me, strPrinter)
            Case 2      '即印刷
                rpt.Print(strPrinter)
            Case 3      'PDF（保存ダイアログで選んだファイル）
                ' Any other gintPrintType value runs the report but outputs nothing before the
                ' form closes.
                rpt.ExportPdf(gobjCommDB.mstrCSV_Write_File_Name)
        End Select

        '呼出し元もモーダルのとき Close は閉じない (Mono) ので、DialogResult で閉じる
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
