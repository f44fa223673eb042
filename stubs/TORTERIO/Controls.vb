' Stand-in for the host's own controls: themed grid, list, property grid and tree, and the grid filter box.
Namespace TORTERIO
    Public Class TORTERIO_DataGridView : Inherits DataGridView
        ''' <summary>An image cell holding DBNull shows no image, as on .NET (Mono's grid throws painting it).</summary>
        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            If e.Value Is DBNull.Value AndAlso e.DesiredType Is GetType(Image) Then
                e.Value = Nothing
                e.FormattingApplied = True
            End If
            MyBase.OnCellFormatting(e)
        End Sub

        Protected Overrides Function CreateRowsInstance() As DataGridViewRowCollection
            Return New RowCollection(Me)
        End Function

        ''' <summary>Removing a bound row deletes its item from the data source, as the grid does on .NET
        ''' (Mono's grid only drops the row from its own list).</summary>
        Private Class RowCollection : Inherits DataGridViewRowCollection
            Public Sub New(grid As DataGridView)
                MyBase.New(grid)
            End Sub

            Public Overrides Sub Remove(row As DataGridViewRow)
                If TypeOf row.DataBoundItem Is DataRowView Then CType(row.DataBoundItem, DataRowView).Delete() Else MyBase.Remove(row)
            End Sub
        End Class
    End Class

    Public Class TORTERIO_ListView : Inherits ListView
    End Class

    Public Class TORTERIO_PropertyGrid : Inherits PropertyGrid
        ''' <summary>Sorted by name: Mono's grid drops a whole category that holds a property of the
        ''' category's own name (e.g. "Bild" in "Bild").</summary>
        Public Sub New()
            PropertySort = PropertySort.Alphabetical
        End Sub
    End Class

    Public Class TORTERIO_TreeView : Inherits TreeView
    End Class

    ''' <summary>A text box that filters the rows of the DataTable bound to Datagrid: a row stays when
    ''' any column not in ExcludeColumns contains the typed text (several words: all must match).</summary>
    Public Class DataGridFilterBox : Inherits UserControl
        Friend WithEvents txtFilter As New TextBox With {.Dock = DockStyle.Fill}
        Private WithEvents m_Timer As New Timer With {.Interval = 250}
        Public Property Datagrid As DataGridView
        Public Property ExcludeColumns As String() = {}
        Public Property FilterLabel As Label
        Public Property FilterPrefix As String
        Public Property FilterPrefixOr As Boolean
        Public Property ManualFilter As String
        Public Property ManualFilterOr As Boolean

        Public Sub New()
            Controls.Add(txtFilter)
        End Sub

        Public Property FilterDelay As Integer
            Get
                Return m_Timer.Interval
            End Get
            Set(value As Integer)
                m_Timer.Interval = Math.Max(1, value)
            End Set
        End Property

        Public Property SetFiltertext As String
            Get
                Return txtFilter.Text
            End Get
            Set(value As String)
                txtFilter.Text = value
            End Set
        End Property

        Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
            m_Timer.Stop()
            m_Timer.Start()
        End Sub

        Private Sub m_Timer_Tick(sender As Object, e As EventArgs) Handles m_Timer.Tick
            m_Timer.Stop()
            ApplyFilter()
        End Sub

        ''' <summary>Sets the RowFilter of the bound table's DefaultView (FilterPrefix and ManualFilter
        ''' are joined with AND, or OR when their ...Or flag is set).</summary>
        Public Sub ApplyFilter()
            Dim dv As DataView = BoundView()
            If dv Is Nothing Then Return
            Dim f As String = ""
            For Each w As String In txtFilter.Text.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim pat As String = w.Replace("'", "''").Replace("[", "[[]").Replace("*", "[*]").Replace("%", "[%]")
                Dim cols As New List(Of String)
                For Each c As DataColumn In dv.Table.Columns
                    If Not ExcludeColumns.Contains(c.ColumnName, StringComparer.OrdinalIgnoreCase) AndAlso c.DataType IsNot GetType(Byte()) Then
                        cols.Add("CONVERT([" & c.ColumnName.Replace("]", "\]") & "], 'System.String') LIKE '%" & pat & "%'")
                    End If
                Next
                If cols.Count > 0 Then f = Join(f, "(" & String.Join(" OR ", cols) & ")", False)
            Next
            If FilterPrefix <> "" Then f = Join(FilterPrefix, f, FilterPrefixOr)
            If ManualFilter <> "" Then f = Join(f, ManualFilter, ManualFilterOr)
            dv.RowFilter = f
            If FilterLabel IsNot Nothing Then FilterLabel.Text = dv.Count & " / " & dv.Table.Rows.Count
        End Sub

        Private Shared Function Join(a As String, b As String, useOr As Boolean) As String
            If a = "" Then Return b
            If b = "" Then Return a
            Return "(" & a & ") " & If(useOr, "OR", "AND") & " (" & b & ")"
        End Function

        Private Function BoundView() As DataView
            If Datagrid Is Nothing Then Return Nothing
            Dim s As Object = Datagrid.DataSource
            If TypeOf s Is BindingSource Then s = CType(s, BindingSource).List
            If TypeOf s Is DataView Then Return CType(s, DataView)
            If TypeOf s Is DataTable Then Return CType(s, DataTable).DefaultView
            Return Nothing
        End Function
    End Class
End Namespace
