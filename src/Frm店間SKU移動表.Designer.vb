<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm店間SKU移動表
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm店間SKU移動表))
        Me.mrs表9明細 = New GrapeCity.Win.ElTabelle.MultiRowSheet()
        Me.mrs表9合計 = New GrapeCity.Win.ElTabelle.MultiRowSheet()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel()
        Me.CntHP = New cntHaedPanel.cntHeadPanel()
        CType(Me.mrs表9明細, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.mrs表9合計, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mrs表9明細
        '
        Me.mrs表9明細.Data = CType(resources.GetObject("mrs表9明細.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrs表9明細.Location = New System.Drawing.Point(12, 165)
        Me.mrs表9明細.MaxMRows = 1
        Me.mrs表9明細.Name = "mrs表9明細"
        Me.mrs表9明細.RowFooters.MaxMFooters = 1
        Me.mrs表9明細.RowHeaders.AllowResize = GrapeCity.Win.ElTabelle.DirectionMode.Horizontal
        Me.mrs表9明細.RowHeaders.MaxMHeaders = 1
        Me.mrs表9明細.Size = New System.Drawing.Size(989, 443)
        Me.mrs表9明細.TabIndex = 42
        Me.mrs表9明細.Text = "MultiRowSheet1"
        '
        'mrs表9合計
        '
        Me.mrs表9合計.Data = CType(resources.GetObject("mrs表9合計.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrs表9合計.Location = New System.Drawing.Point(12, 107)
        Me.mrs表9合計.MaxMRows = 1
        Me.mrs表9合計.Name = "mrs表9合計"
        Me.mrs表9合計.RowFooters.MaxMFooters = 1
        Me.mrs表9合計.RowHeaders.MaxMHeaders = 1
        Me.mrs表9合計.Size = New System.Drawing.Size(989, 52)
        Me.mrs表9合計.TabIndex = 41
        Me.mrs表9合計.Text = "MultiRowSheet1"
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 614)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1014, 99)
        Me.CntFP.TabIndex = 40
        Me.CntFP.TabStop = False
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, 0)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1014, 101)
        Me.CntHP.TabIndex = 39
        Me.CntHP.TabStop = False
        '
        'Frm店間SKU移動表
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.mrs表9明細)
        Me.Controls.Add(Me.mrs表9合計)
        Me.Controls.Add(Me.CntFP)
        Me.Controls.Add(Me.CntHP)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm店間SKU移動表"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SK5006 店間ＳＫＵ移動表"
        CType(Me.mrs表9明細, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.mrs表9合計, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mrs表9明細 As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents mrs表9合計 As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
End Class
