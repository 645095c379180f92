' 代替: 共通部品 FrmMs_Get (名称マスタ sname の参照画面) の最小限の実装
Imports Npgsql

Namespace FrmMs_Get

    '**********************************************************************
    '*　機能:　名称マスタ (会社 mintKaisya、大分類 mintMain) の一覧から選択
    '*　　　　 Enter/ダブルクリックで mintOutCd・mstrOutNm を返す。Esc は取消
    '**********************************************************************
    Public Class mFrmMs_Get
        Inherits System.Windows.Forms.Form

        Public mcnnMate As NpgsqlConnection
        Public mintKaisya As Integer
        Public mintMain As Integer                  '3 シーズン, 6 サイズ, 8 カラー
        Public mblnOutFlag As Boolean
        Public mintOutCd As Integer
        Public mstrOutNm As String = ""

        Private mlst As New ListBox
        Private mdtb As DataTable

        Public Sub New()
            Me.StartPosition = FormStartPosition.CenterParent
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False : Me.MinimizeBox = False : Me.ShowInTaskbar = False
            Me.KeyPreview = True
            Me.ClientSize = New Size(320, 400)
            mlst.Dock = DockStyle.Fill
            Me.Controls.Add(mlst)
            AddHandler mlst.DoubleClick, Sub() subOut()
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Me.Visible Then Exit Sub
            mblnOutFlag = False
            mlst.Items.Clear()
            mdtb = modDB.fncSQL_Get(mcnnMate, "SELECT cd, nm FROM sname WHERE kaisya = @p0 AND main = @p1 ORDER BY cd", mintKaisya, mintMain)
            For Each dr As DataRow In mdtb.Rows
                mlst.Items.Add(Format$(dr("cd"), "#0") & " : " & CStr(dr("nm")))
            Next
            If mlst.Items.Count > 0 Then mlst.SelectedIndex = 0
        End Sub

        Private Sub subOut()
            If mlst.SelectedIndex < 0 Then Exit Sub
            mintOutCd = CInt(mdtb.Rows(mlst.SelectedIndex)("cd"))
            mstrOutNm = CStr(mdtb.Rows(mlst.SelectedIndex)("nm"))
            mblnOutFlag = True
            Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub mFrmMs_Get_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True : subOut()
            ElseIf e.KeyCode = Keys.Escape Then
                Me.DialogResult = DialogResult.Cancel
            End If
        End Sub
    End Class

End Namespace
