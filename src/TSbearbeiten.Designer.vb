<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TSbearbeiten
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TSbearbeiten))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.prgObject = New TORTERIO.TORTERIO_PropertyGrid()
        Me.cmbElementtype = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.trvDoc = New TORTERIO.TORTERIO_TreeView()
        Me.imgTree = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdClearImage = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.txtElemName = New System.Windows.Forms.TextBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.btnfocus = New System.Windows.Forms.Button()
        Me.cmnuImageNode = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSaveImageAs = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.cmnuImageNode.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.MinimumSize = New System.Drawing.Size(100, 100)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Panel2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdClose)
        Me.SplitContainer1.Panel1.Controls.Add(Me.prgObject)
        Me.SplitContainer1.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.SplitContainer1.Panel1MinSize = 0
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmbElementtype)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.trvDoc)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdClearImage)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdDelete)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtElemName)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdAdd)
        Me.SplitContainer1.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.SplitContainer1.Size = New System.Drawing.Size(583, 583)
        Me.SplitContainer1.SplitterDistance = 277
        Me.SplitContainer1.TabIndex = 6
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel2.Location = New System.Drawing.Point(0, 542)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(275, 4)
        Me.Panel2.TabIndex = 5
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(162, 552)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(113, 23)
        Me.cmdClose.TabIndex = 10
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'prgObject
        '
        Me.prgObject.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgObject.Location = New System.Drawing.Point(0, 3)
        Me.prgObject.Name = "prgObject"
        Me.prgObject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prgObject.Size = New System.Drawing.Size(277, 533)
        Me.prgObject.TabIndex = 0
        Me.prgObject.ToolbarVisible = False
        '
        'cmbElementtype
        '
        Me.cmbElementtype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbElementtype.FormattingEnabled = True
        Me.cmbElementtype.Location = New System.Drawing.Point(50, 14)
        Me.cmbElementtype.Name = "cmbElementtype"
        Me.cmbElementtype.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbElementtype.Size = New System.Drawing.Size(249, 21)
        Me.cmbElementtype.TabIndex = 5
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel1.Location = New System.Drawing.Point(3, 542)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(296, 4)
        Me.Panel1.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Typ :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Name :"
        '
        'trvDoc
        '
        Me.trvDoc.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trvDoc.FullRowSelect = True
        Me.trvDoc.HideSelection = False
        Me.trvDoc.ImageIndex = 0
        Me.trvDoc.ImageList = Me.imgTree
        Me.trvDoc.LabelEdit = True
        Me.trvDoc.Location = New System.Drawing.Point(0, 67)
        Me.trvDoc.Name = "trvDoc"
        Me.trvDoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.trvDoc.SelectedImageIndex = 0
        Me.trvDoc.Size = New System.Drawing.Size(299, 461)
        Me.trvDoc.TabIndex = 0
        '
        'imgTree
        '
        Me.imgTree.ImageStream = CType(resources.GetObject("imgTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTree.TransparentColor = System.Drawing.Color.Magenta
        Me.imgTree.Images.SetKeyName(0, "doc")
        Me.imgTree.Images.SetKeyName(1, "field")
        Me.imgTree.Images.SetKeyName(2, "img")
        Me.imgTree.Images.SetKeyName(3, "off")
        Me.imgTree.Images.SetKeyName(4, "txt")
        '
        'cmdClearImage
        '
        Me.cmdClearImage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdClearImage.Image = CType(resources.GetObject("cmdClearImage.Image"), System.Drawing.Image)
        Me.cmdClearImage.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClearImage.Location = New System.Drawing.Point(6, 552)
        Me.cmdClearImage.Name = "cmdClearImage"
        Me.cmdClearImage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClearImage.Size = New System.Drawing.Size(171, 23)
        Me.cmdClearImage.TabIndex = 1
        Me.cmdClearImage.Text = "Zugeteiltes Bild löschen"
        Me.cmdClearImage.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Image = CType(resources.GetObject("cmdDelete.Image"), System.Drawing.Image)
        Me.cmdDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDelete.Location = New System.Drawing.Point(186, 552)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDelete.Size = New System.Drawing.Size(113, 23)
        Me.cmdDelete.TabIndex = 1
        Me.cmdDelete.Text = "Feld löschen"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'txtElemName
        '
        Me.txtElemName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtElemName.Location = New System.Drawing.Point(50, 41)
        Me.txtElemName.Name = "txtElemName"
        Me.txtElemName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtElemName.Size = New System.Drawing.Size(127, 20)
        Me.txtElemName.TabIndex = 2
        '
        'cmdAdd
        '
        Me.cmdAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Location = New System.Drawing.Point(186, 39)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd.Size = New System.Drawing.Size(113, 23)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "Feld hinzufügen"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'btnfocus
        '
        Me.btnfocus.Location = New System.Drawing.Point(10000, 10000)
        Me.btnfocus.Name = "btnfocus"
        Me.btnfocus.Size = New System.Drawing.Size(75, 23)
        Me.btnfocus.TabIndex = 9
        Me.btnfocus.Text = "Button1"
        Me.btnfocus.UseVisualStyleBackColor = True
        '
        'cmnuImageNode
        '
        Me.cmnuImageNode.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSaveImageAs})
        Me.cmnuImageNode.Name = "ContextMenuStrip1"
        Me.cmnuImageNode.Size = New System.Drawing.Size(167, 26)
        '
        'mnuSaveImageAs
        '
        Me.mnuSaveImageAs.Name = "mnuSaveImageAs"
        Me.mnuSaveImageAs.Size = New System.Drawing.Size(166, 22)
        Me.mnuSaveImageAs.Text = "Speichern unter..."
        '
        'TSbearbeiten
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.btnfocus)
        Me.Controls.Add(Me.SplitContainer1)
        Me.MinimumSize = New System.Drawing.Size(315, 378)
        Me.Name = "TSbearbeiten"
        Me.Size = New System.Drawing.Size(583, 583)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.cmnuImageNode.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As Windows.Forms.SplitContainer
    Friend WithEvents txtElemName As Windows.Forms.TextBox
    Friend WithEvents cmdAdd As Windows.Forms.Button
    Friend WithEvents prgObject As Windows.Forms.PropertyGrid
    Friend WithEvents cmdDelete As Windows.Forms.Button
    Friend WithEvents cmdClose As Windows.Forms.Button
    Friend WithEvents trvDoc As Windows.Forms.TreeView
    Friend WithEvents btnfocus As Windows.Forms.Button
    Friend WithEvents Label1 As Windows.Forms.Label
    Friend WithEvents Panel1 As Windows.Forms.Panel
    Friend WithEvents Panel2 As Windows.Forms.Panel
    Friend WithEvents cmdClearImage As Windows.Forms.Button
    Friend WithEvents imgTree As Windows.Forms.ImageList
    Friend WithEvents cmbElementtype As Windows.Forms.ComboBox
    Friend WithEvents Label2 As Windows.Forms.Label
    Friend WithEvents cmnuImageNode As Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSaveImageAs As Windows.Forms.ToolStripMenuItem
End Class
