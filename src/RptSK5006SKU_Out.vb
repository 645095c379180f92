''' <summary>
''' Report for one product: a page header of totals and colour/size column headings, and one detail
''' row per row of gdtb明細. No data source is bound; FetchData feeds the rows by hand from
''' module-level tables and globals.
''' </summary>
Public Class RptSK5006SKU_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    ''' <summary>
    ''' Zero-based index of the next gdtb明細 row to feed. FetchData advances it after filling the
    ''' fields, so while Detail_Format runs it already points one past the row being formatted.
    ''' Nothing in this class resets it, so running the same instance a second time reaches EOF at
    ''' once.
    ''' </summary>
    Dim mintI As Integer                            '｢Do Loop｣制御用(ActiveReport専用)

    ''' <summary>
    ''' Row currently being fed; only read inside FetchData.
    ''' </summary>
    Dim mRow_M As DataRow
    ''' <summary>
    ''' Read when the instance is created, so gdtb明細 must already exist and hold all its rows before
    ''' New is called. Rows added later are not printed. With zero rows the first FetchData call
    ''' reports EOF and the detail band stays empty.
    ''' </summary>
    Dim mintDitailMax As Integer = gdtb明細.Rows.Count

    ''' <summary>
    ''' The layout is loaded here so the control fields below are bound before any report event
    ''' fires.
    ''' </summary>
    Public Sub New()
        ' Runs the ActiveReport base constructor first. In Visual Basic the field initialisers run
        ' right after this call, so mintDitailMax counts gdtb明細 here, before InitializeReport
        ' loads any layout.
        MyBase.New()

        ' Must run in the constructor so that every WithEvents section field holds the loaded
        ' section before the report starts. The Handles Detail.Format clause only takes effect
        ' once the Detail field has been assigned.
        InitializeReport()

    End Sub


    ''' <summary>
    ''' These are declared WithEvents so that a Handles clause can attach to a section. Assigning
    ''' the loaded section object in InitializeReport is what connects any handler.
    ''' </summary>
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    ''' <summary>
    ''' Detail_Format attaches through this field. The same object supplies AddBookmark and
    ''' BackColor, which that handler sets for each printed row.
    ''' </summary>
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    ''' <summary>
    ''' The page footer is captured so code can reach it. Nothing in this class changes it, so it
    ''' prints exactly as the layout defines it.
    ''' </summary>
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter

    ''' <summary>
    ''' Binds each named field to the control at a fixed position in its section. The positions
    ''' follow the control order stored in the layout file. If controls are added, removed or
    ''' reordered in the designer, the indexes shift. A type mismatch then throws
    ''' InvalidCastException, and a shift onto a control of the same type binds the wrong control
    ''' without any error.
    ''' </summary>
    Public Sub InitializeReport()
        ' The resource name must match the embedded layout file exactly, namespace prefix
        ' included, or loading fails.
        Me.LoadLayout(Me.GetType(), "SK5006.RptSK5006SKU_Out.rpx")
        ' Sections are looked up by name, not by position. Reordering sections in the layout
        ' therefore does not change which section each field receives, unlike the control indexes
        ' that follow.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)
        ' Page header controls are taken by position from index 0 through 177. The header must
        ' hold at least 178 controls, in exactly this sequence of Label, TextBox and Line types.
        Me.lblWeekHeader = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        Me.txtHead = CType(Me.PageHeader.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.Label1 = CType(Me.PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(Me.PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(Me.PageHeader.Controls(4), DataDynamics.ActiveReports.Label)
        ' Nothing in this class writes text into txtPGMID, txtVer, txtSEQ, txtPage or
        ' txtTotalPage. What they show depends on the layout's own settings for each box.
        Me.txtPGMID = CType(Me.PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(Me.PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(Me.PageHeader.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtPage = CType(Me.PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(Me.PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(Me.PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(Me.PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        Me.Line2 = CType(Me.PageHeader.Controls(12), DataDynamics.ActiveReports.Line)
        Me.Line3 = CType(Me.PageHeader.Controls(13), DataDynamics.ActiveReports.Line)
        Me.Line6 = CType(Me.PageHeader.Controls(14), DataDynamics.ActiveReports.Line)
        Me.Line8 = CType(Me.PageHeader.Controls(15), DataDynamics.ActiveReports.Line)
        Me.Line9 = CType(Me.PageHeader.Controls(16), DataDynamics.ActiveReports.Line)
        ' Colour labels for groups 1 to 8 sit at indexes 17 to 24 and their size labels at 25 to
        ' 32. Groups 9 to 11 come later, so label numbering and index order do not form one
        ' unbroken run.
        Me.lblColor01 = CType(Me.PageHeader.Controls(17), DataDynamics.ActiveReports.Label)
        Me.lblColor02 = CType(Me.PageHeader.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblColor03 = CType(Me.PageHeader.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lblColor04 = CType(Me.PageHeader.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lblColor05 = CType(Me.PageHeader.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lblColor06 = CType(Me.PageHeader.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lblColor07 = CType(Me.PageHeader.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lblColor08 = CType(Me.PageHeader.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lblSize01 = CType(Me.PageHeader.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lblSize02 = CType(Me.PageHeader.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lblSize03 = CType(Me.PageHeader.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lblSize04 = CType(Me.PageHeader.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lblSize05 = CType(Me.PageHeader.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lblSize06 = CType(Me.PageHeader.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lblSize07 = CType(Me.PageHeader.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lblSize08 = CType(Me.PageHeader.Controls(32), DataDynamics.ActiveReports.Label)
        ' Captions are interleaved per group in sales, purchase, stock order. Group n, for n from
        ' 1 to 8, starts at index 30 + 3n: group 1 uses 33, 34 and 35, and group 8 uses 54, 55 and
        ' 56.
        Me.lbl売01 = CType(Me.PageHeader.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl仕01 = CType(Me.PageHeader.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl在01 = CType(Me.PageHeader.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl売02 = CType(Me.PageHeader.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl仕02 = CType(Me.PageHeader.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl在02 = CType(Me.PageHeader.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl売03 = CType(Me.PageHeader.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl仕03 = CType(Me.PageHeader.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl在03 = CType(Me.PageHeader.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl売04 = CType(Me.PageHeader.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl仕04 = CType(Me.PageHeader.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl在04 = CType(Me.PageHeader.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl売05 = CType(Me.PageHeader.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl仕05 = CType(Me.PageHeader.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl在05 = CType(Me.PageHeader.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl売06 = CType(Me.PageHeader.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl仕06 = CType(Me.PageHeader.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl在06 = CType(Me.PageHeader.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl売07 = CType(Me.PageHeader.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl仕07 = CType(Me.PageHeader.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl在07 = CType(Me.PageHeader.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl売08 = CType(Me.PageHeader.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl仕08 = CType(Me.PageHeader.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl在08 = CType(Me.PageHeader.Controls(56), DataDynamics.ActiveReports.Label)
        ' Groups 9 to 11 follow the first eight groups' captions. Their colour labels are at 57 to
        ' 59, their size labels at 60 to 62, and their captions start at 63 + 3(n - 9); group 11
        ' uses 69 to 71.
        Me.lblColor09 = CType(Me.PageHeader.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lblColor10 = CType(Me.PageHeader.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lblColor11 = CType(Me.PageHeader.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lblSize09 = CType(Me.PageHeader.Controls(60), DataDynamics.ActiveReports.Label)
        Me.lblSize10 = CType(Me.PageHeader.Controls(61), DataDynamics.ActiveReports.Label)
        Me.lblSize11 = CType(Me.PageHeader.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lbl売09 = CType(Me.PageHeader.Controls(63), DataDynamics.ActiveReports.Label)
        Me.lbl仕09 = CType(Me.PageHeader.Controls(64), DataDynamics.ActiveReports.Label)
        Me.lbl在09 = CType(Me.PageHeader.Controls(65), DataDynamics.ActiveReports.Label)
        Me.lbl売10 = CType(Me.PageHeader.Controls(66), DataDynamics.ActiveReports.Label)
        Me.lbl仕10 = CType(Me.PageHeader.Controls(67), DataDynamics.ActiveReports.Label)
        Me.lbl在10 = CType(Me.PageHeader.Controls(68), DataDynamics.ActiveReports.Label)
        Me.lbl売11 = CType(Me.PageHeader.Controls(69), DataDynamics.ActiveReports.Label)
        Me.lbl仕11 = CType(Me.PageHeader.Controls(70), DataDynamics.ActiveReports.Label)
        Me.lbl在11 = CType(Me.PageHeader.Controls(71), DataDynamics.ActiveReports.Label)
        Me.Line10 = CType(Me.PageHeader.Controls(72), DataDynamics.ActiveReports.Line)
        Me.Line11 = CType(Me.PageHeader.Controls(73), DataDynamics.ActiveReports.Line)
        Me.Line12 = CType(Me.PageHeader.Controls(74), DataDynamics.ActiveReports.Line)
        Me.Line13 = CType(Me.PageHeader.Controls(75), DataDynamics.ActiveReports.Line)
        Me.Line14 = CType(Me.PageHeader.Controls(76), DataDynamics.ActiveReports.Line)
        Me.Line15 = CType(Me.PageHeader.Controls(77), DataDynamics.ActiveReports.Line)
        Me.Line16 = CType(Me.PageHeader.Controls(78), DataDynamics.ActiveReports.Line)
        Me.Line17 = CType(Me.PageHeader.Controls(79), DataDynamics.ActiveReports.Line)
        Me.Line18 = CType(Me.PageHeader.Controls(80), DataDynamics.ActiveReports.Line)
        Me.Line19 = CType(Me.PageHeader.Controls(81), DataDynamics.ActiveReports.Line)
        Me.Line20 = CType(Me.PageHeader.Controls(82), DataDynamics.ActiveReports.Line)
        Me.Line21 = CType(Me.PageHeader.Controls(83), DataDynamics.ActiveReports.Line)
        Me.Line22 = CType(Me.PageHeader.Controls(84), DataDynamics.ActiveReports.Line)
        Me.Line23 = CType(Me.PageHeader.Controls(85), DataDynamics.ActiveReports.Line)
        Me.Line24 = CType(Me.PageHeader.Controls(86), DataDynamics.ActiveReports.Line)
        Me.Line25 = CType(Me.PageHeader.Controls(87), DataDynamics.ActiveReports.Line)
        Me.Line26 = CType(Me.PageHeader.Controls(88), DataDynamics.ActiveReports.Line)
        Me.Line27 = CType(Me.PageHeader.Controls(89), DataDynamics.ActiveReports.Line)
        Me.Line28 = CType(Me.PageHeader.Controls(90), DataDynamics.ActiveReports.Line)
        Me.Line29 = CType(Me.PageHeader.Controls(91), DataDynamics.ActiveReports.Line)
        Me.Line30 = CType(Me.PageHeader.Controls(92), DataDynamics.ActiveReports.Line)
        Me.Line31 = CType(Me.PageHeader.Controls(93), DataDynamics.ActiveReports.Line)
        ' LineC01 to LineC10 are the dividers between heading groups. subHeader編集 shows or hides
        ' each one, so each must bind to the intended Line in the layout; otherwise the wrong
        ' divider changes visibility.
        Me.LineC01 = CType(Me.PageHeader.Controls(94), DataDynamics.ActiveReports.Line)
        Me.LineC02 = CType(Me.PageHeader.Controls(95), DataDynamics.ActiveReports.Line)
        Me.LineC03 = CType(Me.PageHeader.Controls(96), DataDynamics.ActiveReports.Line)
        Me.LineC04 = CType(Me.PageHeader.Controls(97), DataDynamics.ActiveReports.Line)
        Me.LineC05 = CType(Me.PageHeader.Controls(98), DataDynamics.ActiveReports.Line)
        Me.LineC06 = CType(Me.PageHeader.Controls(99), DataDynamics.ActiveReports.Line)
        Me.LineC07 = CType(Me.PageHeader.Controls(100), DataDynamics.ActiveReports.Line)
        Me.LineC08 = CType(Me.PageHeader.Controls(101), DataDynamics.ActiveReports.Line)
        Me.LineC09 = CType(Me.PageHeader.Controls(102), DataDynamics.ActiveReports.Line)
        Me.LineC10 = CType(Me.PageHeader.Controls(103), DataDynamics.ActiveReports.Line)
        Me.Line42 = CType(Me.PageHeader.Controls(104), DataDynamics.ActiveReports.Line)
        Me.Line43 = CType(Me.PageHeader.Controls(105), DataDynamics.ActiveReports.Line)
        Me.Line44 = CType(Me.PageHeader.Controls(106), DataDynamics.ActiveReports.Line)
        Me.Line45 = CType(Me.PageHeader.Controls(107), DataDynamics.ActiveReports.Line)
        Me.Line46 = CType(Me.PageHeader.Controls(108), DataDynamics.ActiveReports.Line)
        Me.Line47 = CType(Me.PageHeader.Controls(109), DataDynamics.ActiveReports.Line)
        Me.Line48 = CType(Me.PageHeader.Controls(110), DataDynamics.ActiveReports.Line)
        Me.Line49 = CType(Me.PageHeader.Controls(111), DataDynamics.ActiveReports.Line)
        Me.Line50 = CType(Me.PageHeader.Controls(112), DataDynamics.ActiveReports.Line)
        Me.Line51 = CType(Me.PageHeader.Controls(113), DataDynamics.ActiveReports.Line)
        Me.Line52 = CType(Me.PageHeader.Controls(114), DataDynamics.ActiveReports.Line)
        Me.Line53 = CType(Me.PageHeader.Controls(115), DataDynamics.ActiveReports.Line)
        Me.lblDATE = CType(Me.PageHeader.Controls(116), DataDynamics.ActiveReports.Label)
        ' From here to txt消化率, the header boxes display product totals. The code writes fields
        ' with matching names, not these boxes, so the link between each box and its field is held
        ' in the layout.
        Me.txt在庫日数 = CType(Me.PageHeader.Controls(117), DataDynamics.ActiveReports.TextBox)
        ' lblH10, lblH00 and lblH01 sit among the text boxes at indexes 118, 120 and 122. lblH02
        ' onwards start at 127, so the caption labels are not in name order within the section.
        Me.lblH10 = CType(Me.PageHeader.Controls(118), DataDynamics.ActiveReports.Label)
        Me.txtｱｲﾃﾑ = CType(Me.PageHeader.Controls(119), DataDynamics.ActiveReports.TextBox)
        Me.lblH00 = CType(Me.PageHeader.Controls(120), DataDynamics.ActiveReports.Label)
        Me.txtﾌﾞﾗﾝﾄﾞ = CType(Me.PageHeader.Controls(121), DataDynamics.ActiveReports.TextBox)
        Me.lblH01 = CType(Me.PageHeader.Controls(122), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(Me.PageHeader.Controls(123), DataDynamics.ActiveReports.Line)
        Me.Line1 = CType(Me.PageHeader.Controls(124), DataDynamics.ActiveReports.Line)
        Me.Line5 = CType(Me.PageHeader.Controls(125), DataDynamics.ActiveReports.Line)
        Me.Line = CType(Me.PageHeader.Controls(126), DataDynamics.ActiveReports.Line)
        Me.lblH02 = CType(Me.PageHeader.Controls(127), DataDynamics.ActiveReports.Label)
        Me.lblH03 = CType(Me.PageHeader.Controls(128), DataDynamics.ActiveReports.Label)
        Me.lblH04 = CType(Me.PageHeader.Controls(129), DataDynamics.ActiveReports.Label)
        Me.lblH05 = CType(Me.PageHeader.Controls(130), DataDynamics.ActiveReports.Label)
        Me.lblH06 = CType(Me.PageHeader.Controls(131), DataDynamics.ActiveReports.Label)
        Me.lblH07 = CType(Me.PageHeader.Controls(132), DataDynamics.ActiveReports.Label)
        Me.lblH08 = CType(Me.PageHeader.Controls(133), DataDynamics.ActiveReports.Label)
        Me.lblH09 = CType(Me.PageHeader.Controls(134), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(Me.PageHeader.Controls(135), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(Me.PageHeader.Controls(136), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(Me.PageHeader.Controls(137), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(Me.PageHeader.Controls(138), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(Me.PageHeader.Controls(139), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(Me.PageHeader.Controls(140), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(Me.PageHeader.Controls(141), DataDynamics.ActiveReports.Label)
        Me.lblH18 = CType(Me.PageHeader.Controls(142), DataDynamics.ActiveReports.Label)
        ' Sixteen total boxes occupy indexes 143 to 158, in the same relative order as subHeader編集
        ' reads the totals. txt在庫日数 is the exception and sits back at index 117.
        Me.txt品番 = CType(Me.PageHeader.Controls(143), DataDynamics.ActiveReports.TextBox)
        Me.txt商品名 = CType(Me.PageHeader.Controls(144), DataDynamics.ActiveReports.TextBox)
        Me.txt上代 = CType(Me.PageHeader.Controls(145), DataDynamics.ActiveReports.TextBox)
        Me.txt仕入数 = CType(Me.PageHeader.Controls(146), DataDynamics.ActiveReports.TextBox)
        Me.txt売数 = CType(Me.PageHeader.Controls(147), DataDynamics.ActiveReports.TextBox)
        Me.txt在庫数 = CType(Me.PageHeader.Controls(148), DataDynamics.ActiveReports.TextBox)
        Me.txt返品数 = CType(Me.PageHeader.Controls(149), DataDynamics.ActiveReports.TextBox)
        Me.txt下代率 = CType(Me.PageHeader.Controls(150), DataDynamics.ActiveReports.TextBox)
        Me.txtロス率 = CType(Me.PageHeader.Controls(151), DataDynamics.ActiveReports.TextBox)
        Me.txt粗利率 = CType(Me.PageHeader.Controls(152), DataDynamics.ActiveReports.TextBox)
        Me.txt仕入高 = CType(Me.PageHeader.Controls(153), DataDynamics.ActiveReports.TextBox)
        Me.txt実売 = CType(Me.PageHeader.Controls(154), DataDynamics.ActiveReports.TextBox)
        Me.txt粗利高 = CType(Me.PageHeader.Controls(155), DataDynamics.ActiveReports.TextBox)
        Me.txt回転日数1 = CType(Me.PageHeader.Controls(156), DataDynamics.ActiveReports.TextBox)
        Me.txt回転日数2 = CType(Me.PageHeader.Controls(157), DataDynamics.ActiveReports.TextBox)
        Me.txt消化率 = CType(Me.PageHeader.Controls(158), DataDynamics.ActiveReports.TextBox)
        ' The last nineteen header lines, indexes 159 to 177, are never changed by code. They
        ' close off the page header's expected control count.
        Me.Line32 = CType(Me.PageHeader.Controls(159), DataDynamics.ActiveReports.Line)
        Me.Line33 = CType(Me.PageHeader.Controls(160), DataDynamics.ActiveReports.Line)
        Me.Line34 = CType(Me.PageHeader.Controls(161), DataDynamics.ActiveReports.Line)
        Me.Line35 = CType(Me.PageHeader.Controls(162), DataDynamics.ActiveReports.Line)
        Me.Line36 = CType(Me.PageHeader.Controls(163), DataDynamics.ActiveReports.Line)
        Me.Line37 = CType(Me.PageHeader.Controls(164), DataDynamics.ActiveReports.Line)
        Me.Line38 = CType(Me.PageHeader.Controls(165), DataDynamics.ActiveReports.Line)
        Me.Line39 = CType(Me.PageHeader.Controls(166), DataDynamics.ActiveReports.Line)
        Me.Line40 = CType(Me.PageHeader.Controls(167), DataDynamics.ActiveReports.Line)
        Me.Line41 = CType(Me.PageHeader.Controls(168), DataDynamics.ActiveReports.Line)
        Me.Line88 = CType(Me.PageHeader.Controls(169), DataDynamics.ActiveReports.Line)
        Me.Line89 = CType(Me.PageHeader.Controls(170), DataDynamics.ActiveReports.Line)
        Me.Line90 = CType(Me.PageHeader.Controls(171), DataDynamics.ActiveReports.Line)
        Me.Line91 = CType(Me.PageHeader.Controls(172), DataDynamics.ActiveReports.Line)
        Me.Line92 = CType(Me.PageHeader.Controls(173), DataDynamics.ActiveReports.Line)
        Me.Line93 = CType(Me.PageHeader.Controls(174), DataDynamics.ActiveReports.Line)
        Me.Line94 = CType(Me.PageHeader.Controls(175), DataDynamics.ActiveReports.Line)
        Me.Line95 = CType(Me.PageHeader.Controls(176), DataDynamics.ActiveReports.Line)
        Me.Line96 = CType(Me.PageHeader.Controls(177), DataDynamics.ActiveReports.Line)
        ' Detail controls are counted from zero again, separately from the page header.
        Me.txt売01 = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        ' Value boxes for groups 1 to 8 occupy indexes 0 to 23 in sales, purchase, stock order.
        ' Group n starts at 3n - 3, so group 8 uses 21, 22 and 23.
        Me.txt仕01 = CType(Me.Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txt在01 = CType(Me.Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txt売02 = CType(Me.Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txt仕02 = CType(Me.Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txt在02 = CType(Me.Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txt売03 = CType(Me.Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txt仕03 = CType(Me.Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txt在03 = CType(Me.Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txt売04 = CType(Me.Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txt仕04 = CType(Me.Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txt在04 = CType(Me.Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txt売05 = CType(Me.Detail.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txt仕05 = CType(Me.Detail.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txt在05 = CType(Me.Detail.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txt売06 = CType(Me.Detail.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.txt仕06 = CType(Me.Detail.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.txt在06 = CType(Me.Detail.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.txt売07 = CType(Me.Detail.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txt仕07 = CType(Me.Detail.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txt在07 = CType(Me.Detail.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.txt売08 = CType(Me.Detail.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txt仕08 = CType(Me.Detail.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.txt在08 = CType(Me.Detail.Controls(23), DataDynamics.ActiveReports.TextBox)
        ' Two Line controls sit between the first eight groups and the last three. That pushes
        ' group 9's boxes to index 26 instead of 24.
        Me.Line4 = CType(Me.Detail.Controls(24), DataDynamics.ActiveReports.Line)
        Me.Line7 = CType(Me.Detail.Controls(25), DataDynamics.ActiveReports.Line)
        ' For groups 9 to 11 the start index is 3n - 1. Group 9 uses 26 to 28 and group 11 uses 32
        ' to 34.
        Me.txt売09 = CType(Me.Detail.Controls(26), DataDynamics.ActiveReports.TextBox)
        Me.txt仕09 = CType(Me.Detail.Controls(27), DataDynamics.ActiveReports.TextBox)
        Me.txt在09 = CType(Me.Detail.Controls(28), DataDynamics.ActiveReports.TextBox)
        Me.txt売10 = CType(Me.Detail.Controls(29), DataDynamics.ActiveReports.TextBox)
        Me.txt仕10 = CType(Me.Detail.Controls(30), DataDynamics.ActiveReports.TextBox)
        Me.txt在10 = CType(Me.Detail.Controls(31), DataDynamics.ActiveReports.TextBox)
        Me.txt売11 = CType(Me.Detail.Controls(32), DataDynamics.ActiveReports.TextBox)
        Me.txt仕11 = CType(Me.Detail.Controls(33), DataDynamics.ActiveReports.TextBox)
        Me.txt在11 = CType(Me.Detail.Controls(34), DataDynamics.ActiveReports.TextBox)
        ' Thirty-four Line controls fill indexes 35 to 68. lblWeek must come right after them at
        ' 69, so the detail section needs at least 70 controls.
        Me.Line54 = CType(Me.Detail.Controls(35), DataDynamics.ActiveReports.Line)
        Me.Line55 = CType(Me.Detail.Controls(36), DataDynamics.ActiveReports.Line)
        Me.Line56 = CType(Me.Detail.Controls(37), DataDynamics.ActiveReports.Line)
        Me.Line57 = CType(Me.Detail.Controls(38), DataDynamics.ActiveReports.Line)
        Me.Line58 = CType(Me.Detail.Controls(39), DataDynamics.ActiveReports.Line)
        Me.Line59 = CType(Me.Detail.Controls(40), DataDynamics.ActiveReports.Line)
        Me.Line60 = CType(Me.Detail.Controls(41), DataDynamics.ActiveReports.Line)
        Me.Line61 = CType(Me.Detail.Controls(42), DataDynamics.ActiveReports.Line)
        Me.Line62 = CType(Me.Detail.Controls(43), DataDynamics.ActiveReports.Line)
        Me.Line63 = CType(Me.Detail.Controls(44), DataDynamics.ActiveReports.Line)
        Me.Line64 = CType(Me.Detail.Controls(45), DataDynamics.ActiveReports.Line)
        Me.Line65 = CType(Me.Detail.Controls(46), DataDynamics.ActiveReports.Line)
        Me.Line66 = CType(Me.Detail.Controls(47), DataDynamics.ActiveReports.Line)
        Me.Line67 = CType(Me.Detail.Controls(48), DataDynamics.ActiveReports.Line)
        Me.Line68 = CType(Me.Detail.Controls(49), DataDynamics.ActiveReports.Line)
        Me.Line69 = CType(Me.Detail.Controls(50), DataDynamics.ActiveReports.Line)
        Me.Line70 = CType(Me.Detail.Controls(51), DataDynamics.ActiveReports.Line)
        Me.Line71 = CType(Me.Detail.Controls(52), DataDynamics.ActiveReports.Line)
        Me.Line72 = CType(Me.Detail.Controls(53), DataDynamics.ActiveReports.Line)
        Me.Line73 = CType(Me.Detail.Controls(54), DataDynamics.ActiveReports.Line)
        Me.Line74 = CType(Me.Detail.Controls(55), DataDynamics.ActiveReports.Line)
        Me.Line75 = CType(Me.Detail.Controls(56), DataDynamics.ActiveReports.Line)
        Me.Line76 = CType(Me.Detail.Controls(57), DataDynamics.ActiveReports.Line)
        Me.Line77 = CType(Me.Detail.Controls(58), DataDynamics.ActiveReports.Line)
        Me.Line78 = CType(Me.Detail.Controls(59), DataDynamics.ActiveReports.Line)
        Me.Line79 = CType(Me.Detail.Controls(60), DataDynamics.ActiveReports.Line)
        Me.Line80 = CType(Me.Detail.Controls(61), DataDynamics.ActiveReports.Line)
        Me.Line81 = CType(Me.Detail.Controls(62), DataDynamics.ActiveReports.Line)
        Me.Line82 = CType(Me.Detail.Controls(63), DataDynamics.ActiveReports.Line)
        Me.Line83 = CType(Me.Detail.Controls(64), DataDynamics.ActiveReports.Line)
        Me.Line84 = CType(Me.Detail.Controls(65), DataDynamics.ActiveReports.Line)
        Me.Line85 = CType(Me.Detail.Controls(66), DataDynamics.ActiveReports.Line)
        Me.Line86 = CType(Me.Detail.Controls(67), DataDynamics.ActiveReports.Line)
        Me.Line87 = CType(Me.Detail.Controls(68), DataDynamics.ActiveReports.Line)
        ' Detail_Format reads this label's text for the bookmark, so it must stay bound.
        Me.lblWeek = CType(Me.Detail.Controls(69), DataDynamics.ActiveReports.Label)
    End Sub

#Region "固有　その他のコントロール"

    ''' <summary>
    ''' These fields only reference controls owned by the loaded layout. They stay Nothing until
    ''' InitializeReport has run, so no code may touch them before the constructor finishes.
    ''' </summary>
    Private lblWeekHeader As DataDynamics.ActiveReports.Label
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
    Private Line6 As DataDynamics.ActiveReports.Line
    Private Line8 As DataDynamics.ActiveReports.Line
    Private Line9 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' subHeader編集 fills the colour labels. A blank label in a used group means it shares the
    ''' previous group's colour; a blank label in an unused group just means the group is empty.
    ''' </summary>
    Private lblColor01 As DataDynamics.ActiveReports.Label
    Private lblColor02 As DataDynamics.ActiveReports.Label
    Private lblColor03 As DataDynamics.ActiveReports.Label
    Private lblColor04 As DataDynamics.ActiveReports.Label
    Private lblColor05 As DataDynamics.ActiveReports.Label
    Private lblColor06 As DataDynamics.ActiveReports.Label
    Private lblColor07 As DataDynamics.ActiveReports.Label
    Private lblColor08 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' lblSize01 is always left blank because group 1 is the total. lblSize02 to lblSize11 show a
    ''' size name or the unregistered-code marker.
    ''' </summary>
    Private lblSize01 As DataDynamics.ActiveReports.Label
    Private lblSize02 As DataDynamics.ActiveReports.Label
    Private lblSize03 As DataDynamics.ActiveReports.Label
    Private lblSize04 As DataDynamics.ActiveReports.Label
    Private lblSize05 As DataDynamics.ActiveReports.Label
    Private lblSize06 As DataDynamics.ActiveReports.Label
    Private lblSize07 As DataDynamics.ActiveReports.Label
    Private lblSize08 As DataDynamics.ActiveReports.Label
    ''' <summary>
    ''' Every group's three captions come from the same three gudt項目Data entries (93 for sales, 92
    ''' for purchase, 94 for stock), so all printed groups carry identical caption text.
    ''' </summary>
    Private lbl売01 As DataDynamics.ActiveReports.Label
    Private lbl仕01 As DataDynamics.ActiveReports.Label
    Private lbl在01 As DataDynamics.ActiveReports.Label
    Private lbl売02 As DataDynamics.ActiveReports.Label
    Private lbl仕02 As DataDynamics.ActiveReports.Label
    Private lbl在02 As DataDynamics.ActiveReports.Label
    Private lbl売03 As DataDynamics.ActiveReports.Label
    Private lbl仕03 As DataDynamics.ActiveReports.Label
    Private lbl在03 As DataDynamics.ActiveReports.Label
    Private lbl売04 As DataDynamics.ActiveReports.Label
    Private lbl仕04 As DataDynamics.ActiveReports.Label
    Private lbl在04 As DataDynamics.ActiveReports.Label
    Private lbl売05 As DataDynamics.ActiveReports.Label
    Private lbl仕05 As DataDynamics.ActiveReports.Label
    Private lbl在05 As DataDynamics.ActiveReports.Label
    Private lbl売06 As DataDynamics.ActiveReports.Label
    Private lbl仕06 As DataDynamics.ActiveReports.Label
    Private lbl在06 As DataDynamics.ActiveReports.Label
    Private lbl売07 As DataDynamics.ActiveReports.Label
    Private lbl仕07 As DataDynamics.ActiveReports.Label
    Private lbl在07 As DataDynamics.ActiveReports.Label
    Private lbl売08 As DataDynamics.ActiveReports.Label
    Private lbl仕08 As DataDynamics.ActiveReports.Label
    Private lbl在08 As DataDynamics.ActiveReports.Label
    Private lblColor09 As DataDynamics.ActiveReports.Label
    Private lblColor10 As DataDynamics.ActiveReports.Label
    Private lblColor11 As DataDynamics.ActiveReports.Label
    Private lblSize09 As DataDynamics.ActiveReports.Label
    Private lblSize10 As DataDynamics.ActiveReports.Label
    Private lblSize11 As DataDynamics.ActiveReports.Label
    Private lbl売09 As DataDynamics.ActiveReports.Label
    Private lbl仕09 As DataDynamics.ActiveReports.Label
    Private lbl在09 As DataDynamics.ActiveReports.Label
    Private lbl売10 As DataDynamics.ActiveReports.Label
    Private lbl仕10 As DataDynamics.ActiveReports.Label
    Private lbl在10 As DataDynamics.ActiveReports.Label
    Private lbl売11 As DataDynamics.ActiveReports.Label
    Private lbl仕11 As DataDynamics.ActiveReports.Label
    Private lbl在11 As DataDynamics.ActiveReports.Label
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
    Private Line25 As DataDynamics.ActiveReports.Line
    Private Line26 As DataDynamics.ActiveReports.Line
    Private Line27 As DataDynamics.ActiveReports.Line
    Private Line28 As DataDynamics.ActiveReports.Line
    Private Line29 As DataDynamics.ActiveReports.Line
    Private Line30 As DataDynamics.ActiveReports.Line
    Private Line31 As DataDynamics.ActiveReports.Line
    ''' <summary>
    ''' LineC(n) separates heading group n from group n + 1. It is hidden when group n + 1 has the
    ''' same colour code as group n, and shown otherwise.
    ''' </summary>
    Private LineC01 As DataDynamics.ActiveReports.Line
    Private LineC02 As DataDynamics.ActiveReports.Line
    Private LineC03 As DataDynamics.ActiveReports.Line
    Private LineC04 As DataDynamics.ActiveReports.Line
    Private LineC05 As DataDynamics.ActiveReports.Line
    Private LineC06 As DataDynamics.ActiveReports.Line
    Private LineC07 As DataDynamics.ActiveReports.Line
    Private LineC08 As DataDynamics.ActiveReports.Line
    Private LineC09 As DataDynamics.ActiveReports.Line
    Private LineC10 As DataDynamics.ActiveReports.Line
    Private Line42 As DataDynamics.ActiveReports.Line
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
    Private Line53 As DataDynamics.ActiveReports.Line
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txt在庫日数 As DataDynamics.ActiveReports.TextBox
    ''' <summary>
    ''' lblH00 to lblH18 receive caption text from gudt項目Data entries 46 to 64 in subHeader編集. Text
    ''' boxes such as txt在庫日数 take values from the gdtb合計 total row.
    ''' </summary>
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private txtｱｲﾃﾑ As DataDynamics.ActiveReports.TextBox
    Private lblH00 As DataDynamics.ActiveReports.Label
    Private txtﾌﾞﾗﾝﾄﾞ As DataDynamics.ActiveReports.TextBox
    Private lblH01 As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Line5 As DataDynamics.ActiveReports.Line
    Private Line As DataDynamics.ActiveReports.Line
    Private lblH02 As DataDynamics.ActiveReports.Label
    Private lblH03 As DataDynamics.ActiveReports.Label
    Private lblH04 As DataDynamics.ActiveReports.Label
    Private lblH05 As DataDynamics.ActiveReports.Label
    Private lblH06 As DataDynamics.ActiveReports.Label
    Private lblH07 As DataDynamics.ActiveReports.Label
    Private lblH08 As DataDynamics.ActiveReports.Label
    Private lblH09 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private lblH18 As DataDynamics.ActiveReports.Label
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
    Private txt仕入高 As DataDynamics.ActiveReports.TextBox
    Private txt実売 As DataDynamics.ActiveReports.TextBox
    Private txt粗利高 As DataDynamics.ActiveReports.TextBox
    Private txt回転日数1 As DataDynamics.ActiveReports.TextBox
    Private txt回転日数2 As DataDynamics.ActiveReports.TextBox
    Private txt消化率 As DataDynamics.ActiveReports.TextBox
    Private Line32 As DataDynamics.ActiveReports.Line
    Private Line33 As DataDynamics.ActiveReports.Line
    Private Line34 As DataDynamics.ActiveReports.Line
    Private Line35 As DataDynamics.ActiveReports.Line
    Private Line36 As DataDynamics.ActiveReports.Line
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
    ''' <summary>
    ''' These detail boxes show one gdtb明細 row at a time. Their values come from the 売数nn, 仕入nn and
    ''' 在庫nn fields that FetchData resets on every call.
    ''' </summary>
    Private txt売01 As DataDynamics.ActiveReports.TextBox
    Private txt仕01 As DataDynamics.ActiveReports.TextBox
    Private txt在01 As DataDynamics.ActiveReports.TextBox
    Private txt売02 As DataDynamics.ActiveReports.TextBox
    Private txt仕02 As DataDynamics.ActiveReports.TextBox
    Private txt在02 As DataDynamics.ActiveReports.TextBox
    Private txt売03 As DataDynamics.ActiveReports.TextBox
    Private txt仕03 As DataDynamics.ActiveReports.TextBox
    Private txt在03 As DataDynamics.ActiveReports.TextBox
    Private txt売04 As DataDynamics.ActiveReports.TextBox
    Private txt仕04 As DataDynamics.ActiveReports.TextBox
    Private txt在04 As DataDynamics.ActiveReports.TextBox
    Private txt売05 As DataDynamics.ActiveReports.TextBox
    Private txt仕05 As DataDynamics.ActiveReports.TextBox
    Private txt在05 As DataDynamics.ActiveReports.TextBox
    Private txt売06 As DataDynamics.ActiveReports.TextBox
    Private txt仕06 As DataDynamics.ActiveReports.TextBox
    Private txt在06 As DataDynamics.ActiveReports.TextBox
    Private txt売07 As DataDynamics.ActiveReports.TextBox
    Private txt仕07 As DataDynamics.ActiveReports.TextBox
    Private txt在07 As DataDynamics.ActiveReports.TextBox
    Private txt売08 As DataDynamics.ActiveReports.TextBox
    Private txt仕08 As DataDynamics.ActiveReports.TextBox
    Private txt在08 As DataDynamics.ActiveReports.TextBox
    Private Line4 As DataDynamics.ActiveReports.Line
    Private Line7 As DataDynamics.ActiveReports.Line
    Private txt売09 As DataDynamics.ActiveReports.TextBox
    Private txt仕09 As DataDynamics.ActiveReports.TextBox
    Private txt在09 As DataDynamics.ActiveReports.TextBox
    Private txt売10 As DataDynamics.ActiveReports.TextBox
    Private txt仕10 As DataDynamics.ActiveReports.TextBox
    Private txt在10 As DataDynamics.ActiveReports.TextBox
    Private txt売11 As DataDynamics.ActiveReports.TextBox
    Private txt仕11 As DataDynamics.ActiveReports.TextBox
    Private txt在11 As DataDynamics.ActiveReports.TextBox
    Private Line54 As DataDynamics.ActiveReports.Line
    Private Line55 As DataDynamics.ActiveReports.Line
    Private Line56 As DataDynamics.ActiveReports.Line
    Private Line57 As DataDynamics.ActiveReports.Line
    Private Line58 As DataDynamics.ActiveReports.Line
    Private Line59 As DataDynamics.ActiveReports.Line
    Private Line60 As DataDynamics.ActiveReports.Line
    Private Line61 As DataDynamics.ActiveReports.Line
    Private Line62 As DataDynamics.ActiveReports.Line
    Private Line63 As DataDynamics.ActiveReports.Line
    Private Line64 As DataDynamics.ActiveReports.Line
    Private Line65 As DataDynamics.ActiveReports.Line
    Private Line66 As DataDynamics.ActiveReports.Line
    Private Line67 As DataDynamics.ActiveReports.Line
    Private Line68 As DataDynamics.ActiveReports.Line
    Private Line69 As DataDynamics.ActiveReports.Line
    Private Line70 As DataDynamics.ActiveReports.Line
    Private Line71 As DataDynamics.ActiveReports.Line
    Private Line72 As DataDynamics.ActiveReports.Line
    Private Line73 As DataDynamics.ActiveReports.Line
    Private Line74 As DataDynamics.ActiveReports.Line
    Private Line75 As DataDynamics.ActiveReports.Line
    Private Line76 As DataDynamics.ActiveReports.Line
    Private Line77 As DataDynamics.ActiveReports.Line
    Private Line78 As DataDynamics.ActiveReports.Line
    Private Line79 As DataDynamics.ActiveReports.Line
    Private Line80 As DataDynamics.ActiveReports.Line
    Private Line81 As DataDynamics.ActiveReports.Line
    Private Line82 As DataDynamics.ActiveReports.Line
    Private Line83 As DataDynamics.ActiveReports.Line
    Private Line84 As DataDynamics.ActiveReports.Line
    Private Line85 As DataDynamics.ActiveReports.Line
    Private Line86 As DataDynamics.ActiveReports.Line
    Private Line87 As DataDynamics.ActiveReports.Line
    Private lblWeek As DataDynamics.ActiveReports.Label
#End Region

    ''' <summary>
    ''' Runs once, before the first FetchData. It declares every field, stamps the program id,
    ''' version, sequence and print time, fills the whole page header, and sets the progress bar
    ''' maximum.
    ''' </summary>
    Private Sub RptSk0506_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize

        ' Every field name that subHeader編集 and FetchData write to must be declared here first.
        ' Values are only set after this list has run.
        Fields.Add("PGMID")
        ' Field names must match the strings used later exactly, half-width katakana in ｱｲﾃﾑ and
        ' ﾌﾞﾗﾝﾄﾞ included. A misspelt name in a later write would not reach the field declared
        ' here.
        Fields.Add("VER")
        Fields.Add("SEQ")
        ' DATE is stamped once with the time data initialisation ran. Every page of a long run
        ' therefore shows the same start time.
        Fields.Add("DATE")
        ' TITLE is only declared here. FetchData assigns it from gHeaderTitle on each fed row.
        Fields.Add("TITLE")
        ' The names from ｱｲﾃﾑ to 消化率 are the same strings as the gdtb合計 column names read in
        ' subHeader編集. Each field and its source column therefore share one name.
        Fields.Add("ｱｲﾃﾑ")
        Fields.Add("ﾌﾞﾗﾝﾄﾞ")
        Fields.Add("品番")
        Fields.Add("商品名")
        Fields.Add("上代")
        Fields.Add("仕入数")
        Fields.Add("売数")
        Fields.Add("在庫数")
        Fields.Add("返品数")
        Fields.Add("下代率")
        Fields.Add("在庫日数")
        Fields.Add("ロス率")
        Fields.Add("粗利率")
        Fields.Add("仕入高")
        Fields.Add("実売")
        Fields.Add("粗利高")
        Fields.Add("回転日数1")
        Fields.Add("回転日数2")
        Fields.Add("消化率")

        ' WEEK carries the row label chosen in FetchData.
        Fields.Add("WEEK")

        ' Eleven groups of sales, purchase and stock fields, one per column group of gdtb明細. Group
        ' 01 is the total and groups 02 to 11 are colour/size pairs, so at most ten pairs can
        ' print.
        Fields.Add("売数01")
        Fields.Add("仕入01")
        Fields.Add("在庫01")

        ' Field group nn pairs with value group nn in FetchData and with heading group nn in
        ' subHeader編集. Adding a group means changing all three places together, plus the layout's
        ' controls.
        Fields.Add("売数02")
        Fields.Add("仕入02")
        Fields.Add("在庫02")

        Fields.Add("売数03")
        Fields.Add("仕入03")
        Fields.Add("在庫03")

        Fields.Add("売数04")
        Fields.Add("仕入04")
        Fields.Add("在庫04")

        Fields.Add("売数05")
        Fields.Add("仕入05")
        Fields.Add("在庫05")

        Fields.Add("売数06")
        Fields.Add("仕入06")
        Fields.Add("在庫06")

        Fields.Add("売数07")
        Fields.Add("仕入07")
        Fields.Add("在庫07")

        Fields.Add("売数08")
        Fields.Add("仕入08")
        Fields.Add("在庫08")

        Fields.Add("売数09")
        Fields.Add("仕入09")
        Fields.Add("在庫09")

        Fields.Add("売数10")
        Fields.Add("仕入10")
        Fields.Add("在庫10")

        ' This is the last declared group. It matches FetchData's final test (more than 31
        ' columns) and subHeader編集's final test (more than 32 columns).
        Fields.Add("売数11")
        Fields.Add("仕入11")
        Fields.Add("在庫11")

        ' Stamped once, so these values are the same on every page.
        Fields("PGMID").Value = gstrPGMID
        ' gstrPGMID and gstrVER are read when DataInitialize runs, not when the report object is
        ' created. They must hold their values before the run starts.
        Fields("VER").Value = gstrVER
        ' "#0" always prints at least one digit, e.g. 0 prints as "0" and 42 as "42".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#0")
        ' The caption text sits inside the format pattern itself. yyyy, MM, dd, HH, mm and ss give
        ' a four-digit year and zero-padded month, day, 24-hour hour, minute and second.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Must come after the Fields.Add calls because it writes the header total fields. The
        ' header is filled only here, so every page repeats the same totals and headings.
        subHeader編集()

        ' Progress maximum is the number of detail rows; FetchData reports the position through
        ' element 1.
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    ''' <summary>
    ''' Feeds one gdtb明細 row per call and sets EOF True once all rows are used, which ends the
    ''' detail band. Row 0 is the total row; later rows are labelled as this week and the prior
    ''' weeks.
    ''' </summary>
    Private Sub RptSk0506_Out2_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        Dim lngCloumn As Integer = gdtb明細.Columns.Count
        Dim lngIndex As Integer
        Dim afldCDatas(0) As Object
        Dim afldSDatas(0) As Object

        lngIndex = 0

        ' True once every row has been fed. With zero rows it is true on the first call, so no
        ' detail row prints.
        If mintI > (mintDitailMax - 1) Then
            eArgs.EOF = True                                        '処理終了
            ' Leaving before the row fill means the final call changes no fields. It also leaves
            ' mintI and the progress values at their last fed values.
            Exit Sub
        End If


        ' Column 0 of the row is never printed; values start at column 1.
        mRow_M = gdtb明細.Rows(mintI)
        ' TITLE is set on every row from gHeaderTitle rather than once in DataInitialize.
        Fields("TITLE").Value = gHeaderTitle

        ' The labels assume row 0 is the total and rows 1 to 5 are this week and the four prior
        ' weeks. Any row past index 5 also prints as "－４".
        Select Case mintI
            ' Worked case with six rows: mintI runs 0 to 5 and the labels are ＴＴＬ, 当週, －１, －２, －３,
            ' －４. The seventh call finds 6 > 5 and sets EOF.
            Case 0
                Fields("WEEK").Value = "ＴＴＬ"
            Case 1
                Fields("WEEK").Value = "当週"
            Case 2
                Fields("WEEK").Value = "－１"
            Case 3
                Fields("WEEK").Value = "－２"
            Case 4
                Fields("WEEK").Value = "－３"
            Case Else
                Fields("WEEK").Value = "－４"
        End Select

        ' After column 0, columns come in groups of three: sales, purchases, stock. Group n (1 to
        ' 11) starts at column 3n - 2; for example, group 3 uses columns 7, 8 and 9. A group
        ' prints only when the table has more columns than its start index. Each test checks only
        ' the first column of its group, so the table must hold whole groups, that is 1 + 3 ×
        ' groups columns. Columns past 33 are ignored.
        If gdtb明細.Columns.Count > 1 Then
            ' "#,##0" groups thousands and drops decimals, e.g. 12345 prints as "12,345".
            Fields("売数01").Value = Format(mRow_M(1), "#,##0")
            Fields("仕入01").Value = Format(mRow_M(2), "#,##0")
            Fields("在庫01").Value = Format(mRow_M(3), "#,##0")

        Else
            ' Groups the table does not have are set to Nothing, so those columns print empty.
            Fields("売数01").Value = Nothing
            Fields("仕入01").Value = Nothing
            Fields("在庫01").Value = Nothing

        End If

        ' Only column 4 is tested for group 2. A table of exactly 4 columns (column 0 plus one
        ' group) fails 4 > 4, so only the total group prints values.
        If gdtb明細.Columns.Count > 4 Then
            Fields("売数02").Value = Format(mRow_M(4), "#,##0")
            Fields("仕入02").Value = Format(mRow_M(5), "#,##0")
            Fields("在庫02").Value = Format(mRow_M(6), "#,##0")

        Else
            Fields("売数02").Value = Nothing
            Fields("仕入02").Value = Nothing
            Fields("在庫02").Value = Nothing

        End If

        ' Example: a 10-column table (column 0 plus three groups) passes 10 > 7 and prints group 3
        ' from columns 7 to 9. The next test, 10 > 10, fails, so group 4 is cleared.
        If gdtb明細.Columns.Count > 7 Then
            Fields("売数03").Value = Format(mRow_M(7), "#,##0")
            Fields("仕入03").Value = Format(mRow_M(8), "#,##0")
            Fields("在庫03").Value = Format(mRow_M(9), "#,##0")

        Else
            Fields("売数03").Value = Nothing
            Fields("仕入03").Value = Nothing
            Fields("在庫03").Value = Nothing

        End If

        ' Group 4 reads columns 10 to 12. A 13-column table is the smallest that fills it.
        If gdtb明細.Columns.Count > 10 Then
            Fields("売数04").Value = Format(mRow_M(10), "#,##0")
            Fields("仕入04").Value = Format(mRow_M(11), "#,##0")
            Fields("在庫04").Value = Format(mRow_M(12), "#,##0")

        Else
            Fields("売数04").Value = Nothing
            Fields("仕入04").Value = Nothing
            Fields("在庫04").Value = Nothing

        End If

        ' Each branch writes all three fields of its group either way. A value from an earlier row
        ' can therefore never carry over into a group the table lacks.
        If gdtb明細.Columns.Count > 13 Then
            Fields("売数05").Value = Format(mRow_M(13), "#,##0")
            Fields("仕入05").Value = Format(mRow_M(14), "#,##0")
            Fields("在庫05").Value = Format(mRow_M(15), "#,##0")
        Else
            Fields("売数05").Value = Nothing
            Fields("仕入05").Value = Nothing
            Fields("在庫05").Value = Nothing

        End If

        ' The thresholds step by three (1, 4, 7 and so on up to 31). The test for group n is
        ' Columns.Count > 3n - 2, matching the group's first column.
        If gdtb明細.Columns.Count > 16 Then
            Fields("売数06").Value = Format(mRow_M(16), "#,##0")
            Fields("仕入06").Value = Format(mRow_M(17), "#,##0")
            Fields("在庫06").Value = Format(mRow_M(18), "#,##0")

        Else
            Fields("売数06").Value = Nothing
            Fields("仕入06").Value = Nothing
            Fields("在庫06").Value = Nothing

        End If

        ' Group 7 reads columns 19 to 21. A 22-column table, which holds seven groups, is the
        ' smallest that prints it.
        If gdtb明細.Columns.Count > 19 Then
            Fields("売数07").Value = Format(mRow_M(19), "#,##0")
            Fields("仕入07").Value = Format(mRow_M(20), "#,##0")
            Fields("在庫07").Value = Format(mRow_M(21), "#,##0")

        Else
            Fields("売数07").Value = Nothing
            Fields("仕入07").Value = Nothing
            Fields("在庫07").Value = Nothing

        End If

        ' Group 8 is the last of the first eight value boxes in the detail section. Groups 9 to 11
        ' follow after the two separating lines in the layout.
        If gdtb明細.Columns.Count > 22 Then
            Fields("売数08").Value = Format(mRow_M(22), "#,##0")
            Fields("仕入08").Value = Format(mRow_M(23), "#,##0")
            Fields("在庫08").Value = Format(mRow_M(24), "#,##0")

        Else
            Fields("売数08").Value = Nothing
            Fields("仕入08").Value = Nothing
            Fields("在庫08").Value = Nothing

        End If

        ' Group 9 reads columns 25 to 27. Its heading in subHeader編集 is keyed by column 26.
        If gdtb明細.Columns.Count > 25 Then
            Fields("売数09").Value = Format(mRow_M(25), "#,##0")
            Fields("仕入09").Value = Format(mRow_M(26), "#,##0")
            Fields("在庫09").Value = Format(mRow_M(27), "#,##0")

        Else
            Fields("売数09").Value = Nothing
            Fields("仕入09").Value = Nothing
            Fields("在庫09").Value = Nothing

        End If

        ' Group 10 reads columns 28 to 30, the last set before the final group. Its heading is
        ' keyed by column 29.
        If gdtb明細.Columns.Count > 28 Then
            Fields("売数10").Value = Format(mRow_M(28), "#,##0")
            Fields("仕入10").Value = Format(mRow_M(29), "#,##0")
            Fields("在庫10").Value = Format(mRow_M(30), "#,##0")

        Else
            Fields("売数10").Value = Nothing
            Fields("仕入10").Value = Nothing
            Fields("在庫10").Value = Nothing

        End If

        ' Group 11 is the last; a twelfth group in gdtb明細 gets neither values nor a heading.
        If gdtb明細.Columns.Count > 31 Then
            Fields("売数11").Value = Format(mRow_M(31), "#,##0")
            Fields("仕入11").Value = Format(mRow_M(32), "#,##0")
            Fields("在庫11").Value = Format(mRow_M(33), "#,##0")

        Else
            Fields("売数11").Value = Nothing
            Fields("仕入11").Value = Nothing
            Fields("在庫11").Value = Nothing

        End If

        ' Advanced only after all fields are filled, so Detail_Format for this row sees the
        ' incremented value.
        mintI = mintI + 1
        ' Position is the count of rows fed so far; on the last row it equals mcntFPintPbar(0).
        gcntFP.mcntFPintPbar(1) = mintI
        ' Runs once for each fed row and never on the EOF call, so it runs exactly mintDitailMax
        ' times per report.
        gcntFP.cntsubFP_Disp(6)

        ' EOF is set False explicitly for every fed row. The band then prints this row's fields
        ' and FetchData is raised again for the next one.
        eArgs.EOF = False
    End Sub

    ''' <summary>
    ''' Runs for each detail row after FetchData has filled it.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' Adds one bookmark per detail row, captioned with lblWeek's text.
        Detail.AddBookmark("(週：" & lblWeek.Text & ")")

        ' mintI is already one past the current row. Rows at even index (ＴＴＬ, －１, －３) stay plain
        ' and rows at odd index (当週, －２, －４) are shaded. For example, row 1 is formatted with
        ' mintI = 2, so it is shaded.
        If (mintI Mod 2) = 0 Then
            ' Gainsboro is a light grey from System.Drawing. It fills the whole detail section
            ' behind its text boxes and lines.
            Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            ' The section's BackColor persists from row to row, so it must be reset here. Nothing
            ' for a Color is Color.Empty, which clears the shading left by the previous row.
            Detail.BackColor = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills the page header once. Caption labels come from gudt項目Data, product totals from row 0
    ''' of gdtb合計, and the colour/size headings of each gdtb明細 column group from the column names.
    ''' </summary>
    Private Sub subHeader編集()

        ' W_Row is reused for every colour and size lookup and is overwritten before each test. A
        ' result from one group therefore never leaks into the next.
        Dim W_Row As DataRow
        ' Rows.Find with an object array expects one value per primary-key column. A
        ' single-element array matches the one-column keys of gdtbカラー and gdtbサイズ.
        Dim findKEY(0) As Object


        ' モデル名（ﾍｯﾀﾞｰ２）
        lblH00.Text = gudt項目Data(46).mstrName.TrimEnd
        ' Label lblHn takes entry 46 + n, with one exception: lblH02 takes 49 and lblH03 takes 48.
        ' TrimEnd drops trailing spaces, and an entry whose mstrName is Nothing would throw here.
        lblH01.Text = gudt項目Data(47).mstrName.TrimEnd
        lblH02.Text = gudt項目Data(49).mstrName.TrimEnd
        lblH03.Text = gudt項目Data(48).mstrName.TrimEnd
        lblH04.Text = gudt項目Data(50).mstrName.TrimEnd
        lblH05.Text = gudt項目Data(51).mstrName.TrimEnd
        lblH06.Text = gudt項目Data(52).mstrName.TrimEnd
        lblH07.Text = gudt項目Data(53).mstrName.TrimEnd
        lblH08.Text = gudt項目Data(54).mstrName.TrimEnd
        lblH09.Text = gudt項目Data(55).mstrName.TrimEnd
        lblH10.Text = gudt項目Data(56).mstrName.TrimEnd
        lblH11.Text = gudt項目Data(57).mstrName.TrimEnd
        lblH12.Text = gudt項目Data(58).mstrName.TrimEnd
        lblH13.Text = gudt項目Data(59).mstrName.TrimEnd
        lblH14.Text = gudt項目Data(60).mstrName.TrimEnd
        lblH15.Text = gudt項目Data(61).mstrName.TrimEnd
        lblH16.Text = gudt項目Data(62).mstrName.TrimEnd
        lblH17.Text = gudt項目Data(63).mstrName.TrimEnd
        lblH18.Text = gudt項目Data(64).mstrName.TrimEnd

        ' The week column heading is a fixed literal rather than an entry from gudt項目Data.
        lblWeekHeader.Text = "週"


        ' Only row 0 is read. gdtb合計 must hold at least one row; extra rows are ignored.
        With gdtb合計
            ' ｱｲﾃﾑ, ﾌﾞﾗﾝﾄﾞ, 品番 and 商品名 are copied as stored, with no Format. A row with zero rows
            ' in gdtb合計 makes Rows(0) throw before any header is filled.
            Fields("ｱｲﾃﾑ").Value = .Rows(0)("ｱｲﾃﾑ")
            Fields("ﾌﾞﾗﾝﾄﾞ").Value = .Rows(0)("ﾌﾞﾗﾝﾄﾞ")
            Fields("品番").Value = .Rows(0)("品番")
            Fields("商品名").Value = .Rows(0)("商品名")
            ' 上代 and the four counts use "#,##0", e.g. 1234567 prints as "1,234,567" and 12.6
            ' rounds to "13".
            Fields("上代").Value = Format(.Rows(0)("上代"), "#,##0")
            Fields("仕入数").Value = Format(.Rows(0)("仕入数"), "#,##0")
            Fields("売数").Value = Format(.Rows(0)("売数"), "#,##0")
            Fields("在庫数").Value = Format(.Rows(0)("在庫数"), "#,##0")
            Fields("返品数").Value = Format(.Rows(0)("返品数"), "#,##0")
            ' Rates print with two decimals, e.g. 12.5 prints as "12.50".
            Fields("下代率").Value = Format(.Rows(0)("下代率"), "#,##0.00")
            ' "#0" prints no thousands separator and no decimals.
            Fields("在庫日数").Value = Format(.Rows(0)("在庫日数"), "#0")
            ' ロス率 and 粗利率 use the same two-decimal pattern as 下代率. A negative value keeps its
            ' sign, e.g. -3.456 prints as "-3.46".
            Fields("ロス率").Value = Format(.Rows(0)("ロス率"), "#,##0.00")
            Fields("粗利率").Value = Format(.Rows(0)("粗利率"), "#,##0.00")
            ' Money totals drop decimals through rounding, e.g. 98765.4 prints as "98,765".
            Fields("仕入高").Value = Format(.Rows(0)("仕入高"), "#,##0")
            Fields("実売").Value = Format(.Rows(0)("実売"), "#,##0")
            Fields("粗利高").Value = Format(.Rows(0)("粗利高"), "#,##0")
            ' 回転日数1 and 回転日数2 print with two decimals, unlike 在庫日数, which prints as a whole
            ' number.
            Fields("回転日数1").Value = Format(.Rows(0)("回転日数1"), "#,##0.00")
            Fields("回転日数2").Value = Format(.Rows(0)("回転日数2"), "#,##0.00")
            Fields("消化率").Value = Format(.Rows(0)("消化率"), "#,##0.00")
        End With

        ' Each heading group is keyed by its middle column: index 3n - 1 for group n, that is 2,
        ' 5, 8 and so on up to 32. The column name holds the colour code in characters 2 to 5 and
        ' the size code in characters 6 to 9 (Mid is one-based). For a name "X00120034", the
        ' colour is "0012" and the size is "0034".
        With gdtb明細
            'ｶﾗｰ・サイズ
            If .Columns.Count > 2 Then
                ' Group 1 is the product total, so no colour or size lookup is done for it. Both
                ' this test and FetchData's test for group 1 hold for any table of whole groups.
                lblColor01.Text = "ＴＴＬ"
                ' No size applies to the total group, so its size heading stays blank while its
                ' colour heading is the fixed ＴＴＬ.
                lblSize01.Text = Nothing
                ' The captions are sales from entry 93, purchase from entry 92 and stock from
                ' entry 94. Groups 2 to 11 repeat exactly these three entries.
                lbl売01.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕01.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在01.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                ' An unused group's headings are cleared so its empty columns carry no caption.
                lblColor01.Text = Nothing
                lblSize01.Text = Nothing
                lbl売01.Text = Nothing
                lbl仕01.Text = Nothing
                lbl在01.Text = Nothing

            End If

            ' Groups 2 to 11 repeat the same steps. Each moves the column index on by three and
            ' uses the next labels and divider line.
            If (.Columns.Count > 5) Then
                ' When this group has the same colour as the previous group, the colour heading is
                ' left blank and the divider before it (LineC01 here) is hidden, so one colour
                ' heading spans all its sizes. Only adjacent groups are merged, so each colour
                ' shows once only if the columns are ordered by colour. Group 2 compares with
                ' column 2, the middle column of the total group.
                If Mid(.Columns(5).ColumnName, 2, 4) = Mid(.Columns(2).ColumnName, 2, 4) Then
                    lblColor02.Text = Nothing
                    LineC01.Visible = False
                Else
                    ' Rows.Find takes the primary key values in order. gdtbカラー needs a one-column
                    ' primary key on the code, otherwise Find throws MissingPrimaryKeyException.
                    findKEY(0) = Mid(.Columns(5).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    ' An unknown colour code still prints, as "* 未登録(code) *", so a missing master
                    ' row shows up on the report instead of stopping it.
                    If W_Row Is Nothing Then
                        lblColor02.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        ' Column 1 of the master row holds the display name.
                        lblColor02.Text = W_Row(1).ToString
                    End If
                    ' The divider is set on both branches. After a merge hides it, only this
                    ' branch makes it visible again, instead of leaving the layout's own setting
                    ' in place.
                    LineC01.Visible = True
                End If
                ' Size is never merged with the previous group; every group shows its own size
                ' heading. gdtbサイズ needs the same one-column primary key as gdtbカラー.
                findKEY(0) = Mid(.Columns(5).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    ' An unknown size code prints the same marker form as an unknown colour, so
                    ' both kinds of missing master row show up on the report.
                    lblSize02.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize02.Text = W_Row(1).ToString
                End If

                lbl売02.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕02.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在02.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                ' A group the table does not have gets blank headings. Its divider line keeps
                ' whatever visibility the layout gives it.
                lblColor02.Text = Nothing
                lblSize02.Text = Nothing
                lbl売02.Text = Nothing
                lbl仕02.Text = Nothing
                lbl在02.Text = Nothing

            End If

            ' Group 3 is keyed by column 8 and compared with column 5, the key column of group 2.
            ' Its divider is LineC02.
            If (.Columns.Count > 8) Then
                ' Example: if columns 5 and 8 are named "X00120034" and "X00120036", both give
                ' colour "0012". lblColor03 then stays blank and LineC02 is hidden, while
                ' lblSize03 still looks up size "0036".
                If Mid(.Columns(8).ColumnName, 2, 4) = Mid(.Columns(5).ColumnName, 2, 4) Then
                    lblColor03.Text = Nothing
                    LineC02.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(8).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor03.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor03.Text = W_Row(1).ToString
                    End If
                    LineC02.Visible = True
                End If
                findKEY(0) = Mid(.Columns(8).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize03.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize03.Text = W_Row(1).ToString
                End If

                lbl売03.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕03.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在03.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                lblColor03.Text = Nothing
                lblSize03.Text = Nothing
                lbl売03.Text = Nothing
                lbl仕03.Text = Nothing
                lbl在03.Text = Nothing

            End If

            ' Group 4 is keyed by column 11 against column 8, with divider LineC03. It needs at
            ' least 12 columns, while FetchData prints its values from 11 columns upward.
            If (.Columns.Count > 11) Then
                If Mid(.Columns(11).ColumnName, 2, 4) = Mid(.Columns(8).ColumnName, 2, 4) Then
                    lblColor04.Text = Nothing
                    LineC03.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(11).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor04.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor04.Text = W_Row(1).ToString
                    End If
                    LineC03.Visible = True
                End If
                findKEY(0) = Mid(.Columns(11).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize04.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize04.Text = W_Row(1).ToString
                End If

                lbl売04.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕04.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在04.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                lblColor04.Text = Nothing
                lblSize04.Text = Nothing
                lbl売04.Text = Nothing
                lbl仕04.Text = Nothing
                lbl在04.Text = Nothing

            End If

            ' Example: a 16-column table holds five groups. This test passes (16 > 14) and group
            ' 6's test fails (16 > 17 is false), so headings stop after group 5.
            If .Columns.Count > 14 Then

                If Mid(.Columns(14).ColumnName, 2, 4) = Mid(.Columns(11).ColumnName, 2, 4) Then
                    lblColor05.Text = Nothing
                    LineC04.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(14).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor05.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor05.Text = W_Row(1).ToString
                    End If
                    LineC04.Visible = True
                End If
                findKEY(0) = Mid(.Columns(14).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize05.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize05.Text = W_Row(1).ToString
                End If

                lbl売05.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕05.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在05.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                lblColor05.Text = Nothing
                lblSize05.Text = Nothing
                lbl売05.Text = Nothing
                lbl仕05.Text = Nothing
                lbl在05.Text = Nothing

            End If

            ' Group 6 is keyed by column 17 against column 14, with divider LineC05.
            If .Columns.Count > 17 Then

                If Mid(.Columns(17).ColumnName, 2, 4) = Mid(.Columns(14).ColumnName, 2, 4) Then
                    lblColor06.Text = Nothing
                    LineC05.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(17).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor06.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor06.Text = W_Row(1).ToString
                    End If
                    LineC05.Visible = True
                End If
                findKEY(0) = Mid(.Columns(17).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize06.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize06.Text = W_Row(1).ToString
                End If

                lbl売06.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕06.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在06.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                lblColor06.Text = Nothing
                lblSize06.Text = Nothing
                lbl売06.Text = Nothing
                lbl仕06.Text = Nothing
                lbl在06.Text = Nothing

            End If

            ' Group 7 is keyed by column 20 against column 17, with divider LineC06.
            If .Columns.Count > 20 Then

                If Mid(.Columns(20).ColumnName, 2, 4) = Mid(.Columns(17).ColumnName, 2, 4) Then
                    lblColor07.Text = Nothing
                    LineC06.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(20).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor07.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor07.Text = W_Row(1).ToString
                    End If
                    LineC06.Visible = True
                End If
                findKEY(0) = Mid(.Columns(20).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize07.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize07.Text = W_Row(1).ToString
                End If

                lbl売07.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕07.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在07.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                lblColor07.Text = Nothing
                lblSize07.Text = Nothing
                lbl売07.Text = Nothing
                lbl仕07.Text = Nothing
                lbl在07.Text = Nothing

            End If

            ' Group 8 is keyed by column 23 against column 20, with divider LineC07. It is the
            ' last group whose labels sit in the first block of header controls.
            If .Columns.Count > 23 Then

                If Mid(.Columns(23).ColumnName, 2, 4) = Mid(.Columns(20).ColumnName, 2, 4) Then
                    lblColor08.Text = Nothing
                    LineC07.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(23).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor08.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor08.Text = W_Row(1).ToString
                    End If
                    LineC07.Visible = True
                End If
                findKEY(0) = Mid(.Columns(23).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize08.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize08.Text = W_Row(1).ToString
                End If

                lbl売08.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕08.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在08.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                lblColor08.Text = Nothing
                lblSize08.Text = Nothing
                lbl売08.Text = Nothing
                lbl仕08.Text = Nothing
                lbl在08.Text = Nothing

            End If

            ' Group 9 is keyed by column 26 against column 23, with divider LineC08. A colour run
            ' crossing from group 8 into group 9 is still merged, because the comparison looks
            ' only at adjacent columns.
            If .Columns.Count > 26 Then

                If Mid(.Columns(26).ColumnName, 2, 4) = Mid(.Columns(23).ColumnName, 2, 4) Then
                    lblColor09.Text = Nothing
                    LineC08.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(26).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor09.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor09.Text = W_Row(1).ToString
                    End If
                    LineC08.Visible = True
                End If
                findKEY(0) = Mid(.Columns(26).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize09.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize09.Text = W_Row(1).ToString
                End If

                lbl売09.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕09.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在09.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                lblColor09.Text = Nothing
                lblSize09.Text = Nothing
                lbl売09.Text = Nothing
                lbl仕09.Text = Nothing
                lbl在09.Text = Nothing

            End If

            ' Group 10 is keyed by column 29 against column 26, with divider LineC09.
            If .Columns.Count > 29 Then

                If Mid(.Columns(29).ColumnName, 2, 4) = Mid(.Columns(26).ColumnName, 2, 4) Then
                    lblColor10.Text = Nothing
                    LineC09.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(29).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor10.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor10.Text = W_Row(1).ToString
                    End If
                    LineC09.Visible = True
                End If
                findKEY(0) = Mid(.Columns(29).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize10.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize10.Text = W_Row(1).ToString
                End If

                lbl売10.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕10.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在10.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                lblColor10.Text = Nothing
                lblSize10.Text = Nothing
                lbl売10.Text = Nothing
                lbl仕10.Text = Nothing
                lbl在10.Text = Nothing

            End If

            ' Last heading group; it matches the eleventh value group in FetchData.
            If .Columns.Count > 32 Then

                ' The comparison with column 29 merges group 11 with group 10 only. A colour
                ' shared by groups 9, 10 and 11 shows one heading, on group 9, and hides LineC09
                ' and LineC10.
                If Mid(.Columns(32).ColumnName, 2, 4) = Mid(.Columns(29).ColumnName, 2, 4) Then
                    lblColor11.Text = Nothing
                    LineC10.Visible = False
                Else
                    findKEY(0) = Mid(.Columns(32).ColumnName, 2, 4)
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor11.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                    Else
                        lblColor11.Text = W_Row(1).ToString
                    End If
                    LineC10.Visible = True
                End If
                findKEY(0) = Mid(.Columns(32).ColumnName, 6, 4)
                W_Row = gdtbサイズ.Rows.Find(findKEY)
                If W_Row Is Nothing Then
                    lblSize11.Text = "* 未登録(" & Format(findKEY(0), "0000") & ") *"
                Else
                    lblSize11.Text = W_Row(1).ToString
                End If

                lbl売11.Text = gudt項目Data(93).mstrName.TrimEnd
                lbl仕11.Text = gudt項目Data(92).mstrName.TrimEnd
                lbl在11.Text = gudt項目Data(94).mstrName.TrimEnd

            Else
                ' This branch runs when the table has at most 32 columns, that is ten or fewer
                ' whole groups, so the eleventh heading group stays blank.
                lblColor11.Text = Nothing
                lblSize11.Text = Nothing
                lbl売11.Text = Nothing
                lbl仕11.Text = Nothing
                lbl在11.Text = Nothing

            End If
        End With
    End Sub


End Class
