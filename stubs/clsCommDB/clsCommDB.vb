' 代替: 共通ライブラリ clsCommDB (共通開始・終了、初期設定ファイル、DB接続、システム日付、メッセージ、CSV書出し) の最小限の実装
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Npgsql

Namespace clsCommDB

    '初期設定ファイル (INI\CommonIni.xml) の内容。要素名 = フィールド名
    <XmlRoot("CommonIni")>
    Public Class XmlIni
        Public Xml会社 As String = "1"
        Public Xml店舗 As String = "0"
        Public Xml名称 As String = ""
        Public Xml端末 As String = "0"
        Public Xml端末名称 As String = ""
        Public Xml担当者 As String = "0"
        Public Xml複数起動 As String = "0"
        Public Xmlオラクル As String = ""
        Public XmlCSV_READ_PATH As String = ""
        Public XmlCSV_READ_PATHLast As String = ""
        Public XmlCSV_READ_Last As String = "0"
        Public XmlCSV_WRITE_PATH As String = ""
        Public XmlCSV_WRITE_PATHLast As String = ""
        Public XmlCSV_WRITE_Last As String = "0"
        Public XmlEXCEL_PATH As String = ""
        Public XmlPDF_PATH As String = ""
        Public XmlLOG_PATH As String = ""
        Public XmlLOG As String = "0"
        Public Xml端末Level As String = "0"
        Public Xml担当Level As String = "0"
        Public XmlメンテMode As String = "0"
        Public Xml実行チェック As String = "0"
        Public XmlSuperPassWord As String = "0"
        Public XmlPrintNo As String = "0"
        Public Xml検索 As String = "0"
        Public Xml処理店舗 As String = "99999"
        Public Xmlプリンター As String = ""
        Public Xml週開始曜日 As String = "1"
    End Class

    Public Class mclsCommDB

        Public mstrPATH As String = ""                  'プログラムのフォルダ (INI フォルダの親)
        Public Xml初期設定 As New XmlIni                '初期設定
        Public mintSYSDATE As Integer                   'サーバー日付 yyyymmdd
        Public mintSYSDATE_Time As Integer              'サーバー時刻 hhmmss
        Public mstrMsg_1 As String = ""
        Public mstrMsg_2 As String = ""
        'CSV・PDF 書出しダイアログ (入力)
        Public mstrCSV_Write_Title As String = ""
        Public mstrCSV_Write_Path As String = ""        '初期フォルダ → 選ばれたフォルダ
        Public mstrCSV_Write_Name As String = ""
        Public mstrCSV_Write_Filter As String = ""
        Public mstrCSV_Write_Filter_Chk As String = ""
        '(出力)
        Public mstrCSV_Write_File_Name As String = ""
        Public mintCSV_Write_Status As Integer           '0 正常, 1 キャンセル, 2 上書き不許可, 9 エラー

        Private mcnn As NpgsqlConnection
        Private mintSEQ As Integer

        Public Property mcnnMate() As NpgsqlConnection
            Get
                Return mcnn
            End Get
            Set(ByVal value As NpgsqlConnection)
                mcnn = value
            End Set
        End Property

        '印刷連番 (参照のたびに 1～999 を循環)
        Public ReadOnly Property mintPrintSEQ_999() As Integer
            Get
                mintSEQ = mintSEQ Mod 999 + 1
                Return mintSEQ
            End Get
        End Property

        Private Function fncIniFile() As String
            Return Path.Combine(mstrPATH, "INI", "CommonIni.xml")
        End Function

        '共通開始: 初期設定ファイルを読む
        Public Function pfc共通開始() As Boolean
            Try
                Using objFS As New FileStream(fncIniFile(), FileMode.Open, FileAccess.Read)
                    Xml初期設定 = CType(New XmlSerializer(GetType(XmlIni)).Deserialize(objFS), XmlIni)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        '共通終了: 初期設定ファイルへ書き戻す (担当者、担当Level、最終CSVフォルダなど)
        Public Sub psb共通終了()
            Try
                Using objSW As New StreamWriter(fncIniFile(), False, New UTF8Encoding(False))
                    Call New XmlSerializer(GetType(XmlIni)).Serialize(objSW, Xml初期設定)
                End Using
            Catch ex As Exception
            End Try
        End Sub

        'データベース接続 (接続文字列 = Xmlオラクル)
        Public Function pfcDBOpen() As Boolean
            Try
                mcnn = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnn.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        'サーバーの日付・時刻
        Public Function pfcGetSysdate() As Boolean
            Try
                Dim dtb As DataTable = modSQL.fncSQL_Get(mcnn, "SELECT to_char(now(),'YYYYMMDD')::int AS d, to_char(now(),'HH24MISS')::int AS t")
                mintSYSDATE = CInt(dtb.Rows(0)("d"))
                mintSYSDATE_Time = CInt(dtb.Rows(0)("t"))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        'メッセージ取得: a → mstrMsg_1, b → mstrMsg_2 (b = 0 は "")
        Public Function FncGET_MSG(ByVal intMsg1 As Integer, ByVal intMsg2 As Integer) As Boolean
            mstrMsg_1 = ""
            mstrMsg_2 = ""
            Try
                Dim dtb As DataTable = modSQL.fncSQL_Get(mcnn, "SELECT no, msg FROM msg WHERE no IN (@p0, @p1)", intMsg1, intMsg2)
                Dim bln1 As Boolean = False, bln2 As Boolean = (intMsg2 = 0)
                For Each dr As DataRow In dtb.Rows
                    If CInt(dr("no")) = intMsg1 Then mstrMsg_1 = CStr(dr("msg")) : bln1 = True
                    If CInt(dr("no")) = intMsg2 AndAlso intMsg2 <> 0 Then mstrMsg_2 = CStr(dr("msg")) : bln2 = True
                Next
                Return bln1 And bln2
            Catch ex As Exception
                Return False
            End Try
        End Function

        'CSV・PDF の保存先ダイアログ (書き込みはしない)
        Public Function pfcCSV_Write_Main() As Boolean
            mstrCSV_Write_File_Name = ""
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    If mstrCSV_Write_Path <> "" AndAlso Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    dlg.OverwritePrompt = False
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Return False
                    End If
                    Dim strFile As String = dlg.FileName
                    If mstrCSV_Write_Filter_Chk <> "" AndAlso Not strFile.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                        strFile &= mstrCSV_Write_Filter_Chk
                    End If
                    If File.Exists(strFile) AndAlso MsgBox(strFile & vbCrLf & "は既に存在します。上書きしますか？",
                                                           MsgBoxStyle.YesNo Or MsgBoxStyle.Question, mstrCSV_Write_Title) <> MsgBoxResult.Yes Then
                        mintCSV_Write_Status = 2
                        Return False
                    End If
                    mstrCSV_Write_File_Name = strFile
                    mstrCSV_Write_Path = Path.GetDirectoryName(strFile)
                    mintCSV_Write_Status = 0
                    Return True
                End Using
            Catch ex As Exception
                mintCSV_Write_Status = 9
                Return False
            End Try
        End Function

        'CSV 1 行書出し (Shift_JIS、blnAppend = False で新規)
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                Using objSW As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Encoding.GetEncoding("Shift_JIS"))
                    objSW.WriteLine(strData)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

    'パラメータ付き SQL の下請け (マスタ各クラス共通)
    Friend Module modSQL
        Private Function fncCmd(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal objPara() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(strSQL, cnn)
            For i As Integer = 0 To objPara.Length - 1
                cmd.Parameters.Add(New NpgsqlParameter("p" & i, objPara(i)))
            Next
            Return cmd
        End Function

        Friend Function fncSQL_Get(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataTable
            Dim dtb As New DataTable
            Using cmd As NpgsqlCommand = fncCmd(cnn, strSQL, objPara), rdr As NpgsqlDataReader = cmd.ExecuteReader()
                dtb.Load(rdr)
            End Using
            Return dtb
        End Function

        'CD (Integer)・NM の一覧を dt に詰める (列が無ければ作る)
        Friend Function fncCDNM_Get(ByRef dt As DataTable, ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As Boolean
            If dt Is Nothing Then dt = New DataTable
            dt.Clear()
            If dt.Columns.Count = 0 Then
                dt.Columns.Add("CD", GetType(Integer))
                dt.Columns.Add("NM", GetType(String))
            End If
            For Each dr As DataRow In fncSQL_Get(cnn, strSQL, objPara).Rows
                dt.Rows.Add(CInt(dr("cd")), CStr(dr("nm")))
            Next
            Return dt.Rows.Count > 0
        End Function

        Friend Function fncSQL_Exec(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As Integer
            Using cmd As NpgsqlCommand = fncCmd(cnn, strSQL, objPara)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Module

End Namespace
