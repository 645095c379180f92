' 代替: 共通部品 Frmプリント範囲 の店舗選択 (mFrm店舗選択)・部門選択 (mFrm部門選択) 画面の最小限の実装
Imports Npgsql

'パラメータ付き SQL の下請け
Friend Module modDB
    Friend Function fncSQL_Get(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataTable
        Dim dtb As New DataTable
        Using cmd As New NpgsqlCommand(strSQL, cnn)
            For intI As Integer = 0 To objPara.Length - 1
                cmd.Parameters.Add(New NpgsqlParameter("p" & intI, objPara(intI)))
            Next
            Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                dtb.Load(rdr)
            End Using
        End Using
        Return dtb
    End Function

    '一覧画面の体裁 (チェックリスト、決定・取消ボタン)
    Friend Sub sub選択画面(ByVal frm As Form, ByVal strTitle As String, ByVal clb() As CheckedListBox, ByVal strCap() As String)
        frm.Text = strTitle
        frm.StartPosition = FormStartPosition.CenterParent
        frm.FormBorderStyle = FormBorderStyle.FixedDialog
        frm.MaximizeBox = False : frm.MinimizeBox = False : frm.ShowInTaskbar = False
        frm.ClientSize = New Size(20 + 290 * clb.Length, 450)
        For intI As Integer = 0 To clb.Length - 1
            Dim lbl As New Label With {.Text = strCap(intI), .Location = New Point(10 + 290 * intI, 8), .AutoSize = True}
            clb(intI).SetBounds(10 + 290 * intI, 30, 280, 370)
            clb(intI).CheckOnClick = True
            frm.Controls.Add(lbl) : frm.Controls.Add(clb(intI))
        Next
        Dim btnOK As New Button With {.Text = "決定", .DialogResult = DialogResult.OK}
        Dim btnCnl As New Button With {.Text = "取消", .DialogResult = DialogResult.Cancel}
        btnOK.SetBounds(frm.ClientSize.Width - 200, 410, 90, 30)
        btnCnl.SetBounds(frm.ClientSize.Width - 100, 410, 90, 30)
        frm.Controls.Add(btnOK) : frm.Controls.Add(btnCnl)
        frm.AcceptButton = btnOK : frm.CancelButton = btnCnl
    End Sub
End Module

Namespace Frmプリント範囲

    '**********************************************************************
    '*　機能:　店舗グループ (tenpo_grup) と店舗 (tenpo) の選択
    '*　　　　 グループを選ぶとその店舗 (tenpo.grup) にチェックが付く
    '**********************************************************************
    Public Class mFrm店舗選択
        Inherits System.Windows.Forms.Form

        Public Structure udtGROUP_SET
            Public blnGSEL As Boolean           '選択
            Public intGroup As Integer          'グループCD
            Public strName As String
        End Structure
        Public Structure udtTENPO_SET
            Public blnTSEL As Boolean           '選択
            Public intCd As Integer             '店舗CD
            Public strName As String
            Public intGroup As Integer          'グループCD
        End Structure

        Public mudtGROUP_SET() As udtGROUP_SET = New udtGROUP_SET() {}
        Public mudtTENPO_SET() As udtTENPO_SET = New udtTENPO_SET() {}
        Public mintTenpo_Max As Integer             '店舗数

        Private WithEvents mclbGroup As New CheckedListBox
        Private mclbTenpo As New CheckedListBox
        Private mblnSet As Boolean

        Public Sub New()
            sub選択画面(Me, "店舗選択", {mclbGroup, mclbTenpo}, {"店舗グループ", "店舗"})
        End Sub

        'マスタ読込 (会社 intKaisya)
        Public Sub sub読込(ByVal cnn As NpgsqlConnection, ByVal intKaisya As Integer)
            Dim dtb As DataTable = fncSQL_Get(cnn, "SELECT grup, nm FROM tenpo_grup WHERE kaisya = @p0 ORDER BY grup", intKaisya)
            ReDim mudtGROUP_SET(dtb.Rows.Count - 1)
            For intI As Integer = 0 To dtb.Rows.Count - 1
                mudtGROUP_SET(intI).intGroup = CInt(dtb.Rows(intI)("grup"))
                mudtGROUP_SET(intI).strName = CStr(dtb.Rows(intI)("nm"))
            Next
            dtb = fncSQL_Get(cnn, "SELECT cd, nm, grup FROM tenpo WHERE kaisya = @p0 ORDER BY cd", intKaisya)
            ReDim mudtTENPO_SET(dtb.Rows.Count - 1)
            For intI As Integer = 0 To dtb.Rows.Count - 1
                mudtTENPO_SET(intI).intCd = CInt(dtb.Rows(intI)("cd"))
                mudtTENPO_SET(intI).strName = CStr(dtb.Rows(intI)("nm"))
                mudtTENPO_SET(intI).intGroup = CInt(dtb.Rows(intI)("grup"))
            Next
            mintTenpo_Max = mudtTENPO_SET.Length
        End Sub

        '選択を全て解除
        Public Sub sub選択解除()
            For intI As Integer = 0 To mudtGROUP_SET.Length - 1
                mudtGROUP_SET(intI).blnGSEL = False
            Next
            For intI As Integer = 0 To mudtTENPO_SET.Length - 1
                mudtTENPO_SET(intI).blnTSEL = False
            Next
        End Sub

        '選択名称 (選んだグループ名と、そのグループ外で選んだ店舗名をカンマ区切り)
        Public Function fnc選択名称() As String
            Dim lst As New List(Of String)
            Dim lstG As New List(Of Integer)
            For Each udt As udtGROUP_SET In mudtGROUP_SET
                If udt.blnGSEL Then lst.Add(udt.strName) : lstG.Add(udt.intGroup)
            Next
            For Each udt As udtTENPO_SET In mudtTENPO_SET
                If udt.blnTSEL And Not lstG.Contains(udt.intGroup) Then lst.Add(udt.strName)
            Next
            Return String.Join(",", lst)
        End Function

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Me.Visible Then Exit Sub
            mblnSet = True
            mclbGroup.Items.Clear() : mclbTenpo.Items.Clear()
            For Each udt As udtGROUP_SET In mudtGROUP_SET
                mclbGroup.Items.Add(Format$(udt.intGroup, "#0") & " " & udt.strName, udt.blnGSEL)
            Next
            For Each udt As udtTENPO_SET In mudtTENPO_SET
                mclbTenpo.Items.Add(Format$(udt.intCd, "#0") & " " & udt.strName, udt.blnTSEL)
            Next
            mblnSet = False
        End Sub

        'グループのチェックで所属店舗のチェックを合わせる
        Private Sub mclbGroup_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles mclbGroup.ItemCheck
            If mblnSet Then Exit Sub
            For intI As Integer = 0 To mudtTENPO_SET.Length - 1
                If mudtTENPO_SET(intI).intGroup = mudtGROUP_SET(e.Index).intGroup Then
                    mclbTenpo.SetItemChecked(intI, e.NewValue = CheckState.Checked)
                End If
            Next
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If Me.DialogResult = DialogResult.OK Then
                For intI As Integer = 0 To mudtGROUP_SET.Length - 1
                    mudtGROUP_SET(intI).blnGSEL = mclbGroup.GetItemChecked(intI)
                Next
                For intI As Integer = 0 To mudtTENPO_SET.Length - 1
                    mudtTENPO_SET(intI).blnTSEL = mclbTenpo.GetItemChecked(intI)
                Next
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

    '**********************************************************************
    '*　機能:　部門 (bumon) の選択
    '**********************************************************************
    Public Class mFrm部門選択
        Inherits System.Windows.Forms.Form

        Public Structure udtBUMON_SET
            Public blnBSEL As Boolean           '選択
            Public intCd As Integer             '部門CD
            Public strName As String
        End Structure

        Public mudtBUMON_SET() As udtBUMON_SET = New udtBUMON_SET() {}
        Public mintBumon_Max As Integer             '部門数

        Private mclbBumon As New CheckedListBox

        Public Sub New()
            sub選択画面(Me, "アイテム区分選択", {mclbBumon}, {"アイテム区分"})
        End Sub

        'マスタ読込 (会社 intKaisya)
        Public Sub sub読込(ByVal cnn As NpgsqlConnection, ByVal intKaisya As Integer)
            Dim dtb As DataTable = fncSQL_Get(cnn, "SELECT cd, nm FROM bumon WHERE kaisya = @p0 ORDER BY cd", intKaisya)
            ReDim mudtBUMON_SET(dtb.Rows.Count - 1)
            For intI As Integer = 0 To dtb.Rows.Count - 1
                mudtBUMON_SET(intI).intCd = CInt(dtb.Rows(intI)("cd"))
                mudtBUMON_SET(intI).strName = CStr(dtb.Rows(intI)("nm"))
            Next
            mintBumon_Max = mudtBUMON_SET.Length
        End Sub

        Public Sub sub選択解除()
            For intI As Integer = 0 To mudtBUMON_SET.Length - 1
                mudtBUMON_SET(intI).blnBSEL = False
            Next
        End Sub

        '選択名称 (カンマ区切り)
        Public Function fnc選択名称() As String
            Return String.Join(",", From udt In mudtBUMON_SET Where udt.blnBSEL Select udt.strName)
        End Function

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            If Not Me.Visible Then Exit Sub
            mclbBumon.Items.Clear()
            For Each udt As udtBUMON_SET In mudtBUMON_SET
                mclbBumon.Items.Add(Format$(udt.intCd, "#0") & " " & udt.strName, udt.blnBSEL)
            Next
        End Sub

        Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
            If Me.DialogResult = DialogResult.OK Then
                For intI As Integer = 0 To mudtBUMON_SET.Length - 1
                    mudtBUMON_SET(intI).blnBSEL = mclbBumon.GetItemChecked(intI)
                Next
            End If
            MyBase.OnFormClosing(e)
        End Sub
    End Class

End Namespace
