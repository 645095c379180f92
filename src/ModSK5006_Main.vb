Option Explicit On

'**********************************************************************
'*　ModuleName:　　　　ModSK5006_Main
'*　機能:　　　　　　　SK5006 共通の変数・構造体配列・色・共通関数
'*　備考:　　　　　　　起動時に使う部品は宣言時に生成しておく
'**********************************************************************
Public Module ModSK5006_Main

    'プログラムＩＤ
    Public Const gstrPGMID As String = "SK5006"

    '共通クラス・マスタクラス・共通画面
    Public gobjCommDB As New clsCommDB.mclsCommDB
    ''' <summary>
    ''' Created when the module is first used, so they exist before the host form's Load gives each
    ''' one the shared connection and common object. Its FormClosed then sets them to Nothing.
    ''' </summary>
    Public gobjSystm As New clsSYSTM.mclsSYSTM
    Public gobjTenpo As New clsTENPO.mclsTENPO
    Public gobjBumon As New clsBUMON.mclsBUMON
    Public gobjTanto As New clsTANTO.mclsTANTO
    Public gobjSyohn As New clsSYOHN.mclsSYOHN
    Public gobjMaker As New clsMAKER.mclsMAKER
    Public gobjSName As New clsSNAME.mclsSNAME
    Public gobjHinban As New clsHINBAN.mclsHINBAN
    Public gobj日付管理 As New cls日付管理.mcls日付管理
    Public gFrmMs_Get As New FrmMs_Get.mFrmMs_Get
    Public gFrmﾌﾟﾘﾝﾄ範囲 As New Frmプリント範囲.mFrmプリント範囲
    Public gFrm集計明細 As New Frm集計明細.mFrm集計明細

    '呼び出し元と共有する接続 (閉じていればこのプログラムで開く)
    Public mcnnMate As New Npgsql.NpgsqlConnection

    '使用テーブル名称
    Public gTBLtbl名称() As String

    'プログラム情報
    Public gstrVER As String
    ''' <summary>
    ''' The startup folder has no trailing separator, so the definition file path is built by
    ''' appending a name that begins with a backslash.
    ''' </summary>
    Public gstrAPL_PATH As String
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gstrName As String
    Public gHeaderTitle As String
    Public gstrPrinterNm As String

    '初期設定ファイルの値
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    ''' <summary>
    ''' 担当者, 担当Level and CSV_WRITE_PATHLast are copied back into the initial settings when the host
    ''' form closes, so changes made during the run are kept.
    ''' </summary>
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer

    'システムマスタ
    Public gint期首 As Integer
    Public gint締日 As Integer

    'ﾋﾟｯｸﾘｽﾄ (CD, NM)
    Public gdtb店舗 As New DataTable
    ''' <summary>
    ''' The colour report looks rows up with Rows.Find on the code, which needs a primary key on
    ''' this table, and it takes column 1 as the name.
    ''' </summary>
    Public gdtbカラー As New DataTable
    Public gdtbサイズ As New DataTable

    '画面定義 (Frmプリント範囲 と同じ構造体)
    Public gudt項目Data(112) As Frmプリント範囲.udt項目Data
    ''' <summary>
    ''' The check, radio, command and header arrays are filled from index 1 upward. Index 0 is never
    ''' set by the definition reader or by command parsing.
    ''' </summary>
    Public gudtChkBox項目Data(2) As Frmプリント範囲.udtChkRadio項目Data
    Public gudtRadioB項目Data(3) As Frmプリント範囲.udtChkRadio項目Data
    Public gudtCommandData(5) As Frmプリント範囲.udtCommandData
    Public gudt帳票ﾍｯﾀﾞ項目Data(4) As Frmプリント範囲.udt帳票ﾍｯﾀﾞ項目Data

    '画面間の受け渡し
    Public gintTag As Integer                       'カレンダー対象の項目番号
    Public gblnErr_On As Boolean                    'エラー発生
    Public gblnPrint As Boolean                     '印刷キー使用可
    Public gintPrintType As Integer                 '1:印刷 2:即印刷 3:PDF
    ''' <summary>
    ''' Reports read only row 0, by column name, so this table needs at least one row.
    ''' </summary>
    Public gdtb合計 As DataTable                    '帳票へ渡す合計
    ''' <summary>
    ''' Read when a report is constructed, so it must be assigned before the print form's Shown
    ''' creates the report.
    ''' </summary>
    Public gdtb明細 As DataTable                    '帳票へ渡す明細
    ''' <summary>
    ''' Pointed at the print form's footer panel in its Shown before the report runs, and the report
    ''' writes row counts into it.
    ''' </summary>
    Public gcntFP As cntFkeyPanel.cntFkeyPanel      '帳票のプログレスバー

    'ファンクションキーの色
    Public ReadOnly gcolB表示 As Color = Color.LightSkyBlue
    Public ReadOnly gcolF表示 As Color = Color.Black
    Public ReadOnly gcolB即印字 As Color = Color.LightGreen
    Public ReadOnly gcolF即印字 As Color = Color.Black
    Public ReadOnly gcolBＰＤＦ As Color = Color.Khaki
    Public ReadOnly gcolFＰＤＦ As Color = Color.Black
    Public ReadOnly gcolBＣＳＶ As Color = Color.PaleTurquoise
    Public ReadOnly gcolFＣＳＶ As Color = Color.Black
    Public ReadOnly gcolB在庫ﾌｫﾛｰ As Color = Color.Plum
    Public ReadOnly gcolF在庫ﾌｫﾛｰ As Color = Color.Black
    Public ReadOnly gcolB店間移動 As Color = Color.NavajoWhite
    Public ReadOnly gcolF店間移動 As Color = Color.Black
    Public ReadOnly gcolB配分印字 As Color = Color.LightSalmon
    Public ReadOnly gcolF配分印字 As Color = Color.Black
    Public ReadOnly gcolB実行 As Color = Color.Orange
    Public ReadOnly gcolF実行 As Color = Color.Black
    '明細行の色 (TTL行・本店行)
    Public ReadOnly gColBTTL As Color = Color.LightYellow
    Public ReadOnly gColB本店 As Color = Color.Lavender

    '**********************************************************************
    '*　機能:　プログレスバーの設定
    '*　　　　 現在位置を全体の intStart ％に置き、これから intCount 件の
    '*　　　　 １件ずつの加算で intSpan ％進むよう最大値を決める
    '*　戻値:　件数が無い時に後で加算する残り (呼出側で \2 等して加算)
    '**********************************************************************
    Public Function fncSetPBar(ByVal intStart As Integer, ByVal intCount As Integer, ByRef intMax As Integer, ByRef intNow As Integer, ByVal intSpan As Integer) As Integer
        ' Example: intStart 40, intCount 50 and intSpan 25 give intMax = ceiling(5000 / 25) = 200
        ' and intNow = 200 * 40 \ 100 = 80. Fifty single steps then reach 130, which is 65
        ' percent. With no rows or no span, the maximum is 100, the bar sits at intStart, and the
        ' whole span is returned.
        If intCount <= 0 Or intSpan <= 0 Then
            intMax = 100
            intNow = intStart
            Return intSpan
        End If
        intMax = CInt(Math.Ceiling(intCount * 100.0 / intSpan))
        ' intMax * intStart is Integer arithmetic, so a very large count can overflow and throw.
        intNow = intMax * intStart \ 100
        Return 0
    End Function

    '**********************************************************************
    '*　機能:　移動連番 (分配伝票番号) の採番　0 は返さない
    '**********************************************************************
    Public Function fnc移動連番取得() As Integer
        ' Runs on the shared connection, so Load must already have opened or received it. nextval
        ' advances the sequence even if the caller's work later rolls back, and CInt throws once
        ' the value leaves the Integer range.
        Using cmd As New Npgsql.NpgsqlCommand("SELECT nextval('bunpai_denp_seq')", gobjCommDB.mcnnMate)
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

End Module
