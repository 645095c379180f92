<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm店別色別売上在庫数
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm店別色別売上在庫数))
        Me.CntHP = New cntHaedPanel.cntHeadPanel()
        Me.mrs表3明細 = New GrapeCity.Win.ElTabelle.MultiRowSheet()
        Me.cbo基準日 = New System.Windows.Forms.ComboBox()
        Me.txt基準日 = New NnsTextBox.NnsTextBox()
        Me.lbl基準日 = New System.Windows.Forms.Label()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel()
        Me.mrs表3合計 = New GrapeCity.Win.ElTabelle.MultiRowSheet()
        CType(Me.mrs表3明細, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mrs表3合計, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, 0)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1014, 101)
        Me.CntHP.TabIndex = 3
        Me.CntHP.TabStop = False
        '
        'mrs表3明細
        '
        Me.mrs表3明細.Data = CType(resources.GetObject("mrs表3明細.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrs表3明細.Location = New System.Drawing.Point(12, 180)
        Me.mrs表3明細.MaxMRows = 1
        Me.mrs表3明細.Name = "mrs表3明細"
        Me.mrs表3明細.RowFooters.MaxMFooters = 1
        Me.mrs表3明細.RowHeaders.AllowResize = GrapeCity.Win.ElTabelle.DirectionMode.Vertical
        Me.mrs表3明細.RowHeaders.MaxMHeaders = 1
        Me.mrs表3明細.Size = New System.Drawing.Size(989, 428)
        Me.mrs表3明細.TabIndex = 25
        Me.mrs表3明細.Text = "MultiRowSheet1"
        '
        'cbo基準日
        '
        Me.cbo基準日.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbo基準日.FormattingEnabled = True
        Me.cbo基準日.Location = New System.Drawing.Point(274, 102)
        Me.cbo基準日.Name = "cbo基準日"
        Me.cbo基準日.Size = New System.Drawing.Size(17, 20)
        Me.cbo基準日.TabIndex = 22
        Me.cbo基準日.TabStop = False
        '
        'txt基準日
        '
        Me.txt基準日.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt基準日.Location = New System.Drawing.Point(168, 103)
        Me.txt基準日.MaxLength = 10
        Me.txt基準日.Name = "txt基準日"
        Me.txt基準日.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.英数
        Me.txt基準日.NnsDecimal = 0
        Me.txt基準日.NnsDefault = ""
        Me.txt基準日.NnsErrValue = False
        Me.txt基準日.NnsExitCheck = True
        Me.txt基準日.NnsFormat = """0000/00/00"""
        Me.txt基準日.NnsMaxByte = 8
        Me.txt基準日.NnsMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txt基準日.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txt基準日.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.日付
        Me.txt基準日.NnsMsg = "入力は日付です。"
        Me.txt基準日.NnsNextFocus = True
        Me.txt基準日.NnsOnlyChar = ""
        Me.txt基準日.NnsSelAll = True
        Me.txt基準日.Nnsﾏｲﾅｽ = False
        Me.txt基準日.Size = New System.Drawing.Size(100, 19)
        Me.txt基準日.TabIndex = 23
        Me.txt基準日.Text = "0000/00/00"
        Me.txt基準日.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbl基準日
        '
        Me.lbl基準日.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl基準日.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl基準日.Location = New System.Drawing.Point(12, 104)
        Me.lbl基準日.Name = "lbl基準日"
        Me.lbl基準日.Size = New System.Drawing.Size(150, 17)
        Me.lbl基準日.TabIndex = 21
        Me.lbl基準日.Text = "基準日："
        Me.lbl基準日.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 614)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1014, 99)
        Me.CntFP.TabIndex = 26
        Me.CntFP.TabStop = False
        '
        'mrs表3合計
        '
        Me.mrs表3合計.Data = CType(resources.GetObject("mrs表3合計.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrs表3合計.Location = New System.Drawing.Point(12, 124)
        Me.mrs表3合計.MaxMRows = 1
        Me.mrs表3合計.Name = "mrs表3合計"
        Me.mrs表3合計.RowFooters.MaxMFooters = 1
        Me.mrs表3合計.RowHeaders.MaxMHeaders = 1
        Me.mrs表3合計.Size = New System.Drawing.Size(989, 52)
        Me.mrs表3合計.TabIndex = 27
        Me.mrs表3合計.Text = "MultiRowSheet1"
        '
        'Frm店別色別売上在庫数
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.mrs表3合計)
        Me.Controls.Add(Me.CntFP)
        Me.Controls.Add(Me.mrs表3明細)
        Me.Controls.Add(Me.cbo基準日)
        Me.Controls.Add(Me.txt基準日)
        Me.Controls.Add(Me.lbl基準日)
        Me.Controls.Add(Me.CntHP)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm店別色別売上在庫数"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SK5006 店別色別売上在庫数"
        CType(Me.mrs表3明細, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mrs表3合計, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents mrs表3明細 As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents cbo基準日 As System.Windows.Forms.ComboBox
    Friend WithEvents txt基準日 As NnsTextBox.NnsTextBox
    Friend WithEvents lbl基準日 As System.Windows.Forms.Label
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents mrs表3合計 As GrapeCity.Win.ElTabelle.MultiRowSheet

End Class
