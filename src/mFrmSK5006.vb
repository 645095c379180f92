' Startup form for the item-wise best product number report. On load it starts the shared
' common-database object, opens a connection or reuses one already open, hands that connection and
' the common object to every master-lookup object and helper form, copies the initial settings
' into globals and loads the screen definition. The definition comes from a Shift_JIS XML file
' under INI, or is written there from built-in defaults when the file is absent, and each
' comma-separated record is split into the global item, check box, radio box and report header
' arrays. When shown, the form wires the print-range form's events to its own handlers, passes it
' those arrays, sets its header and function keys and runs it as a modal dialog, then closes as
' soon as that dialog returns. Function key events from the dialog come back to gFrmﾌﾟﾘﾝﾄ範囲_Out,
' and on close the operator and path settings are written back and the connection is closed only
' if this form opened it.
Option Explicit On

Public Class mFrmSK5006
    '+++++実行ファイル作成時はコメント解除+++++
    Public Shared Sub Main()
        ' Runs the form's default instance as the main window, so the message loop and the program
        ' end when this form closes.
        System.Windows.Forms.Application.Run(mFrmSK5006)
    End Sub
    '-----実行ファイル作成時はコメント解除-----

    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Path of the screen-definition file relative to the startup folder; subXml_画面定義_Read prefixes
    ''' gstrAPL_PATH, and Shown passes the same relative name on to the print-range form.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\SK5006_ｱｲﾃﾑ別ﾍﾞｽﾄ品番.xml"
    ''' <summary>
    ''' Full path, built on each read so that the default file is written to the same place the
    ''' reader looked.
    ''' </summary>
    Private mstrXml画面定義_File As String
    ''' <summary>
    ''' Both the reader and the default writer use this encoding, so a file written from the
    ''' defaults is read back with the same bytes for its Japanese text.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the whole definition as strings, filled either by deserialising the file or by
    ''' subXML_NoFile, and read again in Shown for the printer name.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData
    ''' <summary>
    ''' One serializer for XmlData serves both the read and the default write, so both use the
    ''' element layout of the XmlData structure.
    ''' </summary>
    Private serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
    Private mTxtBox As NnsTextBox.NnsTextBox
    ''' <summary>
    ''' Raw command line, captured in Load before the definition is read, because the conversion
    ''' step at the end of that read splits it into gudtCommandData.
    ''' </summary>
    Private mstrCommand As String
    ''' <summary>
    ''' Runs when the form closes, either after the print-range dialog returns or after a failed
    ''' definition read; it pushes the operator, level and last CSV write path into the common
    ''' settings object, ends the common class, and then drops the shared global objects.
    ''' </summary>
    Private Sub mFrmSK5006_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '個人別情報初期設定
        gobjCommDB.Xml初期設定.Xml担当者 = Format$(glngIni担当者, "#0")
        gobjCommDB.Xml初期設定.Xml担当Level = Format$(gintIni担当Level, "0")
        ' The last CSV write path is carried back so the next start reads it from
        ' Xml初期設定.XmlCSV_WRITE_PATHLast in Load.
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast
        '共通クラスの終了
        gobjCommDB.psb共通終了()

        '呼び出し元で開けたものはクローズしない
        If mblnDBOpen = True Then
            ' mblnDBOpen is True only when Load opened the connection itself; a connection handed
            ' in already open is left for its opener to close.
            gobjCommDB.mcnnMate.Close()
        End If
        ' The shared globals are released only after the connection handling, since gobjCommDB is
        ' still needed above to reach mcnnMate.
        gobjCommDB = Nothing
        gobjSystm = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSyohn = Nothing
        gobjMaker = Nothing
        gobjSName = Nothing
        gobjHinban = Nothing
        gFrmMs_Get = Nothing
        gFrmﾌﾟﾘﾝﾄ範囲 = Nothing
        gFrm集計明細 = Nothing

    End Sub

    '**********************************************************************
    '*　ModuleName:　　　　mo_SK5006_main
    '*　機能:　　　　　　　共通クラスのデータ振り分けを行う
    '*
    '*　備考:
    '*	履歴　2008/**/** ：　 〜新規作成〜
    '**********************************************************************
    Private Sub mFrmSK5006_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '使用テーブル名称
        ReDim gTBLtbl名称(0)

        ' The resulting version string is shown in slot 2 of the print-range header.
        gstrVER = "Ver " & Me.ProductVersion()
        '  共通クラス宣言以降に記述してください。
        gstrAPL_PATH = Application.StartupPath()

        ' gstrAPL_PATH is also the base of the screen-definition path built in subXml_画面定義_Read.
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '   共通開始処理
        If gobjCommDB.pfc共通開始() = False Then
            ' End stops the process at once without raising the form's close events, so nothing
            ' set up so far is saved or released.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If


        ' Only a closed mcnnMate makes this form open the database through the common class; an
        ' open one is a connection supplied from outside and is reused.
        If mcnnMate.State = ConnectionState.Closed Then
            '    システム・顧客マスタを開く。
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If

            ' The new connection is copied back so that mcnnMate and the common object refer to
            ' the same opened connection.
            mcnnMate = gobjCommDB.mcnnMate()
            ' Marks ownership: FormClosed closes the connection only while this is True.
            mblnDBOpen = True
        Else
            ' Reuse path: the common object is pointed at the caller's connection instead of
            ' opening a second one.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' Every master object and helper form gets the same connection object, so they all read
        ' through the one opened or reused above; gFrm集計明細 takes it through a member named
        ' gcnnMate.
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrmﾌﾟﾘﾝﾄ範囲.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate

        ' The master objects also get the common object itself, for its shared settings and
        ' messages.
        gobjSystm.mobjcommDB = gobjCommDB
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB

        ' Only these two helper forms are given the common object; gFrmMs_Get received only the
        ' connection.
        gFrmﾌﾟﾘﾝﾄ範囲.gobjCommDB = gobjCommDB
        gFrm集計明細.gobjCommDB = gobjCommDB

        ' The system date and time are fetched once here; gintSTART_Date is the fallback selection
        ' in the calendar popup when a date box holds no valid date.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '   初期設定ファイル名称
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        ' Settings are copied into globals field by field; glngIni担当者, gintIni担当Level and
        ' gstrIniCSV_WRITE_PATHLast are the ones written back in FormClosed.
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック

        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        ' gintIni処理店舗 is the global tested against 99999 in gFrmﾌﾟﾘﾝﾄ範囲_Out before selected store
        ' groups are counted.
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        ' Read by subｶﾚﾝﾀﾞｰ処理: 1 to 7 select Sunday to Saturday as the first weekday of the
        ' calendar; any other value leaves the calendar's own default.
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        ' Command() returns all arguments as one string; it must be stored before the definition
        ' read below, whose conversion step splits it on commas.
        mstrCommand = Microsoft.VisualBasic.Command()

        ' On failure the reader has already shown its message and closed the form. Exit Sub skips
        ' the master loads below.
        '使用不可のフォームは Mono では閉じられないので、閉じる前に使用可にする
        If subXml_画面定義_Read() = False Then Me.Enabled = True : Me.Close() : Exit Sub

        gobjSystm.mbln有効(15) = True
        ' The system record array is cleared before its first entry is given the company code that
        ' fncシステム_get looks up.
        gobjSystm.subシステム_Clear_All()
        '   システムマスタ
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        ' fncシステム_get fills mudtSYSTM(0) for the company set just above; the period start and
        ' closing day are then taken from that same entry.
        gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        'ﾋﾟｯｸﾘｽﾄ取得
        '   店舗マスタ
        gobjTenpo.mintKAISYA = gintIni会社
        ' The store list for the company is loaded into gdtb店舗 for the pick lists.
        gobjTenpo.fncSQL_DataTable_DataGridIndex_Get(gdtb店舗)

        'カラーマスタ
        gobjSName.mintKaisya = gintIni会社
        ' One name-master object serves both lists: the company is set once, and mintMain is
        ' changed before each call, 8 for the colour table and 6 for the size table as the
        ' comments above them label.
        gobjSName.mintMain = 8
        gobjSName.fncSNAME_DataTable_Get_NM(gdtbカラー)

        'サイズマスタ
        gobjSName.mintMain = 6
        gobjSName.fncSNAME_DataTable_Get_NM(gdtbサイズ)

    End Sub

#Region " コントロール・イベント処理 "

    ''' <summary>
    ''' Runs once the form is visible; it prepares the print-range form as the working screen, shows
    ''' it modally and then closes this form, so the whole session lives inside the ShowDialog call
    ''' below.
    ''' </summary>
    Private Sub FrmSK5006_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim intI As Integer
        'Mono は Load で閉じたフォームにも Shown を起こす
        If Me.IsDisposed Then Exit Sub
        With gFrmﾌﾟﾘﾝﾄ範囲
            ' The print-range form raises these events for its function keys, text entry, focus
            ' loss and radio or check box changes; each is routed to a handler in the print event
            ' region of this form.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf Me.HandlePrintRangeShownGo
            AddHandler .Frmプリント範囲_Out, AddressOf Me.gFrmﾌﾟﾘﾝﾄ範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf Me.HandlePrintRangeTextIn
            AddHandler .Frmプリント範囲_Lost, AddressOf Me.HandlePrintRangeLost
            AddHandler .Frmプリント範囲_Txtchg, AddressOf Me.HandlePrintRangeTextChanged
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf Me.gFrmﾌﾟﾘﾝﾄ範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf Me.gFrmﾌﾟﾘﾝﾄ範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf Me.gFrmﾌﾟﾘﾝﾄ範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf Me.gFrmﾌﾟﾘﾝﾄ範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf Me.gFrmﾌﾟﾘﾝﾄ範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            ' Each definition array on the print-range form is first sized one slot beyond the
            ' global's upper bound and then assigned the global array, so the dialog works from
            ' the definitions that subXml_to_項目Data just filled.
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(UBound(gudtChkBox項目Data) + 1)
            .gudtチェックボックス項目Data = gudtChkBox項目Data
            ReDim .gudtラジオボックス項目Data(UBound(gudtRadioB項目Data) + 1)
            .gudtラジオボックス項目Data = gudtRadioB項目Data
            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data
            ' Item 0 is the title record; its Memo1 field holds the report title, アイテム別ベスト品番 in
            ' the defaults, padded with spaces that TrimEnd removes.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, ChrW(&H3000), ""), " ", "")
            ' Header slots 0 to 8 take the title, name, version and the labelled store, terminal
            ' and operator numbers, formatted without leading zeros.
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrName
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format$(gintIni店舗, "#0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format$(gintIni端末, "#0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format$(glngIni担当者, "#0")
            ' Slot 11 gets the printer name only when the definition has a non-blank one; the
            ' default definition writes an empty string, so the slot keeps what mcntHP_Init left.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            ' Function panel layout: F1 終了, F3 中止, F12 表示, and entries at indexes 13 and 17
            ' labelled F1 担当者 and F5 設定; of these only 1 and 12 (and index 0) start enabled in the
            ' panel.
            .CntFP.mcntFP_Init()
            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"                     'ファンクションラベル１
            .CntFP.mcntFPstrB_NAME(1) = "終了"                   '名称
            .CntFP.mcntFPcolBColor(1) = System.Drawing.Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = System.Drawing.Color.Black
            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"                     'ファンクションラベル3
            .CntFP.mcntFPstrB_NAME(3) = "中止"                   '名称
            .CntFP.mcntFPcolBColor(3) = System.Drawing.Color.LightPink
            .CntFP.mcntFPcolFColor(3) = System.Drawing.Color.Red
            .CntFP.mcntFPintF_FUNC(12) = True
            .CntFP.mcntFPcolBColor(12) = gcolB表示
            .CntFP.mcntFPcolFColor(12) = gcolF表示
            .CntFP.mcntFPstrL_NAME(12) = "F12"                  'ファンクションラベル１2
            .CntFP.mcntFPstrB_NAME(12) = "表示"                 '表示
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1"                     'ファンクションラベル１
            .CntFP.mcntFPstrB_NAME(13) = "担当者"                   '名称
            .CntFP.mcntFPcolBColor(13) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(13) = System.Drawing.Color.Black
            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5"                     'ファンクションラベル5
            .CntFP.mcntFPstrB_NAME(17) = "設定"                   '名称
            .CntFP.mcntFPcolBColor(17) = System.Drawing.Color.LightGray
            .CntFP.mcntFPcolFColor(17) = System.Drawing.Color.Black
            ' Fkey 1 to 24 mirror the panel flags as set so far.
            For intI = 1 To 24
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next
            .CntFP.cntsubFP_Disp(1)

            '変数
            .mblnChk_Cancel = False

            ' The operator slot is written again and the header redrawn before the keys are
            ' adjusted.
            .CntHP.mcntHP_NAME(8) = Format$(glngIni担当者, "#0")
            .CntHP.mcntHP_Disp()
            ' These five keys are then forced on in Fkey whatever the panel flags say, so keys 3,
            ' 13 and 17 become usable although their panel flags were set False above.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(12) = True
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()

            ' Starting radio choices on the dialog's arrays: choice 1 in groups 1 and 2 and choice
            ' 2 in group 3, which with the default definition are ベスト, 日次 and 売上数.
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(2).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(3).mblnchkNm2_Chk = True

            ' Runs after the defaults above, so a command-line value can clear a choice in radio
            ' group 2 of the global radio array.
            subCommand_処理()

            ' Given to the dialog as 99999; gFrmﾌﾟﾘﾝﾄ範囲_Out tests the global gintIni処理店舗 loaded in
            ' Load, not this value.
            .gintIni処理店舗 = 99999

            ' Blocks until the print-range form closes, whether by F1 or otherwise; Enabled is set
            ' before Close for the same reason as in Load.
            .ShowDialog()
            Me.Enabled = True
            Me.Close()
        End With
    End Sub
    ''' <summary>
    ''' Reads the first command-line token, gudtCommandData(1) filled by subCommand項目定義変換処理, and
    ''' clears one choice flag of radio group 2, but only when that group has Flag 1. Select Case
    ''' True takes the first case that holds, top to bottom, so the Nothing and IsNumeric tests
    ''' guard the CInt cases below them.
    ''' </summary>
    Private Sub subCommand_処理()
        Dim intJ As Integer
        intJ = 2
        If gudtRadioB項目Data(intJ).mintFlag = 1 Then
            Select Case True
                ' Comparing a String with Nothing by = in VB is also true for an empty string, so
                ' an empty command line, which Split turns into one empty token, lands here and
                ' clears choice 6.
                Case gudtCommandData(1).mstrConnand = Nothing
                    gudtRadioB項目Data(intJ).mblnchkNm6_Chk = False
                ' A non-numeric token such as "abc" also clears choice 6, before any CInt case is
                ' tried.
                Case IsNumeric(gudtCommandData(1).mstrConnand) = False
                    gudtRadioB項目Data(intJ).mblnchkNm6_Chk = False
                Case CInt(gudtCommandData(1).mstrConnand) = 0
                    gudtRadioB項目Data(intJ).mblnchkNm6_Chk = False
                ' Numeric tokens 1 to 6 clear the choice with the same number, e.g. "3" clears
                ' mblnchkNm3_Chk; CInt rounds a fractional token to the nearest even whole number,
                ' so "2.5" acts as 2.
                Case CInt(gudtCommandData(1).mstrConnand) = 1
                    gudtRadioB項目Data(intJ).mblnchkNm1_Chk = False
                Case CInt(gudtCommandData(1).mstrConnand) = 2
                    gudtRadioB項目Data(intJ).mblnchkNm2_Chk = False
                Case CInt(gudtCommandData(1).mstrConnand) = 3
                    gudtRadioB項目Data(intJ).mblnchkNm3_Chk = False
                Case CInt(gudtCommandData(1).mstrConnand) = 4
                    gudtRadioB項目Data(intJ).mblnchkNm4_Chk = False
                Case CInt(gudtCommandData(1).mstrConnand) = 5
                    gudtRadioB項目Data(intJ).mblnchkNm5_Chk = False
                Case CInt(gudtCommandData(1).mstrConnand) = 6
                    gudtRadioB項目Data(intJ).mblnchkNm6_Chk = False
                ' Numbers outside 0 to 6, such as 9 or -1, fall to choice 6 as well.
                Case Else
                    gudtRadioB項目Data(intJ).mblnchkNm6_Chk = False
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Returns False only when the file exists but cannot be deserialised or converted; in that
    ''' case it has already shown message 90/90 and closed the form, and Load exits on the False. A
    ''' missing file is not an error: defaults are written and converted instead.
    ''' </summary>
    Private Function subXml_画面定義_Read() As Boolean

        Dim objStreamRead As System.IO.StreamReader
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        If System.IO.File.Exists(mstrXml画面定義_File) = True Then
            ' The reader opens the file with the same Shift_JIS encoding the default writer uses.
            objStreamRead = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                ' Deserialize fills each element present in the file; a field with no element
                ' stays Nothing, and the conversion that follows then fails on its missing fields
                ' and falls into the Catch below.
                mXml画面定義 = CType(serializer.Deserialize(objStreamRead), XmlData)
                ' The reader is closed before conversion; conversion is inside the same Try, so a
                ' non-numeric value in any numeric field is reported the same way as malformed
                ' XML.
                objStreamRead.Close()
                subXml_to_項目Data()
            Catch errExcept As Exception
                With gobjCommDB
                    ' The message is shown only if the common class finds message 90/90; either
                    ' way the reader and the form are closed.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' Closing a StreamReader that was already closed after a successful deserialise
                ' has no further effect.
                objStreamRead.Close()
                Me.Close()
                Return False
            End Try
        Else
            'ファイルが存在しない場合
            subXML_NoFile()
            subXml_to_項目Data()
        End If

        Return True

    End Function

#End Region

#Region " サブルーチン "

    ''' <summary>
    ''' Builds the default definition record by record and saves it. Item records follow the column
    ''' order spelled out in Xml名称: a leading Dummy field, then Name, Flag, Key, PosX, PosY, Inde,
    ''' Tabs, Home, Order, Note, NoteContents, ToTxtFlag, InitFrom, InitTo, NnsMaxByte, CopyFlag,
    ''' Memo1 and Meno2. sub各項目定義変換処理 reads fields 1 to 18 by position, so a record needs at least
    ''' 19 fields and its numeric fields must parse.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' The column-name record is saved with the file but never converted.
        mXml画面定義.Xml名称 = _
             "Dummy,Name                     ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents         ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                    ,Meno2             ,"
        ' Title record, converted into item 0; its Memo1 is the caption used in Shown.
        mXml画面定義.Xmlタイトル = _
             "Dummy,                     ,0000,000,0000,0000,0000,0000,0999,00000,0000,                     ,000000000,0000000000000,0000000000000,0000000000,00000000,アイテム別ベスト品番                                     ,                  ,"
        ' Flag 0010 parses to 10, the value gFrmﾌﾟﾘﾝﾄ範囲_Out checks on item 1 before counting store
        ' groups; InitFrom 0, InitTo 99999 and NnsMaxByte 5 match the five-digit store range in
        ' the Memo1 prompt.
        mXml画面定義.Xml店舗 = _
             "Dummy,店舗コード*:             ,0010,001,0100,0100,0001,0001,0003,00001,0000,店舗                 ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                 ,                  ,"
        mXml画面定義.Xml年月 = _
             "Dummy,基準年月*:               ,0000,002,0000,0000,0000,0001,0900,00000,0002,年月                 ,000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                 ,                  ,"
        mXml画面定義.Xml日付 = _
             "Dummy,基準年月日*:             ,0001,003,0100,0495,0009,0001,0900,00000,0002,日付                 ,000000000,0000000000000,0000099999999,0000000007,00000000,基準年月日を設定してください。                           ,                  ,"
        mXml画面定義.Xml大分類 = _
             "Dummy,大分類*:               ,0000,004,0270,0234,0000,0001,0007,00000,0000,大分類               ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                 ,                  ,"
        mXml画面定義.Xml分類 = _
             "Dummy,分類*:                   ,0000,005,0270,0286,0000,0001,0006,00000,0000,分類                 ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml部門 = _
             "Dummy,アイテム区分*:           ,0010,006,0100,0155,0003,0001,0005,00001,0000,部門                 ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml仕入先 = _
             "Dummy,仕入先*:               ,0000,007,0270,0386,0000,0001,0008,00001,0000,仕入先               ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９             ,                  ,"
        mXml画面定義.Xmlメーカー = _
             "Dummy,ブランド*:           ,0000,008,0270,0386,0000,0001,0009,00001,0000,メーカー             ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９     ,                  ,"
        mXml画面定義.Xml商品 = _
             "Dummy,商品*:                   ,0000,009,0270,0498,0000,0001,0101,00001,0000,商品　　             ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml得意先 = _
             "Dummy,得意先*:               ,0000,010,0270,0554,0000,0001,0022,00001,0000,得意先　             ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml担当者 = _
             "Dummy,担当者*:         　    ,0000,011,0270,0234,0000,0001,0014,00001,0000,担当者　　           ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xmlクラス = _
             "Dummy,クラス*:             　,0000,012,0270,0498,0000,0001,0023,00001,0000,クラス　　           ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                 ,                  ,"
        mXml画面定義.Xml委託 = _
             "Dummy,委託:     　             ,0000,013,0270,0554,0000,0001,0999,00001,0000,委託　　　           ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　,                  ,"
        mXml画面定義.Xmlレポート = _
             "Dummy,順位:                ,0001,014,0100,0395,0007,0001,0999,00001,0000,レポート　           ,000000000,0000000000000,0000000000999,0000000003,00000001,順位を設定してください。　                      　　     ,                  ,"
        mXml画面定義.Xmlレジ = _
             "Dummy,レジ番号:                ,0000,015,0270,0430,0000,0001,0999,00001,0000,レジ番号　           ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　 ,                  ,"
        ' Item 16 is the only record whose InitFrom and InitTo are kept as trimmed text, so its
        ' blank From and "zzzzzzzzzzzzzzz" To are accepted; in any other record a blank range
        ' field would fail CLng. Its Flag 0000 also forces ToTxtFlag to 0 on conversion.
        mXml画面定義.Xml品番 = _
             "Dummy,品番*:    　　 　　      ,0000,016,0270,0436,0000,0001,0030,00001,0000,品番番号　           ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　   　　  ,                  ,"
        mXml画面定義.Xmlカラー = _
             "Dummy,カラー*:             　,0000,017,0270,0286,0000,0001,0999,00001,0000,カラー　　           ,000000000,0000000000000,0000000000999,0000000003,00000001,カラーを設定してください。　　　　　　　　　　　　       ,                  ,"
        mXml画面定義.Xmlサイズ = _
             "Dummy,サイズ*: 　 　         ,0000,018,0270,0486,0000,0001,1306,00001,0000,サイズ               ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml季節 = _
             "Dummy,シーズン*: 　    　      ,0001,019,0100,0210,0005,0001,1303,00001,0000,シーズン             ,000000001,0000000000000,0000000000009,0000000001,00000001,シーズン番号を設定してください。　　　　　　　　　　　　 ,                  ,"
        mXml画面定義.Xml年月日 = _
             "Dummy,最初仕入日*:           ,0001,020,0100,0535,0011,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,最初仕入日を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日２ = _
             "Dummy,投入期間２*:         ,0000,021,0270,0332,0005,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間２を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日３ = _
             "Dummy,投入期間３*:         ,0000,022,0270,0384,0006,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間３を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日４ = _
             "Dummy,投入期間４*:         ,0000,023,0270,0436,0007,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間４を設定してください。                           ,                  ,"

        ' Table 1 records become items 24 to 64; the condition labels here start that table, and
        ' Memo1 of this first one holds the list title.
        mXml画面定義.Xml表1店舗 = _
         "Dummy,事業部/店舗指定 :     ,0000,001,0050,0105,0000,0000,0000,00000,0000,事業部/店舗指定      ,000000000,0000000000000,0000000000000,0000000000,00000000,アイテム別ベスト品番一覧                                 ,                  ,"
        mXml画面定義.Xml表1シーズン = _
         "Dummy,シーズン指定 :    ,0001,002,0050,0128,0000,0000,0000,00000,0000,シーズン指定         ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1アイテム = _
         "Dummy,アイテム区分指定 :,0001,003,0050,0151,0000,0000,0000,00000,0000,アイテム区分指定     ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1表示順 = _
         "Dummy,表示順指定 :        ,0001,004,0050,0174,0000,0000,0000,00000,0000,表示順指定           ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1売上期間 = _
         "Dummy,売上期間指定 :    ,0001,005,0050,0197,0000,0000,0000,00000,0000,売上期間指定         ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1順位 = _
         "Dummy,順位指定 :            ,0001,006,0050,0220,0000,0000,0000,00000,0000,順位指定             ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1合計 = _
         "Dummy,合計MRS               ,0001,007,0012,0245,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        ' Summary-column records become items 31 to 44; each carries its column order in Key, a
        ' PosX value and PosY 0.
        mXml画面定義.Xml表1計アイテム = _
         "Dummy,アイテム区分    ,0001,001,0200,0000,0000,0000,0000,00000,0000,アイテム区分         ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計仕入数 = _
         "Dummy,仕入数            ,0001,002,0080,0000,0000,0000,0000,00000,0000,仕入数               ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計売数 = _
         "Dummy,売数                ,0001,003,0080,0000,0000,0000,0000,00000,0000,売数                 ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計在庫数 = _
         "Dummy,在庫数            ,0001,004,0080,0000,0000,0000,0000,00000,0000,在庫数               ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計返品数 = _
         "Dummy,返品数(仕入)      ,0001,005,0100,0000,0000,0000,0000,00000,0000,返品数(仕入)         ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計下代率 = _
         "Dummy,下代率            ,0001,006,0080,0000,0000,0000,0000,00000,0000,下代率               ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計ロス率 = _
         "Dummy,ロス率(売上)      ,0001,007,0100,0000,0000,0000,0000,00000,0000,ロス率(売上)         ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計粗利率 = _
         "Dummy,粗利率            ,0001,008,0080,0000,0000,0000,0000,00000,0000,粗利率               ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計仕入高 = _
         "Dummy,仕入高(上代)      ,0001,009,0100,0000,0000,0000,0000,00000,0000,仕入高(上代)         ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計実売 = _
         "Dummy,実売                ,0001,010,0080,0000,0000,0000,0000,00000,0000,実売                 ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計粗利高 = _
         "Dummy,粗利高            ,0001,011,0080,0000,0000,0000,0000,00000,0000,粗利高               ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計回転日数1 = _
         "Dummy,回転日数(上代) ,0001,012,0120,0000,0000,0000,0000,00000,0000,回転日数(上代)       ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計回転日数2 = _
         "Dummy,回転日数(点数) ,0001,013,0120,0000,0000,0000,0000,00000,0000,回転日数(点数)       ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        mXml画面定義.Xml表1計消化率 = _
         "Dummy,消化率            ,0001,014,0080,0000,0000,0000,0000,00000,0000,消化率               ,000000000,0000000000000,0000000000000,0000000000,00000000,      　                                                 ,                  ,"
        ' Detail area record, item 45; the detail column records that follow become items 46 to
        ' 64.
        mXml画面定義.Xml表1明細 = _
         "Dummy,明細MRS               ,0001,008,0012,0302,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1明細アイテム = _
         "Dummy,アイテム      ,0001,009,0100,0000,0000,0000,0000,00000,0000,アイテム             ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1ブランド = _
         "Dummy,ブランド          ,0001,009,0150,0000,0000,0000,0000,00000,0000,ブランド             ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1品番 = _
         "Dummy,品番                  ,0001,010,0100,0000,0000,0000,0000,00000,0000,品番                 ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1商品名 = _
         "Dummy,商品名              ,0001,011,0180,0000,0000,0000,0000,00000,0000,商品名               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1上代 = _
         "Dummy,上代                  ,0001,012,0080,0000,0000,0000,0000,00000,0000,上代                 ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1仕入数 = _
         "Dummy,仕入数              ,0001,013,0080,0000,0000,0000,0000,00000,0000,仕入数               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1売数 = _
         "Dummy,売数                  ,0001,014,0080,0000,0000,0000,0000,00000,0000,売数                 ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1在庫数 = _
         "Dummy,在庫数              ,0001,015,0080,0000,0000,0000,0000,00000,0000,在庫数               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1返品数 = _
         "Dummy,返品数(仕入)        ,0001,016,0100,0000,0000,0000,0000,00000,0000,返品数(仕入)         ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1下代率 = _
         "Dummy,下代率              ,0001,017,0080,0000,0000,0000,0000,00000,0000,下代率               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1在庫日数 = _
         "Dummy,在庫日数          ,0001,018,0080,0000,0000,0000,0000,00000,0000,在庫日数             ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1ロス率 = _
         "Dummy,ロス率(売上)        ,0001,019,0100,0000,0000,0000,0000,00000,0000,ロス率(売上)         ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1粗利率 = _
         "Dummy,粗利率              ,0001,020,0080,0000,0000,0000,0000,00000,0000,粗利率               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1仕入高 = _
         "Dummy,仕入高              ,0001,021,0100,0000,0000,0000,0000,00000,0000,仕入高               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1実売 = _
         "Dummy,実売                  ,0001,022,0080,0000,0000,0000,0000,00000,0000,実売                 ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1粗利高 = _
         "Dummy,粗利高              ,0001,023,0080,0000,0000,0000,0000,00000,0000,粗利高               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1回転日数1 = _
         "Dummy,回転日数(上代)   ,0001,024,0120,0000,0000,0000,0000,00000,0000,回転日数(上代)       ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1回転日数2 = _
         "Dummy,回転日数(点数)   ,0001,025,0120,0000,0000,0000,0000,00000,0000,回転日数(点数)       ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表1消化率 = _
         "Dummy,消化率              ,0001,026,0080,0000,0000,0000,0000,00000,0000,消化率               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        ' Tables 2 to 9 each follow the same pattern of a base-date record where present, a total
        ' area, a detail area and their columns; the base-date records of tables 2, 3, 6 and 7
        ' become items 65, 71, 89 and 95, the tags for which subｶﾚﾝﾀﾞｰ処理 positions its popup.
        mXml画面定義.Xml表2基準日 = _
             "Dummy,基準日指定 :        ,0001,001,0050,0110,0000,0000,0900,00000,0000,基準日指定           ,000000000,0000000000000,0000000000000,0000000000,00000000,基準日を設定してください。                               ,                  ,"
        mXml画面定義.Xml表2合計 = _
             "Dummy,合計MRS               ,0001,002,0012,0151,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,週間色別売上数                                           ,                  ,"
        mXml画面定義.Xml表2明細 = _
             "Dummy,明細MRS               ,0001,003,0012,0214,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表2仕入 = _
             "Dummy,仕                    ,0001,010,0060,0000,0000,0000,0000,00000,0000,仕                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表2売上 = _
             "Dummy,売                    ,0001,011,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表2在庫 = _
             "Dummy,在                    ,0001,012,0060,0000,0000,0000,0000,00000,0000,在                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        mXml画面定義.Xml表3基準日 = _
             "Dummy,基準日指定 :        ,0001,001,0050,0110,0000,0000,0900,00000,0000,基準日指定           ,000000000,0000000000000,0000000000000,0000000000,00000000,基準日を設定してください。                               ,                  ,"
        mXml画面定義.Xml表3合計 = _
             "Dummy,合計MRS               ,0001,002,0012,0151,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,店別色別売上在庫数                                       ,                  ,"
        mXml画面定義.Xml表3明細 = _
             "Dummy,明細MRS               ,0001,003,0012,0214,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表3仕入 = _
             "Dummy,仕                    ,0001,010,0060,0000,0000,0000,0000,00000,0000,仕                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表3売上 = _
             "Dummy,売                    ,0001,011,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表3在庫 = _
             "Dummy,在                    ,0001,012,0060,0000,0000,0000,0000,00000,0000,在                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        mXml画面定義.Xml表4合計 = _
             "Dummy,合計MRS               ,0001,001,0012,0110,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,本部在庫フォロー表                                       ,                  ,"
        mXml画面定義.Xml表4明細 = _
             "Dummy,明細MRS               ,0001,002,0012,0173,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表4売上 = _
             "Dummy,売                    ,0001,009,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表4在庫 = _
             "Dummy,在                    ,0001,010,0060,0000,0000,0000,0000,00000,0000,在                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表4フォロー = _
             "Dummy,フォロー          ,0001,011,0060,0000,0000,0000,0000,00000,0000,フォロー             ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        mXml画面定義.Xml表5合計 = _
             "Dummy,合計MRS               ,0001,001,0012,0110,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,店間色別移動表                                           ,                  ,"
        mXml画面定義.Xml表5明細 = _
             "Dummy,明細MRS               ,0001,002,0012,0173,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表5売上 = _
             "Dummy,売                    ,0001,009,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表5前在 = _
             "Dummy,前在                  ,0001,010,0060,0000,0000,0000,0000,00000,0000,前在                 ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表5移動出 = _
             "Dummy,移動出              ,0001,011,0060,0000,0000,0000,0000,00000,0000,移動出               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表5移動入 = _
             "Dummy,移動入              ,0001,012,0060,0000,0000,0000,0000,00000,0000,移動入               ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表5後在 = _
             "Dummy,後在                  ,0001,013,0060,0000,0000,0000,0000,00000,0000,後在                 ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        mXml画面定義.Xml表6基準日 = _
             "Dummy,基準日指定 :        ,0001,001,0050,0110,0000,0000,0900,00000,0000,基準日指定           ,000000000,0000000000000,0000000000000,0000000000,00000000,基準日を設定してください。                               ,                  ,"
        mXml画面定義.Xml表6合計 = _
             "Dummy,合計MRS               ,0001,002,0012,0151,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,店別ＳＫＵ別売上数                                       ,                  ,"
        mXml画面定義.Xml表6明細 = _
             "Dummy,明細MRS               ,0001,003,0012,0214,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表6仕入 = _
             "Dummy,仕                    ,0001,013,0060,0000,0000,0000,0000,00000,0000,仕                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表6売上 = _
             "Dummy,売                    ,0001,014,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表6在庫 = _
             "Dummy,在                    ,0001,015,0060,0000,0000,0000,0000,00000,0000,在                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        mXml画面定義.Xml表7基準日 = _
             "Dummy,基準日指定 :        ,0001,001,0050,0110,0000,0000,0900,00000,0000,基準日指定           ,000000000,0000000000000,0000000000000,0000000000,00000000,基準日を設定してください。                               ,                  ,"
        mXml画面定義.Xml表7合計 = _
             "Dummy,合計MRS               ,0001,002,0012,0151,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,店別ＳＫＵ別売上在庫数                                   ,                  ,"
        mXml画面定義.Xml表7明細 = _
             "Dummy,明細MRS               ,0001,003,0012,0214,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表7仕入 = _
             "Dummy,仕                    ,0001,013,0060,0000,0000,0000,0000,00000,0000,仕                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表7売上 = _
             "Dummy,売                    ,0001,014,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表7在庫 = _
             "Dummy,在                    ,0001,015,0060,0000,0000,0000,0000,00000,0000,在                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        mXml画面定義.Xml表8合計 = _
             "Dummy,合計MRS               ,0001,001,0012,0110,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,本部ＳＫＵ在庫フォロー表                                 ,                  ,"
        mXml画面定義.Xml表8明細 = _
             "Dummy,明細MRS               ,0001,002,0012,0173,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表8売上 = _
             "Dummy,売                    ,0001,012,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表8在庫 = _
             "Dummy,在                    ,0001,013,0060,0000,0000,0000,0000,00000,0000,在                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表8フォロー = _
             "Dummy,フォロー          ,0001,014,0060,0000,0000,0000,0000,00000,0000,フォロー             ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        mXml画面定義.Xml表9合計 = _
             "Dummy,合計MRS               ,0001,001,0012,0110,0000,0000,0000,00000,0000,合計MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,店間ＳＫＵ別移動表                                       ,                  ,"
        mXml画面定義.Xml表9明細 = _
             "Dummy,明細MRS               ,0001,002,0012,0173,0000,0000,0000,00000,0000,明細MRS              ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表9売上 = _
             "Dummy,売                    ,0001,012,0060,0000,0000,0000,0000,00000,0000,仕                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表9前在 = _
             "Dummy,前在                  ,0001,013,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表9移動出 = _
             "Dummy,移動出              ,0001,014,0060,0000,0000,0000,0000,00000,0000,在                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表9移動入 = _
             "Dummy,移動入              ,0001,015,0060,0000,0000,0000,0000,00000,0000,売                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"
        mXml画面定義.Xml表9後在 = _
             "Dummy,後在                  ,0001,016,0060,0000,0000,0000,0000,00000,0000,在                   ,000000000,0000000000000,0000000000000,0000000000,00000000,                                                         ,                  ,"

        ' Check box and radio records use another layout: a label field that is ignored, Flag,
        ' group name, X, Y, width, height, then six choices of enable flag, X, Y and label; fields
        ' 1 to 30 are read, and the enable flags go through CBool, so "0" is off and "1" on.
        mXml画面定義.Xmlチェック1 = _
             "使用禁止,0,NotUse  ,000,000,000,000,0,000,000,NotUse           ,0,000,000,NotUse       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
        mXml画面定義.Xmlチェック2 = _
             "使用禁止,0,NotUse  ,000,000,000,000,0,000,000,NotUse           ,0,000,000,NotUse       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NoyUse  ,,,"
        ' Radio group 1 sits at X 100, Y 265, 800 wide and 55 high, with two active choices at X
        ' 130 and 330; choices whose flag is 0 are marked NotUse.
        mXml画面定義.Xmlラジオ1 = _
             "　Use     ,1,表示順１,100,265,800,055,1,130,025,ベスト           ,1,330,025,ワースト     ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
        ' The period group has three active choices, 日次, 週 and 月次; subCommand_処理 works on this
        ' group, index 2.
        mXml画面定義.Xmlラジオ2 = _
             "　Use     ,1,売上期間,100,430,800,055,1,130,025,日次             ,1,330,025,週           ,1,530,025,月次      ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
        mXml画面定義.Xmlラジオ3 = _
             "　Use     ,1,表示順２,100,330,800,055,1,130,025,売上額           ,1,330,025,売上数       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
        ' Report header records are read at fields 1 to 30 by sub帳票ヘッダー項目定義変換処理, so each must keep
        ' at least 31 comma-separated fields even when blank, as B to D do.
        mXml画面定義.Xml帳票ヘッダーA = _
             "Dummy,アイテム区分  ,仕入数       ,売数          ,在庫数        ,返品数(仕入)  ,上代率        ,ロス率(売上)  ,粗利率        ,仕入高(上代)  ,実売          ,粗利高        ,回転日数(上代),回転日数(点数),消化率        ,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = _
             "Dummy,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          "
        mXml画面定義.Xml帳票ヘッダーC = _
             "Dummy,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          "
        mXml画面定義.Xml帳票ヘッダーD = _
             "Dummy,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          "
        ' An empty printer name leaves header slot 11 untouched in Shown and sets gstrPrinterNm to
        ' empty.
        mXml画面定義.Xmlプリンター = ""

        ' False for append means an existing file would be replaced; the folder under the startup
        ' path has to exist for the writer to open.
        Dim objStreamWrite As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)

        'シリアル化し、XMLファイルに保存する
        serializer.Serialize(objStreamWrite, mXml画面定義)

        '閉じる
        objStreamWrite.Close()

    End Sub
    ''' <summary>
    ''' Splits every definition string on commas and passes it to the converter for its record type
    ''' with a fixed target index: item records fill gudt項目Data 0 to 23 and 24 to 112, then check
    ''' boxes 1 and 2, radios 1 to 3, report headers 1 to 4, the printer name and finally the
    ''' command-line tokens. Text fields therefore cannot contain commas.
    ''' </summary>
    Private Sub subXml_to_項目Data()
        Dim strData() As String

        gudt項目Data(0).mintHome = 14
        ' Split keeps empty fields, so ",," yields empty strings that keep later fields at their
        ' positions.
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml大分類, ",")
        sub各項目定義変換処理(strData, 4)
        strData = Split(mXml画面定義.Xml分類, ",")
        sub各項目定義変換処理(strData, 5)
        strData = Split(mXml画面定義.Xml部門, ",")
        sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        sub各項目定義変換処理(strData, 7)
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        sub各項目定義変換処理(strData, 8)
        strData = Split(mXml画面定義.Xml商品, ",")
        sub各項目定義変換処理(strData, 9)
        strData = Split(mXml画面定義.Xml得意先, ",")
        sub各項目定義変換処理(strData, 10)
        strData = Split(mXml画面定義.Xml担当者, ",")
        sub各項目定義変換処理(strData, 11)
        strData = Split(mXml画面定義.Xmlクラス, ",")
        sub各項目定義変換処理(strData, 12)
        strData = Split(mXml画面定義.Xml委託, ",")
        sub各項目定義変換処理(strData, 13)
        strData = Split(mXml画面定義.Xmlレポート, ",")
        sub各項目定義変換処理(strData, 14)
        strData = Split(mXml画面定義.Xmlレジ, ",")
        sub各項目定義変換処理(strData, 15)
        strData = Split(mXml画面定義.Xml品番, ",")
        sub各項目定義変換処理(strData, 16)
        strData = Split(mXml画面定義.Xmlカラー, ",")
        sub各項目定義変換処理(strData, 17)
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        sub各項目定義変換処理(strData, 18)
        strData = Split(mXml画面定義.Xml季節, ",")
        sub各項目定義変換処理(strData, 19)
        strData = Split(mXml画面定義.Xml年月日, ",")
        sub各項目定義変換処理(strData, 20)


        strData = Split(mXml画面定義.Xml年月日２, ",")
        sub各項目定義変換処理(strData, 21)
        strData = Split(mXml画面定義.Xml年月日３, ",")
        sub各項目定義変換処理(strData, 22)
        strData = Split(mXml画面定義.Xml年月日４, ",")
        sub各項目定義変換処理(strData, 23)

        '表1計
        strData = Split(mXml画面定義.Xml表1計アイテム, ",")
        ' Table 1 summary columns are converted before its condition records, although their
        ' indexes 31 to 44 come after them; each call writes only its own index, so this order
        ' does not change the result.
        sub各項目定義変換処理(strData, 31)
        strData = Split(mXml画面定義.Xml表1計仕入数, ",")
        sub各項目定義変換処理(strData, 32)
        strData = Split(mXml画面定義.Xml表1計売数, ",")
        sub各項目定義変換処理(strData, 33)
        strData = Split(mXml画面定義.Xml表1計在庫数, ",")
        sub各項目定義変換処理(strData, 34)
        strData = Split(mXml画面定義.Xml表1計返品数, ",")
        sub各項目定義変換処理(strData, 35)
        strData = Split(mXml画面定義.Xml表1計下代率, ",")
        sub各項目定義変換処理(strData, 36)
        strData = Split(mXml画面定義.Xml表1計ロス率, ",")
        sub各項目定義変換処理(strData, 37)
        strData = Split(mXml画面定義.Xml表1計粗利率, ",")
        sub各項目定義変換処理(strData, 38)
        strData = Split(mXml画面定義.Xml表1計仕入高, ",")
        sub各項目定義変換処理(strData, 39)
        strData = Split(mXml画面定義.Xml表1計実売, ",")
        sub各項目定義変換処理(strData, 40)
        strData = Split(mXml画面定義.Xml表1計粗利高, ",")
        sub各項目定義変換処理(strData, 41)
        strData = Split(mXml画面定義.Xml表1計回転日数1, ",")
        sub各項目定義変換処理(strData, 42)
        strData = Split(mXml画面定義.Xml表1計回転日数2, ",")
        sub各項目定義変換処理(strData, 43)
        strData = Split(mXml画面定義.Xml表1計消化率, ",")
        sub各項目定義変換処理(strData, 44)

        ' Table 1 condition records: store, season, item class, display order, sales period and
        ' rank selectors, items 24 to 29.
        strData = Split(mXml画面定義.Xml表1店舗, ",")
        sub各項目定義変換処理(strData, 24)
        strData = Split(mXml画面定義.Xml表1シーズン, ",")
        sub各項目定義変換処理(strData, 25)
        strData = Split(mXml画面定義.Xml表1アイテム, ",")
        sub各項目定義変換処理(strData, 26)
        strData = Split(mXml画面定義.Xml表1表示順, ",")
        sub各項目定義変換処理(strData, 27)
        strData = Split(mXml画面定義.Xml表1売上期間, ",")
        sub各項目定義変換処理(strData, 28)
        strData = Split(mXml画面定義.Xml表1順位, ",")
        sub各項目定義変換処理(strData, 29)

        ' The total area is item 30 and the detail area item 45, each ahead of the column items
        ' that belong to it.
        strData = Split(mXml画面定義.Xml表1合計, ",")
        sub各項目定義変換処理(strData, 30)
        strData = Split(mXml画面定義.Xml表1明細, ",")
        sub各項目定義変換処理(strData, 45)
        strData = Split(mXml画面定義.Xml表1明細アイテム, ",")
        sub各項目定義変換処理(strData, 46)
        strData = Split(mXml画面定義.Xml表1ブランド, ",")
        sub各項目定義変換処理(strData, 47)
        strData = Split(mXml画面定義.Xml表1品番, ",")
        sub各項目定義変換処理(strData, 48)
        strData = Split(mXml画面定義.Xml表1商品名, ",")
        sub各項目定義変換処理(strData, 49)
        strData = Split(mXml画面定義.Xml表1上代, ",")
        sub各項目定義変換処理(strData, 50)
        strData = Split(mXml画面定義.Xml表1仕入数, ",")
        sub各項目定義変換処理(strData, 51)
        strData = Split(mXml画面定義.Xml表1売数, ",")
        sub各項目定義変換処理(strData, 52)
        strData = Split(mXml画面定義.Xml表1在庫数, ",")
        sub各項目定義変換処理(strData, 53)
        strData = Split(mXml画面定義.Xml表1返品数, ",")
        sub各項目定義変換処理(strData, 54)
        strData = Split(mXml画面定義.Xml表1下代率, ",")
        sub各項目定義変換処理(strData, 55)
        strData = Split(mXml画面定義.Xml表1在庫日数, ",")
        sub各項目定義変換処理(strData, 56)
        strData = Split(mXml画面定義.Xml表1在庫日数, ",")
        sub各項目定義変換処理(strData, 56)

        strData = Split(mXml画面定義.Xml表1ロス率, ",")
        sub各項目定義変換処理(strData, 57)
        strData = Split(mXml画面定義.Xml表1粗利率, ",")
        sub各項目定義変換処理(strData, 58)
        strData = Split(mXml画面定義.Xml表1仕入高, ",")
        sub各項目定義変換処理(strData, 59)
        strData = Split(mXml画面定義.Xml表1実売, ",")
        sub各項目定義変換処理(strData, 60)
        strData = Split(mXml画面定義.Xml表1粗利高, ",")
        sub各項目定義変換処理(strData, 61)
        strData = Split(mXml画面定義.Xml表1回転日数1, ",")
        sub各項目定義変換処理(strData, 62)
        strData = Split(mXml画面定義.Xml表1回転日数2, ",")
        sub各項目定義変換処理(strData, 63)
        strData = Split(mXml画面定義.Xml表1消化率, ",")
        sub各項目定義変換処理(strData, 64)


        ' Table 2 is items 65 to 70; 65 is its base date and one of the calendar tags.
        strData = Split(mXml画面定義.Xml表2基準日, ",")
        sub各項目定義変換処理(strData, 65)
        strData = Split(mXml画面定義.Xml表2合計, ",")
        sub各項目定義変換処理(strData, 66)
        strData = Split(mXml画面定義.Xml表2明細, ",")
        sub各項目定義変換処理(strData, 67)
        strData = Split(mXml画面定義.Xml表2仕入, ",")
        sub各項目定義変換処理(strData, 68)
        strData = Split(mXml画面定義.Xml表2売上, ",")
        sub各項目定義変換処理(strData, 69)
        strData = Split(mXml画面定義.Xml表2在庫, ",")
        sub各項目定義変換処理(strData, 70)

        ' Table 3 is items 71 to 76, with its base date at 71.
        strData = Split(mXml画面定義.Xml表3基準日, ",")
        sub各項目定義変換処理(strData, 71)
        strData = Split(mXml画面定義.Xml表3合計, ",")
        sub各項目定義変換処理(strData, 72)
        strData = Split(mXml画面定義.Xml表3明細, ",")
        sub各項目定義変換処理(strData, 73)
        strData = Split(mXml画面定義.Xml表3仕入, ",")
        sub各項目定義変換処理(strData, 74)
        strData = Split(mXml画面定義.Xml表3売上, ",")
        sub各項目定義変換処理(strData, 75)
        strData = Split(mXml画面定義.Xml表3在庫, ",")
        sub各項目定義変換処理(strData, 76)

        ' Tables 4 and 5 have no base date: items 77 to 81 and 82 to 88.
        strData = Split(mXml画面定義.Xml表4合計, ",")
        sub各項目定義変換処理(strData, 77)
        strData = Split(mXml画面定義.Xml表4明細, ",")
        sub各項目定義変換処理(strData, 78)
        strData = Split(mXml画面定義.Xml表4売上, ",")
        sub各項目定義変換処理(strData, 79)
        strData = Split(mXml画面定義.Xml表4在庫, ",")
        sub各項目定義変換処理(strData, 80)
        strData = Split(mXml画面定義.Xml表4フォロー, ",")
        sub各項目定義変換処理(strData, 81)

        strData = Split(mXml画面定義.Xml表5合計, ",")
        sub各項目定義変換処理(strData, 82)
        strData = Split(mXml画面定義.Xml表5明細, ",")
        sub各項目定義変換処理(strData, 83)
        strData = Split(mXml画面定義.Xml表5売上, ",")
        sub各項目定義変換処理(strData, 84)
        strData = Split(mXml画面定義.Xml表5前在, ",")
        sub各項目定義変換処理(strData, 85)
        strData = Split(mXml画面定義.Xml表5移動出, ",")
        sub各項目定義変換処理(strData, 86)
        strData = Split(mXml画面定義.Xml表5移動入, ",")
        sub各項目定義変換処理(strData, 87)
        strData = Split(mXml画面定義.Xml表5後在, ",")
        sub各項目定義変換処理(strData, 88)

        ' Table 6 is items 89 to 94, with its base date at 89.
        strData = Split(mXml画面定義.Xml表6基準日, ",")
        sub各項目定義変換処理(strData, 89)
        strData = Split(mXml画面定義.Xml表6合計, ",")
        sub各項目定義変換処理(strData, 90)
        strData = Split(mXml画面定義.Xml表6明細, ",")
        sub各項目定義変換処理(strData, 91)
        strData = Split(mXml画面定義.Xml表6仕入, ",")
        sub各項目定義変換処理(strData, 92)
        strData = Split(mXml画面定義.Xml表6売上, ",")
        sub各項目定義変換処理(strData, 93)
        strData = Split(mXml画面定義.Xml表6在庫, ",")
        sub各項目定義変換処理(strData, 94)

        ' Table 7 is items 95 to 100, with its base date at 95.
        strData = Split(mXml画面定義.Xml表7基準日, ",")
        sub各項目定義変換処理(strData, 95)
        strData = Split(mXml画面定義.Xml表7合計, ",")
        sub各項目定義変換処理(strData, 96)
        strData = Split(mXml画面定義.Xml表7明細, ",")
        sub各項目定義変換処理(strData, 97)
        strData = Split(mXml画面定義.Xml表7仕入, ",")
        sub各項目定義変換処理(strData, 98)
        strData = Split(mXml画面定義.Xml表7売上, ",")
        sub各項目定義変換処理(strData, 99)
        strData = Split(mXml画面定義.Xml表7在庫, ",")
        sub各項目定義変換処理(strData, 100)

        ' Tables 8 and 9 are items 101 to 105 and 106 to 112.
        strData = Split(mXml画面定義.Xml表8合計, ",")
        sub各項目定義変換処理(strData, 101)
        strData = Split(mXml画面定義.Xml表8明細, ",")
        sub各項目定義変換処理(strData, 102)
        strData = Split(mXml画面定義.Xml表8売上, ",")
        sub各項目定義変換処理(strData, 103)
        strData = Split(mXml画面定義.Xml表8在庫, ",")
        sub各項目定義変換処理(strData, 104)
        strData = Split(mXml画面定義.Xml表8フォロー, ",")
        sub各項目定義変換処理(strData, 105)

        strData = Split(mXml画面定義.Xml表9合計, ",")
        sub各項目定義変換処理(strData, 106)
        strData = Split(mXml画面定義.Xml表9明細, ",")
        sub各項目定義変換処理(strData, 107)
        strData = Split(mXml画面定義.Xml表9売上, ",")
        sub各項目定義変換処理(strData, 108)
        strData = Split(mXml画面定義.Xml表9前在, ",")
        sub各項目定義変換処理(strData, 109)
        strData = Split(mXml画面定義.Xml表9移動出, ",")
        sub各項目定義変換処理(strData, 110)
        strData = Split(mXml画面定義.Xml表9移動入, ",")
        sub各項目定義変換処理(strData, 111)
        strData = Split(mXml画面定義.Xml表9後在, ",")
        sub各項目定義変換処理(strData, 112)

        '表示用チェックボックス
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, 2)

        ' Radio groups 1 to 3; subCommand_処理 later reads the Flag of group 2 filled here.
        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 4)

        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Runs last, on both paths through the read; an empty command line yields a single empty
        ' token, which subCommand_処理 treats like a missing value.
        strData = Split(mstrCommand, ",")
        subCommand項目定義変換処理(strData)
    End Sub
    ''' <summary>
    ''' Copies up to the first five tokens, trimmed, into gudtCommandData 1 to 5; tokens beyond the
    ''' fifth are ignored, and slots with no token keep their previous contents. E.g. "2, 15" stores
    ''' "2" in slot 1 and "15" in slot 2.
    ''' </summary>
    Private Sub subCommand項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        For intI = 0 To strData.GetUpperBound(0)

            Select Case intI
                Case Is = 0
                    gudtCommandData(1).mstrConnand = strData(0).Trim
                Case Is = 1
                    gudtCommandData(2).mstrConnand = strData(1).Trim
                Case Is = 2
                    gudtCommandData(3).mstrConnand = strData(2).Trim
                Case Is = 3
                    gudtCommandData(4).mstrConnand = strData(3).Trim
                Case Is = 4
                    gudtCommandData(5).mstrConnand = strData(4).Trim
            End Select
        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Copies fields 1 to 30 into the thirty header names of one report header entry, trimming
    ''' each; field 0 is ignored. A record with fewer than 31 fields throws
    ''' IndexOutOfRangeException, which inside the Try of subXml_画面定義_Read is reported as a read
    ''' failure.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm1 = strData(1).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm2 = strData(2).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm3 = strData(3).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm4 = strData(4).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm5 = strData(5).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm6 = strData(6).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm7 = strData(7).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm8 = strData(8).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm9 = strData(9).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm10 = strData(10).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm11 = strData(11).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm12 = strData(12).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm13 = strData(13).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm14 = strData(14).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm15 = strData(15).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm16 = strData(16).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm17 = strData(17).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm18 = strData(18).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm19 = strData(19).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm20 = strData(20).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm21 = strData(21).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm22 = strData(22).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm23 = strData(23).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm24 = strData(24).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm25 = strData(25).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm26 = strData(26).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm27 = strData(27).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm28 = strData(28).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm29 = strData(29).Trim
        gudt帳票ﾍｯﾀﾞ項目Data(intI).mstrHeaderNm30 = strData(30).Trim
    End Sub
    ''' <summary>
    ''' Parses a check box group record: Flag, group name, location and size, then six choice blocks
    ''' of enable flag, X, Y and label at fields 7 to 30. CInt accepts zero-padded text, "055"
    ''' giving 55, and CBool accepts "0" and "1" as False and True.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        gudtChkBox項目Data(intI).mintFlag = CInt(strData(1))
        gudtChkBox項目Data(intI).mstrGbxNm = strData(2).Trim
        gudtChkBox項目Data(intI).mintLocationX = CInt(strData(3))
        gudtChkBox項目Data(intI).mintLocationY = CInt(strData(4))
        gudtChkBox項目Data(intI).mintSizeWidth = CInt(strData(5))
        gudtChkBox項目Data(intI).mintSizeHeight = CInt(strData(6))
        gudtChkBox項目Data(intI).mblnchkNm1Flag = CBool(strData(7))
        gudtChkBox項目Data(intI).mintchkNm1_X = CInt(strData(8))
        gudtChkBox項目Data(intI).mintchkNm1_Y = CInt(strData(9))
        gudtChkBox項目Data(intI).mstrchkNm1 = strData(10).Trim
        gudtChkBox項目Data(intI).mblnchkNm2Flag = CBool(strData(11))
        gudtChkBox項目Data(intI).mintchkNm2_X = CInt(strData(12))
        gudtChkBox項目Data(intI).mintchkNm2_Y = CInt(strData(13))
        gudtChkBox項目Data(intI).mstrchkNm2 = strData(14).Trim
        gudtChkBox項目Data(intI).mblnchkNm3Flag = CBool(strData(15))
        gudtChkBox項目Data(intI).mintchkNm3_X = CInt(strData(16))
        gudtChkBox項目Data(intI).mintchkNm3_Y = CInt(strData(17))
        gudtChkBox項目Data(intI).mstrchkNm3 = strData(18).Trim
        gudtChkBox項目Data(intI).mblnchkNm4Flag = CBool(strData(19))
        gudtChkBox項目Data(intI).mintchkNm4_X = CInt(strData(20))
        gudtChkBox項目Data(intI).mintchkNm4_Y = CInt(strData(21))
        gudtChkBox項目Data(intI).mstrchkNm4 = strData(22).Trim
        gudtChkBox項目Data(intI).mblnchkNm5Flag = CBool(strData(23))
        gudtChkBox項目Data(intI).mintchkNm5_X = CInt(strData(24))
        gudtChkBox項目Data(intI).mintchkNm5_Y = CInt(strData(25))
        gudtChkBox項目Data(intI).mstrchkNm5 = strData(26).Trim
        gudtChkBox項目Data(intI).mblnchkNm6Flag = CBool(strData(27))
        gudtChkBox項目Data(intI).mintchkNm6_X = CInt(strData(28))
        gudtChkBox項目Data(intI).mintchkNm6_Y = CInt(strData(29))
        gudtChkBox項目Data(intI).mstrchkNm6 = strData(30).Trim
    End Sub
    ''' <summary>
    ''' Same layout and parsing as the check box record, into the radio array; the _Chk selection
    ''' flags are not set here but in Shown and subCommand_処理.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudtRadioB項目Data(intI).mintFlag = CInt(strData(1))
        gudtRadioB項目Data(intI).mstrGbxNm = strData(2).Trim
        gudtRadioB項目Data(intI).mintLocationX = CInt(strData(3))
        gudtRadioB項目Data(intI).mintLocationY = CInt(strData(4))
        gudtRadioB項目Data(intI).mintSizeWidth = CInt(strData(5))
        gudtRadioB項目Data(intI).mintSizeHeight = CInt(strData(6))
        gudtRadioB項目Data(intI).mblnchkNm1Flag = CBool(strData(7))
        gudtRadioB項目Data(intI).mintchkNm1_X = CInt(strData(8))
        gudtRadioB項目Data(intI).mintchkNm1_Y = CInt(strData(9))
        gudtRadioB項目Data(intI).mstrchkNm1 = strData(10).Trim
        gudtRadioB項目Data(intI).mblnchkNm2Flag = CBool(strData(11))
        gudtRadioB項目Data(intI).mintchkNm2_X = CInt(strData(12))
        gudtRadioB項目Data(intI).mintchkNm2_Y = CInt(strData(13))
        gudtRadioB項目Data(intI).mstrchkNm2 = strData(14).Trim
        gudtRadioB項目Data(intI).mblnchkNm3Flag = CBool(strData(15))
        gudtRadioB項目Data(intI).mintchkNm3_X = CInt(strData(16))
        gudtRadioB項目Data(intI).mintchkNm3_Y = CInt(strData(17))
        gudtRadioB項目Data(intI).mstrchkNm3 = strData(18).Trim
        gudtRadioB項目Data(intI).mblnchkNm4Flag = CBool(strData(19))
        gudtRadioB項目Data(intI).mintchkNm4_X = CInt(strData(20))
        gudtRadioB項目Data(intI).mintchkNm4_Y = CInt(strData(21))
        gudtRadioB項目Data(intI).mstrchkNm4 = strData(22).Trim
        gudtRadioB項目Data(intI).mblnchkNm5Flag = CBool(strData(23))
        gudtRadioB項目Data(intI).mintchkNm5_X = CInt(strData(24))
        gudtRadioB項目Data(intI).mintchkNm5_Y = CInt(strData(25))
        gudtRadioB項目Data(intI).mstrchkNm5 = strData(26).Trim
        gudtRadioB項目Data(intI).mblnchkNm6Flag = CBool(strData(27))
        gudtRadioB項目Data(intI).mintchkNm6_X = CInt(strData(28))
        gudtRadioB項目Data(intI).mintchkNm6_Y = CInt(strData(29))
        gudtRadioB項目Data(intI).mstrchkNm6 = strData(30).Trim
    End Sub
    ''' <summary>
    ''' Parses one item record into gudt項目Data(intI). Name, NoteContents, Memo1 and Memo2 keep their
    ''' padding, while the numeric fields go through CInt or CLng, so "0010" becomes 10.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        gudt項目Data(intI).mstrName = strData(1)
        gudt項目Data(intI).mintFlag = CInt(strData(2))
        gudt項目Data(intI).mintKey = CInt(strData(3))
        gudt項目Data(intI).mintPosX = CInt(strData(4))
        gudt項目Data(intI).mintPosY = CInt(strData(5))
        gudt項目Data(intI).mintIndex = CInt(strData(6))
        gudt項目Data(intI).mintTabStop = CInt(strData(7))
        gudt項目Data(intI).mintHome = CInt(strData(8))
        gudt項目Data(intI).mintOrder = CInt(strData(9))
        gudt項目Data(intI).mintNoteFlag = CInt(strData(10))
        gudt項目Data(intI).mstrNoteContents = strData(11)
        ' ToTxtFlag is taken from the record only when Flag is exactly 1; with Flag 0 or 10 it is
        ' forced to 0, so the default store record, Flag 10 with ToTxtFlag 1, ends with 0.
        ' gFrmﾌﾟﾘﾝﾄ範囲_Out reads item 16's value to decide whether the product-number To box
        ' counts.
        If gudt項目Data(intI).mintFlag = 1 Then
            gudt項目Data(intI).mintToTxtFlag = CInt(strData(12))
        Else
            gudt項目Data(intI).mintToTxtFlag = 0
        End If
        ' Item 16, the product-number record, keeps text bounds; every other index is converted
        ' with CLng, e.g. "0000000099999" to 99999.
        If intI = 16 Then
            gudt項目Data(intI).mstrInitFrom = strData(13).Trim
            gudt項目Data(intI).mstrInitTo = strData(14).Trim

        Else
            gudt項目Data(intI).mlngInitFrom = CLng(strData(13))
            gudt項目Data(intI).mlngInitTo = CLng(strData(14))
        End If
        gudt項目Data(intI).mintNnsMaxByte = CInt(strData(15))
        gudt項目Data(intI).mintCopyFlag = CInt(strData(16))
        gudt項目Data(intI).mstrMemo1 = strData(17)
        gudt項目Data(intI).mstrMemo2 = strData(18)


    End Sub

    ''' <summary>
    ''' Opens the calendar popup for the date text box passed as objDate, placed beside the
    ''' definition item chosen by gintTag and preselecting the box's current date. A chosen date is
    ''' written back into the box; otherwise focus is returned to the box. Tags other than 65, 71,
    ''' 89 and 95 leave the popup's position, caption and selection at the popup's own values.
    ''' </summary>
    Public Sub subｶﾚﾝﾀﾞｰ処理(ByVal objDate As Object)
        Dim frmG As New mFrmMCalender

        With frmG
            ' gintIni週開始曜日 comes from the initial settings in Load; values outside 1 to 7 leave
            ' FirstDayOfWeek unchanged.
            Select Case gintIni週開始曜日
                Case 1
                    .mclMCalender1.FirstDayOfWeek = Day.Sunday
                Case 2
                    .mclMCalender1.FirstDayOfWeek = Day.Monday
                Case 3
                    .mclMCalender1.FirstDayOfWeek = Day.Tuesday
                Case 4
                    .mclMCalender1.FirstDayOfWeek = Day.Wednesday
                Case 5
                    .mclMCalender1.FirstDayOfWeek = Day.Thursday
                Case 6
                    .mclMCalender1.FirstDayOfWeek = Day.Friday
                Case 7
                    .mclMCalender1.FirstDayOfWeek = Day.Saturday
            End Select

            ' The four handled tags are the base-date items of tables 2, 3, 6 and 7.
            Select Case gintTag
                Case 65

                    ' Position is the item's PosY and PosX plus fixed offsets; for item 65 in the
                    ' defaults (PosX 50, PosY 110) this gives Top 133 and Left 329.
                    .Top = gudt項目Data(65).mintPosY + 21 + 2
                    .Left = gudt項目Data(65).mintPosX + 277 + 2
                    ' Slashes are removed, the digits are read as an Integer and laid out as
                    ' 0000/00/00 before IsDate checks them. 12345678 becomes "1234/56/78", which
                    ' is not a date, so the start date is used. An empty or non-numeric box reads
                    ' as 0, which is not a date either.
                    If IsDate(Format$(Val(Replace(CType(objDate, TextBox).Text, "/", "")), "0000/00/00")) Then
                        ' The formatted text is assigned to SelectionEnd through VB's implicit
                        ' string-to-Date conversion.
                        .mclMCalender1.SelectionEnd = Format$(Val(Replace(CType(objDate, TextBox).Text, "/", "")), "0000/00/00")
                    Else
                        ' The fallback is the system date from Load, an eight-digit yyyymmdd
                        ' number laid out the same way.
                        .mclMCalender1.SelectionEnd = Format$(gintSTART_Date, "0000/00/00")
                    End If
                    .Text = "年月日の選択"
                Case 71

                    ' Tags 71 and 95 use larger offsets than 65 and 89; with the default PosX 50
                    ' and PosY 110, item 71 gives Top 136 and Left 337.
                    .Top = gudt項目Data(71).mintPosY + 21 + 5
                    .Left = gudt項目Data(71).mintPosX + 277 + 10
                    If IsDate(Format$(Val(Replace(CType(objDate, TextBox).Text, "/", "")), "0000/00/00")) Then
                        .mclMCalender1.SelectionEnd = Format$(Val(Replace(CType(objDate, TextBox).Text, "/", "")), "0000/00/00")
                    Else
                        .mclMCalender1.SelectionEnd = Format$(gintSTART_Date, "0000/00/00")
                    End If
                    .Text = "年月日の選択"
                Case 89

                    .Top = gudt項目Data(89).mintPosY + 21 + 2
                    .Left = gudt項目Data(89).mintPosX + 277 + 2
                    If IsDate(Format$(Val(Replace(CType(objDate, TextBox).Text, "/", "")), "0000/00/00")) Then
                        .mclMCalender1.SelectionEnd = Format$(Val(Replace(CType(objDate, TextBox).Text, "/", "")), "0000/00/00")
                    Else
                        .mclMCalender1.SelectionEnd = Format$(gintSTART_Date, "0000/00/00")
                    End If
                    .Text = "年月日の選択"

                Case 95

                    .Top = gudt項目Data(95).mintPosY + 21 + 5
                    .Left = gudt項目Data(95).mintPosX + 277 + 10
                    If IsDate(Format$(Val(Replace(CType(objDate, TextBox).Text, "/", "")), "0000/00/00")) Then
                        .mclMCalender1.SelectionEnd = Format$(Val(Replace(CType(objDate, TextBox).Text, "/", "")), "0000/00/00")
                    Else
                        .mclMCalender1.SelectionEnd = Format$(gintSTART_Date, "0000/00/00")
                    End If
                    .Text = "年月日の選択"

            End Select

            ' Blocks until the popup closes; mblnOutFlag and mdtmOutDate are read after it.
            .ShowDialog()
            If .mblnOutFlag = True Then
                Call mclMCalender_Get(.mdtmOutDate, objDate)
            Else
                ' Without a date, focus moves forward from the box and then one step back from the
                ' new active control, which lands on the box again when the tab order runs
                ' straight through.
                Me.SelectNextControl(CType(objDate, TextBox), True, True, True, True)
                Me.SelectNextControl(ActiveControl, False, True, True, True)
            End If
        End With
        ' The popup is created on each call and disposed after use.
        frmG.Dispose()
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Writes yyyy/MM/dd, the layout that the slash stripping in subｶﾚﾝﾀﾞｰ処理 reads back as eight
    ''' digits.
    ''' </summary>
    Private Sub mclMCalender_Get(ByVal dtmOutdate As DateTime, ByVal objDate As Object)
        'カレンダーからのデータ受取
        CType(objDate, TextBox).Text = Format$(dtmOutdate, "yyyy/MM/dd")
        CType(objDate, TextBox).Focus()
    End Sub
#End Region

#Region " プリントイベント制御 "
    '***************************************************************
    '* 機能         : 出力呼出時の処理を実行
    '*              : Frmプリント範囲_Out
    '* 　　          
    '***************************************************************
    Private Sub gFrmﾌﾟﾘﾝﾄ範囲_Out(ByVal e As Integer)
        ' e is the function key number raised by the print-range form: 17 opens the settings form,
        ' 1 ends the program and 12 validates the conditions and opens the report form; any other
        ' number only resets the panel message and cursor at the end.
        Dim intI As Integer
        Dim objFrmSK5006_設定 As FrmSK5006_設定
        Dim objFrmSK5006 As BestItemForm

        ' The wait cursor is reset on each validation exit and at the end; the F1 path leaves
        ' without resetting it because both forms close.
        Me.Cursor = Cursors.WaitCursor

        With gFrmﾌﾟﾘﾝﾄ範囲
            '担当者選択か
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            Select Case e
                Case 17                         '設定
                    ' The settings form is modal and disposed right after; the panel is then
                    ' redisplayed.
                    objFrmSK5006_設定 = New FrmSK5006_設定
                    objFrmSK5006_設定.ShowDialog()
                    objFrmSK5006_設定.Dispose()
                    .CntFP.cntsubFP_Disp(1)
                Case 1
                    '終了の場合は、続行しない。
                    glngIni担当者 = .glngIni担当者
                    ' Closing the dialog makes its ShowDialog in FrmSK5006_Shown return; this form
                    ' is also closed here directly.
                    .Close()
                    Me.Close()
                    Exit Sub
                Case 12

                    '入力ﾃﾞｰﾀﾁｪｯｸ
                    Select Case True
                        ' A blank store name label means no valid store was entered; Trim =
                        ' Nothing also matches an empty string. The text of message 103/60 is
                        ' shown in the panel.
                        Case gFrmﾌﾟﾘﾝﾄ範囲.lbl店舗NmFrom.Text.Trim = Nothing

                            Call gobjCommDB.FncGET_MSG(103, 60)
                            gFrmﾌﾟﾘﾝﾄ範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                            gFrmﾌﾟﾘﾝﾄ範囲.CntFP.cntsubFP_Disp(5)
                            Me.Cursor = Cursors.Default

                            Exit Sub

                    End Select
                    'Picking情報
                    Dim intTenCnt As Integer
                    intTenCnt = 0
                    ' Store groups are counted only when the store item has Flag 10 and the
                    ' processing store from the initial settings is 99999; otherwise intTenCnt
                    ' stays 0 and the check passes. With two groups marked blnGSEL the count is 2
                    ' and the run is refused.
                    If gudt項目Data(1).mintFlag = 10 And gintIni処理店舗 = 99999 Then
                        For intI = 0 To gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET.Length - 1
                            If gFrmﾌﾟﾘﾝﾄ範囲.gFrm店舗選択.mudtGROUP_SET(intI).blnGSEL Then
                                intTenCnt = intTenCnt + 1
                            End If
                        Next
                    End If

                    ' Only more than one selected group is refused; zero or one passes.
                    If intTenCnt > 1 Then
                        Call gobjCommDB.FncGET_MSG(103, 17)

                        gFrmﾌﾟﾘﾝﾄ範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_2 & vbNewLine _
                      & "店舗グループは一つだけお選び下さい。"
                        gFrmﾌﾟﾘﾝﾄ範囲.CntFP.cntsubFP_Disp(5)
                        Me.Cursor = Cursors.Default

                        Exit Sub
                    End If

                    '商品区分
                    Select Case True
                        ' Refuses the run when neither a product-number range nor a section is
                        ' given: From is blank, To is blank or ignored because item 16's ToTxtFlag
                        ' is 0, and the section name label is blank. With the defaults item 16 has
                        ' ToTxtFlag 0, so only the From box and the section count.
                        Case Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番From.Text.TrimEnd) = 0 And (Len(gFrmﾌﾟﾘﾝﾄ範囲.txt品番to.Text.TrimEnd) = 0 Or gudt項目Data(16).mintToTxtFlag = 0) _
                            AndAlso gFrmﾌﾟﾘﾝﾄ範囲.lbl部門NmFrom.Text.Trim = Nothing

                            Call gobjCommDB.FncGET_MSG(111, 60)
                            gFrmﾌﾟﾘﾝﾄ範囲.CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1 & gobjCommDB.mstrMsg_2
                            gFrmﾌﾟﾘﾝﾄ範囲.CntFP.cntsubFP_Disp(5)
                            Me.Cursor = Cursors.Default

                            Exit Sub

                    End Select

                    'ワーニングメッセージ
                    With gobjCommDB
                        ' The warning text of message 37/37 is shown in the panel, and DoEvents
                        ' lets it paint before the modal report form takes over.
                        If .FncGET_MSG(37, 37) = True Then
                            gFrmﾌﾟﾘﾝﾄ範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                        gFrmﾌﾟﾘﾝﾄ範囲.CntFP.cntsubFP_Disp(5)
                    End With
                    System.Windows.Forms.Application.DoEvents()
                    ' A new BestItemForm is created for each F12 press, shown modally and disposed
                    ' once it closes.
                    objFrmSK5006 = New BestItemForm
                    objFrmSK5006.ShowDialog()

                    objFrmSK5006.Dispose()
            End Select

        End With
        ' Reached after every case except F1 and the early exits, clearing the panel message.
        gFrmﾌﾟﾘﾝﾄ範囲.CntFP.mcntFPstrMsg = ""
        gFrmﾌﾟﾘﾝﾄ範囲.CntFP.cntsubFP_Disp(5)

        Me.Cursor = Cursors.Default
        e = 0
    End Sub
    '***************************************************************
    '* 機能         : 
    '*              : Frmﾌﾟﾘﾝﾄ_Frmプリント範囲_TxtIn
    '*　　データ編集 gintMS = 1：マスター選択後データ取得
    '***************************************************************
    Public Sub HandlePrintRangeTextIn(ByVal e As Integer)
        Dim intCntKey As Integer                'カウンター
        intCntKey = e
    End Sub


    ''' <summary>
    ''' Called when the print-range form is shown; puts the caret in the year-month From box with
    ''' its text selected, so typing replaces it.
    ''' </summary>
    Public Sub HandlePrintRangeShownGo()
        With gFrmﾌﾟﾘﾝﾄ範囲
            .txt年月From.Focus()
            .txt年月From.SelectAll()
        End With
    End Sub
    '***************************************************************
    '* 機能         : テキストボックスデータチェック後、処理実行
    '*              ：Frmプリント範囲_TxtChg
    '***************************************************************
    Public Sub HandlePrintRangeTextChanged(ByVal e As Integer)
        With gFrmﾌﾟﾘﾝﾄ範囲

        End With
    End Sub
    '***************************************************************
    '* 機能         : テキストボックスフォーカスLOST後、処理実行
    '*              ：Frmﾌﾟﾘﾝﾄ範囲_Lost
    '***************************************************************
    Public Sub HandlePrintRangeLost(ByVal e As Integer)
        ' Leaves at once if the shared print-range form reference has already been cleared, as
        ' FormClosed does.
        If gFrmﾌﾟﾘﾝﾄ範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmﾌﾟﾘﾝﾄ範囲

            'キャンセルされた場合は抜けるcmdCnlイベントの動作に制限を掛ける為
            If .mblnChk_Cancel = True Then
                .mblnChk_Cancel = False : Exit Sub
            End If
            ' Cleared on the normal path too, so a stale flag never carries over to a later event.
            .mblnChk_Cancel = False

            Select Case e


            End Select

        End With
    End Sub
    Public Sub gFrmﾌﾟﾘﾝﾄ範囲_Rbn1Chg(ByVal e As Integer)

        Select Case e           'フォーカスのあるTEXTの位置
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub

    Public Sub gFrmﾌﾟﾘﾝﾄ範囲_Rbn2Chg(ByVal e As Integer)

        Select Case e           'フォーカスのあるTEXTの位置
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmﾌﾟﾘﾝﾄ範囲_Rbn3Chg(ByVal e As Integer)

        Select Case e           'フォーカスのあるTEXTの位置
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmﾌﾟﾘﾝﾄ範囲_Chk1Chg(ByVal e As Integer)
        Select Case e           'フォーカスのあるTEXTの位置
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
    Public Sub gFrmﾌﾟﾘﾝﾄ範囲_Chk2Chg(ByVal e As Integer)
        Select Case e           'フォーカスのあるTEXTの位置
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Serialisable shape of the definition file, each field holding one comma-separated record.
    ''' XmlSerializer writes each public field as an element named after it, so renaming a field
    ''' stops existing files from filling it; the unfilled field stays Nothing, and its conversion
    ''' then fails on the missing fields, which the read reports as an error.
    ''' </summary>
    Public Structure XmlData
        Public Xml名称 As String
        Public Xmlタイトル As String
        Public Xml店舗 As String
        Public Xml年月 As String
        Public Xml日付 As String
        Public Xml大分類 As String
        Public Xml分類 As String
        Public Xml部門 As String
        Public Xml仕入先 As String
        Public Xmlメーカー As String
        Public Xml商品 As String
        Public Xml得意先 As String
        Public Xml担当者 As String
        Public Xmlクラス As String
        Public Xml委託 As String
        Public Xmlレポート As String
        Public Xmlレジ As String
        Public Xml品番 As String
        Public Xmlカラー As String
        Public Xmlサイズ As String
        Public Xml季節 As String
        Public Xml年月日 As String
        Public Xml年月日２ As String
        Public Xml年月日３ As String
        Public Xml年月日４ As String
        Public Xml最初仕入日 As String

        Public Xml表1店舗 As String
        Public Xml表1シーズン As String
        Public Xml表1アイテム As String
        Public Xml表1表示順 As String
        Public Xml表1売上期間 As String
        Public Xml表1順位 As String
        Public Xml表1合計 As String
        Public Xml表1計アイテム As String
        Public Xml表1計仕入数 As String
        Public Xml表1計売数 As String
        Public Xml表1計在庫数 As String
        Public Xml表1計返品数 As String
        Public Xml表1計下代率 As String
        Public Xml表1計ロス率 As String
        Public Xml表1計粗利率 As String
        Public Xml表1計仕入高 As String
        Public Xml表1計実売 As String
        Public Xml表1計粗利高 As String
        Public Xml表1計回転日数1 As String
        Public Xml表1計回転日数2 As String
        Public Xml表1計消化率 As String
        Public Xml表1明細 As String
        Public Xml表1明細アイテム As String
        Public Xml表1ブランド As String
        Public Xml表1品番 As String
        Public Xml表1商品名 As String
        Public Xml表1上代 As String
        Public Xml表1仕入数 As String
        Public Xml表1売数 As String
        Public Xml表1在庫数 As String
        Public Xml表1返品数 As String
        Public Xml表1下代率 As String
        Public Xml表1在庫日数 As String
        Public Xml表1ロス率 As String
        Public Xml表1粗利率 As String
        Public Xml表1仕入高 As String
        Public Xml表1実売 As String
        Public Xml表1粗利高 As String
        Public Xml表1回転日数1 As String
        Public Xml表1回転日数2 As String
        Public Xml表1消化率 As String

        Public Xml表2基準日 As String
        Public Xml表2合計 As String
        Public Xml表2明細 As String
        Public Xml表2仕入 As String
        Public Xml表2売上 As String
        Public Xml表2在庫 As String

        Public Xml表3基準日 As String
        Public Xml表3合計 As String
        Public Xml表3明細 As String
        Public Xml表3仕入 As String
        Public Xml表3売上 As String
        Public Xml表3在庫 As String

        Public Xml表4合計 As String
        Public Xml表4明細 As String
        Public Xml表4売上 As String
        Public Xml表4在庫 As String
        Public Xml表4フォロー As String

        Public Xml表5合計 As String
        Public Xml表5明細 As String
        Public Xml表5売上 As String
        Public Xml表5前在 As String
        Public Xml表5移動出 As String
        Public Xml表5移動入 As String
        Public Xml表5後在 As String

        Public Xml表6基準日 As String
        Public Xml表6合計 As String
        Public Xml表6明細 As String
        Public Xml表6仕入 As String
        Public Xml表6売上 As String
        Public Xml表6在庫 As String

        Public Xml表7基準日 As String
        Public Xml表7合計 As String
        Public Xml表7明細 As String
        Public Xml表7仕入 As String
        Public Xml表7売上 As String
        Public Xml表7在庫 As String

        Public Xml表8合計 As String
        Public Xml表8明細 As String
        Public Xml表8売上 As String
        Public Xml表8在庫 As String
        Public Xml表8フォロー As String

        Public Xml表9合計 As String
        Public Xml表9明細 As String
        Public Xml表9売上 As String
        Public Xml表9前在 As String
        Public Xml表9移動出 As String
        Public Xml表9移動入 As String
        Public Xml表9後在 As String

        ''' <summary>
        ''' Check box and radio records use the choice-block layout parsed by subチェックボックス定義変換処理 and
        ''' subラジオボックス定義変換処理.
        ''' </summary>
        Public Xmlチェック1 As String
        Public Xmlチェック2 As String

        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        ''' <summary>
        ''' Report header records hold up to 30 column captions after a leading Dummy field.
        ''' </summary>
        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String

        ''' <summary>
        ''' Printer name for the header; a blank value leaves header slot 11 unset.
        ''' </summary>
        Public Xmlプリンター As String
    End Structure
End Class
