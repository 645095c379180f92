' 代替: DataDynamics.ActiveReports の ActiveReport (外部製品の代わりに最小限を実装)
' レイアウト(.rpx)を読み込み、イベントを順に起こしてページを組み、System.Drawing で描画する。
' 描画したページはプレビュー・印刷・PDF 出力ができる。
Imports System.Collections.ObjectModel
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.IO
Imports System.Xml

Namespace DataDynamics.ActiveReports

    ''' <summary>レポート本体 (帳票クラスはこれを継承する)</summary>
    Public Class ActiveReport

        ''' <summary>FetchData の引数 (EOF = True でデータ終了)</summary>
        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean = True
        End Class

        ''' <summary>
        ''' Only DataInitialize and FetchData are raised in this stub, unlike ActiveReports, whose
        ''' report also raises events such as ReportStart, ReportEnd, NoData, PageStart and PageEnd.
        ''' </summary>
        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Document

        Private mblnRun As Boolean                  '実行済み
        Private mpgNow As Page                      '組み立て中のページ
        Private msngY As Single                     'ページ内の次の位置(mm)

#Region "レイアウト読込"

        ''' <summary>帳票のアセンブリに埋め込んだレイアウトを読み込む</summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strName As String)
            Dim xdoc As New XmlDocument
            Using st As Stream = typ.Assembly.GetManifestResourceStream(strName)
                If st Is Nothing Then Throw New ArgumentException("レイアウトがありません: " & strName)
                xdoc.Load(st)
            End Using
            Dim xr As XmlElement = xdoc.DocumentElement
            Document.Width = fncNum(xr, "width", 297)
            Document.Height = fncNum(xr, "height", 210)
            Document.Margin = fncNum(xr, "margin", 10)
            Sections.Clear()
            For Each xs As XmlElement In xr.SelectNodes("Section")
                Dim sec As Section
                Select Case xs.GetAttribute("type")
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader" : sec = New GroupHeader
                    Case "GroupFooter" : sec = New GroupFooter
                    Case "PageFooter" : sec = New PageFooter
                    ' A section type other than the four listed becomes a Detail in this stub,
                    ' unlike ActiveReports, which also has ReportHeader and ReportFooter sections.
                    Case Else : sec = New Detail
                End Select
                sec.Name = xs.GetAttribute("name")
                sec.Height = fncNum(xs, "height", 0)
                sec.mrpt = Me
                For Each xc As XmlElement In xs.SelectNodes("*")
                    Dim ctl As ReportControl
                    Select Case xc.Name
                        Case "Label" : ctl = New Label
                        Case "TextBox" : ctl = New TextBox
                        Case "Line" : ctl = New Line
                        ' Only Label, TextBox and Line elements are read, and any other element
                        ' throws, unlike ActiveReports, which also offers controls such as
                        ' Picture, Shape, CheckBox and SubReport.
                        Case Else : Throw New ArgumentException("不明なコントロール: " & xc.Name)
                    End Select
                    ctl.subLoad(xc)
                    sec.Controls.Add(ctl)
                Next
                Sections.Add(sec)
            Next
        End Sub

        ''' <summary>数値属性 (無ければ既定値)</summary>
        Friend Shared Function fncNum(ByVal x As XmlElement, ByVal strAttr As String, ByVal sngDef As Single) As Single
            Dim s As String = x.GetAttribute(strAttr)
            If s = "" Then Return sngDef
            Return Single.Parse(s, CultureInfo.InvariantCulture)
        End Function

#End Region

#Region "実行 (ページ組み立て)"

        ''' <summary>レポートを実行してページを組み立てる</summary>
        Public Sub Run()
            Document.Pages.Clear()
            Document.Bookmarks.Clear()
            mpgNow = Nothing
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Dim blnFirst As Boolean = True
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                ' The first GroupHeader is placed once, before the first record, and the first
                ' GroupFooter once, after the last record. Group keys are ignored, unlike
                ' ActiveReports, which starts a new group each time the value of the header's
                ' DataField changes.
                If blnFirst Then subPlace(fncSection(Of GroupHeader)())
                blnFirst = False
                subPlace(fncSection(Of Detail)())
            Loop
            If mpgNow Is Nothing Then subNewPage()
            If Not blnFirst Then subPlace(fncSection(Of GroupFooter)())
            subPageFooter()
            mblnRun = True
        End Sub

        Private Function fncSection(Of T As Section)() As Section
            Return Sections.OfType(Of T)().FirstOrDefault()
        End Function

        ''' <summary>本文の下端 (ページフッターの上, mm)</summary>
        Private Function fncBottom() As Single
            Dim secPF As Section = fncSection(Of PageFooter)()
            Return Document.Height - Document.Margin * 2 - If(secPF Is Nothing, 0, secPF.Height)
        End Function

        ''' <summary>セクションを連結・Format してページに置く (入らなければ改ページ)</summary>
        Private Sub subPlace(ByVal sec As Section)
            If sec Is Nothing Then Exit Sub
            sec.subBind(Fields)
            sec.subFormat()
            If Not sec.Visible Then Exit Sub
            If mpgNow Is Nothing OrElse msngY + sec.Height > fncBottom() Then subNewPage()
            mpgNow.Sections.Add(sec.fncSnapshot(msngY))
            ' Each section advances the page by its fixed layout Height, whatever its text holds.
            ' ActiveReports sections can instead grow or shrink with their content through CanGrow
            ' and CanShrink, which this stub lacks.
            msngY += sec.Height
        End Sub

        ''' <summary>改ページ (前ページのフッター、新ページのヘッダー)</summary>
        Private Sub subNewPage()
            If mpgNow IsNot Nothing Then subPageFooter()
            mpgNow = New Page
            Document.Pages.Add(mpgNow)
            msngY = 0
            Dim secPH As Section = fncSection(Of PageHeader)()
            If secPH Is Nothing Then Exit Sub
            secPH.subBind(Fields)
            secPH.subFormat()
            If Not secPH.Visible Then Exit Sub
            mpgNow.Sections.Add(secPH.fncSnapshot(0))
            msngY = secPH.Height
        End Sub

        Private Sub subPageFooter()
            Dim secPF As Section = fncSection(Of PageFooter)()
            If secPF Is Nothing Then Exit Sub
            secPF.subBind(Fields)
            secPF.subFormat()
            If secPF.Visible Then mpgNow.Sections.Add(secPF.fncSnapshot(fncBottom()))
        End Sub

#End Region

#Region "出力 (プレビュー・印刷・PDF)"

        ''' <summary>プレビュー画面を表示する (印刷ボタンは strPrinter へ、空なら既定のプリンター)</summary>
        Public Sub ShowPreview(Optional ByVal owner As IWin32Window = Nothing, Optional ByVal strPrinter As String = "")
            If Not mblnRun Then Run()
            Using frm As New FrmPreview(Me, strPrinter)
                frm.ShowDialog(owner)
            End Using
        End Sub

        ''' <summary>プリンターへ印刷する (strPrinter が空なら既定のプリンター)</summary>
        Public Sub Print(Optional ByVal strPrinter As String = "")
            If Not mblnRun Then Run()
            Using pd As New PrintDocument
                If strPrinter <> "" Then pd.PrinterSettings.PrinterName = strPrinter
                pd.DocumentName = Me.GetType.Name
                pd.PrintController = New StandardPrintController
                For Each ps As PaperSize In pd.PrinterSettings.PaperSizes
                    ' A4 is chosen whenever the printer lists it, whatever the layout's width and
                    ' height are. ActiveReports instead takes the paper from the report's
                    ' PageSettings, which this stub does not have.
                    If ps.Kind = PaperKind.A4 Then pd.DefaultPageSettings.PaperSize = ps : Exit For
                Next
                Dim intPage As Integer = 0
                AddHandler pd.PrintPage,
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Using bmp As Bitmap = Document.fncRender(intPage, 200)
                            '横長の帳票は縦置きの用紙へ左に回して描く (Mono は横向き指定で二重に回すため用紙は縦のまま)
                            If (Document.Width > Document.Height) <> (e.PageBounds.Width > e.PageBounds.Height) Then
                                bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                            End If
                            e.Graphics.DrawImage(bmp, -e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY,
                                                 e.PageBounds.Width, e.PageBounds.Height)
                        End Using
                        intPage += 1
                        e.HasMorePages = intPage < Document.Pages.Count
                    End Sub
                pd.Print()
            End Using
        End Sub

        ''' <summary>PDF ファイルに書き出す (ページ画像を 1 ページずつ貼る)</summary>
        Public Sub ExportPdf(ByVal strPath As String)
            If Not mblnRun Then Run()
            Using pdf As New PdfSharp.Pdf.PdfDocument
                For i As Integer = 0 To Document.Pages.Count - 1
                    Dim pg As PdfSharp.Pdf.PdfPage = pdf.AddPage()
                    pg.Width = PdfSharp.Drawing.XUnit.FromMillimeter(Document.Width)
                    pg.Height = PdfSharp.Drawing.XUnit.FromMillimeter(Document.Height)
                    Using bmp As Bitmap = Document.fncRender(i, 200), ms As New MemoryStream
                        bmp.Save(ms, ImageFormat.Png)
                        ms.Position = 0
                        Using xi As PdfSharp.Drawing.XImage = PdfSharp.Drawing.XImage.FromStream(ms),
                              gfx As PdfSharp.Drawing.XGraphics = PdfSharp.Drawing.XGraphics.FromPdfPage(pg)
                            gfx.DrawImage(xi, 0, 0, pg.Width.Point, pg.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(strPath)
            End Using
        End Sub

#End Region

    End Class

    ''' <summary>フィールド (Value に値)</summary>
    Public Class Field
        Public Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>フィールド一覧 (名前で引く)</summary>
    Public Class FieldCollection
        Private mdic As New Dictionary(Of String, Field)
        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field With {.Name = strName}
        End Sub
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
        Public Function Contains(ByVal strName As String) As Boolean
            Return mdic.ContainsKey(strName)
        End Function
    End Class

    ''' <summary>セクション一覧 (名前でも番号でも引ける)</summary>
    Public Class SectionCollection
        Inherits KeyedCollection(Of String, Section)
        Protected Overrides Function GetKeyForItem(ByVal item As Section) As String
            Return item.Name
        End Function
    End Class

    ''' <summary>セクション (Controls はレイアウトの順)</summary>
    Public MustInherit Class Section
        Public Property Name As String
        Public Property Height As Single                    'mm
        Public Property BackColor As Color
        Public Property Visible As Boolean = True
        Public ReadOnly Property Controls As New List(Of ReportControl)
        ''' <summary>
        ''' Format is the only section event in this stub, unlike ActiveReports, whose sections also
        ''' raise BeforePrint and AfterPrint.
        ''' </summary>
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Friend mrpt As ActiveReport

        ''' <summary>しおりを追加する</summary>
        Public Sub AddBookmark(ByVal strText As String)
            mrpt.Document.Bookmarks.Add(strText)
        End Sub

        ''' <summary>DataField のあるコントロールにフィールドの値を入れる</summary>
        Friend Sub subBind(ByVal flds As FieldCollection)
            For Each ctl As ReportControl In Controls
                If TypeOf ctl Is TextControl AndAlso ctl.DataField <> "" AndAlso flds.Contains(ctl.DataField) Then
                    CType(ctl, TextControl).Text = Convert.ToString(flds(ctl.DataField).Value)
                End If
            Next
        End Sub

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub

        ''' <summary>今の状態を写し取る (ページに置く分)</summary>
        Friend Function fncSnapshot(ByVal sngTop As Single) As PlacedSection
            Return New PlacedSection With {.Top = sngTop, .Height = Height, .BackColor = BackColor,
                                           .Controls = Controls.Select(Function(c) c.fncClone()).ToList()}
        End Function
    End Class

    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class

    ''' <summary>ページに置いたセクション</summary>
    Friend Class PlacedSection
        Public Top As Single
        Public Height As Single
        Public BackColor As Color
        Public Controls As List(Of ReportControl)
    End Class

    ''' <summary>1 ページ分</summary>
    Public Class Page
        Friend ReadOnly Sections As New List(Of PlacedSection)
    End Class

    ''' <summary>組み立てたページ (Pages.Count でページ数)</summary>
    Public Class Document
        Public ReadOnly Property Pages As New List(Of Page)
        Public ReadOnly Property Bookmarks As New List(Of String)
        Friend Width As Single = 297                        '用紙 (mm)
        Friend Height As Single = 210
        Friend Margin As Single = 10

        ''' <summary>ページを画像に描く (sngDpi = 解像度)</summary>
        Friend Function fncRender(ByVal intIndex As Integer, ByVal sngDpi As Single) As Bitmap
            Dim k As Single = sngDpi / 25.4F                 'mm → ピクセル
            Dim bmp As New Bitmap(CInt(Width * k), CInt(Height * k))
            bmp.SetResolution(sngDpi, sngDpi)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAliasGridFit
                For Each ps As PlacedSection In Pages(intIndex).Sections
                    Dim sngY As Single = Margin + ps.Top
                    If ps.BackColor.A > 0 Then
                        Using br As New SolidBrush(ps.BackColor)
                            g.FillRectangle(br, Margin * k, sngY * k, (Width - Margin * 2) * k, ps.Height * k)
                        End Using
                    End If
                    For Each ctl As ReportControl In ps.Controls
                        If ctl.Visible Then ctl.subDraw(g, Margin, sngY, k, intIndex + 1, Pages.Count)
                    Next
                Next
            End Using
            Return bmp
        End Function
    End Class

    ''' <summary>コントロールの基底 (位置は mm、セクション左上から)</summary>
    Public MustInherit Class ReportControl
        Public Property Name As String
        Public Property DataField As String = ""
        Public Property Visible As Boolean = True
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single

        Friend Overridable Sub subLoad(ByVal x As XmlElement)
            Name = x.GetAttribute("name")
            DataField = x.GetAttribute("dataField")
            Left = ActiveReport.fncNum(x, "left", 0)
            Top = ActiveReport.fncNum(x, "top", 0)
            Width = ActiveReport.fncNum(x, "width", 0)
            Height = ActiveReport.fncNum(x, "height", 0)
        End Sub

        Friend Function fncClone() As ReportControl
            Return CType(MemberwiseClone(), ReportControl)
        End Function

        Friend MustOverride Sub subDraw(ByVal g As Graphics, ByVal sngX As Single, ByVal sngY As Single, ByVal k As Single,
                                        ByVal intPage As Integer, ByVal intPageCount As Integer)
    End Class

    ''' <summary>文字を描くコントロール (Label / TextBox 共通)</summary>
    Public MustInherit Class TextControl
        Inherits ReportControl
        Public Property Text As String
        Public Property FontSize As Single = 9              'pt
        Public Property Bold As Boolean
        Public Property Border As Boolean
        Public Property Alignment As StringAlignment = StringAlignment.Near
        Public Property PageFlag As String = ""             'Number = ページ番号, Count = 総ページ数

        Private Shared mfam As FontFamily

        Friend Overrides Sub subLoad(ByVal x As XmlElement)
            MyBase.subLoad(x)
            Text = x.GetAttribute("text")
            FontSize = ActiveReport.fncNum(x, "fontSize", 9)
            Bold = x.GetAttribute("bold") = "true"
            Border = x.GetAttribute("border") = "true"
            Select Case x.GetAttribute("align")
                Case "Center" : Alignment = StringAlignment.Center
                Case "Right" : Alignment = StringAlignment.Far
            End Select
            PageFlag = x.GetAttribute("page")
        End Sub

        ''' <summary>日本語の出るゴシック体を選ぶ</summary>
        Friend Shared Function fncFamily() As FontFamily
            If mfam Is Nothing Then
                Dim ifc As New Drawing.Text.InstalledFontCollection
                For Each strName As String In {"ＭＳ ゴシック", "MS Gothic", "Noto Sans CJK JP", "Noto Sans Mono CJK JP"}
                    If ifc.Families.Any(Function(f) f.Name = strName) Then mfam = New FontFamily(strName) : Exit For
                Next
                If mfam Is Nothing Then mfam = FontFamily.GenericSansSerif
            End If
            Return mfam
        End Function

        Friend Overrides Sub subDraw(ByVal g As Graphics, ByVal sngX As Single, ByVal sngY As Single, ByVal k As Single,
                                     ByVal intPage As Integer, ByVal intPageCount As Integer)
            Dim rc As New RectangleF((sngX + Left) * k, (sngY + Top) * k, Width * k, Height * k)
            If Border Then g.DrawRectangle(Pens.Black, rc.X, rc.Y, rc.Width, rc.Height)
            Dim strText As String = Text
            If PageFlag = "Number" Then strText = intPage.ToString
            If PageFlag = "Count" Then strText = intPageCount.ToString
            If String.IsNullOrEmpty(strText) Then Exit Sub
            Using fnt As New Font(fncFamily(), FontSize * k * 25.4F / 72, If(Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel),
                  sf As New StringFormat(StringFormatFlags.NoWrap)
                sf.Alignment = Alignment
                sf.LineAlignment = StringAlignment.Center
                g.DrawString(strText, fnt, Brushes.Black, rc, sf)
            End Using
        End Sub
    End Class

    Public Class Label
        Inherits TextControl
    End Class

    Public Class TextBox
        Inherits TextControl
    End Class

    ''' <summary>罫線 (X1,Y1)-(X2,Y2)</summary>
    Public Class Line
        Inherits ReportControl
        Public Property X1 As Single
        Public Property Y1 As Single
        Public Property X2 As Single
        Public Property Y2 As Single
        Public Property LineWeight As Single = 0.5F          'pt

        Friend Overrides Sub subLoad(ByVal x As XmlElement)
            MyBase.subLoad(x)
            X1 = ActiveReport.fncNum(x, "x1", 0)
            Y1 = ActiveReport.fncNum(x, "y1", 0)
            X2 = ActiveReport.fncNum(x, "x2", 0)
            Y2 = ActiveReport.fncNum(x, "y2", 0)
            LineWeight = ActiveReport.fncNum(x, "weight", 0.5F)
        End Sub

        Friend Overrides Sub subDraw(ByVal g As Graphics, ByVal sngX As Single, ByVal sngY As Single, ByVal k As Single,
                                     ByVal intPage As Integer, ByVal intPageCount As Integer)
            Using pn As New Pen(Color.Black, Math.Max(1.0F, LineWeight * k * 25.4F / 72))
                g.DrawLine(pn, (sngX + X1) * k, (sngY + Y1) * k, (sngX + X2) * k, (sngY + Y2) * k)
            End Using
        End Sub
    End Class

End Namespace
