''' <summary>
''' 週間色別売上数 の帳票（1 品番）。ページヘッダーに品番の合計とカラー別の見出し、明細に gdtb明細 の
''' 1 行（ＴＴＬ・当週・－１～－４）ずつを出す。RptSK5006SKU_Out と同じ作りで、サイズ行の無いカラー
''' だけの列グループ（売, 仕, 在）を扱う。データソースは無く、FetchData で手渡しする。
''' </summary>
Public Class RptSK5006Color_Out
    Inherits DataDynamics.ActiveReports.ActiveReport

    '｢Do Loop｣制御用(ActiveReport専用)　FetchData で進めるだけで戻さない（1 インスタンス 1 回の実行）
    Dim mintI As Integer
    '明細の行数　作成時に読むので gdtb明細 は New の前に設定しておくこと
    Dim mintDitailMax As Integer = gdtb明細.Rows.Count

    '列グループの最大数（ＴＴＬ + カラー 10）
    Private Const mintGroupMax As Integer = 11

    'ﾍｯﾀﾞｰ２の項目（gdtb合計 の列名＝フィールド名）と書式（"" はそのまま）　見出しは gudt項目Data(46～64)
    Private ReadOnly mstr項目() As String = {"ｱｲﾃﾑ", "ﾌﾞﾗﾝﾄﾞ", "品番", "商品名", "上代", "仕入数", "売数", "在庫数", "返品数", _
                                            "下代率", "在庫日数", "ロス率", "粗利率", "仕入高", "実売", "粗利高", "回転日数1", "回転日数2", "消化率"}
    ''' <summary>
    ''' Paired index by index with mstr項目, lblH and gudt項目Data(46 + index). For example, entry 9
    ''' formats 0.456 as 0.46, and an empty entry copies the value unformatted.
    ''' </summary>
    Private ReadOnly mstr書式() As String = {"", "", "", "", "#,##0", "#,##0", "#,##0", "#,##0", "#,##0", _
                                            "#,##0.00", "#0", "#,##0.00", "#,##0.00", "#,##0", "#,##0", "#,##0", "#,##0.00", "#,##0.00", "#,##0.00"}

    Public Sub New()
        MyBase.New()

        ' Field initialisers run right after MyBase.New, so mintDitailMax has already read gdtb明細
        ' by this point, and New throws if that table is Nothing.
        InitializeReport()

    End Sub

    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter

#Region "固有　その他のコントロール"
    Private lblWeekHeader As DataDynamics.ActiveReports.Label
    'lblH00～lblH18（ﾍｯﾀﾞｰ２の見出し）
    Private lblH(18) As DataDynamics.ActiveReports.Label
    'lblColor01～lblColor11（列グループのカラー名）
    Private lblColor(mintGroupMax - 1) As DataDynamics.ActiveReports.Label
    'lbl売NN, lbl仕NN, lbl在NN（列グループの小見出し）
    Private lbl売(mintGroupMax - 1) As DataDynamics.ActiveReports.Label
    Private lbl仕(mintGroupMax - 1) As DataDynamics.ActiveReports.Label
    Private lbl在(mintGroupMax - 1) As DataDynamics.ActiveReports.Label
    Private lblWeek As DataDynamics.ActiveReports.Label
#End Region

    ''' <summary>
    ''' レイアウトを読み、コードで触るコントロールを並び順（インデックス）で取る。
    ''' PageHeader: 0 lblWeekHeader, 1～19 lblH00～18, 20～30 lblColor01～11, 31～63 (lbl売, lbl仕, lbl在)×11
    ''' Detail: 0 lblWeek　それより後ろ（DataField で結ぶテキストボックス、線など）はコードで触らない。
    ''' </summary>
    Public Sub InitializeReport()
        Dim intI As Integer

        ' Controls are taken below by their position in this embedded layout, so reordering
        ' controls in the layout moves every index and can make a cast throw.
        Me.LoadLayout(Me.GetType(), "SK5006.RptSK5006Color_Out.rpx")
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)

        Me.lblWeekHeader = CType(Me.PageHeader.Controls(0), DataDynamics.ActiveReports.Label)
        For intI = 0 To 18
            Me.lblH(intI) = CType(Me.PageHeader.Controls(1 + intI), DataDynamics.ActiveReports.Label)
        Next
        For intI = 0 To mintGroupMax - 1
            Me.lblColor(intI) = CType(Me.PageHeader.Controls(20 + intI), DataDynamics.ActiveReports.Label)
            ' Each group has three labels in a row: group 2 takes 売, 仕 and 在 from controls 37, 38
            ' and 39.
            Me.lbl売(intI) = CType(Me.PageHeader.Controls(31 + intI * 3), DataDynamics.ActiveReports.Label)
            Me.lbl仕(intI) = CType(Me.PageHeader.Controls(32 + intI * 3), DataDynamics.ActiveReports.Label)
            Me.lbl在(intI) = CType(Me.PageHeader.Controls(33 + intI * 3), DataDynamics.ActiveReports.Label)
        Next
        ' Detail_Format がブックマークに使う
        Me.lblWeek = CType(Me.Detail.Controls(0), DataDynamics.ActiveReports.Label)
    End Sub

    ''' <summary>
    ''' 最初の FetchData の前に 1 回。フィールド定義、PGMID・VER・SEQ・印字日時、ページヘッダー、
    ''' プログレスバーの最大値。
    ''' </summary>
    Private Sub RptSK5006Color_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DataInitialize
        Dim intI As Integer

        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        For intI = 0 To mstr項目.Length - 1
            Fields.Add(mstr項目(intI))
        Next
        Fields.Add("WEEK")
        '売数NN, 仕入NN, 在庫NN（NN = 01～11）
        For intI = 1 To mintGroupMax
            ' Format gives two digits, so group 1 is 売数01 and group 11 is 売数11.
            Fields.Add("売数" & Format(intI, "00"))
            Fields.Add("仕入" & Format(intI, "00"))
            Fields.Add("在庫" & Format(intI, "00"))
        Next

        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#0")
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")

        ' Header values are set once here, before the first FetchData, so gdtb合計 must already hold
        ' row 0.
        subHeader編集()

        'プログレースバー用カウント
        gcntFP.mcntFPintPbar(0) = mintDitailMax

    End Sub

    ''' <summary>
    ''' gdtb明細 を 1 行ずつ渡し、全行渡したら EOF。列 0（ﾀｲﾄﾙ）は出さず、列 1 から 3 列ずつ
    ''' （売, 仕, 在）が列グループ n（列 3n-2, 3n-1, 3n）。表に無いグループは空欄。
    ''' </summary>
    Private Sub RptSK5006Color_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles Me.FetchData
        Dim mRow_M As DataRow
        Dim intN As Integer
        Dim strNN As String

        ' With zero rows, the first call ends the report and no detail is printed.
        If mintI > (mintDitailMax - 1) Then
            eArgs.EOF = True                                        '処理終了
            Exit Sub
        End If

        mRow_M = gdtb明細.Rows(mintI)
        Fields("TITLE").Value = gHeaderTitle

        '行 0 は ＴＴＬ、1 は当週、2～5 は 1～4 週前
        Select Case mintI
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
            ' Row 5 and any later row are all labelled －４.
            Case Else
                Fields("WEEK").Value = "－４"
        End Select

        For intN = 1 To mintGroupMax
            strNN = Format(intN, "00")
            ' Only the group's first column is tested, so the table must hold its columns in
            ' complete threes. Example: group 3 needs more than 7 columns and reads columns 7, 8
            ' and 9. Column 0 is never printed.
            If gdtb明細.Columns.Count > intN * 3 - 2 Then
                Fields("売数" & strNN).Value = Format(mRow_M(intN * 3 - 2), "#,##0")
                Fields("仕入" & strNN).Value = Format(mRow_M(intN * 3 - 1), "#,##0")
                Fields("在庫" & strNN).Value = Format(mRow_M(intN * 3), "#,##0")
            Else
                Fields("売数" & strNN).Value = Nothing
                Fields("仕入" & strNN).Value = Nothing
                Fields("在庫" & strNN).Value = Nothing
            End If
        Next

        mintI = mintI + 1
        'プログレースバー用カウント
        gcntFP.mcntFPintPbar(1) = mintI
        ' Pbar(1) counts the rows handed over against the total put in Pbar(0) during
        ' DataInitialize, and the panel is redrawn once per row.
        gcntFP.cntsubFP_Disp(6)

        eArgs.EOF = False
    End Sub

    ''' <summary>
    ''' 明細 1 行ごと。ブックマークと背景色（mintI は既に次の行を指すので 当週・－２・－４ が網掛け）。
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        Detail.AddBookmark("(週：" & lblWeek.Text & ")")

        ' Example: the ＴＴＬ row formats with mintI 1, which is odd, so it stays unshaded. The next
        ' row formats with mintI 2 and is shaded.
        If (mintI Mod 2) = 0 Then
            Detail.BackColor = System.Drawing.Color.Gainsboro
        Else
            ' Nothing gives Color.Empty, which clears the shading this section kept from the
            ' previous row.
            Detail.BackColor = Nothing
        End If
    End Sub

    ''' <summary>
    ''' ページヘッダーを 1 回編集する。見出しは gudt項目Data、品番の合計は gdtb合計 の行 0、
    ''' 列グループのカラー名は gdtb明細 の列名（売cccc の cccc、gdtbカラー の CD）から。
    ''' </summary>
    Private Sub subHeader編集()
        Dim W_Row As DataRow
        Dim findKEY(0) As Object
        Dim intI As Integer

        ' モデル名（ﾍｯﾀﾞｰ２）　見出し gudt項目Data(46～64)、値は gdtb合計 の行 0
        For intI = 0 To 18
            ' Index 0 takes slot 46 of the definitions and index 18 takes slot 64.
            lblH(intI).Text = gudt項目Data(46 + intI).mstrName.TrimEnd
            If mstr書式(intI) = "" Then
                ' gdtb合計 must have a column named after each mstr項目 entry, and a missing column or
                ' an empty table throws here.
                Fields(mstr項目(intI)).Value = gdtb合計.Rows(0)(mstr項目(intI))
            Else
                Fields(mstr項目(intI)).Value = Format(gdtb合計.Rows(0)(mstr項目(intI)), mstr書式(intI))
            End If
        Next

        lblWeekHeader.Text = "週"

        'ｶﾗｰ　グループ 1 は ＴＴＬ、2 以降は列名の 2～5 文字目のカラーコード（未登録は "* 未登録(cccc) *"）
        For intI = 0 To mintGroupMax - 1
            ' This is the same test FetchData uses for group intI + 1, since 3(intI + 1) - 2 =
            ' 3intI + 1, so headings and values appear for the same groups.
            If gdtb明細.Columns.Count > intI * 3 + 1 Then
                If intI = 0 Then
                    lblColor(intI).Text = "ＴＴＬ"
                Else
                    ' Takes characters 2 to 5 of the group's second column name. For intI 1 that
                    ' is column 5, and a name such as 仕ABCD gives the key ABCD.
                    findKEY(0) = Mid(gdtb明細.Columns(intI * 3 + 2).ColumnName, 2, 4)
                    ' Rows.Find with a one-element key needs a one-column primary key on gdtbカラー,
                    ' and an unknown code returns Nothing.
                    W_Row = gdtbカラー.Rows.Find(findKEY)
                    If W_Row Is Nothing Then
                        lblColor(intI).Text = "* 未登録(" & findKEY(0) & ") *"
                    Else
                        lblColor(intI).Text = W_Row(1).ToString.Trim
                    End If
                End If
                ' Sub-headings come from slots 69, 68 and 70, which are the 売, 仕 and 在 rows of the
                ' definitions.
                lbl売(intI).Text = gudt項目Data(69).mstrName.TrimEnd
                lbl仕(intI).Text = gudt項目Data(68).mstrName.TrimEnd
                lbl在(intI).Text = gudt項目Data(70).mstrName.TrimEnd
            Else
                ' Groups without columns get blank headings, matching the empty fields FetchData
                ' sets for them.
                lblColor(intI).Text = Nothing
                lbl売(intI).Text = Nothing
                lbl仕(intI).Text = Nothing
                lbl在(intI).Text = Nothing
            End If
        Next
    End Sub

End Class
