Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EKZMain_old
    Inherits ISH.PlugInLib.AbstractPlugInUC

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EKZMain_old))
        Me.toolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmnuFilter = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpLike = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuAllCells = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.errPro = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.panTop = New System.Windows.Forms.Panel()
        Me.hlp = New ISH.BLL.ISHHelpProvider()
        Me.panMain = New System.Windows.Forms.Panel()
        Me.cmdDel = New System.Windows.Forms.Button()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.lstObjects = New System.Windows.Forms.ListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbObjekt = New System.Windows.Forms.ComboBox()
        Me.cbLiegenschaft = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmnuSelect = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuInvert = New System.Windows.Forms.ToolStripMenuItem()
        Me.chkInfo = New System.Windows.Forms.CheckBox()
        Me.lstInfo = New ISH.ISH_ListView()
        Me.colMsg = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colSource = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colException = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.cmnuFilter.SuspendLayout()
        CType(Me.errPro, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuSelect.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolTipMain
        '
        Me.toolTipMain.AutoPopDelay = 5000
        Me.toolTipMain.InitialDelay = 300
        Me.toolTipMain.ReshowDelay = 100
        Me.toolTipMain.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.toolTipMain.ToolTipTitle = "KG Info"
        '
        'cmnuFilter
        '
        Me.cmnuFilter.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpLike, Me.ToolStripSeparator4, Me.mnuAllCells})
        Me.cmnuFilter.Name = "cmnuFilter"
        Me.cmnuFilter.Size = New System.Drawing.Size(213, 54)
        '
        'mnuOpLike
        '
        Me.mnuOpLike.Checked = True
        Me.mnuOpLike.CheckOnClick = True
        Me.mnuOpLike.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuOpLike.Name = "mnuOpLike"
        Me.mnuOpLike.Size = New System.Drawing.Size(212, 22)
        Me.mnuOpLike.Text = "Teil des Feldes vergleichen"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(209, 6)
        '
        'mnuAllCells
        '
        Me.mnuAllCells.Checked = True
        Me.mnuAllCells.CheckOnClick = True
        Me.mnuAllCells.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuAllCells.Name = "mnuAllCells"
        Me.mnuAllCells.Size = New System.Drawing.Size(212, 22)
        Me.mnuAllCells.Text = "Alle Felder"
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.HeaderText = "Web Link"
        Me.DataGridViewImageColumn1.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Stretch
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.ReadOnly = True
        '
        'errPro
        '
        Me.errPro.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.errPro.ContainerControl = Me
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Magenta
        Me.ImageList1.Images.SetKeyName(0, "Filter2HS.BMP")
        Me.ImageList1.Images.SetKeyName(1, "Filter2HS.png")
        Me.ImageList1.Images.SetKeyName(2, "Filter2.bmp")
        Me.ImageList1.Images.SetKeyName(3, "Refresh.bmp")
        '
        'panTop
        '
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(768, 60)
        Me.panTop.TabIndex = 7
        '
        'panMain
        '
        Me.panMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panMain.BackColor = System.Drawing.Color.Transparent
        Me.panMain.Location = New System.Drawing.Point(7, 106)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(754, 262)
        Me.panMain.TabIndex = 6
        '
        'cmdDel
        '
        Me.cmdDel.Enabled = False
        Me.cmdDel.Location = New System.Drawing.Point(310, 61)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.Size = New System.Drawing.Size(104, 23)
        Me.cmdDel.TabIndex = 7
        Me.cmdDel.Text = "Eintrag löschen"
        Me.cmdDel.UseVisualStyleBackColor = True
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(310, 30)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(104, 21)
        Me.cmdAdd.TabIndex = 6
        Me.cmdAdd.Text = "Hinzufügen"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'lstObjects
        '
        Me.lstObjects.FormattingEnabled = True
        Me.lstObjects.Location = New System.Drawing.Point(12, 61)
        Me.lstObjects.Name = "lstObjects"
        Me.lstObjects.Size = New System.Drawing.Size(291, 56)
        Me.lstObjects.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Objekt"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Liegenschaft"
        '
        'cbObjekt
        '
        Me.cbObjekt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbObjekt.FormattingEnabled = True
        Me.cbObjekt.Location = New System.Drawing.Point(120, 30)
        Me.cbObjekt.Name = "cbObjekt"
        Me.cbObjekt.Size = New System.Drawing.Size(183, 21)
        Me.cbObjekt.TabIndex = 3
        '
        'cbLiegenschaft
        '
        Me.cbLiegenschaft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLiegenschaft.FormattingEnabled = True
        Me.cbLiegenschaft.Location = New System.Drawing.Point(120, 3)
        Me.cbLiegenschaft.Name = "cbLiegenschaft"
        Me.cbLiegenschaft.Size = New System.Drawing.Size(294, 21)
        Me.cbLiegenschaft.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(310, 133)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Bericht starten"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'cmnuSelect
        '
        Me.cmnuSelect.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSelectAll, Me.mnuDeselectAll, Me.mnuInvert})
        Me.cmnuSelect.Name = "cmnu"
        Me.cmnuSelect.Size = New System.Drawing.Size(177, 70)
        '
        'mnuSelectAll
        '
        Me.mnuSelectAll.Name = "mnuSelectAll"
        Me.mnuSelectAll.Size = New System.Drawing.Size(176, 22)
        Me.mnuSelectAll.Text = "Alle wählen"
        '
        'mnuDeselectAll
        '
        Me.mnuDeselectAll.Name = "mnuDeselectAll"
        Me.mnuDeselectAll.Size = New System.Drawing.Size(176, 22)
        Me.mnuDeselectAll.Text = "keine wählen"
        '
        'mnuInvert
        '
        Me.mnuInvert.Name = "mnuInvert"
        Me.mnuInvert.Size = New System.Drawing.Size(176, 22)
        Me.mnuInvert.Text = "Auswahl umkehren"
        '
        'chkInfo
        '
        Me.chkInfo.AutoSize = True
        Me.chkInfo.Checked = True
        Me.chkInfo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkInfo.Location = New System.Drawing.Point(12, 137)
        Me.chkInfo.Name = "chkInfo"
        Me.chkInfo.Size = New System.Drawing.Size(142, 17)
        Me.chkInfo.TabIndex = 8
        Me.chkInfo.Text = "Informationen anzeigen?"
        Me.chkInfo.UseVisualStyleBackColor = True
        '
        'lstInfo
        '
        Me.lstInfo.BackColor = System.Drawing.Color.White
        Me.lstInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstInfo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colMsg, Me.colSource, Me.colException})
        Me.lstInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstInfo.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.lstInfo.ForeColor = ISH.ISH_Theming.Theming.CurrentTheme.TextColor
        Me.lstInfo.HideSelection = False
        Me.lstInfo.Location = New System.Drawing.Point(0, 0)
        Me.lstInfo.Name = "lstInfo"
        Me.lstInfo.Size = New System.Drawing.Size(768, 391)
        Me.lstInfo.TabIndex = 9
        Me.lstInfo.UseCompatibleStateImageBehavior = False
        Me.lstInfo.View = System.Windows.Forms.View.Details
        '
        'colMsg
        '
        Me.colMsg.Text = "Meldung"
        Me.colMsg.Width = 355
        '
        'colSource
        '
        Me.colSource.Text = "Quelle"
        Me.colSource.Width = 167
        '
        'colException
        '
        Me.colException.Text = "Ausnahme"
        Me.colException.Width = 232
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 60)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.chkInfo)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdDel)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbLiegenschaft)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdAdd)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cbObjekt)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstObjects)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstInfo)
        Me.SplitContainer1.Size = New System.Drawing.Size(768, 565)
        Me.SplitContainer1.SplitterDistance = 170
        Me.SplitContainer1.TabIndex = 10
        '
        'EKZMain_old
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.panMain)
        Me.MinimumSize = New System.Drawing.Size(500, 400)
        Me.Name = "EKZMain_old"
        Me.Size = New System.Drawing.Size(768, 625)
        Me.cmnuFilter.ResumeLayout(False)
        CType(Me.errPro, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuSelect.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents toolTipMain As System.Windows.Forms.ToolTip
    Friend WithEvents errPro As System.Windows.Forms.ErrorProvider
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents cmnuFilter As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOpLike As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAllCells As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents cmnuSelect As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInvert As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As Button
    Friend WithEvents cbLiegenschaft As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents cbObjekt As ComboBox
    Friend WithEvents cmdAdd As Button
    Friend WithEvents lstObjects As ListBox
    Friend WithEvents cmdDel As Button
    Friend WithEvents chkInfo As CheckBox
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents colMsg As ColumnHeader
    Friend WithEvents colSource As ColumnHeader
    Friend WithEvents colException As ColumnHeader
    Friend WithEvents hlp As ISH.BLL.ISHHelpProvider
    Friend WithEvents lstInfo As ISH.ISH_ListView
End Class
