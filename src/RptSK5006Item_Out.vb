' Prints a sales ranking list with ActiveReports: one detail line per row of the shared table
' gdtb明細, under a page header that shows the print conditions, the column captions and one totals
' line. The constructor loads the layout and binds the section and control fields by position. At
' data initialization the report declares its fields, fills the page header once from gudt項目Data,
' the print-range form and the first row of gdtb合計, and sets the progress total. Each FetchData
' then copies one detail row into the fields as formatted text, and Detail_Format shades alternate
' lines. The row count is taken from gdtb明細 when the object is created, so that table must be
' filled before construction.
Imports System.Drawing.Printing

''' <summary>
''' 売上ランキング表
''' </summary>
''' <remarks></remarks>
Public Class RptSK5006Item_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

#Region "メンバー変数"

    ''' <summary>
    ''' Zero-based index of the next gdtb明細 row to fetch, starting at 0. FetchData reads it and then
    ''' adds one, so after each fetch it equals the number of rows already printed. Detail_Format
    ''' and the progress bar reuse that value.
    ''' </summary>
    Private mintI As Integer
    ''' <summary>
    ''' Row most recently taken from gdtb明細 in FetchData. It is only read within that same call.
    ''' </summary>
    Private mRow_M As DataRow
    'データセット数を設定
    Private mintDitailMax As Integer = gdtb明細.Rows.Count

#End Region

#Region "コントラクタ"

    ''' <summary>コントラクタ</summary>
    ''' <remarks></remarks>
    Public Sub New()

        '初期化
        InitializeReport()

    End Sub

#End Region

#Region "ActiveReports デジナーで作成した部分"
    ''' <summary>
    ''' Section references stay Nothing until InitializeReport looks them up by name in the loaded
    ''' layout.
    ''' </summary>
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    ''' <summary>
    ''' Declared WithEvents so Detail_Format can handle its Format event. The handler is attached
    ''' only when InitializeReport assigns this field, so no shading or bookmarks happen before
    ''' that.
    ''' </summary>
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing
    ''' <summary>
    ''' Page header text boxes for the totals line; subHeader編集 fills them from the first row of
    ''' gdtb合計.
    ''' </summary>
    Private txtH1粗利高 As DataDynamics.ActiveReports.TextBox
    Private txtH1回転日数1 As DataDynamics.ActiveReports.TextBox
    Private txtH1回転日数2 As DataDynamics.ActiveReports.TextBox
    Private txtH1消化率 As DataDynamics.ActiveReports.TextBox
    Private txtH1実売 As DataDynamics.ActiveReports.TextBox
    Private txtH1仕入高 As DataDynamics.ActiveReports.TextBox
    Private txtH1粗利率 As DataDynamics.ActiveReports.TextBox
    Private txtH1ロス率 As DataDynamics.ActiveReports.TextBox
    Private txtH1下代率 As DataDynamics.ActiveReports.TextBox
    Private txtH1返品数 As DataDynamics.ActiveReports.TextBox
    Private txtH1在庫数 As DataDynamics.ActiveReports.TextBox
    Private txtH1売数 As DataDynamics.ActiveReports.TextBox
    Private txtH1仕入数 As DataDynamics.ActiveReports.TextBox
    Private txtH1ｱｲﾃﾑ区分 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Captions for the totals line. subHeader編集 takes their text from gudt項目Data by fixed index.
    ''' </summary>
    Private lblH1仕入数 As DataDynamics.ActiveReports.Label
    Private lblH1売数 As DataDynamics.ActiveReports.Label
    Private lblH1在庫数 As DataDynamics.ActiveReports.Label
    Private lblH1返品数 As DataDynamics.ActiveReports.Label
    Private lblH1下代率 As DataDynamics.ActiveReports.Label
    Private lblH1ロス率 As DataDynamics.ActiveReports.Label
    Private lblH1粗利率 As DataDynamics.ActiveReports.Label
    Private lblH1仕入高 As DataDynamics.ActiveReports.Label
    Private lblH1実売 As DataDynamics.ActiveReports.Label
    Private lblH1粗利高 As DataDynamics.ActiveReports.Label
    Private lblH1回転日数1 As DataDynamics.ActiveReports.Label
    Private lblH1回転日数2 As DataDynamics.ActiveReports.Label
    Private lblH1消化率 As DataDynamics.ActiveReports.Label
    Private lblH1ｱｲﾃﾑ区分 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Column captions for the detail lines, also read from gudt項目Data by fixed index; only the
    ''' rank caption is a literal.
    ''' </summary>
    Private lblH2消化率 As DataDynamics.ActiveReports.Label
    Private lblH2回転日数2 As DataDynamics.ActiveReports.Label
    Private lblH2回転日数1 As DataDynamics.ActiveReports.Label
    Private lblH2粗利高 As DataDynamics.ActiveReports.Label
    Private lblH2実売 As DataDynamics.ActiveReports.Label
    Private lblH2仕入高 As DataDynamics.ActiveReports.Label
    Private lblH2粗利率 As DataDynamics.ActiveReports.Label
    Private lblH2ロス率 As DataDynamics.ActiveReports.Label
    Private lblH2在庫日数 As DataDynamics.ActiveReports.Label
    Private lblH2下代率 As DataDynamics.ActiveReports.Label
    Private lblH2返品数 As DataDynamics.ActiveReports.Label
    Private lblH2在庫数 As DataDynamics.ActiveReports.Label
    Private lblH2売数 As DataDynamics.ActiveReports.Label
    Private lblH2仕入数 As DataDynamics.ActiveReports.Label
    Private lblH2上代 As DataDynamics.ActiveReports.Label
    Private lblH2商品名 As DataDynamics.ActiveReports.Label
    Private lblH2品番 As DataDynamics.ActiveReports.Label
    Private lblH2ﾌﾞﾗﾝﾄﾞ As DataDynamics.ActiveReports.Label
    Private lblH2順位 As DataDynamics.ActiveReports.Label
    Private lblH2ｱｲﾃﾑ As DataDynamics.ActiveReports.Label
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private Line2 As DataDynamics.ActiveReports.Line
    Private Line3 As DataDynamics.ActiveReports.Line
    Private Line42 As DataDynamics.ActiveReports.Line
    Private Line53 As DataDynamics.ActiveReports.Line
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Line5 As DataDynamics.ActiveReports.Line
    Private Line As DataDynamics.ActiveReports.Line
    Private Line32 As DataDynamics.ActiveReports.Line
    Private Line37 As DataDynamics.ActiveReports.Line
    Private Line38 As DataDynamics.ActiveReports.Line
    Private Line39 As DataDynamics.ActiveReports.Line
    Private Line40 As DataDynamics.ActiveReports.Line
    Private Line41 As DataDynamics.ActiveReports.Line
    Private Line88 As DataDynamics.ActiveReports.Line
    Private Line89 As DataDynamics.ActiveReports.Line
    Private Line90 As DataDynamics.ActiveReports.Line
    Private Line91 As DataDynamics.ActiveReports.Line
    Private Line92 As DataDynamics.ActiveReports.Line
    Private Line93 As DataDynamics.ActiveReports.Line
    Private Line94 As DataDynamics.ActiveReports.Line
    Private Line95 As DataDynamics.ActiveReports.Line
    Private Line96 As DataDynamics.ActiveReports.Line
    Private Line6 As DataDynamics.ActiveReports.Line
    Private Line7 As DataDynamics.ActiveReports.Line
    Private Line8 As DataDynamics.ActiveReports.Line
    Private Line9 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line12 As DataDynamics.ActiveReports.Line
    Private Line13 As DataDynamics.ActiveReports.Line
    Private Line14 As DataDynamics.ActiveReports.Line
    Private Line15 As DataDynamics.ActiveReports.Line
    Private Line16 As DataDynamics.ActiveReports.Line
    Private Line17 As DataDynamics.ActiveReports.Line
    Private Line18 As DataDynamics.ActiveReports.Line
    Private Line19 As DataDynamics.ActiveReports.Line
    Private Line20 As DataDynamics.ActiveReports.Line
    Private Line21 As DataDynamics.ActiveReports.Line
    Private Line22 As DataDynamics.ActiveReports.Line
    Private Line23 As DataDynamics.ActiveReports.Line
    Private Line24 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Set to the literal ＴＴＬ in subHeader編集 rather than to a caption from gudt項目Data.
    ''' </summary>
    Private lblH1TTL As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Print-condition captions and values (store, season range, display order, sales period, rank
    ''' limit). subHeader編集 fills them from gudt項目Data and the print-range form.
    ''' </summary>
    Private lblTenpo As DataDynamics.ActiveReports.Label
    Private lblｼｰｽﾞﾝ As DataDynamics.ActiveReports.Label
    Private txtTenpo As DataDynamics.ActiveReports.TextBox
    Private txtｼｰｽﾞﾝFrom As DataDynamics.ActiveReports.TextBox
    Private lblｼｰｽﾞﾝから As DataDynamics.ActiveReports.Label
    Private txtｼｰｽﾞﾝTo As DataDynamics.ActiveReports.TextBox
    Private lbl表示順 As DataDynamics.ActiveReports.Label
    Private lbl売上期間 As DataDynamics.ActiveReports.Label
    Private lbl順位 As DataDynamics.ActiveReports.Label
    Private txt表示順 As DataDynamics.ActiveReports.TextBox
    Private txt売上期間 As DataDynamics.ActiveReports.TextBox
    Private txt順位 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' Detail section controls, bound by InitializeReport from Detail.Controls positions 0 to 41.
    ''' </summary>
    Private txtNo As DataDynamics.ActiveReports.TextBox
    Private Line4 As DataDynamics.ActiveReports.Line
    Private Line54 As DataDynamics.ActiveReports.Line
    Private Line87 As DataDynamics.ActiveReports.Line
    Private txt仕入高 As DataDynamics.ActiveReports.TextBox
    Private txt実売 As DataDynamics.ActiveReports.TextBox
    Private txt粗利高 As DataDynamics.ActiveReports.TextBox
    Private txt回転日数1 As DataDynamics.ActiveReports.TextBox
    Private txt回転日数2 As DataDynamics.ActiveReports.TextBox
    Private txt消化率 As DataDynamics.ActiveReports.TextBox
    Private txt在庫日数 As DataDynamics.ActiveReports.TextBox
    Private txtｱｲﾃﾑ As DataDynamics.ActiveReports.TextBox
    Private txtﾌﾞﾗﾝﾄﾞ As DataDynamics.ActiveReports.TextBox
    Private txt品番 As DataDynamics.ActiveReports.TextBox
    Private txt商品名 As DataDynamics.ActiveReports.TextBox
    Private txt上代 As DataDynamics.ActiveReports.TextBox
    Private txt仕入数 As DataDynamics.ActiveReports.TextBox
    Private txt売数 As DataDynamics.ActiveReports.TextBox
    Private txt在庫数 As DataDynamics.ActiveReports.TextBox
    Private txt返品数 As DataDynamics.ActiveReports.TextBox
    Private txt下代率 As DataDynamics.ActiveReports.TextBox
    Private txtロス率 As DataDynamics.ActiveReports.TextBox
    Private txt粗利率 As DataDynamics.ActiveReports.TextBox
    Private Line25 As DataDynamics.ActiveReports.Line
    Private Line26 As DataDynamics.ActiveReports.Line
    Private Line27 As DataDynamics.ActiveReports.Line
    Private Line28 As DataDynamics.ActiveReports.Line
    Private Line29 As DataDynamics.ActiveReports.Line
    Private Line30 As DataDynamics.ActiveReports.Line
    Private Line31 As DataDynamics.ActiveReports.Line
    Private Line43 As DataDynamics.ActiveReports.Line
    Private Line44 As DataDynamics.ActiveReports.Line
    Private Line45 As DataDynamics.ActiveReports.Line
    Private Line46 As DataDynamics.ActiveReports.Line
    Private Line47 As DataDynamics.ActiveReports.Line
    Private Line48 As DataDynamics.ActiveReports.Line
    Private Line49 As DataDynamics.ActiveReports.Line
    Private Line50 As DataDynamics.ActiveReports.Line
    Private Line51 As DataDynamics.ActiveReports.Line
    Private Line52 As DataDynamics.ActiveReports.Line
    Private Line55 As DataDynamics.ActiveReports.Line
    Private Line56 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' Loads the .rpx layout and binds every section and control field. The constructor runs it;
    ''' until it has run, these fields are Nothing and the Detail.Format handler is not attached.
    ''' </summary>
    Public Sub InitializeReport()
        ' The layout is read as a resource located through this type, so the name must match how
        ' the .rpx file is embedded in the assembly.
        LoadLayout(Me.GetType, "SK5006.RptSK5006Item_Out.rpx")
        ' Sections are found by their names in the layout, so renaming a section in the designer
        ' breaks these lookups.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GroupHeader1 = CType(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter1 = CType(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Controls are taken by their position in the section's Controls collection, not by name.
        ' Adding, removing or reordering controls in the layout shifts these indices. The CType
        ' cast then either fails or binds a field to the wrong control of the same type.
        Me.txtH1粗利高 = CType(PageHeader.Controls(0),DataDynamics.ActiveReports.TextBox)
        Me.txtH1回転日数1 = CType(PageHeader.Controls(1),DataDynamics.ActiveReports.TextBox)
        Me.txtH1回転日数2 = CType(PageHeader.Controls(2),DataDynamics.ActiveReports.TextBox)
        Me.txtH1消化率 = CType(PageHeader.Controls(3),DataDynamics.ActiveReports.TextBox)
        Me.txtH1実売 = CType(PageHeader.Controls(4),DataDynamics.ActiveReports.TextBox)
        Me.txtH1仕入高 = CType(PageHeader.Controls(5),DataDynamics.ActiveReports.TextBox)
        Me.txtH1粗利率 = CType(PageHeader.Controls(6),DataDynamics.ActiveReports.TextBox)
        Me.txtH1ロス率 = CType(PageHeader.Controls(7),DataDynamics.ActiveReports.TextBox)
        Me.txtH1下代率 = CType(PageHeader.Controls(8),DataDynamics.ActiveReports.TextBox)
        Me.txtH1返品数 = CType(PageHeader.Controls(9),DataDynamics.ActiveReports.TextBox)
        Me.txtH1在庫数 = CType(PageHeader.Controls(10),DataDynamics.ActiveReports.TextBox)
        Me.txtH1売数 = CType(PageHeader.Controls(11),DataDynamics.ActiveReports.TextBox)
        Me.txtH1仕入数 = CType(PageHeader.Controls(12),DataDynamics.ActiveReports.TextBox)
        Me.txtH1ｱｲﾃﾑ区分 = CType(PageHeader.Controls(13),DataDynamics.ActiveReports.TextBox)
        Me.lblH1仕入数 = CType(PageHeader.Controls(14),DataDynamics.ActiveReports.Label)
        Me.lblH1売数 = CType(PageHeader.Controls(15),DataDynamics.ActiveReports.Label)
        Me.lblH1在庫数 = CType(PageHeader.Controls(16),DataDynamics.ActiveReports.Label)
        Me.lblH1返品数 = CType(PageHeader.Controls(17),DataDynamics.ActiveReports.Label)
        Me.lblH1下代率 = CType(PageHeader.Controls(18),DataDynamics.ActiveReports.Label)
        Me.lblH1ロス率 = CType(PageHeader.Controls(19),DataDynamics.ActiveReports.Label)
        Me.lblH1粗利率 = CType(PageHeader.Controls(20),DataDynamics.ActiveReports.Label)
        Me.lblH1仕入高 = CType(PageHeader.Controls(21),DataDynamics.ActiveReports.Label)
        Me.lblH1実売 = CType(PageHeader.Controls(22),DataDynamics.ActiveReports.Label)
        Me.lblH1粗利高 = CType(PageHeader.Controls(23),DataDynamics.ActiveReports.Label)
        Me.lblH1回転日数1 = CType(PageHeader.Controls(24),DataDynamics.ActiveReports.Label)
        Me.lblH1回転日数2 = CType(PageHeader.Controls(25),DataDynamics.ActiveReports.Label)
        Me.lblH1消化率 = CType(PageHeader.Controls(26),DataDynamics.ActiveReports.Label)
        Me.lblH1ｱｲﾃﾑ区分 = CType(PageHeader.Controls(27),DataDynamics.ActiveReports.Label)
        Me.lblH2消化率 = CType(PageHeader.Controls(28),DataDynamics.ActiveReports.Label)
        Me.lblH2回転日数2 = CType(PageHeader.Controls(29),DataDynamics.ActiveReports.Label)
        Me.lblH2回転日数1 = CType(PageHeader.Controls(30),DataDynamics.ActiveReports.Label)
        Me.lblH2粗利高 = CType(PageHeader.Controls(31),DataDynamics.ActiveReports.Label)
        Me.lblH2実売 = CType(PageHeader.Controls(32),DataDynamics.ActiveReports.Label)
        Me.lblH2仕入高 = CType(PageHeader.Controls(33),DataDynamics.ActiveReports.Label)
        Me.lblH2粗利率 = CType(PageHeader.Controls(34),DataDynamics.ActiveReports.Label)
        Me.lblH2ロス率 = CType(PageHeader.Controls(35),DataDynamics.ActiveReports.Label)
        Me.lblH2在庫日数 = CType(PageHeader.Controls(36),DataDynamics.ActiveReports.Label)
        Me.lblH2下代率 = CType(PageHeader.Controls(37),DataDynamics.ActiveReports.Label)
        Me.lblH2返品数 = CType(PageHeader.Controls(38),DataDynamics.ActiveReports.Label)
        Me.lblH2在庫数 = CType(PageHeader.Controls(39),DataDynamics.ActiveReports.Label)
        Me.lblH2売数 = CType(PageHeader.Controls(40),DataDynamics.ActiveReports.Label)
        Me.lblH2仕入数 = CType(PageHeader.Controls(41),DataDynamics.ActiveReports.Label)
        Me.lblH2上代 = CType(PageHeader.Controls(42),DataDynamics.ActiveReports.Label)
        Me.lblH2商品名 = CType(PageHeader.Controls(43),DataDynamics.ActiveReports.Label)
        Me.lblH2品番 = CType(PageHeader.Controls(44),DataDynamics.ActiveReports.Label)
        Me.lblH2ﾌﾞﾗﾝﾄﾞ = CType(PageHeader.Controls(45),DataDynamics.ActiveReports.Label)
        Me.lblH2順位 = CType(PageHeader.Controls(46),DataDynamics.ActiveReports.Label)
        Me.lblH2ｱｲﾃﾑ = CType(PageHeader.Controls(47),DataDynamics.ActiveReports.Label)
        Me.txtHead = CType(PageHeader.Controls(48),DataDynamics.ActiveReports.TextBox)
        Me.Label1 = CType(PageHeader.Controls(49),DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(PageHeader.Controls(50),DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(PageHeader.Controls(51),DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(PageHeader.Controls(52),DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(PageHeader.Controls(53),DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(PageHeader.Controls(54),DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(PageHeader.Controls(55),DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(PageHeader.Controls(56),DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(PageHeader.Controls(57),DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(PageHeader.Controls(58),DataDynamics.ActiveReports.Label)
        Me.Line2 = CType(PageHeader.Controls(59),DataDynamics.ActiveReports.Line)
        Me.Line3 = CType(PageHeader.Controls(60),DataDynamics.ActiveReports.Line)
        Me.Line42 = CType(PageHeader.Controls(61),DataDynamics.ActiveReports.Line)
        Me.Line53 = CType(PageHeader.Controls(62),DataDynamics.ActiveReports.Line)
        Me.lblDATE = CType(PageHeader.Controls(63),DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(PageHeader.Controls(64),DataDynamics.ActiveReports.Line)
        Me.Line1 = CType(PageHeader.Controls(65),DataDynamics.ActiveReports.Line)
        Me.Line5 = CType(PageHeader.Controls(66),DataDynamics.ActiveReports.Line)
        Me.Line = CType(PageHeader.Controls(67),DataDynamics.ActiveReports.Line)
        Me.Line32 = CType(PageHeader.Controls(68),DataDynamics.ActiveReports.Line)
        Me.Line37 = CType(PageHeader.Controls(69),DataDynamics.ActiveReports.Line)
        Me.Line38 = CType(PageHeader.Controls(70),DataDynamics.ActiveReports.Line)
        Me.Line39 = CType(PageHeader.Controls(71),DataDynamics.ActiveReports.Line)
        Me.Line40 = CType(PageHeader.Controls(72),DataDynamics.ActiveReports.Line)
        Me.Line41 = CType(PageHeader.Controls(73),DataDynamics.ActiveReports.Line)
        Me.Line88 = CType(PageHeader.Controls(74),DataDynamics.ActiveReports.Line)
        Me.Line89 = CType(PageHeader.Controls(75),DataDynamics.ActiveReports.Line)
        Me.Line90 = CType(PageHeader.Controls(76),DataDynamics.ActiveReports.Line)
        Me.Line91 = CType(PageHeader.Controls(77),DataDynamics.ActiveReports.Line)
        Me.Line92 = CType(PageHeader.Controls(78),DataDynamics.ActiveReports.Line)
        Me.Line93 = CType(PageHeader.Controls(79),DataDynamics.ActiveReports.Line)
        Me.Line94 = CType(PageHeader.Controls(80),DataDynamics.ActiveReports.Line)
        Me.Line95 = CType(PageHeader.Controls(81),DataDynamics.ActiveReports.Line)
        Me.Line96 = CType(PageHeader.Controls(82),DataDynamics.ActiveReports.Line)
        Me.Line6 = CType(PageHeader.Controls(83),DataDynamics.ActiveReports.Line)
        Me.Line7 = CType(PageHeader.Controls(84),DataDynamics.ActiveReports.Line)
        Me.Line8 = CType(PageHeader.Controls(85),DataDynamics.ActiveReports.Line)
        Me.Line9 = CType(PageHeader.Controls(86),DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(PageHeader.Controls(87),DataDynamics.ActiveReports.Line)
        Me.Line11 = CType(PageHeader.Controls(88),DataDynamics.ActiveReports.Line)
        Me.Line12 = CType(PageHeader.Controls(89),DataDynamics.ActiveReports.Line)
        Me.Line13 = CType(PageHeader.Controls(90),DataDynamics.ActiveReports.Line)
        Me.Line14 = CType(PageHeader.Controls(91),DataDynamics.ActiveReports.Line)
        Me.Line15 = CType(PageHeader.Controls(92),DataDynamics.ActiveReports.Line)
        Me.Line16 = CType(PageHeader.Controls(93),DataDynamics.ActiveReports.Line)
        Me.Line17 = CType(PageHeader.Controls(94),DataDynamics.ActiveReports.Line)
        Me.Line18 = CType(PageHeader.Controls(95),DataDynamics.ActiveReports.Line)
        Me.Line19 = CType(PageHeader.Controls(96),DataDynamics.ActiveReports.Line)
        Me.Line20 = CType(PageHeader.Controls(97),DataDynamics.ActiveReports.Line)
        Me.Line21 = CType(PageHeader.Controls(98),DataDynamics.ActiveReports.Line)
        Me.Line22 = CType(PageHeader.Controls(99),DataDynamics.ActiveReports.Line)
        Me.Line23 = CType(PageHeader.Controls(100),DataDynamics.ActiveReports.Line)
        Me.Line24 = CType(PageHeader.Controls(101),DataDynamics.ActiveReports.Line)
        Me.lblH1TTL = CType(PageHeader.Controls(102),DataDynamics.ActiveReports.Label)
        Me.lblTenpo = CType(PageHeader.Controls(103),DataDynamics.ActiveReports.Label)
        Me.lblｼｰｽﾞﾝ = CType(PageHeader.Controls(104),DataDynamics.ActiveReports.Label)
        Me.txtTenpo = CType(PageHeader.Controls(105),DataDynamics.ActiveReports.TextBox)
        Me.txtｼｰｽﾞﾝFrom = CType(PageHeader.Controls(106),DataDynamics.ActiveReports.TextBox)
        Me.lblｼｰｽﾞﾝから = CType(PageHeader.Controls(107),DataDynamics.ActiveReports.Label)
        Me.txtｼｰｽﾞﾝTo = CType(PageHeader.Controls(108),DataDynamics.ActiveReports.TextBox)
        Me.lbl表示順 = CType(PageHeader.Controls(109),DataDynamics.ActiveReports.Label)
        Me.lbl売上期間 = CType(PageHeader.Controls(110),DataDynamics.ActiveReports.Label)
        Me.lbl順位 = CType(PageHeader.Controls(111),DataDynamics.ActiveReports.Label)
        Me.txt表示順 = CType(PageHeader.Controls(112),DataDynamics.ActiveReports.TextBox)
        Me.txt売上期間 = CType(PageHeader.Controls(113),DataDynamics.ActiveReports.TextBox)
        Me.txt順位 = CType(PageHeader.Controls(114),DataDynamics.ActiveReports.TextBox)
        ' Indices restart at 0 because each section has its own Controls collection.
        Me.txtNo = CType(Detail.Controls(0),DataDynamics.ActiveReports.TextBox)
        Me.Line4 = CType(Detail.Controls(1),DataDynamics.ActiveReports.Line)
        Me.Line54 = CType(Detail.Controls(2),DataDynamics.ActiveReports.Line)
        Me.Line87 = CType(Detail.Controls(3),DataDynamics.ActiveReports.Line)
        Me.txt仕入高 = CType(Detail.Controls(4),DataDynamics.ActiveReports.TextBox)
        Me.txt実売 = CType(Detail.Controls(5),DataDynamics.ActiveReports.TextBox)
        Me.txt粗利高 = CType(Detail.Controls(6),DataDynamics.ActiveReports.TextBox)
        Me.txt回転日数1 = CType(Detail.Controls(7),DataDynamics.ActiveReports.TextBox)
        Me.txt回転日数2 = CType(Detail.Controls(8),DataDynamics.ActiveReports.TextBox)
        Me.txt消化率 = CType(Detail.Controls(9),DataDynamics.ActiveReports.TextBox)
        Me.txt在庫日数 = CType(Detail.Controls(10),DataDynamics.ActiveReports.TextBox)
        Me.txtｱｲﾃﾑ = CType(Detail.Controls(11),DataDynamics.ActiveReports.TextBox)
        Me.txtﾌﾞﾗﾝﾄﾞ = CType(Detail.Controls(12),DataDynamics.ActiveReports.TextBox)
        Me.txt品番 = CType(Detail.Controls(13),DataDynamics.ActiveReports.TextBox)
        Me.txt商品名 = CType(Detail.Controls(14),DataDynamics.ActiveReports.TextBox)
        Me.txt上代 = CType(Detail.Controls(15),DataDynamics.ActiveReports.TextBox)
        Me.txt仕入数 = CType(Detail.Controls(16),DataDynamics.ActiveReports.TextBox)
        Me.txt売数 = CType(Detail.Controls(17),DataDynamics.ActiveReports.TextBox)
        Me.txt在庫数 = CType(Detail.Controls(18),DataDynamics.ActiveReports.TextBox)
        Me.txt返品数 = CType(Detail.Controls(19),DataDynamics.ActiveReports.TextBox)
        Me.txt下代率 = CType(Detail.Controls(20),DataDynamics.ActiveReports.TextBox)
        Me.txtロス率 = CType(Detail.Controls(21),DataDynamics.ActiveReports.TextBox)
        Me.txt粗利率 = CType(Detail.Controls(22),DataDynamics.ActiveReports.TextBox)
        Me.Line25 = CType(Detail.Controls(23),DataDynamics.ActiveReports.Line)
        Me.Line26 = CType(Detail.Controls(24),DataDynamics.ActiveReports.Line)
        Me.Line27 = CType(Detail.Controls(25),DataDynamics.ActiveReports.Line)
        Me.Line28 = CType(Detail.Controls(26),DataDynamics.ActiveReports.Line)
        Me.Line29 = CType(Detail.Controls(27),DataDynamics.ActiveReports.Line)
        Me.Line30 = CType(Detail.Controls(28),DataDynamics.ActiveReports.Line)
        Me.Line31 = CType(Detail.Controls(29),DataDynamics.ActiveReports.Line)
        Me.Line43 = CType(Detail.Controls(30),DataDynamics.ActiveReports.Line)
        Me.Line44 = CType(Detail.Controls(31),DataDynamics.ActiveReports.Line)
        Me.Line45 = CType(Detail.Controls(32),DataDynamics.ActiveReports.Line)
        Me.Line46 = CType(Detail.Controls(33),DataDynamics.ActiveReports.Line)
        Me.Line47 = CType(Detail.Controls(34),DataDynamics.ActiveReports.Line)
        Me.Line48 = CType(Detail.Controls(35),DataDynamics.ActiveReports.Line)
        Me.Line49 = CType(Detail.Controls(36),DataDynamics.ActiveReports.Line)
        Me.Line50 = CType(Detail.Controls(37),DataDynamics.ActiveReports.Line)
        Me.Line51 = CType(Detail.Controls(38),DataDynamics.ActiveReports.Line)
        Me.Line52 = CType(Detail.Controls(39),DataDynamics.ActiveReports.Line)
        Me.Line55 = CType(Detail.Controls(40),DataDynamics.ActiveReports.Line)
        Me.Line56 = CType(Detail.Controls(41),DataDynamics.ActiveReports.Line)
    End Sub

#End Region

#Region "レポートイベント"

    ''' <summary>データセット設定</summary>
    ''' <remarks></remarks>
    Private Sub RptSk0506_Out_DataInitialize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize

        'データセットにフィールド追加
        Me.Fields.Add("PGMID")
        ' Every field is created once, before the first FetchData. FetchData and Detail_Format
        ' look them up by these exact names, so the names here and there must match.
        Me.Fields.Add("VER")
        Me.Fields.Add("SEQ")
        Me.Fields.Add("DATE")
        Me.Fields.Add("TITLE")
        ' Detail fields from here on are overwritten on each fetch, and they receive formatted
        ' strings, not numbers.
        Me.Fields.Add("順位")
        Me.Fields.Add("ｱｲﾃﾑ")
        Me.Fields.Add("ﾌﾞﾗﾝﾄﾞ")
        Me.Fields.Add("品番")
        Me.Fields.Add("商品名")
        Me.Fields.Add("上代")
        Me.Fields.Add("仕入数")
        Me.Fields.Add("売数")
        Me.Fields.Add("在庫数")
        Me.Fields.Add("返品数")
        Me.Fields.Add("下代率")
        Me.Fields.Add("在庫日数")
        Me.Fields.Add("ロス率")
        Me.Fields.Add("粗利率")
        Me.Fields.Add("仕入高")
        Me.Fields.Add("実売")
        Me.Fields.Add("粗利高")
        Me.Fields.Add("回転日数1")
        Me.Fields.Add("回転日数2")
        Me.Fields.Add("消化率")

        'フィールドに値をセット
        Me.Fields("PGMID").Value = gstrPGMID
        ' Header values are assigned once per run, because DataInitialize fires before any row is
        ' fetched.
        Me.Fields("VER").Value = gstrVER
        ' The print sequence number uses #0, with no grouping or padding: 7 prints as 7 and 1234
        ' as 1234.
        Me.Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#0")
        ' Characters outside the date and time patterns pass through unchanged, so the field holds
        ' a complete caption followed by the current local date and time.
        Me.Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Fills the page header here, before any detail row, so the print-range form, gudt項目Data
        ' and gdtb合計 must already be set. The progress total set next is mintDitailMax, the row
        ' count captured at construction.
        subHeader編集()

        'プログレースバー用カウント
        gcntFP.mcntFPintPbar(0) = mintDitailMax
    End Sub

    ''' <summary>ページ制御</summary>
    ''' <remarks></remarks>
    Private Sub RptSk0506_Out2_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        Dim intColCNT As Integer
        intColCNT = gdtb明細.Columns.Count
        'データセットのデータがありません
        Dim intMSG(0) As Object
        Dim strMSG As Object() = New Object(0) {}
        Dim intCol As Integer = 0
        Dim intItem As Integer

        'データがない場合
        If mintI > mintDitailMax - 1 Then
            'レポート印刷をキャンセル
            eArgs.EOF = True
            ' With N rows, indices 0 to N-1 are fetched and the next call ends the data. For 3
            ' rows, the calls with mintI 0, 1 and 2 print a line and the call with 3 sets EOF.
            ' With no rows the first call ends the report with no detail lines. Leaving here also
            ' skips the counter and progress updates.
            Exit Sub
        End If

        'ローNo指定
        mRow_M = gdtb明細.Rows(mintI)

        ' Re-read from gHeaderTitle on every row, so the field carries the global's value at the
        ' time each row is fetched.
        Me.Fields("TITLE").Value = gHeaderTitle

        'データありの場合
        If gdtb明細.Columns.Count > 1 Then
            'フィールドに値をセット

            '明細項目
            '(順位)
            Me.Fields("順位").Value = Format(mRow_M("順位"), "#0")                                      '順位
            ' When gdtb明細 has one column or none, the block around these lines is skipped. The
            ' detail fields then keep the previous row's values, or stay unset on the first row,
            ' yet the row still counts. Text columns lose only trailing spaces; leading spaces are
            ' kept.
            Me.Fields("ｱｲﾃﾑ").Value = mRow_M("ｱｲﾃﾑ").ToString.TrimEnd                                  'アイテム
            Me.Fields("ﾌﾞﾗﾝﾄﾞ").Value = mRow_M("ﾌﾞﾗﾝﾄﾞ").ToString.TrimEnd                                'ブランド
            Me.Fields("品番").Value = mRow_M("品番").ToString.TrimEnd                               　  '品番
            Me.Fields("商品名").Value = mRow_M("商品名").ToString.TrimEnd                               '商品名
            ' Amounts and counts use #,##0: grouping commas and no decimals. For example, 1234567
            ' becomes 1,234,567, and a fractional value is rounded to a whole number.
            Me.Fields("上代").Value = Format(mRow_M("上代"), "#,##0")                                   '上代
            Me.Fields("仕入数").Value = Format(mRow_M("仕入数"), "#,##0")                               '仕入数
            Me.Fields("売数").Value = Format(mRow_M("売数"), "#,##0")                                   '売数
            Me.Fields("在庫数").Value = Format(mRow_M("在庫数"), "#,##0")                               '在庫数
            Me.Fields("返品数").Value = Format(mRow_M("返品数"), "#,##0")                               '返品数
            ' Rates use #,##0.00 and show two decimals: 0.5 becomes 0.50 and 1234.5 becomes
            ' 1,234.50.
            Me.Fields("下代率").Value = Format(mRow_M("下代率"), "#,##0.00")                            '下代率
            ' Stock days use #0 without grouping, so 1234 prints as 1234, unlike the comma-grouped
            ' counts.
            Me.Fields("在庫日数").Value = Format(mRow_M("在庫日数"), "#0")                              '在庫日数
            Me.Fields("ロス率").Value = Format(mRow_M("ロス率"), "#,##0.00")                            'ロス率
            Me.Fields("粗利率").Value = Format(mRow_M("粗利率"), "#,##0.00")                            '粗利率
            Me.Fields("仕入高").Value = Format(mRow_M("仕入高"), "#,##0")                               '仕入高
            Me.Fields("実売").Value = Format(mRow_M("実売"), "#,##0")                                   '実売
            Me.Fields("粗利高").Value = Format(mRow_M("粗利高"), "#,##0")                               '粗利高
            ' Both turnover-day values keep two decimals, like the rates.
            Me.Fields("回転日数1").Value = Format(mRow_M("回転日数1"), "#,##0.00")                      '回転日数1
            Me.Fields("回転日数2").Value = Format(mRow_M("回転日数2"), "#,##0.00")                      '回転日数2
            Me.Fields("消化率").Value = Format(mRow_M("消化率"), "#,##0.00")                            '消化率

        End If


        'ページカウント
        mintI = mintI + 1

        'プログレースバー用カウント
        gcntFP.mcntFPintPbar(1) = mintI
        ' Progress slot 1 now holds the rows fetched so far, and slot 0 holds the total set at
        ' data initialization. After the third of ten rows they hold 3 and 10.
        gcntFP.cntsubFP_Disp(6)

        '次へ
        eArgs.EOF = False

    End Sub

    ''' <summary>
    ''' 明細背景色編集
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        'データ明細行の背景色（薄い灰色⇔白）を設定＆ブックマークに現在のアイテムを設定
        Me.Detail.AddBookmark("(アイテム：" & Me.Fields("ｱｲﾃﾑ").Value.ToString.TrimEnd & ")")
        ' Never assigned, so it keeps the default Color value, Color.Empty, which odd-counted
        ' lines receive. The bookmark added just above reads the ｱｲﾃﾑ field filled by the
        ' preceding FetchData, so each formatted detail line adds one entry.
        Dim pcolBackColor As System.Drawing.Color
        ' mintI has already been advanced for the row being formatted. The first row (mintI 1)
        ' therefore gets the default colour, the second (mintI 2) Gainsboro, and so on
        ' alternately.
        If mintI Mod 2 = 0 Then
            ' Gainsboro is a light grey; the other branch resets the section so shading does not
            ' carry over from the previous line.
            Me.Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            Me.Detail.BackColor = pcolBackColor
        End If
    End Sub

#End Region

#Region "関数"

    ''' <summary>ヘッダー編集</summary>
    ''' <remarks></remarks>
    Private Sub subHeader編集()
        Dim strMsg As Object() = New Object(0) {}

        '「表示」項目
        Me.lblTenpo.Text = gudt項目Data(24).mstrName.TrimEnd
        ' Conditions are copied as the form currently displays them, with trailing spaces removed.
        ' For the store, only the From name is shown.
        Me.txtTenpo.Text = gFrmﾌﾟﾘﾝﾄ範囲.lbl店舗NmFrom.Text.TrimEnd
        Me.lblｼｰｽﾞﾝ.Text = gudt項目Data(25).mstrName.TrimEnd
        Me.txtｼｰｽﾞﾝFrom.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt季節From.Text.TrimEnd
        Me.txtｼｰｽﾞﾝTo.Text = gFrmﾌﾟﾘﾝﾄ範囲.txt季節To.Text.TrimEnd
        ' Display order is built from two radio groups joined by ／. Each group falls back to its
        ' second button whenever the first is not checked, so with neither checked the second
        ' button's text is used.
        Me.lbl表示順.Text = gudt項目Data(27).mstrName.TrimEnd
        If gFrmﾌﾟﾘﾝﾄ範囲.rbn1_1.Checked = True Then
            Me.txt表示順.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn1_1.Text.TrimEnd
        Else
            Me.txt表示順.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn1_2.Text.TrimEnd

        End If
        If gFrmﾌﾟﾘﾝﾄ範囲.rbn3_1.Checked = True Then
            ' Appends to the text chosen just above, so these two blocks must stay in this order.
            ' With rbn1_2 and rbn3_1 checked, the value becomes rbn1_2's text, then ／, then
            ' rbn3_1's text.
            Me.txt表示順.Text += "／" & gFrmﾌﾟﾘﾝﾄ範囲.rbn3_1.Text.TrimEnd
        Else
            Me.txt表示順.Text += "／" & gFrmﾌﾟﾘﾝﾄ範囲.rbn3_2.Text.TrimEnd

        End If
        Me.lbl売上期間.Text = gudt項目Data(28).mstrName.TrimEnd
        ' Sales period is a three-way choice; rbn2_3 is used whenever neither of the first two is
        ' checked.
        If gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Checked = True Then
            Me.txt売上期間.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn2_1.Text.TrimEnd
        ElseIf gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Checked = True Then
            Me.txt売上期間.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn2_2.Text.TrimEnd
        Else
            Me.txt売上期間.Text = gFrmﾌﾟﾘﾝﾄ範囲.rbn2_3.Text.TrimEnd

        End If

        Me.lbl順位.Text = gudt項目Data(29).mstrName.TrimEnd
        ' The rank-limit text must convert with CInt, or this line throws. A value of 0 shows なし.
        ' Any other value is shown as typed: 50 prints 50位まで表示 and 050 prints 050位まで表示, although
        ' both convert to 50.
        If CInt(gFrmﾌﾟﾘﾝﾄ範囲.txtレポートFrom.Text) = 0 Then
            Me.txt順位.Text = "なし"
        Else
            Me.txt順位.Text = gFrmﾌﾟﾘﾝﾄ範囲.txtレポートFrom.Text + "位まで表示"
        End If


        'Ｌ１見出し
        Me.lblH1TTL.Text = "ＴＴＬ"
        ' Captions come from gudt項目Data by fixed index, so these indices must stay aligned with
        ' how that array is filled; ＴＴＬ and 順位 are the only literal captions.
        Me.lblH1ｱｲﾃﾑ区分.Text = gudt項目Data(31).mstrName.TrimEnd
        Me.lblH1仕入数.Text = gudt項目Data(32).mstrName.TrimEnd
        Me.lblH1売数.Text = gudt項目Data(33).mstrName.TrimEnd
        Me.lblH1在庫数.Text = gudt項目Data(34).mstrName.TrimEnd
        Me.lblH1返品数.Text = gudt項目Data(35).mstrName.TrimEnd
        Me.lblH1下代率.Text = gudt項目Data(36).mstrName.TrimEnd
        Me.lblH1ロス率.Text = gudt項目Data(37).mstrName.TrimEnd
        Me.lblH1粗利率.Text = gudt項目Data(38).mstrName.TrimEnd
        Me.lblH1仕入高.Text = gudt項目Data(39).mstrName.TrimEnd
        Me.lblH1実売.Text = gudt項目Data(40).mstrName.TrimEnd
        Me.lblH1粗利高.Text = gudt項目Data(41).mstrName.TrimEnd
        Me.lblH1回転日数1.Text = gudt項目Data(42).mstrName.TrimEnd
        Me.lblH1回転日数2.Text = gudt項目Data(43).mstrName.TrimEnd
        Me.lblH1消化率.Text = gudt項目Data(44).mstrName.TrimEnd

        'Ｌ２見出し
        Me.lblH2順位.Text = "順位"
        Me.lblH2ｱｲﾃﾑ.Text = gudt項目Data(46).mstrName.TrimEnd
        Me.lblH2ﾌﾞﾗﾝﾄﾞ.Text = gudt項目Data(47).mstrName.TrimEnd
        Me.lblH2商品名.Text = gudt項目Data(49).mstrName.TrimEnd
        ' 品番 reads index 48 and 商品名 reads 49, even though they are assigned in the opposite order;
        ' each line names its own label, so the order has no effect.
        Me.lblH2品番.Text = gudt項目Data(48).mstrName.TrimEnd
        Me.lblH2上代.Text = gudt項目Data(50).mstrName.TrimEnd
        Me.lblH2仕入数.Text = gudt項目Data(51).mstrName.TrimEnd
        Me.lblH2売数.Text = gudt項目Data(52).mstrName.TrimEnd
        Me.lblH2在庫数.Text = gudt項目Data(53).mstrName.TrimEnd
        Me.lblH2返品数.Text = gudt項目Data(54).mstrName.TrimEnd
        Me.lblH2下代率.Text = gudt項目Data(55).mstrName.TrimEnd
        Me.lblH2在庫日数.Text = gudt項目Data(56).mstrName.TrimEnd
        Me.lblH2ロス率.Text = gudt項目Data(57).mstrName.TrimEnd
        Me.lblH2粗利率.Text = gudt項目Data(58).mstrName.TrimEnd
        Me.lblH2仕入高.Text = gudt項目Data(59).mstrName.TrimEnd
        Me.lblH2実売.Text = gudt項目Data(60).mstrName.TrimEnd
        Me.lblH2粗利高.Text = gudt項目Data(61).mstrName.TrimEnd
        Me.lblH2回転日数1.Text = gudt項目Data(62).mstrName.TrimEnd
        Me.lblH2回転日数2.Text = gudt項目Data(63).mstrName.TrimEnd
        Me.lblH2消化率.Text = gudt項目Data(64).mstrName.TrimEnd

        'Ｌ１項目
        With gdtb合計.Rows(0)
            ' Totals come only from the first row of gdtb合計. Further rows are ignored, and an
            ' empty table makes Rows(0) throw.
            Me.txtH1ｱｲﾃﾑ区分.Text = .Item("ｱｲﾃﾑ区分").ToString.TrimEnd                                                    'アイテム区分
            ' Each total uses the same format string as the matching detail field in FetchData, so
            ' 1234567 again prints as 1,234,567.
            Me.txtH1仕入数.Text = Format(.Item("仕入数"), "#,##0")                                                            '仕入数
            Me.txtH1売数.Text = Format(.Item("売数"), "#,##0")                                                                '売数
            Me.txtH1在庫数.Text = Format(.Item("在庫数"), "#,##0")                                                            '在庫数
            Me.txtH1返品数.Text = Format(.Item("返品数"), "#,##0")                                                            '返品数
            ' Rate and turnover totals keep two decimals, so 12 prints as 12.00.
            Me.txtH1下代率.Text = Format(.Item("下代率"), "#,##0.00")                                                         '下代率
            Me.txtH1ロス率.Text = Format(.Item("ロス率"), "#,##0.00")                                                         'ロス率
            Me.txtH1粗利率.Text = Format(.Item("粗利率"), "#,##0.00")                                                         '粗利率
            Me.txtH1仕入高.Text = Format(.Item("仕入高"), "#,##0")                                                            '仕入高
            Me.txtH1実売.Text = Format(.Item("実売"), "#,##0")                                                                '実売
            Me.txtH1粗利高.Text = Format(.Item("粗利高"), "#,##0")                                                            '粗利高
            Me.txtH1回転日数1.Text = Format(.Item("回転日数1"), "#,##0.00")                                                   '回転日数1
            Me.txtH1回転日数2.Text = Format(.Item("回転日数2"), "#,##0.00")                                                   '回転日数2
            Me.txtH1消化率.Text = Format(.Item("消化率"), "#,##0.00")                                                         '消化率
        End With

    End Sub
#End Region

End Class
