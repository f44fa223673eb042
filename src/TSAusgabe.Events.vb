' Event handlers of the door-sign output control. They choose a data source (a schema, or the
' selection, property, object or whole set), fill version pickers from t_fm_version, manage
' schemas and print through prnDoc. The edit dialog and the create button fill m_dtRaum.
' prnDoc.Print then raises PrintPage once per page; it builds a static table on the first call,
' draws one page per call and resets its counters after the last page or an error. m_Abfrage
' decides whether printing filters on AUSWAHL, and m_Reload, set in schema mode, makes the next
' AktivSchalten call clear m_dtRaum.
Imports System.Drawing.Printing
Imports TORTERIO
Imports TORTERIO.Objekte
Imports System.Windows

Partial Public Class TSAusgabe
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Reloads m_dtRaum from the current filter on every click, so printing always uses fresh data;
    ''' the print job starts only when that gives at least one row.
    ''' </summary>
    Private Sub cmdErstellen_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdErstellen.Click
        RefreshRaumDataTable()
        If m_dtRaum Is Nothing OrElse m_dtRaum.Rows.Count = 0 Then
            MsgBox("Der ausgewählte Filter ergab keine Daten, Vorschau kann nicht angezeigt werden!", MsgBoxStyle.Exclamation, "")
        Else
            Try
                ' Print raises prnDoc_PrintPage once per page until it sets HasMorePages to False.
                Me.prnDoc.Print()
            Catch x As System.Exception
                MsgBox("Fehler beim Drucken!" & vbCrLf & x.Message, MsgBoxStyle.Critical, "")
            End Try
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.ParentForm.Close()
    End Sub

    ''' <summary>
    ''' Binds dgObjekte to the versions of one property. In the SQL, left(rkv_id,6) gives the
    ''' property id and substring(rkv_id,8,3) the object id, so rkv_id "123456-789" yields liegid
    ''' "123456" and objid "789". Substring(1,6) takes six characters of m_ObjIdsSQLIn starting
    ''' after its first character. Any error is swallowed and the grid keeps its old source.
    ''' </summary>
    Private Sub LoadDGobjekte()
        Try
            If Not m_ObjIds Is Nothing Then
                Dim SQLStr As String
                SQLStr = "select substring(rkv_id,8,3) as objid, left(rkv_id,6) as liegid,t_fm_version.id, tooltip as bez," & vbCrLf
                ' Because the WHERE clause already needs bestand <> 0, every returned name here
                ' gets the " (Bestand)" suffix.
                SQLStr = SQLStr & "case when bestand <> 0 then t_fm_version.name + ' (Bestand)' else t_fm_version.name end as versname " & vbCrLf
                SQLStr = SQLStr & "from t_fm_version left join fmsproject on t_fm_version.rkv_id = fmsproject.rkv_key where ber_id = 2 and bestand <> 0 and left(rkv_id,6) = '" & Me.m_ObjIdsSQLIn.Substring(1, 6) & "'"
                Dim dt As DataTable = m_datasource.RunQuery(SQLStr)
                dt.AcceptChanges()
                Me.dgObjekte.DataSource = dt
            End If
        Catch x As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets the list of the whole colCBVers column, either for every object of the property or for
    ''' the single object in cbObjekte; the connection is closed on success and on error.
    ''' </summary>
    Private Sub FillVersion()
        Try
            m_datasource.OpenConnection()
            Dim strSQL As String = ""
            ' "Alle Objekte" is the entry that Label1Text puts at index 0 of the object list.
            If Me.cbObjekte.SelectedValue = "Alle Objekte" Then
                strSQL = "select id,case when bestand = 1 then [name] + ' (Bestand)' else [name] end as versname from t_fm_version where left(rkv_id,6) ='" + Me.m_ObjIdsSQLIn.Substring(1, 6) + "' and ber_id = 2"
            Else
                strSQL = "select id,case when bestand = 1 then [name] + ' (Bestand)' else [name] end as versname from t_fm_version where rkv_id ='" + Me.cbObjekte.SelectedValue.ToString + "' and ber_id = 2"

            End If
            Dim VDT As DataTable = m_datasource.RunQuery(strSQL)
            Me.colCBVers.DisplayMember = "versname"
            Me.colCBVers.ValueMember = "ID"
            Me.colCBVers.DataSource = VDT
            m_datasource.CloseConnection()
        Catch x As System.Exception
            m_datasource.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Called with an SQL IN fragment of the selected elements; an empty string disables the
    ''' selection option.
    ''' </summary>
    Public Sub SelectionChanged(ByVal SelectedElementsSQLIn As String)
        m_SelectedElementsSQLIn = SelectedElementsSQLIn
        Me.optSel.Enabled = m_SelectedElementsSQLIn <> String.Empty
        If Not Me.optGes.Checked Then
            ' When the selection becomes empty while optSel was checked, this turns True and
            ' switches to optGes; in every other case it assigns False, so optGes stays unchecked.
            Me.optGes.Checked = Not Me.optSel.Enabled And Me.optSel.Checked
        End If
    End Sub

    Private Sub dgObjekte_DataError(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dgObjekte.DataError
        ' Swallows grid data errors, for example a combo cell value missing from its list, so the
        ' grid shows no error dialog of its own.
        e.ThrowException = False
        e.Cancel = False
    End Sub

    Private Sub radGrobPlan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radGrobPlan.CheckedChanged
        If Me.radGrobPlan.Checked Then
            Me.cbGVersion.Visible = True

        Else
            Me.cbGVersion.Visible = False

        End If
    End Sub

    Private Sub radDetailPlan_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radDetailPlan.CheckedChanged
        If Me.radDetailPlan.Checked Then
            Me.dgObjekte.Visible = True
            'Combos füllen
            Dim StrSQL As String
            ' Each row gets its own version list filtered by that row's property and object ids,
            ' which takes precedence over the column-wide list set in FillVersion.
            For Each MyRow As DataGridViewRow In Me.dgObjekte.Rows
                StrSQL = "select  id, case when bestand <> 0 then [name] + ' (Bestand)' else [name] end as versname    from t_fm_version  where ber_id = 2 and left(rkv_id,6) = '" & MyRow.Cells(Me.colLiegID.Name).Value & "' and substring(rkv_id,8,3)='" & MyRow.Cells(Me.colObjID.Name).Value & "'"
                ' Copy gives each cell a separate table, whatever RunQuery hands back.
                CType(MyRow.Cells(Me.colCBVers.Name), DataGridViewComboBoxCell).DataSource = Me.m_datasource.RunQuery(StrSQL).Copy
                CType(MyRow.Cells(Me.colCBVers.Name), DataGridViewComboBoxCell).DisplayMember = "versname"
                CType(MyRow.Cells(Me.colCBVers.Name), DataGridViewComboBoxCell).ValueMember = "id"

            Next
        Else
            Me.dgObjekte.Visible = False

        End If


    End Sub

    ''' <summary>
    ''' Loads data if there is none yet, lets the user edit it in a modal dialog and takes back the
    ''' grid's table. If the cast or the dialog fails, the error is swallowed and the buttons keep
    ''' their state.
    ''' </summary>
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
        Try
            If m_dtRaum Is Nothing Then
                RefreshRaumDataTable()
            End If
            Using myForm As New TSAusgabeEdit(Me.m_datasource, Me.m_dtRaum, Me.m_Doc)
                myForm.Text = "Daten bearbeiten ..."
                myForm.Icon = My.Resources.alsavex_24
                ' Set before the dialog runs so that PrintPage later prints only rows marked in
                ' AUSWAHL.
                m_Abfrage = True
                myForm.ShowDialog(Me)
                m_dtRaum = CType(myForm.dgAusgabe.DataSource, DataTable)
            End Using

            ' Preview, printer settings and print stay enabled only while edited data has rows.
            If Not m_dtRaum Is Nothing AndAlso m_dtRaum.Rows.Count > 0 Then
                cmdPreview.Enabled = True
                cmdPrinterSettings.Enabled = True
                cmdErstellen.Enabled = True
            Else
                cmdPreview.Enabled = False
                cmdPrinterSettings.Enabled = False
                cmdErstellen.Enabled = False
            End If
        Catch x As System.Exception
        End Try
    End Sub

    Private Sub prnDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles prnDoc.PrintPage
        ' Static keeps the table across the PrintPage calls of one job; it is Nothing on the first
        ' page, which triggers the build.
        Static RaumData As DataTable = Nothing
        Try
            If RaumData Is Nothing Then
                'aufbauen der daten...
                RaumData = CreateRoomDataTable(GetNamesPerRow())
                ' After the edit dialog has run, only rows with AUSWAHL set to True are printed.
                ' Rows with DBNull there, and rows deleted there, are skipped. Otherwise every row of m_dtRaum is printed.
                If m_Abfrage Then
                    For Each row As DataRow In m_dtRaum.Rows
                        If row.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(row("AUSWAHL")) AndAlso row("AUSWAHL") = True Then
                            RaumData.ImportRow(row)
                        End If
                    Next
                Else
                    For Each row As DataRow In m_dtRaum.Rows
                        RaumData.ImportRow(row)
                    Next
                End If
                ' Pages are rows divided by labels per page, rounded up: 25 rows on a 3 x 4 layout
                ' give 25 / 12 = 2.08, so 3 pages.
                m_Pages = CInt(Math.Ceiling(RaumData.Rows.Count / (m_Doc.Rows * m_Doc.Cols)))
                Me.m_PageCount = 1
            End If
            ' On a real printer the drawing origin sits at the hard margin, so negative offsets
            ' move drawing back to the physical page edge; the preview has no hard margin, so
            ' offsets are zero.
            If Not m_PrintPreview Then
                Me.m_Doc.UserOffsetX = -e.PageSettings.HardMarginX
                Me.m_Doc.UserOffsetY = -e.PageSettings.HardMarginY
            Else
                Me.m_Doc.UserOffsetX = 0
                Me.m_Doc.UserOffsetY = 0
            End If
            ' The page index passed to Render is zero-based, so the first call draws page 0.
            Me.m_Doc.Render(e.Graphics, RaumData, e.PageSettings.Bounds.Width, e.PageSettings.Bounds.Height, Me.m_PageCount - 1)
            ' With 3 pages, calls 1 and 2 report more pages and call 3 ends the job.
            e.HasMorePages = (Me.m_PageCount < Me.m_Pages)
            Me.m_PageCount += 1
            If Not e.HasMorePages Then
                ' After the last page everything is reset; m_Pages is computed again on the next
                ' job's first page, so this value is not used for paging.
                Me.m_Pages = CInt(RaumData.Rows.Count / (m_Doc.Rows * m_Doc.Cols))
                Me.m_PageCount = 1
                Me.m_PrintPreview = False
                RaumData = Nothing
            End If
        Catch x As System.Exception
            ' The error is shown, then the job is cancelled so that no further PrintPage calls
            ' follow.
            LogHandler.ShowError(GetType(TSAusgabe), "Fehler beim Darstellen der Türschilder!" & vbCrLf & x.Message, "Türschilder...", x)
            e.HasMorePages = False
            e.Cancel = True
            ' A failed job resets as the last page does, so the next job rebuilds its data.
            Me.m_PageCount = 1
            Me.m_PrintPreview = False
            RaumData = Nothing
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        TORTERIO.PlugInLib.PlugInManager.ShowHelp(Me, "ms-its:hilfesystem.chm::/Tuerschilder.chm::/Tuerschilder.htm#TuerDrucken")
    End Sub


    ''' <summary>
    ''' Schema mode turns off the filter controls and shows the schema add, edit and delete icons,
    ''' while keeping the object combo, data query and print buttons usable.
    ''' </summary>
    Private Sub optSchema_CheckedChanged(sender As Object, e As EventArgs) Handles optSchema.CheckedChanged
        If optSchema.Checked Then
            AktivSchalten(False)
            m_dtRaum = Nothing
            cbObjekte.Enabled = True
            cmdQueryData.Enabled = True
            cmdPrinterSettings.Enabled = True
            cmdPreview.Enabled = True
            cmdErstellen.Enabled = True
            chkExterne.Enabled = True
            m_dtRaum = Nothing
            ' AktivSchalten(False) has already run above, so this flag is read on the next switch
            ' to another option, which then clears m_dtRaum again.
            m_Reload = True
        End If
        ' Runs on both check and uncheck; one option change fires this for the old and the new
        ' button, so cbObjekte is rebound twice.
        Label1Text()
    End Sub

    Private Sub optSel_CheckedChanged(sender As Object, e As EventArgs) Handles optSel.CheckedChanged
        If optSel.Checked Then
            AktivSchalten(True)
        End If
        Label1Text()
    End Sub

    Private Sub optLieg_CheckedChanged(sender As Object, e As EventArgs) Handles optLieg.CheckedChanged
        If optLieg.Checked Then
            AktivSchalten(True)
        End If
        Label1Text()
    End Sub

    Private Sub optObj_CheckedChanged(sender As Object, e As EventArgs) Handles optObj.CheckedChanged
        If optObj.Checked Then
            AktivSchalten(True)
        End If
        Label1Text()
    End Sub

    Private Sub optGes_CheckedChanged(sender As Object, e As EventArgs) Handles optGes.CheckedChanged
        If optGes.Checked Then
            AktivSchalten(True)
        End If
        Label1Text()
    End Sub
    ''' <summary>
    ''' Enables the filter controls for every mode except schema mode and shows the schema icons
    ''' only when they are disabled. If m_Reload was set, it discards the loaded data once.
    ''' </summary>
    Private Sub AktivSchalten(Status As Boolean)
        Try
            Me.radGrobBestand.Enabled = Status
            Me.radGrobPlan.Enabled = Status
            Me.cbGVersion.Enabled = Status
            Me.radDetailBestand.Enabled = Status
            Me.radDetailPlan.Enabled = Status
            Me.dgObjekte.Enabled = Status
            Me.chkExterne.Enabled = Status
            cbAbteilungen.Enabled = Status


            Me.picAdd.Visible = Not Status
            Me.picEdit.Visible = Not Status
            Me.picDel.Visible = Not Status
            If m_Reload Then
                m_dtRaum = Nothing
                m_Reload = False
            End If
        Catch x As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' In schema mode binds cbObjekte to the schema list; otherwise to m_ObjIds with "Alle Objekte"
    ''' first. If m_ObjIds is Nothing, AddRange throws and the swallowed error leaves the combo as
    ''' it was.
    ''' </summary>
    Private Sub Label1Text()
        Try
            If optSchema.Checked Then
                cbObjekte.DataSource = Nothing
                Label1.Text = "Wählen Sie ein Schema aus : "
                LoadSchema()
            Else
                Label1.Text = "Wählen Sie ein Objekt aus :"
                Dim l As New List(Of String)
                l.AddRange(m_ObjIds)
                l.Insert(0, "Alle Objekte")
                cbObjekte.DataSource = l
            End If

        Catch x As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Puts a placeholder row with autoid -1 at the top, which the edit and delete handlers test
    ''' for.
    ''' </summary>
    Private Sub LoadSchema()
        Try
            Dim SQLSTR As String = "select distinct schemaname as schemaname,autoid from t_ts_schema order by schemaname"
            Dim dt As DataTable = m_datasource.RunQuery(SQLSTR)
            Dim newRow As DataRow = dt.NewRow
            newRow("schemaname") = "Bitte wählen"
            newRow("autoid") = -1
            dt.Rows.InsertAt(newRow, 0)
            cbObjekte.DisplayMember = "schemaname"
            cbObjekte.ValueMember = "autoid"
            cbObjekte.DataSource = dt
        Catch x As System.Exception
        End Try
    End Sub

    Private Sub picAdd_Click(sender As Object, e As EventArgs) Handles picAdd.Click
        Try
            Dim myForm As New FSchemaAdd(m_datasource)
            myForm.StartPosition = FormStartPosition.CenterParent
            myForm.ShowDialog()
            ' Rebinding the list makes a newly added schema appear and selects the placeholder
            ' again.
            Label1Text()
        Catch x As System.Exception
        End Try
    End Sub

    Private Sub picEdit_Click(sender As Object, e As EventArgs) Handles picEdit.Click
        Try
            ' Only one non-modal editor exists at a time; a second click brings it to the front.
            If m_SchemaEditForm Is Nothing Then
                If cbObjekte.SelectedValue <> -1 Then
                    Dim lastSchema As Integer = CInt(cbObjekte.SelectedValue)
                    m_SchemaEditForm = New FSelectRoom(Me.m_datasource, CInt(cbObjekte.SelectedValue), m_PluginManager, cbObjekte.Text)
                    m_SchemaEditForm.StartPosition = FormStartPosition.CenterParent
                    m_SchemaEditForm.Show()
                    ' When the editor closes, the field is cleared, the list is reloaded and the
                    ' schema that was being edited is selected again.
                    AddHandler m_SchemaEditForm.FormClosed, Sub(senderLam As System.Object, eLam As System.Windows.Forms.FormClosedEventArgs)
                                                                m_SchemaEditForm = Nothing
                                                                Me.Label1Text()
                                                                cbObjekte.SelectedValue = lastSchema
                                                            End Sub

                Else
                    MsgBox("Bitte wählen Sie ein Schema aus.", MsgBoxStyle.Information)
                End If
            Else
                m_SchemaEditForm.BringToFront()
            End If
        Catch x As System.Exception
            LogHandler.ShowError(GetType(TSAusgabe), "Fehler beim öffnen der Rauswauswahl.", x)
        End Try
    End Sub

    Private Sub picDel_Click(sender As Object, e As EventArgs) Handles picDel.Click
        Try
            If cbObjekte.SelectedValue <> -1 Then
                If MsgBox("Wollen Sie das Schema wirklich löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    ' Deletes the schema's area rows for the door-sign ber_id first, then the
                    ' schema row itself.
                    Dim SQLSTR As String = "delete from t_fm_belegflaeche where ber_id=" & TSMain.BerIDTuerschild & " and beleg_id=" & cbObjekte.SelectedValue
                    m_datasource.ExcecuteNonQuery(SQLSTR)
                    SQLSTR = "delete from t_ts_Schema where autoid=" & cbObjekte.SelectedValue
                    m_datasource.ExcecuteNonQuery(SQLSTR)
                    ' Label1Text calls LoadSchema again in schema mode, so the list is bound
                    ' twice.
                    LoadSchema()
                    Label1Text()
                End If
            Else
                MsgBox("Es muß ein Schema ausgewählt werden.", MsgBoxStyle.Information)
            End If
        Catch x As System.Exception
            LogHandler.LogError(GetType(TSAusgabe), "Fehler beim Löschen", x)
        End Try
    End Sub

    Private Sub cmdDruckerauswahl_Click(sender As Object, e As EventArgs) Handles cmdDruckerauswahl.Click
        dlgPrinter.UseEXDialog = False
        dlgPrinter.ShowDialog(Me)
        ' The dialog result is not checked, so the dialog's settings are applied even when it is
        ' cancelled.
        prnDoc.PrinterSettings = dlgPrinter.PrinterSettings
        UpdatePrintInfoLabel()
    End Sub

    Private Sub chkFilterChanges_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterChanges.CheckedChanged
        ' The date range is editable only while change filtering is on.
        datFilterFrom.Enabled = chkFilterChanges.Checked
        datFilterTo.Enabled = chkFilterChanges.Checked
    End Sub
End Class
