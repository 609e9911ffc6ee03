<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mFrmMT1284
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mFrmMT1284))
        Me.CntHP = New cntHaedPanel.cntHeadPanel
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel
        Me.txtHINBAN = New NnsTextBox.NnsTextBox
        Me.lblHINBAN = New System.Windows.Forms.Label
        Me.mrsMEISAI = New GrapeCity.Win.ElTabelle.MultiRowSheet
        Me.btnDeleteRow = New System.Windows.Forms.Button
        Me.txtMAKER = New NnsTextBox.NnsTextBox
        Me.lblMAKER = New System.Windows.Forms.Label
        Me.lblMAKERNM = New System.Windows.Forms.Label
        Me.cboMAKER = New System.Windows.Forms.ComboBox
        Me.lblMemo1 = New System.Windows.Forms.Label
        CType(Me.mrsMEISAI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, -4)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1012, 96)
        Me.CntHP.TabIndex = 1
        Me.CntHP.TabStop = False
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 616)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 2
        Me.CntFP.TabStop = False
        '
        'txtHINBAN
        '
        Me.txtHINBAN.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtHINBAN.HideSelection = False
        Me.txtHINBAN.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtHINBAN.Location = New System.Drawing.Point(432, 128)
        Me.txtHINBAN.MaxLength = 15
        Me.txtHINBAN.Name = "txtHINBAN"
        Me.txtHINBAN.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.I_MODE
        Me.txtHINBAN.NnsDecimal = 0
        Me.txtHINBAN.NnsDefault = "0"
        Me.txtHINBAN.NnsErrValue = False
        Me.txtHINBAN.NnsExitCheck = True
        Me.txtHINBAN.NnsFormat = ""
        Me.txtHINBAN.NnsMaxByte = 15
        Me.txtHINBAN.NnsMaxValue = New Decimal(New Integer() {276447231, 23283, 0, 0})
        Me.txtHINBAN.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtHINBAN.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.USE_UNKNOWN
        Me.txtHINBAN.NnsMsg = ""
        Me.txtHINBAN.NnsNextFocus = True
        Me.txtHINBAN.NnsOnlyChar = ""
        Me.txtHINBAN.NnsSelAll = True
        Me.txtHINBAN.Nnsﾏｲﾅｽ = False
        Me.txtHINBAN.Size = New System.Drawing.Size(168, 26)
        Me.txtHINBAN.TabIndex = 1
        Me.txtHINBAN.Tag = "2"
        Me.txtHINBAN.Text = "123456789012345"
        '
        'lblHINBAN
        '
        Me.lblHINBAN.BackColor = System.Drawing.Color.Transparent
        Me.lblHINBAN.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHINBAN.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblHINBAN.Location = New System.Drawing.Point(288, 128)
        Me.lblHINBAN.Name = "lblHINBAN"
        Me.lblHINBAN.Size = New System.Drawing.Size(142, 26)
        Me.lblHINBAN.TabIndex = 55
        Me.lblHINBAN.Text = "品番*:"
        Me.lblHINBAN.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'mrsMEISAI
        '
        Me.mrsMEISAI.Data = CType(resources.GetObject("mrsMEISAI.Data"), GrapeCity.Win.ElTabelle.TemplateData)
        Me.mrsMEISAI.Location = New System.Drawing.Point(15, 161)
        Me.mrsMEISAI.MaxMRows = 0
        Me.mrsMEISAI.Name = "mrsMEISAI"
        Me.mrsMEISAI.RowFooters.MaxMFooters = 0
        Me.mrsMEISAI.RowHeaders.MaxMHeaders = 0
        Me.mrsMEISAI.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.mrsMEISAI.Size = New System.Drawing.Size(986, 392)
        Me.mrsMEISAI.TabIndex = 3
        Me.mrsMEISAI.TabStop = False
        Me.mrsMEISAI.Text = "MultiRowSheet1"
        '
        'btnDeleteRow
        '
        Me.btnDeleteRow.BackColor = System.Drawing.Color.PeachPuff
        Me.btnDeleteRow.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDeleteRow.ForeColor = System.Drawing.Color.OrangeRed
        Me.btnDeleteRow.Location = New System.Drawing.Point(883, 124)
        Me.btnDeleteRow.Name = "btnDeleteRow"
        Me.btnDeleteRow.Size = New System.Drawing.Size(99, 36)
        Me.btnDeleteRow.TabIndex = 58
        Me.btnDeleteRow.TabStop = False
        Me.btnDeleteRow.Text = "行削除"
        Me.btnDeleteRow.UseVisualStyleBackColor = False
        '
        'txtMAKER
        '
        Me.txtMAKER.AcceptsReturn = True
        Me.txtMAKER.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMAKER.HideSelection = False
        Me.txtMAKER.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtMAKER.Location = New System.Drawing.Point(432, 96)
        Me.txtMAKER.MaxLength = 15
        Me.txtMAKER.Name = "txtMAKER"
        Me.txtMAKER.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.I_MODE
        Me.txtMAKER.NnsDecimal = 0
        Me.txtMAKER.NnsDefault = "0"
        Me.txtMAKER.NnsErrValue = False
        Me.txtMAKER.NnsExitCheck = True
        Me.txtMAKER.NnsFormat = ""
        Me.txtMAKER.NnsMaxByte = 9
        Me.txtMAKER.NnsMaxValue = New Decimal(New Integer() {276447231, 23283, 0, 0})
        Me.txtMAKER.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtMAKER.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.USE_UNKNOWN
        Me.txtMAKER.NnsMsg = ""
        Me.txtMAKER.NnsNextFocus = True
        Me.txtMAKER.NnsOnlyChar = ""
        Me.txtMAKER.NnsSelAll = True
        Me.txtMAKER.Nnsﾏｲﾅｽ = False
        Me.txtMAKER.Size = New System.Drawing.Size(102, 26)
        Me.txtMAKER.TabIndex = 0
        Me.txtMAKER.Tag = "1"
        Me.txtMAKER.Text = "123456789"
        Me.txtMAKER.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMAKER
        '
        Me.lblMAKER.BackColor = System.Drawing.Color.Transparent
        Me.lblMAKER.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMAKER.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMAKER.Location = New System.Drawing.Point(288, 96)
        Me.lblMAKER.Name = "lblMAKER"
        Me.lblMAKER.Size = New System.Drawing.Size(142, 26)
        Me.lblMAKER.TabIndex = 59
        Me.lblMAKER.Text = "ブランド*:"
        Me.lblMAKER.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMAKERNM
        '
        Me.lblMAKERNM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblMAKERNM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMAKERNM.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMAKERNM.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblMAKERNM.Location = New System.Drawing.Point(554, 96)
        Me.lblMAKERNM.Name = "lblMAKERNM"
        Me.lblMAKERNM.Size = New System.Drawing.Size(269, 26)
        Me.lblMAKERNM.TabIndex = 61
        Me.lblMAKERNM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblMAKERNM.Visible = False
        '
        'cboMAKER
        '
        Me.cboMAKER.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMAKER.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cboMAKER.FormattingEnabled = True
        Me.cboMAKER.Location = New System.Drawing.Point(534, 96)
        Me.cboMAKER.Name = "cboMAKER"
        Me.cboMAKER.Size = New System.Drawing.Size(20, 27)
        Me.cboMAKER.TabIndex = 437
        Me.cboMAKER.TabStop = False
        Me.cboMAKER.Tag = "3"
        Me.cboMAKER.Visible = False
        '
        'lblMemo1
        '
        Me.lblMemo1.BackColor = System.Drawing.Color.Transparent
        Me.lblMemo1.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMemo1.ForeColor = System.Drawing.Color.Blue
        Me.lblMemo1.Location = New System.Drawing.Point(0, 591)
        Me.lblMemo1.Name = "lblMemo1"
        Me.lblMemo1.Size = New System.Drawing.Size(1012, 21)
        Me.lblMemo1.TabIndex = 438
        Me.lblMemo1.Text = "前受け番号を設定してください。"
        Me.lblMemo1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'mFrmMT1284
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMemo1)
        Me.Controls.Add(Me.cboMAKER)
        Me.Controls.Add(Me.lblMAKERNM)
        Me.Controls.Add(Me.txtMAKER)
        Me.Controls.Add(Me.lblMAKER)
        Me.Controls.Add(Me.btnDeleteRow)
        Me.Controls.Add(Me.mrsMEISAI)
        Me.Controls.Add(Me.txtHINBAN)
        Me.Controls.Add(Me.lblHINBAN)
        Me.Controls.Add(Me.CntFP)
        Me.Controls.Add(Me.CntHP)
        Me.KeyPreview = True
        Me.Name = "mFrmMT1284"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MT1284 JANBOOK印刷"
        CType(Me.mrsMEISAI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Private WithEvents txtHINBAN As NnsTextBox.NnsTextBox
    Friend WithEvents lblHINBAN As System.Windows.Forms.Label
    Friend WithEvents mrsMEISAI As GrapeCity.Win.ElTabelle.MultiRowSheet
    Friend WithEvents btnDeleteRow As System.Windows.Forms.Button
    Private WithEvents txtMAKER As NnsTextBox.NnsTextBox
    Friend WithEvents lblMAKER As System.Windows.Forms.Label
    Friend WithEvents lblMAKERNM As System.Windows.Forms.Label
    Friend WithEvents cboMAKER As System.Windows.Forms.ComboBox
    Friend WithEvents lblMemo1 As System.Windows.Forms.Label
End Class
