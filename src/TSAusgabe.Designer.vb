Partial Class TSAusgabe
    Inherits System.Windows.Forms.UserControl

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()    
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TSAusgabe))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdErstellen = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cbObjekte = New System.Windows.Forms.ComboBox()
        Me.cbAbteilungen = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.prnDoc = New System.Drawing.Printing.PrintDocument()
        Me.prnDialog = New System.Windows.Forms.PrintPreviewDialog()
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cbNorm = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblPrintConfig = New System.Windows.Forms.Label()
        Me.datFilterTo = New System.Windows.Forms.DateTimePicker()
        Me.datFilterFrom = New System.Windows.Forms.DateTimePicker()
        Me.chkFilterChanges = New System.Windows.Forms.CheckBox()
        Me.cmdDruckerauswahl = New System.Windows.Forms.Button()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.picDel = New System.Windows.Forms.PictureBox()
        Me.picAdd = New System.Windows.Forms.PictureBox()
        Me.picEdit = New System.Windows.Forms.PictureBox()
        Me.optSchema = New System.Windows.Forms.RadioButton()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.chkExterne = New System.Windows.Forms.CheckBox()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.radDetailPlan = New System.Windows.Forms.RadioButton()
        Me.radDetailBestand = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dgObjekte = New TORTERIO.TORTERIO_DataGridView()
        Me.colLiegID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colObjID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colBez = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colCBVers = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.colFill = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.radGrobPlan = New System.Windows.Forms.RadioButton()
        Me.radGrobBestand = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbGVersion = New System.Windows.Forms.ComboBox()
        Me.lblDataInfo = New System.Windows.Forms.Label()
        Me.optSel = New System.Windows.Forms.RadioButton()
        Me.optGes = New System.Windows.Forms.RadioButton()
        Me.optObj = New System.Windows.Forms.RadioButton()
        Me.optLieg = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdPrinterSettings = New System.Windows.Forms.Button()
        Me.cmdQueryData = New System.Windows.Forms.Button()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.dlgPrinter = New System.Windows.Forms.PrintDialog()
        Me.DataGridViewComboBoxColumn1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewComboBoxColumn2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.hlp = New TORTERIO.BLL.TORTERIOHelpProvider()
        Me.Panel2.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        CType(Me.picDel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.dgObjekte, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdErstellen
        '
        Me.cmdErstellen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdErstellen, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cmdErstellen, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdErstellen.Location = New System.Drawing.Point(247, 338)
        Me.cmdErstellen.Name = "cmdErstellen"
        Me.hlp.SetShowHelp(Me.cmdErstellen, True)
        Me.cmdErstellen.Size = New System.Drawing.Size(66, 23)
        Me.cmdErstellen.TabIndex = 9
        Me.cmdErstellen.Text = "Drucken"
        Me.cmdErstellen.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdClose, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cmdClose, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdClose.Location = New System.Drawing.Point(589, 338)
        Me.cmdClose.Name = "cmdClose"
        Me.hlp.SetShowHelp(Me.cmdClose, True)
        Me.cmdClose.Size = New System.Drawing.Size(100, 23)
        Me.cmdClose.TabIndex = 11
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cbObjekte
        '
        Me.cbObjekte.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbObjekte.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbObjekte.FormattingEnabled = True
        Me.hlp.SetHelpKeyword(Me.cbObjekte, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cbObjekte, System.Windows.Forms.HelpNavigator.Topic)
        Me.cbObjekte.Items.AddRange(New Object() {"Liegenschaft", "Objekt", "ausgewählte Objekte"})
        Me.cbObjekte.Location = New System.Drawing.Point(161, 3)
        Me.cbObjekte.Name = "cbObjekte"
        Me.hlp.SetShowHelp(Me.cbObjekte, True)
        Me.cbObjekte.Size = New System.Drawing.Size(185, 21)
        Me.cbObjekte.TabIndex = 4
        '
        'cbAbteilungen
        '
        Me.cbAbteilungen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbAbteilungen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAbteilungen.FormattingEnabled = True
        Me.hlp.SetHelpKeyword(Me.cbAbteilungen, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cbAbteilungen, System.Windows.Forms.HelpNavigator.Topic)
        Me.cbAbteilungen.Location = New System.Drawing.Point(224, 60)
        Me.cbAbteilungen.Name = "cbAbteilungen"
        Me.hlp.SetShowHelp(Me.cbAbteilungen, True)
        Me.cbAbteilungen.Size = New System.Drawing.Size(465, 21)
        Me.cbAbteilungen.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Wählen Sie ein Objekt aus :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(158, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Wählen Sie eine Abteilung aus :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 117)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(0, 13)
        Me.Label3.TabIndex = 7
        '
        'prnDialog
        '
        Me.prnDialog.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.prnDialog.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.prnDialog.ClientSize = New System.Drawing.Size(400, 300)
        Me.prnDialog.Document = Me.prnDoc
        Me.prnDialog.Enabled = True
        Me.prnDialog.Icon = CType(resources.GetObject("prnDialog.Icon"), System.Drawing.Icon)
        Me.prnDialog.Name = "prnDialog"
        Me.prnDialog.Visible = False
        '
        'cmdPreview
        '
        Me.cmdPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdPreview, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cmdPreview, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdPreview.Location = New System.Drawing.Point(148, 338)
        Me.cmdPreview.Name = "cmdPreview"
        Me.hlp.SetShowHelp(Me.cmdPreview, True)
        Me.cmdPreview.Size = New System.Drawing.Size(93, 23)
        Me.cmdPreview.TabIndex = 8
        Me.cmdPreview.Text = "Vorschau"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel1.Location = New System.Drawing.Point(3, 330)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(696, 4)
        Me.Panel1.TabIndex = 9
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.cbNorm)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.lblPrintConfig)
        Me.Panel2.Controls.Add(Me.datFilterTo)
        Me.Panel2.Controls.Add(Me.datFilterFrom)
        Me.Panel2.Controls.Add(Me.chkFilterChanges)
        Me.Panel2.Controls.Add(Me.cmdDruckerauswahl)
        Me.Panel2.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel2.Controls.Add(Me.optSchema)
        Me.Panel2.Controls.Add(Me.cmdHelp)
        Me.Panel2.Controls.Add(Me.chkExterne)
        Me.Panel2.Controls.Add(Me.cmdEdit)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel3)
        Me.Panel2.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel2.Controls.Add(Me.lblDataInfo)
        Me.Panel2.Controls.Add(Me.optSel)
        Me.Panel2.Controls.Add(Me.optGes)
        Me.Panel2.Controls.Add(Me.optObj)
        Me.Panel2.Controls.Add(Me.optLieg)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.cmdPrinterSettings)
        Me.Panel2.Controls.Add(Me.cmdQueryData)
        Me.Panel2.Controls.Add(Me.cmdPreview)
        Me.Panel2.Controls.Add(Me.cmdClose)
        Me.Panel2.Controls.Add(Me.Panel1)
        Me.Panel2.Controls.Add(Me.cmdErstellen)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.cbAbteilungen)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.hlp.SetHelpKeyword(Me.Panel2, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.Panel2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.hlp.SetShowHelp(Me.Panel2, True)
        Me.Panel2.Size = New System.Drawing.Size(698, 363)
        Me.Panel2.TabIndex = 10
        '
        'cbNorm
        '
        Me.cbNorm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbNorm.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNorm.FormattingEnabled = True
        Me.cbNorm.Location = New System.Drawing.Point(224, 88)
        Me.cbNorm.Name = "cbNorm"
        Me.cbNorm.Size = New System.Drawing.Size(465, 21)
        Me.cbNorm.TabIndex = 25
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 89)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(139, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Wählen Sie eine Norm aus :"
        '
        'lblPrintConfig
        '
        Me.lblPrintConfig.AutoSize = True
        Me.lblPrintConfig.Location = New System.Drawing.Point(6, 306)
        Me.lblPrintConfig.Name = "lblPrintConfig"
        Me.lblPrintConfig.Size = New System.Drawing.Size(141, 13)
        Me.lblPrintConfig.TabIndex = 23
        Me.lblPrintConfig.Text = "Drucker/Papier/Ausrichtung"
        '
        'datFilterTo
        '
        Me.datFilterTo.Enabled = False
        Me.datFilterTo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.datFilterTo.Location = New System.Drawing.Point(256, 256)
        Me.datFilterTo.Name = "datFilterTo"
        Me.datFilterTo.Size = New System.Drawing.Size(102, 20)
        Me.datFilterTo.TabIndex = 22
        '
        'datFilterFrom
        '
        Me.datFilterFrom.Enabled = False
        Me.datFilterFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.datFilterFrom.Location = New System.Drawing.Point(148, 256)
        Me.datFilterFrom.Name = "datFilterFrom"
        Me.datFilterFrom.Size = New System.Drawing.Size(102, 20)
        Me.datFilterFrom.TabIndex = 22
        '
        'chkFilterChanges
        '
        Me.chkFilterChanges.AutoSize = True
        Me.chkFilterChanges.Location = New System.Drawing.Point(9, 259)
        Me.chkFilterChanges.Name = "chkFilterChanges"
        Me.chkFilterChanges.Size = New System.Drawing.Size(133, 17)
        Me.chkFilterChanges.TabIndex = 21
        Me.chkFilterChanges.Text = "auf Änderungen Filtern"
        Me.chkFilterChanges.UseVisualStyleBackColor = True
        '
        'cmdDruckerauswahl
        '
        Me.cmdDruckerauswahl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDruckerauswahl.Location = New System.Drawing.Point(319, 338)
        Me.cmdDruckerauswahl.Name = "cmdDruckerauswahl"
        Me.cmdDruckerauswahl.Size = New System.Drawing.Size(104, 23)
        Me.cmdDruckerauswahl.TabIndex = 20
        Me.cmdDruckerauswahl.Text = "Druckerauswahl"
        Me.cmdDruckerauswahl.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.picDel)
        Me.FlowLayoutPanel1.Controls.Add(Me.picAdd)
        Me.FlowLayoutPanel1.Controls.Add(Me.picEdit)
        Me.FlowLayoutPanel1.Controls.Add(Me.cbObjekte)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(274, 28)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(415, 28)
        Me.FlowLayoutPanel1.TabIndex = 19
        '
        'picDel
        '
        Me.picDel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picDel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picDel.Image = CType(resources.GetObject("picDel.Image"), System.Drawing.Image)
        Me.picDel.Location = New System.Drawing.Point(397, 6)
        Me.picDel.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.picDel.Name = "picDel"
        Me.picDel.Size = New System.Drawing.Size(15, 18)
        Me.picDel.TabIndex = 7
        Me.picDel.TabStop = False
        Me.picDel.Visible = False
        '
        'picAdd
        '
        Me.picAdd.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picAdd.Image = CType(resources.GetObject("picAdd.Image"), System.Drawing.Image)
        Me.picAdd.Location = New System.Drawing.Point(376, 5)
        Me.picAdd.Name = "picAdd"
        Me.picAdd.Size = New System.Drawing.Size(15, 16)
        Me.picAdd.TabIndex = 5
        Me.picAdd.TabStop = False
        Me.picAdd.Visible = False
        '
        'picEdit
        '
        Me.picEdit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picEdit.Image = CType(resources.GetObject("picEdit.Image"), System.Drawing.Image)
        Me.picEdit.Location = New System.Drawing.Point(352, 4)
        Me.picEdit.Name = "picEdit"
        Me.picEdit.Size = New System.Drawing.Size(18, 18)
        Me.picEdit.TabIndex = 6
        Me.picEdit.TabStop = False
        Me.picEdit.Visible = False
        '
        'optSchema
        '
        Me.optSchema.AutoSize = True
        Me.optSchema.Location = New System.Drawing.Point(113, 2)
        Me.optSchema.Name = "optSchema"
        Me.optSchema.Size = New System.Drawing.Size(64, 17)
        Me.optSchema.TabIndex = 17
        Me.optSchema.TabStop = True
        Me.optSchema.Text = "Schema"
        Me.optSchema.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.Location = New System.Drawing.Point(655, -1)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(31, 23)
        Me.cmdHelp.TabIndex = 12
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkExterne
        '
        Me.chkExterne.AutoSize = True
        Me.hlp.SetHelpKeyword(Me.chkExterne, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.chkExterne, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkExterne.Location = New System.Drawing.Point(9, 282)
        Me.chkExterne.Name = "chkExterne"
        Me.hlp.SetShowHelp(Me.chkExterne, True)
        Me.chkExterne.Size = New System.Drawing.Size(110, 17)
        Me.chkExterne.TabIndex = 16
        Me.chkExterne.Text = "Externe Personen"
        Me.chkExterne.UseVisualStyleBackColor = True
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdEdit, "tuernachtraeglichenbearbeiten")
        Me.hlp.SetHelpNavigator(Me.cmdEdit, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdEdit.Location = New System.Drawing.Point(514, 338)
        Me.cmdEdit.Name = "cmdEdit"
        Me.hlp.SetShowHelp(Me.cmdEdit, True)
        Me.cmdEdit.Size = New System.Drawing.Size(69, 23)
        Me.cmdEdit.TabIndex = 10
        Me.cmdEdit.Text = "Bearbeiten"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 240.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 375.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.radDetailPlan, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.radDetailBestand, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label7, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.dgObjekte, 0, 1)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(7, 149)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(686, 103)
        Me.TableLayoutPanel3.TabIndex = 14
        '
        'radDetailPlan
        '
        Me.radDetailPlan.AutoSize = True
        Me.hlp.SetHelpKeyword(Me.radDetailPlan, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.radDetailPlan, System.Windows.Forms.HelpNavigator.Topic)
        Me.radDetailPlan.Location = New System.Drawing.Point(314, 3)
        Me.radDetailPlan.Name = "radDetailPlan"
        Me.hlp.SetShowHelp(Me.radDetailPlan, True)
        Me.radDetailPlan.Size = New System.Drawing.Size(104, 17)
        Me.radDetailPlan.TabIndex = 1
        Me.radDetailPlan.Text = "Projektversionen"
        Me.radDetailPlan.UseVisualStyleBackColor = True
        '
        'radDetailBestand
        '
        Me.radDetailBestand.AutoSize = True
        Me.radDetailBestand.Checked = True
        Me.hlp.SetHelpKeyword(Me.radDetailBestand, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.radDetailBestand, System.Windows.Forms.HelpNavigator.Topic)
        Me.radDetailBestand.Location = New System.Drawing.Point(243, 3)
        Me.radDetailBestand.Name = "radDetailBestand"
        Me.hlp.SetShowHelp(Me.radDetailBestand, True)
        Me.radDetailBestand.Size = New System.Drawing.Size(64, 17)
        Me.radDetailBestand.TabIndex = 0
        Me.radDetailBestand.TabStop = True
        Me.radDetailBestand.Text = "Bestand"
        Me.radDetailBestand.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 3)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(218, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Wählen Sie eine Detailbelegungsversion aus"
        '
        'dgObjekte
        '
        Me.dgObjekte.AllowUserToAddRows = False
        Me.dgObjekte.AllowUserToDeleteRows = False
        Me.dgObjekte.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.dgObjekte.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgObjekte.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgObjekte.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.dgObjekte.BackgroundColor = System.Drawing.Color.White
        Me.dgObjekte.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgObjekte.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgObjekte.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgObjekte.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colLiegID, Me.colObjID, Me.colBez, Me.colCBVers, Me.colFill})
        Me.TableLayoutPanel3.SetColumnSpan(Me.dgObjekte, 3)
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Khaki
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgObjekte.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgObjekte.EnableHeadersVisualStyles = False
        Me.hlp.SetHelpKeyword(Me.dgObjekte, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.dgObjekte, System.Windows.Forms.HelpNavigator.Topic)
        Me.dgObjekte.Location = New System.Drawing.Point(3, 28)
        Me.dgObjekte.MultiSelect = False
        Me.dgObjekte.Name = "dgObjekte"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgObjekte.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgObjekte.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.hlp.SetShowHelp(Me.dgObjekte, True)
        Me.dgObjekte.Size = New System.Drawing.Size(680, 72)
        Me.dgObjekte.TabIndex = 2
        Me.dgObjekte.Visible = False
        '
        'colLiegID
        '
        Me.colLiegID.DataPropertyName = "liegid"
        Me.colLiegID.HeaderText = "LiegID"
        Me.colLiegID.Name = "colLiegID"
        Me.colLiegID.ReadOnly = True
        Me.colLiegID.Width = 63
        '
        'colObjID
        '
        Me.colObjID.DataPropertyName = "objid"
        Me.colObjID.HeaderText = "ObjektID"
        Me.colObjID.Name = "colObjID"
        Me.colObjID.ReadOnly = True
        Me.colObjID.Width = 74
        '
        'colBez
        '
        Me.colBez.DataPropertyName = "bez"
        Me.colBez.HeaderText = "Bezeichnung"
        Me.colBez.Name = "colBez"
        Me.colBez.ReadOnly = True
        Me.colBez.Width = 94
        '
        'colCBVers
        '
        Me.colCBVers.DataPropertyName = "ID"
        Me.colCBVers.HeaderText = "Version"
        Me.colCBVers.Name = "colCBVers"
        Me.colCBVers.Width = 48
        '
        'colFill
        '
        Me.colFill.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFill.HeaderText = ""
        Me.colFill.Name = "colFill"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 240.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 71.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 114.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.radGrobPlan, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.radGrobBestand, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Label5, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.cbGVersion, 3, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 117)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(687, 26)
        Me.TableLayoutPanel1.TabIndex = 13
        '
        'radGrobPlan
        '
        Me.radGrobPlan.AutoSize = True
        Me.hlp.SetHelpKeyword(Me.radGrobPlan, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.radGrobPlan, System.Windows.Forms.HelpNavigator.Topic)
        Me.radGrobPlan.Location = New System.Drawing.Point(314, 3)
        Me.radGrobPlan.Name = "radGrobPlan"
        Me.hlp.SetShowHelp(Me.radGrobPlan, True)
        Me.radGrobPlan.Size = New System.Drawing.Size(104, 17)
        Me.radGrobPlan.TabIndex = 1
        Me.radGrobPlan.Text = "Projektversionen"
        Me.radGrobPlan.UseVisualStyleBackColor = True
        '
        'radGrobBestand
        '
        Me.radGrobBestand.AutoSize = True
        Me.radGrobBestand.Checked = True
        Me.hlp.SetHelpKeyword(Me.radGrobBestand, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.radGrobBestand, System.Windows.Forms.HelpNavigator.Topic)
        Me.radGrobBestand.Location = New System.Drawing.Point(243, 3)
        Me.radGrobBestand.Name = "radGrobBestand"
        Me.hlp.SetShowHelp(Me.radGrobBestand, True)
        Me.radGrobBestand.Size = New System.Drawing.Size(64, 17)
        Me.radGrobBestand.TabIndex = 0
        Me.radGrobBestand.TabStop = True
        Me.radGrobBestand.Text = "Bestand"
        Me.radGrobBestand.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(220, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Wählen Sie eine Grobbelegungsversion aus :"
        '
        'cbGVersion
        '
        Me.cbGVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbGVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGVersion.FormattingEnabled = True
        Me.hlp.SetHelpKeyword(Me.cbGVersion, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cbGVersion, System.Windows.Forms.HelpNavigator.Topic)
        Me.cbGVersion.Location = New System.Drawing.Point(428, 3)
        Me.cbGVersion.Name = "cbGVersion"
        Me.hlp.SetShowHelp(Me.cbGVersion, True)
        Me.cbGVersion.Size = New System.Drawing.Size(256, 21)
        Me.cbGVersion.TabIndex = 2
        Me.cbGVersion.Visible = False
        '
        'lblDataInfo
        '
        Me.lblDataInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDataInfo.Location = New System.Drawing.Point(364, 258)
        Me.lblDataInfo.Name = "lblDataInfo"
        Me.lblDataInfo.Size = New System.Drawing.Size(325, 42)
        Me.lblDataInfo.TabIndex = 11
        Me.lblDataInfo.Text = "Label5"
        Me.lblDataInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'optSel
        '
        Me.optSel.AutoSize = True
        Me.optSel.Location = New System.Drawing.Point(183, 2)
        Me.optSel.Name = "optSel"
        Me.optSel.Size = New System.Drawing.Size(112, 17)
        Me.optSel.TabIndex = 0
        Me.optSel.TabStop = True
        Me.optSel.Text = "Selektierte Räume"
        Me.optSel.UseVisualStyleBackColor = True
        '
        'optGes
        '
        Me.optGes.AutoSize = True
        Me.optGes.Location = New System.Drawing.Point(455, 2)
        Me.optGes.Name = "optGes"
        Me.optGes.Size = New System.Drawing.Size(72, 17)
        Me.optGes.TabIndex = 3
        Me.optGes.TabStop = True
        Me.optGes.Text = "Geschoss"
        Me.optGes.UseVisualStyleBackColor = True
        '
        'optObj
        '
        Me.optObj.AutoSize = True
        Me.optObj.Location = New System.Drawing.Point(393, 2)
        Me.optObj.Name = "optObj"
        Me.optObj.Size = New System.Drawing.Size(56, 17)
        Me.optObj.TabIndex = 2
        Me.optObj.TabStop = True
        Me.optObj.Text = "Objekt"
        Me.optObj.UseVisualStyleBackColor = True
        '
        'optLieg
        '
        Me.optLieg.AutoSize = True
        Me.optLieg.Location = New System.Drawing.Point(301, 2)
        Me.optLieg.Name = "optLieg"
        Me.optLieg.Size = New System.Drawing.Size(86, 17)
        Me.optLieg.TabIndex = 1
        Me.optLieg.TabStop = True
        Me.optLieg.Text = "Liegenschaft"
        Me.optLieg.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Selektion :"
        '
        'cmdPrinterSettings
        '
        Me.cmdPrinterSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdPrinterSettings, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cmdPrinterSettings, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdPrinterSettings.Location = New System.Drawing.Point(6, 338)
        Me.cmdPrinterSettings.Name = "cmdPrinterSettings"
        Me.hlp.SetShowHelp(Me.cmdPrinterSettings, True)
        Me.cmdPrinterSettings.Size = New System.Drawing.Size(136, 23)
        Me.cmdPrinterSettings.TabIndex = 7
        Me.cmdPrinterSettings.Text = "Druckeinstellungen"
        Me.cmdPrinterSettings.UseVisualStyleBackColor = True
        '
        'cmdQueryData
        '
        Me.cmdQueryData.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdQueryData, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cmdQueryData, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdQueryData.Location = New System.Drawing.Point(575, 302)
        Me.cmdQueryData.Name = "cmdQueryData"
        Me.hlp.SetShowHelp(Me.cmdQueryData, True)
        Me.cmdQueryData.Size = New System.Drawing.Size(114, 23)
        Me.cmdQueryData.TabIndex = 6
        Me.cmdQueryData.Text = "Daten abfragen..."
        Me.cmdQueryData.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 59.5122!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.4878!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 121.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.RadioButton3, 2, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(81, 3)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(104, 17)
        Me.RadioButton3.TabIndex = 1
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "Projektversionen"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(50, 3)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(25, 17)
        Me.RadioButton4.TabIndex = 0
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "Bestand"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'dlgPrinter
        '
        Me.dlgPrinter.UseEXDialog = True
        '
        'DataGridViewComboBoxColumn1
        '
        Me.DataGridViewComboBoxColumn1.DataPropertyName = "DID"
        Me.DataGridViewComboBoxColumn1.HeaderText = "Version"
        Me.DataGridViewComboBoxColumn1.Name = "DataGridViewComboBoxColumn1"
        Me.DataGridViewComboBoxColumn1.Width = 48
        '
        'DataGridViewComboBoxColumn2
        '
        Me.DataGridViewComboBoxColumn2.DataPropertyName = "ID"
        Me.DataGridViewComboBoxColumn2.HeaderText = "Column1"
        Me.DataGridViewComboBoxColumn2.Name = "DataGridViewComboBoxColumn2"
        Me.DataGridViewComboBoxColumn2.Width = 54
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "liegid"
        Me.DataGridViewTextBoxColumn1.HeaderText = "LiegID"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 63
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "objid"
        Me.DataGridViewTextBoxColumn2.HeaderText = "ObjektID"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 74
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Bezeichnung"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 94
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn4.HeaderText = ""
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'TSAusgabe
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Panel2)
        Me.MinimumSize = New System.Drawing.Size(577, 267)
        Me.Name = "TSAusgabe"
        Me.Size = New System.Drawing.Size(698, 363)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        CType(Me.picDel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAdd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.dgObjekte, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
