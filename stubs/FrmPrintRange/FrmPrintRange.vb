' 代替: 共通部品 Frmプリント範囲 (印刷範囲指定ダイアログ mFrmプリント範囲 と定義の構造体) の最小限の実装
Imports Npgsql

Namespace Frmプリント範囲

    '項目定義 (入力行 1～23、一覧画面 24～112)
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer              '0 非表示, 1 From/To 入力, 10/11 一覧選択
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer             'タブ順
        Public mintTabStop As Integer
        Public mintHome As Integer              'Home キーの参照 (3 店舗, 5 部門, 900 カレンダー, 1300+大分類 名称マスタ)
        Public mintOrder As Integer
        Public mintNoteFlag As Integer          '2 日付
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom As String           '品番 (16) のみ
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String              'ガイダンス
        Public mstrMemo2 As String
    End Structure

    'チェック・ラジオのグループ定義
    Public Structure udtChkRadio項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm2_Chk As Boolean
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm3_Chk As Boolean
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm4_Chk As Boolean
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm5_Chk As Boolean
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm6_Chk As Boolean
    End Structure

    'コマンド引数
    Public Structure udtCommandData
        Public mstrConnand As String
    End Structure

    '帳票ヘッダー
    Public Structure udt帳票ﾍｯﾀﾞ項目Data
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
    End Structure

    '**********************************************************************
    '*　機能:　印刷範囲指定。呼出し元が渡した定義 (gudt項目Data 他) から表示時に画面を作り、
    '*　　　　 Fkey() で有効なキーで Frmプリント範囲_Out(キー番号) を発生させる
    '*　　　　 (CntHP/CntFP/Text は呼出し元が ShowDialog 前に設定する)
    '**********************************************************************
    Public Class mFrmプリント範囲
        Inherits System.Windows.Forms.Form

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public mcnnMate As NpgsqlConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public mstr画面定義_File As String
        Public CntHP As New cntHaedPanel.cntHeadPanel
        Public WithEvents CntFP As New cntFkeyPanel.cntFkeyPanel
        Public Fkey(24) As Boolean                      '有効キー (13～24 は Shift)
        Public mblnChk_Cancel As Boolean
        Public gintIni処理店舗 As Integer
        Public glngIni担当者 As Long
        Public gudt項目Data() As udt項目Data
        Public gudtチェックボックス項目Data() As udtChkRadio項目Data
        Public gudtラジオボックス項目Data() As udtChkRadio項目Data
        Public gudtCommandData() As udtCommandData
        Public gFrm店舗選択 As New mFrm店舗選択
        Public gFrm部門選択 As New mFrm部門選択

        '各画面が読む入力欄 (行が非表示でも初期値を保持する)
        Public txt店舗From, txt店舗To, txt年月From, txt日付From, txt日付To, txt部門From, txt部門To As NnsTextBox.NnsTextBox
        Public txtレポートFrom, txt品番From, txt品番To, txt季節From, txt季節To, txt年月日From, txt年月日To As NnsTextBox.NnsTextBox
        Public lbl店舗NmFrom, lbl部門NmFrom As Label
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6 As RadioButton
        Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6 As RadioButton
        Public rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6 As RadioButton
        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6 As CheckBox
        Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6 As CheckBox

        '入力行 1～23 の名前 (txt<名>From / txt<名>To / lbl<名>NmFrom)
        Private Shared mstr項目名() As String = {"", "店舗", "年月", "日付", "大分類", "分類", "部門", "仕入先", "メーカー", "商品", "得意先",
                                              "担当者", "クラス", "委託", "レポート", "レジ", "品番", "カラー", "サイズ", "季節", "年月日", "年月日２", "年月日３", "年月日４"}
        Private mtxtFrom(23), mtxtTo(23) As NnsTextBox.NnsTextBox
        Private mlbl項目(23), mlblKara(23), mlblNm(23) As Label
        Private mbtn選択(23) As Button
        Private mgbx(5) As GroupBox                     '1～3 ラジオ, 4～5 チェック
        Private mobjBtn(5, 6) As Object                 'RadioButton / CheckBox
        Private mintRow As Integer                      'フォーカスのある行
        Private mtxtActive As NnsTextBox.NnsTextBox
        Private mbln初期化中 As Boolean

        Public Sub New()
            Me.Text = ""
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.ControlBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.KeyPreview = True
            Me.ClientSize = New Size(1014, 713)
            CntHP.SetBounds(0, 0, 1014, 96) : CntHP.TabStop = False
            CntFP.SetBounds(0, 614, 1014, 99) : CntFP.TabStop = False
            Me.Controls.Add(CntHP) : Me.Controls.Add(CntFP)
            For intI As Integer = 1 To 23
                mlbl項目(intI) = New Label With {.AutoSize = True, .Visible = False}
                mtxtFrom(intI) = New NnsTextBox.NnsTextBox With {.Name = "txt" & mstr項目名(intI) & "From", .Visible = False, .Tag = intI}
                mlblKara(intI) = New Label With {.Text = "～", .AutoSize = True, .Visible = False}
                mtxtTo(intI) = New NnsTextBox.NnsTextBox With {.Name = "txt" & mstr項目名(intI) & "To", .Visible = False, .Tag = intI}
                mbtn選択(intI) = New Button With {.Text = "選択", .Visible = False, .Tag = intI}
                mlblNm(intI) = New Label With {.Name = "lbl" & mstr項目名(intI) & "NmFrom", .AutoEllipsis = True, .Visible = False}
                Me.Controls.AddRange(New Control() {mlbl項目(intI), mtxtFrom(intI), mlblKara(intI), mtxtTo(intI), mbtn選択(intI), mlblNm(intI)})
                For Each ctl As Control In New Control() {mtxtFrom(intI), mtxtTo(intI), mbtn選択(intI)}
                    AddHandler ctl.Enter, AddressOf sub項目_Enter
                    AddHandler ctl.Leave, AddressOf sub項目_Leave
                Next
                AddHandler mtxtFrom(intI).TextChanged, AddressOf sub項目_TextChanged
                AddHandler mtxtTo(intI).TextChanged, AddressOf sub項目_TextChanged
                AddHandler mbtn選択(intI).Click, Sub(sender As Object, e As EventArgs) subHome()
            Next
            txt店舗From = mtxtFrom(1) : txt店舗To = mtxtTo(1) : txt年月From = mtxtFrom(2) : txt日付From = mtxtFrom(3) : txt日付To = mtxtTo(3)
            txt部門From = mtxtFrom(6) : txt部門To = mtxtTo(6) : txtレポートFrom = mtxtFrom(14) : txt品番From = mtxtFrom(16) : txt品番To = mtxtTo(16)
            txt季節From = mtxtFrom(19) : txt季節To = mtxtTo(19) : txt年月日From = mtxtFrom(20) : txt年月日To = mtxtTo(20)
            lbl店舗NmFrom = mlblNm(1) : lbl部門NmFrom = mlblNm(6)
            For intG As Integer = 1 To 5
                mgbx(intG) = New GroupBox With {.Visible = False}
                Me.Controls.Add(mgbx(intG))
                For intN As Integer = 1 To 6
                    Dim objB1 As ButtonBase
                    If intG <= 3 Then
                        objB1 = New RadioButton
                        AddHandler CType(objB1, RadioButton).CheckedChanged, AddressOf subグループ_CheckedChanged
                    Else
                        objB1 = New CheckBox
                        AddHandler CType(objB1, CheckBox).CheckedChanged, AddressOf subグループ_CheckedChanged
                    End If
                    objB1.Name = If(intG <= 3, "rbn" & intG, "chk" & (intG - 3)) & "_" & intN
                    objB1.AutoSize = True : objB1.Tag = intN
                    mgbx(intG).Controls.Add(objB1)
                    mobjBtn(intG, intN) = objB1
                Next
            Next
            rbn1_1 = mobjBtn(1, 1) : rbn1_2 = mobjBtn(1, 2) : rbn1_3 = mobjBtn(1, 3) : rbn1_4 = mobjBtn(1, 4) : rbn1_5 = mobjBtn(1, 5) : rbn1_6 = mobjBtn(1, 6)
            rbn2_1 = mobjBtn(2, 1) : rbn2_2 = mobjBtn(2, 2) : rbn2_3 = mobjBtn(2, 3) : rbn2_4 = mobjBtn(2, 4) : rbn2_5 = mobjBtn(2, 5) : rbn2_6 = mobjBtn(2, 6)
            rbn3_1 = mobjBtn(3, 1) : rbn3_2 = mobjBtn(3, 2) : rbn3_3 = mobjBtn(3, 3) : rbn3_4 = mobjBtn(3, 4) : rbn3_5 = mobjBtn(3, 5) : rbn3_6 = mobjBtn(3, 6)
            chk1_1 = mobjBtn(4, 1) : chk1_2 = mobjBtn(4, 2) : chk1_3 = mobjBtn(4, 3) : chk1_4 = mobjBtn(4, 4) : chk1_5 = mobjBtn(4, 5) : chk1_6 = mobjBtn(4, 6)
            chk2_1 = mobjBtn(5, 1) : chk2_2 = mobjBtn(5, 2) : chk2_3 = mobjBtn(5, 3) : chk2_4 = mobjBtn(5, 4) : chk2_5 = mobjBtn(5, 5) : chk2_6 = mobjBtn(5, 6)
        End Sub

        '会社コード (共通初期設定)
        Private ReadOnly Property mint会社() As Integer
            Get
                If gobjCommDB Is Nothing Then Return 0
                Return CInt(Val(gobjCommDB.Xml初期設定.Xml会社))
            End Get
        End Property

        'キー有効 (Fkey) をファンクションキーパネルへ反映
        Public Sub subFkey_Function()
            For intI As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(intI) = Fkey(intI)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        Private Sub mFrmプリント範囲_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            Me.ClientSize = New Size(1014, 713)            '枠の大きさが決まってから合わせる (Mono)
            '担当者は呼出し元がヘッダーに表示した値
            If glngIni担当者 = 0 Then glngIni担当者 = CLng(Val(CntHP.mcntHP_NAME(8)))
            '店舗・部門の選択一覧
            If mcnnMate IsNot Nothing AndAlso mcnnMate.State = ConnectionState.Open Then
                Try
                    gFrm店舗選択.sub読込(mcnnMate, mint会社)
                    gFrm部門選択.sub読込(mcnnMate, mint会社)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Exclamation)
                End Try
            End If
            sub画面作成()
            sub初期値設定()
        End Sub

        Private Sub mFrmプリント範囲_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            '最初の入力欄へ
            Dim ctlFirst As Control = Nothing
            For intI As Integer = 1 To 23
                For Each ctl As Control In New Control() {mtxtFrom(intI), mbtn選択(intI)}
                    If ctl.Visible AndAlso (ctlFirst Is Nothing OrElse ctl.TabIndex < ctlFirst.TabIndex) Then ctlFirst = ctl
                Next
            Next
            If ctlFirst IsNot Nothing Then ctlFirst.Focus()
            RaiseEvent Frmプリント範囲_ShownGo()
        End Sub

        '定義から配置 (行: 見出し PosX,PosY / From / ～ To / 名称。Flag 10,11 は選択ボタン)
        Private Sub sub画面作成()
            For intI As Integer = 1 To 23
                With gudt項目Data(intI)
                    Dim bln表示 As Boolean = .mintFlag <> 0
                    Dim bln選択 As Boolean = .mintFlag = 10 Or .mintFlag = 11
                    Dim intW As Integer = If(.mintNoteFlag = 2, 90, Math.Max(.mintNnsMaxByte, 2) * 9 + 10)
                    Dim intX As Integer = .mintPosX + 150
                    mlbl項目(intI).Text = Trim(.mstrName)
                    mlbl項目(intI).Location = New Point(.mintPosX, .mintPosY + 3)
                    mbtn選択(intI).SetBounds(intX, .mintPosY - 3, 60, 28)
                    For Each txt As NnsTextBox.NnsTextBox In New NnsTextBox.NnsTextBox() {mtxtFrom(intI), mtxtTo(intI)}
                        '日付は 8 桁 (yyyymmdd)。既定の基準年月日の 7 では当日も入らない
                        txt.NnsMaxByte = If(.mintNoteFlag = 2, Math.Max(.mintNnsMaxByte, 8), .mintNnsMaxByte)
                        txt.NnsMode = If(.mintNoteFlag = 2, NnsTextBox.NnsTextBox.USE_MODE.Date_mode, If(intI = 16, NnsTextBox.NnsTextBox.USE_MODE.None, NnsTextBox.NnsTextBox.USE_MODE.NUMBER))
                        txt.NnsFormat = If(.mintNoteFlag = 2, """0000/00/00""", "")
                        txt.NnsCharMode = If(intI = 16, NnsTextBox.NnsTextBox.CHAR_MODE.SBCS, NnsTextBox.NnsTextBox.CHAR_MODE.None)
                        txt.TextAlign = If(intI = 16, HorizontalAlignment.Left, HorizontalAlignment.Right)
                        txt.TabStop = .mintTabStop <> 0
                    Next
                    mtxtFrom(intI).SetBounds(intX, .mintPosY, intW, 22)
                    mlblKara(intI).Location = New Point(intX + intW + 4, .mintPosY + 3)
                    mtxtTo(intI).SetBounds(intX + intW + 26, .mintPosY, intW, 22)
                    mtxtFrom(intI).TabIndex = .mintIndex * 10 : mbtn選択(intI).TabIndex = .mintIndex * 10 : mtxtTo(intI).TabIndex = .mintIndex * 10 + 1
                    mlbl項目(intI).Visible = bln表示
                    mbtn選択(intI).Visible = bln表示 And bln選択
                    mtxtFrom(intI).Visible = bln表示 And Not bln選択
                    mlblKara(intI).Visible = bln表示 And Not bln選択 And .mintToTxtFlag <> 0
                    mtxtTo(intI).Visible = mlblKara(intI).Visible
                    If bln選択 Then intX += 66 Else intX = If(mtxtTo(intI).Visible, mtxtTo(intI).Right, mtxtFrom(intI).Right) + 6
                    mlblNm(intI).SetBounds(intX, .mintPosY + 3, Math.Max(1000 - intX, 100), 20)
                    mlblNm(intI).Visible = bln表示
                End With
            Next
            'ラジオ 1～3、チェック 1～2 のグループ
            For intG As Integer = 1 To 5
                Dim udt As udtChkRadio項目Data
                If intG <= 3 Then udt = gudtラジオボックス項目Data(intG) Else udt = gudtチェックボックス項目Data(intG - 3)
                mgbx(intG).Text = Trim(udt.mstrGbxNm)
                mgbx(intG).SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
                mgbx(intG).Visible = udt.mintFlag = 1
                'タブ順は上にある入力行の次
                For intI As Integer = 1 To 23
                    If gudt項目Data(intI).mintFlag <> 0 And gudt項目Data(intI).mintPosY < udt.mintLocationY Then
                        mgbx(intG).TabIndex = Math.Max(mgbx(intG).TabIndex, gudt項目Data(intI).mintIndex * 10 + 5)
                    End If
                Next
                For intN As Integer = 1 To 6
                    mobjBtn(intG, intN).Text = Trim(fnc定義(udt, "mstrchkNm" & intN))
                    mobjBtn(intG, intN).Location = New Point(fnc定義(udt, "mintchkNm" & intN & "_X"), fnc定義(udt, "mintchkNm" & intN & "_Y"))
                    mobjBtn(intG, intN).Visible = fnc定義(udt, "mblnchkNm" & intN & "Flag")
                Next
            Next
        End Sub

        'グループ定義の n 番目の項目 (mstrchkNm1 など) を名前で取得
        Private Function fnc定義(ByVal udt As udtChkRadio項目Data, ByVal strField As String) As Object
            Return GetType(udtChkRadio項目Data).GetField(strField).GetValue(udt)
        End Function

        '初期値 (F3 中止でも使用)
        Private Sub sub初期値設定()
            mbln初期化中 = True
            For intI As Integer = 1 To 23
                With gudt項目Data(intI)
                    If intI = 16 Then
                        '品番は文字。To は To 欄があるときのみ (空でない To は品番指定とみなされる)
                        mtxtFrom(intI).Text = .mstrInitFrom
                        mtxtTo(intI).Text = If(.mintToTxtFlag <> 0, .mstrInitTo, "")
                    Else
                        Dim strFmt As String = If(.mintNoteFlag = 2, "0000/00/00", "0")
                        Dim lngFrom As Long = .mlngInitFrom
                        '基準日 (To なしの日付) の 0 は当日
                        If .mintNoteFlag = 2 And .mintFlag <> 0 And .mintToTxtFlag = 0 And lngFrom = 0 Then lngFrom = CLng(Format$(Now, "yyyyMMdd"))
                        mtxtFrom(intI).Text = Format$(lngFrom, strFmt)
                        mtxtTo(intI).Text = Format$(.mlngInitTo, strFmt)
                    End If
                    mlblNm(intI).Text = ""
                End With
            Next
            gFrm店舗選択.sub選択解除()
            gFrm部門選択.sub選択解除()
            For intG As Integer = 1 To 5
                Dim udt As udtChkRadio項目Data
                If intG <= 3 Then udt = gudtラジオボックス項目Data(intG) Else udt = gudtチェックボックス項目Data(intG - 3)
                For intN As Integer = 1 To 6
                    mobjBtn(intG, intN).Checked = fnc定義(udt, "mblnchkNm" & intN & "_Chk")
                Next
            Next
            mbln初期化中 = False
        End Sub

        Private Sub sub項目_Enter(ByVal sender As Object, ByVal e As EventArgs)
            mintRow = CInt(sender.Tag)
            mtxtActive = TryCast(sender, NnsTextBox.NnsTextBox)
            CntFP.mcntFPstrMsg = Trim(gudt項目Data(mintRow).mstrMemo1)
            CntFP.cntsubFP_Disp(5)
            RaiseEvent Frmプリント範囲_TxtIn(mintRow)
        End Sub

        Private Sub sub項目_Leave(ByVal sender As Object, ByVal e As EventArgs)
            '店舗を入力する行 (Flag 1) は入力した範囲の店舗名を名称欄へ (選択時と同じくカンマ区切り)
            If CInt(sender.Tag) = 1 AndAlso gudt項目Data(1).mintFlag = 1 AndAlso mcnnMate IsNot Nothing AndAlso mcnnMate.State = ConnectionState.Open Then
                Dim lngTo As Long = If(mtxtTo(1).Visible, CLng(Val(mtxtTo(1).Text)), CLng(Val(mtxtFrom(1).Text)))
                mlblNm(1).Text = String.Join(",", fncSQL_Get(mcnnMate, "SELECT nm FROM tenpo WHERE kaisya = @p0 AND cd BETWEEN @p1 AND @p2 ORDER BY cd",
                                                           mint会社, CInt(Val(mtxtFrom(1).Text)), CInt(lngTo)).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("nm"))))
            End If
            RaiseEvent Frmプリント範囲_Lost(CInt(sender.Tag))
        End Sub

        Private Sub sub項目_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Not mbln初期化中 Then RaiseEvent Frmプリント範囲_Txtchg(CInt(sender.Tag))
        End Sub

        Private Sub subグループ_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            If mbln初期化中 Then Exit Sub
            Dim intN As Integer = CInt(sender.Tag)
            Select Case Array.IndexOf(mgbx, sender.Parent)
                Case 1 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn1Chg(intN)
                Case 2 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn2Chg(intN)
                Case 3 : If sender.Checked Then RaiseEvent Frmプリント範囲_Rbn3Chg(intN)
                Case 4 : RaiseEvent Frmプリント範囲_Chk1Chg(intN)
                Case 5 : RaiseEvent Frmプリント範囲_Chk2chg(intN)
            End Select
        End Sub

        Private Sub mFrmプリント範囲_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
            Select Case e.KeyCode
                Case Keys.ShiftKey
                    CntFP.cntsubFP_Disp(2)
                Case Keys.F1 To Keys.F12
                    Dim intKey As Integer = e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0)
                    e.Handled = True
                    If Fkey(intKey) Then subFkey_Out(intKey)
                Case Keys.Home
                    e.Handled = True
                    subHome()
            End Select
        End Sub

        Private Sub mFrmプリント範囲_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
            If e.KeyCode = Keys.ShiftKey Then CntFP.cntsubFP_Disp(1)
        End Sub

        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            If Fkey(e) Then subFkey_Out(e)
        End Sub

        'キー処理。F3 は入力の取消、Shift+F1 は担当者変更。その後 Out を発生
        '(Out(1) では呼出し元がこの画面を閉じて破棄するので、発生後は何もしない)
        Private Sub subFkey_Out(ByVal intKey As Integer)
            Select Case intKey
                Case 3
                    sub初期値設定()
                Case 13
                    sub担当者変更()
            End Select
            RaiseEvent Frmプリント範囲_Out(intKey)
        End Sub

        Private Sub sub担当者変更()
            Dim str As String = InputBox("担当者コードを入力してください。", "担当者", Format$(glngIni担当者, "#0"))
            If str = "" OrElse Not IsNumeric(str) Then Exit Sub
            If mcnnMate IsNot Nothing AndAlso mcnnMate.State = ConnectionState.Open Then
                If fncSQL_Get(mcnnMate, "SELECT nm FROM tanto WHERE kaisya = @p0 AND cd = @p1", mint会社, CInt(str)).Rows.Count = 0 Then
                    MsgBox("担当者 " & str & " は登録されていません。", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If
            glngIni担当者 = CLng(str)
            CntHP.mcntHP_NAME(8) = Format$(glngIni担当者, "#0")
            CntHP.mcntHP_Disp()
        End Sub

        'Home: 行の参照 (900 カレンダー, 3 店舗選択, 5 部門選択, 1300+n 名称マスタ 大分類 n)
        Private Sub subHome()
            If mintRow = 0 Then Exit Sub
            Dim intRow As Integer = mintRow
            Select Case gudt項目Data(intRow).mintHome
                Case 900
                    If mtxtActive IsNot Nothing Then sub日付選択(mtxtActive)
                Case 3
                    If gFrm店舗選択.ShowDialog(Me) = DialogResult.OK Then mlblNm(intRow).Text = gFrm店舗選択.fnc選択名称()
                Case 5
                    If gFrm部門選択.ShowDialog(Me) = DialogResult.OK Then mlblNm(intRow).Text = gFrm部門選択.fnc選択名称()
                Case 1301 To 1399
                    If mtxtActive Is Nothing Then Exit Sub
                    Using frm As New FrmMs_Get.mFrmMs_Get
                        frm.mcnnMate = mcnnMate : frm.mintKaisya = mint会社 : frm.mintMain = gudt項目Data(intRow).mintHome - 1300
                        frm.Text = Trim(gudt項目Data(intRow).mstrNoteContents)
                        frm.ShowDialog(Me)
                        If frm.mblnOutFlag Then mtxtActive.Text = Format$(frm.mintOutCd, "#0") : mlblNm(intRow).Text = frm.mstrOutNm
                    End Using
                Case Else
                    Exit Sub
            End Select
            RaiseEvent Frmプリント範囲_TxtIn(intRow)
        End Sub

        Private Sub sub日付選択(ByVal txt As NnsTextBox.NnsTextBox)
            Using frm As New mFrmMCalender
                Dim pt As Point = txt.PointToScreen(New Point(0, txt.Height))
                frm.Left = pt.X : frm.Top = pt.Y
                Dim str As String = txt.Text.Replace("/", "")
                If IsNumeric(str) AndAlso IsDate(Format$(CLng(str), "0000/00/00")) Then
                    frm.mclMCalender1.SelectionEnd = CDate(Format$(CLng(str), "0000/00/00"))
                End If
                frm.ShowDialog(Me)
                If frm.mblnOutFlag Then txt.Text = Format$(frm.mdtmOutDate, "yyyy/MM/dd")
            End Using
            txt.Focus()
        End Sub
    End Class

End Namespace
