Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Npgsql
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'**********************************************************************
'*　ModuleName:　　　　TestProgram
'*　機能:　　　　　　　テスト共通。プログラムを Main と同じ既定インスタンスで起動し、
'*　　　　　　　　　　　画面は一つのスレッドで動かす。データベースは TestData.sql に戻す
'**********************************************************************
Friend Module TestProgram

    Private mthdUI As Thread
    Private mfrmUI As Form
    Private mblnStarted As Boolean

    '画面を扱う処理はすべてこのスレッドで実行する
    Public Sub subUI(ByVal act As Action)
        If mthdUI Is Nothing Then
            Dim evtReady As New ManualResetEvent(False)
            mthdUI = New Thread(Sub()
                                    mfrmUI = New Form
                                    Dim h As IntPtr = mfrmUI.Handle
                                    evtReady.Set()
                                    Application.Run()
                                End Sub)
            mthdUI.IsBackground = True
            mthdUI.SetApartmentState(ApartmentState.STA)
            mthdUI.Start()
            evtReady.WaitOne()
        End If
        Dim exErr As Exception = Nothing
        mfrmUI.Invoke(New Action(Sub()
                                     Try
                                         act()
                                     Catch ex As Exception
                                         exErr = ex
                                     End Try
                                 End Sub))
        If exErr IsNot Nothing Then Throw New Exception(exErr.Message, exErr)
    End Sub

    '非公開のメソッド・フィールドを呼ぶ (フォームの処理をそのまま使う)
    Public Function fncCall(ByVal obj As Object, ByVal strName As String, ParamArray args() As Object) As Object
        Dim mi As MethodInfo = obj.GetType.GetMethod(strName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
        Try
            Return mi.Invoke(obj, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Public Function fncField(ByVal obj As Object, ByVal strName As String) As Object
        Return obj.GetType.GetField(strName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(obj)
    End Function

    '既定インスタンス (My.Forms.mFrmSK5006)
    Public Function fncHost() As mFrmSK5006
        Dim typMy As Type = GetType(mFrmSK5006).Assembly.GetType("SK5006.My.MyProject")
        Dim objForms As Object = typMy.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Return CType(objForms.GetType.GetProperty("mFrmSK5006").GetValue(objForms), mFrmSK5006)
    End Function

    '接続文字列は初期設定ファイルから
    Public Function fncConnect() As NpgsqlConnection
        Dim xml As New Xml.XmlDocument
        xml.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "CommonIni.xml"))
        Dim cnn As New NpgsqlConnection(fncDb(xml.SelectSingleNode("//Xmlオラクル").InnerText))
        cnn.Open()
        Return cnn
    End Function

    '環境変数 SK_TEST_DB があればそのデータベースを使う (並行して試すとき)
    Private Function fncDb(ByVal strConnect As String) As String
        Dim strDb As String = Environment.GetEnvironmentVariable("SK_TEST_DB")
        If String.IsNullOrEmpty(strDb) Then Return strConnect
        Return strConnect.Replace("Database=sk5006", "Database=" & strDb)
    End Function

    Public Sub subSQL(ByVal strSQL As String)
        Using cnn As NpgsqlConnection = fncConnect(), cmd As New NpgsqlCommand(strSQL, cnn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function fncScalar(ByVal strSQL As String) As Object
        Using cnn As NpgsqlConnection = fncConnect(), cmd As New NpgsqlCommand(strSQL, cnn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    'データベースをテスト用データに戻す
    Public Sub subResetDb()
        subSQL(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TestData.sql")))
    End Sub

    '---------------------------------------------------------------------
    ' Main と同じく既定インスタンスの Load と Shown を動かす。Shown が開いた
    ' ﾌﾟﾘﾝﾄ範囲画面は表示されたところで隠して戻す (画面と部品はそのまま残る)。
    ' Shown の最後の Close はハンドルのないフォームを破棄するだけなので、
    ' 既定インスタンスを作り直してもう一度 Load を通す。
    '---------------------------------------------------------------------
    Public Sub subStart()
        '前のテストのメッセージボックス閉じを止める
        If mtmrMsgBox IsNot Nothing Then subUI(Sub() mtmrMsgBox.Stop())
        subResetDb()
        If mblnStarted Then Return
        ' Mono の StartupPath はテストホストのフォルダーなので、初期設定ファイルをそこへ置き、
        ' 画面定義ファイルは初回起動で作らせる
        ' (同時に動く別のテストとはロックファイルで順番にする)
        Dim strINI As String = Path.Combine(Application.StartupPath, "INI")
        Directory.CreateDirectory(strINI)
        Using fsLock As FileStream = fncLock()
            Dim strXml As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "CommonIni.xml"))
            File.WriteAllText(Path.Combine(strINI, "CommonIni.xml"), fncDb(strXml))
            File.Delete(Path.Combine(strINI, "SK5006_ｱｲﾃﾑ別ﾍﾞｽﾄ品番.xml"))
            subUI(Sub()
                      Dim frm As mFrmSK5006 = fncHost()
                      fncCall(frm, "mFrmSK5006_Load", frm, EventArgs.Empty)
                      subWhenShown(gFrmﾌﾟﾘﾝﾄ範囲, Sub() gFrmﾌﾟﾘﾝﾄ範囲.Hide())
                      fncCall(frm, "FrmSK5006_Shown", frm, EventArgs.Empty)
                      frm = fncHost()
                      fncCall(frm, "mFrmSK5006_Load", frm, EventArgs.Empty)
                  End Sub)
        End Using
        mblnStarted = True
    End Sub

    Private Function fncLock() As FileStream
        Do
            Try
                Return New FileStream(Path.Combine(Path.GetTempPath(), "sk5006-test.lock"), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
            Catch ex As IOException
                Thread.Sleep(200)
            End Try
        Loop
    End Function

    'フォームが表示されたら act を実行する (ShowDialog の中で動く)
    Public Sub subWhenShown(ByVal frm As Form, ByVal act As Action)
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 If frm.Visible Then
                                     tmr.Stop()
                                     act()
                                 End If
                             End Sub
        tmr.Start()
    End Sub

    'メッセージボックスが出たら文言を記録して閉じる
    '(次の subStart まで動く)
    Private mtmrMsgBox As System.Windows.Forms.Timer
    Public Function fncCloseMsgBox() As List(Of String)
        Dim lst As New List(Of String)
        Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
        If mtmrMsgBox IsNot Nothing Then mtmrMsgBox.Stop()
        mtmrMsgBox = tmr
        AddHandler tmr.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
                                     If frm.GetType.Name.Contains("MessageBox") Then
                                         lst.Add(String.Join(" ", frm.Controls.Cast(Of Control).Select(Function(c) c.Text)) & frm.Text)
                                         frm.Close()
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        Return lst
    End Function

    '表示して Load と Shown を済ませる
    Public Sub subShow(ByVal frm As Form)
        frm.Show()
        For i As Integer = 1 To 20
            Application.DoEvents()
        Next
    End Sub

End Module
