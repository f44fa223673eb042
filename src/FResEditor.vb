' Manages the image resources held in EResMan.Ressources through a grid bound to a local DataTable
' that mirrors each image entry by name. Load fills the table, and the add, rename, image-replace
' and delete handlers each update both the dictionary and the table so their names stay aligned,
' setting m_Changed. On closing, if anything changed, the whole dictionary is serialized to
' EmbedRes.bin under TSMain.m_RootPath. Non-image entries are never shown but are saved along with
' the rest.
Imports System.IO
Imports TORTERIO.BLL.Documents

Public Class FResEditor
    ''' <summary>
    ''' The Name column doubles as the dictionary key used to find a row's resource again.
    ''' </summary>
    Private m_dt As New DataTable
    ''' <summary>
    ''' Set by every edit; the save in FormClosing runs only when it is True.
    ''' </summary>
    Private m_Changed As Boolean = False
    Private Sub FResEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_dt.Columns.Add("Name", GetType(String))
        m_dt.Columns.Add("Image", GetType(Image))

        ' Only EResImage entries are listed; other resource types stay in the dictionary
        ' untouched.
        For Each res In EResMan.Ressources.Values
            If TypeOf res Is EResImage Then
                Dim dr As DataRow = m_dt.NewRow
                dr("Name") = res.Name
                dr("Image") = CType(res, EResImage).Image
                m_dt.Rows.Add(dr)
            End If
        Next

        ' The grid shows the sorted view, so grid row indexes need not match table indexes; the
        ' handlers therefore reach rows through DataBoundItem.
        m_dt.DefaultView.Sort = "Name"

        dgRes.DataSource = m_dt
    End Sub

    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        ' Adding an existing key to the dictionary would throw, so duplicates are rejected with a
        ' message instead.
        If Not EResMan.Ressources.ContainsKey(txtName.Text) Then
            EResMan.Ressources.Add(txtName.Text, New EResImage(txtName.Text))
            Dim dr As DataRow = m_dt.NewRow
            dr("Name") = txtName.Text
            ' A new entry has no image until one is picked with the select button.
            dr("Image") = Nothing
            m_dt.Rows.Add(dr)
            m_Changed = True
        Else
            MsgBox("Name ist bereits in Verwendung!", MsgBoxStyle.Exclamation, "Eingebettete Bilder...")
        End If
    End Sub

    Private Sub dgRes_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgRes.CellContentClick
        ' Header clicks report index -1 and are ignored.
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub

        Dim col As DataGridViewColumn = dgRes.Columns(e.ColumnIndex)
        Dim row As DataRow = CType(dgRes.Rows(e.RowIndex).DataBoundItem, DataRowView).Row

        Select Case col.Name
            Case colSelImg.Name
                Dim ofd As New OpenFileDialog
                ofd.Filter = "Bilder|*.bmp;*.gif;*.jpg;*.tif|Alle Dateien|*.*"
                If ofd.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Try
                        Dim newImg As Image = Image.FromFile(ofd.FileName)
                        row("Image") = newImg
                        ' The image goes into both the row and the resource so the grid and the
                        ' saved data agree; if loading fails, neither is changed.
                        CType(EResMan.Ressources(row("Name")), EResImage).Image = newImg
                        m_Changed = True
                    Catch ex As Exception
                        MsgBox("Das Bild konnte nicht geladen werden!", MsgBoxStyle.Critical, "Bild laden...")
                    End Try
                End If
            Case colSaveImage.Name
                Dim img As Image = CType(EResMan.Ressources(row("Name")), EResImage).Image
                ' An entry without an image has nothing to export, so the click does nothing.
                If img Is Nothing Then Exit Sub
                Dim sfd As New SaveFileDialog
                sfd.Filter = "PNG|*.png"
                sfd.FileName = row("Name")
                If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                    img.Save(sfd.FileName, System.Drawing.Imaging.ImageFormat.Png)
                End If
        End Select
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        ' Keeps empty names from being added.
        cmdAdd.Enabled = (txtName.Text.Length > 0)
    End Sub

    Private Sub dgRes_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles dgRes.CellValidating
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub

        Dim cellIndex As Integer = dgRes.Columns.Item(colName.Name).Index

        If e.ColumnIndex = cellIndex Then
            If CType(e.FormattedValue, String) = String.Empty Then
                MsgBox("Name darf nicht leer sein!", MsgBoxStyle.Exclamation, "Name bearbeiten...")
                e.Cancel = True
                Exit Sub
            End If

            Dim curName As String = DirectCast(dgRes.Rows(e.RowIndex).DataBoundItem, DataRowView)("Name")
            ' An unchanged name needs no work; a name held by another resource cancels the edit
            ' and keeps the cell in edit mode.
            If e.FormattedValue <> curName Then
                If EResMan.Ressources.ContainsKey(e.FormattedValue) Then
                    MsgBox("Name ist bereits vorhanden! Bitte geben Sie einen anderen Namen ein.", MsgBoxStyle.Exclamation, "Name bearbeiten...")
                    e.Cancel = True
                Else
                    'Ganzen Eintrag rein- und rausschieben wegen dem Key...
                    Dim newName As String = e.FormattedValue
                    ' A dictionary key cannot be changed in place, so the entry is removed and
                    ' re-added under the new key, and its Name is updated to match.
                    Dim resB As EResBase = EResMan.Ressources(curName)
                    EResMan.Ressources.Remove(curName)
                    EResMan.Ressources.Add(newName, resB)
                    resB.Name = newName
                    m_Changed = True
                End If
            End If
        End If
    End Sub

    Private Sub dgRes_SelectionChanged(sender As Object, e As EventArgs) Handles dgRes.SelectionChanged
        ' The delete handler reads SelectedCells(0), so the button is only usable while a cell is
        ' selected.
        cmdDelete.Enabled = (dgRes.SelectedCells.Count > 0)
    End Sub

    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        ' Only the row of the first selected cell is deleted, even when cells from several rows
        ' are selected.
        Dim curRow As DataRow = DirectCast(dgRes.Rows(dgRes.SelectedCells(0).RowIndex).DataBoundItem, DataRowView).Row
        Dim key As String = curRow("Name")
        EResMan.Ressources.Remove(key)
        m_dt.Rows.Remove(curRow)
        m_Changed = True
    End Sub

    Private Sub FResEditor_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Wenn etwas geändert wurde, die Ressourcen auf Platte speichern...
        If Not m_Changed Then Exit Sub
        Try
            Dim resFile As String = Path.Combine(TSMain.m_RootPath, "EmbedRes.bin")
            ' OpenOrCreate does not truncate, so deleting first keeps a shorter new stream from
            ' leaving old bytes at the end.
            If File.Exists(resFile) Then File.Delete(resFile)

            Using fs As New FileStream(resFile, FileMode.OpenOrCreate, FileAccess.ReadWrite)
                DocumentHelper.SerializeAndCompressData(fs, EResMan.Ressources)
                fs.Close()
            End Using
        Catch ex As Exception
            ' The form still closes after a failed save, so the changes remain only in memory.
            MsgBox("Fehler beim speichern der Bilder!", MsgBoxStyle.Critical, "Speichern...")
        End Try
    End Sub
End Class
