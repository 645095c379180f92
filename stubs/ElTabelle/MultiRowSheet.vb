' 代替: GrapeCity.Win.ElTabelle の MultiRowSheet (外部製品の代わりに最小限を実装)
' 列ヘッダー・行ヘッダー・DataTable の 1 行を 1 MRow として描き、DataTable と双方向に結び付く。
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace GrapeCity.Win.ElTabelle

    Public Class MultiRowSheet
        Inherits Control
        Implements ISupportInitialize

        Private mTpl As Template
        Private mData As TemplateData
        Private mdtb As DataTable
        Private mdtbStyle As DataTable             ' 行の色・行ヘッダーを記録したときの表と行数
        Private mintStyleRows As Integer = -1
        Private mblnRedraw As Boolean = True
        Private mintActRow, mintActCol As Integer
        Private mintTop, mintLeft As Integer       ' 先頭の MRow / 横スクロール (ピクセル)
        Private mintDownRow As Integer = -1, mintDownCol As Integer
        Private mintEditRow As Integer = -1, mintEditCol As Integer
        Private mblnLayout As Boolean
        Private mblnDirty As Boolean = True
        Private mintRowH As Integer
        Private maintHead(), maintCol() As Integer
        Friend ReadOnly mdicRow As New Dictionary(Of Integer, MRow)
        Friend ReadOnly mdicRowHead As New Dictionary(Of Integer, Object)
        Private ReadOnly mVs As New VScrollBar
        Private ReadOnly mHs As New HScrollBar
        Private ReadOnly mTxt As New TextBox

        Public MaxMRows As Integer = 1
        Public MRowColorPattern As Color()
        Public HighlightEditText As Boolean
        Public SelectableArea As SelectableArea
        Public ReadOnly RowHeaders As RowHeaderCells
        Public ReadOnly RowFooters As New RowFooterCells
        Public ReadOnly MRows As MRowCollection
        Public ReadOnly Shortcuts As New ShortcutCollection

        Public Event CellClick As EventHandler(Of MClickEventArgs)
        Public Event CellValueChanging As EventHandler(Of MCellValueChangingEventArgs)
        Public Event CellValueChanged As EventHandler(Of MCellValueChangedEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            RowHeaders = New RowHeaderCells(Me)
            MRows = New MRowCollection(Me)
            mTpl = New Template With {.Owner = Me}
            mVs.Visible = False : mHs.Visible = False : mTxt.Visible = False
            mTxt.BorderStyle = BorderStyle.None
            Controls.Add(mVs) : Controls.Add(mHs) : Controls.Add(mTxt)
            AddHandler mVs.ValueChanged, AddressOf subScroll
            AddHandler mHs.ValueChanged, AddressOf subScroll
            AddHandler mTxt.KeyDown, AddressOf subTxtKeyDown
            AddHandler mTxt.Leave, Sub() subEndEdit(True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            subRefresh(True)
        End Sub

#Region "プロパティ"
        ' resx のテンプレート定義。Nothing なら空のテンプレート
        Public Property Data() As TemplateData
            Get
                Return mData
            End Get
            Set(ByVal value As TemplateData)
                mData = value
                Template = If(value Is Nothing, New Template, value.fncTemplate())
            End Set
        End Property

        Public Property Template() As Template
            Get
                Return mTpl
            End Get
            Set(ByVal value As Template)
                subEndEdit(False)
                If value Is Nothing Then value = New Template
                If mTpl IsNot value Then mTpl.Owner = Nothing
                mTpl = value
                mTpl.Owner = Me
                mblnDirty = True
                If mintActCol >= mTpl.mintCols Then mintActCol = Math.Max(0, mTpl.mintCols - 1)
                subRefresh(True)
            End Set
        End Property

        Public ReadOnly Property ColumnHeaders() As ColumnHeaderCells
            Get
                Return mTpl.ColumnHeaders
            End Get
        End Property

        Public ReadOnly Property CornerHeaders() As CornerHeaderCells
            Get
                Return mTpl.CornerHeaders
            End Get
        End Property

        ' DataTable を結ぶ (Nothing で外す)。同じ表・同じ行数の再結合では行の色と行ヘッダーを残す
        Public Property DataSource() As Object
            Get
                Return mdtb
            End Get
            Set(ByVal value As Object)
                subEndEdit(False)
                If mdtb IsNot Nothing Then
                    RemoveHandler mdtb.RowChanged, AddressOf subRowChanged
                    RemoveHandler mdtb.RowDeleted, AddressOf subRowChanged
                    RemoveHandler mdtb.TableCleared, AddressOf subTableChanged
                    RemoveHandler mdtb.ColumnChanged, AddressOf subColumnChanged
                    RemoveHandler mdtb.Columns.CollectionChanged, AddressOf subColumnsChanged
                End If
                mdtb = TryCast(value, DataTable)
                If mdtb IsNot Nothing Then
                    If mdtb IsNot mdtbStyle OrElse mdtb.Rows.Count <> mintStyleRows Then
                        mdicRow.Clear()
                        mdicRowHead.Clear()
                    End If
                    mdtbStyle = mdtb
                    mintStyleRows = mdtb.Rows.Count
                    AddHandler mdtb.RowChanged, AddressOf subRowChanged
                    AddHandler mdtb.RowDeleted, AddressOf subRowChanged
                    AddHandler mdtb.TableCleared, AddressOf subTableChanged
                    AddHandler mdtb.ColumnChanged, AddressOf subColumnChanged
                    AddHandler mdtb.Columns.CollectionChanged, AddressOf subColumnsChanged
                End If
                If mintActRow >= RowCount Then mintActRow = Math.Max(0, RowCount - 1)
                subRefresh(True)
            End Set
        End Property

        Public Property Redraw() As Boolean
            Get
                Return mblnRedraw
            End Get
            Set(ByVal value As Boolean)
                mblnRedraw = value
                mblnDirty = True
                If value Then subRefresh(True)
            End Set
        End Property

        ' 位置の外 (行・列が無い) の指定は無視する
        Public Property ActivePosition() As MPosition
            Get
                Return New MPosition(mintActRow, mintActCol, 0)
            End Get
            Set(ByVal value As MPosition)
                If value Is Nothing OrElse value.MRow < 0 OrElse value.MRow >= RowCount OrElse value.Column < 0 OrElse value.Column >= mTpl.mintCols Then Return
                subMoveTo(value.MRow, value.Column)
            End Set
        End Property

        Public Property ActiveMRowIndex() As Integer
            Get
                Return mintActRow
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= RowCount Then Return
                subMoveTo(value, mintActCol)
            End Set
        End Property

        Friend ReadOnly Property RowCount() As Integer
            Get
                Return If(mdtb Is Nothing, MaxMRows, mdtb.Rows.Count)
            End Get
        End Property
#End Region

#Region "データの変化"
        Private Sub subRowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
            subRefresh(e.Action <> DataRowAction.Change)
        End Sub
        Private Sub subTableChanged(ByVal sender As Object, ByVal e As DataTableClearEventArgs)
            subRefresh(True)
        End Sub
        Private Sub subColumnChanged(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
            subRefresh(False)
        End Sub
        Private Sub subColumnsChanged(ByVal sender As Object, ByVal e As CollectionChangeEventArgs)
            subRefresh(False)
        End Sub

        Friend Sub subRefresh(ByVal blnLayout As Boolean)
            If blnLayout Then mblnDirty = True
            If Not mblnRedraw Then Return
            If blnLayout Then subLayout()
            Invalidate()
        End Sub
#End Region

#Region "配置"
        ' 行の高さ・ヘッダー行の上端・列の左端を測り直す (テンプレートが変わったとき)
        Private Sub subMeasure()
            If Not mblnDirty Then Return
            mblnDirty = False
            Dim intH As Integer = Font.Height
            For Each c As TCell In mTpl.mlstCells
                If c.Font IsNot Nothing Then intH = Math.Max(intH, c.Font.Height)
            Next
            mintRowH = intH + 6
            Dim aint(mTpl.mintHeadRows - 1) As Integer
            For i As Integer = 0 To aint.Length - 1 : aint(i) = Font.Height : Next
            For Each kv As KeyValuePair(Of Long, HeaderCell) In mTpl.mdicHead
                Dim intR As Integer = CInt(kv.Key And &HFFFF)
                If kv.Value.Font IsNot Nothing AndAlso intR < aint.Length Then aint(intR) = Math.Max(aint(intR), kv.Value.Font.Height)
            Next
            ReDim maintHead(aint.Length)
            For i As Integer = 0 To aint.Length - 1 : maintHead(i + 1) = maintHead(i) + aint(i) + 6 : Next
            ReDim maintCol(mTpl.mintCols)
            maintCol(0) = mTpl.mintCornerWidth
            For i As Integer = 0 To mTpl.mintCols - 1 : maintCol(i + 1) = maintCol(i) + mTpl.mlstWidth(i) : Next
        End Sub

        Private Function fncRowH() As Integer
            subMeasure()
            Return mintRowH
        End Function

        ' ヘッダー行 r の上端 (r = 行数なら全体の高さ)
        Private Function fncHeadTop(ByVal r As Integer) As Integer
            subMeasure()
            Return maintHead(Math.Min(r, maintHead.Length - 1))
        End Function

        ' 列 c の左端 (スクロール込み)
        Private Function fncColX(ByVal c As Integer) As Integer
            subMeasure()
            Return maintCol(Math.Min(c, maintCol.Length - 1)) - mintLeft
        End Function

        Private Function fncDataRect() As Rectangle
            Dim intH As Integer = fncHeadTop(mTpl.mintHeadRows)
            Return Rectangle.FromLTRB(mTpl.mintCornerWidth, intH, ClientSize.Width - If(mVs.Visible, mVs.Width, 0), ClientSize.Height - If(mHs.Visible, mHs.Height, 0))
        End Function

        Private Function fncVisRows() As Integer
            Return Math.Max(1, fncDataRect.Height \ fncRowH())
        End Function

        Private Sub subLayout()
            If mblnLayout Then Return
            mblnLayout = True
            Dim intTotW As Integer = fncColX(mTpl.mintCols) + mintLeft - mTpl.mintCornerWidth
            Dim intAvailW As Integer = ClientSize.Width - mTpl.mintCornerWidth
            Dim intAvailH As Integer = ClientSize.Height - fncHeadTop(mTpl.mintHeadRows)
            ' 横スクロールバーで行が隠れる低いシート (合計) には出さない (キー移動で横に送る)
            Dim blnH As Boolean = intTotW > intAvailW AndAlso intAvailH - mHs.Height >= fncRowH()
            If blnH Then intAvailH -= mHs.Height
            Dim blnV As Boolean = RowCount * fncRowH() > intAvailH
            If blnV Then
                intAvailW -= mVs.Width
                If Not blnH AndAlso intTotW > intAvailW AndAlso intAvailH - mHs.Height >= fncRowH() Then blnH = True : intAvailH -= mHs.Height
            End If
            Dim intVis As Integer = Math.Max(1, intAvailH \ fncRowH())
            mVs.Visible = blnV : mHs.Visible = blnH
            mVs.SetBounds(ClientSize.Width - mVs.Width, 0, mVs.Width, ClientSize.Height - If(blnH, mHs.Height, 0))
            mHs.SetBounds(0, ClientSize.Height - mHs.Height, ClientSize.Width - If(blnV, mVs.Width, 0), mHs.Height)
            mintTop = Math.Max(0, Math.Min(mintTop, RowCount - intVis))
            mintLeft = Math.Max(0, Math.Min(mintLeft, intTotW - Math.Max(0, intAvailW)))
            mVs.Value = 0 : mVs.Maximum = Math.Max(0, RowCount - 1) : mVs.LargeChange = intVis : mVs.Value = mintTop
            mHs.Value = 0 : mHs.Maximum = Math.Max(0, intTotW - 1) : mHs.LargeChange = Math.Max(1, intAvailW)
            mHs.SmallChange = 20 : mHs.Value = mintLeft
            mblnLayout = False
        End Sub

        Private Sub subScroll(ByVal sender As Object, ByVal e As EventArgs)
            If mblnLayout Then Return
            subEndEdit(True)
            mintTop = mVs.Value : mintLeft = mHs.Value
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            subRefresh(True)
        End Sub
#End Region

#Region "描画"
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(SystemColors.AppWorkspace)
            If Not mblnRedraw Then Return
            Dim intCols As Integer = mTpl.mintCols
            Dim intRowH As Integer = fncRowH()
            Dim rcData As Rectangle = fncDataRect()
            ' データセル
            g.SetClip(rcData)
            For r As Integer = mintTop To RowCount - 1
                Dim intY As Integer = rcData.Top + (r - mintTop) * intRowH
                If intY > rcData.Bottom Then Exit For
                Dim intX As Integer = fncColX(0)
                For c As Integer = 0 To intCols - 1
                    Dim intW As Integer = mTpl.mlstWidth(c)
                    If intX + intW >= rcData.Left AndAlso intX < rcData.Right Then subDrawCell(g, r, c, New Rectangle(intX, intY, intW, intRowH))
                    intX += intW
                Next
            Next
            ' 列ヘッダー (結合は先頭セルの書式と文字で描く)
            g.SetClip(Rectangle.FromLTRB(rcData.Left, 0, rcData.Right, rcData.Top))
            For r As Integer = 0 To mTpl.mintHeadRows - 1
                For c As Integer = 0 To intCols - 1
                    Dim m As TRange = mTpl.fncMerge(c, r)
                    If m IsNot Nothing AndAlso (m.Col1 <> c OrElse m.Row1 <> r) Then Continue For
                    Dim intC2 As Integer = If(m Is Nothing, c, Math.Min(m.Col2, intCols - 1))
                    Dim intR2 As Integer = If(m Is Nothing, r, Math.Min(m.Row2, mTpl.mintHeadRows - 1))
                    Dim rc As Rectangle = Rectangle.FromLTRB(fncColX(c), fncHeadTop(r), fncColX(intC2 + 1), fncHeadTop(intR2 + 1))
                    Dim h As HeaderCell = Nothing
                    mTpl.mdicHead.TryGetValue((CLng(c) << 16) Or r, h)
                    If h Is Nothing Then
                        subDrawHead(g, rc, "", SystemColors.Control, SystemColors.ControlText, Font, AlignHorizontal.Center)
                    Else
                        subDrawHead(g, rc, h.mstrText, h.BackColor, h.ForeColor, If(h.Font, Font), h.AlignHorizontal)
                    End If
                Next
            Next
            ' 行ヘッダー
            g.SetClip(Rectangle.FromLTRB(0, rcData.Top, rcData.Left, rcData.Bottom))
            For r As Integer = mintTop To RowCount - 1
                Dim intY As Integer = rcData.Top + (r - mintTop) * intRowH
                If intY > rcData.Bottom Then Exit For
                subDrawHead(g, New Rectangle(0, intY, rcData.Left, intRowH), fncRowHeadText(r), SystemColors.Control, SystemColors.ControlText, Font, AlignHorizontal.Center)
            Next
            g.ResetClip()
            subDrawHead(g, New Rectangle(0, 0, rcData.Left, rcData.Top), "", SystemColors.Control, SystemColors.ControlText, Font, AlignHorizontal.Center)
        End Sub

        Private Sub subDrawHead(ByVal g As Graphics, ByVal rc As Rectangle, ByVal strText As String, ByVal colBack As Color, ByVal colFore As Color, ByVal fnt As Font, ByVal align As AlignHorizontal)
            If rc.Width <= 0 OrElse rc.Height <= 0 Then Return
            Using br As New SolidBrush(colBack)
                g.FillRectangle(br, rc)
            End Using
            g.DrawRectangle(SystemPens.ControlDark, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
            subDrawText(g, strText, fnt, colFore, rc, If(align = AlignHorizontal.Right, StringAlignment.Far, If(align = AlignHorizontal.Left, StringAlignment.Near, StringAlignment.Center)))
        End Sub

        Private Sub subDrawText(ByVal g As Graphics, ByVal strText As String, ByVal fnt As Font, ByVal col As Color, ByVal rc As Rectangle, ByVal align As StringAlignment)
            If String.IsNullOrEmpty(strText) Then Return
            Using sf As New StringFormat(StringFormatFlags.NoWrap), br As New SolidBrush(col)
                sf.Alignment = align
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                rc.Inflate(-2, 0)
                g.DrawString(strText, fnt, br, rc, sf)
            End Using
        End Sub

        Private Sub subDrawCell(ByVal g As Graphics, ByVal r As Integer, ByVal c As Integer, ByVal rc As Rectangle)
            Dim cell As TCell = mTpl.mlstCells(c)
            Using br As New SolidBrush(fncRowBack(r))
                g.FillRectangle(br, rc)
            End Using
            Dim objV As Object = fncValue(r, c)
            Dim blnNum As Boolean = objV IsNot Nothing AndAlso TypeOf objV IsNot String AndAlso IsNumeric(objV)
            Dim strText As String = If(objV Is Nothing OrElse IsDBNull(objV), "", If(blnNum, Format(CDec(objV), "#,##0.##"), objV.ToString))
            Dim colFore As Color = If(cell.Enabled AndAlso fncRowEnabled(r), ForeColor, cell.DisabledForeColor)
            subDrawText(g, strText, If(cell.Font, Font), colFore, rc, If(blnNum, StringAlignment.Far, StringAlignment.Near))
            If cell.Border Is Nothing Then
                g.DrawRectangle(SystemPens.ControlLight, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
            Else
                Using pen As New Pen(cell.Border.Color)
                    Select Case cell.Border.Style
                        Case BorderLineStyle.Dotted, BorderLineStyle.Hair, BorderLineStyle.HairLine
                            pen.DashStyle = DashStyle.Dot
                    End Select
                    g.DrawRectangle(pen, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
                    If cell.Border.Style = BorderLineStyle.Double Then g.DrawRectangle(pen, rc.X + 2, rc.Y + 2, rc.Width - 5, rc.Height - 5)
                End Using
            End If
            If r = mintActRow AndAlso c = mintActCol Then
                Using pen As New Pen(SystemColors.Highlight, 2)
                    g.DrawRectangle(pen, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2)
                End Using
            End If
        End Sub

        ' セルの値 = 結んだ表の行 r の DataField 列 (列が無ければ Nothing)
        Private Function fncValue(ByVal r As Integer, ByVal c As Integer) As Object
            If mdtb Is Nothing OrElse r >= mdtb.Rows.Count Then Return Nothing
            Dim strField As String = mTpl.mlstCells(c).DataField
            If String.IsNullOrEmpty(strField) OrElse Not mdtb.Columns.Contains(strField) Then Return Nothing
            If mdtb.Rows(r).RowState = DataRowState.Deleted Then Return Nothing
            Return mdtb.Rows(r)(strField)
        End Function

        Private Function fncRowHeadText(ByVal r As Integer) As String
            Dim obj As Object = Nothing
            If mdicRowHead.TryGetValue(r, obj) AndAlso obj IsNot Nothing Then Return obj.ToString
            Dim strField As String = mTpl.RowHeaderField
            If mdtb Is Nothing OrElse r >= mdtb.Rows.Count OrElse strField = "" OrElse Not mdtb.Columns.Contains(strField) Then Return ""
            Return mdtb.Rows(r)(strField).ToString
        End Function

        Private Function fncRowBack(ByVal r As Integer) As Color
            Dim mr As MRow = Nothing
            If mdicRow.TryGetValue(r, mr) AndAlso Not mr.mcolBack.IsEmpty Then Return mr.mcolBack
            If MRowColorPattern IsNot Nothing AndAlso MRowColorPattern.Length > 0 Then Return MRowColorPattern(r Mod MRowColorPattern.Length)
            Return SystemColors.Window
        End Function

        Private Function fncRowEnabled(ByVal r As Integer) As Boolean
            Dim mr As MRow = Nothing
            Return Not (mdicRow.TryGetValue(r, mr) AndAlso Not mr.mblnEnabled)
        End Function
#End Region

#Region "マウス・キー・移動"
        Private Function fncHit(ByVal x As Integer, ByVal y As Integer, ByRef r As Integer, ByRef c As Integer) As Boolean
            Dim rcData As Rectangle = fncDataRect()
            If Not rcData.Contains(x, y) Then Return False
            r = mintTop + (y - rcData.Top) \ fncRowH()
            If r >= RowCount Then Return False
            For c = 0 To mTpl.mintCols - 1
                If x >= fncColX(c) AndAlso x < fncColX(c + 1) Then Return True
            Next
            Return False
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            Dim r, c As Integer
            mintDownRow = -1
            If e.Button <> MouseButtons.Left OrElse Not fncHit(e.X, e.Y, r, c) OrElse Not fncRowEnabled(r) Then Return
            If r = mintActRow AndAlso c = mintActCol AndAlso fncEditable(r, c) Then
                subBeginEdit(Nothing)
            Else
                subMoveTo(r, c)
            End If
            mintDownRow = r : mintDownCol = c
        End Sub

        ' 現在セルがクリックしたセルへ移ったあとで CellClick を起こす
        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim r, c As Integer
            If mintDownRow < 0 OrElse Not fncHit(e.X, e.Y, r, c) OrElse r <> mintDownRow OrElse c <> mintDownCol Then Return
            mintDownRow = -1
            RaiseEvent CellClick(Me, New MClickEventArgs)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Enter, Keys.PageUp, Keys.PageDown
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            Select Case e.KeyCode
                Case Keys.Up : subMoveRow(-1)
                Case Keys.Down : subMoveRow(1)
                Case Keys.PageUp : subMoveRow(-fncVisRows())
                Case Keys.PageDown : subMoveRow(fncVisRows())
                Case Keys.Left : If mintActCol > 0 Then subMoveTo(mintActRow, mintActCol - 1)
                Case Keys.Right : If mintActCol < mTpl.mintCols - 1 Then subMoveTo(mintActRow, mintActCol + 1)
                Case Keys.Enter : subEnterKey()
                Case Keys.F2 : If fncEditable(mintActRow, mintActCol) Then subBeginEdit(Nothing)
                Case Else : Return
            End Select
            e.Handled = True
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse Char.IsControl(e.KeyChar) OrElse Not fncEditable(mintActRow, mintActCol) Then Return
            subBeginEdit(e.KeyChar.ToString)
            e.Handled = True
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            subRefresh(True)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        ' Enter キー: Shortcuts に登録した動作 (無ければ次のセル)
        Private Sub subEnterKey()
            Dim act As MKeyAction = MKeyAction.NextCell
            Dim aact As MKeyAction() = Nothing
            If Shortcuts.mdic.TryGetValue(Keys.Enter, aact) AndAlso aact IsNot Nothing AndAlso aact.Length > 0 Then act = aact(0)
            Select Case act
                Case MKeyAction.Stop
                Case MKeyAction.DownCell
                    subMoveRow(1)
                Case MKeyAction.NextCellCurrentMRowNoWrap
                    If mintActCol < mTpl.mintCols - 1 Then subMoveTo(mintActRow, mintActCol + 1)
                Case MKeyAction.EnterCell, MKeyAction.Enter
                    If fncEditable(mintActRow, mintActCol) Then subBeginEdit(Nothing) Else subNextCell()
                Case Else
                    subNextCell()
            End Select
        End Sub

        Private Sub subNextCell()
            If mintActCol < mTpl.mintCols - 1 Then
                subMoveTo(mintActRow, mintActCol + 1)
            ElseIf mintActRow < RowCount - 1 Then
                subMoveTo(mintActRow + 1, 0)
            End If
        End Sub

        ' 使えない行は飛ばして上下に移る
        Private Sub subMoveRow(ByVal intStep As Integer)
            Dim r As Integer = Math.Max(0, Math.Min(RowCount - 1, mintActRow + intStep))
            Dim intDir As Integer = Math.Sign(intStep)
            While r >= 0 AndAlso r < RowCount AndAlso Not fncRowEnabled(r)
                r += intDir
            End While
            If r >= 0 AndAlso r < RowCount AndAlso r <> mintActRow Then subMoveTo(r, mintActCol)
        End Sub

        Private Sub subMoveTo(ByVal r As Integer, ByVal c As Integer)
            subEndEdit(True)
            mintActRow = r : mintActCol = c
            Dim intVis As Integer = fncVisRows()
            If r < mintTop Then mintTop = r
            If r >= mintTop + intVis Then mintTop = r - intVis + 1
            Dim rcData As Rectangle = fncDataRect()
            Dim intX As Integer = fncColX(c) + mintLeft - mTpl.mintCornerWidth
            Dim intW As Integer = If(c < mTpl.mintCols, mTpl.mlstWidth(c), 0)
            If intX < mintLeft Then mintLeft = intX
            If intX + intW > mintLeft + rcData.Width Then mintLeft = intX + intW - rcData.Width
            subRefresh(True)
        End Sub
#End Region

#Region "編集"
        Private Function fncEditable(ByVal r As Integer, ByVal c As Integer) As Boolean
            If mdtb Is Nothing OrElse r < 0 OrElse r >= mdtb.Rows.Count OrElse c < 0 OrElse c >= mTpl.mintCols Then Return False
            Dim cell As TCell = mTpl.mlstCells(c)
            Return cell.Enabled AndAlso fncRowEnabled(r) AndAlso cell.DataField <> "" AndAlso mdtb.Columns.Contains(cell.DataField)
        End Function

        Private Sub subBeginEdit(ByVal strFirst As String)
            subMoveTo(mintActRow, mintActCol)
            Dim rc As Rectangle = Rectangle.FromLTRB(fncColX(mintActCol), fncDataRect.Top + (mintActRow - mintTop) * fncRowH(), fncColX(mintActCol + 1), fncDataRect.Top + (mintActRow - mintTop + 1) * fncRowH())
            rc.Inflate(-2, -2)
            Dim objV As Object = fncValue(mintActRow, mintActCol)
            mTxt.Font = If(mTpl.mlstCells(mintActCol).Font, Font)
            mTxt.TextAlign = If(TypeOf objV Is String, HorizontalAlignment.Left, HorizontalAlignment.Right)
            mTxt.Bounds = rc
            mTxt.Text = If(strFirst, If(objV Is Nothing OrElse IsDBNull(objV), "", objV.ToString))
            mintEditRow = mintActRow : mintEditCol = mintActCol
            mTxt.Visible = True
            mTxt.Focus()
            If strFirst Is Nothing AndAlso HighlightEditText Then mTxt.SelectAll() Else mTxt.SelectionStart = mTxt.TextLength
        End Sub

        Private Sub subTxtKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            Select Case e.KeyCode
                Case Keys.Enter
                    e.SuppressKeyPress = True
                    subEndEdit(True) : Focus() : subEnterKey()
                Case Keys.Escape
                    e.SuppressKeyPress = True
                    subEndEdit(False) : Focus()
                Case Keys.Up, Keys.Down
                    e.SuppressKeyPress = True
                    subEndEdit(True) : Focus() : subMoveRow(If(e.KeyCode = Keys.Up, -1, 1))
            End Select
        End Sub

        ' 編集の確定: CellValueChanging (取消可) → 結んだ行へ書込み → CellValueChanged
        Private Sub subEndEdit(ByVal blnCommit As Boolean)
            If mintEditRow < 0 Then Return
            Dim r As Integer = mintEditRow, c As Integer = mintEditCol
            mintEditRow = -1
            Dim strText As String = mTxt.Text.Trim
            mTxt.Visible = False
            Invalidate()
            If Not blnCommit OrElse mdtb Is Nothing OrElse r >= mdtb.Rows.Count Then Return
            Dim col As DataColumn = mdtb.Columns(mTpl.mlstCells(c).DataField)
            If col Is Nothing Then Return
            Dim objNew As Object
            Try
                If col.DataType Is GetType(String) Then
                    objNew = strText
                Else
                    objNew = Convert.ChangeType(If(strText = "", "0", strText.Replace(",", "")), col.DataType)
                End If
            Catch ex As Exception
                Beep()
                Return
            End Try
            If Equals(mdtb.Rows(r)(col), objNew) Then Return
            Dim pos As New MPosition(r, c, 0)
            Dim ea As New MCellValueChangingEventArgs(pos, objNew)
            RaiseEvent CellValueChanging(Me, ea)
            If ea.Cancel Then Return
            mdtb.Rows(r)(col) = ea.Value
            RaiseEvent CellValueChanged(Me, New MCellValueChangedEventArgs(pos))
        End Sub
#End Region

    End Class

    ' 行 (MRow) ごとの背景色と使用可否。行番号で持ち、同じ表の再結合では残す
    Public Class MRow
        Private ReadOnly mOwner As MultiRowSheet
        Friend mcolBack As Color = Color.Empty
        Friend mblnEnabled As Boolean = True
        Friend Sub New(ByVal owner As MultiRowSheet)
            mOwner = owner
        End Sub
        Public Property BackColor() As Color
            Get
                Return mcolBack
            End Get
            Set(ByVal value As Color)
                mcolBack = value
                mOwner.subRefresh(False)
            End Set
        End Property
        Public Property Enabled() As Boolean
            Get
                Return mblnEnabled
            End Get
            Set(ByVal value As Boolean)
                mblnEnabled = value
                mOwner.subRefresh(False)
            End Set
        End Property
    End Class

    Public Class MRowCollection
        Private ReadOnly mOwner As MultiRowSheet
        Friend Sub New(ByVal owner As MultiRowSheet)
            mOwner = owner
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return mOwner.RowCount
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As MRow
            Get
                If Not mOwner.mdicRow.ContainsKey(index) Then mOwner.mdicRow(index) = New MRow(mOwner)
                Return mOwner.mdicRow(index)
            End Get
        End Property
    End Class

    Public Class RowHeaderCells
        Private ReadOnly mOwner As MultiRowSheet
        Public MaxMHeaders As Integer = 1
        Public AllowResize As DirectionMode
        Friend Sub New(ByVal owner As MultiRowSheet)
            mOwner = owner
        End Sub
        ''' <summary>
        ''' Only the MRow index is used here; the column and row arguments are ignored, so every
        ''' header cell of one MRow shares a single value and a single displayed text. The real
        ''' MultiRowSheet addresses each row-header cell by its column and row.
        ''' </summary>
        Public Function Cells(ByVal mrow As Integer, ByVal column As Integer, ByVal row As Integer) As RowHeaderCell
            Return New RowHeaderCell(mOwner, mrow)
        End Function
    End Class

    ' 行ヘッダーのセル (値は MRow ごとに保持)
    Public Class RowHeaderCell
        Private ReadOnly mOwner As MultiRowSheet
        Private ReadOnly mintRow As Integer
        Friend Sub New(ByVal owner As MultiRowSheet, ByVal mrow As Integer)
            mOwner = owner : mintRow = mrow
        End Sub
        Public Property Value() As Object
            Get
                Dim obj As Object = Nothing
                mOwner.mdicRowHead.TryGetValue(mintRow, obj)
                Return obj
            End Get
            Set(ByVal value As Object)
                mOwner.mdicRowHead(mintRow) = value
                mOwner.subRefresh(False)
            End Set
        End Property
    End Class

    Public Class RowFooterCells
        Public MaxMFooters As Integer = 1
    End Class

    Public Class ShortcutCollection
        Friend ReadOnly mdic As New Dictionary(Of Keys, MKeyAction())
        Public Sub Add(ByVal key As Keys, ByVal actions As MKeyAction())
            mdic(key) = actions
        End Sub
    End Class

End Namespace
