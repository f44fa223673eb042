' A Windows Forms editor shows a room table for door signs in a grid. The user can edit, copy,
' delete and select its rows, clear them, and save them to or load them from XML. The DataTable
' passed to the constructor becomes the grid's data source on load, so every grid edit, row
' removal, clear or XML load changes the caller's table directly. On load the form builds one grid
' column per table column, then sets German header texts, then decides which columns are visible
' from the document's AnzeigeSpalten list and the show-all checkbox. Most handlers swallow their
' exceptions, so a failure silently stops the action partway.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports TORTERIO
Imports System.Data
Imports System.Linq

''' <summary>
''' Datengrid für die neuen Tuerschilder
''' </summary>
Public Class TSAusgabeEdit

    Dim m_datasource As TORTERIO.XMLStructure.TORTERIODataSource
    ''' <summary>
    ''' Set to the same DataTable object as m_dtRaum, not a copy, so clearing or loading rows
    ''' changes it too.
    ''' </summary>
    Dim m_dtRaumOriginal As DataTable
    Dim m_dtRaum As DataTable
    Dim m_dt As DataTable
    ''' <summary>
    ''' Supplies AnzeigeSpalten, the semicolon-separated list of text columns that ShowSpalten
    ''' shows.
    ''' </summary>
    Dim m_DOC As SerienDruckDokument

    Public Sub New(Ds As TORTERIO.XMLStructure.TORTERIODataSource, dtRaum As System.Data.DataTable, DOC As SerienDruckDokument)

        InitializeComponent()

        m_datasource = Ds
        m_dtRaum = dtRaum
        m_dtRaumOriginal = dtRaum
        m_DOC = DOC

    End Sub

    Private Sub TSAusgabeEdit_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        Try
            ' The grid adds no columns from the table itself, so only the columns built here and
            ' those defined in the designer, such as the delete column coldel, appear.
            dgAusgabe.AutoGenerateColumns = False
            For Each col As System.Data.DataColumn In m_dtRaum.Columns
                ' The data type picks the column kind: Boolean becomes a checkbox, String a text
                ' box, and anything else an image column, which ShowSpalten later hides. Name is
                ' the column name, which spalte_umbenennen and ShowSpalten look up, while binding
                ' uses Caption, which equals the column name unless a caption was set.
                If col.DataType = GetType(Boolean) Then

                    Dim chkcol As New DataGridViewCheckBoxColumn()
                    chkcol.Name = col.ColumnName
                    chkcol.Width = 100
                    chkcol.FillWeight = 50
                    chkcol.DataPropertyName = col.Caption
                    dgAusgabe.Columns.Add(chkcol)

                ElseIf col.DataType = GetType(String) Then

                    Dim txcol As New DataGridViewTextBoxColumn()
                    txcol.Name = col.ColumnName
                    txcol.Width = 100
                    txcol.FillWeight = 50
                    txcol.DataPropertyName = col.Caption
                    dgAusgabe.Columns.Add(txcol)

                Else
                    Dim imgcol As New DataGridViewImageColumn()
                    imgcol.Name = col.ColumnName
                    imgcol.Width = 100
                    imgcol.FillWeight = 50
                    imgcol.DataPropertyName = col.Caption
                    dgAusgabe.Columns.Add(imgcol)

                End If
            Next

            dgAusgabe.DataSource = m_dtRaum
            ' If a named column is missing, the renaming throws, the empty Catch swallows it,
            ' and ShowSpalten is skipped.
            spalte_umbenennen()

            ShowSpalten()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub dgAusgabe_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgAusgabe.CellContentClick
        Try
            ' A negative index means a header cell was clicked, which must not remove anything.
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                Dim row As DataGridViewRow = dgAusgabe.Rows(e.RowIndex)
                ' Only clicks in the delete column remove a row, and because the grid is bound,
                ' the row is also deleted from the bound table.
                If dgAusgabe.Columns(e.ColumnIndex).Name = coldel.Name Then
                    dgAusgabe.Rows.Remove(row)
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdClose.Click
        Me.Close()

    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Try
            Using dlg As New SaveFileDialog
                dlg.Filter = "XML-Daten|*.xml"
                If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    ' The data source is m_dtRaum, so this writes the current rows of the caller's
                    ' table. The file holds no schema, which is why cmdLoad reads it into a clone
                    ' that already has the columns.
                    CType(dgAusgabe.DataSource, DataTable).WriteXml(dlg.FileName)
                End If
            End Using
        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(TSAusgabeEdit), "Fehler beim Speichern der Daten " & vbNewLine & ex.Message, ex)
        End Try

    End Sub

    Private Sub cmdDel_Click(sender As System.Object, e As System.EventArgs) Handles cmdDel.Click
        Try
            ' Because m_dtRaumOriginal is the same object, this empties it as well, and the grid
            ' then shows no rows.
            m_dtRaum.Rows.Clear()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdLoad_Click(sender As System.Object, e As System.EventArgs) Handles cmdLoad.Click
        Try
            Using dlg As New OpenFileDialog
                dlg.Filter = "XML-Daten|*.xml"
                If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Dim tabelle = CType(dgAusgabe.DataSource, DataTable)
                    ' The file is read into an empty copy of the table, so it has to fit its columns.
                    ' The rows are replaced only once it has been read.
                    Dim gelesen = tabelle.Clone
                    gelesen.ReadXml(dlg.FileName)
                    ' tabelle and m_dtRaum are the same table, so clearing here and then merging
                    ' the read rows replaces its whole content.
                    m_dtRaum.Rows.Clear()
                    tabelle.Merge(gelesen)
                    dgAusgabe.DataSource = tabelle
                    ' Reapplies the German headers, and a missing named column throws here into
                    ' the empty Catch.
                    spalte_umbenennen()
                End If
            End Using

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Looks up grid columns by Name, which is the table's column name, so the table must contain
    ''' all nine of these. The first absent one stops the method and leaves the later headers
    ''' unchanged.
    ''' </summary>
    Private Sub spalte_umbenennen()
        dgAusgabe.Columns("RKV_ID").HeaderText = "Raum-ID"
        dgAusgabe.Columns("PERSCNT").HeaderText = "Personenanzahl"
        dgAusgabe.Columns("RAUMNR").HeaderText = "Raumnummer"

        dgAusgabe.Columns("TITO_1").HeaderText = "Titel oben1"
        dgAusgabe.Columns("TITO_2").HeaderText = "Titel oben2"
        dgAusgabe.Columns("TITO_3").HeaderText = "Titel oben3"

        dgAusgabe.Columns("TITU_1").HeaderText = "Titel unten1"
        dgAusgabe.Columns("TITU_2").HeaderText = "Titel unten2"
        dgAusgabe.Columns("TITU_3").HeaderText = "Titel unten3"

    End Sub

    Private Sub cmdIAuswaehlen_Click(sender As System.Object, e As System.EventArgs) Handles cmdIAuswaehlen.Click
        Try
            For Each dgrow As DataGridViewRow In dgAusgabe.Rows
                ' Inverts the AUSWAHL flag per row: a checked row becomes unchecked, while an
                ' unchecked or DBNull row becomes checked. Without a column named AUSWAHL the
                ' first row throws and nothing changes.
                If Not IsDBNull(dgrow.Cells("AUSWAHL").Value) AndAlso dgrow.Cells("AUSWAHL").Value = True Then
                    dgrow.Cells("AUSWAHL").Value = False
                Else
                    dgrow.Cells("AUSWAHL").Value = True
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdNAuswaehlen_Click(sender As System.Object, e As System.EventArgs) Handles cmdNAuswaehlen.Click
        Try
            For Each dgrow As DataGridViewRow In dgAusgabe.Rows
                dgrow.Cells("AUSWAHL").Value = False
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdAuswaehlen_Click(sender As System.Object, e As System.EventArgs) Handles cmdAuswaehlen.Click
        Try
            For Each dgrow As DataGridViewRow In dgAusgabe.Rows
                dgrow.Cells("AUSWAHL").Value = True
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdCopy_Click(sender As System.Object, e As System.EventArgs) Handles cmdCopy.Click
        Try

            Dim dtGrid = CType(dgAusgabe.DataSource, DataTable)
            ' Only the first selected row is copied, and with no selection SelectedRows(0) throws
            ' and nothing is added.
            Dim drSelected = CType(dgAusgabe.SelectedRows(0).DataBoundItem, DataRowView).Row
            Dim drNew As DataRow = dtGrid.NewRow
            ' Copying ItemArray takes every value, including flags such as AUSWAHL, and the copy
            ' is appended to the table as a new row.
            drNew.ItemArray = drSelected.ItemArray
            dtGrid.Rows.Add(drNew)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub chkShowAlle_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAlle.CheckedChanged
        ' The checkbox only affects text-column visibility, and only when AnzeigeSpalten is not
        ' empty.
        ShowSpalten()
    End Sub

    Private Sub ShowSpalten()

        Try
            ' With an empty list nothing is changed, so all columns keep their visibility and the
            ' show-all checkbox has no effect.
            If m_DOC.AnzeigeSpalten <> String.Empty Then
                Dim liste As String() = m_DOC.AnzeigeSpalten.ToString.Split(";")
                Dim Spalten As List(Of String) = New List(Of String)
                For Each s As String In liste
                    Spalten.Add(s)
                Next

                For Each column As Object In dgAusgabe.Columns
                    ' Columns are matched by exact type name, so checkbox columns are never
                    ' touched. A text column is shown if its name is in the list or show-all is
                    ' checked. For AnzeigeSpalten "RAUMNR;TITO_1" with show-all off, only those
                    ' two text columns stay visible, and names must match whole and
                    ' case-sensitively.
                    If column.GetType.Name = "DataGridViewTextBoxColumn" Then

                        If Spalten.Contains(column.Name) OrElse chkShowAlle.Checked Then
                            dgAusgabe.Columns.Item(column.Name).Visible = True
                        Else
                            dgAusgabe.Columns.Item(column.Name).Visible = False
                        End If

                    ElseIf column.GetType.Name = "DataGridViewImageColumn" Then
                        ' Image columns stay hidden even with show-all checked, except the delete
                        ' column.
                        If Not column.name = "coldel" Then
                            dgAusgabe.Columns.Item(column.Name).Visible = False
                        End If

                    End If

                Next

            End If

        Catch ex As Exception
            TORTERIO.LogHandler.ShowError(GetType(TSAusgabeEdit), "Fehler beim Anzeigen der Spalten " & vbNewLine & ex.Message, ex)
        End Try

    End Sub

End Class
