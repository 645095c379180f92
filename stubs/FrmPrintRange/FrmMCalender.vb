' 代替: 共通部品 mFrmMCalender (年月日選択のカレンダー画面) の最小限の実装
'**********************************************************************
'*　機能:　日付をクリック (または Enter) で選択して閉じる。Esc は取消
'*　　　　 mblnOutFlag = True のとき mdtmOutDate が選択日
'**********************************************************************
Public Class mFrmMCalender
    Inherits System.Windows.Forms.Form

    Public mclMCalender1 As New MonthCalendar
    Public mblnOutFlag As Boolean
    Public mdtmOutDate As DateTime

    Public Sub New()
        Me.StartPosition = FormStartPosition.Manual
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.KeyPreview = True
        Me.Text = "年月日の選択"
        mclMCalender1.MaxSelectionCount = 1
        mclMCalender1.Location = New Point(0, 0)
        Me.Controls.Add(mclMCalender1)
        Me.ClientSize = mclMCalender1.Size
        AddHandler mclMCalender1.DateSelected, Sub(sender As Object, e As DateRangeEventArgs) subOut(e.Start)
    End Sub

    Private Sub subOut(ByVal dtm As DateTime)
        mdtmOutDate = dtm
        mblnOutFlag = True
        Me.Close()
    End Sub

    Private Sub mFrmMCalender_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                subOut(mclMCalender1.SelectionStart)
            Case Keys.Escape
                mblnOutFlag = False
                Me.Close()
        End Select
    End Sub
End Class
