<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TSAusgabeEdit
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TSAusgabeEdit))
        Me.dgAusgabe = New TORTERIO.TORTERIO_DataGridView()
        Me.coldel = New System.Windows.Forms.DataGridViewImageColumn()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdDel = New System.Windows.Forms.Button()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdAuswaehlen = New System.Windows.Forms.Button()
        Me.cmdIAuswaehlen = New System.Windows.Forms.Button()
        Me.cmdNAuswaehlen = New System.Windows.Forms.Button()
        Me.DataGridFilterBox1 = New TORTERIO.DataGridFilterBox()
        Me.lbAnzahl = New System.Windows.Forms.Label()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.chkShowAlle = New System.Windows.Forms.CheckBox()
        CType(Me.dgAusgabe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgAusgabe
        '
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Cornsilk
        Me.dgAusgabe.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgAusgabe.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgAusgabe.BackgroundColor = System.Drawing.Color.White
        Me.dgAusgabe.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(151, Byte), Integer))
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgAusgabe.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgAusgabe.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgAusgabe.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.coldel})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.Khaki
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgAusgabe.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgAusgabe.EnableHeadersVisualStyles = False
        Me.dgAusgabe.Location = New System.Drawing.Point(9, 41)
        Me.dgAusgabe.Margin = New System.Windows.Forms.Padding(0)
        Me.dgAusgabe.MultiSelect = False
        Me.dgAusgabe.Name = "dgAusgabe"
        Me.dgAusgabe.RowHeadersWidth = 25
        Me.dgAusgabe.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgAusgabe.ShowEditingIcon = False
        Me.dgAusgabe.Size = New System.Drawing.Size(838, 209)
        Me.dgAusgabe.TabIndex = 2
        '
        'coldel
        '
        Me.coldel.FillWeight = 25.0!
        Me.coldel.HeaderText = ""
        Me.coldel.Image = CType(resources.GetObject("coldel.Image"), System.Drawing.Image)
        Me.coldel.Name = "coldel"
        Me.coldel.Width = 21
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSave.Location = New System.Drawing.Point(495, 269)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(84, 23)
        Me.cmdSave.TabIndex = 0
        Me.cmdSave.Text = "Speichern"
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(769, 269)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 23)
        Me.cmdClose.TabIndex = 36
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdDel
        '
        Me.cmdDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDel.Location = New System.Drawing.Point(671, 269)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.Size = New System.Drawing.Size(75, 23)
        Me.cmdDel.TabIndex = 38
        Me.cmdDel.Text = "alle löschen"
        Me.cmdDel.UseVisualStyleBackColor = True
        '
        'cmdLoad
        '
        Me.cmdLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLoad.Location = New System.Drawing.Point(585, 269)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(58, 23)
        Me.cmdLoad.TabIndex = 37
        Me.cmdLoad.Text = "Laden"
        Me.cmdLoad.UseVisualStyleBackColor = True
        '
        'cmdCopy
        '
        Me.cmdCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCopy.Location = New System.Drawing.Point(310, 269)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.Size = New System.Drawing.Size(180, 23)
        Me.cmdCopy.TabIndex = 42
        Me.cmdCopy.Text = "ausgew. Zeile am Ende einfügen"
        Me.cmdCopy.UseVisualStyleBackColor = True
        '
        'cmdAuswaehlen
        '
        Me.cmdAuswaehlen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdAuswaehlen.Location = New System.Drawing.Point(12, 269)
        Me.cmdAuswaehlen.Name = "cmdAuswaehlen"
        Me.cmdAuswaehlen.Size = New System.Drawing.Size(74, 23)
        Me.cmdAuswaehlen.TabIndex = 39
        Me.cmdAuswaehlen.Text = "alle wählen"
        Me.cmdAuswaehlen.UseVisualStyleBackColor = True
        '
        'cmdIAuswaehlen
        '
        Me.cmdIAuswaehlen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdIAuswaehlen.Location = New System.Drawing.Point(187, 269)
        Me.cmdIAuswaehlen.Name = "cmdIAuswaehlen"
        Me.cmdIAuswaehlen.Size = New System.Drawing.Size(117, 23)
        Me.cmdIAuswaehlen.TabIndex = 41
        Me.cmdIAuswaehlen.Text = "Auswahl invertieren"
        Me.cmdIAuswaehlen.UseVisualStyleBackColor = True
        '
        'cmdNAuswaehlen
        '
        Me.cmdNAuswaehlen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNAuswaehlen.Location = New System.Drawing.Point(92, 269)
        Me.cmdNAuswaehlen.Name = "cmdNAuswaehlen"
        Me.cmdNAuswaehlen.Size = New System.Drawing.Size(89, 23)
        Me.cmdNAuswaehlen.TabIndex = 40
        Me.cmdNAuswaehlen.Text = "keine wählen"
        Me.cmdNAuswaehlen.UseVisualStyleBackColor = True
        '
        'DataGridFilterBox1
        '
        Me.DataGridFilterBox1.Datagrid = Me.dgAusgabe
        Me.DataGridFilterBox1.ExcludeColumns = New String(-1) {}
        Me.DataGridFilterBox1.FilterDelay = 250
        Me.DataGridFilterBox1.FilterLabel = Me.lbAnzahl
        Me.DataGridFilterBox1.FilterPrefix = Nothing
        Me.DataGridFilterBox1.FilterPrefixOr = False
        Me.DataGridFilterBox1.Location = New System.Drawing.Point(349, 3)
        Me.DataGridFilterBox1.ManualFilter = Nothing
        Me.DataGridFilterBox1.ManualFilterOr = False
        Me.DataGridFilterBox1.MinimumSize = New System.Drawing.Size(0, 22)
        Me.DataGridFilterBox1.Name = "DataGridFilterBox1"
        Me.DataGridFilterBox1.SetFiltertext = ""
        Me.DataGridFilterBox1.Size = New System.Drawing.Size(197, 22)
        Me.DataGridFilterBox1.TabIndex = 43
        '
        'lbAnzahl
        '
        Me.lbAnzahl.AutoSize = True
        Me.lbAnzahl.Location = New System.Drawing.Point(227, 8)
        Me.lbAnzahl.Margin = New System.Windows.Forms.Padding(3, 8, 3, 0)
        Me.lbAnzahl.Name = "lbAnzahl"
        Me.lbAnzahl.Size = New System.Drawing.Size(116, 13)
        Me.lbAnzahl.TabIndex = 44
        Me.lbAnzahl.Text = "keine Daten gefunden!"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.DataGridFilterBox1)
        Me.FlowLayoutPanel1.Controls.Add(Me.lbAnzahl)
        Me.FlowLayoutPanel1.Controls.Add(Me.chkShowAlle)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(298, 6)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(549, 32)
        Me.FlowLayoutPanel1.TabIndex = 44
        '
        'chkShowAlle
        '
        Me.chkShowAlle.AutoSize = True
        Me.chkShowAlle.Location = New System.Drawing.Point(77, 7)
        Me.chkShowAlle.Margin = New System.Windows.Forms.Padding(3, 7, 20, 3)
        Me.chkShowAlle.Name = "chkShowAlle"
        Me.chkShowAlle.Size = New System.Drawing.Size(127, 17)
        Me.chkShowAlle.TabIndex = 45
        Me.chkShowAlle.Text = "alle Spalten anzeigen"
        Me.chkShowAlle.UseVisualStyleBackColor = True
        '
        'TSAusgabeEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(856, 304)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdIAuswaehlen)
        Me.Controls.Add(Me.cmdAuswaehlen)
        Me.Controls.Add(Me.cmdNAuswaehlen)
        Me.Controls.Add(Me.cmdLoad)
        Me.Controls.Add(Me.cmdDel)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.dgAusgabe)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(864, 201)
        Me.Name = "TSAusgabeEdit"
        Me.Text = "Daten editieren..."
        CType(Me.dgAusgabe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgAusgabe As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdLoad As System.Windows.Forms.Button
    Friend WithEvents cmdDel As System.Windows.Forms.Button
    Friend WithEvents cmdAuswaehlen As System.Windows.Forms.Button
    Friend WithEvents cmdNAuswaehlen As System.Windows.Forms.Button
    Friend WithEvents cmdIAuswaehlen As System.Windows.Forms.Button
    Friend WithEvents coldel As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents cmdCopy As System.Windows.Forms.Button
    Friend WithEvents DataGridFilterBox1 As TORTERIO.DataGridFilterBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents lbAnzahl As Label
    Friend WithEvents chkShowAlle As CheckBox
End Class
