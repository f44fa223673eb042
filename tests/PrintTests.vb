' The print dialog (issue "Print door signs"): open, query, preview, print, printer and page setup, edit data,
' selection and drawing changes.
Imports System.Drawing.Printing
Imports System.Reflection
Imports TORTERIO.BLL.Documents
Imports TORTERIO.XMLStructure.XMLDocument

Public Class PrintTests : Implements IDisposable
    ''' <summary>
    ''' Reflection flags for the private fields read below: the dialog's room table and document,
    ''' the preview's page list, and the file dialog's internals.
    ''' </summary>
    Private Const NonPub As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>A template: door-sign number and first name field, Rows x Cols signs per page.</summary>
    Private Shared Function Sign(name As String, Optional rows As Integer = 2, Optional cols As Integer = 2) As SerienDruckDokument
        ' Element "Nr" shows the TSNR column and "Name" is built from an expression. Rows times
        ' Cols is the number of signs per page, so with 12 rooms a 2 by 2 layout gives 3 pages.
        Dim doc As New SerienDruckDokument With {.Name = name, .Rows = rows, .Cols = cols, .Width = 200, .Height = 280, .ProtectedBlankCode = 32}
        doc.Elements.Add("Nr", New SerienDruckElement("Nr") With {.Columname = "TSNR", .XPos = 10, .YPos = 10})
        doc.Elements.Add("Name", New SerienDruckElement("Name") With {.TextExpr = "@vname_2@ @fname_2@", .XPos = 10, .YPos = 30})
        Return doc
    End Function

    Private Shared Function Open(host As TestHost, ParamArray docs As SerienDruckDokument()) As TSMain
        ' The templates are saved before the main window opens, so they appear in its list.
        For Each doc In docs
            TemplateListTests.SaveTemplate(host, doc)
        Next
        Return host.Open()
    End Function

    Private Shared Function PrintForms() As List(Of Form)
        ' A print dialog is recognised as an open form that hosts a TSAusgabe control.
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Controls.OfType(Of TSAusgabe).Any).ToList()
    End Function

    ''' <summary>Selects the template and clicks "Drucken"; returns the print dialog's control.</summary>
    Friend Shared Function Drucken(ts As TSMain, name As String) As TSAusgabe
        TemplateListTests.Item(ts, name).Selected = True
        ' The print dialog is not modal, so the click returns while it is open. DoEvents lets it
        ' finish loading, and the last form in the list is taken as the one just opened.
        ts.cmdPrint.PerformClick()
        Application.DoEvents()
        Return PrintForms().Last().Controls.OfType(Of TSAusgabe).Single()
    End Function

    Private Shared Function OpenPrint(host As TestHost, doc As SerienDruckDokument, ParamArray rooms As Integer()) As TSAusgabe
        Dim ts = Open(host, doc)
        ' The indexes are selected in the main window's room list before the dialog opens, so it
        ' starts with that selection; for example, 0 and 7 give "0.01,1.02".
        For Each r In rooms
            host.Window.lstRooms.SetSelected(r, True)
        Next
        Return Drucken(ts, doc.Name)
    End Function

    ''' <summary>The dialog's room table (what preview, print and "Bearbeiten" use).</summary>
    Private Shared Function Rooms(dlg As TSAusgabe) As DataTable
        ' Reads the dialog's private room table through reflection.
        Return CType(GetType(TSAusgabe).GetField("m_dtRaum", NonPub).GetValue(dlg), DataTable)
    End Function

    ''' <summary>Clicks "Daten abfragen"; returns the rooms' door-sign numbers.</summary>
    Private Shared Function Query(dlg As TSAusgabe) As String
        dlg.cmdQueryData.PerformClick()
        ' The TSNR values are joined with commas in the table's row order, for example
        ' "0.01,0.02".
        Return String.Join(",", Rooms(dlg).Rows.Cast(Of DataRow).Select(Function(r) r("TSNR")))
    End Function

    Private Shared Function Room(dlg As TSAusgabe, tsnr As String) As DataRow
        ' A filter on TSNR that returns the first match; it throws if the room is missing.
        Return Rooms(dlg).Select("TSNR='" & tsnr & "'")(0)
    End Function

    Private Shared Function Depts(dlg As TSAusgabe) As String
        ' Each department is written as "ID=NAME_LANG", and the entries are joined with "|".
        Return String.Join("|", CType(dlg.cbAbteilungen.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("ID") & "=" & r("NAME_LANG")))
    End Function

    ''' <summary>Clicks "Vorschau"; returns the preview's page count and whether its first page shows ink (-1: no preview).</summary>
    Friend Shared Function Preview(host As TestHost, dlg As TSAusgabe, Optional ByRef inked As Boolean = False) As Integer
        ' pages stays at -1 when no preview form appears. The handler polls up to 100 times, 50 ms
        ' apart, until the preview control's private page list is filled. It then samples every
        ' third pixel of the first page, and any pixel with brightness below 0.5 counts as ink.
        Dim pages As Integer = -1, ink As Boolean
        host.Dialogs.Enqueue(Sub(f)
                                 Dim infos As PreviewPageInfo() = Nothing
                                 For i = 1 To 100
                                     f.Refresh()
                                     Application.DoEvents()
                                     infos = CType(GetType(PrintPreviewControl).GetField("page_infos", NonPub).GetValue(f.Controls.OfType(Of PrintPreviewControl).Single()), PreviewPageInfo())
                                     If infos IsNot Nothing Then Exit For
                                     Threading.Thread.Sleep(50)
                                 Next
                                 pages = infos.Length
                                 Dim bmp = CType(infos(0).Image, Bitmap)
                                 For x = 0 To bmp.Width - 1 Step 3
                                     For y = 0 To bmp.Height - 1 Step 3
                                         If bmp.GetPixel(x, y).GetBrightness < 0.5 Then ink = True
                                     Next
                                 Next
                                 f.Close()
                             End Sub)
        dlg.cmdPreview.PerformClick()
        ' When no preview form appeared, the unused handler is removed, so it cannot answer a
        ' later dialog.
        If pages < 0 Then host.Dialogs.Clear()
        inked = ink
        Return pages
    End Function

    ''' <summary>Finds a control by its text, e.g. a button of a system dialog.</summary>
    Private Shared Function Find(c As Control, text As String) As Object
        ' A depth-first search for the first control whose Text matches. It returns Object, so
        ' callers can use members such as SelectedItem, Value or PerformClick late-bound.
        For Each x As Control In c.Controls
            Dim r = If(x.Text = text, x, Find(x, text))
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>Types the file name into an open/save dialog and accepts it.</summary>
    Private Shared Sub ChooseFile(f As Form, file As String)
        ' The dialog form's private "owner" field gives the FileDialog. Its private name combo box
        ' and open/save button are then set and clicked.
        Dim d = f.GetType.GetField("owner", NonPub).GetValue(f)
        CType(GetType(FileDialog).GetField("fileNameComboBox", NonPub).GetValue(d), ComboBox).Text = file
        CType(GetType(FileDialog).GetField("openSaveButton", NonPub).GetValue(d), Button).PerformClick()
    End Sub

    ''' <summary>Runs the action on the next modal form once its own message loop runs, so that
    ''' dialogs it opens are answered too; a failure is noted in host.Messages and closes the form.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls Dispose after each test. The list is copied first because closing a form
        ' changes OpenForms, and a failed Close is ignored so the remaining forms still get
        ' closed.
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            Try
                f.Close()
            Catch
            End Try
        Next
    End Sub

    <Fact>
    Public Sub Drucken_opens_the_dialog_with_the_drawings_objects_versions_and_printer()
        Using host As New TestHost
            Dim ts = Open(host, Sign("Tuer"))
            ' With one room selected, the selection scope is enabled and preselected.
            host.Window.lstRooms.SetSelected(0, True)
            Dim dlg = Drucken(ts, "Tuer")
            ' The objects list holds the "all" entry plus the drawing's single object.
            Assert.Equal({"Alle Objekte", "100001-001"}, CType(dlg.cbObjekte.DataSource, List(Of String)))
            Assert.True(dlg.optSel.Enabled AndAlso dlg.optSel.Checked)
            Assert.StartsWith("-1=Alle Abteilungen|2=Abteilung Finanzen (Z 2)(100001-001)|", Depts(dlg))
            Assert.Equal(6, dlg.cbAbteilungen.Items.Count)
            Assert.Equal("Grobbelegung 2024 (Bestand)", dlg.cbGVersion.Text)
            Assert.Equal(2, dlg.cbNorm.Items.Count)
            Assert.Equal(1, dlg.dgObjekte.Rows.Count)
            ' The object's version cell starts at version 3. After switching to the detail plan,
            ' the cell offers two versions.
            Assert.Equal(3, dlg.dgObjekte.Rows(0).Cells(dlg.colCBVers.Name).Value)
            dlg.radDetailPlan.Checked = True
            Dim cell = CType(dlg.dgObjekte.Rows(0).Cells(dlg.colCBVers.Name), DataGridViewComboBoxCell)
            Assert.Equal({"Belegung 2024 (Bestand)", "Umzugsplanung 2026"}, CType(cell.DataSource, DataTable).Rows.Cast(Of DataRow).Select(Function(r) r("versname").ToString))
            Assert.True(dlg.radGrobPlan.Enabled AndAlso dlg.cmdEdit.Visible AndAlso dlg.optSchema.Visible AndAlso dlg.chkExterne.Visible)
            ' The printer line starts with the printer name and ends with the orientation.
            Assert.StartsWith("PDF |", dlg.lblPrintConfig.Text)
            Assert.EndsWith("| Hochformat", dlg.lblPrintConfig.Text)
            Dim form = dlg.ParentForm
            Assert.False(form.Modal)
            ' A second print click opens no new dialog; only the existing form is listed.
            ts.cmdPrint.PerformClick()
            Assert.Equal({form}, PrintForms())
            Assert.Empty(host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Open_follows_rights_group_levels_and_a_drawing_without_property()
        ' Host settings override the rights: no read access to the existing data, no external
        ' signs, and group level 600.
        Using host As New TestHost(New Dictionary(Of String, String) From {{"Right.Belegungsmanagement_Bestand.Read", "false"},
                                   {"Right.Tuerschilder_Extern.Read", "false"}, {"Right.Tuerschilder.GroupLevel", "600"}})
            Dim dlg = OpenPrint(host, Sign("Tuer"))
            ' Without the read right, the existing-data options are disabled, edit and schema are
            ' hidden, and the plan options are checked instead.
            Assert.False(dlg.radGrobBestand.Enabled OrElse dlg.radDetailBestand.Enabled OrElse dlg.cmdEdit.Visible OrElse dlg.optSchema.Visible)
            Assert.True(dlg.radGrobPlan.Checked AndAlso dlg.radDetailPlan.Checked)
            ' GroupLevel 600: the departments of the user's group (user 1 = person 10001 in department 1, group 1)
            Assert.Equal("-1=Alle Abteilungen|2=Abteilung Finanzen (Z 2)(100001-001)|1=Abteilung Zentrale Dienste Organisation und Personal (Z 1)(100001-001)", Depts(dlg))
            ' ... and their rooms plus the rooms without persons
            Assert.Equal("0.01,0.02,0.03,0.04,0.05,0.06,1.03,1.05", Query(dlg))
            Assert.Empty(host.Messages)
        End Using
        ' Group level 700 narrows the list to three department entries and the query to two rooms.
        Using host As New TestHost(New Dictionary(Of String, String) From {{"Right.Tuerschilder.GroupLevel", "700"}})
            Dim dlg = OpenPrint(host, Sign("Tuer"))
            Assert.Equal(3, dlg.cbAbteilungen.Items.Count)
            Assert.Equal("0.01,0.02", Query(dlg))
        End Using
        ' a department id that ends another one (1 after the user's 11) is listed too
        Using host As New TestHost(New Dictionary(Of String, String) From {{"Right.Tuerschilder.GroupLevel", "600"}})
            Dim ds = host.DataSource()
            ' Department 11 is added and the user's person is moved into it. The test checks that
            ' department 1 is still offered.
            ds.ExcecuteNonQuery("INSERT INTO t_fm_abteilung VALUES (11, 1, 'Z11', 'Z 11', 'Abteilung Recht', 'Direktion Verwaltung', '100001-001')")
            ds.ExcecuteNonQuery("UPDATE t_fm_belegpers SET abt_id = 11 WHERE pnr = '10001' AND abt_id = 1")
            Try
                Assert.Contains("|1=Abteilung Zentrale Dienste", Depts(OpenPrint(host, Sign("Tuer"))))
            Finally
                ' The Finally block restores the person and deletes department 11, so the hosts
                ' that follow see the original data even when the assertion fails.
                ds.ExcecuteNonQuery("UPDATE t_fm_belegpers SET abt_id = 1 WHERE pnr = '10001' AND abt_id = 11")
                ds.ExcecuteNonQuery("DELETE FROM t_fm_abteilung WHERE id = 11")
            End Try
        End Using
        Using host As New TestHost(New Dictionary(Of String, String) From {{"Right.Tuerschilder.GroupLevel", "700"}, {"User.ID", "2"}})
            ' User 2 at level 700 has no departments, so only the placeholder entry with ID -2
            ' remains.
            Assert.Equal("-2=Keine Abteilungen gefunden", Depts(OpenPrint(host, Sign("Tuer"))))
        End Using
        Using host As New TestHost(New Dictionary(Of String, String) From {{"Floors", ""}})
            ' An empty Floors setting leaves the drawing without property data. The message
            ' appears in the info label and the title, and the query, preview and print controls
            ' are disabled.
            Dim dlg = OpenPrint(host, Sign("Tuer"))
            Assert.Equal("Keine Liegenschafts- oder Objektdaten in der aktuellen Zeichnung gefunden!", dlg.lblDataInfo.Text)
            Assert.Contains("Keine Liegenschafts- oder Objektdaten", dlg.ParentForm.Text)
            Assert.False(dlg.cbObjekte.Enabled OrElse dlg.cmdQueryData.Enabled OrElse dlg.cmdPreview.Enabled OrElse dlg.cmdErstellen.Enabled OrElse dlg.optGes.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Objects_grid_shows_the_objects_designation()
        Using host As New TestHost
            Dim dlg = OpenPrint(host, Sign("Tuer"))
            Assert.Equal("Hauptgebäude Nordstraße 1", dlg.dgObjekte.Rows(0).Cells(dlg.colBez.Name).FormattedValue)
        End Using
    End Sub

    <Fact>
    Public Sub Query_fills_the_room_table_for_the_drawings_floors()
        Using host As New TestHost
            Dim dlg = OpenPrint(host, Sign("Tuer"))
            Assert.Equal("0.01,0.02,0.03,0.04,0.05,0.06,1.01,1.02,1.03,1.04,1.05,1.06", Query(dlg))
            Assert.Contains("Daten erfolgreich abgefragt! (12 Datensätzte.)", dlg.lblDataInfo.Text)
            Dim r = Room(dlg, "0.01")
            ' The values of room 0.01 are checked column by column: person count, names and titles
            ' of both persons, department lines, remark and sort key.
            Assert.Equal({"2", "Anna Berger", "Dr.  ORRin", "Abteilungsleiterin", "Bernd Huber", "RAmtm", "Z 1", "Abteilung Zentrale Dienste", "Organisation und Personal", "Direktion Verwaltung", "Organisation, Personal", "Sprechzeiten Mo-Fr 9-12 Uhr", "$$$$$$$$$$B0.01"},
                         {"PERSCNT", "PNAME_2", "TITO_2", "TITU_2", "PNAME_3", "TITO_3", "ABTEILUNG", "ABTEILUNG_Z1", "ABTEILUNG_Z2", "DIREKTION", "UABTEILUNG", "BEMERKUNG_4", "SORTKEY"}.Select(Function(c) r(c).ToString))
            r = Room(dlg, "1.01")
            Assert.Equal({"Rufbereitschaft", "Tel. 1234", "Bitte klopfen", "Direktion Technik", "und Digitalisierung"}, {"BEMERKUNG_2", "BEMERKUNG_3", "BEMERKUNG_4", "DIREKTION_Z1", "DIREKTION_Z2"}.Select(Function(c) r(c).ToString))
            ' the title translation table replaces the function title of the property
            Assert.Equal("Präsident des Landesamts", Room(dlg, "1.06")("TITU_2"))
            r = Room(dlg, "0.03")
            ' A room without persons has a count of 0, and its usage text appears in the name
            ' column.
            Assert.Equal({"0", "Besprechungsraum Nord", "Besprechungsraum Nord", "Grün"}, {"PERSCNT", "NUTZUNG", "PNAME_2", "RAUM_COLOR_NAME"}.Select(Function(c) r(c).ToString))
        End Using
    End Sub

    <Fact>
    Public Sub Query_scopes_select_their_rooms()
        Using host As New TestHost
            Dim dlg = OpenPrint(host, Sign("Tuer"), 0, 7)
            ' Rooms 0 and 7 are selected, so the preselected selection scope yields exactly those
            ' two.
            Assert.Equal("0.01,1.02", Query(dlg))
            Dim all = "0.01,0.02,0.03,0.04,0.05,0.06,1.01,1.02,1.03,1.04,1.05,1.06"
            ' With the "all" entry chosen, every other scope returns all twelve rooms. After the
            ' second objects entry is chosen, only optGes narrows to the six rooms of the first
            ' floor.
            For Each opt In {dlg.optObj, dlg.optLieg, dlg.optGes}
                opt.Checked = True
                Assert.Equal(all, Query(dlg))
                dlg.cbObjekte.SelectedIndex = 1
                Assert.Equal(If(opt Is dlg.optGes, "0.01,0.02,0.03,0.04,0.05,0.06", all), Query(dlg))
            Next
            Assert.Empty(host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Query_options_externals_department_versions_change_filter_and_names_per_sign()
        Dim zwei = Sign("Zwei")
        ' Three templates vary the names per sign, the gendered titles, the sort order, the
        ' identity expression and the individual name count.
        zwei.NamesPerRow = SerienDruckDokument.NamesPerRowEnum.Namen_2 : zwei.GenderTitles = True : zwei.DatenSortierungsausdruck = "FNAM DESC"
        Dim alle = Sign("Alle")
        alle.NamesPerRow = SerienDruckDokument.NamesPerRowEnum.Namen_Alle : alle.DatenIdentAusdruck = "FNAM + ', ' + VNAM"
        Dim einzeln = Sign("Einzeln")
        einzeln.NamesPerRow = SerienDruckDokument.NamesPerRowEnum.Namen_Individual : einzeln.NamesPerRowCount = 4
        Using host As New TestHost
            Dim ts = Open(host, Sign("Drei"), zwei, alle, einzeln)
            Dim dlg = Drucken(ts, "Drei")
            ' With external persons included, room 1.01 has three persons and room 1.03 has one.
            dlg.chkExterne.Checked = True
            Query(dlg)
            Dim r = Room(dlg, "1.01")
            Assert.Equal({"3", "Ingrid Lang", "Eva Müller", "Dieter Wagner"}, {"PERSCNT", "PNAME_1", "PNAME_2", "PNAME_3"}.Select(Function(c) r(c).ToString))
            Assert.Equal("1", Room(dlg, "1.03")("PERSCNT"))
            dlg.chkExterne.Checked = False
            ' Without externals and limited to department 3, only room 1.01 remains, with two
            ' persons.
            dlg.cbAbteilungen.SelectedValue = 3
            Assert.Equal("1.01", Query(dlg))
            Assert.Equal("2", Room(dlg, "1.01")("PERSCNT"))
            dlg.cbAbteilungen.SelectedIndex = 0
            ' Filtering by changes within a date window leaves three rooms.
            dlg.chkFilterChanges.Checked = True
            dlg.datFilterFrom.Value = New Date(2025, 9, 1)
            dlg.datFilterTo.Value = New Date(2025, 12, 31)
            Assert.Equal("0.02,1.01,1.03", Query(dlg))
            dlg.chkFilterChanges.Checked = False
            ' the plan detail version chosen per object
            dlg.radDetailPlan.Checked = True
            ' The plan detail version 4 set on the object gives different person counts than the
            ' default version.
            dlg.dgObjekte.Rows(0).Cells(dlg.colCBVers.Name).Value = 4
            Query(dlg)
            Assert.Equal({"1", "3"}, {"0.01", "0.02"}.Select(Function(t) Room(dlg, t)("PERSCNT").ToString))
            ' a second row whose version id ends the first row's (4 after 34) counts as well
            Dim objs = CType(dlg.dgObjekte.DataSource, DataTable)
            ' ImportRow duplicates the object row, so the two rows can carry the versions 34 and
            ' 4.
            objs.ImportRow(objs.Rows(0))
            dlg.dgObjekte.Rows(0).Cells(dlg.colCBVers.Name).Value = 34
            dlg.dgObjekte.Rows(1).Cells(dlg.colCBVers.Name).Value = 4
            Query(dlg)
            Assert.Equal({"1", "3"}, {"0.01", "0.02"}.Select(Function(t) Room(dlg, t)("PERSCNT").ToString))
            dlg.ParentForm.Close()

            dlg = Drucken(ts, "Zwei")
            dlg.chkExterne.Checked = True
            Query(dlg)
            ' two names per sign: three persons need two signs; sorted by last name descending; gendered titles
            Assert.Equal({"Dieter Wagner|Eva Müller", "Ingrid Lang|"}, Rooms(dlg).Select("TSNR='1.01'").Select(Function(x) x("PNAME_2") & "|" & x("PNAME_3")))
            r = Room(dlg, "0.01")
            Assert.Equal("Anna Berger", r("PNAME_3"))
            ' With gendered titles, the title contains the rich-text markup for the feminine
            ' suffix.
            Assert.Contains("Dr.\super in\nosupersub", r("TITO_3").ToString)
            dlg.ParentForm.Close()

            dlg = Drucken(ts, "Alle")
            Query(dlg)
            r = Room(dlg, "0.01")
            ' The identity expression "last, first" is joined with ", " for PERSONEN, and with
            ' line breaks in the CRLF variants, the last one without the comma.
            Assert.Equal({"Berger, Anna, Huber, Bernd", "Berger, Anna" & vbCrLf & "Huber, Bernd", "Berger Anna" & vbCrLf & "Huber Bernd"},
                         {"PERSONEN", "PERSONEN_CRLF", "PERSONEN_CRLF_NachnameVorname"}.Select(Function(c) r(c).ToString))
            dlg.ParentForm.Close()

            dlg = Drucken(ts, "Einzeln")
            Query(dlg)
            r = Room(dlg, "0.01")
            Assert.Equal({"Anna Berger", "Dr.  ORRin", "W", "Bernd Huber", "M", "Anna Berger, Bernd Huber"}, {"PNAME_1", "TITO_1", "GESCHL_1", "PNAME_2", "GESCHL_2", "PERSONEN"}.Select(Function(c) r(c).ToString))
            ' A count of four creates name columns up to PNAME_4.
            Assert.True(Rooms(dlg).Columns.Contains("PNAME_4"))
            Assert.Empty(host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Preview_shows_the_signs_rows_times_cols_per_page_or_says_there_is_no_data()
        Using host As New TestHost
            Dim dlg = OpenPrint(host, Sign("Tuer", 2, 2))
            Dim inked As Boolean
            ' 12 rooms at 2 by 2 signs per page give 3 pages, and the first page has ink on it.
            Assert.Equal(3, Preview(host, dlg, inked))
            Assert.True(inked)
            dlg.chkFilterChanges.Checked = True
            ' A change filter with no matching changes leaves no data, so the preview is refused
            ' and the message is shown.
            dlg.datFilterFrom.Value = New Date(2020, 1, 1)
            dlg.datFilterTo.Value = New Date(2020, 1, 2)
            dlg.cmdQueryData.PerformClick()
            Assert.Equal(-1, Preview(host, dlg))
            Assert.Equal({"Der ausgewählte Filter ergab keine Daten, Vorschau kann nicht angezeigt werden!"}, host.Messages)
            ' a print that fails on its first page (an alignment to no element) leaves no rows or page count to the next job
            dlg.chkFilterChanges.Checked = False
            ' The dialog's private document is modified in place, so the next print uses the new
            ' alignment.
            Dim doc = CType(GetType(TSAusgabe).GetField("m_Doc", NonPub).GetValue(dlg), SerienDruckDokument)
            Dim nr = doc.Elements.Values.First(Function(e) e.Name = "Nr")
            nr.Alignment = AlignmentEnum.Links
            dlg.cmdErstellen.PerformClick()
            Assert.StartsWith("Fehler beim Darstellen der Türschilder!", host.Messages.Last)
            nr.Alignment = AlignmentEnum.keine
            doc.Rows = 1
            doc.Cols = 1
            ' At 1 by 1, the 12 rooms give 12 pages.
            Assert.Equal(12, Preview(host, dlg))
        End Using
    End Sub

    <Fact>
    Public Sub Print_sends_one_pdf_page_per_rows_times_cols_signs_and_nothing_without_data()
        ' A random mark text lets the test find its own PDF among older files by content.
        Dim mark = "Druck-" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim doc = Sign("Tuer", 3, 2)
        doc.Elements.Add("Mark", New SerienDruckElement("Mark") With {.Text = mark, .XPos = 10, .YPos = 50})
        Using host As New TestHost
            Dim dlg = OpenPrint(host, doc)
            Dim started As Integer
            ' BeginPrint is counted. The preview also runs the print document, so the counter is
            ' reset to 0 after the preview.
            AddHandler dlg.prnDoc.BeginPrint, Sub() started += 1
            ' 12 rooms at 3 by 2 signs per page give 2 pages.
            Assert.Equal(2, Preview(host, dlg))
            started = 0
            ' Files written from two seconds before the click onwards are candidates.
            Dim t0 = Date.Now.AddSeconds(-2)
            dlg.cmdErstellen.PerformClick()
            Assert.Equal(1, started)
            Dim pdf As String = Nothing
            ' The PDF may appear after the click returns, so the folder is polled up to 120 times,
            ' half a second apart.
            For i = 1 To 120
                pdf = Directory.GetFiles("/root/PDF", "*.pdf").Where(Function(f) File.GetLastWriteTime(f) > t0 AndAlso Tool("pdftotext", f & " -").Contains(mark)).FirstOrDefault()
                If pdf IsNot Nothing Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Assert.NotNull(pdf)
            ' The page count reported for the PDF must be 2, matching the preview.
            Assert.Matches("Pages:\s+2\n", Tool("pdfinfo", pdf))
            Dim text = Tool("pdftotext", "-layout " & pdf & " -")
            Assert.Contains("1.06", text)
            Assert.Contains("Anna Berger", text)
            dlg.chkFilterChanges.Checked = True
            dlg.datFilterFrom.Value = New Date(2020, 1, 1)
            dlg.datFilterTo.Value = New Date(2020, 1, 2)
            dlg.cmdQueryData.PerformClick()
            ' Without data, printing is refused with the same message as the preview, and
            ' BeginPrint is not raised again.
            dlg.cmdErstellen.PerformClick()
            Assert.Equal(1, started)
            Assert.Equal({"Der ausgewählte Filter ergab keine Daten, Vorschau kann nicht angezeigt werden!"}, host.Messages)
        End Using
    End Sub

    Private Shared Function Tool(exe As String, args As String) As String
        ' The child's output is read to the end before WaitForExit, so a full output pipe cannot
        ' block the child process.
        Using p = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim s = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return s
        End Using
    End Function

    <Fact>
    Public Sub Printer_choice_shows_in_the_printer_line_and_page_setup_is_read_back()
        Dim doc = Sign("Tuer")
        ' The template names printer patterns and A5 paper; on opening, the dialog sets printer
        ' "PDF" and paper A5.
        doc.PrinterNames = "Laser*;p?f"
        doc.PapierName = "A5"
        Using host As New TestHost
            Dim ts = Open(host, doc)
            Dim dlg = Drucken(ts, "Tuer")
            Assert.Equal({"PDF", "A5"}, {dlg.prnDoc.PrinterSettings.PrinterName, dlg.prnDoc.DefaultPageSettings.PaperSize.PaperName})
            host.Dialogs.Enqueue(Sub(f)
                                     ' The system dialog's controls are found by their text: the
                                     ' printer combo by "PDF", the copies box by "1", then OK.
                                     Find(f, "PDF").SelectedItem = "PDF"
                                     Find(f, "1").Value = 2
                                     Find(f, "OK").PerformClick()
                                 End Sub)
            dlg.cmdDruckerauswahl.PerformClick()
            Assert.StartsWith("PDF |", dlg.lblPrintConfig.Text)
            Assert.Equal(2, dlg.prnDoc.PrinterSettings.Copies)
            ' a printer tray of its own (the PDF printer has none)
            dlg.prnDoc.DefaultPageSettings.PaperSource = New PaperSource With {.RawKind = 260, .SourceName = "Fach 4"}
            host.Dialogs.Enqueue(Sub(f)
                                     Find(f, "L&andscape").PerformClick()
                                     Find(f, "OK").PerformClick()
                                 End Sub)
            ' Page setup switched to landscape changes the end of the printer line.
            dlg.cmdPrinterSettings.PerformClick()
            Assert.EndsWith("| Querformat", dlg.lblPrintConfig.Text)
            dlg.cmdClose.PerformClick()
            Assert.Empty(PrintForms())
            ' After the dialog is closed and reopened, orientation, tray, printer and paper are
            ' all still in place.
            dlg = Drucken(ts, "Tuer")
            Assert.True(dlg.prnDoc.DefaultPageSettings.Landscape)
            Assert.Equal(260, dlg.prnDoc.DefaultPageSettings.PaperSource.RawKind)
            Assert.Equal({"PDF", "A5"}, {dlg.prnDoc.PrinterSettings.PrinterName, dlg.prnDoc.DefaultPageSettings.PaperSize.PaperName})
            Assert.EndsWith("| Querformat", dlg.lblPrintConfig.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Edit_shows_edits_saves_and_loads_the_rooms_and_only_chosen_rows_print()
        Dim doc = Sign("Tuer", 1, 1)
        ' AnzeigeSpalten selects the visible columns. The delete and choice columns are shown in
        ' front of them, as the second string below shows.
        doc.AnzeigeSpalten = "TSNR;PNAME_2"
        Using host As New TestHost
            Dim dlg = OpenPrint(host, doc)
            Query(dlg)
            Dim xml = Path.Combine(host.Root, "daten.xml")
            Dim seen As New List(Of String)
            ' The result is "rows/chosen rows", for example "11/6".
            Dim chosen = Function(dt As DataTable) dt.Select().Length & "/" & dt.Select("AUSWAHL").Length
            host.Dialogs.Enqueue(Sub(f)
                            Dim ed = CType(f, TSAusgabeEdit), g = ed.dgAusgabe, dt = CType(g.DataSource, DataTable)
                            ' Known columns get translated headers; unknown ones keep their names.
                            seen.Add(String.Join("|", {"RKV_ID", "RKV_ELEMENT_UID", "PERSCNT", "RAUMNR", "TITO_1", "TITU_3", "TSNR_T2"}.Select(Function(c) g.Columns(c).HeaderText)))
                            seen.Add(String.Join("|", g.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.Name)))
                            ed.chkShowAlle.Checked = True
                            seen.Add(g.Columns("BEMERKUNG_1").Visible.ToString)
                            ' the delete column of the first row
                            TestHost.CellClick(g, 0, 0)
                            seen.Add(g.Rows(0).Cells("TSNR").Value & " " & chosen(dt))
                            ' Choose none gives 11/0. Choose all, unchecking the first six, then
                            ' invert gives 6 chosen.
                            ed.cmdNAuswaehlen.PerformClick()
                            seen.Add(chosen(dt))
                            ed.cmdAuswaehlen.PerformClick()
                            For i = 0 To 5
                                g.Rows(i).Cells("AUSWAHL").Value = False
                            Next
                            ed.cmdIAuswaehlen.PerformClick()
                            seen.Add(chosen(dt))
                            g.Rows(1).Selected = True
                            ' Copying row 1 (now room 0.03) appends a chosen copy at the end: 12
                            ' rows, 7 chosen.
                            ed.cmdCopy.PerformClick()
                            seen.Add(chosen(dt) & " " & dt.Select().Last()("TSNR"))
                            host.Dialogs.Enqueue(Sub(sf) ChooseFile(sf, xml))
                            ed.cmdSave.PerformClick()
                            ed.cmdClose.PerformClick()
                        End Sub)
            dlg.cmdEdit.PerformClick()
            Assert.Equal({"Raum-ID|RKV_ELEMENT_UID|Personenanzahl|Raumnummer|Titel oben1|Titel unten3|TSNR_T2", "coldel|AUSWAHL|TSNR|PNAME_2",
                          "True", "0.02 11/11", "11/0", "11/6", "12/7 0.03"}, seen)
            ' The saved XML has one TS element for each of the 12 rows.
            Assert.Equal(12, XDocument.Load(xml).Root.Elements("TS").Count)
            ' the six rows chosen and the copy of a chosen row, one sign per page
            Assert.Equal(7, Preview(host, dlg))
            seen.Clear()
            host.Dialogs.Enqueue(Sub(f)
                            Dim ed = CType(f, TSAusgabeEdit), dt = CType(ed.dgAusgabe.DataSource, DataTable)
                            ' a cancelled load and a save that cannot write keep the rows; the failed save says so
                            host.Dialogs.Enqueue(Sub(sf) sf.Close())
                            ed.cmdLoad.PerformClick()
                            ' The path places a file under daten.xml, which is a file, so the save
                            ' fails while the rows stay.
                            host.Dialogs.Enqueue(Sub(sf) ChooseFile(sf, Path.Combine(xml, "neu.xml")))
                            ed.cmdSave.PerformClick()
                            seen.Add(chosen(dt))
                            ' cmdDel empties the table to 0/0. Loading the saved file restores
                            ' 12/7 and the translated headers.
                            ed.cmdDel.PerformClick()
                            seen.Add(chosen(dt))
                            host.Dialogs.Enqueue(Sub(sf) ChooseFile(sf, xml))
                            ed.cmdLoad.PerformClick()
                            seen.Add(chosen(dt) & " " & ed.dgAusgabe.Columns("PERSCNT").HeaderText)
                            ed.cmdClose.PerformClick()
                        End Sub)
            dlg.cmdEdit.PerformClick()
            Assert.Equal({"12/7", "0/0", "12/7 Personenanzahl"}, seen)
            Assert.Equal(7, Preview(host, dlg))
            ' Only the failed save produced a message.
            Assert.StartsWith("Fehler beim Speichern der Daten", host.Messages.Single())
        End Using
    End Sub

    <Fact>
    Public Sub Selection_and_drawing_changes_reach_the_dialog_help_and_close()
        Using host As New TestHost
            Dim ts = Open(host, Sign("Tuer"))
            Dim dlg = Drucken(ts, "Tuer")
            ' With no room selected, the selection scope is disabled and the overall scope is
            ' checked.
            Assert.False(dlg.optSel.Enabled)
            Assert.True(dlg.optGes.Checked)
            host.Window.lstRooms.SetSelected(1, True)
            Assert.True(dlg.optSel.Enabled)
            dlg.optSel.Checked = True
            Assert.Equal("0.02", Query(dlg))
            host.Window.lstRooms.ClearSelected()
            Assert.False(dlg.optSel.Enabled)
            Assert.True(dlg.optGes.Checked)
            ' The drawing is switched to the second floor and the main window is notified, after
            ' which the open dialog queries only rooms 1.01 to 1.06.
            TORTERIO.HostSettings.Set("Floors", "100001-001-002")
            XMLDoc.CurrentXMLDoc = XMLDoc.Open(host.DataSource())
            ts.XMLDocChanged(XMLDoc.CurrentXMLDoc)
            Assert.Equal("1.01,1.02,1.03,1.04,1.05,1.06", Query(dlg))
            dlg.cmdHelp.PerformClick()
            ' Help writes its topic into the main window's status line.
            Assert.Equal("Hilfe: ms-its:hilfesystem.chm::/Tuerschilder.chm::/Tuerschilder.htm#TuerDrucken", host.Window.lblStatus.Text)
            ' Closing removes the dialog, and printing again opens exactly one new one.
            dlg.cmdClose.PerformClick()
            Assert.Empty(PrintForms())
            Drucken(ts, "Tuer")
            Assert.Single(PrintForms())
            Assert.Empty(host.Messages)
        End Using
    End Sub
End Class
