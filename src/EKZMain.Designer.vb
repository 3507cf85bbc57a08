<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EKZMain
    Inherits ISH.PlugInLib.AbstractPlugInUC

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpReport = New System.Windows.Forms.TabPage()
        Me.lblDokument = New System.Windows.Forms.LinkLabel()
        Me.tabAusw = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dgWindows = New ISH.ISH_DataGridView()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.numTol = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkIgnoreSomePlanErrors = New System.Windows.Forms.CheckBox()
        Me.chkOnlyCheck = New System.Windows.Forms.CheckBox()
        Me.chkCurrentPlan = New System.Windows.Forms.CheckBox()
        Me.cmdRunCalc = New System.Windows.Forms.Button()
        Me.txtLiegInfo = New System.Windows.Forms.TextBox()
        Me.cmdCheckCurrentLieg = New System.Windows.Forms.Button()
        Me.tpWindows = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.panWndData = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtBaujahr = New System.Windows.Forms.TextBox()
        Me.cmbAufbau = New System.Windows.Forms.ComboBox()
        Me.lblVarInfo = New System.Windows.Forms.Label()
        Me.lblSelectedInfo = New System.Windows.Forms.Label()
        Me.cmdZuweisungLoe = New System.Windows.Forms.Button()
        Me.cmdZuweisen = New System.Windows.Forms.Button()
        Me.lblGesInfo = New System.Windows.Forms.Label()
        Me.lblLiegInfo = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpReport.SuspendLayout()
        Me.tabAusw.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgWindows, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numTol, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpWindows.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.panWndData.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTop
        '
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(621, 60)
        Me.panTop.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 60)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(621, 531)
        Me.Panel1.TabIndex = 9
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpReport)
        Me.TabControl1.Controls.Add(Me.tpWindows)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(621, 531)
        Me.TabControl1.TabIndex = 0
        '
        'tpReport
        '
        Me.tpReport.Controls.Add(Me.lblDokument)
        Me.tpReport.Controls.Add(Me.tabAusw)
        Me.tpReport.Controls.Add(Me.GroupBox1)
        Me.tpReport.Controls.Add(Me.cmdRunCalc)
        Me.tpReport.Controls.Add(Me.txtLiegInfo)
        Me.tpReport.Controls.Add(Me.cmdCheckCurrentLieg)
        Me.tpReport.Location = New System.Drawing.Point(4, 22)
        Me.tpReport.Name = "tpReport"
        Me.tpReport.Padding = New System.Windows.Forms.Padding(3)
        Me.tpReport.Size = New System.Drawing.Size(613, 505)
        Me.tpReport.TabIndex = 0
        Me.tpReport.Text = "Auswertung"
        Me.tpReport.UseVisualStyleBackColor = True
        '
        'lblDokument
        '
        Me.lblDokument.AutoSize = True
        Me.lblDokument.Location = New System.Drawing.Point(429, 25)
        Me.lblDokument.Name = "lblDokument"
        Me.lblDokument.Size = New System.Drawing.Size(59, 13)
        Me.lblDokument.TabIndex = 9
        Me.lblDokument.TabStop = True
        Me.lblDokument.Text = "LinkLabel1"
        '
        'tabAusw
        '
        Me.tabAusw.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabAusw.Controls.Add(Me.TabPage2)
        Me.tabAusw.Location = New System.Drawing.Point(6, 258)
        Me.tabAusw.Name = "tabAusw"
        Me.tabAusw.SelectedIndex = 0
        Me.tabAusw.Size = New System.Drawing.Size(601, 241)
        Me.tabAusw.TabIndex = 8
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.dgWindows)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(593, 215)
        Me.TabPage2.TabIndex = 0
        Me.TabPage2.Text = "Auswertung"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'dgWindows
        '
        Me.dgWindows.AllowUserToAddRows = False
        Me.dgWindows.AllowUserToDeleteRows = False
        Me.dgWindows.AllowUserToOrderColumns = True
        Me.dgWindows.BackgroundColor = System.Drawing.Color.White
        Me.dgWindows.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgWindows.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.dgWindows.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgWindows.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.0!)
        DataGridViewCellStyle1.ForeColor = ISH.ISH_Theming.Theming.CurrentTheme.TextColor
        DataGridViewCellStyle1.SelectionBackColor = ISH.ISH_Theming.Theming.CurrentTheme.AccentColor
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgWindows.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgWindows.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgWindows.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.dgWindows.GridColor = System.Drawing.Color.White
        Me.dgWindows.Location = New System.Drawing.Point(3, 3)
        Me.dgWindows.Name = "dgWindows"
        Me.dgWindows.ReadOnly = True
        Me.dgWindows.RowHeadersVisible = False
        Me.dgWindows.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgWindows.Size = New System.Drawing.Size(587, 209)
        Me.dgWindows.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.numTol)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.chkIgnoreSomePlanErrors)
        Me.GroupBox1.Controls.Add(Me.chkOnlyCheck)
        Me.GroupBox1.Controls.Add(Me.chkCurrentPlan)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 98)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Einstellungen"
        '
        'numTol
        '
        Me.numTol.DecimalPlaces = 1
        Me.numTol.Increment = New Decimal(New Integer() {25, 0, 0, 131072})
        Me.numTol.Location = New System.Drawing.Point(261, 29)
        Me.numTol.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.numTol.Name = "numTol"
        Me.numTol.Size = New System.Drawing.Size(48, 20)
        Me.numTol.TabIndex = 9
        Me.numTol.Tag = "0"
        Me.numTol.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(315, 31)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(21, 13)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "cm"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(207, 31)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 13)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Toleranz"
        '
        'chkIgnoreSomePlanErrors
        '
        Me.chkIgnoreSomePlanErrors.AutoSize = True
        Me.chkIgnoreSomePlanErrors.Checked = True
        Me.chkIgnoreSomePlanErrors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIgnoreSomePlanErrors.Location = New System.Drawing.Point(6, 30)
        Me.chkIgnoreSomePlanErrors.Name = "chkIgnoreSomePlanErrors"
        Me.chkIgnoreSomePlanErrors.Size = New System.Drawing.Size(173, 17)
        Me.chkIgnoreSomePlanErrors.TabIndex = 5
        Me.chkIgnoreSomePlanErrors.Text = "Fehler in einem Plan ignorieren."
        Me.chkIgnoreSomePlanErrors.UseVisualStyleBackColor = True
        '
        'chkOnlyCheck
        '
        Me.chkOnlyCheck.AutoSize = True
        Me.chkOnlyCheck.Checked = True
        Me.chkOnlyCheck.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnlyCheck.Location = New System.Drawing.Point(6, 76)
        Me.chkOnlyCheck.Name = "chkOnlyCheck"
        Me.chkOnlyCheck.Size = New System.Drawing.Size(77, 17)
        Me.chkOnlyCheck.TabIndex = 6
        Me.chkOnlyCheck.Text = "Nur Prüfen"
        Me.chkOnlyCheck.UseVisualStyleBackColor = True
        '
        'chkCurrentPlan
        '
        Me.chkCurrentPlan.AutoSize = True
        Me.chkCurrentPlan.Checked = True
        Me.chkCurrentPlan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCurrentPlan.Location = New System.Drawing.Point(6, 53)
        Me.chkCurrentPlan.Name = "chkCurrentPlan"
        Me.chkCurrentPlan.Size = New System.Drawing.Size(111, 17)
        Me.chkCurrentPlan.TabIndex = 6
        Me.chkCurrentPlan.Text = "Nur Aktueller Plan"
        Me.chkCurrentPlan.UseVisualStyleBackColor = True
        '
        'cmdRunCalc
        '
        Me.cmdRunCalc.Location = New System.Drawing.Point(227, 119)
        Me.cmdRunCalc.Name = "cmdRunCalc"
        Me.cmdRunCalc.Size = New System.Drawing.Size(215, 25)
        Me.cmdRunCalc.TabIndex = 4
        Me.cmdRunCalc.Text = "Auswertung starten"
        Me.cmdRunCalc.UseVisualStyleBackColor = True
        '
        'txtLiegInfo
        '
        Me.txtLiegInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLiegInfo.BackColor = ISH.ISH_Theming.Theming.CurrentTheme.InfoColor
        Me.txtLiegInfo.Location = New System.Drawing.Point(6, 150)
        Me.txtLiegInfo.Multiline = True
        Me.txtLiegInfo.Name = "txtLiegInfo"
        Me.txtLiegInfo.ReadOnly = True
        Me.txtLiegInfo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLiegInfo.Size = New System.Drawing.Size(601, 102)
        Me.txtLiegInfo.TabIndex = 3
        '
        'cmdCheckCurrentLieg
        '
        Me.cmdCheckCurrentLieg.Location = New System.Drawing.Point(6, 119)
        Me.cmdCheckCurrentLieg.Name = "cmdCheckCurrentLieg"
        Me.cmdCheckCurrentLieg.Size = New System.Drawing.Size(215, 25)
        Me.cmdCheckCurrentLieg.TabIndex = 2
        Me.cmdCheckCurrentLieg.Text = "Aktuelle Liegenschaft prüfen"
        Me.cmdCheckCurrentLieg.UseVisualStyleBackColor = True
        '
        'tpWindows
        '
        Me.tpWindows.Controls.Add(Me.Panel2)
        Me.tpWindows.Controls.Add(Me.lblGesInfo)
        Me.tpWindows.Controls.Add(Me.lblLiegInfo)
        Me.tpWindows.Location = New System.Drawing.Point(4, 22)
        Me.tpWindows.Name = "tpWindows"
        Me.tpWindows.Padding = New System.Windows.Forms.Padding(3)
        Me.tpWindows.Size = New System.Drawing.Size(613, 465)
        Me.tpWindows.TabIndex = 1
        Me.tpWindows.Text = "Fensterzuweisungen"
        Me.tpWindows.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.Controls.Add(Me.panWndData)
        Me.Panel2.Controls.Add(Me.lblVarInfo)
        Me.Panel2.Controls.Add(Me.lblSelectedInfo)
        Me.Panel2.Controls.Add(Me.cmdZuweisungLoe)
        Me.Panel2.Controls.Add(Me.cmdZuweisen)
        Me.Panel2.Location = New System.Drawing.Point(9, 58)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(598, 401)
        Me.Panel2.TabIndex = 1
        '
        'panWndData
        '
        Me.panWndData.Controls.Add(Me.Label1)
        Me.panWndData.Controls.Add(Me.Label2)
        Me.panWndData.Controls.Add(Me.txtBaujahr)
        Me.panWndData.Controls.Add(Me.cmbAufbau)
        Me.panWndData.Location = New System.Drawing.Point(3, 3)
        Me.panWndData.Name = "panWndData"
        Me.panWndData.Size = New System.Drawing.Size(467, 99)
        Me.panWndData.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Baujahr"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Aufbau"
        '
        'txtBaujahr
        '
        Me.txtBaujahr.Location = New System.Drawing.Point(115, 6)
        Me.txtBaujahr.Name = "txtBaujahr"
        Me.txtBaujahr.Size = New System.Drawing.Size(100, 20)
        Me.txtBaujahr.TabIndex = 2
        '
        'cmbAufbau
        '
        Me.cmbAufbau.FormattingEnabled = True
        Me.cmbAufbau.Location = New System.Drawing.Point(115, 32)
        Me.cmbAufbau.Name = "cmbAufbau"
        Me.cmbAufbau.Size = New System.Drawing.Size(284, 21)
        Me.cmbAufbau.TabIndex = 3
        '
        'lblVarInfo
        '
        Me.lblVarInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblVarInfo.AutoSize = True
        Me.lblVarInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVarInfo.ForeColor = System.Drawing.Color.Maroon
        Me.lblVarInfo.Location = New System.Drawing.Point(7, 340)
        Me.lblVarInfo.Name = "lblVarInfo"
        Me.lblVarInfo.Size = New System.Drawing.Size(466, 13)
        Me.lblVarInfo.TabIndex = 0
        Me.lblVarInfo.Text = "Achtung! Die Daten der ausgewählten Fenster unterscheiden sich untereinander!"
        Me.lblVarInfo.Visible = False
        '
        'lblSelectedInfo
        '
        Me.lblSelectedInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblSelectedInfo.AutoSize = True
        Me.lblSelectedInfo.Location = New System.Drawing.Point(7, 367)
        Me.lblSelectedInfo.Name = "lblSelectedInfo"
        Me.lblSelectedInfo.Size = New System.Drawing.Size(102, 13)
        Me.lblSelectedInfo.TabIndex = 0
        Me.lblSelectedInfo.Text = "Gewählte Fenster: 0"
        '
        'cmdZuweisungLoe
        '
        Me.cmdZuweisungLoe.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdZuweisungLoe.Location = New System.Drawing.Point(409, 361)
        Me.cmdZuweisungLoe.Name = "cmdZuweisungLoe"
        Me.cmdZuweisungLoe.Size = New System.Drawing.Size(90, 25)
        Me.cmdZuweisungLoe.TabIndex = 0
        Me.cmdZuweisungLoe.Text = "Löschen"
        Me.cmdZuweisungLoe.UseVisualStyleBackColor = True
        '
        'cmdZuweisen
        '
        Me.cmdZuweisen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdZuweisen.Location = New System.Drawing.Point(505, 361)
        Me.cmdZuweisen.Name = "cmdZuweisen"
        Me.cmdZuweisen.Size = New System.Drawing.Size(90, 25)
        Me.cmdZuweisen.TabIndex = 0
        Me.cmdZuweisen.Text = "Zuweisen"
        Me.cmdZuweisen.UseVisualStyleBackColor = True
        '
        'lblGesInfo
        '
        Me.lblGesInfo.AutoSize = True
        Me.lblGesInfo.Location = New System.Drawing.Point(6, 30)
        Me.lblGesInfo.Name = "lblGesInfo"
        Me.lblGesInfo.Size = New System.Drawing.Size(39, 13)
        Me.lblGesInfo.TabIndex = 0
        Me.lblGesInfo.Text = "Label1"
        '
        'lblLiegInfo
        '
        Me.lblLiegInfo.AutoSize = True
        Me.lblLiegInfo.Location = New System.Drawing.Point(6, 13)
        Me.lblLiegInfo.Name = "lblLiegInfo"
        Me.lblLiegInfo.Size = New System.Drawing.Size(39, 13)
        Me.lblLiegInfo.TabIndex = 0
        Me.lblLiegInfo.Text = "Label1"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel3)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(613, 465)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.TextBox3)
        Me.Panel3.Controls.Add(Me.Label5)
        Me.Panel3.Controls.Add(Me.TextBox2)
        Me.Panel3.Controls.Add(Me.Label4)
        Me.Panel3.Controls.Add(Me.TextBox1)
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Location = New System.Drawing.Point(17, 26)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(375, 115)
        Me.Panel3.TabIndex = 0
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(100, 55)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(196, 20)
        Me.TextBox3.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Aussengrenze"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(100, 29)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(196, 20)
        Me.TextBox2.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Wandline Polygon"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(100, 3)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(196, 20)
        Me.TextBox1.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Wandline"
        '
        'EKZMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.panTop)
        Me.Name = "EKZMain"
        Me.Size = New System.Drawing.Size(621, 591)
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tpReport.ResumeLayout(False)
        Me.tpReport.PerformLayout()
        Me.tabAusw.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        CType(Me.dgWindows, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numTol, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpWindows.ResumeLayout(False)
        Me.tpWindows.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.panWndData.ResumeLayout(False)
        Me.panWndData.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpReport As System.Windows.Forms.TabPage
    Friend WithEvents tpWindows As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cmdZuweisungLoe As System.Windows.Forms.Button
    Friend WithEvents cmdZuweisen As System.Windows.Forms.Button
    Friend WithEvents lblLiegInfo As System.Windows.Forms.Label
    Friend WithEvents lblGesInfo As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbAufbau As System.Windows.Forms.ComboBox
    Friend WithEvents txtBaujahr As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblSelectedInfo As System.Windows.Forms.Label
    Friend WithEvents lblVarInfo As System.Windows.Forms.Label
    Friend WithEvents panWndData As System.Windows.Forms.Panel
    Friend WithEvents cmdCheckCurrentLieg As System.Windows.Forms.Button
    Friend WithEvents txtLiegInfo As System.Windows.Forms.TextBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdRunCalc As System.Windows.Forms.Button
    Friend WithEvents chkIgnoreSomePlanErrors As System.Windows.Forms.CheckBox
    Friend WithEvents chkCurrentPlan As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents chkOnlyCheck As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents tabAusw As System.Windows.Forms.TabControl
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents dgWindows As ISH.ISH_DataGridView
    Friend WithEvents numTol As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDokument As System.Windows.Forms.LinkLabel
End Class
