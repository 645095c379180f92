<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm週間色別売上数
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm週間色別売上数))
        Me.CntHP = New cntHaedPanel.cntHeadPanel()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel()
        Me.lbl基準日 = New System.Windows.Forms.Label()
        Me.cbo基準日 = New System.Windows.Forms.ComboBox()
        Me.txt基準日 = New NnsTextBox.NnsTextBox()
        Me.mrs表2明細 = New GrapeCity.Win.ElTabelle.MultiRowSheet()
        Me.mrs表2合計 = New GrapeCity.Win.ElTabelle.MultiRowSheet()
        CType(Me.mrs表2明細, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mrs表2合計, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, 0)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1014, 101)
        Me.CntHP.TabIndex = 2
        Me.CntHP.TabStop = False
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 614)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1014, 99)
        Me.CntFP.TabIndex = 3
        Me.CntFP.TabStop = False
        '
        'lbl基準日
        '
        Me.lbl基準日.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl基準日.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl基準日.Location = New System.Drawing.Point(12, 113)
        Me.lbl基準日.Name = "lbl基準日"
        Me.lbl基準日.Size = New System.Drawing.Size(150, 22)
        Me.lbl基準日.TabIndex = 8
        Me.lbl基準日.Text = "基準日："
        Me.lbl基準日.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbo基準日
        '
        Me.cbo基準日.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cbo基準日.FormattingEnabled = True
        Me.cbo基準日.Location = New System.Drawing.Point(274, 113)
        Me.cbo基準日.Name = "cbo基準日"
        Me.cbo基準日.Size = New System.Drawing.Size(20, 23)
        Me.cbo基準日.TabIndex = 15
        Me.cbo基準日.TabStop = False
        '
        'txt基準日
        '
        Me.txt基準日.Font = New System.Drawing.Font("ＭＳ ゴシック", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt基準日.Location = New System.Drawing.Point(168, 113)
        Me.txt基準日.MaxLength = 10
        Me.txt基準日.Name = "txt基準日"
        Me.txt基準日.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.None
        Me.txt基準日.NnsDecimal = 0
        Me.txt基準日.NnsDefault = ""
        Me.txt基準日.NnsErrValue = False
        Me.txt基準日.NnsExitCheck = True
        Me.txt基準日.NnsFormat = """0000/00/00"""
        Me.txt基準日.NnsMaxByte = 8
        Me.txt基準日.NnsMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txt基準日.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txt基準日.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.System日付
        Me.txt基準日.NnsMsg = "入力は日付です。"
        Me.txt基準日.NnsNextFocus = True
        Me.txt基準日.NnsOnlyChar = ""
        Me.txt基準日.NnsSelAll = True
        Me.txt基準日.Nnsﾏｲﾅｽ = False
        Me.txt基準日.Size = New System.Drawing.Size(100, 23)
        Me.txt基準日.TabIndex = 16
        Me.txt基準日.Text = "0000/00/00"
        Me.txt基準日.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'mrs表2明細
        '
        Me.mrs表2明細.Data = CType(resources.GetObject("mrs表2明細.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrs表2明細.Location = New System.Drawing.Point(12, 214)
        Me.mrs表2明細.MaxMRows = 1
        Me.mrs表2明細.Name = "mrs表2明細"
        Me.mrs表2明細.RowFooters.MaxMFooters = 1
        Me.mrs表2明細.RowHeaders.AllowResize = GrapeCity.Win.ElTabelle.DirectionMode.Horizontal
        Me.mrs表2明細.RowHeaders.MaxMHeaders = 1
        Me.mrs表2明細.Size = New System.Drawing.Size(989, 394)
        Me.mrs表2明細.TabIndex = 20
        Me.mrs表2明細.Text = "MultiRowSheet1"
        '
        'mrs表2合計
        '
        Me.mrs表2合計.Data = CType(resources.GetObject("mrs表2合計.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrs表2合計.Location = New System.Drawing.Point(12, 150)
        Me.mrs表2合計.MaxMRows = 1
        Me.mrs表2合計.Name = "mrs表2合計"
        Me.mrs表2合計.RowFooters.MaxMFooters = 1
        Me.mrs表2合計.RowHeaders.MaxMHeaders = 1
        Me.mrs表2合計.Size = New System.Drawing.Size(989, 58)
        Me.mrs表2合計.TabIndex = 19
        Me.mrs表2合計.Text = "MultiRowSheet1"
        '
        'Frm週間色別売上数
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.mrs表2明細)
        Me.Controls.Add(Me.mrs表2合計)
        Me.Controls.Add(Me.cbo基準日)
        Me.Controls.Add(Me.txt基準日)
        Me.Controls.Add(Me.lbl基準日)
        Me.Controls.Add(Me.CntFP)
        Me.Controls.Add(Me.CntHP)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm週間色別売上数"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SK5006 週間色別売上数"
        CType(Me.mrs表2明細, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mrs表2合計, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents lbl基準日 As System.Windows.Forms.Label
    Friend WithEvents cbo基準日 As System.Windows.Forms.ComboBox
    Friend WithEvents txt基準日 As NnsTextBox.NnsTextBox
    Friend WithEvents mrs表2明細 As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents mrs表2合計 As GrapeCity.Win.ElTabelle.MultiRowSheet
End Class
