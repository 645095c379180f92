' 代替: GrapeCity.Win.ElTabelle の Template / TemplateData ほか小さな型 (外部製品の代わりに最小限を実装)
' 呼出し側 (src/*.vb, src/*.Designer.vb) が使うメンバーだけを持つ。
Imports System.ComponentModel
Imports System.Globalization

Namespace GrapeCity.Win.ElTabelle

    Public Enum MKeyAction
        [Stop] = 0
        NextCell = 1
        [Next] = 2
        DownCell = 3
        NextCellCurrentMRowNoWrap = 4
        EnterCell = 5
        Enter = 6
    End Enum

    Public Enum BorderLineStyle
        Thin = 0
        Solid = 1
        [Double] = 2
        Dotted = 3
        Hair = 4
        HairLine = 5
    End Enum

    Public Enum Borders
        None = 0
        All = 63
    End Enum

    Public Enum AlignHorizontal
        Left = 0
        Right = 1
        Center = 2
    End Enum

    Public Enum DirectionMode
        None = 0
        Horizontal = 1
        Vertical = 2
        Row = 3
    End Enum

    Public Enum SelectableArea
        Cells = 0
    End Enum

    ' 位置 (MRow, 列, 行)
    Public Class MPosition
        Public ReadOnly MRow As Integer
        Public ReadOnly Column As Integer
        Public ReadOnly Row As Integer
        Public Sub New(ByVal mrow As Integer, ByVal column As Integer, ByVal row As Integer)
            Me.MRow = mrow : Me.Column = column : Me.Row = row
        End Sub
    End Class

    ' 範囲 (列1, 行1, 列2, 行2)
    Public Class TRange
        Public ReadOnly Col1, Row1, Col2, Row2 As Integer
        Public Sub New(ByVal col1 As Integer, ByVal row1 As Integer, ByVal col2 As Integer, ByVal row2 As Integer)
            Me.Col1 = Math.Min(col1, col2) : Me.Col2 = Math.Max(col1, col2)
            Me.Row1 = Math.Min(row1, row2) : Me.Row2 = Math.Max(row1, row2)
        End Sub
        Public Function Contains(ByVal c As Integer, ByVal r As Integer) As Boolean
            Return c >= Col1 AndAlso c <= Col2 AndAlso r >= Row1 AndAlso r <= Row2
        End Function
        Public Function Intersects(ByVal o As TRange) As Boolean
            Return o.Col1 <= Col2 AndAlso o.Col2 >= Col1 AndAlso o.Row1 <= Row2 AndAlso o.Row2 >= Row1
        End Function
    End Class

    Public Class BorderLine
        Public ReadOnly Color As Color
        Public ReadOnly Style As BorderLineStyle
        Public Sub New(ByVal color As Color, ByVal style As BorderLineStyle)
            Me.Color = color : Me.Style = style
        End Sub
    End Class

    Public Class MClickEventArgs
        Inherits EventArgs
    End Class

    Public Class MCellValueChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Position As MPosition
        Public Sub New(ByVal pos As MPosition)
            Position = pos
        End Sub
    End Class

    Public Class MCellValueChangingEventArgs
        Inherits CancelEventArgs
        Public ReadOnly Position As MPosition
        Public Value As Object       ' 確定前の新しい値
        Public Sub New(ByVal pos As MPosition, ByVal value As Object)
            Position = pos : Me.Value = value
        End Sub
    End Class

    ' リソース (.resx) から読むテンプレート定義。文字列形式:
    '   [@行ヘッダーのDataField;]DataField[=見出し];DataField[=見出し];...   (表示順。区切りは ; か改行)
    <TypeConverter(GetType(TemplateDataConverter))>
    Public Class TemplateData
        Public ReadOnly Text As String
        Public Sub New(ByVal text As String)
            Me.Text = If(text, "")
        End Sub

        ' 文字列からテンプレートを作る (resx の列は表示専用: Enabled = False)
        Friend Function fncTemplate() As Template
            Dim tpl As New Template
            For Each strItem As String In Text.Split(New Char() {";"c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                strItem = strItem.Trim
                If strItem = "" Then Continue For
                If strItem.StartsWith("@") Then
                    tpl.RowHeaderField = strItem.Substring(1)
                    Continue For
                End If
                Dim intP As Integer = strItem.IndexOf("="c)
                Dim intC As Integer = tpl.Cells.MaxColumns
                tpl.Cells.MaxColumns = intC + 1
                tpl.Cells(intC, 0).DataField = If(intP < 0, strItem, strItem.Substring(0, intP))
                tpl.Cells(intC, 0).Enabled = False
                tpl.Cells(intC, 0).DisabledForeColor = SystemColors.ControlText
                tpl.ColumnHeaders(intC, 0).Caption = If(intP < 0, strItem, strItem.Substring(intP + 1))
            Next
            Return tpl
        End Function
    End Class

    Public Class TemplateDataConverter
        Inherits TypeConverter
        Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
        End Function
        Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
            If TypeOf value Is String Then Return New TemplateData(CStr(value))
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            Return destinationType Is GetType(String) OrElse MyBase.CanConvertTo(context, destinationType)
        End Function
        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is TemplateData Then Return CType(value, TemplateData).Text
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class

    ' テンプレート: 列数はセルと列ヘッダーで共通。ヘッダー行は指定された行まで自動で増える。
    Public Class Template
        Friend mintCols As Integer
        Friend mlstCells As New List(Of TCell)
        Friend mlstWidth As New List(Of Integer)
        Friend mdicHead As New Dictionary(Of Long, HeaderCell)
        Friend mlstMerge As New List(Of TRange)
        Friend mintHeadRows As Integer = 1
        Friend mintCornerWidth As Integer = 40
        Friend RowHeaderField As String = ""
        Friend Owner As MultiRowSheet

        Public ReadOnly Cells As TCells
        Public ReadOnly ColumnHeaders As ColumnHeaderCells
        Public ReadOnly CornerHeaders As CornerHeaderCells

        Public Sub New()
            Cells = New TCells(Me)
            ColumnHeaders = New ColumnHeaderCells(Me)
            CornerHeaders = New CornerHeaderCells(Me)
        End Sub

        Friend Property ColumnCount() As Integer
            Get
                Return mintCols
            End Get
            Set(ByVal value As Integer)
                If value < 0 Then value = 0
                While mlstCells.Count < value
                    mlstCells.Add(New TCell(Me))
                    mlstWidth.Add(80)
                End While
                If mlstCells.Count > value Then
                    mlstCells.RemoveRange(value, mlstCells.Count - value)
                    mlstWidth.RemoveRange(value, mlstWidth.Count - value)
                    For Each lngKey As Long In New List(Of Long)(mdicHead.Keys)
                        If CInt(lngKey >> 16) >= value Then mdicHead.Remove(lngKey)
                    Next
                    mlstMerge.RemoveAll(Function(m) m.Col2 >= value)
                End If
                mintCols = value
                subChanged()
            End Set
        End Property

        Friend Sub subEnsure(ByVal c As Integer, ByVal r As Integer)
            If c >= mintCols Then ColumnCount = c + 1
            If r >= mintHeadRows Then mintHeadRows = r + 1
        End Sub

        Friend Function fncHead(ByVal c As Integer, ByVal r As Integer) As HeaderCell
            subEnsure(c, r)
            Dim lngKey As Long = (CLng(c) << 16) Or r
            If Not mdicHead.ContainsKey(lngKey) Then mdicHead(lngKey) = New HeaderCell(Me, c, r)
            Return mdicHead(lngKey)
        End Function

        ' (c, r) を含む結合範囲 (なければ Nothing)
        Friend Function fncMerge(ByVal c As Integer, ByVal r As Integer) As TRange
            For Each m As TRange In mlstMerge
                If m.Contains(c, r) Then Return m
            Next
            Return Nothing
        End Function

        Friend Sub subChanged()
            If Owner IsNot Nothing Then Owner.subRefresh(True)
        End Sub
    End Class

    ' データセルと列ヘッダーが共有する列数
    Public MustInherit Class TColumns
        Protected ReadOnly mTpl As Template
        Friend Sub New(ByVal tpl As Template)
            mTpl = tpl
        End Sub
        Public Property MaxColumns() As Integer
            Get
                Return mTpl.ColumnCount
            End Get
            Set(ByVal value As Integer)
                mTpl.ColumnCount = value
            End Set
        End Property
    End Class

    Public Class TCells
        Inherits TColumns
        Friend Sub New(ByVal tpl As Template)
            MyBase.New(tpl)
        End Sub
        ''' <summary>
        ''' The row argument is ignored: each column has a single TCell, so every row index of a
        ''' column returns that same cell and its settings. In ElTabelle, a template cell is
        ''' addressed by both column and row.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal column As Integer, ByVal row As Integer) As TCell
            Get
                mTpl.subEnsure(column, 0)
                Return mTpl.mlstCells(column)
            End Get
        End Property
        ''' <summary>
        ''' The row bounds are ignored here too. The range holds one TCell per column between col1
        ''' and col2, whatever rows are passed.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal col1 As Integer, ByVal row1 As Integer, ByVal col2 As Integer, ByVal row2 As Integer) As TCellRange
            Get
                Dim lst As New List(Of TCell)
                For c As Integer = Math.Min(col1, col2) To Math.Max(col1, col2)
                    lst.Add(Item(c, 0))
                Next
                Return New TCellRange(lst)
            End Get
        End Property
    End Class

    ' データセル (列ごとに 1 つ)
    Public Class TCell
        Private ReadOnly mTpl As Template
        Public DataField As String = ""
        Public Enabled As Boolean = True
        Public DisabledForeColor As Color = SystemColors.GrayText
        Public Font As Font
        Public Editor As Editors.GridEditor
        Friend Border As BorderLine
        Friend Sub New(ByVal tpl As Template)
            mTpl = tpl
        End Sub
        ''' <summary>
        ''' Only Borders.None is told apart. Any other value of where stores the same single line
        ''' for the cell, with no record of which edges it applies to. In ElTabelle, the where flags
        ''' choose the edges that receive the line.
        ''' </summary>
        Public Sub SetBorder(ByVal line As BorderLine, ByVal where As Borders)
            Border = If(where = Borders.None, Nothing, line)
        End Sub
    End Class

    Public Class TCellRange
        Private ReadOnly mlst As List(Of TCell)
        Friend Sub New(ByVal lst As List(Of TCell))
            mlst = lst
        End Sub
        Public WriteOnly Property Font() As Font
            Set(ByVal value As Font)
                For Each c As TCell In mlst : c.Font = value : Next
            End Set
        End Property
        Public WriteOnly Property Editor() As Editors.GridEditor
            Set(ByVal value As Editors.GridEditor)
                For Each c As TCell In mlst : c.Editor = value : Next
            End Set
        End Property
        Public WriteOnly Property Enabled() As Boolean
            Set(ByVal value As Boolean)
                For Each c As TCell In mlst : c.Enabled = value : Next
            End Set
        End Property
        Public WriteOnly Property DisabledForeColor() As Color
            Set(ByVal value As Color)
                For Each c As TCell In mlst : c.DisabledForeColor = value : Next
            End Set
        End Property
        Public Sub SetBorder(ByVal line As BorderLine, ByVal where As Borders)
            For Each c As TCell In mlst : c.SetBorder(line, where) : Next
        End Sub
    End Class

    ' 列ヘッダー (テンプレートの列数を共有する)
    Public Class ColumnHeaderCells
        Inherits TColumns
        Friend Sub New(ByVal tpl As Template)
            MyBase.New(tpl)
        End Sub
        Default Public ReadOnly Property Item(ByVal column As Integer, ByVal row As Integer) As HeaderCell
            Get
                Return mTpl.fncHead(column, row)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal col1 As Integer, ByVal row1 As Integer, ByVal col2 As Integer, ByVal row2 As Integer) As HeaderRange
            Get
                Dim lst As New List(Of HeaderCell)
                For c As Integer = Math.Min(col1, col2) To Math.Max(col1, col2)
                    For r As Integer = Math.Min(row1, row2) To Math.Max(row1, row2)
                        lst.Add(mTpl.fncHead(c, r))
                    Next
                Next
                Return New HeaderRange(lst)
            End Get
        End Property
        Public Function Cells(ByVal column As Integer, ByVal row As Integer) As HeaderCell
            Return mTpl.fncHead(column, row)
        End Function
        ' 結合: 重なる既存の結合は新しい結合に置き換える
        Public Sub Merge(ByVal range As TRange)
            mTpl.subEnsure(range.Col2, range.Row2)
            mTpl.mlstMerge.RemoveAll(Function(m) m.Intersects(range))
            mTpl.mlstMerge.Add(range)
            mTpl.subChanged()
        End Sub
        Public Sub SetColumnWidth(ByVal column As Double, ByVal width As Double)
            mTpl.subEnsure(CInt(column), 0)
            mTpl.mlstWidth(CInt(column)) = Math.Max(0, CInt(width))
            mTpl.subChanged()
        End Sub
    End Class

    ' 列ヘッダーのセル。Caption と Value は同じ表示文字列。結合内では結合の先頭セルの文字列を返す。
    Public Class HeaderCell
        Private ReadOnly mTpl As Template
        Friend mstrText As String
        Public BackColor As Color = SystemColors.Control
        Public ForeColor As Color = SystemColors.ControlText
        Public Font As Font
        Public AlignHorizontal As AlignHorizontal = AlignHorizontal.Center
        Private ReadOnly mintCol, mintRow As Integer
        Friend Sub New(ByVal tpl As Template, ByVal c As Integer, ByVal r As Integer)
            mTpl = tpl : mintCol = c : mintRow = r
        End Sub
        Private Function fncShown() As String
            Dim m As TRange = mTpl.fncMerge(mintCol, mintRow)
            If m IsNot Nothing Then Return mTpl.fncHead(m.Col1, m.Row1).mstrText
            Return mstrText
        End Function
        Public Property Caption() As String
            Get
                Return fncShown()
            End Get
            Set(ByVal value As String)
                mstrText = value
                mTpl.subChanged()
            End Set
        End Property
        Public Property Value() As Object
            Get
                Return fncShown()
            End Get
            Set(ByVal value As Object)
                mstrText = If(value Is Nothing, Nothing, value.ToString)
                mTpl.subChanged()
            End Set
        End Property
    End Class

    Public Class HeaderRange
        Private ReadOnly mlst As List(Of HeaderCell)
        Friend Sub New(ByVal lst As List(Of HeaderCell))
            mlst = lst
        End Sub
        Public WriteOnly Property BackColor() As Color
            Set(ByVal value As Color)
                For Each h As HeaderCell In mlst : h.BackColor = value : Next
            End Set
        End Property
        Public WriteOnly Property ForeColor() As Color
            Set(ByVal value As Color)
                For Each h As HeaderCell In mlst : h.ForeColor = value : Next
            End Set
        End Property
        Public WriteOnly Property Font() As Font
            Set(ByVal value As Font)
                For Each h As HeaderCell In mlst : h.Font = value : Next
            End Set
        End Property
    End Class

    ' コーナー (行ヘッダーの列)
    Public Class CornerHeaderCells
        Private ReadOnly mTpl As Template
        Public MaxColumns As Integer = 1
        Friend Sub New(ByVal tpl As Template)
            mTpl = tpl
        End Sub
        ''' <summary>
        ''' The column argument is ignored. The whole corner shares one width in the template, so a
        ''' later call for any column replaces the earlier width.
        ''' </summary>
        Public Sub SetColumnWidth(ByVal column As Double, ByVal width As Double)
            mTpl.mintCornerWidth = Math.Max(0, CInt(width))
            mTpl.subChanged()
        End Sub
    End Class

End Namespace

Namespace GrapeCity.Win.ElTabelle.Editors
    ' セルの編集部品 (テキスト入力)。編集はシートのテキストボックスで行う。
    Public Class GridEditor
    End Class
End Namespace
