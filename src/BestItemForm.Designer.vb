<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BestItemForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BestItemForm))
        Me.CntHP = New cntHaedPanel.cntHeadPanel
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel
        Me.mrs表1合計 = New GrapeCity.Win.ElTabelle.MultiRowSheet
        Me.lbl店舗 = New System.Windows.Forms.Label
        Me.lbl選択店舗 = New System.Windows.Forms.Label
        Me.lblシーズン = New System.Windows.Forms.Label
        Me.lblシーズンFrom = New System.Windows.Forms.Label
        Me.lblシーズンから = New System.Windows.Forms.Label
        Me.lblシーズンTo = New System.Windows.Forms.Label
        Me.lblアイテム区分 = New System.Windows.Forms.Label
        Me.lbl選択アイテム = New System.Windows.Forms.Label
        Me.lbl表示順 = New System.Windows.Forms.Label
        Me.lbl表示順内容 = New System.Windows.Forms.Label
        Me.lbl順位 = New System.Windows.Forms.Label
        Me.lbl指定順位 = New System.Windows.Forms.Label
        Me.lbl売上期間 = New System.Windows.Forms.Label
        Me.lbl選択期間 = New System.Windows.Forms.Label
        Me.mrs表1明細 = New GrapeCity.Win.ElTabelle.MultiRowSheet
        CType(Me.mrs表1合計, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mrs表1明細, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, 0)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1014, 101)
        Me.CntHP.TabIndex = 1
        Me.CntHP.TabStop = False
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 614)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1014, 99)
        Me.CntFP.TabIndex = 2
        Me.CntFP.TabStop = False
        '
        'mrs表1合計
        '
        Me.mrs表1合計.Data = CType(resources.GetObject("mrs表1合計.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrs表1合計.Location = New System.Drawing.Point(12, 239)
        Me.mrs表1合計.MaxMRows = 1
        Me.mrs表1合計.Name = "mrs表1合計"
        Me.mrs表1合計.RowFooters.MaxMFooters = 1
        Me.mrs表1合計.RowHeaders.MaxMHeaders = 1
        Me.mrs表1合計.Size = New System.Drawing.Size(989, 58)
        Me.mrs表1合計.TabIndex = 3
        Me.mrs表1合計.Text = "MultiRowSheet1"
        '
        'lbl店舗
        '
        Me.lbl店舗.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl店舗.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl店舗.Location = New System.Drawing.Point(12, 104)
        Me.lbl店舗.Name = "lbl店舗"
        Me.lbl店舗.Size = New System.Drawing.Size(150, 22)
        Me.lbl店舗.TabIndex = 4
        Me.lbl店舗.Text = "店舗："
        Me.lbl店舗.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl選択店舗
        '
        Me.lbl選択店舗.AutoEllipsis = True
        Me.lbl選択店舗.BackColor = System.Drawing.Color.LightCyan
        Me.lbl選択店舗.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl選択店舗.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl選択店舗.Location = New System.Drawing.Point(168, 104)
        Me.lbl選択店舗.Name = "lbl選択店舗"
        Me.lbl選択店舗.Size = New System.Drawing.Size(837, 22)
        Me.lbl選択店舗.TabIndex = 5
        Me.lbl選択店舗.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblシーズン
        '
        Me.lblシーズン.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblシーズン.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblシーズン.Location = New System.Drawing.Point(12, 126)
        Me.lblシーズン.Name = "lblシーズン"
        Me.lblシーズン.Size = New System.Drawing.Size(150, 22)
        Me.lblシーズン.TabIndex = 6
        Me.lblシーズン.Text = "シーズン："
        Me.lblシーズン.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblシーズンFrom
        '
        Me.lblシーズンFrom.BackColor = System.Drawing.Color.LightCyan
        Me.lblシーズンFrom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblシーズンFrom.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblシーズンFrom.Location = New System.Drawing.Point(168, 126)
        Me.lblシーズンFrom.Name = "lblシーズンFrom"
        Me.lblシーズンFrom.Size = New System.Drawing.Size(150, 22)
        Me.lblシーズンFrom.TabIndex = 7
        Me.lblシーズンFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblシーズンから
        '
        Me.lblシーズンから.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblシーズンから.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblシーズンから.Location = New System.Drawing.Point(324, 126)
        Me.lblシーズンから.Name = "lblシーズンから"
        Me.lblシーズンから.Size = New System.Drawing.Size(22, 22)
        Me.lblシーズンから.TabIndex = 8
        Me.lblシーズンから.Text = "～"
        Me.lblシーズンから.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblシーズンTo
        '
        Me.lblシーズンTo.BackColor = System.Drawing.Color.LightCyan
        Me.lblシーズンTo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblシーズンTo.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblシーズンTo.Location = New System.Drawing.Point(352, 126)
        Me.lblシーズンTo.Name = "lblシーズンTo"
        Me.lblシーズンTo.Size = New System.Drawing.Size(150, 22)
        Me.lblシーズンTo.TabIndex = 9
        Me.lblシーズンTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblアイテム区分
        '
        Me.lblアイテム区分.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblアイテム区分.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblアイテム区分.Location = New System.Drawing.Point(12, 148)
        Me.lblアイテム区分.Name = "lblアイテム区分"
        Me.lblアイテム区分.Size = New System.Drawing.Size(150, 22)
        Me.lblアイテム区分.TabIndex = 10
        Me.lblアイテム区分.Text = "アイテム区分："
        Me.lblアイテム区分.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl選択アイテム
        '
        Me.lbl選択アイテム.AutoEllipsis = True
        Me.lbl選択アイテム.BackColor = System.Drawing.Color.LightCyan
        Me.lbl選択アイテム.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl選択アイテム.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl選択アイテム.Location = New System.Drawing.Point(168, 148)
        Me.lbl選択アイテム.Name = "lbl選択アイテム"
        Me.lbl選択アイテム.Size = New System.Drawing.Size(837, 22)
        Me.lbl選択アイテム.TabIndex = 11
        Me.lbl選択アイテム.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl表示順
        '
        Me.lbl表示順.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl表示順.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl表示順.Location = New System.Drawing.Point(12, 170)
        Me.lbl表示順.Name = "lbl表示順"
        Me.lbl表示順.Size = New System.Drawing.Size(150, 22)
        Me.lbl表示順.TabIndex = 12
        Me.lbl表示順.Text = "表示順指定："
        Me.lbl表示順.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl表示順内容
        '
        Me.lbl表示順内容.BackColor = System.Drawing.Color.LightCyan
        Me.lbl表示順内容.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl表示順内容.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl表示順内容.Location = New System.Drawing.Point(168, 170)
        Me.lbl表示順内容.Name = "lbl表示順内容"
        Me.lbl表示順内容.Size = New System.Drawing.Size(837, 22)
        Me.lbl表示順内容.TabIndex = 13
        Me.lbl表示順内容.Text = "ベスト／売上額"
        Me.lbl表示順内容.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl順位
        '
        Me.lbl順位.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl順位.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl順位.Location = New System.Drawing.Point(12, 214)
        Me.lbl順位.Name = "lbl順位"
        Me.lbl順位.Size = New System.Drawing.Size(150, 22)
        Me.lbl順位.TabIndex = 14
        Me.lbl順位.Text = "順位："
        Me.lbl順位.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl指定順位
        '
        Me.lbl指定順位.BackColor = System.Drawing.Color.LightCyan
        Me.lbl指定順位.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl指定順位.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl指定順位.Location = New System.Drawing.Point(168, 214)
        Me.lbl指定順位.Name = "lbl指定順位"
        Me.lbl指定順位.Size = New System.Drawing.Size(837, 22)
        Me.lbl指定順位.TabIndex = 15
        Me.lbl指定順位.Text = "○○○位まで表示"
        Me.lbl指定順位.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl売上期間
        '
        Me.lbl売上期間.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl売上期間.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl売上期間.Location = New System.Drawing.Point(12, 192)
        Me.lbl売上期間.Name = "lbl売上期間"
        Me.lbl売上期間.Size = New System.Drawing.Size(150, 22)
        Me.lbl売上期間.TabIndex = 16
        Me.lbl売上期間.Text = "売上期間："
        Me.lbl売上期間.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl選択期間
        '
        Me.lbl選択期間.BackColor = System.Drawing.Color.LightCyan
        Me.lbl選択期間.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl選択期間.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl選択期間.Location = New System.Drawing.Point(168, 192)
        Me.lbl選択期間.Name = "lbl選択期間"
        Me.lbl選択期間.Size = New System.Drawing.Size(837, 22)
        Me.lbl選択期間.TabIndex = 17
        Me.lbl選択期間.Text = "日／週／月"
        Me.lbl選択期間.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mrs表1明細
        '
        Me.mrs表1明細.Data = CType(resources.GetObject("mrs表1明細.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrs表1明細.Location = New System.Drawing.Point(12, 303)
        Me.mrs表1明細.MaxMRows = 1
        Me.mrs表1明細.MRowColorPattern = New System.Drawing.Color() {System.Drawing.SystemColors.Window, System.Drawing.Color.LightCyan}
        Me.mrs表1明細.Name = "mrs表1明細"
        Me.mrs表1明細.RowFooters.MaxMFooters = 1
        Me.mrs表1明細.RowHeaders.MaxMHeaders = 1
        Me.mrs表1明細.Size = New System.Drawing.Size(989, 306)
        Me.mrs表1明細.TabIndex = 18
        Me.mrs表1明細.Text = "MultiRowSheet1"
        '
        'BestItemForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.mrs表1明細)
        Me.Controls.Add(Me.lbl選択期間)
        Me.Controls.Add(Me.lbl売上期間)
        Me.Controls.Add(Me.lbl指定順位)
        Me.Controls.Add(Me.lbl順位)
        Me.Controls.Add(Me.lbl表示順内容)
        Me.Controls.Add(Me.lbl表示順)
        Me.Controls.Add(Me.lbl選択アイテム)
        Me.Controls.Add(Me.lblアイテム区分)
        Me.Controls.Add(Me.lblシーズンTo)
        Me.Controls.Add(Me.lblシーズンから)
        Me.Controls.Add(Me.lblシーズンFrom)
        Me.Controls.Add(Me.lblシーズン)
        Me.Controls.Add(Me.lbl選択店舗)
        Me.Controls.Add(Me.lbl店舗)
        Me.Controls.Add(Me.mrs表1合計)
        Me.Controls.Add(Me.CntFP)
        Me.Controls.Add(Me.CntHP)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BestItemForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SK5006 アイテム別ベスト品番一覧"
        CType(Me.mrs表1合計, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mrs表1明細, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents mrs表1合計 As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents lbl店舗 As System.Windows.Forms.Label
    Friend WithEvents lbl選択店舗 As System.Windows.Forms.Label
    Friend WithEvents lblシーズン As System.Windows.Forms.Label
    Friend WithEvents lblシーズンFrom As System.Windows.Forms.Label
    Friend WithEvents lblシーズンから As System.Windows.Forms.Label
    Friend WithEvents lblシーズンTo As System.Windows.Forms.Label
    Friend WithEvents lblアイテム区分 As System.Windows.Forms.Label
    Friend WithEvents lbl選択アイテム As System.Windows.Forms.Label
    Friend WithEvents lbl表示順 As System.Windows.Forms.Label
    Friend WithEvents lbl表示順内容 As System.Windows.Forms.Label
    Friend WithEvents lbl順位 As System.Windows.Forms.Label
    Friend WithEvents lbl指定順位 As System.Windows.Forms.Label
    Friend WithEvents lbl売上期間 As System.Windows.Forms.Label
    Friend WithEvents lbl選択期間 As System.Windows.Forms.Label
    Friend WithEvents mrs表1明細 As GrapeCity.Win.ElTabelle.MultiRowSheet

End Class
