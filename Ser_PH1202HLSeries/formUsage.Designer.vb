<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class formUsage
    Inherits System.Windows.Forms.Form

    'Form 은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.rbLASER = New System.Windows.Forms.RadioButton
        Me.rbFILTER = New System.Windows.Forms.RadioButton
        Me.rbPANEL = New System.Windows.Forms.RadioButton
        Me.rbPHOSPHER = New System.Windows.Forms.RadioButton
        Me.rbDIFFUSER = New System.Windows.Forms.RadioButton
        Me.rbPJ = New System.Windows.Forms.RadioButton
        Me.sbMAIN = New System.Windows.Forms.HScrollBar
        Me.lbLASER = New System.Windows.Forms.Label
        Me.lbFILTER = New System.Windows.Forms.Label
        Me.lbPANEL = New System.Windows.Forms.Label
        Me.lbPHOSPHER = New System.Windows.Forms.Label
        Me.lbDIFFUSER = New System.Windows.Forms.Label
        Me.lbPJ = New System.Windows.Forms.Label
        Me.btSET = New System.Windows.Forms.Button
        Me.btREAD = New System.Windows.Forms.Button
        Me.btRESET = New System.Windows.Forms.Button
        Me.btEXIT = New System.Windows.Forms.Button
        Me.lbINFO = New System.Windows.Forms.Label
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lbSTATUS = New System.Windows.Forms.ToolStripStatusLabel
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.Controls.Add(Me.GroupBox1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.btSET, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.btREAD, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btRESET, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.btEXIT, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lbINFO, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 28.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 68.0353!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.98419!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.98051!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(334, 300)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'GroupBox1
        '
        Me.TableLayoutPanel1.SetColumnSpan(Me.GroupBox1, 3)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(3, 31)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 179)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "CHANGE USAGE TIMES [HOURS]"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.rbLASER, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rbFILTER, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rbPJ, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.rbPANEL, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.rbPHOSPHER, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.rbDIFFUSER, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.sbMAIN, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lbLASER, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lbFILTER, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lbPJ, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lbPANEL, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.lbPHOSPHER, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.lbDIFFUSER, 1, 3)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 15)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0008!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0008!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 20.0008!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 19.9988!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 19.9988!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(322, 161)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'rbLASER
        '
        Me.rbLASER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbLASER.Location = New System.Drawing.Point(6, 3)
        Me.rbLASER.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.rbLASER.Name = "rbLASER"
        Me.rbLASER.Size = New System.Drawing.Size(98, 26)
        Me.rbLASER.TabIndex = 0
        Me.rbLASER.TabStop = True
        Me.rbLASER.Text = "LASER"
        Me.rbLASER.UseVisualStyleBackColor = True
        '
        'rbFILTER
        '
        Me.rbFILTER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbFILTER.Location = New System.Drawing.Point(113, 3)
        Me.rbFILTER.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.rbFILTER.Name = "rbFILTER"
        Me.rbFILTER.Size = New System.Drawing.Size(98, 26)
        Me.rbFILTER.TabIndex = 0
        Me.rbFILTER.TabStop = True
        Me.rbFILTER.Text = "FILTER"
        Me.rbFILTER.UseVisualStyleBackColor = True
        '
        'rbPANEL
        '
        Me.rbPANEL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbPANEL.Location = New System.Drawing.Point(220, 67)
        Me.rbPANEL.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.rbPANEL.Name = "rbPANEL"
        Me.rbPANEL.Size = New System.Drawing.Size(99, 26)
        Me.rbPANEL.TabIndex = 0
        Me.rbPANEL.TabStop = True
        Me.rbPANEL.Text = "PANEL"
        Me.rbPANEL.UseVisualStyleBackColor = True
        Me.rbPANEL.Visible = False
        '
        'rbPHOSPHER
        '
        Me.rbPHOSPHER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbPHOSPHER.Location = New System.Drawing.Point(6, 67)
        Me.rbPHOSPHER.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.rbPHOSPHER.Name = "rbPHOSPHER"
        Me.rbPHOSPHER.Size = New System.Drawing.Size(98, 26)
        Me.rbPHOSPHER.TabIndex = 0
        Me.rbPHOSPHER.TabStop = True
        Me.rbPHOSPHER.Text = "PHOSPHER"
        Me.rbPHOSPHER.UseVisualStyleBackColor = True
        '
        'rbDIFFUSER
        '
        Me.rbDIFFUSER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbDIFFUSER.Location = New System.Drawing.Point(113, 67)
        Me.rbDIFFUSER.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.rbDIFFUSER.Name = "rbDIFFUSER"
        Me.rbDIFFUSER.Size = New System.Drawing.Size(98, 26)
        Me.rbDIFFUSER.TabIndex = 0
        Me.rbDIFFUSER.TabStop = True
        Me.rbDIFFUSER.Text = "DIFFUSER"
        Me.rbDIFFUSER.UseVisualStyleBackColor = True
        '
        'rbPJ
        '
        Me.rbPJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rbPJ.Location = New System.Drawing.Point(220, 3)
        Me.rbPJ.Margin = New System.Windows.Forms.Padding(6, 3, 0, 3)
        Me.rbPJ.Name = "rbPJ"
        Me.rbPJ.Size = New System.Drawing.Size(102, 26)
        Me.rbPJ.TabIndex = 0
        Me.rbPJ.TabStop = True
        Me.rbPJ.Text = "PROJECTOR"
        Me.rbPJ.UseVisualStyleBackColor = True
        '
        'sbMAIN
        '
        Me.TableLayoutPanel2.SetColumnSpan(Me.sbMAIN, 3)
        Me.sbMAIN.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sbMAIN.LargeChange = 100
        Me.sbMAIN.Location = New System.Drawing.Point(3, 134)
        Me.sbMAIN.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.sbMAIN.Maximum = 100099
        Me.sbMAIN.Name = "sbMAIN"
        Me.sbMAIN.Size = New System.Drawing.Size(316, 21)
        Me.sbMAIN.TabIndex = 0
        '
        'lbLASER
        '
        Me.lbLASER.BackColor = System.Drawing.Color.White
        Me.lbLASER.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbLASER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbLASER.Location = New System.Drawing.Point(3, 35)
        Me.lbLASER.Margin = New System.Windows.Forms.Padding(3)
        Me.lbLASER.Name = "lbLASER"
        Me.lbLASER.Size = New System.Drawing.Size(101, 26)
        Me.lbLASER.TabIndex = 0
        Me.lbLASER.Text = "Label1"
        Me.lbLASER.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbFILTER
        '
        Me.lbFILTER.BackColor = System.Drawing.Color.White
        Me.lbFILTER.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbFILTER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbFILTER.Location = New System.Drawing.Point(110, 35)
        Me.lbFILTER.Margin = New System.Windows.Forms.Padding(3)
        Me.lbFILTER.Name = "lbFILTER"
        Me.lbFILTER.Size = New System.Drawing.Size(101, 26)
        Me.lbFILTER.TabIndex = 0
        Me.lbFILTER.Text = "Label1"
        Me.lbFILTER.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbPANEL
        '
        Me.lbPANEL.BackColor = System.Drawing.Color.White
        Me.lbPANEL.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbPANEL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPANEL.Location = New System.Drawing.Point(217, 99)
        Me.lbPANEL.Margin = New System.Windows.Forms.Padding(3)
        Me.lbPANEL.Name = "lbPANEL"
        Me.lbPANEL.Size = New System.Drawing.Size(102, 26)
        Me.lbPANEL.TabIndex = 0
        Me.lbPANEL.Text = "Label1"
        Me.lbPANEL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbPANEL.Visible = False
        '
        'lbPHOSPHER
        '
        Me.lbPHOSPHER.BackColor = System.Drawing.Color.White
        Me.lbPHOSPHER.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbPHOSPHER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPHOSPHER.Location = New System.Drawing.Point(3, 99)
        Me.lbPHOSPHER.Margin = New System.Windows.Forms.Padding(3)
        Me.lbPHOSPHER.Name = "lbPHOSPHER"
        Me.lbPHOSPHER.Size = New System.Drawing.Size(101, 26)
        Me.lbPHOSPHER.TabIndex = 0
        Me.lbPHOSPHER.Text = "Label1"
        Me.lbPHOSPHER.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbDIFFUSER
        '
        Me.lbDIFFUSER.BackColor = System.Drawing.Color.White
        Me.lbDIFFUSER.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbDIFFUSER.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbDIFFUSER.Location = New System.Drawing.Point(110, 99)
        Me.lbDIFFUSER.Margin = New System.Windows.Forms.Padding(3)
        Me.lbDIFFUSER.Name = "lbDIFFUSER"
        Me.lbDIFFUSER.Size = New System.Drawing.Size(101, 26)
        Me.lbDIFFUSER.TabIndex = 0
        Me.lbDIFFUSER.Text = "Label1"
        Me.lbDIFFUSER.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbPJ
        '
        Me.lbPJ.BackColor = System.Drawing.Color.White
        Me.lbPJ.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbPJ.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbPJ.Location = New System.Drawing.Point(217, 35)
        Me.lbPJ.Margin = New System.Windows.Forms.Padding(3)
        Me.lbPJ.Name = "lbPJ"
        Me.lbPJ.Size = New System.Drawing.Size(102, 26)
        Me.lbPJ.TabIndex = 0
        Me.lbPJ.Text = "Label1"
        Me.lbPJ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btSET
        '
        Me.btSET.BackColor = System.Drawing.Color.PaleGreen
        Me.TableLayoutPanel1.SetColumnSpan(Me.btSET, 2)
        Me.btSET.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btSET.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btSET.Location = New System.Drawing.Point(3, 216)
        Me.btSET.Name = "btSET"
        Me.btSET.Size = New System.Drawing.Size(216, 37)
        Me.btSET.TabIndex = 0
        Me.btSET.Text = "SET"
        Me.btSET.UseVisualStyleBackColor = False
        '
        'btREAD
        '
        Me.btREAD.BackColor = System.Drawing.Color.LightBlue
        Me.btREAD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btREAD.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btREAD.Location = New System.Drawing.Point(3, 259)
        Me.btREAD.Name = "btREAD"
        Me.btREAD.Size = New System.Drawing.Size(105, 38)
        Me.btREAD.TabIndex = 0
        Me.btREAD.Text = "READ"
        Me.btREAD.UseVisualStyleBackColor = False
        '
        'btRESET
        '
        Me.btRESET.BackColor = System.Drawing.Color.LightYellow
        Me.btRESET.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btRESET.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btRESET.Location = New System.Drawing.Point(114, 259)
        Me.btRESET.Name = "btRESET"
        Me.btRESET.Size = New System.Drawing.Size(105, 38)
        Me.btRESET.TabIndex = 0
        Me.btRESET.Text = "RESET"
        Me.btRESET.UseVisualStyleBackColor = False
        '
        'btEXIT
        '
        Me.btEXIT.BackColor = System.Drawing.Color.LightYellow
        Me.btEXIT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btEXIT.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btEXIT.Location = New System.Drawing.Point(225, 216)
        Me.btEXIT.Name = "btEXIT"
        Me.TableLayoutPanel1.SetRowSpan(Me.btEXIT, 2)
        Me.btEXIT.Size = New System.Drawing.Size(106, 81)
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
        Me.lbINFO.Location = New System.Drawing.Point(3, 3)
        Me.lbINFO.Margin = New System.Windows.Forms.Padding(3)
        Me.lbINFO.Name = "lbINFO"
        Me.lbINFO.Size = New System.Drawing.Size(328, 22)
        Me.lbINFO.TabIndex = 0
        Me.lbINFO.Text = "Label1"
        Me.lbINFO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbSTATUS})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 300)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(334, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 0
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lbSTATUS
        '
        Me.lbSTATUS.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lbSTATUS.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.lbSTATUS.ForeColor = System.Drawing.Color.Red
        Me.lbSTATUS.Margin = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.lbSTATUS.Name = "lbSTATUS"
        Me.lbSTATUS.Size = New System.Drawing.Size(319, 19)
        Me.lbSTATUS.Spring = True
        Me.lbSTATUS.Text = "ToolStripStatusLabel1"
        Me.lbSTATUS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'formUsage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(334, 322)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "formUsage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btSET As System.Windows.Forms.Button
    Friend WithEvents btREAD As System.Windows.Forms.Button
    Friend WithEvents btEXIT As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rbLASER As System.Windows.Forms.RadioButton
    Friend WithEvents rbPHOSPHER As System.Windows.Forms.RadioButton
    Friend WithEvents rbFILTER As System.Windows.Forms.RadioButton
    Friend WithEvents rbPANEL As System.Windows.Forms.RadioButton
    Friend WithEvents rbPJ As System.Windows.Forms.RadioButton
    Friend WithEvents sbMAIN As System.Windows.Forms.HScrollBar
    Friend WithEvents lbLASER As System.Windows.Forms.Label
    Friend WithEvents lbFILTER As System.Windows.Forms.Label
    Friend WithEvents lbPANEL As System.Windows.Forms.Label
    Friend WithEvents lbPHOSPHER As System.Windows.Forms.Label
    Friend WithEvents lbPJ As System.Windows.Forms.Label
    Friend WithEvents rbDIFFUSER As System.Windows.Forms.RadioButton
    Friend WithEvents lbDIFFUSER As System.Windows.Forms.Label
    Friend WithEvents btRESET As System.Windows.Forms.Button
    Friend WithEvents lbINFO As System.Windows.Forms.Label
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lbSTATUS As System.Windows.Forms.ToolStripStatusLabel
End Class
