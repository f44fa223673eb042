Imports System.IO

''' <summary>
''' Klasse welche als Panel für die zugehörigen Felder dient.
''' </summary>
Partial Public Class TSbearbeiten
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

    ' Eigenschaften
    Private m_Doc As SerienDruckDokument
    ''' <summary>
    ''' Set by grid edits and by adding, renaming and deleting a field. Nothing here resets it.
    ''' </summary>
    Private m_PropertyChanged As Boolean = False

#Region "Eigenschaften"
    ''' <summary>
    ''' Prüft ob an irgendeiner Stelle im Control mit Properten gearbeitet wurde
    ''' </summary>
    ''' <returns>ja/nein</returns>
    Public ReadOnly Property PropertyChanged As Boolean
        Get
            Return Me.m_PropertyChanged
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Erstellt eine Instanz des Controls,unter beigabe des Docs.
    ''' </summary>
    ''' <param name="SeriesPrintDoc">Serien-Druck-Dokument welches bearbeitet werden soll</param>
    Public Sub New(ByVal SeriesPrintDoc As SerienDruckDokument)
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ' Die erwähnt das MainDokument
        m_Doc = SeriesPrintDoc
        ' Der Dokumentname wird in eine Variable zwischengespeichert, somit kann überprüft werden
        ' ob der Name umbenannt wurde
        m_Doc.Name_alt = m_Doc.Name
    End Sub

#Region "Form"
    ''' <summary>
    ''' Splitter
    ''' </summary>
    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        'Beim Bildbewegen wird Fokus verschoben
        btnfocus.Focus()
    End Sub

#End Region

#Region "Load"
    ''' <summary>
    ''' Lade Methode für die Form
    ''' </summary>
    Private Sub TSbearbeiten_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Zuerst werden die Namen der Elemente aufgelistet
        Dim AllNames As String() = [Enum].GetNames(GetType(SeriesPrintElementTypeEnum))
        ' Die Resultate werden noch sortiert
        Array.Sort(AllNames)
        ' Nun können die Namen in die ComboBox geladen werden
        Me.cmbElementtype.Items.AddRange(AllNames)
        ' Es wird der erste Eintrag ausgewählt
        Me.cmbElementtype.SelectedIndex = 0

        ' Nun wird noch der Suchname festgelegt...
        Dim SearchText As String = [Enum].GetName(GetType(SeriesPrintElementTypeEnum), SeriesPrintElementTypeEnum.Text)
        ' ...gesucht...
        For i As Integer = 0 To AllNames.Length - 1
            ' The comparison ignores case. If Text is not found, the first sorted name stays
            ' selected.
            If AllNames(i).ToLower = SearchText.ToLower Then
                ' ...und selektiert.
                Me.cmbElementtype.SelectedIndex = i
                Exit For
            End If
        Next

        ' Die Elemente der Gruppe werden abgeglichen
        Me.m_Doc.CorrectKeys()

        ' Der Baum wird Aktualisiert
        Me.RefreshTree()

        ' Es wird geprüft, ob der Baum Elemente enthält, alls ja, wird das erste angewählt,
        ' ansonsten wird die Eigenschaft-Liste nicht gefüllt
        If Me.trvDoc.Nodes.Count > 0 Then
            ' Selecting the root raises AfterSelect, which shows the document in the property
            ' grid.
            trvDoc.SelectedNode = trvDoc.Nodes(0)
        End If
    End Sub
#End Region

#Region "Funktionen"
    ''' <summary>
    ''' Aktualisiert den Baum und legt dem Doc zu oberst neu an.
    ''' </summary>
    Private Sub RefreshTree()
        ' Baum leeren...
        Me.trvDoc.Nodes.Clear()
        ' No node is selected after the rebuild, so there is nothing to delete or clear.
        Me.cmdDelete.Enabled = False
        Me.cmdClearImage.Enabled = False
        ' Die Elemente des Baums sollen nun nicht mehr manuell titilierbar sein
        Me.trvDoc.LabelEdit = False
        ' Dem Baum wird mit der Bezeichnung des Docs und dem bekannten Objekt hinzugefügt.
        Dim RootNode As TreeNode = Me.trvDoc.Nodes.Add(m_Doc.Name)
        RootNode.Tag = m_Doc
        ' Das Doc bekommt ein bestimtes Icon als Anzeichen um welchen Teil es sich handelt.
        RootNode.ImageKey = "doc"
        RootNode.SelectedImageKey = "doc"

        ' Stelle sicher, dass das Enemurator zurück gegben wird
        Dim MyEnumarator As Dictionary(Of String, SerienDruckElement).ValueCollection.Enumerator
        ' The enumerator is a structure, so the Finally can dispose it even if GetEnumerator was
        ' never reached.
        Try
            ' Übernehmen der Haupt-Elemente aus der Collection mit dem Enumerator
            MyEnumarator = Me.m_Doc.Elements.Values.GetEnumerator

            ' Elemente zuordnen und erstellen, je nach Typ entsprechend anders.
            While MyEnumarator.MoveNext
                ' Ein Element
                Dim MyElem As SerienDruckElement = MyEnumarator.Current

                ' Füge dem Verzeichnis das Element hinzu
                Dim NewNode As TreeNode = RootNode.Nodes.Add(MyElem.Name.ToUpper, MyElem.Name)
                ' The node key is the upper-cased name, matching the key form used for delete and
                ' rename.
                NewNode.Tag = MyElem

                ' Je nachdem welchen Typ das Element hat, wird ein Icon hinzugefügt,
                ' Knoten für Offsetgruppen und Verzeichnisse hinzufügen.
                Select Case MyElem.ElementType
                    ' Only image nodes get the context menu, so Save as is offered only for them.
                    Case SeriesPrintElementTypeEnum.Bild
                        NewNode.ImageKey = "img"
                        NewNode.SelectedImageKey = "img"
                        NewNode.ContextMenuStrip = Me.cmnuImageNode

                    Case SeriesPrintElementTypeEnum.Text
                        NewNode.ImageKey = "txt"
                        NewNode.SelectedImageKey = "txt"

                    Case SeriesPrintElementTypeEnum.Offsetgruppe
                        NewNode.ImageKey = "off"
                        NewNode.SelectedImageKey = "off"

                    ' Other types keep the tree's default image, index 0 "doc".
                    Case Else

                End Select

            End While
        Finally
            MyEnumarator.Dispose()
        End Try

        ' Sortieren
        Me.trvDoc.TreeViewNodeSorter = New Sorter
        ' The nodes are sorted again after every rebuild, since the tree was cleared.
        Me.trvDoc.Sort()

        ' Die Elemente des Baums sollen bearbeitet werden können
        Me.trvDoc.LabelEdit = True
    End Sub

#End Region

#Region "Click Events"

    ''' <summary>
    ''' Fügt ein neues Element hinzu
    ''' </summary>
    Private Sub cmdAdd_Click(sender As Object, e As EventArgs) Handles cmdAdd.Click
        ' Titel überprüfung
        If CheckInvalidPathChars(Me.txtElemName.Text) Then
            ' Es darf nur einschichtig, nicht gleich wie Primärschlüssel oder ungültige Zeichen enthalten sein
            If Me.txtElemName.Text = "" Then Exit Sub

            ' Es wird das Element hinzugefügt, dazu muss der text des Combos in den Enum umgewandelt werden
            Dim x As Object
            ' The combo is a drop-down list holding only enum names, so its text always parses.
            x = [Enum].Parse(GetType(SeriesPrintElementTypeEnum), Me.cmbElementtype.Text)

            Me.m_Doc.AddElement(Me.txtElemName.Text, x)
            ' Objekt verändert --> Handling für Closing
            Me.m_PropertyChanged = True

            ' Die Änderungen aktiv halten (Neu-Zeichnen)
            Me.RefreshTree()
            ' Die Verzeichnisse müssen vorher bestimmt sein
            Me.trvDoc.ExpandAll()

            'Textbox Löschen
            Me.txtElemName.Text = ""
        Else
            MsgBox("Bitte geben Sie einen korrekten Feldnamen ein!", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Wenn eine treeView angeklickt wird.
    ''' </summary>
    Private Sub trvDoc_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvDoc.AfterSelect
        'Object in Property Grid anzeigen.
        ' Da keinen Nodes kennen entweder Dok, Grups oder Element
        prgObject.SelectedObject = e.Node.Tag
        ' Den Namen verändern zuteilen
        Me.txtElemName.Tag = e.Node.Text.ToString
        ' Only leaf nodes, the fields, can be deleted or cleared. The root is excluded whenever
        ' the template has fields.
        cmdDelete.Enabled = e.Node.Nodes.Count = 0
        cmdClearImage.Enabled = e.Node.Nodes.Count = 0

    End Sub

    ''' <summary>
    ''' Löscht das angewählte Element
    ''' </summary>
    Private Sub cmdDelete_Click(sender As Object, e As EventArgs) Handles cmdDelete.Click
        ' Das Element Löschen
        Me.m_Doc.RemoveElement(Me.trvDoc.SelectedNode.Tag.Name.ToUpper)
        ' Die Elemente neu darstellen
        RefreshTree()
        ' Die Verzeichnisse müssen vorher bestimmt sein
        Me.trvDoc.ExpandAll()
        ' Objekt verändert --> Handling für Closing
        Me.m_PropertyChanged = True

    End Sub

    ''' <summary>
    ''' Löscht das Feld eine Zugeteilte Bild
    ''' </summary>
    Private Sub cmdClearImage_Click(sender As Object, e As EventArgs) Handles cmdClearImage.Click
        ' Überprüfung ob Bild und Feld
        If Me.trvDoc.SelectedNode.Nodes.Count = 0 Then
            ' The type check keeps the document node out when it has no fields.
            If TypeOf (Me.trvDoc.SelectedNode.Tag) Is SerienDruckElement Then
                ' Ein Element aktualisieren
                DirectCast(Me.trvDoc.SelectedNode.Tag, SerienDruckElement).Image = Nothing
                ' PropertyGrid aktualisieren
                Me.prgObject.SelectedObject = Me.prgObject.SelectedObject
            End If
        End If
    End Sub


    ''' <summary>
    ''' Überprüft ob schon ein Pfad mit diesem Name besteht (bzw. umbenannt wurde)
    ''' </summary>
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdClose.Click
        ' Name_alt holds the name from construction, and comparing the two paths detects a rename.
        ' Example: Name_alt "Tuer" and Name "Raum" move Seriesprint\Tuer.xml to
        ' Seriesprint\Raum.xml.
        Dim name_alt As String = TSMain.m_RootPath & "\" & Me.m_Doc.Name_alt & ".xml"
        Dim name As String = TSMain.m_RootPath & "\" & Me.m_Doc.Name & ".xml"

        ' The name is checked before any file is touched, and an invalid or blank name keeps the
        ' panel open. If only the letter case changed, the two paths differ, but on a
        ' case-insensitive file system the target already exists, so the name message appears.
        If CheckInvalidPathChars(Me.m_Doc.Name) And Me.m_Doc.Name.Trim.Length > 0 Then
            ' Datei existiert und wurde umbenannt, bzw. umbenennen möglich.
            If name_alt <> name And File.Exists(name_alt) Then
                ' An existing file is never overwritten, and the panel stays open so another name
                ' can be chosen.
                If File.Exists(name) = False Then
                    ' If Move throws, the form is not closed.
                    File.Move(name_alt, name)
                    ' Das Dokument rückgängig machen
                    Me.ParentForm.Close()
                Else
                    MsgBox("Name ist bereits vorhanden", MsgBoxStyle.Critical)
                End If
            Else
                ' Normales aufzeichnen der Arbeit
                Me.ParentForm.Close()
            End If

        Else
            MsgBox("Namensfeld muß korrekt ausgefüllt werden!", MsgBoxStyle.Critical)
        End If

    End Sub

#End Region

#Region "TextBoxes"
    ''' <summary>
    ''' Wenn Etwas im Text verändert wurde und auch was eingegeben wurde---> Add-Btn aktivieren
    ''' </summary>
    Private Sub txtElemName_TextChanged(sender As Object, e As EventArgs) Handles txtElemName.TextChanged
        ' Input made only of spaces keeps Add disabled. The text is passed on untrimmed.
        If Me.txtElemName.Text.Trim.Length > 0 Then
            Me.cmdAdd.Enabled = True
        Else
            Me.cmdAdd.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Wird aufgerufen, wenn ein Knoten bearbeitet wurde (nachdem Namensgebung).
    ''' </summary>
    Private Sub trvDoc_AfterLabelEdit(sender As Object, e As NodeLabelEditEventArgs) Handles trvDoc.AfterLabelEdit
        ' Überprüfen, ob ein Text eingegeben wurde und ob kein bestehender Name gewählt wurde.
        ' Only fields are renamed here; the root node stands for the document.
        If TypeOf e.Node.Tag Is SerienDruckElement AndAlso e.Label IsNot Nothing AndAlso Not Me.m_Doc.Elements.ContainsKey(e.Label.ToUpper) AndAlso Trim(e.Label) <> String.Empty Then
            ' The duplicate check uses the upper-cased label, the same form used as element key on
            ' delete. Names that differ only in case therefore collide, and so does the field's
            ' own name written in another case.
            DirectCast(e.Node.Tag, SerienDruckElement).Name = e.Label

            ' Primärschlüssel auf neue Namen anpassen
            e.Label.ToUpper()
            ' Assoziationen Primärschlüssel <-> Fieldname korrigieren (nach Umbenennung eines Elements)
            Me.m_Doc.CorrectKeys()

            ' Das selectierte Node mit den aktuell veränderten Elementen verwenden
            prgObject.SelectedObject = e.Node.Tag
            ' Objekt verändert --> Handling für Closing
            Me.m_PropertyChanged = True

        Else
            ' Das Editieren abblocken
            If e.Label IsNot Nothing Then
                ' A Nothing label means the edit ended without new text, so no message is shown.
                MsgBox("Der Name des Elements war nicht gültig oder es ist bereits vorhanden!", MsgBoxStyle.Exclamation, "Element umbenennen...")
            End If
            ' Cancelling puts the old label back in the tree, and the element keeps its name.
            e.CancelEdit = True
        End If
    End Sub


    ''' <summary>
    ''' Prüfung der Gültigkeit des Elementnamen'
    ''' </summary>
    Public Shared Function CheckInvalidPathChars(ByVal name As String) As Boolean
        Dim char_list As Char() = Path.GetInvalidFileNameChars

        For Each c As Char In char_list
            If name.Contains(c) Then Return False
        Next

        ' True means no invalid character was found, so True is the valid case. An empty string
        ' also returns True, so callers check for blank names themselves. Passing Nothing throws
        ' on Contains.
        Return True
    End Function


#End Region

#Region "PropGridChanged"
    ''' <summary>
    ''' Edits on any shown object, including the document, count as a change.
    ''' </summary>
    Private Sub prgObject_PropertyValueChanged(s As Object, e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles prgObject.PropertyValueChanged
        ' Ein Property wurde verändert.
        Me.m_PropertyChanged = True
    End Sub
#End Region

    ''' <summary>
    ''' A right click selects the node under the mouse, so its context menu acts on that node.
    ''' </summary>
    Private Sub trvDoc_MouseDown(sender As Object, e As MouseEventArgs) Handles trvDoc.MouseDown
        Dim node As TreeNode = Me.trvDoc.GetNodeAt(e.X, e.Y)
        If e.Button = MouseButtons.Right AndAlso node IsNot Nothing Then Me.trvDoc.SelectedNode = node
    End Sub

    Private Sub mnuSaveImageAs_Click(sender As Object, e As EventArgs) Handles mnuSaveImageAs.Click

        Dim imageElement As SerienDruckElement = Nothing
        If Me.trvDoc.SelectedNode IsNot Nothing AndAlso Me.trvDoc.SelectedNode.Tag IsNot Nothing Then
            Dim item As SerienDruckElement = DirectCast(Me.trvDoc.SelectedNode.Tag, SerienDruckElement)
            ' Only image fields that hold an image can be saved. Anything else gets the message
            ' below.
            If item.ElementType = SeriesPrintElementTypeEnum.Bild AndAlso item.Image IsNot Nothing Then
                imageElement = item
            End If
        End If

        If imageElement IsNot Nothing Then
            Dim dlg As New SaveFileDialog
            dlg.Filter = "PNG|*.png"
            dlg.FileName = imageElement.Name


            If dlg.ShowDialog = DialogResult.OK Then
                ' The image is always written as PNG, whatever extension is typed.
                imageElement.Image.Save(dlg.FileName, System.Drawing.Imaging.ImageFormat.Png)
            End If
        Else
            MsgBox("Bild kann nicht gespeichert werden.", MsgBoxStyle.Exclamation, "Bild speichern...")
        End If
    End Sub
End Class
