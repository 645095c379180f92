' 代替: 共通部品 cntFkeyPanel.cntFkeyPanel (ファンクションキーパネル) の最小限の実装
Namespace cntFkeyPanel

    '**********************************************************************
    '*　機能:　F1～F12 のキーボタン (Shift 面 13～24)、メッセージ行、進捗バー
    '**********************************************************************
    Public Class cntFkeyPanel
        Inherits System.Windows.Forms.UserControl

        Public Event cntFkey_Down(ByVal e As Integer)

        '添字 0～24 (1～12 通常面, 13～24 Shift 面)
        Public mcntFPintF_FUNC(24) As Boolean           'キー有効
        Public mcntFPstrL_NAME(24) As String            'ラベル ("F1")
        Public mcntFPstrB_NAME(24) As String            '名称 ("終了")
        Public mcntFPcolBColor(24) As Color             '背景色
        Public mcntFPcolFColor(24) As Color             '文字色
        Public mcntFPstrMsg As String = ""              'メッセージ
        Public mcntFPintPbar(1) As Integer              '進捗 (0 最大値, 1 現在値)

        Private mlblMsg As New Label
        Private mpbr As New ProgressBar
        Private mbtn(12) As FkeyButton
        Private mintMen As Integer                      '表示中の面 (0 通常, 12 Shift)

        'クリックでフォーカスを奪わないボタン
        Private Class FkeyButton
            Inherits Button
            Public Sub New()
                SetStyle(ControlStyles.Selectable, False)
            End Sub
        End Class

        Public Sub New()
            Me.Size = New Size(1014, 99)
            mlblMsg.SetBounds(2, 0, 1010, 44)                  'メッセージは 2 行まで
            mlblMsg.ForeColor = Color.Red
            mlblMsg.Font = New Font(Me.Font.FontFamily, 10, FontStyle.Bold)
            mpbr.SetBounds(2, 45, 1010, 5)
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbr)
            For intI As Integer = 1 To 12
                mbtn(intI) = New FkeyButton
                mbtn(intI).SetBounds(2 + (intI - 1) * 84, 51, 82, 46)
                mbtn(intI).Tag = intI
                AddHandler mbtn(intI).Click, AddressOf subBtn_Click
                Me.Controls.Add(mbtn(intI))
            Next
            mcntFP_Init()
        End Sub

        '全キー初期化
        Public Sub mcntFP_Init()
            For intI As Integer = 0 To 24
                mcntFPintF_FUNC(intI) = False
                mcntFPstrL_NAME(intI) = ""
                mcntFPstrB_NAME(intI) = ""
                mcntFPcolBColor(intI) = SystemColors.Control
                mcntFPcolFColor(intI) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
            mcntFPintPbar(0) = 0 : mcntFPintPbar(1) = 0
            cntsubFP_Disp(1) : cntsubFP_Disp(5) : cntsubFP_Disp(6)
        End Sub

        '表示 1:キー 2:Shift キー 5:メッセージ 6:進捗バー
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1, 2
                    mintMen = If(intMode = 2, 12, 0)
                    For intI As Integer = 1 To 12
                        Dim intK As Integer = intI + mintMen
                        With mbtn(intI)
                            .Text = mcntFPstrL_NAME(intK) & vbCrLf & mcntFPstrB_NAME(intK)
                            .BackColor = mcntFPcolBColor(intK)
                            .ForeColor = mcntFPcolFColor(intK)
                            .Enabled = mcntFPintF_FUNC(intK)
                        End With
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                    mlblMsg.Update()
                Case 6
                    mpbr.Maximum = Math.Max(mcntFPintPbar(0), 1)
                    mpbr.Value = Math.Max(0, Math.Min(mcntFPintPbar(1), mpbr.Maximum))
                    mpbr.Update()
            End Select
        End Sub

        'キー番号 (1～24) が有効なら cntFkey_Down。Shift 面表示中の 1～12 は 13～24
        Public Sub cntFkey_Down_Chk(ByVal intKey As Integer)
            If intKey <= 12 Then intKey += mintMen
            If intKey >= 1 And intKey <= 24 AndAlso mcntFPintF_FUNC(intKey) Then
                RaiseEvent cntFkey_Down(intKey)
            End If
        End Sub

        Private Sub subBtn_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent cntFkey_Down(CInt(CType(sender, Button).Tag) + mintMen)
        End Sub
    End Class

End Namespace
