Option Explicit On

'**********************************************************************
'*　FormName:　　　　　Frm移動先設定
'*　機能:　　　　　　　店間移動表の移動先設定
'*　　　　　　　　　　 移動元・カラー (サイズ) ごとに、同じグループの他店舗への
'*　　　　　　　　　　 移動数を入力し、gdtb移動 へ書き戻す
'*　備考:　　　　　　　gdtb移動 の列は呼び出し元が作る
'*　　　　　　　　　　 (移動元, 移動先, カラー, サイズ, 移動入, 変更前, 移動連番)
'**********************************************************************
Public Class Frm移動先設定
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows.Find is called with four values (source, destination, color, size), so the caller must
    ''' give this table a primary key on those four columns in that order. Rows.Add in btnOK_Click
    ''' relies on the column order listed in the header.
    ''' </summary>
    Public gdtb移動 As New DataTable
    ''' <summary>
    ''' The color and size codes form the last two key parts. The caller sets them before
    ''' ShowDialog.
    ''' </summary>
    Public gintColor As Integer
    Public gintSize As Integer
    ''' <summary>
    ''' Reset to False on every ShowDialog and set to True only by the confirm button, so the caller
    ''' reads this to tell a confirm from a close.
    ''' </summary>
    Public gblnRet As Boolean
    ''' <summary>
    ''' Needs the columns 店舗CD, 店舗名 and ｸﾞﾙｰﾌﾟ.
    ''' </summary>
    Public Property pmdtb店舗 As DataTable

    ''' <summary>
    ''' The caller fills in the source store code before ShowDialog. It is the first key part for
    ''' every lookup.
    ''' </summary>
    Public txt移動元店舗 As New TextBox
    Public lbl移動元店舗名 As New Label
    Public txt移動元在庫 As New TextBox
    Public lblカラー As New Label
    Public lblサイズ As New Label
    Public WithEvents dgv移動先店舗 As New DataGridView
    Public txt移動先合計 As New TextBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Me.Text = "移動先設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(420, 460)

        subラベル("移動元店舗", 12, 15)
        txt移動元店舗.SetBounds(100, 12, 60, 20)
        lbl移動元店舗名.SetBounds(170, 15, 240, 20)
        subラベル("カラー", 12, 42)
        lblカラー.SetBounds(100, 42, 150, 20)
        subラベル("サイズ", 260, 42)
        lblサイズ.SetBounds(345, 42, 65, 20)
        subラベル("移動元在庫", 12, 69)
        txt移動元在庫.SetBounds(100, 66, 60, 20)
        For Each txt As TextBox In New TextBox() {txt移動元店舗, txt移動元在庫, txt移動先合計}
            txt.ReadOnly = True
            txt.TabStop = False
            txt.TextAlign = HorizontalAlignment.Right
        Next

        With dgv移動先店舗
            .SetBounds(12, 96, 396, 280)
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .Columns.Add("店舗CD", "店舗")
            .Columns.Add("店舗名", "店舗名")
            .Columns.Add("移動数", "移動数")
            .Columns(0).Width = 60
            .Columns(1).Width = 230
            .Columns(2).Width = 80
            ' Only the quantity column (index 2) stays editable.
            .Columns(0).ReadOnly = True
            .Columns(1).ReadOnly = True
            .Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End With

        subラベル("移動先合計", 12, 389)
        txt移動先合計.SetBounds(100, 386, 60, 20)
        btnOK.Text = "確定"
        btnOK.SetBounds(228, 420, 85, 28)
        btnCancel.Text = "取消"
        btnCancel.SetBounds(323, 420, 85, 28)
        ' Lets the cancel button close the form even while a quantity cell holds an invalid entry.
        btnCancel.CausesValidation = False
        Me.Controls.AddRange(New Control() {txt移動元店舗, lbl移動元店舗名, txt移動元在庫, lblカラー, lblサイズ, dgv移動先店舗, txt移動先合計, btnOK, btnCancel})
        Me.CancelButton = btnCancel
    End Sub

    Private Sub subラベル(ByVal strText As String, ByVal intX As Integer, ByVal intY As Integer)
        Dim lbl As New Label
        lbl.Text = strText
        lbl.SetBounds(intX, intY, 85, 20)
        Me.Controls.Add(lbl)
    End Sub

    '表示の度に、移動元と同じグループの他店舗を設定済みの移動数とともに並べる
    Public Shadows Function ShowDialog() As DialogResult
        Dim dr店舗 As DataRow
        Dim dr移動 As DataRow
        Dim strGroup As String = Nothing

        gblnRet = False
        dgv移動先店舗.Rows.Clear()
        For Each dr店舗 In pmdtb店舗.Rows
            ' The last row with a matching code sets the group. If no row matches, strGroup stays
            ' Nothing.
            If dr店舗("店舗CD").ToString = txt移動元店舗.Text Then strGroup = dr店舗("ｸﾞﾙｰﾌﾟ").ToString
        Next
        For Each dr店舗 In pmdtb店舗.Rows
            ' When the source store's group is unknown, every other store is listed. For example,
            ' with source 01 in group A and stores 02 (A) and 03 (B), only 02 appears.
            If dr店舗("店舗CD").ToString <> txt移動元店舗.Text And (strGroup Is Nothing Or dr店舗("ｸﾞﾙｰﾌﾟ").ToString = strGroup) Then
                dr移動 = gdtb移動.Rows.Find(New Object() {txt移動元店舗.Text, dr店舗("店舗CD"), gintColor, gintSize})
                If dr移動 Is Nothing Then
                    ' Stores with no existing movement row start at 0.
                    dgv移動先店舗.Rows.Add(dr店舗("店舗CD"), dr店舗("店舗名"), 0)
                Else
                    dgv移動先店舗.Rows.Add(dr店舗("店舗CD"), dr店舗("店舗名"), dr移動("移動入"))
                End If
            End If
        Next
        sub合計計算()
        ' Because this method shadows ShowDialog, the list is only built when the call is made
        ' through a Frm移動先設定 reference.
        Return MyBase.ShowDialog()
    End Function

    '移動数の合計 (入力中のセルは入力中の文字で数える)
    Private Sub sub合計計算()
        Dim decTotal As Decimal = 0
        Dim strValue As String
        For Each row As DataGridViewRow In dgv移動先店舗.Rows
            strValue = Convert.ToString(row.Cells(2).Value)
            ' A cell being edited has no committed Value yet, so its typed text is counted
            ' instead. For example, committed 3 plus "12" being typed gives a total of 15.
            If dgv移動先店舗.IsCurrentCellInEditMode AndAlso dgv移動先店舗.CurrentCell.RowIndex = row.Index Then
                strValue = dgv移動先店舗.EditingControl.Text
            End If
            ' Text that is not numeric is skipped. The "#0" format rounds any fraction typed
            ' mid-edit.
            If IsNumeric(strValue) Then decTotal += CDec(strValue)
        Next
        txt移動先合計.Text = Format(decTotal, "#0")
    End Sub

    Private Sub dgv移動先店舗_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgv移動先店舗.EditingControlShowing
        ' The grid reuses its editing controls, so the handler is removed before it is added to
        ' keep it attached only once.
        RemoveHandler e.Control.TextChanged, AddressOf subEdit_TextChanged
        AddHandler e.Control.TextChanged, AddressOf subEdit_TextChanged
    End Sub

    Private Sub subEdit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        sub合計計算()
    End Sub

    Private Sub dgv移動先店舗_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgv移動先店舗.CellValueChanged
        sub合計計算()
    End Sub

    '移動数は 0 以上の整数 (空白は 0)
    Private Sub dgv移動先店舗_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles dgv移動先店舗.CellValidating
        Dim intQty As Integer
        ' Blank entries pass and are later read as 0.
        If e.ColumnIndex <> 2 Or Trim(CStr(e.FormattedValue)) = "" Then Exit Sub
        ' Entries such as "-1" or "1.5" are rejected, and the cancel keeps focus in the cell.
        If Not Integer.TryParse(CStr(e.FormattedValue), intQty) OrElse intQty < 0 Then e.Cancel = True
    End Sub

    '確定: 入力した移動数を gdtb移動 へ書き戻す (0 にした行も残す)
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim dr移動 As DataRow
        Dim intQty As Integer

        ' Commits the cell being edited. If validation fails, nothing is written.
        If Not dgv移動先店舗.EndEdit() Then Exit Sub
        For Each row As DataGridViewRow In dgv移動先店舗.Rows
            ' Val turns a blank cell into 0.
            intQty = CInt(Val(Convert.ToString(row.Cells(2).Value)))
            dr移動 = gdtb移動.Rows.Find(New Object() {txt移動元店舗.Text, row.Cells(0).Value, gintColor, gintSize})
            If dr移動 IsNot Nothing Then
                ' Existing rows are updated even to 0, so they are kept.
                dr移動("移動入") = intQty
            ElseIf intQty <> 0 Then
                ' New rows are added only for non-zero quantities, with 変更前 and 移動連番 set to 0.
                gdtb移動.Rows.Add(txt移動元店舗.Text, row.Cells(0).Value, gintColor, gintSize, intQty, 0, 0)
            End If
        Next
        sub合計計算()
        gblnRet = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing leaves gdtb移動 untouched.
        gblnRet = False
        Me.Close()
    End Sub

End Class
