' The template editor (TSbearbeiten), its property editors and the embedded images (FResEditor) (issue "Design a door sign").
Imports System.Drawing.Imaging
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports TORTERIO.BLL.Documents

Public Class EditorTests
    ''' <summary>
    ''' Reflection flags for reaching non-public instance members of the WinForms controls: the
    ''' tree's protected OnMouseDown, and the property grid's internal view and its
    ''' DialogButtonClicked handler.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Opens the template in the editor ("Schema bearbeiten"), runs act and closes the editor.</summary>
    Private Sub Edit(host As TestHost, ts As TSMain, name As String, act As Action(Of TSbearbeiten))
        ' The handler is queued before the click that shows the editor, so it is waiting when the
        ' editor's form appears. It finds the TSbearbeiten control on that form, runs act, and
        ' closes the form only if act has not already closed it, for example through cmdClose.
        host.Dialogs.Enqueue(New Action(Of Form)(Sub(f)
                                       act(f.Controls.OfType(Of TSbearbeiten).First())
                                       If f.Visible Then f.Close()
                                   End Sub))
        ' cmdEdit works on the selected template, so the template's list item must be selected
        ' before the click.
        TemplateListTests.Item(ts, name).Selected = True
        ts.cmdEdit.PerformClick()
        host.Check()
    End Sub

    ''' <summary>Answers the next file dialog with the given file.</summary>
    Private Function FileDialog(file As String) As Action(Of Form)
        ' The answer is returned as an action rather than applied at once, so a test can queue it
        ' for the file dialog that a later click opens.
        Return New Action(Of Form)(Sub(f)
                         ' Lets Mono's thumbnail thread finish, else the button waits for it forever.
                         For i = 1 To 25
                             Application.DoEvents()
                             Threading.Thread.Sleep(20)
                         Next
                         ' The file name box is picked as a combo box of exactly the ComboBox type
                         ' with the editable DropDown style. This excludes derived combo types and
                         ' fixed-list combos on the same dialog, and accepting the dialog then
                         ' takes the typed path.
                         f.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                         CType(f.AcceptButton, Button).PerformClick()
                     End Sub)
    End Function

    ''' <summary>
    ''' Reads "&lt;name&gt;.xml" from the template folder and deserializes it through the
    ''' series-print binder. This yields the state on disk rather than the editor's in-memory
    ''' object, so a test can prove what the editor saved on close.
    ''' </summary>
    Private Shared Function Load(host As TestHost, name As String) As SerienDruckDokument
        Using s = File.OpenRead(Path.Combine(host.TemplateFolder, name & ".xml"))
            Return CType(DocumentHelper.DeSerializeAndDeCompressData(New BinaryFormatter With {.Binder = New SeriesPrintBinder}, s), SerienDruckDokument)
        End Using
    End Function

    ''' <summary>
    ''' A solid single-colour bitmap of w by h pixels. Its size is what tests check after a round
    ''' trip, for example the 12 by 8 logo exported as png.
    ''' </summary>
    Private Shared Function Bmp(c As Color, w As Integer, h As Integer) As Bitmap
        Dim b As New Bitmap(w, h)
        Using g = Graphics.FromImage(b)
            g.Clear(c)
        End Using
        Return b
    End Function

    ''' <summary>
    ''' A document with one element of each of the five element types. Elements are added with
    ''' mixed-case names but looked up in upper case (for example "LOGO"), and the assertions in
    ''' this file rely on that.
    ''' </summary>
    Private Shared Function Sample(name As String) As SerienDruckDokument
        Dim doc As New SerienDruckDokument With {.Name = name}
        doc.AddElement("Titel", SeriesPrintElementTypeEnum.Text)
        doc.AddElement("Logo", SeriesPrintElementTypeEnum.Bild)
        doc.AddElement("Rahmen", SeriesPrintElementTypeEnum.Geometrie)
        doc.AddElement("Block", SeriesPrintElementTypeEnum.Gruppe)
        doc.AddElement("Versatz", SeriesPrintElementTypeEnum.Offsetgruppe)
        ' Only the image element gets a picture, 12 by 8 pixels, so the png export test can
        ' recognise it by its size.
        doc.Elements("LOGO").Image = Bmp(Color.Red, 12, 8)
        Return doc
    End Function

    ''' <summary>
    ''' Searches only the root's direct children, by label text. It returns Nothing when no label
    ''' matches, which the deletion assertions rely on.
    ''' </summary>
    Private Shared Function Node(ed As TSbearbeiten, text As String) As TreeNode
        Return ed.trvDoc.Nodes(0).Nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text = text)
    End Function

    <Fact>
    Public Sub Add_field_of_every_type_refuses_a_duplicate_or_invalid_name()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, New SerienDruckDokument With {.Name = "Schild"})
            Dim ts = host.Open()
            Dim doc As SerienDruckDokument = Nothing
            Edit(host, ts, "Schild", Sub(ed)
                                         ' The type choices are listed alphabetically, and Text is
                                         ' preselected.
                                         Assert.Equal({"Bild", "Geometrie", "Gruppe", "Offsetgruppe", "Text"}, ed.cmbElementtype.Items.Cast(Of String).ToArray())
                                         Assert.Equal("Text", ed.cmbElementtype.Text)
                                         doc = CType(ed.trvDoc.Nodes(0).Tag, SerienDruckDokument)
                                         ' Each type is added under "F" plus its type name, and
                                         ' the element is found under the upper-cased key, for
                                         ' example "Bild" becomes key "FBILD" with ElementType
                                         ' Bild.
                                         For Each t In {"Bild", "Geometrie", "Gruppe", "Offsetgruppe", "Text"}
                                             ed.cmbElementtype.Text = t
                                             ed.txtElemName.Text = "F" & t
                                             ed.cmdAdd.PerformClick()
                                             Assert.Equal(t, doc.Elements("F" & t.ToUpper).ElementType.ToString)
                                             Assert.NotNull(Node(ed, "F" & t))
                                         Next
                                         ' The Gruppe type produces the SerienDruckGruppe
                                         ' subclass, not a plain element.
                                         Assert.IsType(Of SerienDruckGruppe)(doc.Elements("FGRUPPE"))
                                         ' A successful add clears the name box, ready for the
                                         ' next field.
                                         Assert.Equal("", ed.txtElemName.Text)
                                         ' "fbild" differs from the existing "FBild" only in case,
                                         ' and it is refused as a duplicate because keys are
                                         ' upper-cased. "a/b" is then refused as an invalid name,
                                         ' so the count stays at five.
                                         ed.txtElemName.Text = "fbild"
                                         ed.cmdAdd.PerformClick()
                                         ed.txtElemName.Text = "a/b"
                                         ed.cmdAdd.PerformClick()
                                         Assert.Equal(5, doc.Elements.Count)
                                     End Sub)
            ' The two refusals show up in this order: the duplicate first, then the invalid name.
            Assert.Equal({"Das Feld ist bereits vorhanden", "Bitte geben Sie einen korrekten Feldnamen ein!"}, host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Tree_shows_icons_and_the_selected_object_and_a_grid_edit_is_saved_on_close()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, Sample("Schild"))
            Dim ts = host.Open()
            Edit(host, ts, "Schild", Sub(ed)
                                         Dim root = ed.trvDoc.Nodes(0)
                                         Assert.Equal("Schild", root.Text)
                                         Assert.Equal({"Block", "Logo", "Rahmen", "Titel", "Versatz"}, root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
                                         ' Image keys by type: document "doc", image "img", text
                                         ' "txt", offset group "off". The group and the geometry
                                         ' element have no key, so their entries are empty
                                         ' strings.
                                         Assert.Equal({"doc", "", "img", "", "txt", "off"}, {root.ImageKey, Node(ed, "Block").ImageKey, Node(ed, "Logo").ImageKey, Node(ed, "Rahmen").ImageKey, Node(ed, "Titel").ImageKey, Node(ed, "Versatz").ImageKey})
                                         Assert.True(ed.imgTree.Images.ContainsKey("img"))
                                         ' When the editor opens, the document object itself is in
                                         ' the grid. Selecting a node puts that node's Tag into
                                         ' the grid, as the next assertions show.
                                         Assert.Same(root.Tag, ed.prgObject.SelectedObject)
                                         ed.trvDoc.SelectedNode = Node(ed, "Block")
                                         Assert.IsType(Of SerienDruckGruppe)(ed.prgObject.SelectedObject)
                                         ed.trvDoc.SelectedNode = Node(ed, "Titel")
                                         Assert.Equal("Titel", CType(ed.prgObject.SelectedObject, SerienDruckElement).Name)
                                         ' PropertyChanged turns true only after a grid edit. The
                                         ' closing Edit then saves the document, which the reload
                                         ' from disk below proves.
                                         Assert.False(ed.PropertyChanged)
                                         TemplateListTests.SetProperty(ed.prgObject, "Text", "Zimmer")
                                         Assert.True(ed.PropertyChanged)
                                     End Sub)
            Assert.Equal("Zimmer", Load(host, "Schild").Elements("TITEL").Text)
        End Using
    End Sub

    ''' <summary>Edits the node's label in the tree as the user does.</summary>
    Private Shared Sub Rename(ed As TSbearbeiten, n As TreeNode, label As String)
        ' The node is selected first so that BeginEdit makes the tree create its label edit box,
        ' which is then found as the tree's TextBox child. EndEdit(False) commits the typed label
        ' instead of cancelling it.
        ed.trvDoc.SelectedNode = n
        n.BeginEdit()
        ed.trvDoc.Controls.OfType(Of TextBox).First().Text = label
        n.EndEdit(False)
    End Sub

    <Fact>
    Public Sub Tree_rename_refuses_an_existing_or_empty_name_and_delete_asks_first()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, Sample("Schild"))
            Dim ts = host.Open()
            Edit(host, ts, "Schild", Sub(ed)
                                         Dim doc = CType(ed.trvDoc.Nodes(0).Tag, SerienDruckDokument)
                                         Dim titel = doc.Elements("TITEL")
                                         ' "logo" collides with LOGO regardless of case, and the
                                         ' empty label is refused too. Both leave the element
                                         ' named "Titel".
                                         Rename(ed, Node(ed, "Titel"), "logo")
                                         Rename(ed, Node(ed, "Titel"), "")
                                         Assert.Equal("Titel", titel.Name)
                                         ' the root stands for the document: its label is refused like an invalid name
                                         Rename(ed, ed.trvDoc.Nodes(0), "Tuer")
                                         Assert.Equal("Schild", doc.Name)
                                         ' A valid rename changes the element's Name, moves it to
                                         ' the "KOPF" key, and keeps the same object shown in the
                                         ' grid.
                                         Rename(ed, Node(ed, "Titel"), "Kopf")
                                         Assert.Equal("Kopf", titel.Name)
                                         Assert.Same(titel, doc.Elements("KOPF"))
                                         Assert.Same(titel, ed.prgObject.SelectedObject)
                                         ed.trvDoc.SelectedNode = Node(ed, "Kopf")
                                         ' With No queued, the confirmation keeps the element. The
                                         ' next click has no queued answer and removes both the
                                         ' element and its node.
                                         host.Answers.Enqueue(DialogResult.No)
                                         ed.cmdDelete.PerformClick()
                                         Assert.True(doc.Elements.ContainsKey("KOPF"))
                                         ed.trvDoc.SelectedNode = Node(ed, "Kopf")
                                         ed.cmdDelete.PerformClick()
                                         Assert.False(doc.Elements.ContainsKey("KOPF"))
                                         Assert.Null(Node(ed, "Kopf"))
                                         ' nothing is selected in the rebuilt tree, so a second click deletes nothing
                                         ed.cmdDelete.PerformClick()
                                     End Sub)
            Dim renamed = "Der Name des Elements war nicht gültig oder es ist bereits vorhanden!", ask = "Wollen Sie das Seriendruckelement wirklich löschen?"
            ' Three refusals (the duplicate, the empty name, the root label) are followed by the
            ' two delete prompts.
            Assert.Equal({renamed, renamed, renamed, ask, ask}, host.Messages)
            ' The saved file contains neither TITEL nor KOPF, so the deletion, not just the
            ' rename, reached disk.
            Assert.Equal({"BLOCK", "LOGO", "RAHMEN", "VERSATZ"}, Load(host, "Schild").Elements.Keys.OrderBy(Function(k) k).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub A_field_only_added_or_only_renamed_is_saved_on_close()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, Sample("Schild"))
            Dim ts = host.Open()
            Edit(host, ts, "Schild", Sub(ed)
                                         ' Adding a field changes nothing in the grid, yet closing
                                         ' still saves it.
                                         ed.txtElemName.Text = "Extra"
                                         ed.cmdAdd.PerformClick()
                                     End Sub)
            Assert.Contains("EXTRA", Load(host, "Schild").Elements.Keys)
            ' A tree rename on its own is also written on close, under the new upper-cased key
            ' "VERSATZ2".
            Edit(host, ts, "Schild", Sub(ed) Rename(ed, Node(ed, "Versatz"), "Versatz2"))
            Assert.Equal({"BLOCK", "EXTRA", "LOGO", "RAHMEN", "TITEL", "VERSATZ2"}, Load(host, "Schild").Elements.Keys.OrderBy(Function(k) k).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub Image_of_a_field_is_saved_as_png_and_cleared()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, Sample("Schild"))
            Dim ts = host.Open()
            Dim png = Path.Combine(host.Root, "bild.png")
            Edit(host, ts, "Schild", Sub(ed)
                                         Dim logo = Node(ed, "Logo")
                                         ' Only the image field carries the image context menu.
                                         Assert.Same(ed.cmnuImageNode, logo.ContextMenuStrip)
                                         ' a right click on the image field selects it, though the root was selected
                                         ed.trvDoc.SelectedNode = ed.trvDoc.Nodes(0)
                                         ' Expanding the tree gives the child node valid Bounds.
                                         ' The click point is 5 pixels in from its left edge and
                                         ' halfway down its row.
                                         ed.trvDoc.ExpandAll()
                                         Dim at = New Point(logo.Bounds.X + 5, logo.Bounds.Y + logo.Bounds.Height \ 2)
                                         ' OnMouseDown is protected, so it is invoked through
                                         ' reflection with a right-button press at that point;
                                         ' afterwards the image node has replaced the root as the
                                         ' selection.
                                         GetType(Control).GetMethod("OnMouseDown", Flags).Invoke(ed.trvDoc, {New MouseEventArgs(MouseButtons.Right, 1, at.X, at.Y, 0)})
                                         Assert.Same(logo, ed.trvDoc.SelectedNode)
                                         host.Dialogs.Enqueue(FileDialog(png))
                                         ' The first save writes the 12 by 8 image as png. After
                                         ' the image is cleared, the second save has nothing to
                                         ' write and shows the single message asserted below.
                                         ed.mnuSaveImageAs.PerformClick()
                                         ed.cmdClearImage.PerformClick()
                                         Assert.Null(CType(logo.Tag, SerienDruckElement).Image)
                                         ed.mnuSaveImageAs.PerformClick()
                                     End Sub)
            ' The file on disk comes from the first save, so it must be png-formatted and 12 by 8
            ' pixels.
            Using img = Image.FromFile(png)
                Assert.Equal(ImageFormat.Png, img.RawFormat)
                Assert.Equal(New Size(12, 8), img.Size)
            End Using
            Assert.Equal({"Bild kann nicht gespeichert werden."}, host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Document_rename_to_an_existing_invalid_or_blank_name_keeps_the_editor_open()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, New SerienDruckDokument With {.Name = "Tuer"})
            TemplateListTests.SaveTemplate(host, New SerienDruckDokument With {.Name = "Flur"})
            Dim ts = host.Open()
            Edit(host, ts, "Tuer", Sub(ed)
                                       ' Three bad names are tried: an existing template, a name
                                       ' containing a slash, and whitespace only. Each close is
                                       ' refused and the editor form stays visible.
                                       For Each n In {"Flur", "a/b", "  "}
                                           TemplateListTests.SetProperty(ed.prgObject, "Name", n)
                                           ed.cmdClose.PerformClick()
                                           Assert.True(ed.ParentForm.Visible, n)
                                       Next
                                       ' Restoring the original name lets the close go through.
                                       TemplateListTests.SetProperty(ed.prgObject, "Name", "Tuer")
                                       ed.cmdClose.PerformClick()
                                       Assert.False(ed.ParentForm.Visible)
                                   End Sub)
            Dim invalid = "Namensfeld muß korrekt ausgefüllt werden!"
            Assert.Equal({"Name ist bereits vorhanden", invalid, invalid}, host.Messages)
            ' No file was written for any refused name; only the two original templates are
            ' present.
            Assert.Equal({"Flur.xml", "Tuer.xml"}, Directory.GetFiles(host.TemplateFolder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        End Using
    End Sub

    ''' <summary>Clicks the "..." button of the property's row in the grid, as the user does.</summary>
    Private Shared Sub ClickEditButton(grid As PropertyGrid, prop As String)
        ' The search climbs to the root grid item first, so Find covers every row and not just the
        ' subtree of the current selection.
        Dim root = grid.SelectedGridItem
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        grid.SelectedGridItem = Find(root, prop)
        ' The grid's internal view is located by the type name of one of its private fields. Its
        ' dialog-button handler is then invoked the way the "..." button would invoke it, which
        ' opens the property's UI editor for the selected row.
        Dim view = GetType(PropertyGrid).GetFields(Flags).First(Function(fi) fi.FieldType.Name = "PropertyGridView").GetValue(grid)
        view.GetType.GetMethod("DialogButtonClicked", Flags).Invoke(view, {view, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' A depth-first search that returns the first item whose descriptor has the given name.
    ''' Category rows have no descriptor, so the search only descends through them.
    ''' </summary>
    Private Shared Function Find(item As GridItem, prop As String) As GridItem
        If item.PropertyDescriptor IsNot Nothing AndAlso item.PropertyDescriptor.Name = prop Then Return item
        For Each c As GridItem In item.GridItems
            Dim r = Find(c, prop)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub Expression_and_font_editors_open_and_bring_the_edited_value_back()
        Using host As New TestHost
            Dim doc = Sample("Schild")
            ' TextExpr is given a value before saving, so that the expression editor's initial
            ' text can be checked. The other expressions start empty.
            doc.Elements("TITEL").TextExpr = "vb:Return ""A"""
            TemplateListTests.SaveTemplate(host, doc)
            Dim ts = host.Open()
            Dim shown As New List(Of String)
            Edit(host, ts, "Schild", Sub(ed)
                                         ' Each entry is "Element.Property", split at the dot.
                                         ' Each editor session writes "Return " plus the property
                                         ' name, so the saved value shows which property it
                                         ' reached.
                                         For Each fe In {"Titel.TextExpr", "Titel.TextColorExpr", "Rahmen.RgnFillColorExpr", "Logo.ImageExpr"}
                                             Dim p = fe.Split("."c)
                                             ed.trvDoc.SelectedNode = Node(ed, p(0))
                                             ' The handler records the editor box's text, replaces
                                             ' it and closes the form. The reload below shows that
                                             ' closing this way brings the new text back into the
                                             ' property.
                                             host.Dialogs.Enqueue(New Action(Of Form)(Sub(f)
                                                                            Dim box = f.Controls.OfType(Of FastColoredTextBoxNS.FastColoredTextBox).Single()
                                                                            shown.Add(box.Text)
                                                                            box.Text = "Return " & p(1)
                                                                            f.Close()
                                                                        End Sub))
                                             ClickEditButton(ed.prgObject, p(1))
                                         Next
                                         ed.trvDoc.SelectedNode = Node(ed, "Titel")
                                         ' The font editor is opened twice, first answered OK with
                                         ' bold 20pt and then Cancel with serif 8pt. Only the OK
                                         ' value is saved, and the second opening already shows it
                                         ' as the current font (shown(5)).
                                         For Each answer In {DialogResult.OK, DialogResult.Cancel}
                                             host.Dialogs.Enqueue(New Action(Of Form)(Sub(f)
                                                                            Dim fe = CType(f, TORTERIO.BLL.FWPFFontEditorForm)
                                                                            shown.Add(fe.WPFFont.FontString)
                                                                            fe.WPFFont = New TORTERIO.BLL.FontInfo With {.FontString = If(answer = DialogResult.OK, "DejaVu Sans, 20pt, style=Bold", "DejaVu Serif, 8pt")}
                                                                            f.DialogResult = answer
                                                                        End Sub))
                                             ClickEditButton(ed.prgObject, "WPFFontString")
                                         Next
                                     End Sub)
            Dim saved = Load(host, "Schild")
            Assert.Equal({"Return TextExpr", "Return TextColorExpr", "Return RgnFillColorExpr", "Return ImageExpr"},
                         {saved.Elements("TITEL").TextExpr, saved.Elements("TITEL").TextColorExpr, saved.Elements("RAHMEN").RgnFillColorExpr, saved.Elements("LOGO").ImageExpr})
            Assert.Equal("DejaVu Sans, 20pt, style=Bold", saved.Elements("TITEL").WPFFontString)
            ' The first four entries are the expression editors' initial texts; only TextExpr had
            ' a value.
            Assert.Equal({"vb:Return ""A""", "", "", ""}, shown.Take(4).ToArray())
            Assert.Equal("DejaVu Sans, 20pt, style=Bold", shown(5))
        End Using
    End Sub
    ''' <summary>
    ''' The file holding the embedded resources, inside the template folder.
    ''' </summary>
    Private Shared Function EmbedRes(host As TestHost) As String
        Return Path.Combine(host.TemplateFolder, "EmbedRes.bin")
    End Function

    Private Shared Function ResRow(fr As FResEditor, name As String) As DataGridViewRow
        ' Rows are matched on the Name column of their bound DataRowView; First throws when no row
        ' has that name.
        Return fr.dgRes.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(CType(r.DataBoundItem, DataRowView)("Name")) = name)
    End Function

    Private Shared Function ResNames(fr As FResEditor) As String()
        Return fr.dgRes.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(CType(r.DataBoundItem, DataRowView)("Name"))).ToArray()
    End Function

    Private Shared Sub ClickCell(fr As FResEditor, name As String, col As DataGridViewColumn)
        ' The click is sent to the cell found by the column's index and the row's index.
        TestHost.CellClick(fr.dgRes, col.Index, ResRow(fr, name).Index)
    End Sub

    ''' <summary>Opens "Eingebettete Bilder" and runs act on the editor; it is closed afterwards.</summary>
    Private Sub Resources(host As TestHost, ts As TSMain, act As Action(Of FResEditor))
        ' Follows the same pattern as Edit: the handler is queued before cmdRes opens the resource
        ' editor, and the form is closed afterwards unless act has already closed it.
        host.Dialogs.Enqueue(New Action(Of Form)(Sub(f)
                                       act(CType(f, FResEditor))
                                       If f.Visible Then f.Close()
                                   End Sub))
        ts.cmdRes.PerformClick()
        host.Check()
    End Sub

    <Fact>
    Public Sub Embedded_images_are_listed_added_loaded_saved_as_png_and_stored_in_EmbedRes()
        Using host As New TestHost
            TemplateListTests.SaveTemplate(host, "Schild")
            ' The store is seeded with one blue 16 by 16 image named "Alt", so listing and the png
            ' export can be checked against it.
            Using s As New FileStream(EmbedRes(host), FileMode.Create)
                DocumentHelper.SerializeAndCompressData(s, New Dictionary(Of String, EResBase) From {{"Alt", New EResImage("Alt") With {.Image = Bmp(Color.Blue, 16, 16)}}})
            End Using
            Dim src = Path.Combine(host.Root, "wappen.bmp"), png = Path.Combine(host.Root, "alt.png")
            ' A red 30 by 20 bmp to load into a new entry. Its size tells it apart from "Alt".
            Bmp(Color.Red, 30, 20).Save(src, ImageFormat.Bmp)
            Dim ts = host.Open()
            Resources(host, ts, Sub(fr)
                                    Assert.Equal({"Alt"}, ResNames(fr))
                                    fr.txtName.Text = "Neu"
                                    fr.cmdAdd.PerformClick()
                                    host.Dialogs.Enqueue(FileDialog(src))
                                    ' Clicking the select-image cell opens the queued file dialog.
                                    ' The loaded image then appears in the image column at its
                                    ' original 30 by 20.
                                    ClickCell(fr, "Neu", fr.colSelImg)
                                    Assert.Equal(New Size(30, 20), CType(ResRow(fr, "Neu").Cells(fr.colImg.Index).Value, Image).Size)
                                    host.Dialogs.Enqueue(FileDialog(png))
                                    ' The save cell exports "Alt" to the png path, which is
                                    ' checked after the editor closes.
                                    ClickCell(fr, "Alt", fr.colSaveImage)
                                End Sub)
            Using img = Image.FromFile(png)
                Assert.Equal(ImageFormat.Png, img.RawFormat)
                Assert.Equal(New Size(16, 16), img.Size)
            End Using
            ' Once the editor has closed, no resources are held in memory. Reopening the editor
            ' still lists "Neu", so it was stored in the file.
            Assert.Null(EResMan.Ressources)
            Resources(host, ts, Sub(fr) Assert.Equal({"Alt", "Neu"}, ResNames(fr)))
            TemplateListTests.Item(ts, "Schild").Selected = True
            ' Opening the print dialog loads the resources, including "Neu" at 30 by 20. Closing
            ' that dialog releases them again.
            Dim prn = PrintTests.Drucken(ts, "Schild")
            Dim neu = CType(EResMan.Ressources("Neu"), EResImage).Image
            Assert.Equal(New Size(30, 20), neu.Size)
            prn.ParentForm.Close()
            Assert.Null(EResMan.Ressources)
            Assert.Empty(host.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Embedded_images_refuse_existing_or_empty_names_rename_and_delete()
        Using host As New TestHost
            Dim ts = host.Open()
            ' With no resource file at all, the list is empty.
            Resources(host, ts, Sub(fr) Assert.Empty(ResNames(fr)))
            Resources(host, ts, Sub(fr)
                                    ' The second "A" is refused as already in use, leaving "A" and
                                    ' "B".
                                    For Each n In {"A", "B", "A"}
                                        fr.txtName.Text = n
                                        fr.cmdAdd.PerformClick()
                                    Next
                                    Assert.Equal({"A", "B"}, ResNames(fr))
                                    ' A new name keeping the row's place: Mono's grid fails to end an edit that moves the row.
                                    For Each n In {"", "B", "A2"}
                                        fr.dgRes.CurrentCell = ResRow(fr, "A").Cells(fr.colName.Index)
                                        fr.dgRes.BeginEdit(True)
                                        fr.dgRes.EditingControl.Text = n
                                        If Not fr.dgRes.EndEdit() Then fr.dgRes.CancelEdit()
                                    Next
                                    ' The rename changed both the dictionary key and the
                                    ' resource's own Name.
                                    Assert.Equal({"A2", "B"}, EResMan.Ressources.Keys.OrderBy(Function(k) k).ToArray())
                                    Assert.Equal("A2", EResMan.Ressources("A2").Name)
                                    ' The current cell is moved into row "B", so cmdDelete removes
                                    ' that row.
                                    fr.dgRes.CurrentCell = ResRow(fr, "B").Cells(fr.colImg.Index)
                                    fr.cmdDelete.PerformClick()
                                    Assert.Equal({"A2"}, ResNames(fr))
                                End Sub)
            ' The messages appear in this order: the duplicate add, the empty name, the existing
            ' name.
            Assert.Equal({"Name ist bereits in Verwendung!", "Name darf nicht leer sein!", "Name ist bereits vorhanden! Bitte geben Sie einen anderen Namen ein."}, host.Messages)
            ' The file on disk holds only "A2", so the rename and the delete were written there.
            Using s = File.OpenRead(EmbedRes(host))
                Dim stored = CType(DocumentHelper.DeSerializeAndDeCompressData(New BinaryFormatter With {.Binder = New SeriesPrintBinder}, s), Dictionary(Of String, EResBase))
                Assert.Equal({"A2"}, stored.Keys.ToArray())
            End Using
        End Using
    End Sub
End Class
