' Stand-in for the host's lookup combo box (T_FM_LOOKUP values with "+" to add one) and its
' fmsProject tree selection dialog.
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    ''' <summary>The NAMEs of T_FM_LOOKUP for Bereich/Subbereich; "+" adds the typed text as a new value.</summary>
    Public Class ComboLookupValuePlusEdit : Inherits UserControl
        Public ReadOnly cmbValue As New ComboBox With {.Dock = DockStyle.Fill}
        Public ReadOnly cmdAdd As New Button With {.Dock = DockStyle.Right, .Text = "+", .Width = 24}
        Private m_ds As TORTERIODataSource
        Private m_Bereich, m_Subbereich As String
        Public Property LookupName As String

        Public Sub New()
            Height = 24
            Controls.AddRange({cmbValue, cmdAdd})
            AddHandler cmdAdd.Click, Sub() AddValue(cmbValue.Text)
        End Sub

        Public Property ds As TORTERIODataSource
            Get
                Return m_ds
            End Get
            Set(value As TORTERIODataSource)
                m_ds = value
                LoadValues()
            End Set
        End Property

        Public Property Bereich As String
            Get
                Return m_Bereich
            End Get
            Set(value As String)
                m_Bereich = value
                LoadValues()
            End Set
        End Property

        Public Property Subbereich As String
            Get
                Return m_Subbereich
            End Get
            Set(value As String)
                m_Subbereich = value
                LoadValues()
            End Set
        End Property

        ''' <summary>The shown text; set: selects the value when it is in the list, else clears.</summary>
        Public Property SelectedValue As String
            Get
                Return cmbValue.Text
            End Get
            Set(value As String)
                cmbValue.SelectedIndex = cmbValue.FindStringExact(If(value, ""))
                If cmbValue.SelectedIndex < 0 Then cmbValue.Text = ""
            End Set
        End Property

        Private Sub LoadValues()
            If m_ds Is Nothing OrElse m_Bereich = "" OrElse m_Subbereich = "" Then Return
            Dim sel As String = cmbValue.Text
            cmbValue.Items.Clear()
            For Each r As DataRow In m_ds.RunQuery("select name from T_FM_LOOKUP where bereich = @b and subbereich = @s order by name",
                    m_ds.GetNewParameter("@b", m_Bereich), m_ds.GetNewParameter("@s", m_Subbereich)).Rows
                cmbValue.Items.Add(r(0).ToString())
            Next
            SelectedValue = sel
        End Sub

        Public Sub AddValue(value As String)
            value = value.Trim()
            If m_ds Is Nothing OrElse value = "" OrElse cmbValue.FindStringExact(value) >= 0 Then Return
            Dim m As New InsertUpateManager(m_ds, "T_FM_LOOKUP")
            m.AddDataParameter("bereich", m_Bereich)
            m.AddDataParameter("subbereich", m_Subbereich)
            m.AddDataParameter("name", value)
            m.PerformInsert()
            LoadValues()
            SelectedValue = value
        End Sub
    End Class

    ''' <summary>The fmsProject nodes of the given types (comma list of typ) as a tree with check boxes
    ''' (a node hangs under its parent when that is shown); SelNodes = the ticked ids.</summary>
    Public Class FormTreeAuswahl : Inherits Form
        Public ReadOnly tvProjects As New TreeView With {.Dock = DockStyle.Fill, .CheckBoxes = True}
        Public ReadOnly cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Right}
        Public ReadOnly cmdCancel As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}

        Public Sub New(ds As TORTERIODataSource, types As String, singleSelect As Boolean, preselected As List(Of String))
            Text = "Auswahl"
            Size = New Size(400, 500)
            Dim bar As New Panel With {.Dock = DockStyle.Bottom, .Height = 30}
            bar.Controls.AddRange({cmdOK, cmdCancel})
            Controls.AddRange({tvProjects, bar})
            AcceptButton = cmdOK
            CancelButton = cmdCancel
            Dim typ As Integer() = types.Split(","c).Select(Function(t) CInt(t)).ToArray()
            Dim ps = typ.Select(Function(t, i) ds.GetNewParameter("@t" & i, t)).ToArray()
            Dim dt As DataTable = ds.RunQuery("select id, parentid, name from fmsProject where typ in (" & String.Join(",", typ.Select(Function(t, i) "@t" & i)) & ") order by name", ps)
            Dim nodes As New Dictionary(Of String, TreeNode)
            For Each r As DataRow In dt.Rows
                nodes(r("id").ToString()) = New TreeNode(r("name").ToString()) With {.Name = r("id").ToString(), .Checked = preselected IsNot Nothing AndAlso preselected.Contains(r("id").ToString())}
            Next
            For Each r As DataRow In dt.Rows
                Dim parent As TreeNode = Nothing
                If nodes.TryGetValue(r("parentid").ToString(), parent) Then parent.Nodes.Add(nodes(r("id").ToString())) Else tvProjects.Nodes.Add(nodes(r("id").ToString()))
            Next
            tvProjects.ExpandAll()
        End Sub

        Public ReadOnly Property SelNodes As List(Of String)
            Get
                Dim l As New List(Of String)
                Dim walk As Action(Of TreeNodeCollection) = Sub(ns)
                                                                For Each n As TreeNode In ns
                                                                    If n.Checked Then l.Add(n.Name)
                                                                    walk(n.Nodes)
                                                                Next
                                                            End Sub
                walk(tvProjects.Nodes)
                Return l
            End Get
        End Property
    End Class
End Namespace
