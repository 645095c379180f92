Option Explicit On

'**********************************************************************
'*　FormName:　　　　　FrmSK5006_設定
'*　機能:　　　　　　　SK5006 の設定 (Shift+F5)
'*　　　　　　　　　　 画面定義ファイルのプリンターを選び、ファイルへ保存する
'**********************************************************************
Public Class FrmSK5006_設定
    Inherits System.Windows.Forms.Form

    Private cboプリンター As New ComboBox
    Private WithEvents btnOK As New Button
    Private WithEvents btnCancel As New Button

    Public Sub New()
        Dim lblプリンター As New Label
        Dim strNow As String = Trim(mFrmSK5006.mXml画面定義.Xmlプリンター)

        Me.Text = gstrPGMID & "設定"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ClientSize = New Size(430, 95)

        lblプリンター.Text = "プリンター"
        lblプリンター.SetBounds(12, 18, 80, 20)
        cboプリンター.DropDownStyle = ComboBoxStyle.DropDownList
        cboプリンター.SetBounds(96, 15, 320, 20)
        '空白は指定なし (既定のプリンター)
        cboプリンター.Items.Add("")
        For Each strName As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cboプリンター.Items.Add(strName)
        Next
        ' A saved name that is not among the installed printers is appended, so it can still be
        ' selected, and pressing OK without another choice writes it back unchanged.
        If cboプリンター.Items.IndexOf(strNow) < 0 Then cboプリンター.Items.Add(strNow)
        cboプリンター.SelectedItem = strNow

        btnOK.Text = "設定"
        btnOK.SetBounds(236, 55, 85, 28)
        btnCancel.Text = "取消"
        btnCancel.SetBounds(331, 55, 85, 28)
        Me.Controls.AddRange(New Control() {lblプリンター, cboプリンター, btnOK, btnCancel})
        ' Enter saves and Esc closes without saving.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
    End Sub

    '画面定義ファイルへプリンターを保存し、ヘッダーの表示を更新する
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strName As String = CStr(cboプリンター.SelectedItem)
        Dim objSerializer As New System.Xml.Serialization.XmlSerializer(GetType(mFrmSK5006.XmlData))

        ' The in-memory definition changes first, because the whole object is serialized,
        ' replacing the file's contents in Shift_JIS. If the write throws, memory is already
        ' changed.
        mFrmSK5006.mXml画面定義.Xmlプリンター = strName
        Using objStreamWrite As New System.IO.StreamWriter(gstrAPL_PATH & gFrmﾌﾟﾘﾝﾄ範囲.mstr画面定義_File, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
            objSerializer.Serialize(objStreamWrite, mFrmSK5006.mXml画面定義)
        End Using
        ' The global printer name is updated only after the file write has succeeded.
        gstrPrinterNm = strName

        ' Slot 11 of the range screen's header shows the printer. The transfer screen copies a
        ' configured printer into the same slot of its own header.
        gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_NAME(11) = strName
        gFrmﾌﾟﾘﾝﾄ範囲.CntHP.mcntHP_Disp()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closes without touching the definition, the file or the header.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
