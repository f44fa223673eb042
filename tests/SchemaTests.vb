' Schemas (room sets for printing) in the print dialog, print by schema, and the property
' assignment of templates with the template list honouring it (issue 5).
Imports System.Reflection
Imports TORTERIO.BLL

Public Class SchemaTests
    ''' <summary>
    ''' These flags reach private instance fields of TSAusgabe.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    Private Shared Function Texts(c As ListControl, items As IEnumerable) As String()
        ' GetItemText returns the text the control displays for a bound item, so names are
        ' compared instead of DataRowView objects.
        Return items.Cast(Of Object).Select(Function(o) c.GetItemText(o)).ToArray()
    End Function

    Private Shared Function Col(g As DataGridView, name As String) As String()
        Return g.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(name).Value)).ToArray()
    End Function

    Private Shared Function Query(host As TestHost, sql As String, ParamArray args As Object()) As String()
        Dim ds = host.DataSource()
        ' Parameters are named @p0, @p1 and so on by their position in args, so the SQL must use
        ' those names. Every call reads a result table, so callers end statements that have none
        ' of their own with RETURNING or SELECT 1. Only the first column of each row is returned,
        ' as text.
        Return ds.RunQuery(sql, args.Select(Function(a, i) ds.GetNewParameter("@p" & i, a)).ToArray()).Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToArray()
    End Function

    ''' <summary>A new schema with the given rooms (ber_id 17); returns its autoid.</summary>
    Private Shared Function NewSchema(host As TestHost, name As String, ParamArray rooms As String()) As Integer
        ' RETURNING yields the new autoid in the first row, which becomes the schema id.
        Dim id = CInt(Query(host, "INSERT INTO t_ts_schema (schemaname) VALUES (@p0) RETURNING autoid", name)(0))
        For Each r In rooms
            ' Each room becomes a row with ber_id 17, beleg_id set to the schema id, gewerk_id 49
            ' and the highest version id of ber_id 17. If no version exists, max gives NULL, and
            ' the SELECT still yields one row.
            Query(host, "INSERT INTO t_fm_belegflaeche (ber_id, beleg_id, rkv_id, gewerk_id, vers_id) SELECT 17, @p0, @p1, 49, max(id) FROM t_fm_version WHERE ber_id = 17 RETURNING id", id, r)
        Next
        Return id
    End Function

    Private Shared Function SchemaRooms(host As TestHost, id As Integer) As String()
        ' The rooms are sorted by rkv_id, so comparisons with the sorted room arrays do not depend
        ' on insert order.
        Return Query(host, "SELECT rkv_id FROM t_fm_belegflaeche WHERE ber_id = 17 AND beleg_id = @p0 ORDER BY rkv_id", id)
    End Function

    ''' <summary>Opens the print dialog of the template (a new empty one by default) in schema mode.</summary>
    Private Shared Function OpenSchemaPrint(host As TestHost, Optional doc As SerienDruckDokument = Nothing) As TSAusgabe
        If doc Is Nothing Then doc = New SerienDruckDokument With {.Name = "Druck"}
        TemplateListTests.SaveTemplate(host, doc)
        Dim pr = PrintTests.Drucken(host.Open(), doc.Name)
        ' Checking the schema option switches the object combo from objects to schemas.
        pr.optSchema.Checked = True
        Return pr
    End Function

    Private Shared Function Rooms(pr As TSAusgabe) As String()
        Dim dt = CType(GetType(TSAusgabe).GetField("m_dtRaum", Flags).GetValue(pr), DataTable)
        ' The rooms the dialog queried come from a private table and are sorted like SchemaRooms,
        ' so both arrays can be compared directly.
        Return dt.Rows.Cast(Of DataRow).Select(Function(r) r("RKV_ID").ToString).OrderBy(Function(s) s).ToArray()
    End Function

    <Fact>
    Public Sub Schema_option_lists_schemas_and_switching_back_restores_objects()
        Using host As New TestHost
            Dim pr = OpenSchemaPrint(host)
            Dim names = Texts(pr.cbObjekte, pr.cbObjekte.Items)
            Assert.Equal("Bitte wählen", names(0))
            Assert.Contains("Erdgeschoss Büros", names)
            Assert.True(pr.picAdd.Visible AndAlso pr.picEdit.Visible AndAlso pr.picDel.Visible)
            ' In schema mode, the stock, version, objects and department controls are disabled and
            ' the schema icons are shown.
            Assert.False(pr.radGrobBestand.Enabled OrElse pr.radDetailBestand.Enabled OrElse pr.radGrobPlan.Enabled OrElse
                         pr.cbGVersion.Enabled OrElse pr.dgObjekte.Enabled OrElse pr.cbAbteilungen.Enabled)
            pr.optGes.Checked = True
            ' Switching back to all objects restores the object list and hides the icons again.
            Assert.Equal({"Alle Objekte", "100001-001"}, Texts(pr.cbObjekte, pr.cbObjekte.Items))
            Assert.False(pr.picAdd.Visible OrElse pr.picEdit.Visible OrElse pr.picDel.Visible)
            Assert.True(pr.radGrobBestand.Enabled AndAlso pr.dgObjekte.Enabled AndAlso pr.cbAbteilungen.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Add_dialog_inserts_refuses_duplicate_or_empty_renames_and_deletes()
        Using host As New TestHost
            ' This schema and its one room are deleted later from the add dialog's grid.
            Dim gone = NewSchema(host, "Weg damit", "100001-001-002-005")
            Dim pr = OpenSchemaPrint(host)
            ' The action is queued for the dialog that the add icon opens, and it drives that
            ' dialog's whole session.
            host.Dialogs.Enqueue(New Action(Of Form)(Sub(f)
                                           Dim a = CType(f, FSchemaAdd)
                                           Dim n = a.dgSchema.Rows.Count
                                           a.tbSchemaname.Text = "Flur Nord"
                                           a.cmdAdd.PerformClick()
                                           a.tbSchemaname.Text = "FLUR NORD"
                                           ' The same name in other case is refused as already
                                           ' present, and the empty name adds nothing and gives no
                                           ' message. Only one row is added, which the message
                                           ' order below confirms.
                                           a.cmdAdd.PerformClick()
                                           a.tbSchemaname.Text = ""
                                           a.cmdAdd.PerformClick()
                                           Assert.Equal(n + 1, a.dgSchema.Rows.Count)
                                           Dim row = a.dgSchema.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("colName").Value) = "Flur Nord")
                                           ' Save stays disabled until a name cell is edited.
                                           Assert.False(a.cmdSave.Enabled)
                                           row.Cells("colName").Value = "Flur Süd"
                                           Assert.True(a.cmdSave.Enabled)
                                           a.cmdSave.PerformClick()
                                           ' This clicks the delete cell in the row named "Weg
                                           ' damit". The confirmation is the third message, and
                                           ' the schema and its room rows are gone afterwards.
                                           TestHost.CellClick(a.dgSchema, a.dgSchema.Columns("colDelete").Index, Col(a.dgSchema, "colName").ToList.IndexOf("Weg damit"))
                                           ' a save the database refuses is reported and can be repeated
                                           Dim sued = a.dgSchema.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("colName").Value) = "Flur Süd")
                                           sued.Cells("colName").Value = "Flur West"
                                           ' Renaming the table makes the save fail. The name is
                                           ' restored in Finally before the asserts.
                                           Query(host, "ALTER TABLE t_ts_schema RENAME TO t_ts_schema_weg; SELECT 1")
                                           Try
                                               a.cmdSave.PerformClick()
                                           Finally
                                               Query(host, "ALTER TABLE t_ts_schema_weg RENAME TO t_ts_schema; SELECT 1")
                                           End Try
                                           Assert.StartsWith("Fehler beim Speichern", host.Messages.Last)
                                           ' After the failed save, Save stays enabled, so the
                                           ' same change can be saved again.
                                           Assert.True(a.cmdSave.Enabled)
                                           sued.Cells("colName").Value = "Flur Süd"
                                           ' The name goes back to "Flur Süd" and is saved, so
                                           ' exactly one "Flur Süd" remains in the table.
                                           a.cmdSave.PerformClick()
                                           a.cmdClose.PerformClick()
                                       End Sub))
            TestHost.Click(pr.picAdd)
            host.Check()
            Assert.Equal({"Schema erfolgreich angelegt", "Schemaname bereits vorhanden"}, host.Messages.Take(2))
            Assert.StartsWith("Wollen Sie das Schema wirklich löschen?", host.Messages(2))
            Assert.Equal(1, Query(host, "SELECT autoid FROM t_ts_schema WHERE schemaname = 'Flur Süd'").Length)
            Assert.Empty(Query(host, "SELECT autoid FROM t_ts_schema WHERE schemaname IN ('Flur Nord', 'Weg damit')"))
            Assert.Empty(SchemaRooms(host, gone))
            ' The print dialog's schema combo is reloaded when the add dialog closes.
            Dim names = Texts(pr.cbObjekte, pr.cbObjekte.Items)
            Assert.Contains("Flur Süd", names)
            Assert.DoesNotContain("Weg damit", names)
        End Using
    End Sub

    ''' <summary>The edit icon opens the room selection; rooms found by usage are ticked and saved.</summary>
    <Fact>
    Public Sub Edit_assigns_rooms_found_by_usage_and_closing_reselects_the_schema()
        Using host As New TestHost
            ' All versions of ber_id 17 are removed. Opening the room selection must then create
            ' exactly one, and opening it again must not create a second.
            Query(host, "DELETE FROM t_fm_version WHERE ber_id = 17 RETURNING id")
            Dim id = NewSchema(host, "Besprechung")
            Dim pr = OpenSchemaPrint(host)
            TestHost.Click(pr.picEdit)
            ' Single also proves that no other message appeared.
            Assert.Equal("Bitte wählen Sie ein Schema aus.", host.Messages.Single())
            pr.cbObjekte.SelectedValue = id
            TestHost.Click(pr.picEdit)
            Dim sr = Application.OpenForms.OfType(Of FSelectRoom).Single()
            Dim vers = Query(host, "SELECT id FROM t_fm_version WHERE ber_id = 17")
            Assert.Single(vers)
            sr.chkRaumnutzung.Checked = True
            sr.txtFilter.Text = "Büro"
            sr.cmdSearch.PerformClick()
            ' The usage search for "Büro" finds six rooms, all on the same property.
            Assert.Equal(6, sr.dgRooms.Rows.Count)
            Assert.All(Col(sr.dgRooms, "colLieg"), Sub(l) Assert.Equal("Verwaltungszentrum Nord", l))
            ' Rows 0, 1 and 5 are the three rooms in want.
            For Each i In {0, 1, 5}
                sr.dgRooms.Rows(i).Cells("colCheckbox").Value = True
            Next
            sr.cmdSave.PerformClick()
            Dim want = {"100001-001-001-001", "100001-001-001-002", "100001-001-002-006"}
            Assert.Equal(want, SchemaRooms(host, id))
            ' Every saved room row refers to the one version created when the selection opened.
            Assert.Equal(vers, Query(host, "SELECT DISTINCT vers_id FROM t_fm_belegflaeche WHERE ber_id = 17 AND beleg_id = @p0", id))
            Assert.Equal(want, Col(sr.dgZuweisung, "colRKVID"))
            ' The assignment grid shows the door-sign numbers of the saved rooms, in rkv_id order.
            Assert.Equal({"0.01", "0.02", "1.06"}, Col(sr.dgZuweisung, "DataGridViewTextBoxColumn1"))
            Assert.Equal("WK 12 Nord", Col(sr.dgZuweisung, "colLiegZugew")(0))
            sr.Close()
            ' The selection form is closed and events are processed, which reselects the edited
            ' schema in the print dialog.
            Application.DoEvents()
            Assert.Equal(id, CInt(pr.cbObjekte.SelectedValue))
            TestHost.Click(pr.picEdit)
            Assert.Equal(vers, Query(host, "SELECT id FROM t_fm_version WHERE ber_id = 17"))
        End Using
    End Sub

    <Fact>
    Public Sub Room_selection_searches_each_field_and_handles_its_messages_ticks_filter_and_delete()
        Using host As New TestHost
            Dim id = NewSchema(host, "Auswahl", "100001-001-001-004", "100001-001-001-005")
            Dim pr = OpenSchemaPrint(host)
            pr.cbObjekte.SelectedValue = id
            TestHost.Click(pr.picEdit)
            Dim sr = Application.OpenForms.OfType(Of FSelectRoom).Single()
            TestHost.Click(pr.picEdit)
            ' A second click on edit while the selection is open opens no second form.
            Assert.Single(Application.OpenForms.OfType(Of FSelectRoom))
            Dim search = Function(radio As RadioButton, text As String) As String()
                             radio.Checked = True
                             sr.txtFilter.Text = text
                             sr.cmdSearch.PerformClick()
                             Return Col(sr.dgRooms, "colRKVID1")
                         End Function
            Dim pm = TORTERIO.PlugInLib.PlugInManager.Instance
            Dim raumsuche = pm.SearchProviders("Raumsuche")
            ' Without the "Raumsuche" provider, the search asks for that extension. The provider
            ' is put back before the next searches.
            pm.SearchProviders.Remove("Raumsuche")
            search(sr.chkTSNR, "0.04")
            pm.SearchProviders("Raumsuche") = raumsuche
            search(sr.chkTSNR, "")
            search(sr.chkTSNR, "9.99")
            Assert.Equal({"Bitte laden Sie Zuerst die RKV-View Erweiterung ""Daten Suche""", "Suchkriterium muß eingegeben werden.",
                          "Kein Ergebnis gefunden."}, host.Messages)
            Assert.Equal({"100001-001-001-006"}, search(sr.chkTSNR, "0.06"))
            Assert.Equal({"100001-001-002-004"}, search(sr.chkRBNR, "RB-0104"))
            Assert.Equal({"100001-001-002-005"}, search(sr.chkRKVID, "002-005"))
            ' Each radio button searches its own field: door-sign number, RB number, part of the
            ' rkv id, or usage.
            Assert.Equal({"100001-001-001-004", "100001-001-001-005"}, search(sr.chkRaumnutzung, "WC"))
            sr.AlleSelektierenToolStripMenuItem.PerformClick()
            Assert.All(sr.dgRooms.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.True(CBool(r.Cells("colCheckbox").Value)))
            sr.KeineSelektierenToolStripMenuItem.PerformClick()
            Assert.All(sr.dgRooms.Rows.Cast(Of DataGridViewRow), Sub(r) Assert.False(CBool(r.Cells("colCheckbox").Value)))
            sr.dgRooms.Rows(1).Cells("colCheckbox").Value = True
            sr.cmdSave.PerformClick()
            ' Row 1 of the WC result is room 005, which is already in the schema, so the save is
            ' refused and the schema keeps two rooms.
            Assert.Equal("Raum mit der Türschildnummer 0.05 ist bereits vorhanden.", host.Messages.Last())
            Assert.Equal(2, SchemaRooms(host, id).Length)
            sr.tbFilter.SetFiltertext = "0.05"
            Dim t = Now.AddMilliseconds(600)
            ' The loop pumps window messages for 600 ms, so the filter box can apply its text
            ' before the grid is read.
            While Now < t : Application.DoEvents() : End While
            Assert.Equal({"100001-001-001-005"}, Col(sr.dgZuweisung, "colRKVID"))
            sr.tbFilter.SetFiltertext = ""
            ' After the text is cleared, ApplyFilter shows all rows at once, without waiting.
            sr.tbFilter.ApplyFilter()
            host.Answers.Enqueue(DialogResult.No)
            TestHost.CellClick(sr.dgZuweisung, sr.dgZuweisung.Columns("colDelete").Index, 0)
            ' Answering No keeps both rooms. The next delete is confirmed, and room 004 in the
            ' first row is removed.
            Assert.Equal(2, SchemaRooms(host, id).Length)
            TestHost.CellClick(sr.dgZuweisung, sr.dgZuweisung.Columns("colDelete").Index, 0)
            Assert.Equal({"100001-001-001-005"}, SchemaRooms(host, id))
        End Using
    End Sub

    <Fact>
    Public Sub Delete_icon_removes_schema_and_assignments_after_confirmation()
        Using host As New TestHost
            Dim id = NewSchema(host, "Zu löschen", "100001-001-002-001", "100001-001-002-002")
            Dim pr = OpenSchemaPrint(host)
            TestHost.Click(pr.picDel)
            ' Deleting with no schema chosen only shows this message.
            Assert.Equal("Es muß ein Schema ausgewählt werden.", host.Messages.Single())
            pr.cbObjekte.SelectedValue = id
            host.Answers.Enqueue(DialogResult.No)
            TestHost.Click(pr.picDel)
            ' The delete is declined, so both rooms stay.
            Assert.Equal(2, SchemaRooms(host, id).Length)
            pr.cbObjekte.SelectedValue = id
            TestHost.Click(pr.picDel)
            Assert.Equal("Wollen Sie das Schema wirklich löschen?", host.Messages.Last())
            Assert.Empty(SchemaRooms(host, id))
            Assert.Empty(Query(host, "SELECT autoid FROM t_ts_schema WHERE autoid = @p0", id))
            Assert.DoesNotContain("Zu löschen", Texts(pr.cbObjekte, pr.cbObjekte.Items))
            ' After the delete, the combo falls back to its "Bitte wählen" entry.
            Assert.Equal("Bitte wählen", pr.cbObjekte.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Print_by_schema_takes_exactly_the_schema_rooms()
        Using host As New TestHost
            Dim doc As New SerienDruckDokument With {.Name = "Schild", .Width = 210, .Height = 297}
            doc.AddElement("TSNR")
            doc.Elements("TSNR").Columname = "TSNR"
            doc.Elements("TSNR").XPos = 20
            doc.Elements("TSNR").YPos = 10
            doc.AddElement("MARKE")
            ' The random mark lets the test pick this run's PDF from files left by earlier runs.
            Dim mark = "Schema-" & Guid.NewGuid.ToString("N").Substring(0, 8)
            doc.Elements("MARKE").Text = mark
            doc.Elements("MARKE").XPos = 20
            doc.Elements("MARKE").YPos = 30
            Dim pr = OpenSchemaPrint(host, doc)
            ' Schema 1 in the sample data holds three rooms.
            pr.cbObjekte.SelectedValue = 1
            pr.cmdQueryData.PerformClick()
            Assert.Equal(SchemaRooms(host, 1), Rooms(pr))
            Assert.Equal(3, Rooms(pr).Length)
            Dim before = Directory.GetFiles("/root/PDF")
            pr.cmdErstellen.PerformClick()
            Dim text As String = ""
            For i = 1 To 100
                Threading.Thread.Sleep(200)
                ' The test polls up to 100 times, 200 ms apart, for new PDF files. Each one is
                ' turned into text by pdftotext, and only a text containing the mark is kept.
                For Each f In Directory.GetFiles("/root/PDF", "*.pdf").Except(before)
                    Using p = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & f & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                        Dim t = p.StandardOutput.ReadToEnd()
                        If t.Contains(mark) Then text = t
                    End Using
                Next
                If text <> "" Then Exit For
            Next
            Assert.Contains("0.01", text)
            Assert.Contains("0.02", text)
            Assert.Contains("0.03", text)
            Assert.DoesNotContain("0.04", text)
            ' The absence of "1.0" rules out every door-sign number of the form 1.xx, so only the
            ' schema rooms 0.01 to 0.03 were printed.
            Assert.DoesNotContain("1.0", text)
        End Using
    End Sub

    <Fact>
    Public Sub Print_by_schema_runs_on_a_drawing_without_property_data()
        ' An empty Floors setting gives a drawing without property data. The schema print must
        ' still find and preview the three rooms.
        Using host As New TestHost(New Dictionary(Of String, String) From {{"Floors", ""}})
            Dim pr = OpenSchemaPrint(host)
            pr.cbObjekte.SelectedValue = 1
            pr.cmdQueryData.PerformClick()
            Assert.Equal(SchemaRooms(host, 1), Rooms(pr))
            Assert.Equal(3, PrintTests.Preview(host, pr))
        End Using
    End Sub

    <Fact>
    Public Sub Property_assignment_shows_stored_nodes_and_stores_the_ticked_ones()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, "Zuweisung")
            ' Any earlier assignment of the template is removed, so the dialog opens with nothing
            ' preselected.
            Query(host, "DELETE FROM t_ts_liegzuweisung WHERE tuerschildname = 'Zuweisung' RETURNING autoid")
            Dim ts = host.Open()
            ts.cmnuLiegZuweisung.PerformClick()
            ' Without a selected template, the menu only shows this message.
            Assert.Equal("Bitte wählen Sie ein Türschild aus.", host.Messages.Single())
            TemplateListTests.Item(ts, "Zuweisung").Selected = True
            Dim shown As String() = Nothing
            host.Dialogs.Enqueue(Sub(f)
                                     Dim t = CType(f, FormTreeAuswahl)
                                     ' This captures the first node, its first child and the count
                                     ' of preselected nodes: "3", "4" and none.
                                     shown = {t.tvProjects.Nodes(0).Name, t.tvProjects.Nodes(0).Nodes(0).Name, CStr(t.SelNodes.Count)}
                                     t.tvProjects.Nodes(0).Checked = True
                                     t.cmdOK.PerformClick()
                                 End Sub)
            ts.cmnuLiegZuweisung.PerformClick()
            Assert.Equal({"3", "4", "0"}, shown)
            Assert.Equal("Liegzuweisung erfolgreich", host.Messages.Last())
            ' Ticking the top node stores its name "3" as the template's rkvids.
            Assert.Equal({"3"}, Query(host, "SELECT rkvids FROM t_ts_liegzuweisung WHERE tuerschildname = 'Zuweisung'"))
            host.Dialogs.Enqueue(Sub(f)
                                     Dim t = CType(f, FormTreeAuswahl)
                                     shown = t.SelNodes.ToArray()
                                     t.tvProjects.Nodes(0).Nodes(0).Checked = True
                                     t.cmdCancel.PerformClick()
                                 End Sub)
            ts.cmnuLiegZuweisung.PerformClick()
            ' When the dialog opens again, "3" is preselected. Ticking another node and cancelling
            ' leaves the stored value unchanged.
            Assert.Equal({"3"}, shown)
            Assert.Equal({"3"}, Query(host, "SELECT rkvids FROM t_ts_liegzuweisung WHERE tuerschildname = 'Zuweisung'"))
        End Using
    End Sub

    ''' <summary>Templates assigned to the property itself or to the stock above it (found down the
    ''' fmsProject tree) need the read right on the property; one without assignment always shows.</summary>
    <Fact>
    Public Sub Template_list_shows_assigned_templates_only_with_read_right_on_a_property()
        For Each allowed In {True, False}
            Using host As New TestHost(New Dictionary(Of String, String) From {{"Right.Tuerschilder.100001.Read", allowed.ToString}})
                Query(host, "DELETE FROM t_ts_liegzuweisung WHERE tuerschildname IN ('Lieg', 'Bestand') RETURNING autoid")
                ' 'Lieg' is assigned to node 3 and 'Bestand' to '2;'. 'Frei', saved below, has no
                ' assignment.
                Query(host, "INSERT INTO t_ts_liegzuweisung (tuerschildname, rkvids) VALUES ('Lieg', '3'), ('Bestand', '2;') RETURNING autoid")
                For Each n In {"Lieg", "Bestand", "Frei"}
                    TemplateListTests.SaveTemplate(host, n)
                Next
                Dim ts = host.Open()
                Dim names = ts.lstDoc.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(s) s).ToArray()
                ' With the read right on property 100001, all three templates show. Without it,
                ' only the unassigned 'Frei' shows, and no message appears either way.
                Assert.Equal(If(allowed, {"Bestand", "Frei", "Lieg"}, {"Frei"}), names)
                Assert.Empty(host.Messages)
            End Using
        Next
    End Sub
End Class
