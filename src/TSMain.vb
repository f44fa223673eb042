Imports System.IO
Imports TORTERIO
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure.XMLDocument
Imports TORTERIO.XMLStructure
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports TORTERIO.Scripting
Imports System.Reflection
Imports GarlaRen.Tuerschildmanagement
Imports TORTERIO.TORTERIO2DEngine
Imports TORTERIO.PlugInLib.PlugInManager
Imports TORTERIO.BLL
Imports TORTERIO.BLL.Documents


<PlugInInfoAttribute("Tuerschilder", False, "Tuerschilderstellung.",
                     False, "",
                     True),
SecurityInfoAttribute(New String() {TSMain.ProvidedName})>
Public Class TSMain : Inherits AbstractPlugInUC

    'MUSTER
    Dim m_datasource As TORTERIO.XMLStructure.TORTERIODataSource
    ''' <summary>
    ''' The one non-modal print window, or Nothing when none is open. cmdPrint_Click creates it and
    ''' PrintFormClosed clears it. XMLDocChanged and SelectedGraphElementsChanged pass changes to
    ''' its first control, which they cast to TSAusgabe.
    ''' </summary>
    Dim m_PrintDlg As System.Windows.Forms.Form
    ''' <summary>
    ''' Folder that holds the template files (one "&lt;name&gt;.xml" per template) and EmbedRes.bin.
    ''' The constructor sets it, and because it is Shared, each new instance overwrites the value
    ''' that every instance sees.
    ''' </summary>
    Public Shared m_RootPath As String
    ''' <summary>
    ''' Created in RegisterProvider and stored in the plugin manager under its Name. PublishAll is
    ''' called on it whenever room designations change or the drawing changes.
    ''' </summary>
    Private m_DataProvider As GarlaRen.Tuerschildmanagement.RBezDataProvider
    ''' <summary>
    ''' Fetched once in the constructor. Every later write check (buttons, context menus, document
    ''' dialog) reads this same instance rather than asking again.
    ''' </summary>
    Private m_secPolicy As DRARALIO.DRARALIOSecurityPolicy
    Public Const ProvidedName As String = "Tuerschilder"
    Public Const BerIDTuerschild As Integer = 17

    Private m_PluginManager As TORTERIO.PlugInLib.PlugInManager
    ''' <summary>
    ''' DocCat, DocWID and RKVIdTuerschild are always passed together: to create the document
    ''' category and word in Load, to read the document list, and to open the document dialog.
    ''' </summary>
    Private DocCat As Integer = 2080
    Private DocWID As Integer = 10
    Private RKVIdTuerschild As String = "TuerschildDok"

    ''' <summary>
    ''' Rebuilt for each template during Load: cleared, then filled by Rekursion with the distinct
    ''' liegid values reached from the template's assigned project ids.
    ''' </summary>
    Private m_ListLiegIDs As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Builds the control, takes the security policy and picks the template folder. A configured
    ''' path is used only if that folder exists; otherwise the folder is AppDataPath\Seriesprint.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        m_secPolicy = TORTERIO.BLL.DRARALIO.DRARALIOSecurityProvider.GetInheritedSecPolicy(TSMain.ProvidedName)
        hlp.InitializeHelpNamespaceFromType(GetType(TSMain))
        ' Add any initialization after the InitializeComponent() call.
        Dim rootPath As String = TORTERIO.PropertyService.Get(Of String)("RKVView.SeriesPrint.RootPath", "")
        ' An empty setting and a setting naming a missing folder both fall back to the same path.
        ' For example, a configured folder that is not present on this machine gives
        ' AppDataPath\Seriesprint.
        If rootPath <> String.Empty Then
            If IO.Directory.Exists(rootPath) Then
                m_RootPath = rootPath
            Else
                m_RootPath = IO.Path.Combine(AppDataPath, "Seriesprint")
            End If
        Else
            m_RootPath = IO.Path.Combine(AppDataPath, "Seriesprint")
        End If
    End Sub
    ''' <summary>
    ''' Fills the whole view. CheckDataSource runs first because the provider, the lookups and every
    ''' query use m_datasource. The copy handler calls this method again, so each step must survive
    ''' a second run: the header and grid columns skip themselves, the provider is replaced by name,
    ''' and existing list items are not added twice.
    ''' </summary>
    Private Sub TSMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            CheckDataSource()
            LoadHeader()
            RegisterProvider()
            lookupBez4.ds = m_datasource
            lookupBez5.ds = m_datasource
            m_PluginManager = PlugInManager

            'MUSTER ANFANG
            If IO.Directory.Exists(m_RootPath) Then
                ' Only *.xml files directly in the root folder are read, so EmbedRes.bin and any
                ' subfolders are not picked up as templates.
                Dim files() As String = Directory.GetFiles(m_RootPath, "*.xml")
                For Each f As String In files

                    Dim doc As SerienDruckDokument
                    ' A file that cannot be read is reported and left out; the other templates still load.
                    Try
                        doc = LoadDocument(f)
                    Catch ex As Exception
                        LogHandler.ShowError(GetType(TSMain), "Fehler beim Laden von " & Path.GetFileName(f) & vbNewLine & ex.Message, ex)
                        Continue For
                    End Try

                    ' The file name wins over the stored name. LoadDocument already renames when
                    ' the two differ ignoring case; this check is case-sensitive, so case-only
                    ' differences are fixed here. For example, "Büro.xml" holding the name "BÜRO"
                    ' passes LoadDocument unchanged, then becomes "Büro" and is saved.
                    Dim temp As String = System.IO.Path.GetFileNameWithoutExtension(f)
                    If temp <> doc.Name Then
                        doc.Name = temp
                        SaveDocument(doc)
                    End If

                    'ListLiegenIDs leeren
                    m_ListLiegIDs.Clear()

                    'Selektieren der Liegenschaften von Türschild
                    Dim sql As String = ""
                    ' Splits the ';'-separated rkvids column of this template's assignment rows
                    ' into one row per part, dropping empty parts. Single quotes in the name are
                    ' doubled. For example, rkvids "12;34;" yields the rows 12 and 34.
                    sql &= "select  split.PNR as fmsprojectids" & vbNewLine
                    sql &= "from T_TS_LIEGZUWEISUNG" & vbNewLine
                    sql &= " cross apply dbo.spSplitString(rkvids,';') as split" & vbNewLine
                    sql &= "where tuerschildname='" & temp.Replace("'", "''") & "'" & vbNewLine
                    sql &= " and len(split.PNR) > 0" & vbNewLine

                    Dim dt As DataTable = m_datasource.RunQuery(sql)
                    For Each dr As DataRow In dt.Rows
                        ' Each part must convert to Integer. A non-numeric part throws here, which
                        ' ends the whole Load through its outer Catch.
                        Rekursion(CInt(dr("fmsprojectids")))
                    Next

                    'Schaut die Berechtigungen von allen Liegenschaften an und wenn mind. eine
                    'Liegenschaft Lesberechtigt ist dann füge die Türschildelemente der Liste
                    'hinzu
                    Dim LiegBer As Boolean = False
                    ' One readable Liegenschaft is enough to set LiegBer. The loop still checks
                    ' all of them, which does not change the result. A Nothing policy counts as
                    ' not readable.
                    For Each lid As String In m_ListLiegIDs
                        Dim liegSecPolicy As DRARALIO.DRARALIOSecurityPolicy
                        liegSecPolicy = TORTERIO.BLL.DRARALIO.DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend(ProvidedName, lid)
                        If Not liegSecPolicy Is Nothing Then
                            If liegSecPolicy.AllowRead Then
                                LiegBer = True
                            End If
                        End If
                    Next

                    'Fügt die Türschildlemente mit der Berechtigung in die Liste ein
                    If LiegBer = True Or m_ListLiegIDs.Count = 0 Then
                        If Not Me.lstDoc.Items.ContainsKey(doc.Key) Then 'MUSTER
                            ' The item's key and text are both doc.Name, and its Tag holds the
                            ' file path. cmdAdd stores the document object in Tag instead, so
                            ' every handler checks whether Tag is a String before loading.
                            Dim lstElem As ListViewItem = Me.lstDoc.Items.Add(doc.Name, doc.Name, "")
                            ' The sub-items get names so that cmdEdit_Click can update them by
                            ' name instead of by position.
                            lstElem.SubItems.Add(doc.Beschreibung).Name = "BESCHR"
                            lstElem.SubItems.Add(doc.Datum).Name = "DATUM"
                            lstElem.SubItems.Add(doc.Version).Name = "VERSION"
                            lstElem.Tag = f
                        End If
                    End If
                    doc = Nothing
                Next
            End If

            'Stellt sicher, dass nur bei selektierten Items gedruckt, geändert oder gelöscht werden kann.
            Me.InitializeControlState()

            ' Same rule as lstDoc_SelectedIndexChanged: delete and edit need a selection and write
            ' permission, print needs only a selection, and save needs only write permission.
            Me.cmdDelete.Enabled = Me.lstDoc.SelectedItems.Count > 0 AndAlso m_secPolicy.AllowWrite
            Me.cmdEdit.Enabled = Me.lstDoc.SelectedItems.Count > 0 AndAlso m_secPolicy.AllowWrite
            Me.cmdPrint.Enabled = Me.lstDoc.SelectedItems.Count > 0
            Me.cmdSave.Enabled = m_secPolicy.AllowWrite
            ' The shared data source field on SerienDruckScriptExtender is pointed at this
            ' plugin's data source.
            SerienDruckScriptExtender.m_ds = m_datasource
            GC.Collect()
            GC.WaitForPendingFinalizers()

            LoadLookupColors()

            ' If the drawing already has a selection when the view opens, the room panel is set up
            ' for it at once instead of waiting for the next selection change.
            If Not XMLDoc.CurrentXMLDoc Is Nothing Then
                If CType(XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects, ArrayList).Count > 0 Then
                    Me.SelectedGraphElementsChanged(XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects)
                End If
            End If

            ' The grid's columns are defined by hand in LoadStrukturDokumente, so auto-generation
            ' is turned off before the data is bound.
            Me.dgDokumente.AutoGenerateColumns = False
            ' The category and the word are created first, so that the document list read below
            ' has them.
            TORTERIO.BLL.FMDocuments.CreateCategory(m_datasource, DocCat, RKVIdTuerschild, "", ProvidedName)
            TORTERIO.BLL.FMDocuments.CreateWord(m_datasource, DocCat, DocWID, ProvidedName)
            LoadStrukturDokumente()
            LoadDatenDokumente()
            ' Runs last. Any exception in an earlier step skips it, leaving the context menus in
            ' their designer state.
            LoadBerechtigung()

        Catch ex As Exception
            ' Any failure in the steps above skips the rest of them and shows only this message,
            ' without details.
            MsgBox(("Fehler beim Laden!"), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the header with help and report handlers. The guard keeps a second run from stacking
    ''' headers or attaching the handlers twice.
    ''' </summary>
    Private Sub LoadHeader()
        ' A reload (after a copy) keeps the header it already has.
        If Me.panTop.Controls.OfType(Of PlugInLib.ucHeader).Any Then Exit Sub
        Dim header As New PlugInLib.ucHeader
        Me.panTop.Controls.Add(header)
        header.Title = "Türschilder"
        header.ShowReports = True

        AddHandler header.HelpClicked, AddressOf cmdHelp_Click
        AddHandler header.ReportClicked, AddressOf Reports_Click

        header.Dock = DockStyle.Fill
    End Sub

    ''' <summary>
    ''' Prepares the host form. The minimum size is the control's own plus 10 in width and 30 in
    ''' height. Icon failures are ignored so they cannot stop the load.
    ''' </summary>
    Private Sub InitializeControlState()
        SuspendLayout()
        Me.BackColor = Color.White
        ContainerFormMenu.Visible = False
        ContainerForm.MinimumSize = New Size(Me.MinimumSize.Width + 10, Me.MinimumSize.Height + 30)


        Try
            ContainerForm.Icon = Icon.FromHandle(My.Resources.PlugInIcon.GetHicon)
        Catch ex As Exception
        End Try
        ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' On failure the error is logged and m_datasource keeps its previous value, which is Nothing
    ''' on the first load. The next step that uses it then throws inside Load's Catch.
    ''' </summary>
    Private Sub CheckDataSource()
        Try
            m_datasource = TORTERIO.XMLStructure.XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource)
        Catch ex As Exception
            'Datenbankserver nicht bekannt! Sie können diese Plugin nicht verwenden.
            LogHandler.ShowError(GetType(TSMain), "Datenbankserver nicht bekannt! Sie können diese Plugin nicht verwenden." & vbNewLine & ex.Message, ex)
        End Try
    End Sub
    ''' <summary>
    ''' Replaces an existing provider with the same name instead of adding it, so that running Load
    ''' again does not throw on a duplicate key.
    ''' </summary>
    Private Sub RegisterProvider()
        m_DataProvider = New RBezDataProvider(PlugInManager, m_datasource)
        If PlugInManager.ElementsDataProviders.ContainsKey(m_DataProvider.Name) Then
            PlugInManager.ElementsDataProviders(m_DataProvider.Name) = m_DataProvider
        Else
            PlugInManager.ElementsDataProviders.Add(m_DataProvider.Name, m_DataProvider)
        End If
    End Sub

    ''' <summary>
    ''' The context menus need write permission and a GroupLevel of 100 or below. For example,
    ''' AllowWrite with GroupLevel 150 disables both menus.
    ''' </summary>
    Private Sub LoadBerechtigung()
        Try
            'Berechtigung
            If m_secPolicy.AllowWrite = True And m_secPolicy.GroupLevel <= 100 Then
                cmsDokumente.Enabled = True
                Me.cms.Enabled = True
            Else
                cmsDokumente.Enabled = False
                Me.cms.Enabled = False
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), "Fehler bei der Berechtigung " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks the fmsProject tree down from the given id. If the id resolves to Liegenschaft data,
    ''' its liegid is added once and only the first child row is followed. Otherwise every child is
    ''' visited. For example, a group 5 with children 7 and 8 that are both Liegenschaften adds both
    ''' liegids. Errors are logged per call and not rethrown, so the list can end up partial.
    ''' </summary>
    Private Sub Rekursion(fmsProjectID As Integer)

        Try
            Dim dt As DataTable
            'Beispiel: Strucktur Gruppe -> Bestand -> Liegenschaft -> Gebäude -> Etage -> Raum

            'abfrage auf Liegdaten
            dt = TORTERIO.BLL.FMLiegenschaftsLayer.GetLiegdatenByFmsProjectIDLiegid _
(m_datasource, fmsProjectID)

            ' A row means the id itself resolves to a Liegenschaft. The Contains check also stops
            ' the walk from descending below one that was already seen.
            If dt.Rows.Count > 0 Then
                'Liegenschaft
                If Not m_ListLiegIDs.Contains(dt.Rows(0)("liegid")) Then
                    'wenn Liegid nicht in der Liste dann hinzufügen

                    m_ListLiegIDs.Add(dt.Rows(0)("liegid"))
                    'Abfrage ob es Bestände in der Liegenschaft gibt
                    Dim sqlStr As String = "select id " & " from fmsProject where parentid ='" _
& fmsProjectID & "'"
                    ' GetFirstRow returns at most one child, so only that child is walked here.
                    Dim dr As DataRow = m_datasource.GetFirstRow(sqlStr)
                    If Not dr Is Nothing Then
                        'Falls es Bestände gibt, ruft die Rekusions funktrion auf
                        Rekursion(dr("id"))
                    End If
                End If

            Else
                'Strucktur bis zur Liegenschaft abfragen
                Dim sqlString As String = "select id " & " from fmsProject where parentid ='" _
& fmsProjectID & "'"
                ' Not a Liegenschaft yet: descend into every child until Liegenschaften are
                ' reached. The walk ends at nodes without children.
                dt = m_datasource.RunQuery(sqlString)

                For Each dr As DataRow In dt.Rows
                    Rekursion(CInt(dr("id")))

                Next
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), "Fehler in der Rekursion " & vbNewLine & ex.Message, ex)
        End Try
    End Sub


    ''' <summary>
    ''' Rewrites every listed template with a plain BinaryFormatter, not the compressed format that
    ''' SaveDocument writes. LoadDocument reads such files through its fallback branch. Items whose
    ''' Tag is still a path are loaded first, and that load can itself re-save the file.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            Dim formatter As New BinaryFormatter
            formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
            Dim _stream As FileStream

            For Each Item As ListViewItem In lstDoc.Items
                Dim CurrentElementFile As String = Path.Combine(m_RootPath, Item.Text & ".xml")
                Dim doc As Object = If(TypeOf Item.Tag Is String, LoadDocument(CStr(Item.Tag)), Item.Tag)

                If Not Directory.Exists(m_RootPath) Then
                    Directory.CreateDirectory(m_RootPath)
                End If
                If File.Exists(CurrentElementFile) Then
                    File.Delete(CurrentElementFile)
                End If

                ' CreateNew throws if the file exists, which is why any existing file is deleted
                ' just before.
                _stream = New FileStream(CurrentElementFile, FileMode.CreateNew, FileAccess.ReadWrite)
                formatter.Serialize(_stream, doc)
                _stream.Close()
                _stream.Dispose()

            Next
            MsgBox(("Schemata erfolgreich gespeichert!"), MsgBoxStyle.Information, "Speichern...")

        Catch ex As Exception
            MsgBox(("Bei der Speicherung ist ein Fehler aufgetreten!"), MsgBoxStyle.Critical, "Fehler...")
        End Try
    End Sub

    ''' <summary>
    ''' Edits the selected template in a modal dialog. The button is enabled only with a selection,
    ''' so SelectedItems(0) exists. TSbearbeiten works on the document object, and nothing is
    ''' written unless it reports PropertyChanged.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
Handles cmdEdit.Click
        Dim doc As SerienDruckDokument

        If TypeOf Me.lstDoc.SelectedItems(0).Tag Is String Then
            doc = LoadDocument(CStr(Me.lstDoc.SelectedItems(0).Tag))
        Else
            doc = CType(Me.lstDoc.SelectedItems(0).Tag, SerienDruckDokument)
        End If

        Dim diag As New System.Windows.Forms.Form
        Dim edit As New TSbearbeiten(doc)

        ' The dialog is 80 wider and 110 higher than the editor control, leaving room for the
        ' window frame.
        diag.Width = edit.Width + 80
        diag.Height = edit.Height + 110
        diag.Icon = My.Resources.alsavex_24
        diag.Text = ("RKV-View Seriendruckelement hinzufügen ...")
        diag.Controls.Add(edit)
        edit.Dock = DockStyle.Fill
        diag.StartPosition = FormStartPosition.CenterParent
        diag.ShowDialog(Me)
        If edit.PropertyChanged Then
            Dim curr As ListViewItem = Me.lstDoc.SelectedItems(0)
            ' On a rename, the database assignment is moved by passing the new name and the item's
            ' current name. The item is then re-keyed and its Tag becomes the edited object, so
            ' later actions use the new name.
            If curr.Name <> doc.Name Then 'MUSTER ANFANG
                'Datenbank Liegenschaftsbezug
                Dblayer.UpdateTuerschildname(m_datasource, doc.Name, curr.Name)
                curr.Name = doc.Name
                curr.Text = doc.Name
                curr.Tag = doc
            End If

            curr.SubItems("BESCHR").Text = doc.Beschreibung
            curr.SubItems("DATUM").Text = doc.Datum
            curr.SubItems("VERSION").Text = doc.Version
            ' The file under the name the editor opened with goes; the document is saved under its name.
            If File.Exists(Path.Combine(m_RootPath, doc.Name_alt & ".xml")) Then
                File.Delete(Path.Combine(m_RootPath, doc.Name_alt & ".xml"))
            End If
            SaveDocument(doc)
            doc = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Creates an empty template. The name must contain no invalid file-name characters and must
    ''' not already exist as a file in the root folder. The new document is saved at once, and its
    ''' object is kept in Tag.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        If CheckInvalidPathChars(txtElemName.Text) Then
            If File.Exists(Path.Combine(m_RootPath, txtElemName.Text & ".xml")) Then
                MsgBox("Name ist bereits vorhanden", MsgBoxStyle.Critical)
                Exit Sub
            End If
            Dim doc As New SerienDruckDokument
            doc.Name = txtElemName.Text
            Dim lstElem As ListViewItem = Me.lstDoc.Items.Add(doc.Name, doc.Name, "")
            lstElem.Tag = doc
            lstElem.SubItems.Add("").Name = "BESCHR"
            lstElem.SubItems.Add("").Name = "DATUM"
            lstElem.SubItems.Add("").Name = "VERSION"
            txtElemName.Text = ""
            SaveDocument(doc)
            doc = Nothing
        Else
            MsgBox(("Bitte geben Sie einen korrekten Namen ein! Ungültige zeichen / \ : ? > < |."), MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Removes the file, then the list item, then the template's Liegenschaft assignments in the
    ''' database, all keyed by the item's Name.
    ''' </summary>
    Private Sub cmdDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click
        If MsgBox("Wollen Sie das Schema wirklich löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            Dim str As String = Me.lstDoc.SelectedItems(0).Name
            File.Delete(m_RootPath & "\" & str & ".xml")

            Me.lstDoc.SelectedItems(0).Remove()

            'Löschen der Liegschaftszuordnung auf der Datenbank
            Dblayer.DeleteLiegenschaftszuweisung(m_datasource, str)

        End If
    End Sub

    ''' <summary>
    ''' Allows only one print window; a second click brings the open one to the front. The embedded
    ''' resources are loaded before TSAusgabe is built and stay loaded until the window closes.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        If m_PrintDlg IsNot Nothing Then
            m_PrintDlg.BringToFront()
            Exit Sub
        End If

        LoadEmbeddedRessources()
        m_PrintDlg = New System.Windows.Forms.Form()
        Dim doc As SerienDruckDokument
        If TypeOf Me.lstDoc.SelectedItems(0).Tag Is String Then
            doc = LoadDocument(CStr(Me.lstDoc.SelectedItems(0).Tag))
        Else
            doc = CType(Me.lstDoc.SelectedItems(0).Tag, SerienDruckDokument)
        End If
        Dim edit As New TSAusgabe(doc, m_datasource, m_secPolicy, PlugInManager)
        ' The window is 35 higher than the TSAusgabe control and cannot be made smaller than that.
        m_PrintDlg.Size = New Size(edit.Size.Width, edit.Size.Height + 35)
        m_PrintDlg.MinimumSize = m_PrintDlg.Size
        m_PrintDlg.Icon = My.Resources.alsavex_24
        m_PrintDlg.Text = ("RKV-View")
        m_PrintDlg.Controls.Add(edit)
        edit.Dock = DockStyle.Fill
        m_PrintDlg.StartPosition = FormStartPosition.CenterParent
        ' Runs as the window starts to close, and resets the state so that the next print click
        ' builds a new window.
        AddHandler m_PrintDlg.FormClosing, AddressOf Me.PrintFormClosed
        m_PrintDlg.Show()

    End Sub

    ''' <summary>
    ''' Clearing m_PrintDlg also stops the drawing event handlers from forwarding to a closed
    ''' window. The shared resources are then released.
    ''' </summary>
    Private Sub PrintFormClosed(sender As Object, e As FormClosingEventArgs)
        m_PrintDlg = Nothing
        DestroyEmbeddedResources()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    ''' <summary>
    ''' Writes the document in the compressed format to "&lt;Name&gt;.xml", creating the folder if
    ''' needed and replacing any existing file, because CreateNew requires the file to be absent.
    ''' </summary>
    Private Sub SaveDocument(doc As SerienDruckDokument) 'MUSTER ANFANG
        Dim CurrentElementFile As String = Path.Combine(m_RootPath, doc.Name & ".xml")
        If Not Directory.Exists(m_RootPath) Then
            Directory.CreateDirectory(m_RootPath)
        End If
        If File.Exists(CurrentElementFile) Then
            File.Delete(CurrentElementFile)
        End If

        Using _stream As New System.IO.FileStream(CurrentElementFile, FileMode.CreateNew, FileAccess.ReadWrite)
            DocumentHelper.SerializeAndCompressData(_stream, doc)
            _stream.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Reads the compressed format first. On any failure it reopens the file and reads the plain
    ''' binary format, the one cmdSave_Click writes. Both reads use SeriesPrintBinder. A failure in
    ''' the fallback read goes to the caller.
    ''' </summary>
    Private Function LoadDocument(ByVal file As String) As SerienDruckDokument
        Dim formatter As New BinaryFormatter
        formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
        Dim Binder As New SeriesPrintBinder
        formatter.Binder = Binder

        Dim doc As SerienDruckDokument = Nothing
        Try
            Using _stream As New System.IO.FileStream(file, FileMode.Open, FileAccess.Read)
                doc = CType(DocumentHelper.DeSerializeAndDeCompressData(formatter, _stream),
SerienDruckDokument)
                _stream.Close()
            End Using

        Catch ex As Exception
            'Alt
            Using _stream As New System.IO.FileStream(file, FileMode.Open, FileAccess.Read)
                doc = CType(formatter.Deserialize(_stream), SerienDruckDokument)
                _stream.Close()
            End Using
        End Try
        ' The comparison ignores case. Only when the names differ is the file re-saved, and then
        ' in the compressed format, so a plain-format file whose stored name already matches stays
        ' in the plain format.
        If Not doc.Name.ToUpper = IO.Path.GetFileNameWithoutExtension(file).ToUpper Then
            doc.Name = IO.Path.GetFileNameWithoutExtension(file)
            SaveDocument(doc)
        End If
        Return doc
    End Function
    ''' <summary>
    ''' Fills the shared EResMan.Ressources for the print window and the resource editor. It starts
    ''' from an empty dictionary, so a missing EmbedRes.bin leaves an empty set. Like LoadDocument,
    ''' it tries the compressed format first, then the plain one.
    ''' </summary>
    Private Sub LoadEmbeddedRessources()
        EResMan.Ressources = New Dictionary(Of String, EResBase)
        If File.Exists(Path.Combine(m_RootPath, "EmbedRes.bin")) Then
            Dim formatter As New BinaryFormatter
            formatter.AssemblyFormat = System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple
            Dim Binder As New SeriesPrintBinder
            formatter.Binder = Binder

            Try
                Using _stream As New System.IO.FileStream(Path.Combine(m_RootPath,
"EmbedRes.bin"), FileMode.Open, FileAccess.Read)
                    EResMan.Ressources =
CType(DocumentHelper.DeSerializeAndDeCompressData(formatter, _stream),
Dictionary(Of String, EResBase))
                    _stream.Close()
                End Using
            Catch ex As Exception
                'Alt
                Using _stream As New System.IO.FileStream(Path.Combine(m_RootPath,
"EmbedRes.bin"), FileMode.Open, FileAccess.Read)
                    EResMan.Ressources =
CType(formatter.Deserialize(_stream), Dictionary(Of String, EResBase))
                    _stream.Close()
                End Using
            End Try
        End If
    End Sub

    ''' <summary>
    ''' After this call EResMan.Ressources is Nothing, so every use must be preceded by
    ''' LoadEmbeddedRessources, as cmdPrint_Click and cmdRes_Click do.
    ''' </summary>
    Private Sub DestroyEmbeddedResources()
        EResMan.Ressources = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Private Sub lstDoc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDoc.SelectedIndexChanged
        Me.cmdDelete.Enabled = Me.lstDoc.SelectedItems.Count > 0 AndAlso m_secPolicy.AllowWrite
        Me.cmdEdit.Enabled = Me.lstDoc.SelectedItems.Count > 0 AndAlso m_secPolicy.AllowWrite
        Me.cmdPrint.Enabled = Me.lstDoc.SelectedItems.Count > 0
        Me.cmdSave.Enabled = m_secPolicy.AllowWrite
    End Sub

    ''' <summary>
    ''' Whitespace alone does not enable the add button. The characters in the name are checked only
    ''' at click time, by CheckInvalidPathChars.
    ''' </summary>
    Private Sub txtElemName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtElemName.TextChanged
        If txtElemName.Text.Trim.Length > 0 Then
            Me.cmdAdd.Enabled = True
        Else
            Me.cmdAdd.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the name is usable as a file name. For example, "Raum:1" contains ':',
    ''' which Windows forbids in file names, so it returns False.
    ''' </summary>
    Public Shared Function CheckInvalidPathChars(name As String) As Boolean
        For Each ContainedChar As Char In Path.GetInvalidFileNameChars
            If name.Contains(ContainedChar) Then
                Return False 'name is not valid
            End If
        Next

        Return True
    End Function

    'MUSTER ENDE

    Public Overrides Sub XMLDocChanged(CurrXMLDoc As XMLDocument.XMLDoc)
        ' When the drawing changes, an open print window reloads its initial data, the colour
        ' lookup is read again and the provider republishes all elements.
        If Not m_PrintDlg Is Nothing Then
            CType(m_PrintDlg.Controls(0), TSAusgabe).LoadInitialData()
        End If
        LoadLookupColors()
        m_DataProvider.PublishAll(XMLDocument.XMLDoc.CurrentXMLDoc)
    End Sub

    Public Overrides Sub SelectedGraphElementsChanged(Elements As TORTERIOCollections.TORTERIOHashArrayList)
        ' An open print window receives the RKV ids of the selection for "NETTOFLAECHE", as an SQL
        ' IN list.
        If Not m_PrintDlg Is Nothing Then
            Dim Rkvids As String = BLL.Common.ObjectKeyProvider.GetRKVIds_FromCurrentSel_SQLIn _
         ("NETTOFLAECHE")
            CType(m_PrintDlg.Controls(0), TSAusgabe).SelectionChanged(Rkvids)
        End If

        ' The floor policy comes from the floors of the selected rooms. It is computed before the
        ' element check, so it is computed even when nothing is selected.
        Dim passedIDs() As String = BLL.Common.ObjectKeyProvider.GetFloorIds_FromROOMs_Arr()
        Dim floorSecPolicy As DRARALIO.DRARALIOSecurityPolicy
        floorSecPolicy = DRARALIO.DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend _
            (ProvidedName, passedIDs)

        If Not Elements Is Nothing AndAlso Elements.Count > 0 Then
            'greift nur auf Räume zu
            Dim raumIDs As New List(Of String)

            For Each el As TORTERIOGraphObjects.ISHGBase In Elements 'ID in der DB
                ' Only elements with GewerkID 49 are collected as rooms. Other selected elements
                ' leave the room panel unaffected.
                If el.GewerkID = 49 Then
                    raumIDs.Add(el.RKVId)
                End If
            Next

            If raumIDs.Count > 0 Then
                ' For example, three rooms give "3 Räume gewählt". The editing controls follow the
                ' floor policy's write permission, not m_secPolicy.
                Me.lblRaumbez.Text = raumIDs.Count & " Räume gewählt"

                If floorSecPolicy.AllowWrite Then
                    Me.cmdRBezSave.Enabled = True
                    Me.cmdRBezClear.Enabled = True
                    Me.txtRBez.Enabled = True
                    Me.txtRBez2.Enabled = True
                    Me.lookupBez4.Enabled = True
                    Me.lookupBez5.Enabled = True
                    Me.cmbRoomColor.Enabled = True
                Else
                    Me.cmdRBezSave.Enabled = False
                    Me.cmdRBezClear.Enabled = False
                    Me.txtRBez.Enabled = False
                    Me.txtRBez2.Enabled = False
                    Me.lookupBez4.Enabled = False
                    Me.lookupBez5.Enabled = False
                    Me.cmbRoomColor.Enabled = False
                End If

                'Raumbez aus dem Raum lesen
                Me.txtRBez.Tag = raumIDs
                LoadRBez()
            Else
                ' A selection without rooms resets the panel in the same way as an empty selection
                ' below.
                Me.lblRaumbez.Text = "kein Raum gewählt"
                Me.txtRBez.Tag = Nothing
                Me.txtRBez.Text = ""
                Me.txtRBez.Enabled = False
                Me.txtRBez2.Enabled = False
                Me.lookupBez4.Enabled = False
                Me.lookupBez5.Enabled = False
                Me.cmbRoomColor.Enabled = False
                Me.cmdRBezSave.Enabled = False
                Me.cmdRBezClear.Enabled = False
            End If
        Else
            Me.lblRaumbez.Text = "kein Raum gewählt"
            Me.txtRBez.Tag = Nothing
            Me.txtRBez.Text = ""
            Me.txtRBez.Enabled = False
            Me.txtRBez2.Enabled = False
            Me.lookupBez4.Enabled = False
            Me.lookupBez5.Enabled = False
            Me.cmbRoomColor.Enabled = False
            Me.cmdRBezSave.Enabled = False
            Me.cmdRBezClear.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The resource editor runs modally between loading and releasing the shared resources.
    ''' </summary>
    Private Sub cmdRes_Click(sender As Object, e As EventArgs) Handles cmdRes.Click
        LoadEmbeddedRessources()
        Dim frm As New FResEditor
        frm.ShowDialog(ParentForm)
        DestroyEmbeddedResources()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs)
        PlugInLib.PlugInManager.ShowHelp(Me, "ms-its:hilfesystem.chm::/Tuerschilder.chm::/Tuerschilder.htm#TuerUeberschrift")
    End Sub

    ''' <summary>
    ''' Copies the selected template's file to "&lt;name&gt;_Copy.xml" and reruns Load to list it.
    ''' File.Copy throws if the copy already exists, and that error is logged. The copy gets no
    ''' database assignment, so Load shows it to every user. LoadDocument then replaces the copy's
    ''' stored name with its file name and saves it.
    ''' </summary>
    Private Sub cmnuCopyTuerschild_Click(sender As Object, e As EventArgs) Handles cmnuCopyTuerschild.Click
        Try

            If Me.lstDoc.SelectedItems.Count > 0 Then
                If MsgBox("Wollen Sie das Türschild wirklich kopieren?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim TuerschildName = Me.lstDoc.SelectedItems(0).Name
                    Dim directoryPath = m_RootPath
                    Dim filePath = System.IO.Path.Combine(directoryPath, TuerschildName & ".xml")
                    Dim filePathCopy = System.IO.Path.Combine(directoryPath, TuerschildName & "_Copy" & ".xml")

                    If System.IO.File.Exists(filePath) Then
                        System.IO.File.Copy(filePath, filePathCopy)
                        TSMain_Load(Me, Nothing)
                    End If
                End If
            Else
                MsgBox("Bitte wählen Sie ein Türschild aus.", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), "Fehler beim Kopieren des Türschildes " & vbNewLine & ex.Message, ex)
        End Try

    End Sub

#Region "RBez"
    ''' <summary>
    ''' Binds the room colour combo to the lookup rows, by NAME for display and ID for the value.
    ''' Errors are swallowed, so the combo keeps its previous source.
    ''' </summary>
    Private Sub LoadLookupColors()
        Try
            Dim dt As DataTable = m_datasource.RunQuery("SELECT * FROM T_FM_LOOKUP WHERE BEREICH='TS' AND SUBBEREICH='ROOM_COLOR' ORDER BY NAME")
            Me.cmbRoomColor.DisplayMember = "NAME"
            Me.cmbRoomColor.ValueMember = "ID"
            Me.cmbRoomColor.DataSource = dt
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Merges the designations of all selected rooms. Equal values are shown. Text fields that
    ''' differ show a warning text, and lookups that differ get "-1". Empty values never count as a
    ''' difference: room A "" and room B "Lager" give "Lager". Rooms without a row are skipped. The
    ''' colour is taken from the last room that has one.
    ''' </summary>
    Private Sub LoadRBez()
        Try
            Dim s1 As String = String.Empty
            Dim s2 As String = String.Empty
            Dim b4 As String = String.Empty
            Dim b5 As String = String.Empty
            Dim colorId As Integer = -1

            Dim RKVIds As List(Of String) = CType(Me.txtRBez.Tag, List(Of String))
            If Not RKVIds Is Nothing Then
                For Each RKVId As String In RKVIds
                    Dim dr As DataRow = SelectRaumbez(m_datasource, RKVId)
                    If Not dr Is Nothing Then

                        Dim temp As String = dr("BEZ").ToString()
                        If s1 = String.Empty Then
                            'first
                            s1 = temp
                        Else
                            'second
                            If s1 <> temp Then
                                s1 = "Raumbezeichnungen variieren! Wenn Sie speichern werden alle Bezeichnungen durch den eingegebenen Wert ersetzt."
                            End If
                        End If

                        temp = dr("BEZ2").ToString()
                        If s2 = String.Empty Then
                            'first
                            s2 = temp
                        Else
                            'second
                            If s2 <> temp Then
                                s2 = "Raumbezeichnungen variieren! Wenn Sie speichern werden alle Bezeichnungen durch den eingegebenen Wert ersetzt."
                            End If
                        End If
                        temp = dr("BEZ4").ToString()
                        If b4 = String.Empty Then
                            'first
                            b4 = If(TORTERIO.BLL.FMCommon.IsSomething(temp), temp, String.Empty)
                        Else
                            'second
                            If b4 <> temp Then
                                b4 = "-1"
                            End If
                        End If
                        temp = dr("BEZ5").ToString()
                        If b5 = String.Empty Then
                            'first
                            b5 = If(TORTERIO.BLL.FMCommon.IsSomething(temp), temp, String.Empty)
                        Else
                            'second
                            If b5 <> temp Then
                                b5 = "-1"
                            End If
                        End If
                        If dr("COLOR_ID").ToString <> String.Empty Then
                            colorId = CInt(dr("COLOR_ID"))
                        End If
                    End If
                Next
                Me.txtRBez.Text = s1
                Me.txtRBez2.Text = s2
                Me.lookupBez4.SelectedValue = b4
                Me.lookupBez5.SelectedValue = b5
                Me.cmbRoomColor.SelectedValue = colorId
                ' -1 is no colour. On Mono a bound combo answers the first -1 with its first item, so it is cleared again.
                If colorId = -1 Then Me.cmbRoomColor.SelectedIndex = -1
            End If
        Catch ex As Exception
            MsgBox("Fehler beim laden der Raumbezichnungen." & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Raumbezeichnungen...")
        End Try
    End Sub

    ''' <summary>
    ''' Writes the panel's values to every selected room. A Nothing Tag makes the loop throw, which
    ''' the Catch reports. Republishing afterwards makes the drawing show the new designations.
    ''' </summary>
    Private Sub cmdRBezSave_Click(sender As Object, e As EventArgs) Handles cmdRBezSave.Click
        Try
            Dim RKVIds As List(Of String) = CType(Me.txtRBez.Tag, List(Of String))
            For Each RKVId As String In RKVIds
                ' No selected colour becomes -1, which SaveRaumbez stores as NULL.
                Dim colorId As Integer = If(Not cmbRoomColor.SelectedValue Is Nothing, CInt(cmbRoomColor.SelectedValue), -1)
                SaveRaumbez(m_datasource, RKVId, txtRBez.Text, txtRBez2.Text, lookupBez4.SelectedValue, lookupBez5.SelectedValue, colorId)
            Next
            m_DataProvider.PublishAll(XMLDocument.XMLDoc.CurrentXMLDoc)
            MsgBox("Daten wurden erfolgreich gespeichert!", MsgBoxStyle.Information, "Raumbezeichnungen...")
        Catch ex As Exception
            MsgBox("Fehler beim speichern der Raumbezichnungen." & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Raumbezeichnungen...")
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the designation rows of all selected rooms. Only the two text boxes are cleared; the
    ''' lookups and the colour combo keep their values.
    ''' </summary>
    Private Sub cmdRBezClear_Click(sender As Object, e As EventArgs) Handles cmdRBezClear.Click
        Try
            Dim RKVIds As List(Of String) = CType(Me.txtRBez.Tag, List(Of String))
            For Each RKVId As String In RKVIds
                DeleteRaumbez(m_datasource, RKVId)
            Next
            Me.txtRBez.Text = ""
            Me.txtRBez2.Text = ""
            m_DataProvider.PublishAll(XMLDocument.XMLDoc.CurrentXMLDoc)
            MsgBox("Daten wurden erfolgreich gelöscht!", MsgBoxStyle.Information, "Raumbezeichnungen...")

        Catch ex As Exception
            MsgBox("Fehler beim löschen der Raumbezichnungen." & vbNewLine & ex.Message, MsgBoxStyle.Critical, "Raumbezeichnungen...")
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first designation row for the room, or Nothing when there is none.
    ''' </summary>
    Private Function SelectRaumbez(ds As XMLStructure.TORTERIODataSource, RKVId As String) As DataRow
        Dim dt As DataTable = ds.RunQuery("SELECT * FROM T_FM_RAUM_BEZ WHERE RKV_ID='" & Replace(RKVId, "'", "''") & "'")
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            Return dt.Rows(0)
        Else
            Return Nothing
        End If
    End Function

    Private Sub DeleteRaumbez(ds As XMLStructure.TORTERIODataSource, RKVId As String)
        ds.ExcecuteNonQuery("DELETE FROM T_FM_RAUM_BEZ WHERE RKV_ID='" & Replace(RKVId, "'", "''") & "'")
    End Sub

    ''' <summary>
    ''' Inserts or updates one room's row. Empty bez2, bez4 and bez5 and a colour of -1 are stored
    ''' as NULL, while BEZ keeps an empty string.
    ''' </summary>
    Private Sub SaveRaumbez(ds As XMLStructure.TORTERIODataSource, RKVId As String, Bez As String, bez2 As String, bez4 As String, bez5 As String, colorId As Integer)
        Dim params As New List(Of System.Data.Common.DbParameter)
        params.Add(ds.GetNewParameter("@bez", If(Bez = String.Empty, String.Empty, Bez)))
        params.Add(ds.GetNewParameter("@bez2", If(bez2 <> String.Empty, bez2, DBNull.Value)))
        params.Add(ds.GetNewParameter("@bez4", If(bez4 <> "", bez4, DBNull.Value)))
        params.Add(ds.GetNewParameter("@bez5", If(bez5 <> "", bez5, DBNull.Value)))
        params.Add(ds.GetNewParameter("@colorId", If(colorId = -1, DBNull.Value, colorId)))

        Dim safeRKVId As String = Replace(RKVId, "'", "''")
        Dim sql As String = ""
        ' A missing row makes GetValue & "" an empty string, which selects INSERT. For example, a
        ' room without a row is inserted with all five values.
        If (ds.GetValue("SELECT RKV_ID FROM  T_FM_RAUM_BEZ WHERE RKV_ID='" & safeRKVId & "'") & "") = String.Empty Then
            sql = "INSERT INTO T_FM_RAUM_BEZ (RKV_ID,BEZ,BEZ2,bez4,bez5,COLOR_ID) VALUES ('" & safeRKVId & "',@bez,@bez2,@bez4,@bez5,@colorId)"
        Else
            sql = "UPDATE T_FM_RAUM_BEZ SET BEZ=@bez, BEZ2=@bez2,bez4=@bez4,bez5=@bez5, COLOR_ID=@colorId WHERE RKV_ID='" & safeRKVId & "'"
        End If
        ds.ExcecuteNonQuery(sql, params.ToArray)
    End Sub
#End Region

#Region "Dokumente"
    ''' <summary>
    ''' Defines the grid columns and binds each one to a data field. The first is a link column that
    ''' opens the document; the columns whose last argument is False stay hidden. The guard keeps a
    ''' reload from adding them twice.
    ''' </summary>
    Private Sub LoadStrukturDokumente()
        Try
            ' A reload (after a copy) keeps the columns it already has.
            If Me.dgDokumente.Columns.Contains("colBezeichnung") Then Exit Sub
            TORTERIO.BLL.FMCommon.AddLinkColumnToDG(Me.dgDokumente, "colBezeichnung", "Bezeichnung", "bezeichnung", 250, DataGridViewAutoSizeColumnsMode.Fill, True, True)
            TORTERIO.BLL.FMCommon.AddTextboxColumnToDG(Me.dgDokumente, "colAZ", "AZ", "az", 100, 100, DataGridViewAutoSizeColumnsMode.None, True, True)
            TORTERIO.BLL.FMCommon.AddTextboxColumnToDG(Me.dgDokumente, "colDatumVertrag", "Datum", "datum_vertrag", 80, 100, DataGridViewAutoSizeColumnsMode.None, True, True)
            'Ausgeblendete Spalten
            TORTERIO.BLL.FMCommon.AddTextboxColumnToDG(Me.dgDokumente, "colAutoId", "autoid", "categoryid", 100, 10, DataGridViewAutoSizeColumnsMode.None, True, False)
            TORTERIO.BLL.FMCommon.AddTextboxColumnToDG(Me.dgDokumente, "colPath", "Path", "Path", 100, 10, DataGridViewAutoSizeColumnsMode.None, True, False)
            TORTERIO.BLL.FMCommon.AddTextboxColumnToDG(Me.dgDokumente, "colExt", "ext", "ext", 100, 10, DataGridViewAutoSizeColumnsMode.None, True, False)
            TORTERIO.BLL.FMCommon.AddTextboxColumnToDG(Me.dgDokumente, "colName", "name", "name", 100, 10, DataGridViewAutoSizeColumnsMode.None, True, False)
            TORTERIO.BLL.FMCommon.AddTextboxColumnToDG(Me.dgDokumente, "colDocID", "DocID", "docid", 100, 10, DataGridViewAutoSizeColumnsMode.None, True, False)
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), " " & vbNewLine & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Binds the documents of this category and word to the grid. It runs again after the document
    ''' dialog closes.
    ''' </summary>
    Private Sub LoadDatenDokumente()
        Try
            Dim dt As DataTable = BLL.FMDocuments.GetAlleDokumente(Me.m_datasource, RKVIdTuerschild, DocCat, DocWID)
            Me.dgDokumente.DataSource = dt
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), "Fehler bei Laden der Dokumente " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The add and delete menu items open the same document dialog. Server settings come from
    ''' PropertyService with defaults, and adding and removing are offered only with write
    ''' permission. The grid is reloaded after the dialog closes.
    ''' </summary>
    Private Sub cmnuDokAdd_Click(sender As Object, e As EventArgs) Handles cmnuDokDel.Click, cmnuDokAdd.Click
        Try


            Dim frmdoc = New BLL.DRARALIO.FDoc(Me.m_datasource, m_PluginManager, DocCat, DocWID, RKVIdTuerschild, True) With {
                 .DocServerPath = TORTERIO.PropertyService.Get(Of String)("RKVView.Documents.DocServerPath", "L:\RKVView_Dokumente"),
                .DocServerVerifyPath = TORTERIO.PropertyService.Get(Of String)("RKVView.Documents.DocServerVerifyPath", "L:\RKVView_Dokumente\Verify"),
                .DocServerTimeOut = TORTERIO.PropertyService.Get(Of Integer)("RKVView.Documents.Timeout", 120),
                .DocServerUse = TORTERIO.PropertyService.Get(Of Boolean)("RKVView.Documents.UseDocServer", True),
                .ShowAddLink = Me.m_secPolicy.AllowWrite,
                .ShowEntfernenColumn = Me.m_secPolicy.AllowWrite,
                .UseDatabaseForDocuments = True
                }
            frmdoc.ShowDialog()
            frmdoc.Dispose()

            LoadDatenDokumente()
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), "Fehler beim Hinzufügen von einem Dokument " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Only clicks on the link column open a document, found by the row's docid. Header clicks have
    ''' a negative index and are ignored.
    ''' </summary>
    Private Sub dgDokumente_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgDokumente.CellContentClick
        Try
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                Dim r As DataRowView = CType(dgDokumente.Rows(e.RowIndex).DataBoundItem, DataRowView)
                If dgDokumente.Columns(e.ColumnIndex).Name = "colBezeichnung" Then
                    Documents.DocumentHelper.OpenDocument(CInt(r("docid")), Me.m_datasource)
                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), "Fehler beim Öffnen des Dokumentes " & vbNewLine & ex.Message, ex)
        End Try
    End Sub
#End Region

#Region "Liegenschaftszuweisung"

    ''' <summary>
    ''' Opens a tree dialog with the template's current Liegenschaften preselected. The chosen nodes
    ''' are stored as a ';'-joined string, the format that Load splits again. For example, choosing
    ''' 12 and 34 stores "12;34".
    ''' </summary>
    Private Sub cmnuLiegZuweisung_Click(sender As Object, e As EventArgs) Handles cmnuLiegZuweisung.Click
        Try
            If Me.lstDoc.SelectedItems.Count > 0 Then
                Dim TuerschildName As String = Me.lstDoc.SelectedItems(0).Name
                'Funktion: Liegenschaften als liste zurückgeben lassen
                Dim punktListe As New List(Of String)
                punktListe = Dblayer.GetLiegenschaftenZuTuerschildname(m_datasource, TuerschildName)

                Dim afProjects As New BLL.FormTreeAuswahl(m_datasource, "3,4,10,11,12,13", False, punktListe)
                afProjects.StartPosition = FormStartPosition.CenterParent

                If afProjects.ShowDialog = DialogResult.OK Then
                    Dim RKVIds As String = ""

                    For Each Item As String In afProjects.SelNodes
                        RKVIds &= Item & ";"
                    Next
                    RKVIds = RKVIds.TrimEnd(";")

                    'Eintrag in DB mit Liste
                    If Dblayer.InsertLiegenschaftszuweisungZuTuerschildname(m_datasource, TuerschildName, RKVIds) Then
                        MsgBox("Liegzuweisung erfolgreich", MsgBoxStyle.Information)
                    End If

                End If
            Else
                MsgBox("Bitte wählen Sie ein Türschild aus.", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), "Fehler " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

#End Region

    Private Sub Reports_Click(sender As Object, e As EventArgs)
        Try
            ' The floor ids come as an SQL IN list and are split on commas into an array.
            Dim passedIDs() As String = BLL.Common.ObjectKeyProvider.GetFloorIds_FromROOMs_SQLIn.Split(",")
            Dim sqlselectedRKVIDs As String = BLL.Common.ObjectKeyProvider.GetRKVIds_FromCurrentSel_SQLIn("*")
            ' Reports need a room selection in the drawing. Otherwise only a hint is shown.
            If Not sqlselectedRKVIDs Is Nothing AndAlso sqlselectedRKVIDs.ToString <> "" Then

                Dim reportfolder As String = TORTERIO.PlugInLib.PlugInManager.ReportsPath
                Dim rep As New BLL.DRARALIO.FReports(reportfolder, "TUER", passedIDs, m_datasource.Connection, sqlselectedRKVIDs, BLL.DRARALIO.DRARALIOSecurityProvider.CurrentUser.Name, BLL.DRARALIO.ReportWindowStyle.NGR, BLL.DRARALIO.EnumReportAusgabe.Screen)
                ' The selection is also passed to the report queries as @selrkvids.
                ' UpdateReportDataSet can then change a report's data before it is shown.
                rep.SQLParameters.Add("@selrkvids", sqlselectedRKVIDs)

                AddHandler rep.UpdateReportDataSetEvent, AddressOf Me.UpdateReportDataSet

                rep.StartPosition = FormStartPosition.CenterScreen
                rep.Show()
            Else
                MsgBox("Es wurden keine Räume im Plan selektiert!", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(TSMain), "Fehler beim Öffnen der Berichte.", ex)
        End Try
    End Sub

    Private Sub UpdateReportDataSet(sender As Object, e As BLL.DRARALIO.UpdateReportDataSetEventArgs)
        ' The report file name without extension is compared in lower case. Only this one report
        ' is changed; for any other report UpdatedData is left unset.
        Select Case IO.Path.GetFileNameWithoutExtension(e.ReportName).ToLower
            Case "qrtürenzuraum"
                e.UpdatedData = e.Data.Copy
                ' The column is replaced, so it always has the byte-array type even when the
                ' source data already had a column of that name.
                If e.UpdatedData.Columns.Contains("TuerIDQR") Then e.UpdatedData.Columns.Remove("TuerIDQR")
                e.UpdatedData.Columns.Add("TuerIDQR", GetType(Byte()))
                For Each dr As DataRow In e.UpdatedData.Rows
                    ' Rows with an empty TUER_ID keep a null QR column. Each other row gets a
                    ' 220-pixel QR code of its door id, converted to 1 bit per pixel and stored as
                    ' BMP bytes.
                    If dr("TUER_ID").ToString <> "" Then
                        Dim Bitmap As System.Drawing.Bitmap = CType(TORTERIO.QRCode.QRCode.GetQRCode(CStr(dr!TUER_ID), 220, 0), System.Drawing.Bitmap)
                        Dim _Bitmap As System.Drawing.Bitmap = Bitmap.Clone(New Rectangle(0, 0, Bitmap.Width, Bitmap.Height), System.Drawing.Imaging.PixelFormat.Format1bppIndexed)
                        Bitmap.Dispose()
                        Dim Stream As New MemoryStream
                        _Bitmap.Save(Stream, System.Drawing.Imaging.ImageFormat.Bmp)
                        ' A VB array bound is its upper index, so this array holds Stream.Length +
                        ' 1 bytes. Read fills Stream.Length of them, and the last byte stays 0.
                        Dim b_array As Byte() = New Byte(CInt(Stream.Length)) {}
                        Stream.Position = 0
                        Stream.Read(b_array, 0, b_array.Length)
                        Stream.Dispose()
                        dr!TuerIDQR = b_array
                        _Bitmap.Dispose()
                    End If
                Next
                ' Marks the added images as unchanged, so the rows do not appear as modified.
                e.UpdatedData.AcceptChanges()

        End Select

    End Sub
End Class
