' Stand-in for the host's business layer helpers: help provider, grid columns, documents store,
' property lookup and the parameterised insert.
Imports System.Data.Common
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL
    Public Class TORTERIOHelpProvider : Inherits HelpProvider
        ''' <summary>HelpNamespace = &lt;assembly name&gt;.chm beside the type's assembly.</summary>
        Public Sub InitializeHelpNamespaceFromType(t As Type)
            HelpNamespace = IO.Path.Combine(IO.Path.GetDirectoryName(t.Assembly.Location), t.Assembly.GetName().Name & ".chm")
        End Sub
    End Class

    Public Class FMCommon
        Public Shared Function IsSomething(s As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(s)
        End Function

        Public Shared Sub AddLinkColumnToDG(dg As DataGridView, name As String, header As String, dataProperty As String, width As Integer, mode As DataGridViewAutoSizeColumnsMode, isReadOnly As Boolean, visible As Boolean)
            AddColumn(dg, New DataGridViewLinkColumn, name, header, dataProperty, width, mode, isReadOnly, visible)
        End Sub

        Public Shared Sub AddTextboxColumnToDG(dg As DataGridView, name As String, header As String, dataProperty As String, width As Integer, maxLength As Integer, mode As DataGridViewAutoSizeColumnsMode, isReadOnly As Boolean, visible As Boolean)
            AddColumn(dg, New DataGridViewTextBoxColumn With {.MaxInputLength = Math.Max(1, maxLength)}, name, header, dataProperty, width, mode, isReadOnly, visible)
        End Sub

        Private Shared Sub AddColumn(dg As DataGridView, c As DataGridViewColumn, name As String, header As String, dataProperty As String, width As Integer, mode As DataGridViewAutoSizeColumnsMode, isReadOnly As Boolean, visible As Boolean)
            c.Name = name : c.HeaderText = header : c.DataPropertyName = dataProperty : c.Width = width
            c.AutoSizeMode = CType(CInt(mode), DataGridViewAutoSizeColumnMode) : c.ReadOnly = isReadOnly : c.Visible = visible
            dg.Columns.Add(c)
        End Sub
    End Class

    ''' <summary>The host's document store: categories (t_doc_category), their words (t_doc_word) and
    ''' the documents per element (t_doc_document).</summary>
    Public Class FMDocuments
        Public Shared Sub CreateCategory(ds As TORTERIODataSource, categoryId As Integer, name As String, description As String, area As String)
            ds.ExcecuteNonQuery("insert into t_doc_category (id, name, beschreibung, bereich) values (@id, @n, @d, @a) on conflict do nothing",
                ds.GetNewParameter("@id", categoryId), ds.GetNewParameter("@n", name), ds.GetNewParameter("@d", description), ds.GetNewParameter("@a", area))
        End Sub

        Public Shared Sub CreateWord(ds As TORTERIODataSource, categoryId As Integer, wordId As Integer, name As String)
            ds.ExcecuteNonQuery("insert into t_doc_word (category_id, id, name) values (@c, @id, @n) on conflict do nothing",
                ds.GetNewParameter("@c", categoryId), ds.GetNewParameter("@id", wordId), ds.GetNewParameter("@n", name))
        End Sub

        Public Shared Function GetAlleDokumente(ds As TORTERIODataSource, rkvId As String, categoryId As Integer, wordId As Integer) As DataTable
            Return ds.RunQuery("select docid, category_id as categoryid, bezeichnung, az, datum_vertrag, path, name, ext from t_doc_document where rkv_id = @r and category_id = @c and word_id = @w order by docid",
                ds.GetNewParameter("@r", rkvId), ds.GetNewParameter("@c", categoryId), ds.GetNewParameter("@w", wordId))
        End Function
    End Class

    Public Class FMLiegenschaftsLayer
        ''' <summary>The t_liegenschaft row of an fmsProject node that is a property (typ 3, rkv_key =
        ''' liegid); no rows for other nodes.</summary>
        Public Shared Function GetLiegdatenByFmsProjectIDLiegid(ds As TORTERIODataSource, fmsProjectId As Integer) As DataTable
            Return ds.RunQuery("select l.* from fmsProject p join t_liegenschaft l on l.liegid = p.rkv_key where p.id = @id and p.typ = 3", ds.GetNewParameter("@id", fmsProjectId))
        End Function
    End Class

    ''' <summary>Collects column values and inserts them as one row with parameters.</summary>
    Public Class InsertUpateManager
        Private ReadOnly m_ds As TORTERIODataSource
        Private ReadOnly m_Table As String
        Private ReadOnly m_Values As New List(Of KeyValuePair(Of String, Object))

        Public Sub New(ds As TORTERIODataSource, table As String)
            m_ds = ds
            m_Table = table
        End Sub

        Public Sub AddDataParameter(column As String, value As Object)
            m_Values.Add(New KeyValuePair(Of String, Object)(column, value))
        End Sub

        Public Function PerformInsert() As Integer
            Dim ps As DbParameter() = m_Values.Select(Function(v, i) m_ds.GetNewParameter("@p" & i, v.Value)).ToArray()
            Return m_ds.ExcecuteNonQuery("insert into " & m_Table & " (" & String.Join(", ", m_Values.Select(Function(v) v.Key)) & ") values (" &
                String.Join(", ", m_Values.Select(Function(v, i) "@p" & i)) & ")", ps)
        End Function
    End Class
End Namespace
