' Lists the schema names from t_ts_schema in a grid and lets the user add a name, rename names in
' the grid, or delete a schema together with its rows in t_fm_belegflaeche. Every query runs
' through m_ds, which the constructor stores before the first load. LoadDaten rebinds the grid
' after each add and delete. Editing a cell enables Save, which writes the bound rows back and
' disables itself again.
Imports TORTERIO.XMLStructure
Public Class FSchemaAdd

    Private m_ds As TORTERIODataSource

    Public Sub New(ds As TORTERIODataSource)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_ds = ds
        ' m_ds must be assigned before this call, because LoadDaten queries through it.
        LoadDaten()
    End Sub

    Private Sub LoadDaten()
        Try
            ' autoid is loaded alongside the name so that later updates and deletes can address
            ' each row by its key.
            Dim qry As String = "select schemaname,autoid from t_ts_schema order by schemaname"
            Dim dt = m_ds.RunQuery(qry)
            dgSchema.DataSource = dt
        Catch ex As Exception
            MsgBox("Fehler beim Laden der Daten.")
        End Try
    End Sub

    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        Try
            If tbSchemaname.Text <> String.Empty Then
                ' Single quotes are doubled to keep the name a valid SQL literal. An empty text
                ' box does nothing, and a name that already exists only shows the info message.
                Dim qry = "select * from t_ts_schema where schemaname ='" & tbSchemaname.Text.Replace("'", "''") & "'"
                Dim dt = m_ds.RunQuery(qry)
                If dt.Rows.Count = 0 Then
                    qry = "insert into t_ts_schema (schemaname) values('" & tbSchemaname.Text.Replace("'", "''") & "')"
                    m_ds.ExcecuteNonQuery(qry)
                    MsgBox("Schema erfolgreich angelegt")
                    tbSchemaname.Text = ""
                    ' Reloading rebinds the grid so that the new row appears with the autoid the
                    ' database assigned.
                    LoadDaten()
                Else
                    MsgBox("Schemaname bereits vorhanden", MsgBoxStyle.Information)
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler beim Laden der Daten." & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Try
            Dim qry As String = ""
            ' Every row of the bound table is written back, not only the changed ones. The cast
            ' relies on the grid still holding the DataTable from LoadDaten.
            For Each row As DataRow In CType(dgSchema.DataSource, DataTable).Rows
                qry = "update t_ts_schema set schemaname='" & row("schemaname").ToString().Replace("'", "''") & "' where autoid=" & row("autoid")
                m_ds.ExcecuteNonQuery(qry)
            Next
            ' Save stays off until the next cell edit re-enables it.
            cmdSave.Enabled = False

        Catch ex As Exception
            ' Errors are shown, and Save stays enabled.
            TORTERIO.LogHandler.ShowError(GetType(FSchemaAdd), "Fehler beim Speichern" & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub dgSchema_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgSchema.CellContentClick
        Try
            ' Header clicks report an index of -1 and are ignored here.
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                Dim row As DataGridViewRow = dgSchema.Rows(e.RowIndex)

                If dgSchema.Columns(e.ColumnIndex).Name = "colDelete" Then
                    If MsgBox("Wollen Sie das Schema wirklich löschen?" & vbNewLine &
                              "Alle Zuweisungen werden gelöscht,", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        'löschen
                        Dim qry As String = "delete from t_ts_schema where autoid=" & row.Cells("colAutoid").Value
                        m_ds.ExcecuteNonQuery(qry)
                        'löschen in Belegschema
                        qry = "delete from t_fm_belegflaeche where ber_id=" & TSMain.BerIDTuerschild & " and beleg_id=" & row.Cells("colAutoid").Value
                        m_ds.ExcecuteNonQuery(qry)
                        LoadDaten()
                    End If

                End If

            End If
        Catch ex As Exception
            MsgBox("Fehler " & ex.Message)
        End Try

    End Sub

    Private Sub dgSchema_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgSchema.CellValueChanged
        ' Any value change in the grid marks unsaved edits.
        cmdSave.Enabled = True
    End Sub
End Class
