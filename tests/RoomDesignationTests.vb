' The "Raumbezeichnungen" tab (selected rooms' designations, save, delete), the room data the plug-in
' publishes (RBezDataProvider) and the selection reaching an open print dialog (issue 6).
Imports System.Reflection
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure
Imports TORTERIO.XMLStructure.XMLDocument

Public Class RoomDesignationTests
    ''' <summary>
    ''' The three test rooms. R3 is room 004, so room 003, which has its own row in the sample data,
    ''' is never touched by Reset and can be checked as published sample data.
    ''' </summary>
    Private Const R1 As String = "100001-001-001-001", R2 As String = "100001-001-001-002", R3 As String = "100001-001-001-004"
    ''' <summary>
    ''' This is the full text a designation field shows when the selected rooms hold different
    ''' values, so the asserts compare the whole field text with it.
    ''' </summary>
    Private Const Varies As String = "Raumbezeichnungen variieren! Wenn Sie speichern werden alle Bezeichnungen durch den eingegebenen Wert ersetzt."

    ''' <summary>Selects the rooms in the host window (the drawing's selection).</summary>
    Private Shared Sub SelectRooms(host As TestHost, ParamArray ids As String())
        ' The designation tab is made the selected tab before the selection changes, so the
        ' asserts read the fields of the tab on display.
        CType(host.Window.PlugIn, TSMain).TabControl1.SelectedTab = CType(host.Window.PlugIn, TSMain).tpRaumBez
        ' The list is cleared first, so the given ids replace the earlier selection rather than
        ' adding to it. Calling with no ids leaves an empty selection.
        host.Window.lstRooms.ClearSelected()
        For Each id In ids
            ' The list box is expected to follow the order of the document's room list, so a
            ' room's index in Rooms is its list position. An unknown id gives -1, which
            ' SetSelected rejects with an exception.
            host.Window.lstRooms.SetSelected(XMLDoc.CurrentXMLDoc.Rooms.FindIndex(Function(r) r.RKVId = id), True)
        Next
    End Sub

    Private Shared Function Shown(host As TestHost, id As String) As String
        ' The list entry text carries the room's published values as key=value pairs, such as
        ' TU_RBEZ=..., so asserts search it after a save or publish.
        Return CStr(host.Window.lstRooms.Items(XMLDoc.CurrentXMLDoc.Rooms.FindIndex(Function(r) r.RKVId = id)))
    End Function

    Private Shared Function Row(host As TestHost, id As String) As DataRow
        Dim ds = host.DataSource()
        ' FirstOrDefault gives Nothing when the room has no row, which the delete test checks with
        ' Assert.Null.
        Return ds.RunQuery("SELECT * FROM t_fm_raum_bez WHERE rkv_id=@id", ds.GetNewParameter("@id", id)).Rows.Cast(Of DataRow).FirstOrDefault()
    End Function

    ''' <summary>Removes the rows of the test rooms (R1..R3 have none in the sample data).</summary>
    Private Shared Sub Reset(host As TestHost)
        ' The tests that write rows call this both before and in Finally after their work. Each of
        ' them then starts and ends with no rows for the test rooms.
        host.DataSource().ExcecuteNonQuery("DELETE FROM t_fm_raum_bez WHERE rkv_id IN ('" & R1 & "','" & R2 & "','" & R3 & "')")
    End Sub

    Private Shared Sub AddRow(host As TestHost, id As String, ParamArray v As Object())
        Dim ds = host.DataSource()
        ' v must hold exactly five values in column order: bez, bez2, bez4, bez5, color_id.
        ' DBNull.Value stores NULL, and fewer values throw IndexOutOfRangeException.
        ds.ExcecuteNonQuery("INSERT INTO t_fm_raum_bez (rkv_id,bez,bez2,bez4,bez5,color_id) VALUES (@id,@a,@b,@c,@d,@e)",
            ds.GetNewParameter("@id", id), ds.GetNewParameter("@a", v(0)), ds.GetNewParameter("@b", v(1)),
            ds.GetNewParameter("@c", v(2)), ds.GetNewParameter("@d", v(3)), ds.GetNewParameter("@e", v(4)))
    End Sub

    Private Shared Function Editable(ts As TSMain) As Boolean()
        ' The seven flags are, in order: both text fields, both lookups, the colour combo, save
        ' and delete. Assert.All then checks that every one agrees.
        Return {ts.txtRBez.Enabled, ts.txtRBez2.Enabled, ts.lookupBez4.Enabled, ts.lookupBez5.Enabled, ts.cmbRoomColor.Enabled, ts.cmdRBezSave.Enabled, ts.cmdRBezClear.Enabled}
    End Function

    <Fact>
    Public Sub Selecting_rooms_sets_count_and_enables_fields_by_the_floors_write_right()
        Using host As New TestHost
            Dim ts = host.Open()
            SelectRooms(host, R1, R2)
            Assert.Equal("2 Räume gewählt", ts.lblRaumbez.Text)
            Assert.All(Editable(ts), Sub(e) Assert.True(e))
            SelectRooms(host)
            Assert.Equal("kein Raum gewählt", ts.lblRaumbez.Text)
            Assert.Equal("", ts.txtRBez.Text)
            Assert.All(Editable(ts), Sub(e) Assert.False(e))
        End Using
        ' The setting denies the write right on floor 100001-001-002. Room 006 on that floor still
        ' loads its designation, but every field stays disabled, so reading and writing are
        ' checked apart.
        Using host As New TestHost(New Dictionary(Of String, String) From {{"Right.Tuerschilder.100001-001-002.Write", "false"}})
            Dim ts = host.Open()
            SelectRooms(host, "100001-001-002-006")
            Assert.Equal("1 Räume gewählt", ts.lblRaumbez.Text)
            Assert.Equal("Büro des Präsidenten", ts.txtRBez.Text)
            Assert.All(Editable(ts), Sub(e) Assert.False(e))
        End Using
    End Sub

    <Fact>
    Public Sub Selected_rooms_show_common_values_and_the_varies_text()
        Using host As New TestHost
            Try
                Reset(host)
                AddRow(host, R1, "A", "P", "Bitte klopfen", "Fluchtweg freihalten", 1)
                AddRow(host, R2, "A", "P", "Bitte klopfen", "Rauchen verboten", 1)
                ' R1 and R2 differ only in bez5. R3 differs from both in bez, bez2 and bez4, has
                ' no bez5 and has colour 3.
                AddRow(host, R3, "B", "Q", "Zutritt nur für Berechtigte", DBNull.Value, 3)
                Dim ts = host.Open()
                Assert.Equal({"Blau", "Gelb transparent", "Grün", "Rot"}, ts.cmbRoomColor.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("name"))))
                SelectRooms(host, R1, R2)
                ' With R1 and R2, the shared bez, bez2 and bez4 are shown and colour 1 shows as
                ' Blau. Their bez5 values differ, so that lookup shows empty rather than the
                ' varies text.
                Assert.Equal({"A", "P", "Bitte klopfen", "", "Blau"}, {ts.txtRBez.Text, ts.txtRBez2.Text, ts.lookupBez4.SelectedValue, ts.lookupBez5.SelectedValue, ts.cmbRoomColor.Text})
                ' A difference in one field does not stop the comparison of the others.
                SelectRooms(host, R1, R3)
                ' With R1 and R3, the text fields show the varies text, while the differing bez4
                ' lookup shows empty.
                Assert.Equal({Varies, Varies, ""}, {ts.txtRBez.Text, ts.txtRBez2.Text, ts.lookupBez4.SelectedValue})
                SelectRooms(host, R1, R2, R3)
                ' Across three rooms, bez5 holds two different values and one NULL, so the lookup
                ' is empty.
                Assert.Equal({Varies, Varies, "", ""}, {ts.txtRBez.Text, ts.txtRBez2.Text, ts.lookupBez4.SelectedValue, ts.lookupBez5.SelectedValue})
                SelectRooms(host, "100001-001-001-003")
                Assert.Equal({"Besprechungsraum Nord", "Zutritt nur für Berechtigte", "Grün"}, {ts.txtRBez.Text, ts.lookupBez4.SelectedValue, ts.cmbRoomColor.Text})
                ' Colours are read again when the drawing changes.
                host.DataSource().ExcecuteNonQuery("INSERT INTO t_fm_lookup (bereich,subbereich,name) VALUES ('TS','ROOM_COLOR','Violett')")
                ' XMLDocChanged is called directly as the drawing change, and it refills the
                ' colour combo from the lookup table: the four colours plus Violett make five.
                ts.XMLDocChanged(XMLDoc.CurrentXMLDoc)
                Assert.Equal(5, ts.cmbRoomColor.Items.Count)
            Finally
                ' Violett is removed so other tests again see four colours.
                host.DataSource().ExcecuteNonQuery("DELETE FROM t_fm_lookup WHERE name='Violett'")
                Reset(host)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Save_inserts_and_updates_every_selected_room_and_delete_removes_them()
        Using host As New TestHost
            Try
                Reset(host)
                ' Only R1 has a row, so the first save must insert rows for R2 and R3, and the
                ' second save must update R1's existing row.
                AddRow(host, R1, "Alt", "P", DBNull.Value, DBNull.Value, DBNull.Value)
                Dim ts = host.Open()
                SelectRooms(host, R2, R3)
                ts.txtRBez.Text = "Teamraum"
                ts.txtRBez2.Text = ""
                ts.lookupBez4.cmbValue.Text = "Bitte warten"
                ' A value typed into the bez4 lookup is added as a new lookup entry before saving.
                ' The Finally block deletes that entry.
                ts.lookupBez4.cmdAdd.PerformClick()
                ts.cmdRBezSave.PerformClick()
                Assert.Contains("Daten wurden erfolgreich gespeichert!", host.Messages)
                Dim r = Row(host, R3)
                Assert.Equal({"Teamraum", "Bitte warten"}, {CStr(r("bez")), CStr(r("bez4"))})
                ' The emptied bez2, the untouched bez5 and the missing colour are stored as NULL,
                ' not as empty strings.
                Assert.True(IsDBNull(r("bez2")) AndAlso IsDBNull(r("bez5")) AndAlso IsDBNull(r("color_id")))
                SelectRooms(host, R1, R2)
                ' R1 still holds "Alt" and R2 now holds "Teamraum", so the field shows the varies
                ' text. Saving over it then replaces bez in both rooms.
                Assert.Equal(Varies, ts.txtRBez.Text)
                ts.txtRBez.Text = "Büro Nord"
                ts.cmbRoomColor.SelectedValue = 3
                ts.cmdRBezSave.PerformClick()
                For Each id In {R1, R2}
                    Assert.Equal({"Büro Nord", "3"}, {CStr(Row(host, id)("bez")), CStr(Row(host, id)("color_id"))})
                    Assert.Contains("TU_RBEZ=Büro Nord", Shown(host, id))
                    ' Saving republishes the rooms, so the list entries show the new text and
                    ' colour id 3 as Rot.
                    Assert.Contains("TU_RCOLOR=Rot", Shown(host, id))
                Next
                ts.cmdRBezClear.PerformClick()
                Assert.Contains("Daten wurden erfolgreich gelöscht!", host.Messages)
                ' Delete removes only the rows of the selected rooms R1 and R2. R3's row stays,
                ' and the fields are cleared.
                Assert.Null(Row(host, R1))
                Assert.Null(Row(host, R2))
                Assert.NotNull(Row(host, R3))
                Assert.Equal("", ts.txtRBez.Text)
            Finally
                host.DataSource().ExcecuteNonQuery("DELETE FROM t_fm_lookup WHERE name='Bitte warten'")
                Reset(host)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub A_room_without_colour_shows_no_colour_and_saves_none()
        Using host As New TestHost
            Try
                Reset(host)
                ' Colour id 2 is shown as Grün.
                AddRow(host, R2, "A", DBNull.Value, DBNull.Value, DBNull.Value, 2)
                Dim ts = host.Open()
                SelectRooms(host, R1)
                Assert.Equal("", ts.cmbRoomColor.Text)
                SelectRooms(host, R2)
                Assert.Equal("Grün", ts.cmbRoomColor.Text)
                SelectRooms(host, R1)
                ' Going from a coloured room to one without a row must clear the colour combo
                ' rather than keep Grün from the previous selection.
                Assert.Equal("", ts.cmbRoomColor.Text)
                ts.txtRBez.Text = "Lager"
                ts.cmdRBezSave.PerformClick()
                ' With no colour chosen, the save writes NULL for color_id.
                Assert.True(IsDBNull(Row(host, R1)("color_id")))
            Finally
                Reset(host)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Save_delete_and_load_failures_show_their_messages()
        Using host As New TestHost
            Dim ts = host.Open()
            SelectRooms(host, R1)
            Dim ds = host.DataSource()
            ' With the table renamed, every query of the tab fails: the save, the delete and the
            ' load caused by selecting R2. The name is restored in Finally before the asserts, so
            ' a failing assert cannot leave the table renamed.
            ds.ExcecuteNonQuery("ALTER TABLE t_fm_raum_bez RENAME TO t_fm_raum_bez_weg")
            Try
                ts.cmdRBezSave.PerformClick()
                ts.cmdRBezClear.PerformClick()
                SelectRooms(host, R2)
            Finally
                ds.ExcecuteNonQuery("ALTER TABLE t_fm_raum_bez_weg RENAME TO t_fm_raum_bez")
            End Try
            For Each m In {"Fehler beim speichern", "Fehler beim löschen", "Fehler beim laden"}
                ' Only the start of each message up to the line break is compared, so the error
                ' text that follows may vary.
                Assert.Contains(host.Messages, Function(x) x.StartsWith(m & " der Raumbezichnungen." & vbNewLine))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Provider_is_registered_and_publishes_the_readable_floors_rooms()
        Dim pm = PlugInManager.Instance
        Dim topics As New List(Of String)
        Dim handler As PlugInManager.InformationPublishedEventHandler = Sub(t, topic, key, d) topics.Add(topic)
        ' The handler records the topic of each published event. It is removed in Finally because
        ' the manager is a shared instance that outlives this test.
        AddHandler pm.InformationPublished, handler
        Try
            ' Published data is cleared first, so only data published while this host opens is
            ' checked.
            pm.PublishedData.Clear()
            Using host As New TestHost(New Dictionary(Of String, String) From {{"Right.Tuerschilder.100001-001-002.Read", "false"}})
                host.Open()
                ' Opening calls XMLDocChanged, which publishes all.
                Dim d = pm.PublishedData("100001-001-001-003")
                Assert.Equal({"Besprechungsraum Nord", "max. 12 Personen", "Grün"}, {d("TU_RBEZ").Value, d("TU_RBEZ2").Value, d("TU_RCOLOR").Value})
                Assert.Contains("TU_RBEZ=Besprechungsraum Nord", Shown(host, "100001-001-001-003"))
                ' Without the read right on floor 002, its room 006 is not published at all.
                Assert.False(pm.PublishedData.ContainsKey("100001-001-002-006"))
                Assert.Equal("KOSTMan", topics.Last())
                Dim p As IElementsDataProvider = pm.ElementsDataProviders("RBezData")
                Assert.True(p.SupportsPublishAll)
                pm.PublishedData.Clear()
                topics.Clear()
                p.PublishData(XMLDoc.CurrentXMLDoc)
                Assert.Equal("Grün", pm.PublishedData("100001-001-001-003")("TU_RCOLOR").Value)
                ' PublishData on the provider alone publishes the RBez topic and then KOSTMan, in
                ' that order.
                Assert.Equal({"RBez", "KOSTMan"}, topics)
                Using host2 As New TestHost
                    host2.Open()
                    Assert.DoesNotContain("Fehler beim Laden!", host2.Messages)
                    ' A second host registers a new provider instance under the same name, which
                    ' replaces the first without a load error.
                    Assert.NotSame(p, pm.ElementsDataProviders("RBezData"))
                End Using
            End Using
        Finally
            RemoveHandler pm.InformationPublished, handler
        End Try
    End Sub

    <Fact>
    Public Sub A_new_selection_reaches_the_open_print_dialog()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, "Druck")
            Dim ts = host.Open()
            Dim ausgabe = PrintTests.Drucken(ts, "Druck")
            Try
                ' The private field holds the selected room ids as an SQL IN list, and it is read
                ' through reflection.
                Dim sel = GetType(TSAusgabe).GetField("m_SelectedElementsSQLIn", BindingFlags.NonPublic Or BindingFlags.Instance)
                SelectRooms(host, R1, R3)
                ' With R1 and R3 selected, the value is each id in single quotes, joined by commas
                ' in selection order.
                Assert.Equal("'" & R1 & "','" & R3 & "'", sel.GetValue(ausgabe))
                Assert.True(ausgabe.optSel.Enabled)
                SelectRooms(host)
                Assert.Equal("", sel.GetValue(ausgabe))
                ' An empty selection empties the list and disables the print option for selected
                ' rooms.
                Assert.False(ausgabe.optSel.Enabled)
            Finally
                ' The dialog's parent form is closed in Finally, so no form stays open for later
                ' tests.
                ausgabe.ParentForm.Close()
            End Try
        End Using
    End Sub
End Class
