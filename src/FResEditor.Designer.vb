<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FResEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FResEditor))
        Me.dgRes = New TORTERIO.TORTERIO_DataGridView()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colImg = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colSelImg = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.colSaveImage = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colFill = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgRes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgRes
        '
        Me.dgRes.AllowUserToAddRows = False
        Me.dgRes.AllowUserToDeleteRows = False
        Me.dgRes.AllowUserToOrderColumns = True
        Me.dgRes.AllowUserToResizeRows = False
        Me.dgRes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgRes.BackgroundColor = System.Drawing.Color.White
        Me.dgRes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgRes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colImg, Me.colSelImg, Me.colSaveImage, Me.colFill})
        Me.dgRes.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgRes.Location = New System.Drawing.Point(12, 39)
        Me.dgRes.MultiSelect = False
        Me.dgRes.Name = "dgRes"
        Me.dgRes.RowHeadersWidth = 20
        Me.dgRes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgRes.Size = New System.Drawing.Size(410, 323)
        Me.dgRes.TabIndex = 0
        '
        'cmdAdd
        '
        Me.cmdAdd.Enabled = False
        Me.cmdAdd.Location = New System.Drawing.Point(317, 10)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(75, 23)
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "Hinzufügen"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(82, 12)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(229, 20)
        Me.txtName.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Name:"
        '
        'cmdDelete
        '
        Me.cmdDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.Image = CType(resources.GetObject("cmdDelete.Image"), System.Drawing.Image)
        Me.cmdDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDelete.Location = New System.Drawing.Point(431, 39)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(93, 23)
        Me.cmdDelete.TabIndex = 16
        Me.cmdDelete.Text = "Bild löschen"
        Me.cmdDelete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'colName
        '
        Me.colName.DataPropertyName = "name"
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.Width = 200
        '
        'colImg
        '
        Me.colImg.DataPropertyName = "image"
        Me.colImg.HeaderText = "Bild"
        Me.colImg.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Stretch
        Me.colImg.Name = "colImg"
        Me.colImg.ReadOnly = True
        '
        'colSelImg
        '
        Me.colSelImg.HeaderText = ""
        Me.colSelImg.Name = "colSelImg"
        Me.colSelImg.ReadOnly = True
        Me.colSelImg.Text = "..."
        Me.colSelImg.UseColumnTextForButtonValue = True
        Me.colSelImg.Width = 35
        '
        'colSaveImage
        '
        Me.colSaveImage.HeaderText = ""
        Me.colSaveImage.Image = CType(resources.GetObject("colSaveImage.Image"), System.Drawing.Image)
        Me.colSaveImage.Name = "colSaveImage"
        Me.colSaveImage.Width = 25
        '
        'colFill
        '
        Me.colFill.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colFill.HeaderText = ""
        Me.colFill.Name = "colFill"
        Me.colFill.ReadOnly = True
        '
        'FResEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(536, 374)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.dgRes)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FResEditor"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Eingebettete Bilder..."
        CType(Me.dgRes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents dgRes As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents colName As DataGridViewTextBoxColumn
    Friend WithEvents colImg As DataGridViewImageColumn
    Friend WithEvents colSelImg As DataGridViewButtonColumn
    Friend WithEvents colSaveImage As DataGridViewImageColumn
    Friend WithEvents colFill As DataGridViewTextBoxColumn
End Class
