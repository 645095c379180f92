Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Text
Imports Xunit

'起動 (mFrmSK5006 の Load) と F12 の入力チェック、その土台 (画面定義ファイル、メッセージ、CSV、初期設定)
Public Class StartTests

    <Fact>
    Public Sub 起動で設定とマスタと画面定義を読む()
        subStart()
        Assert.Equal(1, gintIni会社)
        Assert.Equal(99999, gintIni処理店舗)
        Assert.Equal(2, gintIni週開始曜日)
        Assert.Equal(3, gint期首)
        Assert.True(gintSTART_Date > 20260000)
        Assert.Equal(New Integer() {1, 11, 12, 13, 21}, gdtb店舗.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("CD"))).ToArray)
        Assert.Equal("レッド", gdtbカラー.Select("CD = 1")(0)("NM"))
        Assert.Equal("アイテム別ベスト品番", gudt項目Data(0).mstrMemo1.TrimEnd)
        Assert.Equal(10, gudt項目Data(1).mintFlag)
        Assert.True(gudtRadioB項目Data(1).mblnchkNm1_Chk)
        Assert.True(gudtRadioB項目Data(3).mblnchkNm2_Chk)
    End Sub

    <Fact>
    Public Sub F12で店舗と店舗グループとアイテム区分を確かめる()
        subStart()
        subUI(Sub()
                  Dim frm As mFrmSK5006 = fncHost()
                  With gFrmﾌﾟﾘﾝﾄ範囲
                      Dim udtG() = .gFrm店舗選択.mudtGROUP_SET
                      Assert.Equal(2, udtG.Length)
                      .txt品番From.Text = "" : .txt品番To.Text = ""
                      '店舗なし
                      .lbl店舗NmFrom.Text = "" : .lbl部門NmFrom.Text = "トップス"
                      fncCall(frm, "gFrmﾌﾟﾘﾝﾄ範囲_Out", 12)
                      Assert.Equal("店舗コードを入力して下さい。", .CntFP.mcntFPstrMsg)
                      '店舗グループ二つ
                      udtG(0).blnGSEL = True : udtG(1).blnGSEL = True
                      .lbl店舗NmFrom.Text = "東京,大阪"
                      fncCall(frm, "gFrmﾌﾟﾘﾝﾄ範囲_Out", 12)
                      Assert.Equal("選択に誤りがあります。" & vbNewLine & "店舗グループは一つだけお選び下さい。", .CntFP.mcntFPstrMsg)
                      'グループ一つ、アイテム区分も品番もなし
                      udtG(1).blnGSEL = False
                      .lbl店舗NmFrom.Text = "東京" : .lbl部門NmFrom.Text = ""
                      fncCall(frm, "gFrmﾌﾟﾘﾝﾄ範囲_Out", 12)
                      Assert.Equal("アイテム区分を入力して下さい。", .CntFP.mcntFPstrMsg)
                      udtG(0).blnGSEL = False
                  End With
              End Sub)
    End Sub

    '定義ファイルは初回に書かれ、次は読まれる: 変えた値が各項目・ラジオ・コマンド・プリンターに入る。
    '壊れたファイルはメッセージ 90 で閉じる (一時フォルダで。起動時の定義は最後に戻す)
    <Fact>
    Public Sub 画面定義ファイルを書いて項目とラジオとコマンドへ読む()
        subStart()
        Dim strDir As String = fncTempDir()
        Dim strFile As String = Path.Combine(strDir, "INI", "SK5006_ｱｲﾃﾑ別ﾍﾞｽﾄ品番.xml")
        Directory.CreateDirectory(Path.Combine(strDir, "INI"))
        subUI(Sub()
                  Dim strAPL As String = gstrAPL_PATH
                  Dim strPrinter As String = gstrPrinterNm
                  Dim arrG() As Array = {gudt項目Data, gudtChkBox項目Data, gudtRadioB項目Data, gudtCommandData, gudt帳票ﾍｯﾀﾞ項目Data}
                  Dim arrS() As Array = arrG.Select(Function(arr) CType(arr.Clone(), Array)).ToArray()
                  Try
                      gstrAPL_PATH = strDir
                      Dim frm As New mFrmSK5006
                      Assert.True(CBool(fncCall(frm, "subXml_画面定義_Read")))
                      Assert.True(File.Exists(strFile))
                      Dim udt As mFrmSK5006.XmlData = frm.mXml画面定義
                      udt.Xml季節 = udt.Xml季節.Replace(",0000000000000,0000000000009,", ",0000000000002,0000000000005,")
                      udt.Xmlラジオ1 = "　Use,1,表示順Ａ,100,265,800,055,1,140,025,上位,1,330,025,下位,1,530,025,中位,0,000,000,NotUse,0,000,000,NotUse,0,000,000,NotUse,,,"
                      udt.Xmlプリンター = "店舗プリンタ"
                      subXml書込(strFile, udt)
                      frm = New mFrmSK5006
                      GetType(mFrmSK5006).GetField("mstrCommand", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(frm, "3,ABC")
                      Assert.True(CBool(fncCall(frm, "subXml_画面定義_Read")))
                      Assert.Equal({2L, 5L, 1L}, {gudt項目Data(19).mlngInitFrom, gudt項目Data(19).mlngInitTo, CLng(gudt項目Data(19).mintToTxtFlag)})
                      Assert.Equal({10L, 0L, 99999L}, {CLng(gudt項目Data(1).mintFlag), CLng(gudt項目Data(1).mintToTxtFlag), gudt項目Data(1).mlngInitTo})
                      Assert.Equal("zzzzzzzzzzzzzzz", gudt項目Data(16).mstrInitTo)
                      With gudtRadioB項目Data(1)
                          Assert.Equal({"表示順Ａ", "上位", "中位"}, {.mstrGbxNm, .mstrchkNm1, .mstrchkNm3})
                          Assert.Equal(140, .mintchkNm1_X)
                          Assert.True(.mblnchkNm3Flag)
                      End With
                      Assert.Equal({"3", "ABC"}, {gudtCommandData(1).mstrConnand, gudtCommandData(2).mstrConnand})
                      Assert.Equal("店舗プリンタ", gstrPrinterNm)
                      '数字の欄に文字
                      udt.Xml店舗 = udt.Xml店舗.Replace(",0010,", ",00AB,")
                      subXml書込(strFile, udt)
                      Dim intMsg As Integer = 0
                      Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
                      AddHandler tmr.Tick, Sub()
                                               '出たメッセージボックスを一つ閉じて止まる (他のテストのボックスは閉じない)
                                               For Each frmMsg As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType.Name.Contains("MessageBox")).ToList
                                                   intMsg += 1 : frmMsg.Close() : tmr.Stop()
                                               Next
                                           End Sub
                      tmr.Start()
                      Assert.False(CBool(fncCall(New mFrmSK5006, "subXml_画面定義_Read")))
                      Assert.Equal(1, intMsg)
                      Assert.StartsWith("画面定義ファイル", gobjCommDB.mstrMsg_1)      'メッセージ 90
                  Finally
                      gstrAPL_PATH = strAPL
                      gstrPrinterNm = strPrinter
                      For intI As Integer = 0 To arrG.Length - 1
                          Array.Copy(arrS(intI), arrG(intI), arrG(intI).Length)
                      Next
                      Directory.Delete(strDir, True)
                  End Try
              End Sub)
    End Sub

    <Fact>
    Public Sub メッセージを番号で引く()
        subStart()
        subUI(Sub()
                  With gobjCommDB
                      Assert.True(.FncGET_MSG(103, 60))
                      Assert.Equal({"店舗コード", "を入力して下さい。"}, {.mstrMsg_1, .mstrMsg_2})
                      Assert.True(.FncGET_MSG(37, 0))
                      Assert.Equal({"集計中です。しばらくお待ち下さい。", ""}, {.mstrMsg_1, .mstrMsg_2})
                      Assert.False(.FncGET_MSG(103, 9999))
                      Assert.Equal("", .mstrMsg_2)
                      Assert.False(.FncGET_MSG(9999, 17))
                      Assert.Equal("", .mstrMsg_1)
                  End With
              End Sub)
    End Sub

    'CSV は一回の書出しが一行 (改行で終わる文は空行が続く、Nothing は空行)。False で作り直し、書けなければ False
    <Fact>
    Public Sub CSVを一行ずつ書き足す()
        subStart()
        Dim strDir As String = fncTempDir()
        Dim strFile As String = Path.Combine(strDir, "SK5006.CSV")
        subUI(Sub()
                  Dim strSave As String = gobjCommDB.mstrCSV_Write_File_Name
                  Try
                      With gobjCommDB
                          .mstrCSV_Write_File_Name = strFile
                          Assert.True(.pfcCSV_Write_Item(gstrPGMID, False, "アイテム別ベスト品番一覧(SK5006)" & vbCrLf))
                          Assert.True(.pfcCSV_Write_Item(gstrPGMID, True, Nothing))
                          Assert.True(.pfcCSV_Write_Item(gstrPGMID, True, "1,ニットＡ,"))
                          Assert.Equal({"アイテム別ベスト品番一覧(SK5006)", "", "", "1,ニットＡ,"}, File.ReadAllLines(strFile, Encoding.GetEncoding("Shift_JIS")))
                          Assert.True(.pfcCSV_Write_Item(gstrPGMID, False, "2,シャツＢ,"))
                          Assert.Equal({"2,シャツＢ,"}, File.ReadAllLines(strFile, Encoding.GetEncoding("Shift_JIS")))
                          .mstrCSV_Write_File_Name = Path.Combine(strDir, "無い", "SK5006.CSV")
                          Assert.False(.pfcCSV_Write_Item(gstrPGMID, False, "3"))
                      End With
                  Finally
                      gobjCommDB.mstrCSV_Write_File_Name = strSave
                      Directory.Delete(strDir, True)
                  End Try
              End Sub)
    End Sub

    'F1 の終了処理と同じく担当者・担当Level・最終CSVフォルダを書き、次の開始で読み戻す。ファイルがなければ開始できない
    <Fact>
    Public Sub 初期設定を書いて次の開始で読み戻す()
        subStart()
        Dim strDir As String = fncTempDir()
        subUI(Sub()
                  Dim strPath As String = gobjCommDB.mstrPATH
                  Dim objIni As clsCommDB.XmlIni = gobjCommDB.Xml初期設定
                  Try
                      With gobjCommDB
                          .mstrPATH = strDir
                          Assert.False(.pfc共通開始())
                          Directory.CreateDirectory(Path.Combine(strDir, "INI"))
                          .Xml初期設定 = New clsCommDB.XmlIni With {.Xmlオラクル = objIni.Xmlオラクル, .Xml処理店舗 = "12"}
                          .Xml初期設定.Xml担当者 = Format$(2L, "#0")
                          .Xml初期設定.Xml担当Level = Format$(5, "0")
                          .Xml初期設定.XmlCSV_WRITE_PATHLast = "/tmp/ＣＳＶ出力"
                          .psb共通終了()
                          .Xml初期設定 = New clsCommDB.XmlIni
                          Assert.True(.pfc共通開始())
                          With .Xml初期設定
                              Assert.Equal({"2", "5", "/tmp/ＣＳＶ出力", "12", objIni.Xmlオラクル}, {.Xml担当者, .Xml担当Level, .XmlCSV_WRITE_PATHLast, .Xml処理店舗, .Xmlオラクル})
                          End With
                      End With
                  Finally
                      gobjCommDB.mstrPATH = strPath
                      gobjCommDB.Xml初期設定 = objIni
                      Directory.Delete(strDir, True)
                  End Try
              End Sub)
    End Sub

    Private Function fncTempDir() As String
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "sk5006-start-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(strDir)
        Return strDir
    End Function

    '画面定義ファイルを書く (プログラムと同じ Shift_JIS の XML)
    Private Sub subXml書込(ByVal strFile As String, ByVal udt As mFrmSK5006.XmlData)
        Using sw As New StreamWriter(strFile, False, Encoding.GetEncoding("Shift_JIS"))
            Call New Xml.Serialization.XmlSerializer(GetType(mFrmSK5006.XmlData)).Serialize(sw, udt)
        End Using
    End Sub

    <Fact>
    Public Sub 基準日のカレンダーで選んだ日を入れる()
        subStart()
        subUI(Sub()
                  Dim txt As New TextBox With {.Text = "2026/12/01"}
                  Dim day開始 As Day, dtm開いた日 As Date
                  Dim tmr As New System.Windows.Forms.Timer With {.Interval = 100}
                  AddHandler tmr.Tick, Sub()
                                           For Each frm As mFrmMCalender In Application.OpenForms.OfType(Of mFrmMCalender).ToList
                                               tmr.Stop()
                                               day開始 = frm.mclMCalender1.FirstDayOfWeek
                                               dtm開いた日 = frm.mclMCalender1.SelectionStart
                                               frm.mclMCalender1.Controls.OfType(Of Button).First(Function(b) b.Text = "17").PerformClick()
                                           Next
                                       End Sub
                  tmr.Start()
                  gintTag = 65
                  fncHost().subｶﾚﾝﾀﾞｰ処理(txt)
                  '週の始まりは月曜 (初期設定 2)、開いた日は基準日
                  Assert.Equal(Day.Monday, day開始)
                  Assert.Equal(#12/1/2026#, dtm開いた日)
                  Assert.Equal("2026/12/17", txt.Text)
                  '日付でない文字は起動日で開く
                  txt.Text = "12/ab"
                  tmr.Start()
                  fncHost().subｶﾚﾝﾀﾞｰ処理(txt)
                  Assert.Equal(Date.ParseExact(gintSTART_Date.ToString, "yyyyMMdd", Nothing), dtm開いた日)
              End Sub)
    End Sub

End Class
