<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class TSMain
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TSMain))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdEdit = New System.Windows.Forms.Button()
        Me.Plmain = New System.Windows.Forms.Panel()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpSchema = New System.Windows.Forms.TabPage()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbAusgabetext = New System.Windows.Forms.Label()
        Me.txtElemName = New System.Windows.Forms.TextBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdPrint = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.lstDoc = New TORTERIO.TORTERIO_ListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colDescription = New System.Windows.Forms.ColumnHeader()
        Me.colDatum = New System.Windows.Forms.ColumnHeader()
        Me.colVersion = New System.Windows.Forms.ColumnHeader()
        Me.cms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuCopyTuerschild = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuLiegZuweisung = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdRes = New System.Windows.Forms.Button()
        Me.tpRaumBez = New System.Windows.Forms.TabPage()
        Me.lookupBez5 = New TORTERIO.BLL.ComboLookupValuePlusEdit()
        Me.lookupBez4 = New TORTERIO.BLL.ComboLookupValuePlusEdit()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbRoomColor = New System.Windows.Forms.ComboBox()
        Me.txtRBez2 = New System.Windows.Forms.TextBox()
        Me.txtRBez = New System.Windows.Forms.TextBox()
        Me.lblRaumbez = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdRBezClear = New System.Windows.Forms.Button()
        Me.cmdRBezSave = New System.Windows.Forms.Button()
        Me.tabDokumente = New System.Windows.Forms.TabPage()
        Me.dgDokumente = New TORTERIO.TORTERIO_DataGridView()
        Me.cmsDokumente = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuDokAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuDokDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.hlp = New TORTERIO.BLL.TORTERIOHelpProvider()
        Me.Plmain.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tpSchema.SuspendLayout()
        Me.cms.SuspendLayout()
        Me.tpRaumBez.SuspendLayout()
        Me.tabDokumente.SuspendLayout()
        CType(Me.dgDokumente, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsDokumente.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdEdit
        '
        Me.cmdEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEdit.Enabled = False
        Me.hlp.SetHelpKeyword(Me.cmdEdit, "tuerschemaedit")
        Me.hlp.SetHelpNavigator(Me.cmdEdit, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdEdit.Location = New System.Drawing.Point(672, 33)
        Me.cmdEdit.Name = "cmdEdit"
        Me.hlp.SetShowHelp(Me.cmdEdit, True)
        Me.cmdEdit.Size = New System.Drawing.Size(149, 23)
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "Schema bearbeiten"
        Me.cmdEdit.UseVisualStyleBackColor = True
        '
        'Plmain
        '
        Me.Plmain.BackColor = System.Drawing.SystemColors.Window
        Me.Plmain.Controls.Add(Me.panTop)
        Me.Plmain.Controls.Add(Me.Panel6)
        Me.Plmain.Controls.Add(Me.TabControl1)
        Me.Plmain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Plmain.Location = New System.Drawing.Point(0, 0)
        Me.Plmain.Name = "Plmain"
        Me.Plmain.Size = New System.Drawing.Size(855, 858)
        Me.Plmain.TabIndex = 11
        '
        'panTop
        '
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(855, 60)
        Me.panTop.TabIndex = 144
        '
        'Panel6
        '
        Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel6.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel6.Location = New System.Drawing.Point(3, 823)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(851, 4)
        Me.Panel6.TabIndex = 138
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tpSchema)
        Me.TabControl1.Controls.Add(Me.tpRaumBez)
        Me.TabControl1.Controls.Add(Me.tabDokumente)
        Me.TabControl1.Location = New System.Drawing.Point(3, 66)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(849, 751)
        Me.TabControl1.TabIndex = 145
        '
        'tpSchema
        '
        Me.tpSchema.Controls.Add(Me.cmdSave)
        Me.tpSchema.Controls.Add(Me.Label1)
        Me.tpSchema.Controls.Add(Me.cmdEdit)
        Me.tpSchema.Controls.Add(Me.lbAusgabetext)
        Me.tpSchema.Controls.Add(Me.txtElemName)
        Me.tpSchema.Controls.Add(Me.cmdAdd)
        Me.tpSchema.Controls.Add(Me.cmdPrint)
        Me.tpSchema.Controls.Add(Me.cmdDelete)
        Me.tpSchema.Controls.Add(Me.lstDoc)
        Me.tpSchema.Controls.Add(Me.cmdRes)
        Me.tpSchema.Location = New System.Drawing.Point(4, 22)
        Me.tpSchema.Name = "tpSchema"
        Me.tpSchema.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSchema.Size = New System.Drawing.Size(841, 725)
        Me.tpSchema.TabIndex = 0
        Me.tpSchema.Text = "Schemas"
        Me.tpSchema.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpNavigator(Me.cmdSave, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSave.Location = New System.Drawing.Point(672, 61)
        Me.cmdSave.Name = "cmdSave"
        Me.hlp.SetShowHelp(Me.cmdSave, True)
        Me.cmdSave.Size = New System.Drawing.Size(149, 23)
        Me.cmdSave.TabIndex = 3
        Me.cmdSave.Text = "Schemata speichern"
        Me.cmdSave.UseVisualStyleBackColor = True
        Me.cmdSave.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 13)
        Me.Label1.TabIndex = 143
        Me.Label1.Text = "Schema Name:"
        '
        'lbAusgabetext
        '
        Me.lbAusgabetext.AutoSize = True
        Me.lbAusgabetext.Location = New System.Drawing.Point(464, 248)
        Me.lbAusgabetext.Name = "lbAusgabetext"
        Me.lbAusgabetext.Size = New System.Drawing.Size(0, 13)
        Me.lbAusgabetext.TabIndex = 142
        '
        'txtElemName
        '
        Me.txtElemName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.txtElemName, "tuerschemaadd")
        Me.hlp.SetHelpNavigator(Me.txtElemName, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtElemName.Location = New System.Drawing.Point(93, 6)
        Me.txtElemName.Name = "txtElemName"
        Me.hlp.SetShowHelp(Me.txtElemName, True)
        Me.txtElemName.Size = New System.Drawing.Size(573, 20)
        Me.txtElemName.TabIndex = 0
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Enabled = False
        Me.hlp.SetHelpKeyword(Me.cmdAdd, "tuerschemaadd")
        Me.hlp.SetHelpNavigator(Me.cmdAdd, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdAdd.Location = New System.Drawing.Point(672, 4)
        Me.cmdAdd.Name = "cmdAdd"
        Me.hlp.SetShowHelp(Me.cmdAdd, True)
        Me.cmdAdd.Size = New System.Drawing.Size(149, 23)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "Schema hinzufügen"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdPrint
        '
        Me.cmdPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPrint.Enabled = False
        Me.hlp.SetHelpKeyword(Me.cmdPrint, "tuerdrucken")
        Me.hlp.SetHelpNavigator(Me.cmdPrint, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdPrint.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.cmdPrint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdPrint.Location = New System.Drawing.Point(672, 114)
        Me.cmdPrint.Name = "cmdPrint"
        Me.hlp.SetShowHelp(Me.cmdPrint, True)
        Me.cmdPrint.Size = New System.Drawing.Size(149, 23)
        Me.cmdPrint.TabIndex = 4
        Me.cmdPrint.Text = "Drucken"
        Me.cmdPrint.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Enabled = False
        Me.hlp.SetHelpKeyword(Me.cmdDelete, "tuerschemadel")
        Me.hlp.SetHelpNavigator(Me.cmdDelete, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdDelete.Image = CType(resources.GetObject("cmdDelete.Image"), System.Drawing.Image)
        Me.cmdDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDelete.Location = New System.Drawing.Point(672, 166)
        Me.cmdDelete.Name = "cmdDelete"
        Me.hlp.SetShowHelp(Me.cmdDelete, True)
        Me.cmdDelete.Size = New System.Drawing.Size(149, 23)
        Me.cmdDelete.TabIndex = 5
        Me.cmdDelete.Text = "Schema löschen"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'lstDoc
        '
        Me.lstDoc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstDoc.BackColor = System.Drawing.Color.White
        Me.lstDoc.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstDoc.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription, Me.colDatum, Me.colVersion})
        Me.lstDoc.ContextMenuStrip = Me.cms
        Me.lstDoc.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.lstDoc.ForeColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.TextColor
        Me.lstDoc.FullRowSelect = True
        Me.hlp.SetHelpKeyword(Me.lstDoc, "tuerbeschreibung")
        Me.hlp.SetHelpNavigator(Me.lstDoc, System.Windows.Forms.HelpNavigator.Topic)
        Me.lstDoc.HideSelection = False
        Me.lstDoc.Location = New System.Drawing.Point(10, 32)
        Me.lstDoc.MultiSelect = False
        Me.lstDoc.Name = "lstDoc"
        Me.hlp.SetShowHelp(Me.lstDoc, True)
        Me.lstDoc.Size = New System.Drawing.Size(656, 387)
        Me.lstDoc.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstDoc.TabIndex = 7
        Me.lstDoc.UseCompatibleStateImageBehavior = False
        Me.lstDoc.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 150
        '
        'colDescription
        '
        Me.colDescription.Text = "Beschreibung"
        Me.colDescription.Width = 236
        '
        'colDatum
        '
        Me.colDatum.Text = "Datum"
        Me.colDatum.Width = 101
        '
        'colVersion
        '
        Me.colVersion.Text = "Version"
        Me.colVersion.Width = 86
        '
        'cms
        '
        Me.cms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuCopyTuerschild, Me.cmnuLiegZuweisung})
        Me.cms.Name = "cms"
        Me.cms.Size = New System.Drawing.Size(203, 48)
        '
        'cmnuCopyTuerschild
        '
        Me.cmnuCopyTuerschild.Image = CType(resources.GetObject("cmnuCopyTuerschild.Image"), System.Drawing.Image)
        Me.cmnuCopyTuerschild.Name = "cmnuCopyTuerschild"
        Me.cmnuCopyTuerschild.Size = New System.Drawing.Size(202, 22)
        Me.cmnuCopyTuerschild.Text = "Türschild kopieren"
        '
        'cmnuLiegZuweisung
        '
        Me.cmnuLiegZuweisung.Image = CType(resources.GetObject("cmnuLiegZuweisung.Image"), System.Drawing.Image)
        Me.cmnuLiegZuweisung.Name = "cmnuLiegZuweisung"
        Me.cmnuLiegZuweisung.Size = New System.Drawing.Size(202, 22)
        Me.cmnuLiegZuweisung.Text = "Liegenschaftszuweisung"
        '
        'cmdRes
        '
        Me.cmdRes.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdRes, "tuerschemapic")
        Me.hlp.SetHelpNavigator(Me.cmdRes, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdRes.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRes.Location = New System.Drawing.Point(672, 195)
        Me.cmdRes.Name = "cmdRes"
        Me.hlp.SetShowHelp(Me.cmdRes, True)
        Me.cmdRes.Size = New System.Drawing.Size(149, 23)
        Me.cmdRes.TabIndex = 6
        Me.cmdRes.Text = "Eingebettete Bilder"
        Me.cmdRes.UseVisualStyleBackColor = True
        '
        'tpRaumBez
        '
        Me.tpRaumBez.Controls.Add(Me.lookupBez5)
        Me.tpRaumBez.Controls.Add(Me.lookupBez4)
        Me.tpRaumBez.Controls.Add(Me.Label6)
        Me.tpRaumBez.Controls.Add(Me.Label5)
        Me.tpRaumBez.Controls.Add(Me.cmbRoomColor)
        Me.tpRaumBez.Controls.Add(Me.txtRBez2)
        Me.tpRaumBez.Controls.Add(Me.txtRBez)
        Me.tpRaumBez.Controls.Add(Me.lblRaumbez)
        Me.tpRaumBez.Controls.Add(Me.Label3)
        Me.tpRaumBez.Controls.Add(Me.Label4)
        Me.tpRaumBez.Controls.Add(Me.Label2)
        Me.tpRaumBez.Controls.Add(Me.cmdRBezClear)
        Me.tpRaumBez.Controls.Add(Me.cmdRBezSave)
        Me.tpRaumBez.Location = New System.Drawing.Point(4, 22)
        Me.tpRaumBez.Name = "tpRaumBez"
        Me.tpRaumBez.Padding = New System.Windows.Forms.Padding(3)
        Me.tpRaumBez.Size = New System.Drawing.Size(841, 685)
        Me.tpRaumBez.TabIndex = 1
        Me.tpRaumBez.Text = "Raumbezeichnungen"
        Me.tpRaumBez.UseVisualStyleBackColor = True
        '
        'lookupBez5
        '
        Me.lookupBez5.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lookupBez5.Bereich = "TSNR"
        Me.lookupBez5.ds = Nothing
        Me.lookupBez5.Location = New System.Drawing.Point(19, 325)
        Me.lookupBez5.LookupName = "RBEZ5"
        Me.lookupBez5.Name = "lookupBez5"
        Me.lookupBez5.SelectedValue = ""
        Me.lookupBez5.Size = New System.Drawing.Size(801, 24)
        Me.lookupBez5.Subbereich = "RBEZ5"
        Me.lookupBez5.TabIndex = 9
        '
        'lookupBez4
        '
        Me.lookupBez4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.lookupBez4.Bereich = "TSNR"
        Me.lookupBez4.ds = Nothing
        Me.lookupBez4.Location = New System.Drawing.Point(19, 282)
        Me.lookupBez4.LookupName = "RBEZ4"
        Me.lookupBez4.Name = "lookupBez4"
        Me.lookupBez4.SelectedValue = ""
        Me.lookupBez4.Size = New System.Drawing.Size(801, 24)
        Me.lookupBez4.Subbereich = "RBEZ4"
        Me.lookupBez4.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(16, 309)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Bezeichnung 5"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(16, 266)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 13)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Bezeichnung 4"
        '
        'cmbRoomColor
        '
        Me.cmbRoomColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRoomColor.FormattingEnabled = True
        Me.cmbRoomColor.Location = New System.Drawing.Point(617, 37)
        Me.cmbRoomColor.Name = "cmbRoomColor"
        Me.cmbRoomColor.Size = New System.Drawing.Size(203, 21)
        Me.cmbRoomColor.TabIndex = 4
        '
        'txtRBez2
        '
        Me.txtRBez2.Enabled = False
        Me.txtRBez2.Location = New System.Drawing.Point(19, 171)
        Me.txtRBez2.MaxLength = 480
        Me.txtRBez2.Multiline = True
        Me.txtRBez2.Name = "txtRBez2"
        Me.txtRBez2.Size = New System.Drawing.Size(801, 82)
        Me.txtRBez2.TabIndex = 3
        '
        'txtRBez
        '
        Me.txtRBez.Enabled = False
        Me.txtRBez.Location = New System.Drawing.Point(19, 61)
        Me.txtRBez.MaxLength = 480
        Me.txtRBez.Multiline = True
        Me.txtRBez.Name = "txtRBez"
        Me.txtRBez.Size = New System.Drawing.Size(801, 82)
        Me.txtRBez.TabIndex = 3
        '
        'lblRaumbez
        '
        Me.lblRaumbez.AutoSize = True
        Me.lblRaumbez.Font = New System.Drawing.Font("Arial", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRaumbez.Location = New System.Drawing.Point(16, 12)
        Me.lblRaumbez.Name = "lblRaumbez"
        Me.lblRaumbez.Size = New System.Drawing.Size(152, 18)
        Me.lblRaumbez.TabIndex = 2
        Me.lblRaumbez.Text = "kein Raum gewählt"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(16, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Bezeichnung 2"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(552, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Raumfarbe"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Bezeichnung"
        '
        'cmdRBezClear
        '
        Me.cmdRBezClear.Enabled = False
        Me.cmdRBezClear.Image = CType(resources.GetObject("cmdRBezClear.Image"), System.Drawing.Image)
        Me.cmdRBezClear.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRBezClear.Location = New System.Drawing.Point(748, 656)
        Me.cmdRBezClear.Name = "cmdRBezClear"
        Me.cmdRBezClear.Size = New System.Drawing.Size(72, 23)
        Me.cmdRBezClear.TabIndex = 1
        Me.cmdRBezClear.Text = "Löschen"
        Me.cmdRBezClear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdRBezClear.UseVisualStyleBackColor = True
        '
        'cmdRBezSave
        '
        Me.cmdRBezSave.Enabled = False
        Me.cmdRBezSave.Image = CType(resources.GetObject("cmdRBezSave.Image"), System.Drawing.Image)
        Me.cmdRBezSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRBezSave.Location = New System.Drawing.Point(660, 656)
        Me.cmdRBezSave.Name = "cmdRBezSave"
        Me.cmdRBezSave.Size = New System.Drawing.Size(82, 23)
        Me.cmdRBezSave.TabIndex = 0
        Me.cmdRBezSave.Text = "Speichern"
        Me.cmdRBezSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdRBezSave.UseVisualStyleBackColor = True
        '
        'tabDokumente
        '
        Me.tabDokumente.Controls.Add(Me.dgDokumente)
        Me.tabDokumente.Location = New System.Drawing.Point(4, 22)
        Me.tabDokumente.Name = "tabDokumente"
        Me.tabDokumente.Size = New System.Drawing.Size(841, 685)
        Me.tabDokumente.TabIndex = 2
        Me.tabDokumente.Text = "Dokumente"
        Me.tabDokumente.UseVisualStyleBackColor = True
        '
        'dgDokumente
        '
        Me.dgDokumente.AllowUserToAddRows = False
        Me.dgDokumente.AllowUserToDeleteRows = False
        Me.dgDokumente.AllowUserToOrderColumns = True
        Me.dgDokumente.BackgroundColor = System.Drawing.Color.White
        Me.dgDokumente.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgDokumente.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.dgDokumente.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgDokumente.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgDokumente.ContextMenuStrip = Me.cmsDokumente
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.0!)
        DataGridViewCellStyle1.ForeColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.TextColor
        DataGridViewCellStyle1.SelectionBackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgDokumente.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgDokumente.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgDokumente.EnableHeadersVisualStyles = False
        Me.dgDokumente.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.dgDokumente.GridColor = System.Drawing.Color.White
        Me.dgDokumente.Location = New System.Drawing.Point(0, 0)
        Me.dgDokumente.MultiSelect = False
        Me.dgDokumente.Name = "dgDokumente"
        Me.dgDokumente.ReadOnly = True
        Me.dgDokumente.RowHeadersVisible = False
        Me.dgDokumente.RowHeadersWidth = 25
        Me.dgDokumente.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgDokumente.Size = New System.Drawing.Size(841, 685)
        Me.dgDokumente.TabIndex = 4
        '
        'cmsDokumente
        '
        Me.cmsDokumente.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuDokAdd, Me.cmnuDokDel})
        Me.cmsDokumente.Name = "cmsDokumente"
        Me.cmsDokumente.Size = New System.Drawing.Size(208, 48)
        '
        'cmnuDokAdd
        '
        Me.cmnuDokAdd.Image = CType(resources.GetObject("cmnuDokAdd.Image"), System.Drawing.Image)
        Me.cmnuDokAdd.Name = "cmnuDokAdd"
        Me.cmnuDokAdd.Size = New System.Drawing.Size(207, 22)
        Me.cmnuDokAdd.Text = "Dokument(e) hinzufügen"
        '
        'cmnuDokDel
        '
        Me.cmnuDokDel.Image = My.Resources.i_del
        Me.cmnuDokDel.Name = "cmnuDokDel"
        Me.cmnuDokDel.Size = New System.Drawing.Size(207, 22)
        Me.cmnuDokDel.Text = "Dokument(e) entfernen"
        '
        'TSMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.Plmain)
        Me.Name = "TSMain"
        Me.Size = New System.Drawing.Size(855, 858)
        Me.Plmain.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tpSchema.ResumeLayout(False)
        Me.tpSchema.PerformLayout()
        Me.cms.ResumeLayout(False)
        Me.tpRaumBez.ResumeLayout(False)
        Me.tpRaumBez.PerformLayout()
        Me.tabDokumente.ResumeLayout(False)
        CType(Me.dgDokumente, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsDokumente.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents Plmain As System.Windows.Forms.Panel
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents txtElemName As System.Windows.Forms.TextBox
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDatum As System.Windows.Forms.ColumnHeader
    Friend WithEvents colVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDescription As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdPrint As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents lbAusgabetext As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents cmdRes As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpRaumBez As System.Windows.Forms.TabPage
    Friend WithEvents tpSchema As System.Windows.Forms.TabPage
    Friend WithEvents txtRBez As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdRBezClear As System.Windows.Forms.Button
    Friend WithEvents cmdRBezSave As System.Windows.Forms.Button
    Friend WithEvents lblRaumbez As System.Windows.Forms.Label
    Friend WithEvents cmbRoomColor As System.Windows.Forms.ComboBox
    Friend WithEvents txtRBez2 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cms As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuCopyTuerschild As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tabDokumente As System.Windows.Forms.TabPage
    Friend WithEvents dgDokumente As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents cmsDokumente As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnuDokAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuDokDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuLiegZuweisung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents hlp As TORTERIO.BLL.TORTERIOHelpProvider
    Friend WithEvents lookupBez4 As TORTERIO.BLL.ComboLookupValuePlusEdit
    Friend WithEvents lookupBez5 As TORTERIO.BLL.ComboLookupValuePlusEdit
    Friend WithEvents lstDoc As TORTERIO.TORTERIO_ListView

End Class
