<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FSelectRoom
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FSelectRoom))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.lbUeberschrift = New System.Windows.Forms.Label()
        Me.dgRooms = New TORTERIO.TORTERIO_DataGridView()
        Me.colCheckbox = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colTSNR1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRBNR1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRKVID1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLieg = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNUTZ1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdSearch = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.dgZuweisung = New TORTERIO.TORTERIO_DataGridView()
        Me.colDelete = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRKVID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLiegZugew = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkTSNR = New System.Windows.Forms.RadioButton()
        Me.chkRBNR = New System.Windows.Forms.RadioButton()
        Me.chkRKVID = New System.Windows.Forms.RadioButton()
        Me.chkRaumnutzung = New System.Windows.Forms.RadioButton()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AlleSelektierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KeineSelektierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tbFilter = New TORTERIO.DataGridFilterBox()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.dgRooms, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgZuweisung, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 43.15068!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 56.84932!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(573, 539)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(66, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Schließen"
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.Location = New System.Drawing.Point(14, 65)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(618, 20)
        Me.txtFilter.TabIndex = 4
        '
        'lbUeberschrift
        '
        Me.lbUeberschrift.AutoSize = True
        Me.lbUeberschrift.Font = New System.Drawing.Font("Arial", 12.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbUeberschrift.Location = New System.Drawing.Point(12, 9)
        Me.lbUeberschrift.Name = "lbUeberschrift"
        Me.lbUeberschrift.Size = New System.Drawing.Size(117, 18)
        Me.lbUeberschrift.TabIndex = 6
        Me.lbUeberschrift.Text = "Raumauswahl"
        '
        'dgRooms
        '
        Me.dgRooms.AllowUserToAddRows = False
        Me.dgRooms.AllowUserToDeleteRows = False
        Me.dgRooms.AllowUserToOrderColumns = True
        Me.dgRooms.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgRooms.BackgroundColor = System.Drawing.Color.White
        Me.dgRooms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgRooms.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCheckbox, Me.colTSNR1, Me.colRBNR1, Me.colRKVID1, Me.colLieg, Me.colNUTZ1})
        Me.dgRooms.ContextMenuStrip = Me.ContextMenuStrip1
        Me.dgRooms.Location = New System.Drawing.Point(15, 92)
        Me.dgRooms.MultiSelect = False
        Me.dgRooms.Name = "dgRooms"
        Me.dgRooms.RowHeadersVisible = False
        Me.dgRooms.Size = New System.Drawing.Size(699, 150)
        Me.dgRooms.TabIndex = 6
        '
        'colCheckbox
        '
        Me.colCheckbox.HeaderText = ""
        Me.colCheckbox.Name = "colCheckbox"
        Me.colCheckbox.Width = 20
        '
        'colTSNR1
        '
        Me.colTSNR1.DataPropertyName = "TUERSNR"
        Me.colTSNR1.HeaderText = "Türsnr."
        Me.colTSNR1.Name = "colTSNR1"
        Me.colTSNR1.ReadOnly = True
        Me.colTSNR1.Width = 60
        '
        'colRBNR1
        '
        Me.colRBNR1.DataPropertyName = "RAUMBUCHNUMMER"
        Me.colRBNR1.HeaderText = "Raumbuchnummer"
        Me.colRBNR1.Name = "colRBNR1"
        Me.colRBNR1.ReadOnly = True
        '
        'colRKVID1
        '
        Me.colRKVID1.DataPropertyName = "RKV_ID"
        Me.colRKVID1.HeaderText = "Raum ID"
        Me.colRKVID1.Name = "colRKVID1"
        Me.colRKVID1.ReadOnly = True
        Me.colRKVID1.Width = 150
        '
        'colLieg
        '
        Me.colLieg.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colLieg.DataPropertyName = "liegbez"
        Me.colLieg.HeaderText = "Liegenschaft"
        Me.colLieg.Name = "colLieg"
        '
        'colNUTZ1
        '
        Me.colNUTZ1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colNUTZ1.DataPropertyName = "NUTZUNG"
        Me.colNUTZ1.HeaderText = "Raumnutzung"
        Me.colNUTZ1.Name = "colNUTZ1"
        Me.colNUTZ1.ReadOnly = True
        Me.colNUTZ1.Width = 150
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(573, 247)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(142, 23)
        Me.cmdSave.TabIndex = 7
        Me.cmdSave.Text = "zum Schema hinzufügen"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdSearch
        '
        Me.cmdSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearch.Location = New System.Drawing.Point(641, 63)
        Me.cmdSearch.Name = "cmdSearch"
        Me.cmdSearch.Size = New System.Drawing.Size(73, 23)
        Me.cmdSearch.TabIndex = 5
        Me.cmdSearch.Text = "Suchen"
        Me.cmdSearch.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 283)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "hinzugefügte Räume"
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel2.Location = New System.Drawing.Point(15, 274)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(699, 3)
        Me.Panel2.TabIndex = 22
        '
        'dgZuweisung
        '
        Me.dgZuweisung.AllowUserToAddRows = False
        Me.dgZuweisung.AllowUserToDeleteRows = False
        Me.dgZuweisung.AllowUserToOrderColumns = True
        Me.dgZuweisung.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgZuweisung.BackgroundColor = System.Drawing.Color.White
        Me.dgZuweisung.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgZuweisung.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colDelete, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.colRKVID, Me.colLiegZugew, Me.DataGridViewTextBoxColumn4})
        Me.dgZuweisung.Location = New System.Drawing.Point(15, 303)
        Me.dgZuweisung.MultiSelect = False
        Me.dgZuweisung.Name = "dgZuweisung"
        Me.dgZuweisung.RowHeadersVisible = False
        Me.dgZuweisung.Size = New System.Drawing.Size(699, 230)
        Me.dgZuweisung.TabIndex = 23
        '
        'colDelete
        '
        Me.colDelete.HeaderText = ""
        Me.colDelete.Image = CType(resources.GetObject("colDelete.Image"), System.Drawing.Image)
        Me.colDelete.Name = "colDelete"
        Me.colDelete.Width = 20
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "TUERSNR"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Türsnr."
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 60
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "RAUMBUCHNUMMER"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Raumbuchnummer"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'colRKVID
        '
        Me.colRKVID.DataPropertyName = "RKV_ID"
        Me.colRKVID.HeaderText = "Raum ID"
        Me.colRKVID.Name = "colRKVID"
        Me.colRKVID.ReadOnly = True
        Me.colRKVID.Width = 150
        '
        'colLiegZugew
        '
        Me.colLiegZugew.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colLiegZugew.DataPropertyName = "wirtschaftskoerper"
        Me.colLiegZugew.HeaderText = "Liegenschaft"
        Me.colLiegZugew.Name = "colLiegZugew"
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "NUTZUNG"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Raumnutzung"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 150
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel1.Location = New System.Drawing.Point(16, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(699, 3)
        Me.Panel1.TabIndex = 24
        '
        'chkTSNR
        '
        Me.chkTSNR.AutoSize = True
        Me.chkTSNR.Checked = True
        Me.chkTSNR.Location = New System.Drawing.Point(14, 42)
        Me.chkTSNR.Name = "chkTSNR"
        Me.chkTSNR.Size = New System.Drawing.Size(105, 17)
        Me.chkTSNR.TabIndex = 25
        Me.chkTSNR.TabStop = True
        Me.chkTSNR.Text = "Türschildnummer"
        Me.chkTSNR.UseVisualStyleBackColor = True
        '
        'chkRBNR
        '
        Me.chkRBNR.AutoSize = True
        Me.chkRBNR.Location = New System.Drawing.Point(125, 42)
        Me.chkRBNR.Name = "chkRBNR"
        Me.chkRBNR.Size = New System.Drawing.Size(114, 17)
        Me.chkRBNR.TabIndex = 26
        Me.chkRBNR.Text = "Raumbuchnummer"
        Me.chkRBNR.UseVisualStyleBackColor = True
        '
        'chkRKVID
        '
        Me.chkRKVID.AutoSize = True
        Me.chkRKVID.Location = New System.Drawing.Point(245, 42)
        Me.chkRKVID.Name = "chkRKVID"
        Me.chkRKVID.Size = New System.Drawing.Size(67, 17)
        Me.chkRKVID.TabIndex = 27
        Me.chkRKVID.Text = "Raum ID"
        Me.chkRKVID.UseVisualStyleBackColor = True
        '
        'chkRaumnutzung
        '
        Me.chkRaumnutzung.AutoSize = True
        Me.chkRaumnutzung.Location = New System.Drawing.Point(318, 42)
        Me.chkRaumnutzung.Name = "chkRaumnutzung"
        Me.chkRaumnutzung.Size = New System.Drawing.Size(91, 17)
        Me.chkRaumnutzung.TabIndex = 28
        Me.chkRaumnutzung.Text = "Raumnutzung"
        Me.chkRaumnutzung.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AlleSelektierenToolStripMenuItem, Me.KeineSelektierenToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(164, 48)
        '
        'AlleSelektierenToolStripMenuItem
        '
        Me.AlleSelektierenToolStripMenuItem.Name = "AlleSelektierenToolStripMenuItem"
        Me.AlleSelektierenToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AlleSelektierenToolStripMenuItem.Text = "Alle Selektieren"
        '
        'KeineSelektierenToolStripMenuItem
        '
        Me.KeineSelektierenToolStripMenuItem.Name = "KeineSelektierenToolStripMenuItem"
        Me.KeineSelektierenToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.KeineSelektierenToolStripMenuItem.Text = "Keine Selektieren"
        '
        'tbFilter
        '
        Me.tbFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbFilter.Datagrid = Me.dgZuweisung
        Me.tbFilter.ExcludeColumns = New String(-1) {}
        Me.tbFilter.FilterDelay = 250
        Me.tbFilter.FilterLabel = Nothing
        Me.tbFilter.FilterPrefix = Nothing
        Me.tbFilter.FilterPrefixOr = False
        Me.tbFilter.Location = New System.Drawing.Point(517, 278)
        Me.tbFilter.ManualFilter = Nothing
        Me.tbFilter.ManualFilterOr = False
        Me.tbFilter.MinimumSize = New System.Drawing.Size(0, 22)
        Me.tbFilter.Name = "tbFilter"
        Me.tbFilter.SetFiltertext = ""
        Me.tbFilter.Size = New System.Drawing.Size(197, 22)
        Me.tbFilter.TabIndex = 30
        '
        'FSelectRoom
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(731, 572)
        Me.Controls.Add(Me.tbFilter)
        Me.Controls.Add(Me.chkRaumnutzung)
        Me.Controls.Add(Me.chkRKVID)
        Me.Controls.Add(Me.chkRBNR)
        Me.Controls.Add(Me.chkTSNR)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.dgZuweisung)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdSearch)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.dgRooms)
        Me.Controls.Add(Me.lbUeberschrift)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FSelectRoom"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Raumauswahl"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.dgRooms, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgZuweisung, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents lbUeberschrift As System.Windows.Forms.Label
    Friend WithEvents dgRooms As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdSearch As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents dgZuweisung As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkTSNR As System.Windows.Forms.RadioButton
    Friend WithEvents chkRBNR As System.Windows.Forms.RadioButton
    Friend WithEvents chkRKVID As System.Windows.Forms.RadioButton
    Friend WithEvents chkRaumnutzung As System.Windows.Forms.RadioButton
    Friend WithEvents colDelete As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRKVID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLiegZugew As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colCheckbox As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colTSNR1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRBNR1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRKVID1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLieg As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNUTZ1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AlleSelektierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KeineSelektierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbFilter As TORTERIO.DataGridFilterBox
End Class
