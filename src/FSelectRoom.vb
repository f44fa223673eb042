' This form assigns rooms to a schema: the user searches rooms through a plugin search provider,
' checks rows in the upper grid and saves them as T_FM_BELEGFLAECHE rows, while the lower grid
' lists the current assignments and lets single ones be deleted. The constructor first makes sure
' a T_FM_VERSION row exists for TSMain.BerIDTuerschild and keeps its id in m_versionID, which
' every later insert writes. After each save or delete the assignment grid is reloaded from the
' database, so it always reflects the stored state and not in-memory edits.
Imports TORTERIO
Imports TORTERIO.XMLStructure
Imports TORTERIO.Search
Imports TORTERIO.PlugInLib
Imports TORTERIO.BLL

Public Class FSelectRoom

    ''' <summary>
    ''' Value of beleg_id used to filter, insert and delete assignments; fixed for the life of the
    ''' form.
    ''' </summary>
    Private m_SchemaID As Integer
    Dim m_ds As TORTERIODataSource
    ''' <summary>
    ''' Set only by DBEintragVorhanden; if that fails it stays at the Integer default 0 and saves
    ''' then write Vers_id 0.
    ''' </summary>
    Dim m_versionID As Integer
    ''' <summary>
    ''' Never reset, so once a matching provider has been found, later searches reuse it even if the
    ''' plugin list changes.
    ''' </summary>
    Dim m_Provider As ISearchProvider
    Private m_pluginManager As PlugInManager
    Private m_Result As ISearchResultList

    Public Sub New(ByVal ds As TORTERIODataSource, ByVal SchemaID As Integer, ByVal pluginManager As PlugInManager, ByVal SchemaName As String)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' With automatic columns off, the grids show only their designer-defined columns, which
        ' must map to the query and search result column names.
        Me.dgRooms.AutoGenerateColumns = False
        Me.dgZuweisung.AutoGenerateColumns = False
        m_ds = ds
        m_SchemaID = SchemaID
        lbUeberschrift.Text = "Raumauswahl zum Schema " & SchemaName
        m_pluginManager = pluginManager
        ' Must run before any save, because cmdSave_Click writes m_versionID into each new row.
        DBEintragVorhanden()
        LoadZuweisungen()
    End Sub
    Private Sub DBEintragVorhanden()
        Try
            ' <WICHTIGER DB EINTRAG ABSICHERN (LÖSCHUNG SEHR RIESKANT!!!)>
            ' T_FM_VERSION-Eintrag Version 1 Türschilder Ba. W. anlegen
            Dim sql As String = "select id from t_fm_version where ber_id=" & TSMain.BerIDTuerschild & ""
            ' Inserts the version row only when none exists for this ber_id, so repeated openings
            ' of the form do not create duplicates.
            If m_ds.RunQuery(sql).Rows.Count = 0 Then
                Dim uM As New InsertUpateManager(m_ds, "T_FM_VERSION")
                uM.AddDataParameter("ber_id", TSMain.BerIDTuerschild)
                uM.AddDataParameter("rkv_id", 999)
                uM.AddDataParameter("rkv_len", 3)
                uM.AddDataParameter("bestand", 0)
                uM.AddDataParameter("version", 1)
                uM.AddDataParameter("name", "Version 1")
                uM.AddDataParameter("cruid", DRARALIOSecurityProvider.CurrentUser.ID)
                uM.AddDataParameter("crdat", Now)
                uM.AddDataParameter("chuid", DRARALIOSecurityProvider.CurrentUser.ID)
                uM.AddDataParameter("chdat", Now)

                uM.PerformInsert()
            End If
            ' Hole Version ID
            sql = "select id from t_fm_version where ber_id=" & TSMain.BerIDTuerschild & ""
            Dim row As DataRow = m_ds.GetFirstRow(sql)
            m_versionID = row("id")
        Catch ex As Exception
            ' Failures are only logged and the form still opens, leaving m_versionID unset.
            LogHandler.LogError(GetType(FSelectRoom), "Fehler beim Einfügen des Datensatzes", ex)
        End Try
      
    End Sub
    Private Sub LoadZuweisungen()
        Try
            ' SQL DATEN BESCHAFFEN
            Dim sql As String = "select beleg.rkv_id ,QRR_RAUM.TUERSNR,QRR_RAUM.RAUMBUCHNUMMER,QRR_RAUM.NUTZUNG,wirtschaftskoerper" & vbNewLine
            'From
            sql &= " from t_fm_belegflaeche beleg left join qrr_raum on beleg.RKV_ID = QRR_RAUM.RKV_ID " & vbNewLine
            ' Property rows are matched on the first six characters of the room key, e.g. an
            ' rkv_id of 123456789 joins the liegid 123456.
            sql &= " left join t_liegenschaft on left(beleg.rkv_id,6) = t_liegenschaft.liegid" & vbNewLine
            ' Where 
            sql &= " where ber_id = " & TSMain.BerIDTuerschild & " And beleg_id = " & m_SchemaID & "" & vbNewLine
            sql &= " order by beleg.rkv_id,tuersnr"
            Dim dt As DataTable = m_ds.RunQuery(sql)
            dgZuweisung.DataSource = dt
        Catch ex As Exception
            LogHandler.LogError(GetType(FSelectRoom), "Fehler beim Anzeigen der Daten", ex)
        End Try
    End Sub

    Private Sub Search()
        Try
            Dim lstDynamicParams As New List(Of ISearchParameter)

            ' The loop does not stop at the first hit, so if several providers share the display
            ' name, the last one enumerated wins.
            For Each provider As ISearchProvider In m_pluginManager.SearchProviders.Values
                If provider.DisplayName = "Raumsuche" Then
                    m_Provider = provider
                End If
            Next
            If Not m_Provider Is Nothing Then
                ' Parameters are filled by position 0 to 4, so the provider must expose at least
                ' five; fewer raise an exception that is caught and logged below.
                Dim param As New SearchParameter(m_Provider.Parameters(0).Name, "", GetType(String))
                ' Each checkbox decides whether the filter text goes into its parameter; with
                ' several boxes checked the same text is sent to several parameters, and with none
                ' checked all five are empty.
                If chkTSNR.Checked = True Then
                    param.Value = Me.txtFilter.Text
                Else
                    param.Value = ""
                End If
                lstDynamicParams.Add(param)
                param = New SearchParameter(m_Provider.Parameters(1).Name, "", GetType(String))
                If chkRBNR.Checked = True Then
                    param.Value = Me.txtFilter.Text
                Else
                    param.Value = ""
                End If
                lstDynamicParams.Add(param)
                param = New SearchParameter(m_Provider.Parameters(2).Name, "", GetType(String))
                If chkRKVID.Checked = True Then
                    param.Value = Me.txtFilter.Text
                Else
                    param.Value = ""
                End If
                lstDynamicParams.Add(param)
                param = New SearchParameter(m_Provider.Parameters(3).Name, "", GetType(String))
                If chkRaumnutzung.Checked = True Then
                    param.Value = Me.txtFilter.Text
                Else
                    param.Value = ""
                End If
                lstDynamicParams.Add(param)
                param = New SearchParameter(m_Provider.Parameters(4).Name, "", GetType(String))
                ' The fifth parameter is always sent empty.
                param.Value = ""
                lstDynamicParams.Add(param)
                m_Result = m_Provider.Search(lstDynamicParams)
                If m_Result.Count > 0 Then
                    ' The grid binds to the whole DataTable that owns the first result's DataRow,
                    ' so all rows of that table are shown, not a list built from each result
                    ' entry.
                    dgRooms.DataSource = CType(m_Result.Result(0).Data, DataRow).Table
                Else
                    dgRooms.DataSource = Nothing
                    MsgBox("Kein Ergebnis gefunden.", MsgBoxStyle.Information)
                End If

            Else
                MsgBox("Bitte laden Sie Zuerst die RKV-View Erweiterung ""Daten Suche""", MsgBoxStyle.Information)

            End If
        Catch ex As Exception
            LogHandler.LogError(GetType(FSelectRoom), "Fehler bei der Suche", ex)
        End Try
    End Sub

    Private Sub txtFilter_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFilter.KeyDown
        ' Enter goes through the button click, so the empty-filter check there also applies to
        ' keyboard searches.
        If e.KeyCode = Keys.Enter Then cmdSearch.PerformClick()
    End Sub

    Private Sub dgZuweisung_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgZuweisung.CellContentClick
        Try
            ' Negative indices come from header clicks and are ignored.
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                Dim row As DataGridViewRow = dgZuweisung.Rows(e.RowIndex)
                If dgZuweisung.Columns(e.ColumnIndex).Name = "colDelete" Then

                    If MsgBox("Wollen Sie den Entrag wirklich entfernen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Dim sql As String = "delete from t_fm_belegflaeche where ber_id=" & TSMain.BerIDTuerschild & " and beleg_id=" & m_SchemaID & vbNewLine
                        ' Single quotes in the key are doubled for the SQL literal, and appending
                        ' an empty string turns a Nothing cell value into an empty string.
                        sql &= " and rkv_id ='" & Replace(row.Cells("colRKVID").Value & "", "'", "''") & "'"
                        m_ds.ExcecuteNonQuery(sql)
                    End If
                    ' The grid is reloaded even when the user answers No.
                    LoadZuweisungen()

                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FSelectRoom), "Fehler beim Entfernen der Zuweisung" & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdSearch_Click(sender As Object, e As EventArgs) Handles cmdSearch.Click
        Try
            ' An empty filter never reaches Search; errors here are swallowed silently, while
            ' Search logs its own.
            If Not txtFilter.Text = String.Empty Then
                Search()
            Else
                MsgBox("Suchkriterium muß eingegeben werden.", MsgBoxStyle.Information)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            For Each row As DataGridViewRow In dgRooms.Rows
                If row.Cells(colCheckbox.Name).Value = True Then
                    ' OBJEKT EINTRAGEN
                    Dim sql As String = "select rkv_id from t_fm_belegflaeche where Gewerk_id=49 and vers_id=" & m_versionID & vbNewLine
                    sql &= " and beleg_id=" & m_SchemaID & " and ber_id=" & TSMain.BerIDTuerschild & " and Rkv_id='" & Replace(row.Cells("colRKVID1").Value & "", "'", "''") & "'"
                    Dim dt As DataTable = m_ds.RunQuery(sql)
                    Dim uM As New InsertUpateManager(m_ds, "T_FM_BELEGFLAECHE")
                    uM.AddDataParameter("BER_ID", TSMain.BerIDTuerschild)
                    uM.AddDataParameter("BELEG_ID", m_SchemaID)
                    uM.AddDataParameter("RKV_ID", row.Cells("colRKVID1").Value)
                    uM.AddDataParameter("Gewerk_id", 49)
                    uM.AddDataParameter("Vers_id", m_versionID)
                    uM.AddDataParameter("cruid", DRARALIOSecurityProvider.CurrentUser.ID)
                    uM.AddDataParameter("crdat", DateAndTime.Now)
                    uM.AddDataParameter("chuid", DRARALIOSecurityProvider.CurrentUser.ID)
                    uM.AddDataParameter("chdat", DateAndTime.Now)
                    ' Already assigned rooms are skipped with a message, and the loop goes on with
                    ' the next checked row.
                    If dt.Rows.Count = 0 Then
                        uM.PerformInsert()
                    Else
                        MsgBox("Raum mit der Türschildnummer " & row.Cells("colTSNR1").Value & " ist bereits vorhanden.", MsgBoxStyle.Information)
                    End If

                End If
            Next
            ' Checkboxes are cleared only after all inserts have run; if an exception stops the
            ' loop, rows inserted so far stay saved and the marks remain.
            For Each row As DataGridViewRow In dgRooms.Rows
                row.Cells(colCheckbox.Name).Value = False
            Next
            ' Reloading shows the newly inserted assignments in the lower grid.
            LoadZuweisungen()
        Catch ex As Exception
            LogHandler.LogError(GetType(FSelectRoom), "Fehler beim Speichern der Daten", ex)
        End Try

    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Marks every search result row, so the next save tries to insert all of them.
    ''' </summary>
    Private Sub AlleSelektierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AlleSelektierenToolStripMenuItem.Click
        For Each row As DataGridViewRow In dgRooms.Rows
            row.Cells("colCheckbox").Value = True
        Next
    End Sub

    ''' <summary>
    ''' Clears all marks without touching the database.
    ''' </summary>
    Private Sub KeineSelektierenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KeineSelektierenToolStripMenuItem.Click
        For Each row As DataGridViewRow In dgRooms.Rows
            row.Cells("colCheckbox").Value = False
        Next
    End Sub
End Class
