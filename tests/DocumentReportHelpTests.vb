' The documents tab, the report button with the door QR report, and the help buttons (issue 7).
Imports System.Reflection
Imports TORTERIO.BLL.Documents
Imports TORTERIO.BLL.DRARALIO
Imports TORTERIO.PlugInLib

''' <summary>
''' Each test opens the plug-in inside a TestHost and drives it by clicks, then checks grids, the
''' database, host.Messages and open forms. Dialogs the plug-in shows are answered by actions queued
''' in host.Dialogs beforehand, each receiving the shown form.
''' </summary>
Public Class DocumentReportHelpTests

    ''' <summary>
    ''' Finds the column by name, so reordering the plug-in's grid columns does not break the tests.
    ''' </summary>
    Private Shared Sub ClickCell(dg As DataGridView, column As String, row As Integer)
        TestHost.CellClick(dg, dg.Columns(column).Index, row)
    End Sub

    Private Shared Function Header(ts As TSMain) As ucHeader
        Return ts.panTop.Controls.OfType(Of ucHeader).First()
    End Function

    ''' <summary>
    ''' Empties t_doc_document through the host's data source and returns that source, so each test
    ''' seeds only the documents it asserts on.
    ''' </summary>
    Private Shared Function ClearDocuments(host As TestHost) As TORTERIO.XMLStructure.TORTERIODataSource
        Dim ds = host.DataSource()
        ds.ExcecuteNonQuery("DELETE FROM t_doc_document")
        Return ds
    End Function

    ''' <summary>
    ''' Names are in grid row order, and Assert.Equal on arrays compares that order too.
    ''' </summary>
    Private Shared Function Names(ts As TSMain) As String()
        Return ts.dgDokumente.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("colBezeichnung").Value)).ToArray()
    End Function

    <Fact>
    Public Sub Open_creates_category_and_word_and_lists_the_categorys_documents()
        Using host As New TestHost
            Dim ds = ClearDocuments(host)
            ' Only Plan.pdf has both category 2080 and word 10. Fremd.pdf differs in word and
            ' Andere.pdf in category, so the single expected row shows the grid filters on both.
            ds.ExcecuteNonQuery("INSERT INTO t_doc_document (category_id, word_id, rkv_id, bezeichnung, az) VALUES (2080, 10, 'TuerschildDok', 'Plan.pdf', 'A1'), (2080, 11, 'TuerschildDok', 'Fremd.pdf', ''), (999, 10, 'TuerschildDok', 'Andere.pdf', '')")
            ' Deleting the category and its words first means the two GetValue checks prove that
            ' Open created them.
            ds.ExcecuteNonQuery("DELETE FROM t_doc_word WHERE category_id = 2080; DELETE FROM t_doc_category WHERE id = 2080")
            Dim ts = host.Open()
            Assert.Equal("TuerschildDok", CStr(ds.GetValue("SELECT name FROM t_doc_category WHERE id = 2080")))
            Assert.Equal(1, CInt(ds.GetValue("SELECT count(*) FROM t_doc_word WHERE category_id = 2080 AND id = 10")))
            Assert.Equal({"Plan.pdf"}, Names(ts))
            Assert.Equal("A1", CStr(ts.dgDokumente.Rows(0).Cells("colAZ").Value))
            ' Of the eight columns, only these three are visible, and in this order.
            Assert.Equal({"colBezeichnung", "colAZ", "colDatumVertrag"},
                         ts.dgDokumente.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).Select(Function(c) c.Name).ToArray())
            Assert.Equal(8, ts.dgDokumente.Columns.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Each handler is queued before its click because the FDoc dialog is shown while that click
    ''' runs.
    ''' </summary>
    <Fact>
    Public Sub Context_menu_adds_and_removes_a_document_through_the_document_dialog()
        ' Written to the shared temp folder under a fixed name; the grid is expected to list the
        ' new document by this file name.
        Dim pdf As String = Path.Combine(Path.GetTempPath(), "Fluchtplan.pdf")
        File.WriteAllBytes(pdf, Text.Encoding.ASCII.GetBytes("%PDF-1.4 Fluchtplan"))
        Using host As New TestHost
            ClearDocuments(host)
            Dim ts = host.Open()
            Dim shown As Boolean = False
            host.Dialogs.Enqueue(Sub(f)
                                     Dim d = CType(f, FDoc)
                                     ' shown stays False if the dialog never appears, so
                                     ' Assert.True also proves that it opened.
                                     shown = d.ShowAddLink AndAlso d.ShowEntfernenColumn
                                     d.AddFile(pdf)
                                     d.Close()
                                 End Sub)
            ts.cmnuDokAdd.PerformClick()
            Assert.True(shown)
            Assert.Equal({"Fluchtplan.pdf"}, Names(ts))
            host.Dialogs.Enqueue(Sub(f)
                                     Dim d = CType(f, FDoc)
                                     ' Clicking the remove cell of the dialog's first row deletes
                                     ' the only document, which leaves the tab's grid empty.
                                     ClickCell(d.dgDocs, "colEntfernen", 0)
                                     d.Close()
                                 End Sub)
            ts.cmnuDokDel.PerformClick()
            Assert.Empty(Names(ts))
            Assert.Empty(host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Clicking_a_documents_name_opens_the_stored_file()
        Using host As New TestHost
            Dim ds = ClearDocuments(host)
            Dim content As Byte() = Text.Encoding.ASCII.GetBytes("%PDF-1.4 Raumplan")
            ds.ExcecuteNonQuery("INSERT INTO t_doc_document (category_id, word_id, rkv_id, bezeichnung, name, ext, data) VALUES (2080, 10, 'TuerschildDok', 'Raumplan.pdf', 'Raumplan', '.pdf', @d)", ds.GetNewParameter("@d", content))
            Dim ts = host.Open()
            ' Reset first, so the Null check after the colAZ click shows that this click opened
            ' nothing.
            DocumentHelper.LastOpenedFile = Nothing
            ClickCell(ts.dgDokumente, "colAZ", 0)
            Assert.Null(DocumentHelper.LastOpenedFile)
            ClickCell(ts.dgDokumente, "colBezeichnung", 0)
            Assert.EndsWith("Raumplan.pdf", DocumentHelper.LastOpenedFile)
            ' The opened file must hold exactly the bytes inserted above.
            Assert.Equal(content, File.ReadAllBytes(DocumentHelper.LastOpenedFile))
        End Using
    End Sub

    ''' <summary>
    ''' Each case holds a key, a value and the expected state; mixing String and Boolean makes it an
    ''' Object array, hence CStr and CBool. Each case sets only its own key, and 200 lies above the
    ''' limit of 100 given in the test name.
    ''' </summary>
    <Fact>
    Public Sub Context_menus_need_write_right_and_group_level_up_to_100()
        For Each s In {({"Right.Tuerschilder.Write", "true", True}), ({"Right.Tuerschilder.Write", "false", False}),
                       ({"Right.Tuerschilder.GroupLevel", "200", False})}
            Using host As New TestHost(New Dictionary(Of String, String) From {{CStr(s(0)), CStr(s(1))}})
                Dim ts = host.Open()
                Assert.Equal(CBool(s(2)), ts.cmsDokumente.Enabled)
                Assert.Equal(CBool(s(2)), ts.cms.Enabled)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Report_button_needs_a_selection_and_shows_the_doors_of_the_selected_rooms_with_QR_codes()
        Using host As New TestHost
            Dim ts = host.Open()
            Header(ts).cmdReports.PerformClick()
            Assert.Contains("Es wurden keine Räume im Plan selektiert!", host.Messages)
            Assert.Empty(Application.OpenForms.OfType(Of FReports))
            ' Indices 1 and 2 of the host's room list are rooms 100001-001-001-002 and -003, as
            ' the expected @selrkvids value shows.
            host.Window.lstRooms.SetSelected(1, True)
            host.Window.lstRooms.SetSelected(2, True)
            Header(ts).cmdReports.PerformClick()
            Dim rep = Application.OpenForms.OfType(Of FReports).Single()
            Try
                Assert.Contains("TUER", rep.Text)
                Assert.Contains("tester", rep.Text)
                Assert.Equal("'100001-001-001-002','100001-001-001-003'", rep.SQLParameters("@selrkvids"))
                ' m_Ids is private, so it is read by reflection; if the field is renamed, GetField
                ' returns Nothing and GetValue throws. It is expected to include 100001-001-002,
                ' which neither selected room starts with.
                Assert.Equal({"'100001-001-001'", "'100001-001-002'"}, CType(GetType(FReports).GetField("m_Ids", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(rep), String()))
                Assert.Equal("qrTürenZuRaum.sql", CStr(rep.lstReports.SelectedItem))
                rep.cmdRun.PerformClick()
                Assert.Equal({"T001-001-002-1", "T001-001-003-1", "T001-003-2"}, rep.dgData.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("TUER_ID").Value)).ToArray())
                Dim reader As New ZXing.BarcodeReader ' the QR codes the window shows
                For Each r As DataGridViewRow In rep.dgData.Rows
                    ' Decoding each row's QR bitmap with ZXing must give back that row's TUER_ID.
                    Assert.Equal(CStr(r.Cells("TUER_ID").Value), reader.Decode(CType(r.Cells("TuerIDQR").FormattedValue, Bitmap)).Text)
                Next
            Finally
                ' The report is found through Application.OpenForms and is not disposed by the
                ' host's Using, so it is closed here even when an assertion fails.
                rep.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Help_buttons_ask_the_host_for_their_topic_and_help_namespace_comes_from_the_plugin()
        Using host As New TestHost
            ' The template saved under Hilfe is the one the print dialog is opened with further
            ' down.
            TemplateListTests.SaveTemplate(host, "Hilfe")
            Dim ts = host.Open()
            Dim chm As String = Path.Combine(Path.GetDirectoryName(GetType(TSMain).Assembly.Location), "GarlaRen.chm")
            Assert.Equal(chm, ts.hlp.HelpNamespace)
            ' Cleared first, so the EndsWith checks cannot pass on a topic left over from an
            ' earlier test.
            PlugInManager.LastHelpTopic = Nothing
            Header(ts).cmdHelp.PerformClick()
            Assert.EndsWith("#TuerUeberschrift", PlugInManager.LastHelpTopic)
            ' The host window is expected to echo the requested topic in its status label.
            Assert.Equal("Hilfe: " & PlugInManager.LastHelpTopic, host.Window.lblStatus.Text)
            Dim prn = PrintTests.Drucken(ts, "Hilfe")
            Try
                Assert.Equal(chm, prn.hlp.HelpNamespace)
                prn.cmdHelp.PerformClick()
                Assert.EndsWith("#TuerDrucken", PlugInManager.LastHelpTopic)
            Finally
                ' prn is a control inside the print form, so its parent form is the one that gets
                ' closed.
                prn.ParentForm.Close()
            End Try
        End Using
    End Sub
End Class
