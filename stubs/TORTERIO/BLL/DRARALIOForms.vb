' Stand-in for the host's document dialog (documents of a category/word for an element, stored in
' t_doc_document) and for its report engine (reports are .sql files in <ReportsPath>\<area>).
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL.DRARALIO
    Public Class FDoc : Inherits Form
        Public ReadOnly dgDocs As New DataGridView With {.Dock = DockStyle.Fill, .AutoGenerateColumns = False, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False}
        Public ReadOnly lnkAdd As New LinkLabel With {.Dock = DockStyle.Bottom, .Text = "Dokument hinzufügen ..."}
        Public ReadOnly colEntfernen As New DataGridViewLinkColumn With {.Name = "colEntfernen", .HeaderText = "", .Width = 70}
        Private ReadOnly m_ds As TORTERIODataSource
        Private ReadOnly m_Category, m_Word As Integer
        Private ReadOnly m_RKVId As String
        Public Property DocServerPath As String
        Public Property DocServerVerifyPath As String
        Public Property DocServerTimeOut As Integer
        Public Property DocServerUse As Boolean
        Public Property UseDatabaseForDocuments As Boolean

        Public Sub New(ds As TORTERIODataSource, pm As PlugInManager, category As Integer, word As Integer, rkvId As String, editable As Boolean)
            m_ds = ds : m_Category = category : m_Word = word : m_RKVId = rkvId
            Text = "Dokumente"
            Size = New Size(500, 350)
            dgDocs.Columns.Add(New DataGridViewTextBoxColumn With {.Name = "colBezeichnung", .HeaderText = "Bezeichnung", .DataPropertyName = "bezeichnung", .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
            dgDocs.Columns.Add(New DataGridViewTextBoxColumn With {.Name = "colDocID", .DataPropertyName = "docid", .Visible = False})
            dgDocs.Columns.Add(colEntfernen)
            colEntfernen.Text = "Entfernen" ' set once in a grid (Mono)
            colEntfernen.UseColumnTextForLinkValue = True
            Controls.AddRange({dgDocs, lnkAdd})
            AddHandler lnkAdd.LinkClicked, Sub()
                                               Using d As New OpenFileDialog
                                                   If d.ShowDialog(Me) = DialogResult.OK Then AddFile(d.FileName)
                                               End Using
                                           End Sub
            AddHandler dgDocs.CellContentClick, Sub(s, e)
                                                    If e.RowIndex >= 0 AndAlso dgDocs.Columns(e.ColumnIndex) Is colEntfernen Then RemoveDocument(CInt(dgDocs.Rows(e.RowIndex).Cells("colDocID").Value))
                                                End Sub
            LoadDocuments()
        End Sub

        Public Property ShowAddLink As Boolean
            Get
                Return lnkAdd.Visible
            End Get
            Set(value As Boolean)
                lnkAdd.Visible = value
            End Set
        End Property

        Public Property ShowEntfernenColumn As Boolean
            Get
                Return colEntfernen.Visible
            End Get
            Set(value As Boolean)
                colEntfernen.Visible = value
            End Set
        End Property

        Private Sub LoadDocuments()
            dgDocs.DataSource = FMDocuments.GetAlleDokumente(m_ds, m_RKVId, m_Category, m_Word)
        End Sub

        ''' <summary>Stores the file's content as a document of the category (what the add link does
        ''' with the file chosen in its dialog).</summary>
        Public Sub AddFile(fileName As String)
            Dim m As New InsertUpateManager(m_ds, "t_doc_document")
            m.AddDataParameter("category_id", m_Category)
            m.AddDataParameter("word_id", m_Word)
            m.AddDataParameter("rkv_id", m_RKVId)
            m.AddDataParameter("bezeichnung", IO.Path.GetFileName(fileName))
            m.AddDataParameter("datum_vertrag", IO.File.GetLastWriteTime(fileName))
            m.AddDataParameter("path", fileName)
            m.AddDataParameter("name", IO.Path.GetFileNameWithoutExtension(fileName))
            m.AddDataParameter("ext", IO.Path.GetExtension(fileName))
            m.AddDataParameter("data", IO.File.ReadAllBytes(fileName))
            m.AddDataParameter("cruid", DRARALIOSecurityProvider.CurrentUser.ID)
            m.AddDataParameter("crdat", Now)
            m.PerformInsert()
            LoadDocuments()
        End Sub

        Public Sub RemoveDocument(docId As Integer)
            m_ds.ExcecuteNonQuery("delete from t_doc_document where docid = @id", m_ds.GetNewParameter("@id", docId))
            LoadDocuments()
        End Sub
    End Class

    Public Enum ReportWindowStyle
        NGR
    End Enum

    Public Enum EnumReportAusgabe
        Screen
    End Enum

    Public Class UpdateReportDataSetEventArgs : Inherits EventArgs
        Public Property ReportName As String
        Public Property Data As DataTable
        Public Property UpdatedData As DataTable
    End Class

    ''' <summary>Lists the reports (*.sql) of the area; running one substitutes the SQLParameters
    ''' (@name → value) and @ids (the passed ids joined with ",") into its text, which is run on the
    ''' connection (PostgreSQL); the result, or the UpdatedData the event handler sets, is shown.</summary>
    Public Class FReports : Inherits Form
        Public ReadOnly lstReports As New ListBox With {.Dock = DockStyle.Left, .Width = 180}
        Public ReadOnly cmdRun As New Button With {.Dock = DockStyle.Bottom, .Text = "Anzeigen"}
        Public ReadOnly dgData As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
        Public ReadOnly Property SQLParameters As New Dictionary(Of String, String)
        Public Event UpdateReportDataSetEvent(sender As Object, e As UpdateReportDataSetEventArgs)
        Private ReadOnly m_Folder As String
        Private ReadOnly m_Ids As String()
        Private ReadOnly m_Connection As DbConnection

        Public Sub New(folder As String, area As String, ids As String(), connection As DbConnection, selection As String, user As String, style As ReportWindowStyle, ausgabe As EnumReportAusgabe)
            m_Folder = IO.Path.Combine(folder, area)
            m_Ids = If(ids, {})
            m_Connection = connection
            Text = "Berichte " & area & " (" & user & ")"
            Size = New Size(800, 500)
            Controls.AddRange({dgData, lstReports, cmdRun})
            If IO.Directory.Exists(m_Folder) Then
                lstReports.Items.AddRange(IO.Directory.GetFiles(m_Folder, "*.sql").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
            End If
            If lstReports.Items.Count > 0 Then lstReports.SelectedIndex = 0
            AddHandler cmdRun.Click, Sub() If lstReports.SelectedItem IsNot Nothing Then RunReport(CStr(lstReports.SelectedItem))
        End Sub

        Public Sub RunReport(reportName As String)
            Dim sql As String = IO.File.ReadAllText(IO.Path.Combine(m_Folder, reportName))
            Dim values As New Dictionary(Of String, String)(SQLParameters) From {{"@ids", String.Join(",", m_Ids)}}
            For Each p In values.OrderByDescending(Function(v) v.Key.Length)
                sql = Regex.Replace(sql, Regex.Escape(p.Key) & "\b", p.Value.Replace("$", "$$"), RegexOptions.IgnoreCase)
            Next
            Dim wasOpen As Boolean = m_Connection.State = ConnectionState.Open
            If Not wasOpen Then m_Connection.Open()
            Dim e As New UpdateReportDataSetEventArgs With {.ReportName = reportName, .Data = New DataTable}
            Try
                Using cmd As DbCommand = m_Connection.CreateCommand()
                    cmd.CommandText = sql
                    Using r = cmd.ExecuteReader()
                        e.Data.Load(r)
                    End Using
                End Using
            Finally
                If Not wasOpen Then m_Connection.Close()
            End Try
            RaiseEvent UpdateReportDataSetEvent(Me, e)
            dgData.DataSource = If(e.UpdatedData, e.Data)
            ' Mono's grid generates no column for Byte() (images, e.g. QR codes); add it as .NET does.
            For Each c As DataColumn In CType(dgData.DataSource, DataTable).Columns
                If c.DataType Is GetType(Byte()) AndAlso Not dgData.Columns.Contains(c.ColumnName) Then dgData.Columns.Add(New DataGridViewImageColumn With {.Name = c.ColumnName, .DataPropertyName = c.ColumnName})
            Next
        End Sub
    End Class
End Namespace
