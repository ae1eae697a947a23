<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formMain
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(formMain))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.btSTART = New System.Windows.Forms.Button
        Me.gbLS = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.btLS_ADJUST = New System.Windows.Forms.Button
        Me.btEP_READ = New System.Windows.Forms.Button
        Me.btEP_WRITE = New System.Windows.Forms.Button
        Me.gbFMT = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel
        Me.btSTORE_CENTER_DC = New System.Windows.Forms.Button
        Me.gbMAIN = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel
        Me.btDATA_READ = New System.Windows.Forms.Button
        Me.btDATA_WRITE = New System.Windows.Forms.Button
        Me.btSTORE_CENTER = New System.Windows.Forms.Button
        Me.btUSAGE = New System.Windows.Forms.Button
        Me.lbUSAGE = New System.Windows.Forms.Label
        Me.lbCOLOR = New System.Windows.Forms.Label
        Me.lbLENS_CENTER = New System.Windows.Forms.Label
        Me.gbCOMM = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.lbPORT = New System.Windows.Forms.Label
        Me.lbBAUD = New System.Windows.Forms.Label
        Me.cmbPORT = New System.Windows.Forms.ComboBox
        Me.cmbBAUD = New System.Windows.Forms.ComboBox
        Me.btEXIT = New System.Windows.Forms.Button
        Me.lbINFO = New System.Windows.Forms.Label
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lbSTATUS = New System.Windows.Forms.ToolStripStatusLabel
        Me.lbMODEL = New System.Windows.Forms.ToolStripStatusLabel
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TableLayoutPanel1.SuspendLayout()
        Me.gbLS.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.gbFMT.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.gbMAIN.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.gbCOMM.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33332!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.Controls.Add(Me.btSTART, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.gbLS, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.gbFMT, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.gbMAIN, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.gbCOMM, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.btEXIT, 2, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lbINFO, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.Padding = New System.Windows.Forms.Padding(2)
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 92.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 92.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 128.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(334, 459)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btSTART
        '
        Me.btSTART.BackColor = System.Drawing.Color.LightYellow
        Me.TableLayoutPanel1.SetColumnSpan(Me.btSTART, 3)
        Me.btSTART.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btSTART.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btSTART.Location = New System.Drawing.Point(5, 33)
        Me.btSTART.Name = "btSTART"
        Me.btSTART.Size = New System.Drawing.Size(324, 30)
        Me.btSTART.TabIndex = 0
        Me.btSTART.Text = "START"
        Me.btSTART.UseVisualStyleBackColor = False
        '
        'gbLS
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gbLS, 3)
        Me.gbLS.Controls.Add(Me.TableLayoutPanel5)
        Me.gbLS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbLS.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gbLS.Location = New System.Drawing.Point(5, 69)
        Me.gbLS.Name = "gbLS"
        Me.gbLS.Size = New System.Drawing.Size(324, 86)
        Me.gbLS.TabIndex = 0
        Me.gbLS.TabStop = False
        Me.gbLS.Text = "LS UNIT"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 3
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel5.Controls.Add(Me.btLS_ADJUST, 1, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btEP_READ, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.btEP_WRITE, 0, 1)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 15)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 2
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(318, 68)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'btLS_ADJUST
        '
        Me.btLS_ADJUST.BackColor = System.Drawing.Color.LightBlue
        Me.TableLayoutPanel5.SetColumnSpan(Me.btLS_ADJUST, 2)
        Me.btLS_ADJUST.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btLS_ADJUST.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btLS_ADJUST.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btLS_ADJUST.Location = New System.Drawing.Point(109, 3)
        Me.btLS_ADJUST.Name = "btLS_ADJUST"
        Me.btLS_ADJUST.Size = New System.Drawing.Size(206, 28)
        Me.btLS_ADJUST.TabIndex = 0
        Me.btLS_ADJUST.Text = "LS SASSY COLOR ADJUST"
        Me.btLS_ADJUST.UseVisualStyleBackColor = False
        '
        'btEP_READ
        '
        Me.btEP_READ.BackColor = System.Drawing.Color.PaleGreen
        Me.btEP_READ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btEP_READ.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btEP_READ.Location = New System.Drawing.Point(3, 3)
        Me.btEP_READ.Name = "btEP_READ"
        Me.btEP_READ.Size = New System.Drawing.Size(100, 28)
        Me.btEP_READ.TabIndex = 1
        Me.btEP_READ.Text = "BACK UP"
        Me.btEP_READ.UseVisualStyleBackColor = False
        '
        'btEP_WRITE
        '
        Me.btEP_WRITE.BackColor = System.Drawing.Color.PaleGreen
        Me.btEP_WRITE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btEP_WRITE.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btEP_WRITE.Location = New System.Drawing.Point(3, 37)
        Me.btEP_WRITE.Name = "btEP_WRITE"
        Me.btEP_WRITE.Size = New System.Drawing.Size(100, 28)
        Me.btEP_WRITE.TabIndex = 1
        Me.btEP_WRITE.Text = "RETORE"
        Me.btEP_WRITE.UseVisualStyleBackColor = False
        '
        'gbFMT
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gbFMT, 3)
        Me.gbFMT.Controls.Add(Me.TableLayoutPanel4)
        Me.gbFMT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbFMT.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gbFMT.Location = New System.Drawing.Point(5, 161)
        Me.gbFMT.Name = "gbFMT"
        Me.gbFMT.Size = New System.Drawing.Size(324, 86)
        Me.gbFMT.TabIndex = 0
        Me.gbFMT.TabStop = False
        Me.gbFMT.Text = "FMT PWB (for DC MODEL)"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel4.Controls.Add(Me.btSTORE_CENTER_DC, 2, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 15)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 68.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(318, 68)
        Me.TableLayoutPanel4.TabIndex = 0
        '
        'btSTORE_CENTER_DC
        '
        Me.btSTORE_CENTER_DC.BackColor = System.Drawing.Color.LightBlue
        Me.btSTORE_CENTER_DC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btSTORE_CENTER_DC.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btSTORE_CENTER_DC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btSTORE_CENTER_DC.Location = New System.Drawing.Point(215, 3)
        Me.btSTORE_CENTER_DC.Name = "btSTORE_CENTER_DC"
        Me.btSTORE_CENTER_DC.Size = New System.Drawing.Size(100, 62)
        Me.btSTORE_CENTER_DC.TabIndex = 0
        Me.btSTORE_CENTER_DC.Text = "LENS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CENTER" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "STORE"
        Me.btSTORE_CENTER_DC.UseVisualStyleBackColor = False
        '
        'gbMAIN
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gbMAIN, 3)
        Me.gbMAIN.Controls.Add(Me.TableLayoutPanel3)
        Me.gbMAIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbMAIN.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.gbMAIN.Location = New System.Drawing.Point(5, 253)
        Me.gbMAIN.Name = "gbMAIN"
        Me.gbMAIN.Size = New System.Drawing.Size(324, 122)
        Me.gbMAIN.TabIndex = 0
        Me.gbMAIN.TabStop = False
        Me.gbMAIN.Text = "LVMAIN PWB (for LV MODEL)"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33332!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel3.Controls.Add(Me.btDATA_READ, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btDATA_WRITE, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.btSTORE_CENTER, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btUSAGE, 2, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lbUSAGE, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lbCOLOR, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.lbLENS_CENTER, 1, 2)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 15)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.00145!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.00146!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 24.99896!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(318, 104)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'btDATA_READ
        '
        Me.btDATA_READ.BackColor = System.Drawing.Color.PaleGreen
        Me.btDATA_READ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btDATA_READ.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btDATA_READ.Location = New System.Drawing.Point(3, 3)
        Me.btDATA_READ.Name = "btDATA_READ"
        Me.btDATA_READ.Size = New System.Drawing.Size(99, 28)
        Me.btDATA_READ.TabIndex = 0
        Me.btDATA_READ.Text = "DATA READ"
        Me.btDATA_READ.UseVisualStyleBackColor = False
        '
        'btDATA_WRITE
        '
        Me.btDATA_WRITE.BackColor = System.Drawing.Color.PaleGreen
        Me.btDATA_WRITE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btDATA_WRITE.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btDATA_WRITE.Location = New System.Drawing.Point(3, 37)
        Me.btDATA_WRITE.Name = "btDATA_WRITE"
        Me.btDATA_WRITE.Size = New System.Drawing.Size(99, 28)
        Me.btDATA_WRITE.TabIndex = 0
        Me.btDATA_WRITE.Text = "DATA WRITE"
        Me.btDATA_WRITE.UseVisualStyleBackColor = False
        '
        'btSTORE_CENTER
        '
        Me.btSTORE_CENTER.BackColor = System.Drawing.Color.LightBlue
        Me.btSTORE_CENTER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btSTORE_CENTER.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btSTORE_CENTER.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btSTORE_CENTER.Location = New System.Drawing.Point(214, 3)
        Me.btSTORE_CENTER.Name = "btSTORE_CENTER"
        Me.TableLayoutPanel3.SetRowSpan(Me.btSTORE_CENTER, 2)
        Me.btSTORE_CENTER.Size = New System.Drawing.Size(101, 62)
        Me.btSTORE_CENTER.TabIndex = 0
        Me.btSTORE_CENTER.Text = "LENS" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CENTER" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "STORE"
        Me.btSTORE_CENTER.UseVisualStyleBackColor = False
        '
        'btUSAGE
        '
        Me.btUSAGE.BackColor = System.Drawing.Color.LightBlue
        Me.btUSAGE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btUSAGE.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btUSAGE.Location = New System.Drawing.Point(214, 71)
        Me.btUSAGE.Name = "btUSAGE"
        Me.btUSAGE.Size = New System.Drawing.Size(101, 30)
        Me.btUSAGE.TabIndex = 0
        Me.btUSAGE.Text = "USAGE"
        Me.btUSAGE.UseVisualStyleBackColor = False
        '
        'lbUSAGE
        '
        Me.lbUSAGE.BackColor = System.Drawing.Color.White
        Me.lbUSAGE.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbUSAGE.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbUSAGE.Location = New System.Drawing.Point(108, 6)
        Me.lbUSAGE.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.lbUSAGE.Name = "lbUSAGE"
        Me.lbUSAGE.Size = New System.Drawing.Size(100, 22)
        Me.lbUSAGE.TabIndex = 0
        Me.lbUSAGE.Text = "USAGE"
        Me.lbUSAGE.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbCOLOR
        '
        Me.lbCOLOR.BackColor = System.Drawing.Color.White
        Me.lbCOLOR.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbCOLOR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbCOLOR.Location = New System.Drawing.Point(108, 40)
        Me.lbCOLOR.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.lbCOLOR.Name = "lbCOLOR"
        Me.lbCOLOR.Size = New System.Drawing.Size(100, 22)
        Me.lbCOLOR.TabIndex = 0
        Me.lbCOLOR.Text = "COLOR"
        Me.lbCOLOR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbLENS_CENTER
        '
        Me.lbLENS_CENTER.BackColor = System.Drawing.Color.White
        Me.lbLENS_CENTER.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbLENS_CENTER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbLENS_CENTER.Location = New System.Drawing.Point(108, 74)
        Me.lbLENS_CENTER.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.lbLENS_CENTER.Name = "lbLENS_CENTER"
        Me.lbLENS_CENTER.Size = New System.Drawing.Size(100, 24)
        Me.lbLENS_CENTER.TabIndex = 0
        Me.lbLENS_CENTER.Text = "LENS CENTER"
        Me.lbLENS_CENTER.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbCOMM
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.gbCOMM, 2)
        Me.gbCOMM.Controls.Add(Me.TableLayoutPanel2)
        Me.gbCOMM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbCOMM.Location = New System.Drawing.Point(5, 381)
        Me.gbCOMM.Name = "gbCOMM"
        Me.gbCOMM.Size = New System.Drawing.Size(213, 73)
        Me.gbCOMM.TabIndex = 0
        Me.gbCOMM.TabStop = False
        Me.gbCOMM.Text = "COMM. PORT"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lbPORT, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lbBAUD, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.cmbPORT, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmbBAUD, 1, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 15)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(207, 55)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'lbPORT
        '
        Me.lbPORT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPORT.Location = New System.Drawing.Point(3, 3)
        Me.lbPORT.Margin = New System.Windows.Forms.Padding(3)
        Me.lbPORT.Name = "lbPORT"
        Me.lbPORT.Size = New System.Drawing.Size(97, 21)
        Me.lbPORT.TabIndex = 0
        Me.lbPORT.Text = "PORT"
        Me.lbPORT.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbBAUD
        '
        Me.lbBAUD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbBAUD.Location = New System.Drawing.Point(3, 30)
        Me.lbBAUD.Margin = New System.Windows.Forms.Padding(3)
        Me.lbBAUD.Name = "lbBAUD"
        Me.lbBAUD.Size = New System.Drawing.Size(97, 22)
        Me.lbBAUD.TabIndex = 0
        Me.lbBAUD.Text = "BAUDRATE"
        Me.lbBAUD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbPORT
        '
        Me.cmbPORT.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPORT.FormattingEnabled = True
        Me.cmbPORT.Location = New System.Drawing.Point(106, 3)
        Me.cmbPORT.Name = "cmbPORT"
        Me.cmbPORT.Size = New System.Drawing.Size(98, 20)
        Me.cmbPORT.TabIndex = 0
        '
        'cmbBAUD
        '
        Me.cmbBAUD.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBAUD.FormattingEnabled = True
        Me.cmbBAUD.Items.AddRange(New Object() {"19200", "38400", "115200"})
        Me.cmbBAUD.Location = New System.Drawing.Point(106, 31)
        Me.cmbBAUD.Name = "cmbBAUD"
        Me.cmbBAUD.Size = New System.Drawing.Size(98, 20)
        Me.cmbBAUD.TabIndex = 0
        '
        'btEXIT
        '
        Me.btEXIT.BackColor = System.Drawing.Color.LightYellow
        Me.btEXIT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btEXIT.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btEXIT.Location = New System.Drawing.Point(224, 381)
        Me.btEXIT.Name = "btEXIT"
        Me.btEXIT.Size = New System.Drawing.Size(105, 73)
        Me.btEXIT.TabIndex = 0
        Me.btEXIT.Text = "EXIT"
        Me.btEXIT.UseVisualStyleBackColor = False
        '
        'lbINFO
        '
        Me.lbINFO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TableLayoutPanel1.SetColumnSpan(Me.lbINFO, 3)
        Me.lbINFO.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbINFO.ForeColor = System.Drawing.Color.Blue
        Me.lbINFO.Location = New System.Drawing.Point(5, 5)
        Me.lbINFO.Margin = New System.Windows.Forms.Padding(3)
        Me.lbINFO.Name = "lbINFO"
        Me.lbINFO.Size = New System.Drawing.Size(324, 22)
        Me.lbINFO.TabIndex = 0
        Me.lbINFO.Text = "Label3"
        Me.lbINFO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbSTATUS, Me.lbMODEL})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 459)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(334, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lbSTATUS
        '
        Me.lbSTATUS.AutoSize = False
        Me.lbSTATUS.AutoToolTip = True
        Me.lbSTATUS.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lbSTATUS.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lbSTATUS.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.lbSTATUS.ForeColor = System.Drawing.Color.Red
        Me.lbSTATUS.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lbSTATUS.Name = "lbSTATUS"
        Me.lbSTATUS.Size = New System.Drawing.Size(202, 19)
        Me.lbSTATUS.Spring = True
        Me.lbSTATUS.Text = "ToolStripStatusLabel1"
        Me.lbSTATUS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbMODEL
        '
        Me.lbMODEL.AutoSize = False
        Me.lbMODEL.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lbMODEL.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lbMODEL.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lbMODEL.Name = "lbMODEL"
        Me.lbMODEL.Size = New System.Drawing.Size(86, 19)
        Me.lbMODEL.Text = "ToolStripStatusLabel1"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "ini"
        Me.OpenFileDialog1.Filter = "ini file|*.ini|bin file|*.bin"
        Me.OpenFileDialog1.Title = "OPEN INI FILE "
        '
        'formMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(334, 481)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "formMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.gbLS.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.gbFMT.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.gbMAIN.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.gbCOMM.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gbMAIN As System.Windows.Forms.GroupBox
    Friend WithEvents gbLS As System.Windows.Forms.GroupBox
    Friend WithEvents gbFMT As System.Windows.Forms.GroupBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents btEXIT As System.Windows.Forms.Button
    Friend WithEvents gbCOMM As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbPORT As System.Windows.Forms.Label
    Friend WithEvents lbBAUD As System.Windows.Forms.Label
    Friend WithEvents cmbPORT As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBAUD As System.Windows.Forms.ComboBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbUSAGE As System.Windows.Forms.Label
    Friend WithEvents lbCOLOR As System.Windows.Forms.Label
    Friend WithEvents lbLENS_CENTER As System.Windows.Forms.Label
    Friend WithEvents btDATA_READ As System.Windows.Forms.Button
    Friend WithEvents btDATA_WRITE As System.Windows.Forms.Button
    Friend WithEvents btUSAGE As System.Windows.Forms.Button
    Friend WithEvents btSTORE_CENTER As System.Windows.Forms.Button
    Friend WithEvents lbSTATUS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btLS_ADJUST As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents lbMODEL As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbINFO As System.Windows.Forms.Label
    Friend WithEvents btSTART As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btSTORE_CENTER_DC As System.Windows.Forms.Button
    Friend WithEvents btEP_READ As System.Windows.Forms.Button
    Friend WithEvents btEP_WRITE As System.Windows.Forms.Button

End Class
