' 代替: 共通部品 NnsTextBox.NnsTextBox (バイト数制限・数値/日付入力のテキストボックス) の最小限の実装
Namespace NnsTextBox

    '**********************************************************************
    '*　機能:　NnsMaxByte (Shift_JIS のバイト数) の入力制限、数値・日付モード、
    '*　　　　 Enter で次項目、フォーカス取得時の全選択、離脱時の日付編集
    '**********************************************************************
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox

        Public Enum CHAR_MODE
            None
            both_char
            SBCS
            英数
        End Enum
        Public Enum USE_MODE
            None
            NUMBER
            Date_mode
            System日付
            日付
        End Enum

        Private Shared mSJIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

        Public Property NnsCharMode As CHAR_MODE = CHAR_MODE.None
        Public Property NnsMode As USE_MODE = USE_MODE.None
        Public Property NnsMaxByte As Integer = 0               '0 は制限なし
        Public Property NnsDecimal As Integer = 0               '小数桁
        Public Property Nnsﾏｲﾅｽ As Boolean = False               'マイナス可
        Public Property NnsMaxValue As Decimal = 0
        Public Property NnsMinValue As Decimal = 0
        Public Property NnsFormat As String = ""                '例 """0000/00/00""" (引用符付き)
        Public Property NnsDefault As String = ""
        Public Property NnsMsg As String = ""
        Public Property NnsErrValue As Boolean = False
        Public Property NnsExitCheck As Boolean = True
        Public Property NnsNextFocus As Boolean = True
        Public Property NnsOnlyChar As String = ""              '追加で許す文字
        Public Property NnsSelAll As Boolean = True

        Private ReadOnly Property mbln日付() As Boolean
            Get
                Return NnsMode = USE_MODE.Date_mode Or NnsMode = USE_MODE.System日付 Or NnsMode = USE_MODE.日付
            End Get
        End Property

        '書式 (引用符を除く。例 0000/00/00)
        Private ReadOnly Property mstr書式() As String
            Get
                Return NnsFormat.Replace("""", "")
            End Get
        End Property

        'バイト数 (日付モード・書式付きは "/" を除く)
        Private Function fncByte(ByVal strText As String) As Integer
            If mbln日付 Or mstr書式 <> "" Then strText = strText.Replace("/", "")
            Return mSJIS.GetByteCount(strText)
        End Function

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not Char.IsControl(e.KeyChar) And NnsOnlyChar.IndexOf(e.KeyChar) < 0 Then
                Dim chr As Char = e.KeyChar
                Select Case True
                    Case NnsMode = USE_MODE.NUMBER
                        e.Handled = Not (Char.IsDigit(chr) OrElse (chr = "-"c And Nnsﾏｲﾅｽ) OrElse (chr = "."c And NnsDecimal > 0) OrElse (chr = "/"c And mstr書式 <> ""))
                    Case mbln日付
                        e.Handled = Not (Char.IsDigit(chr) Or chr = "/"c)
                    Case NnsCharMode = CHAR_MODE.SBCS Or NnsCharMode = CHAR_MODE.英数
                        e.Handled = mSJIS.GetByteCount(chr.ToString) > 1
                End Select
                '入力後のバイト数
                If Not e.Handled And NnsMaxByte > 0 Then
                    Dim strNew As String = Me.Text.Remove(Me.SelectionStart, Me.SelectionLength).Insert(Me.SelectionStart, chr)
                    e.Handled = fncByte(strNew) > NnsMaxByte
                End If
            End If
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter And NnsNextFocus Then
                e.SuppressKeyPress = True
                If Me.Parent IsNot Nothing Then Me.Parent.SelectNextControl(Me, Not e.Shift, True, True, True)
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnEnter(ByVal e As EventArgs)
            MyBase.OnEnter(e)
            If NnsSelAll Then Me.SelectAll()
        End Sub

        '離脱時: 貼り付け分のバイト数を切り詰め、日付は書式 (0000/00/00) に編集
        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            If NnsExitCheck Then
                Dim strText As String = Me.Text
                Do While NnsMaxByte > 0 AndAlso fncByte(strText) > NnsMaxByte
                    strText = strText.Substring(0, strText.Length - 1)
                Loop
                If strText = "" And NnsDefault <> "" Then strText = NnsDefault
                Dim strDigit As String = strText.Replace("/", "")
                If mstr書式 <> "" And strDigit <> "" And IsNumeric(strDigit) Then
                    strText = Format$(CLng(strDigit), mstr書式)
                End If
                If NnsMode = USE_MODE.NUMBER And NnsMaxValue > NnsMinValue And IsNumeric(strDigit) Then
                    If CDec(strDigit) > NnsMaxValue Or CDec(strDigit) < NnsMinValue Then
                        If NnsMsg <> "" Then MsgBox(NnsMsg)
                        strText = NnsDefault
                    End If
                End If
                If strText <> Me.Text Then Me.Text = strText
            End If
            MyBase.OnLeave(e)
        End Sub
    End Class

End Namespace
