' 代替: 共通部品 mFrmMCalender (年月日選択のカレンダー画面) の最小限の実装
'**********************************************************************
'*　機能:　日付をクリック (または Enter) で選択して閉じる。Esc は取消
'*　　　　 mblnOutFlag = True のとき mdtmOutDate が選択日
'**********************************************************************
Public Class mFrmMCalender
    Inherits System.Windows.Forms.Form

    Public mclMCalender1 As New clsMCalender
    Public mblnOutFlag As Boolean
    Public mdtmOutDate As DateTime

    Public Sub New()
        Me.StartPosition = FormStartPosition.Manual
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.KeyPreview = True
        Me.Text = "年月日の選択"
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

'**********************************************************************
'*　機能:　月の日付を並べて選ぶカレンダー (Mono の MonthCalendar は日付を描かないため)
'*　　　　 FirstDayOfWeek・SelectionEnd・SelectionStart・DateSelected は MonthCalendar と同じ
'**********************************************************************
Public Class clsMCalender
    Inherits UserControl

    Public Event DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs)
    Private mdtmSel As Date = Today
    Private mdayFirst As Day = Day.Default
    Private ReadOnly mlbl年月 As New Label With {.TextAlign = ContentAlignment.MiddleCenter}
    Private ReadOnly mlbl曜日(6) As Label
    Private ReadOnly mbtn日(41) As Button

    Public Sub New()
        Dim btn前 As New Button With {.Text = "<", .Bounds = New Rectangle(0, 0, 32, 28)}
        Dim btn次 As New Button With {.Text = ">", .Bounds = New Rectangle(192, 0, 32, 28)}
        AddHandler btn前.Click, Sub() SelectionEnd = mdtmSel.AddMonths(-1)
        AddHandler btn次.Click, Sub() SelectionEnd = mdtmSel.AddMonths(1)
        mlbl年月.SetBounds(32, 0, 160, 28)
        Me.Controls.AddRange(New Control() {btn前, btn次, mlbl年月})
        For i As Integer = 0 To 6
            mlbl曜日(i) = New Label With {.Bounds = New Rectangle(i * 32, 28, 32, 20), .TextAlign = ContentAlignment.MiddleCenter}
            Me.Controls.Add(mlbl曜日(i))
        Next
        For i As Integer = 0 To 41
            mbtn日(i) = New Button With {.Bounds = New Rectangle((i Mod 7) * 32, 48 + (i \ 7) * 28, 32, 28), .FlatStyle = FlatStyle.Flat}
            AddHandler mbtn日(i).Click, Sub(sender As Object, e As EventArgs)
                                            mdtmSel = CDate(CType(sender, Button).Tag)
                                            RaiseEvent DateSelected(Me, New DateRangeEventArgs(mdtmSel, mdtmSel))
                                        End Sub
            Me.Controls.Add(mbtn日(i))
        Next
        Me.Size = New Size(224, 48 + 6 * 28)
        sub表示()
    End Sub

    Public Property FirstDayOfWeek() As Day
        Get
            Return mdayFirst
        End Get
        Set(ByVal value As Day)
            mdayFirst = value
            sub表示()
        End Set
    End Property

    Public Property SelectionEnd() As Date
        Get
            Return mdtmSel
        End Get
        Set(ByVal value As Date)
            ' Unlike MonthCalendar, where this sets only the end of a range and out-of-range dates
            ' throw, this replaces the single selected day and does no MinDate/MaxDate check.
            mdtmSel = value.Date
            sub表示()
        End Set
    End Property

    ''' <summary>
    ''' This is read-only here, unlike MonthCalendar's SelectionStart, which can be set.
    ''' </summary>
    Public ReadOnly Property SelectionStart() As Date
        Get
            Return mdtmSel
        End Get
    End Property

    '選択日の月を、週の開始曜日 (Day: 月=0 … 日=6、既定は日曜) から並べる
    Private Sub sub表示()
        ' Here Day.Default starts the week on Sunday, whereas MonthCalendar takes the first day of
        ' the week for Day.Default from the current culture.
        Dim int開始 As Integer = If(mdayFirst = Day.Default, 0, (CInt(mdayFirst) + 1) Mod 7)
        Dim dtm1日 As New Date(mdtmSel.Year, mdtmSel.Month, 1)
        Dim dtm As Date = dtm1日.AddDays(-((CInt(dtm1日.DayOfWeek) - int開始 + 7) Mod 7))
        mlbl年月.Text = mdtmSel.ToString("yyyy年M月")
        For i As Integer = 0 To 6
            mlbl曜日(i).Text = "日月火水木金土".Substring((int開始 + i) Mod 7, 1)
        Next
        For i As Integer = 0 To 41
            mbtn日(i).Text = dtm.Day.ToString
            mbtn日(i).Tag = dtm
            mbtn日(i).ForeColor = If(dtm.Month = mdtmSel.Month, SystemColors.ControlText, SystemColors.GrayText)
            mbtn日(i).BackColor = If(dtm = mdtmSel, SystemColors.Highlight, SystemColors.Window)
            dtm = dtm.AddDays(1)
        Next
    End Sub
End Class
