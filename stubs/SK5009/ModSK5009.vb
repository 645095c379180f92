' 代替: 配分印字プログラム SK5009.exe (SK5006 の F11 配分印字がプログラムのフォルダから引数なしで起動する別プログラム)。
' 未印字 (prdate = 0) の配分・移動指示 bunpai を既定のプリンターへ一覧で印字し、印字日を記録する。
Imports System.Drawing.Printing
Imports Npgsql

Namespace SK5009

    Module ModSK5009
        Private mobjCommDB As New clsCommDB.mclsCommDB
        Private mdtb配分 As DataTable
        Private mintRow As Integer

        Public Sub Main()
            mobjCommDB.mstrPATH = Application.StartupPath
            If mobjCommDB.pfc共通開始() = False OrElse mobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。配分印字を終了します。", MsgBoxStyle.Exclamation, "SK5009")
                Exit Sub
            End If
            Dim cnn As NpgsqlConnection = mobjCommDB.mcnnMate
            Try
                mobjCommDB.pfcGetSysdate()
                Using cmd As New NpgsqlCommand(
                    "SELECT b.*, COALESCE(t1.nm, '') AS nm1, COALESCE(t2.nm, '') AS nm2 FROM bunpai b" &
                    " LEFT JOIN tenpo t1 ON t1.kaisya = b.kaisya AND t1.cd = b.tenpo" &
                    " LEFT JOIN tenpo t2 ON t2.kaisya = b.kaisya AND t2.cd = b.outtenpo" &
                    " WHERE b.kaisya = @kaisya AND b.prdate = 0 ORDER BY b.bflag, b.tenpo, b.outtenpo, b.denp, b.mgyo, b.gyo", cnn)
                    cmd.Parameters.Add(New NpgsqlParameter("kaisya", CInt(mobjCommDB.Xml初期設定.Xml会社)))
                    mdtb配分 = New DataTable
                    Using rdr As NpgsqlDataReader = cmd.ExecuteReader()
                        mdtb配分.Load(rdr)
                    End Using
                End Using
                If mdtb配分.Rows.Count = 0 Then Exit Sub

                '印字 (既定のプリンター)
                Using doc As New PrintDocument
                    doc.DocumentName = "SK5009 配分・移動指示"
                    AddHandler doc.PrintPage, AddressOf subPrintPage
                    mintRow = 0
                    doc.Print()
                End Using

                '印字日の記録
                For Each dr As DataRow In mdtb配分.Rows
                    Using cmd As New NpgsqlCommand("UPDATE bunpai SET prdate = @prdate WHERE kaisya = @kaisya AND bflag = @bflag AND denp = @denp AND mgyo = @mgyo AND gyo = @gyo", cnn)
                        cmd.Parameters.Add(New NpgsqlParameter("prdate", mobjCommDB.mintSYSDATE))
                        For Each strCol As String In New String() {"kaisya", "bflag", "denp", "mgyo", "gyo"}
                            cmd.Parameters.Add(New NpgsqlParameter(strCol, dr(strCol)))
                        Next
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            Catch ex As Exception
                MsgBox("配分印字でエラーが発生しました。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "SK5009")
            Finally
                cnn.Close()
            End Try
        End Sub

        '1 ページ分の一覧
        Private Sub subPrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            e.Graphics.PageUnit = GraphicsUnit.Point        '座標はポイント (1/72 インチ)
            Dim fnt As New Font("Noto Sans CJK JP", 7)
            Dim sngH As Single = 15
            Dim fmt As New StringFormat(StringFormatFlags.NoWrap)
            Dim rct As New RectangleF(36, 36, e.PageBounds.Width * 0.72F - 72, e.PageBounds.Height * 0.72F - 72)   '余白 0.5 インチ
            Dim sngX() As Single = {0, 45, 82, 135, 225, 313, 370, 403, 436, 508, rct.Width}
            Dim strHead() As String = {"区分", "伝票番号", "処理日", "出荷店", "入荷店", "品番", "カラー", "サイズ", "JAN", "数量"}
            Dim sngY As Single = rct.Top
            Dim sngL As Single = rct.Left

            e.Graphics.DrawString("配分・移動指示一覧    印字日 " & Format(mobjCommDB.mintSYSDATE, "0000/00/00"), fnt, Brushes.Black, sngL, sngY)
            sngY += sngH * 2
            For i As Integer = 0 To strHead.Length - 1
                e.Graphics.DrawString(strHead(i), fnt, Brushes.Black, New RectangleF(sngL + sngX(i), sngY, sngX(i + 1) - sngX(i), sngH), fmt)
            Next
            sngY += sngH
            e.Graphics.DrawLine(Pens.Black, sngL, sngY, rct.Right, sngY)
            sngY += 2
            Do While mintRow < mdtb配分.Rows.Count AndAlso sngY + sngH <= rct.Bottom
                Dim dr As DataRow = mdtb配分.Rows(mintRow)
                Dim strCol() As String = {If(CInt(dr("bflag")) = 3, "本部配分", "店間移動"), dr("denp").ToString, Format(CInt(dr("sdate")), "0000/00/00"),
                                          dr("tenpo").ToString & " " & dr("nm1").ToString, dr("outtenpo").ToString & " " & dr("nm2").ToString,
                                          dr("hinban").ToString, dr("colono").ToString, dr("sizeno").ToString, dr("jan").ToString, dr("kosu").ToString}
                For i As Integer = 0 To strCol.Length - 1       '列幅で切る
                    e.Graphics.DrawString(strCol(i), fnt, Brushes.Black, New RectangleF(sngL + sngX(i), sngY, sngX(i + 1) - sngX(i) - 2, sngH), fmt)
                Next
                sngY += sngH
                mintRow += 1
            Loop
            e.HasMorePages = mintRow < mdtb配分.Rows.Count
        End Sub
    End Module

End Namespace
