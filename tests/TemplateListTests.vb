' The door-sign panel's template list: open, add, delete, save all, copy and edit (issue "Build, start").
Imports System.ComponentModel
Imports System.Reflection
Imports TORTERIO.BLL.Documents

Public Class TemplateListTests

    ''' <summary>
    ''' Builds a minimal template from the given texts. Description and version default to empty, so
    ''' a bare call yields a template with only a name.
    ''' </summary>
    Friend Shared Sub SaveTemplate(host As TestHost, name As String, Optional beschreibung As String = "", Optional version As String = "")
        SaveTemplate(host, New SerienDruckDokument With {.Name = name, .Beschreibung = beschreibung, .Version = version})
    End Sub

    ''' <summary>
    ''' Writes the template as &lt;Name&gt;.xml into the host's template folder. FileMode.Create
    ''' overwrites a file of the same name. Tests call this before host.Open, so the list is filled
    ''' from disk when the plug-in loads.
    ''' </summary>
    Friend Shared Sub SaveTemplate(host As TestHost, doc As SerienDruckDokument)
        Using s As New FileStream(Path.Combine(host.TemplateFolder, doc.Name & ".xml"), FileMode.Create)
            DocumentHelper.SerializeAndCompressData(s, doc)
        End Using
    End Sub

    Friend Shared Function Item(ts As TSMain, name As String) As ListViewItem
        ' Returns Nothing when no row has that text, which lets tests assert that an entry was
        ' removed.
        Return ts.lstDoc.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = name)
    End Function

    Private Shared Function Assignments(host As TestHost, name As String) As Integer
        Dim ds = host.DataSource()
        ' Counts the assignment rows stored under the door-sign name, passed as the @n parameter.
        Return CInt(ds.GetValue("SELECT count(*) FROM T_TS_LIEGZUWEISUNG WHERE tuerschildname=@n", ds.GetNewParameter("@n", name)))
    End Function

    Private Shared Sub AddAssignment(host As TestHost, name As String)
        Dim ds = host.DataSource()
        ' Clears every assignment first, so the table holds exactly one row, for this name. The
        ' later counts of 0 and 1 rely on this.
        ds.ExcecuteNonQuery("DELETE FROM T_TS_LIEGZUWEISUNG")
        ds.ExcecuteNonQuery("INSERT INTO T_TS_LIEGZUWEISUNG (tuerschildname, rkvids) VALUES (@n, '1;2')", ds.GetNewParameter("@n", name))
    End Sub

    <Fact>
    Public Sub Open_lists_templates_and_buttons_follow_selection_and_write_right()
        Using host As New TestHost
            SaveTemplate(host, "Buero", "Bürotür", "3")
            Dim ts = host.Open()
            ' Messages holds the text of every message box the host answered, so a load failure
            ' would show up here.
            Assert.DoesNotContain("Fehler beim Laden!", host.Messages)
            Dim it = Item(ts, "Buero")
            ' The sub-items are looked up by column key rather than position.
            Assert.Equal("Bürotür", it.SubItems("BESCHR").Text)
            Assert.Equal("3", it.SubItems("VERSION").Text)
            ' With nothing selected, editing is off; selecting a row must enable edit, delete and
            ' print.
            Assert.False(ts.cmdEdit.Enabled)
            it.Selected = True
            Assert.True(ts.cmdEdit.Enabled AndAlso ts.cmdDelete.Enabled AndAlso ts.cmdPrint.Enabled)
        End Using
        ' The settings override replaces the host's default value, taking away the write right.
        ' Printing must stay possible while every changing button stays off.
        Using host As New TestHost(New Dictionary(Of String, String) From {{"Right.Tuerschilder.Write", "false"}})
            SaveTemplate(host, "Buero")
            Dim ts = host.Open()
            Item(ts, "Buero").Selected = True
            Assert.True(ts.cmdPrint.Enabled)
            Assert.False(ts.cmdEdit.Enabled OrElse ts.cmdDelete.Enabled OrElse ts.cmdSave.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Add_saves_a_valid_name_and_refuses_an_invalid_or_empty_one()
        Using host As New TestHost
            Dim ts = host.Open()
            ts.txtElemName.Text = ""
            Assert.False(ts.cmdAdd.Enabled)
            ' A slash cannot appear in a file name, so the name is refused with a message and no
            ' file is written.
            ts.txtElemName.Text = "a/b"
            ts.cmdAdd.PerformClick()
            Assert.Contains(host.Messages, Function(m) m.StartsWith("Bitte geben Sie einen korrekten Namen ein!"))
            Assert.Empty(Directory.GetFiles(host.TemplateFolder))
            ts.txtElemName.Text = "Flur"
            ts.cmdAdd.PerformClick()
            Assert.True(File.Exists(Path.Combine(host.TemplateFolder, "Flur.xml")))
            Assert.NotNull(Item(ts, "Flur"))
            ' an existing name keeps its template and is listed once
            ts.txtElemName.Text = "Flur"
            ts.cmdAdd.PerformClick()
            ' The duplicate notice must be the latest message box, and the list still holds the
            ' single Flur entry.
            Assert.Equal("Name ist bereits vorhanden", host.Messages.Last)
            Assert.Equal(1, ts.lstDoc.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Delete_removes_file_assignments_and_list_entry()
        Using host As New TestHost
            Dim ts = host.Open()
            ts.txtElemName.Text = "Weg"
            ts.cmdAdd.PerformClick()
            ' The assignment is added after the template exists, so Delete has a database row to
            ' remove as well as a file.
            AddAssignment(host, "Weg")
            Item(ts, "Weg").Selected = True
            ts.cmdDelete.PerformClick()
            ' The confirmation asks Yes/No, and with no queued answer the host answers Yes, so
            ' deletion goes ahead.
            Assert.Contains("Wollen Sie das Schema wirklich löschen?", host.Messages)
            Assert.False(File.Exists(Path.Combine(host.TemplateFolder, "Weg.xml")))
            Assert.Equal(0, Assignments(host, "Weg"))
            Assert.Null(Item(ts, "Weg"))
        End Using
    End Sub

    <Fact>
    Public Sub Save_all_keeps_every_template_loadable()
        Using host As New TestHost
            SaveTemplate(host, "Alt", "vom Datentraeger")
            Dim ts = host.Open()
            ts.txtElemName.Text = "Neu"
            ts.cmdAdd.PerformClick()
            ' The button is hidden in the designer; its handler is reached through its Click event.
            TestHost.Click(ts.cmdSave)
            Assert.Contains("Schemata erfolgreich gespeichert!", host.Messages)
            ' A second host gets its own empty folder and settings. Only the saved files are
            ' copied in, so this load shows what Save all actually wrote.
            Using host2 As New TestHost
                For Each f In Directory.GetFiles(host.TemplateFolder)
                    File.Copy(f, Path.Combine(host2.TemplateFolder, Path.GetFileName(f)))
                Next
                Dim ts2 = host2.Open()
                ' The description set before the panel opened must survive being written back by
                ' Save all.
                Assert.Equal("vom Datentraeger", Item(ts2, "Alt").SubItems("BESCHR").Text)
                Assert.NotNull(Item(ts2, "Neu"))
                Assert.DoesNotContain("Fehler beim Laden!", host2.Messages)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Copy_creates_and_lists_the_copy_also_in_the_root_folder_of_the_setting()
        Using host As New TestHost
            ' The template folder of the setting RKVView.SeriesPrint.RootPath, used instead of Seriesprint.
            Dim root = Path.Combine(host.Root, "Vorlagen")
            Directory.CreateDirectory(root)
            ' The setting is set before Open, so the plug-in reads its templates from this folder.
            TORTERIO.PropertyService.Set("RKVView.SeriesPrint.RootPath", root)
            SaveTemplate(host, "Raum")
            ' The file is moved out of the default folder, so it can be listed only through the
            ' setting's path.
            File.Move(Path.Combine(host.TemplateFolder, "Raum.xml"), Path.Combine(root, "Raum.xml"))
            Dim ts = host.Open()
            Item(ts, "Raum").Selected = True
            ' The column count is taken before the copy, so the reload after copying can be
            ' checked not to add columns.
            Dim columns = ts.dgDokumente.Columns.Count
            ts.cmnuCopyTuerschild.PerformClick()
            Assert.True(File.Exists(Path.Combine(root, "Raum_Copy.xml")))
            Assert.NotNull(Item(ts, "Raum_Copy"))
            ' the reload keeps one header and the documents' columns
            Assert.Single(ts.panTop.Controls.OfType(Of TORTERIO.PlugInLib.ucHeader))
            Assert.Equal(columns, ts.dgDokumente.Columns.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Edit_saves_changes_and_renames_file_and_assignments()
        Using host As New TestHost
            SaveTemplate(host, "Tuer")
            Dim ts = host.Open()
            AddAssignment(host, "Tuer")
            ' Filled inside the dialog action, so the test can inspect the edited document after
            ' the editor closes.
            Dim opened As SerienDruckDokument = Nothing
            ' The action runs when the modal editor opens. It edits through the property grid, as
            ' a user would, and closes with the button.
            host.Dialogs.Enqueue(Sub(f)
                                     Dim ed = f.Controls.OfType(Of TSbearbeiten).First()
                                     ' Selecting the first tree node puts the document into the
                                     ' property grid.
                                     ed.trvDoc.SelectedNode = ed.trvDoc.Nodes(0)
                                     opened = CType(ed.prgObject.SelectedObject, SerienDruckDokument)
                                     SetProperty(ed.prgObject, "Beschreibung", "geändert")
                                     SetProperty(ed.prgObject, "Name", "Eingang")
                                     ed.cmdClose.PerformClick()
                                 End Sub)
            Item(ts, "Tuer").Selected = True
            ts.cmdEdit.PerformClick()
            ' Name_alt must hold the name from before the rename; it is the key used to move the
            ' file and the assignments.
            Assert.Equal("Tuer", opened.Name_alt)
            Assert.False(File.Exists(Path.Combine(host.TemplateFolder, "Tuer.xml")))
            Assert.True(File.Exists(Path.Combine(host.TemplateFolder, "Eingang.xml")))
            Assert.Equal("geändert", Item(ts, "Eingang").SubItems("BESCHR").Text)
            ' The assignment row follows the rename: none is left under the old name and one
            ' exists under the new one.
            Assert.Equal(0, Assignments(host, "Tuer"))
            Assert.Equal(1, Assignments(host, "Eingang"))
            ' renamed and closed by the window's close box: the file moves as well
            host.Dialogs.Enqueue(Sub(f)
                                     Dim ed = f.Controls.OfType(Of TSbearbeiten).First()
                                     ed.trvDoc.SelectedNode = ed.trvDoc.Nodes(0)
                                     SetProperty(ed.prgObject, "Name", "Haupteingang")
                                     f.Close()
                                 End Sub)
            Item(ts, "Eingang").Selected = True
            ts.cmdEdit.PerformClick()
            ' Only the renamed file is left in the folder.
            Assert.Equal({"Haupteingang.xml"}, Directory.GetFiles(host.TemplateFolder).Select(Function(f) Path.GetFileName(f)))
        End Using
    End Sub

    ''' <summary>Sets a property of the grid's object as the grid does, and raises its change event.</summary>
    Friend Shared Sub SetProperty(grid As PropertyGrid, name As String, value As Object)
        Dim obj = grid.SelectedObject
        ' The property descriptor comes from TypeDescriptor, the same source the grid uses, so
        ' type converters and the property's own setter apply.
        Dim pd = TypeDescriptor.GetProperties(obj)(name)
        ' The old value is read before the change, because the event arguments must carry it.
        Dim old = pd.GetValue(obj)
        pd.SetValue(obj, value)
        ' Refresh rebuilds the grid items, so SelectedGridItem reflects the new value.
        grid.Refresh()
        ' OnPropertyValueChanged is protected, so it is invoked by reflection. This raises
        ' PropertyValueChanged with the grid item and the old value, as an edit in the grid itself
        ' would.
        GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(grid, {New PropertyValueChangedEventArgs(grid.SelectedGridItem, old)})
    End Sub
End Class
