<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.txt1 = New System.Windows.Forms.TextBox()
        Me.cmbCom = New System.Windows.Forms.ComboBox()
        Me.btRead = New System.Windows.Forms.Button()
        Me.btWrite = New System.Windows.Forms.Button()
        Me.pbar = New System.Windows.Forms.ProgressBar()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteALLDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UsersManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabCH = New System.Windows.Forms.TabPage()
        Me.lblPresetOnOff = New System.Windows.Forms.Label()
        Me.txtMOT = New System.Windows.Forms.TextBox()
        Me.chkAllch = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabSettings = New System.Windows.Forms.TabPage()
        Me.btChkAll = New System.Windows.Forms.Button()
        Me.TabStrings = New System.Windows.Forms.TabPage()
        Me.bt00 = New System.Windows.Forms.Button()
        Me.txt2 = New System.Windows.Forms.TextBox()
        Me.txtDistributor2 = New System.Windows.Forms.TextBox()
        Me.txtReceiptNo = New System.Windows.Forms.TextBox()
        Me.lblReceiptNo = New System.Windows.Forms.Label()
        Me.txtVer = New System.Windows.Forms.TextBox()
        Me.lblVer = New System.Windows.Forms.Label()
        Me.btSERclear = New System.Windows.Forms.Button()
        Me.lblSER = New System.Windows.Forms.Label()
        Me.lblCSM = New System.Windows.Forms.Label()
        Me.btCSMclear = New System.Windows.Forms.Button()
        Me.txtSER = New System.Windows.Forms.TextBox()
        Me.txtCSM = New System.Windows.Forms.TextBox()
        Me.btnOpenMOT = New System.Windows.Forms.Button()
        Me.btnFlash = New System.Windows.Forms.Button()
        Me.txtFlash = New System.Windows.Forms.TextBox()
        Me.txtDistributor = New System.Windows.Forms.TextBox()
        Me.dgv = New Global.DPM60_win.DataGridViewPlus()
        Me.chNumber = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.uc = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.scrCode = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.scrType = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.vox = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.MenuStrip1.SuspendLayout()
        Me.TabCH.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabSettings.SuspendLayout()
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txt1
        '
        Me.txt1.Location = New System.Drawing.Point(16, 23)
        Me.txt1.Name = "txt1"
        Me.txt1.Size = New System.Drawing.Size(46, 19)
        Me.txt1.TabIndex = 1
        Me.txt1.Text = "0"
        Me.txt1.Visible = False
        '
        'cmbCom
        '
        Me.cmbCom.BackColor = System.Drawing.SystemColors.Window
        Me.cmbCom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbCom.FormattingEnabled = True
        Me.cmbCom.Location = New System.Drawing.Point(1107, 153)
        Me.cmbCom.Name = "cmbCom"
        Me.cmbCom.Size = New System.Drawing.Size(75, 20)
        Me.cmbCom.Sorted = True
        Me.cmbCom.TabIndex = 3
        '
        'btRead
        '
        Me.btRead.Location = New System.Drawing.Point(1107, 190)
        Me.btRead.Name = "btRead"
        Me.btRead.Size = New System.Drawing.Size(75, 52)
        Me.btRead.TabIndex = 4
        Me.btRead.Text = "無線機から設定を読み出す"
        Me.btRead.UseVisualStyleBackColor = True
        '
        'btWrite
        '
        Me.btWrite.Location = New System.Drawing.Point(1107, 260)
        Me.btWrite.Name = "btWrite"
        Me.btWrite.Size = New System.Drawing.Size(75, 48)
        Me.btWrite.TabIndex = 5
        Me.btWrite.Text = "無線機に設定を書き込む"
        Me.btWrite.UseVisualStyleBackColor = True
        '
        'pbar
        '
        Me.pbar.Location = New System.Drawing.Point(640, 41)
        Me.pbar.Name = "pbar"
        Me.pbar.Size = New System.Drawing.Size(357, 23)
        Me.pbar.Step = 1
        Me.pbar.TabIndex = 12
        Me.pbar.Visible = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.WriteToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1189, 24)
        Me.MenuStrip1.TabIndex = 54
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(53, 20)
        Me.FileToolStripMenuItem.Text = "ファイル"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.OpenToolStripMenuItem.Text = "開く..."
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.SaveToolStripMenuItem.Text = "保存..."
        '
        'WriteToolStripMenuItem
        '
        Me.WriteToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WriteALLDataToolStripMenuItem})
        Me.WriteToolStripMenuItem.Name = "WriteToolStripMenuItem"
        Me.WriteToolStripMenuItem.Size = New System.Drawing.Size(98, 20)
        Me.WriteToolStripMenuItem.Text = "無線機との通信"
        '
        'WriteALLDataToolStripMenuItem
        '
        Me.WriteALLDataToolStripMenuItem.Name = "WriteALLDataToolStripMenuItem"
        Me.WriteALLDataToolStripMenuItem.Size = New System.Drawing.Size(195, 22)
        Me.WriteALLDataToolStripMenuItem.Text = "無線機に設定を書き込む"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UsersManualToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.HelpToolStripMenuItem.Text = "ヘルプ"
        '
        'UsersManualToolStripMenuItem
        '
        Me.UsersManualToolStripMenuItem.Name = "UsersManualToolStripMenuItem"
        Me.UsersManualToolStripMenuItem.Size = New System.Drawing.Size(213, 22)
        Me.UsersManualToolStripMenuItem.Text = "DJ-DPX1本体の取扱説明書"
        '
        'TabCH
        '
        Me.TabCH.Controls.Add(Me.lblPresetOnOff)
        Me.TabCH.Controls.Add(Me.txtMOT)
        Me.TabCH.Controls.Add(Me.chkAllch)
        Me.TabCH.Controls.Add(Me.dgv)
        Me.TabCH.Location = New System.Drawing.Point(4, 22)
        Me.TabCH.Name = "TabCH"
        Me.TabCH.Padding = New System.Windows.Forms.Padding(3)
        Me.TabCH.Size = New System.Drawing.Size(1077, 624)
        Me.TabCH.TabIndex = 0
        Me.TabCH.Text = "プリセットチャンネルの設定"
        Me.TabCH.UseVisualStyleBackColor = True
        '
        'lblPresetOnOff
        '
        Me.lblPresetOnOff.AutoSize = True
        Me.lblPresetOnOff.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPresetOnOff.Location = New System.Drawing.Point(721, 563)
        Me.lblPresetOnOff.Name = "lblPresetOnOff"
        Me.lblPresetOnOff.Size = New System.Drawing.Size(53, 19)
        Me.lblPresetOnOff.TabIndex = 89
        Me.lblPresetOnOff.Text = "Firm."
        '
        'txtMOT
        '
        Me.txtMOT.Location = New System.Drawing.Point(531, 6)
        Me.txtMOT.Name = "txtMOT"
        Me.txtMOT.ReadOnly = True
        Me.txtMOT.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtMOT.Size = New System.Drawing.Size(540, 19)
        Me.txtMOT.TabIndex = 88
        '
        'chkAllch
        '
        Me.chkAllch.AutoSize = True
        Me.chkAllch.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkAllch.Location = New System.Drawing.Point(175, 36)
        Me.chkAllch.Name = "chkAllch"
        Me.chkAllch.Size = New System.Drawing.Size(442, 23)
        Me.chkAllch.TabIndex = 15
        Me.chkAllch.Text = "←全てのプリセットチャンネルのデータを一括変更する"
        Me.chkAllch.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabCH)
        Me.TabControl1.Controls.Add(Me.TabSettings)
        Me.TabControl1.Controls.Add(Me.TabStrings)
        Me.TabControl1.ItemSize = New System.Drawing.Size(58, 18)
        Me.TabControl1.Location = New System.Drawing.Point(12, 45)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1085, 650)
        Me.TabControl1.TabIndex = 11
        '
        'TabSettings
        '
        Me.TabSettings.Controls.Add(Me.btChkAll)
        Me.TabSettings.Location = New System.Drawing.Point(4, 22)
        Me.TabSettings.Name = "TabSettings"
        Me.TabSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSettings.Size = New System.Drawing.Size(1077, 624)
        Me.TabSettings.TabIndex = 2
        Me.TabSettings.Text = "セットモード・他"
        Me.TabSettings.UseVisualStyleBackColor = True
        '
        'btChkAll
        '
        Me.btChkAll.Location = New System.Drawing.Point(853, 541)
        Me.btChkAll.Name = "btChkAll"
        Me.btChkAll.Size = New System.Drawing.Size(198, 52)
        Me.btChkAll.TabIndex = 61
        Me.btChkAll.Text = "チェックボックスを一括でON/OFF"
        Me.btChkAll.UseVisualStyleBackColor = True
        '
        'TabStrings
        '
        Me.TabStrings.Location = New System.Drawing.Point(4, 22)
        Me.TabStrings.Name = "TabStrings"
        Me.TabStrings.Size = New System.Drawing.Size(1077, 624)
        Me.TabStrings.TabIndex = 3
        Me.TabStrings.Text = "設定３"
        Me.TabStrings.UseVisualStyleBackColor = True
        '
        'bt00
        '
        Me.bt00.Location = New System.Drawing.Point(111, 20)
        Me.bt00.Name = "bt00"
        Me.bt00.Size = New System.Drawing.Size(47, 24)
        Me.bt00.TabIndex = 56
        Me.bt00.Text = "debug"
        Me.bt00.UseVisualStyleBackColor = True
        Me.bt00.Visible = False
        '
        'txt2
        '
        Me.txt2.Location = New System.Drawing.Point(70, 23)
        Me.txt2.Name = "txt2"
        Me.txt2.Size = New System.Drawing.Size(35, 19)
        Me.txt2.TabIndex = 57
        Me.txt2.Text = "0"
        Me.txt2.Visible = False
        '
        'txtDistributor2
        '
        Me.txtDistributor2.Enabled = False
        Me.txtDistributor2.Location = New System.Drawing.Point(1062, 4)
        Me.txtDistributor2.Name = "txtDistributor2"
        Me.txtDistributor2.Size = New System.Drawing.Size(118, 19)
        Me.txtDistributor2.TabIndex = 60
        Me.txtDistributor2.Visible = False
        '
        'txtReceiptNo
        '
        Me.txtReceiptNo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReceiptNo.Location = New System.Drawing.Point(287, 1)
        Me.txtReceiptNo.Name = "txtReceiptNo"
        Me.txtReceiptNo.Size = New System.Drawing.Size(140, 26)
        Me.txtReceiptNo.TabIndex = 87
        '
        'lblReceiptNo
        '
        Me.lblReceiptNo.AutoSize = True
        Me.lblReceiptNo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblReceiptNo.Location = New System.Drawing.Point(212, 3)
        Me.lblReceiptNo.Name = "lblReceiptNo"
        Me.lblReceiptNo.Size = New System.Drawing.Size(78, 19)
        Me.lblReceiptNo.TabIndex = 86
        Me.lblReceiptNo.Text = "受付No."
        '
        'txtVer
        '
        Me.txtVer.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtVer.Location = New System.Drawing.Point(910, 1)
        Me.txtVer.Name = "txtVer"
        Me.txtVer.Size = New System.Drawing.Size(146, 26)
        Me.txtVer.TabIndex = 85
        '
        'lblVer
        '
        Me.lblVer.AutoSize = True
        Me.lblVer.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblVer.Location = New System.Drawing.Point(851, 3)
        Me.lblVer.Name = "lblVer"
        Me.lblVer.Size = New System.Drawing.Size(53, 19)
        Me.lblVer.TabIndex = 84
        Me.lblVer.Text = "Firm."
        '
        'btSERclear
        '
        Me.btSERclear.Location = New System.Drawing.Point(592, 2)
        Me.btSERclear.Name = "btSERclear"
        Me.btSERclear.Size = New System.Drawing.Size(41, 24)
        Me.btSERclear.TabIndex = 83
        Me.btSERclear.Text = "CLR"
        Me.btSERclear.UseVisualStyleBackColor = True
        '
        'lblSER
        '
        Me.lblSER.AutoSize = True
        Me.lblSER.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSER.Location = New System.Drawing.Point(433, 3)
        Me.lblSER.Name = "lblSER"
        Me.lblSER.Size = New System.Drawing.Size(45, 19)
        Me.lblSER.TabIndex = 82
        Me.lblSER.Text = "Ser."
        '
        'lblCSM
        '
        Me.lblCSM.AutoSize = True
        Me.lblCSM.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblCSM.Location = New System.Drawing.Point(639, 3)
        Me.lblCSM.Name = "lblCSM"
        Me.lblCSM.Size = New System.Drawing.Size(50, 19)
        Me.lblCSM.TabIndex = 81
        Me.lblCSM.Text = "CSM"
        '
        'btCSMclear
        '
        Me.btCSMclear.Location = New System.Drawing.Point(805, 2)
        Me.btCSMclear.Name = "btCSMclear"
        Me.btCSMclear.Size = New System.Drawing.Size(41, 24)
        Me.btCSMclear.TabIndex = 80
        Me.btCSMclear.Text = "CLR"
        Me.btCSMclear.UseVisualStyleBackColor = True
        '
        'txtSER
        '
        Me.txtSER.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSER.Location = New System.Drawing.Point(482, 1)
        Me.txtSER.Name = "txtSER"
        Me.txtSER.Size = New System.Drawing.Size(108, 26)
        Me.txtSER.TabIndex = 79
        '
        'txtCSM
        '
        Me.txtCSM.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCSM.Location = New System.Drawing.Point(693, 0)
        Me.txtCSM.Name = "txtCSM"
        Me.txtCSM.Size = New System.Drawing.Size(110, 26)
        Me.txtCSM.TabIndex = 78
        '
        'btnOpenMOT
        '
        Me.btnOpenMOT.Location = New System.Drawing.Point(1107, 67)
        Me.btnOpenMOT.Name = "btnOpenMOT"
        Me.btnOpenMOT.Size = New System.Drawing.Size(75, 23)
        Me.btnOpenMOT.TabIndex = 89
        Me.btnOpenMOT.Text = "mot file"
        Me.btnOpenMOT.UseVisualStyleBackColor = True
        '
        'btnFlash
        '
        Me.btnFlash.Enabled = False
        Me.btnFlash.Location = New System.Drawing.Point(1107, 96)
        Me.btnFlash.Name = "btnFlash"
        Me.btnFlash.Size = New System.Drawing.Size(75, 23)
        Me.btnFlash.TabIndex = 90
        Me.btnFlash.Text = "RX113"
        Me.btnFlash.UseVisualStyleBackColor = True
        '
        'txtFlash
        '
        Me.txtFlash.Location = New System.Drawing.Point(1107, 125)
        Me.txtFlash.Name = "txtFlash"
        Me.txtFlash.ReadOnly = True
        Me.txtFlash.Size = New System.Drawing.Size(73, 19)
        Me.txtFlash.TabIndex = 91
        '
        'txtDistributor
        '
        Me.txtDistributor.Enabled = False
        Me.txtDistributor.Location = New System.Drawing.Point(164, 25)
        Me.txtDistributor.Name = "txtDistributor"
        Me.txtDistributor.Size = New System.Drawing.Size(118, 19)
        Me.txtDistributor.TabIndex = 92
        Me.txtDistributor.Visible = False
        '
        'dgv
        '
        Me.dgv.AllowUserToAddRows = False
        Me.dgv.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chNumber, Me.uc, Me.scrCode, Me.scrType, Me.vox})
        Me.dgv.Location = New System.Drawing.Point(43, 65)
        Me.dgv.Name = "dgv"
        Me.dgv.RowHeadersWidth = 100
        Me.dgv.RowTemplate.Height = 21
        Me.dgv.Size = New System.Drawing.Size(669, 527)
        Me.dgv.TabIndex = 0
        '
        'chNumber
        '
        Me.chNumber.HeaderText = "チャンネル"
        Me.chNumber.Name = "chNumber"
        '
        'uc
        '
        Me.uc.HeaderText = "ユーザーコード"
        Me.uc.Name = "uc"
        '
        'scrCode
        '
        Me.scrCode.HeaderText = "秘話コード"
        Me.scrCode.Name = "scrCode"
        '
        'scrType
        '
        Me.scrType.HeaderText = "秘話タイプ"
        Me.scrType.Name = "scrType"
        '
        'vox
        '
        Me.vox.HeaderText = "vox"
        Me.vox.Name = "vox"
        Me.vox.Width = 150
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1189, 707)
        Me.Controls.Add(Me.btRead)
        Me.Controls.Add(Me.txtFlash)
        Me.Controls.Add(Me.txtDistributor)
        Me.Controls.Add(Me.btnFlash)
        Me.Controls.Add(Me.btnOpenMOT)
        Me.Controls.Add(Me.txtReceiptNo)
        Me.Controls.Add(Me.lblReceiptNo)
        Me.Controls.Add(Me.txtVer)
        Me.Controls.Add(Me.lblVer)
        Me.Controls.Add(Me.btSERclear)
        Me.Controls.Add(Me.lblSER)
        Me.Controls.Add(Me.lblCSM)
        Me.Controls.Add(Me.btCSMclear)
        Me.Controls.Add(Me.txtSER)
        Me.Controls.Add(Me.txtCSM)
        Me.Controls.Add(Me.txtDistributor2)
        Me.Controls.Add(Me.txt2)
        Me.Controls.Add(Me.bt00)
        Me.Controls.Add(Me.btWrite)
        Me.Controls.Add(Me.pbar)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cmbCom)
        Me.Controls.Add(Me.txt1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "DJ-DPS70"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TabCH.ResumeLayout(False)
        Me.TabCH.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabSettings.ResumeLayout(False)
        CType(Me.dgv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents cmbCom As System.Windows.Forms.ComboBox
    Friend WithEvents btRead As System.Windows.Forms.Button
    Friend WithEvents btWrite As System.Windows.Forms.Button
    Friend WithEvents pbar As System.Windows.Forms.ProgressBar
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WriteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WriteALLDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TabCH As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents bt00 As System.Windows.Forms.Button
    Friend WithEvents TabSettings As System.Windows.Forms.TabPage
    Friend WithEvents txt2 As System.Windows.Forms.TextBox
    Friend WithEvents TabStrings As System.Windows.Forms.TabPage
    Friend WithEvents dgv As DataGridViewPlus
    Friend WithEvents chkAllch As System.Windows.Forms.CheckBox
    Friend WithEvents txtDistributor2 As System.Windows.Forms.TextBox
    Friend WithEvents btChkAll As System.Windows.Forms.Button
    Friend WithEvents txtReceiptNo As System.Windows.Forms.TextBox
    Friend WithEvents lblReceiptNo As System.Windows.Forms.Label
    Friend WithEvents txtVer As System.Windows.Forms.TextBox
    Friend WithEvents lblVer As System.Windows.Forms.Label
    Friend WithEvents btSERclear As System.Windows.Forms.Button
    Friend WithEvents lblSER As System.Windows.Forms.Label
    Friend WithEvents lblCSM As System.Windows.Forms.Label
    Friend WithEvents btCSMclear As System.Windows.Forms.Button
    Friend WithEvents txtSER As System.Windows.Forms.TextBox
    Friend WithEvents txtCSM As System.Windows.Forms.TextBox
    Friend WithEvents txtMOT As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenMOT As System.Windows.Forms.Button
    Friend WithEvents btnFlash As System.Windows.Forms.Button
    Friend WithEvents txtFlash As System.Windows.Forms.TextBox
    Friend WithEvents txtDistributor As System.Windows.Forms.TextBox
    Friend WithEvents chNumber As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents uc As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents scrCode As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents scrType As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents vox As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents lblPresetOnOff As System.Windows.Forms.Label
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UsersManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
