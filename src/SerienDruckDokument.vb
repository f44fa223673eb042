' Holds a serializable series-print layout and draws it with GDI+, one DataTable row per cell of a
' Rows × Cols grid that can be split further into virtual pages. Render computes each cell origin
' in millimetres. It calls ResolveDependencies to reposition aligned and grouped elements for the
' current row, fills geometry regions, and then draws every visible element in NameSort order as
' HTML, RTF, plain text or an image. Positions are kept in millimetres and divided by
' m_ScaleX/m_ScaleY into device units. Render sets those scales, and ResolveElementDep reads them
' back, so resolution outside Render uses the scale of the last Render call. Elements live in one
' dictionary keyed by upper-cased name, which AddElement and CorrectKeys keep in step.
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Linq
Imports System.Drawing.Drawing2D
Imports TORTERIO.PlugInLib

<Serializable()> _
Public Class SerienDruckDokument
    ''' <summary>
    ''' Page size in millimetres. Render divides it by Rows/Cols and the virtual page count to get
    ''' cell sizes, and AutoScale divides it by the printable size.
    ''' </summary>
    Private m_Width As Integer
    Private m_Height As Integer
    ''' <summary>
    ''' Indents in millimetres, added to every cell origin before the scale is applied.
    ''' </summary>
    Private m_OffsetLeft As Integer
    Private m_OffsetTop As Integer

    Private m_Name As String
    Private m_Datum As String
    Private m_Version As String
    Private m_Beschreibung As String
    Private m_DataSortExpr As String
    Private m_DataIdentExpr As String
    Private m_ProtectedBlankCode As Integer
    Private m_Name_alt As String

    Private m_datatable As Object

    Private m_AnzeigeSpalten As String = ""

    ''' <summary>
    ''' Druckernamen mit Semikolon getrennt
    ''' </summary>
    Private m_PrinterNames As String
    Private m_PapierName As String = "A4"
    Private m_PapierLandscape As Boolean = False

    ''' <summary>
    ''' Grid dimensions as entered. With SortType Vertikal, Render swaps their roles so that records
    ''' fill each column top to bottom.
    ''' </summary>
    Private m_Rows As Integer = 1
    Private m_Cols As Integer = 1
    Private m_SortType As SortTypeEnum = SortTypeEnum.Vertikal
    Public Enum SortTypeEnum
        Vertikal = 0
        Horizontal = 1
    End Enum
    Private m_NamesPerRow As Integer
    Private m_NamesPerRowCount As Integer
    Enum NamesPerRowEnum
        Namen_3 = 3
        Namen_2 = 2

        Namen_Alle = 9999
        Namen_Individual = -1
    End Enum
    ''' <summary>
    ''' Number of strips each cell grid is divided into. Render changes a zero value to 1 before
    ''' dividing by it.
    ''' </summary>
    Private m_VirtualPageCount As Integer = 1
    ''' <summary>
    ''' Millimetres per device unit. Render resets these fields on every call, and ResolveElementDep
    ''' multiplies measured device widths by them to get back to millimetres.
    ''' </summary>
    Private m_ScaleX As Single
    Private m_ScaleY As Single
    ''' <summary>
    ''' Added after the scale division, so these offsets are in device units, not millimetres.
    ''' </summary>
    Private m_UserOffsetX As Single
    Private m_UserOffsetY As Single
    Private m_Font As Font = New Font("Arial", 12)
    Private m_AutoScale As Boolean = False

    ''' <summary>
    ''' Keys are always the upper-cased element Name. Lookups such as DependencyElement in
    ''' ResolveElementDep upper-case their key to match.
    ''' </summary>
    Private m_Elements As Dictionary(Of String, SerienDruckElement) = New Dictionary(Of String, SerienDruckElement)
    ''' <summary>
    ''' Holds each Oben-aligned element once it has been shifted, so that ResolveElementDep applies
    ''' that vertical shift only once per document instance and not once per row. It is recreated
    ''' when Nothing.
    ''' </summary>
    Private m_DicYpos As Dictionary(Of String, SerienDruckElement) = New Dictionary(Of String, SerienDruckElement)

    Private m_GenderTitles As Boolean

    ''' <summary>
    ''' Native GDI calls used only by the shared MeasureString to measure text with an HFONT
    ''' selected into the device context.
    ''' </summary>
    <Runtime.InteropServices.DllImport("gdi32.dll")>
    Public Shared Function GetTextExtentPoint32(ByVal hdc As IntPtr, ByVal lpString As String, ByVal cbString As Integer, ByRef lpSize As Size) As Boolean
    End Function
    <Runtime.InteropServices.DllImport("gdi32.dll")>
    Public Shared Function SelectObject(ByVal hDC As IntPtr, ByVal font As IntPtr) As Integer
    End Function
    <Runtime.InteropServices.DllImport("gdi32.dll")>
    Public Shared Function DeleteObject(ByVal hObject As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Font cache keyed by element name, excluded from serialization. Deserialization runs no field
    ''' initializers, so the field can be Nothing afterwards, which is why Render recreates it.
    ''' </summary>
    <NonSerialized()>
    Private m_FontCollection As New Dictionary(Of String, System.Drawing.Font)

    ''' <summary>
    ''' NamesPerRow starts at Namen_3. All other fields keep their initializers or type defaults.
    ''' </summary>
    Public Sub New()
        m_NamesPerRow = NamesPerRowEnum.Namen_3
    End Sub

    <DisplayName("Name des Dokuments"), Category("Entwurf")>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal value As String)
            m_Name = value
        End Set
    End Property
    ''' <summary>
    ''' Upper-cased Name, matching the dictionary key convention. It throws if Name was never set.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property Key() As String
        Get
            Return m_Name.ToUpper
        End Get
    End Property
    <Category("Layout"), Description("Breite der Ausgabe"), DisplayName("Breite (mm)")>
    Public Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(ByVal value As Integer)
            m_Width = value
        End Set
    End Property
    <Category("Layout"), Description("Höhe der Ausgabe"), DisplayName("Höhe (mm)")>
    Public Property Height() As Integer
        Get
            Return m_Height
        End Get
        Set(ByVal value As Integer)
            m_Height = value
        End Set
    End Property
    <Category("Layout"), Description("Einrückung Links"), DisplayName("Einrückung Links (mm)")>
    Public Property OffsetLeft() As Integer
        Get
            Return m_OffsetLeft
        End Get
        Set(ByVal value As Integer)
            m_OffsetLeft = value
        End Set
    End Property
    <Category("Layout"), Description("Einrückung Oben"), DisplayName("Einrückung Oben (mm)")>
    Public Property OffsetTop() As Integer
        Get
            Return m_OffsetTop
        End Get
        Set(ByVal value As Integer)
            m_OffsetTop = value
        End Set
    End Property

    ''' <summary>
    ''' Rows as entered. Render treats them as columns when SortType is Vertikal.
    ''' </summary>
    <Category("Layout"), Description("Angabe der Anzahl der Zeilen"), DisplayName("Zeilenanzahl")>
    Public Property Rows() As Integer
        Get
            Return m_Rows
        End Get
        Set(ByVal value As Integer)
            m_Rows = value
        End Set
    End Property

    <Category("Layout"), Description("Welche Spalten sollen angezeigt werden"), DisplayName("Anzeige_Spalten")>
    Public Property AnzeigeSpalten() As String
        Get
            Return m_AnzeigeSpalten
        End Get
        Set(ByVal value As String)
            m_AnzeigeSpalten = value
        End Set
    End Property
    <Category("Layout"), Description("Angabe der Anzahl der Spalten"), DisplayName("Spaltenanzahl")>
    Public Property Cols() As Integer
        Get
            Return m_Cols
        End Get
        Set(ByVal value As Integer)
            m_Cols = value
        End Set
    End Property

    <Category("Layout"), Description("Aufteilung der Spalten und Zeilen"), DisplayName("Sortierungsausrichtung")>
    Public Property SortType() As SortTypeEnum
        Get
            Return m_SortType
        End Get
        Set(ByVal value As SortTypeEnum)
            m_SortType = value
        End Set
    End Property

    <Category("Layout"), Description("Anzahl der Personen pro Schild"), DisplayName("Personenanzahl Typ")>
    Public Property NamesPerRow() As NamesPerRowEnum
        Get
            Return m_NamesPerRow
        End Get
        Set(ByVal value As NamesPerRowEnum)
            m_NamesPerRow = value
        End Set
    End Property
    <Category("Layout"), Description("Anzahl der Personen pro Schild"), DisplayName("Personenanzahl bei Individual")>
    Public Property NamesPerRowCount() As Integer
        Get
            Return m_NamesPerRowCount
        End Get
        Set(ByVal value As Integer)
            m_NamesPerRowCount = value
        End Set
    End Property

    ''' <summary>
    ''' The layout repeats this many times side by side (Horizontal) or stacked (Vertikal) within
    ''' Width/Height. Render rewrites a value of 0 to 1.
    ''' </summary>
    <Category("Layout"), Description("Virtuelle Seitenanzahl"), DisplayName("Virtuelle Seitenanzahl")>
    Public Property VirtualPageCount() As Integer
        Get
            Return m_VirtualPageCount
        End Get
        Set(ByVal value As Integer)
            m_VirtualPageCount = value
        End Set
    End Property
    <Category("Darstellung"), Description("Die Schriftart des Textes"), DisplayName("Schriftart")>
    Public Property Font() As Font
        Get
            Return m_Font
        End Get
        Set(ByVal value As Font)
            m_Font = value
        End Set
    End Property

    <Category("Layout"), Description("Druckernamen mit ; getrennt. Werden mit Wildcards verglichen."), DisplayName("Drucker")>
    Public Property PrinterNames() As String
        Get
            Return m_PrinterNames
        End Get
        Set(ByVal value As String)
            m_PrinterNames = value
        End Set
    End Property
    <Category("Layout"), Description("Papierformat"), DisplayName("Papierformat")>
    Public Property PapierName() As String
        Get
            Return m_PapierName
        End Get
        Set(ByVal value As String)
            m_PapierName = value
        End Set
    End Property
    <Category("Layout"), Description("Papier Querformat"), DisplayName("Papier Querformat")>
    Public Property PapierLandscape() As Boolean
        Get
            Return m_PapierLandscape
        End Get
        Set(ByVal value As Boolean)
            m_PapierLandscape = value
        End Set
    End Property

    ''' <summary>
    ''' These three text properties return an empty string in place of Nothing, so callers never see
    ''' a null.
    ''' </summary>
    Public Property Datum() As String
        Get
            Return If(m_Datum, "")
        End Get
        Set(ByVal value As String)
            m_Datum = value
        End Set
    End Property
    Public Property Version() As String
        Get
            Return If(m_Version, "")
        End Get
        Set(ByVal value As String)
            m_Version = value
        End Set
    End Property
    Public Property Beschreibung() As String
        Get
            Return If(m_Beschreibung, "")
        End Get
        Set(ByVal value As String)
            m_Beschreibung = value
        End Set
    End Property
    <Category("Daten"), Description("Spaltenname mit "","" getrennt nach denen sortiert werden soll."), DisplayName("Sortierung")>
    Public Property DatenSortierungsausdruck() As String
        Get
            Return m_DataSortExpr
        End Get
        Set(ByVal value As String)
            m_DataSortExpr = value
        End Set
    End Property
    <Category("Daten"), Description("Zusammensetzung des vollen Namens (Nach + Vor ist Standard)"), DisplayName("Voller Name")>
    Public Property DatenIdentAusdruck() As String
        Get
            Return m_DataIdentExpr
        End Get
        Set(ByVal value As String)
            m_DataIdentExpr = value
        End Set
    End Property

    <Category("Daten"), Description("Ersetzungszeichen für geschützte Leerzeichen (Code 160), bei nicht kompatiblen Fonts auf Code 20 ersetzen."), DisplayName("Geschütztes Leerzeichen Code")>
    Public Property ProtectedBlankCode() As Integer
        Get
            Return m_ProtectedBlankCode
        End Get
        Set(ByVal value As Integer)
            m_ProtectedBlankCode = value
        End Set
    End Property

    <Browsable(False)>
    Public Property Name_alt() As String
        Get
            Return If(m_Name_alt, "")
        End Get
        Set(ByVal value As String)
            m_Name_alt = value
        End Set
    End Property

    ''' <summary>
    ''' When on and both printable dimensions are positive, Render replaces the fixed 0.254 scale
    ''' with Width/PrintDocWidth and Height/PrintDocHeight.
    ''' </summary>
    <DisplayName("Automatisch skalieren"), Category("Skalieren"), Description("Automatisch auf Druckausgabe anpassen."), TypeConverterAttribute(GetType(TORTERIO.TypeConverters.BooleanConverter))>
    Public Property AutoScale() As Boolean
        Get
            Return m_AutoScale
        End Get
        Set(ByVal value As Boolean)
            m_AutoScale = value
        End Set
    End Property

    <DisplayName("Akdem. Titel Gendern"), Category("Gendering"), Description("Akademische Titel Gendern."),
        TypeConverterAttribute(GetType(TORTERIO.TypeConverters.BooleanConverter))>
    Public Property GenderTitles() As Boolean
        Get
            Return m_GenderTitles
        End Get
        Set(ByVal value As Boolean)
            m_GenderTitles = value
        End Set
    End Property
    ''' <summary>
    ''' Extra shift in device units, applied after scaling in every position calculation in Render.
    ''' </summary>
    <Browsable(False)>
    Public Property UserOffsetX() As Single
        Get
            Return m_UserOffsetX
        End Get
        Set(ByVal value As Single)
            m_UserOffsetX = value
        End Set
    End Property
    <Browsable(False)>
    Public Property UserOffsetY() As Single
        Get
            Return m_UserOffsetY
        End Get
        Set(ByVal value As Single)
            m_UserOffsetY = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes the live dictionary. Entries added directly must use the upper-cased element name as
    ''' key, or run CorrectKeys afterwards.
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property Elements() As Dictionary(Of String, SerienDruckElement)
        Get
            Return m_Elements
        End Get
    End Property
    ''' <summary>
    ''' Draws records onto g. If PageNumer is given, only the grid of that page is drawn, starting
    ''' at row PageNumer*c*r*VirtualPageCount. With -1, all rows are drawn in successive passes.
    ''' Example: Width 210, Height 297, Rows 4, Cols 2, Horizontal, one virtual page gives cells 105
    ''' × 74.25 mm, so cell (rr=1, cr=1) starts at 105 / 74.25 mm before the offsets are added.
    ''' </summary>
    Public Sub Render(ByVal g As System.Drawing.Graphics, ByVal dt As DataTable, PrintDocWidth As Single, PrintDocHeight As Single, Optional PageNumer As Integer = -1)
        Dim i As Integer
        Dim r As Integer = m_Rows
        Dim c As Integer = m_Cols
        ' The / operator on two Integers yields a Double here, so 210 / 4 gives 52.5 and not 52.
        Dim multX As Single = m_Width / c
        Dim multY As Single = m_Height / r

        If m_FontCollection Is Nothing Then m_FontCollection = New Dictionary(Of String, System.Drawing.Font)
        m_FontCollection.Clear()

        ' Guards the divisions by m_VirtualPageCount below, and also changes the stored setting.
        If m_VirtualPageCount = 0 Then m_VirtualPageCount = 1

        ' In Vertikal mode the outer loop walks columns and the inner loop walks rows, so
        ' consecutive records go down a column first. Example: Rows 3, Cols 2 gives r=2, c=3, and
        ' records 0, 1, 2 fill the left column. The virtual pages then split the height, so each
        ' cell is Height/Rows/VirtualPageCount tall.
        If m_SortType = SortTypeEnum.Vertikal Then
            r = m_Cols
            c = m_Rows
            multY = multY / m_VirtualPageCount
        Else
            multX = multX / m_VirtualPageCount
        End If

        'Skalierung ganz allgemein.
        m_ScaleX = 0.254F
        ' 0.254 mm is one hundredth of an inch, so dividing millimetre positions by it yields
        ' hundredths of an inch, the usual unit of a printing Graphics.
        m_ScaleY = 0.254F

        ' Example: Width 210 mm and a printable width of 827 units gives m_ScaleX ≈ 0.2539, so the
        ' layout stretches to the printable area.
        If m_AutoScale Then
            If PrintDocWidth > 0 AndAlso PrintDocHeight > 0 Then
                m_ScaleX = m_Width / PrintDocWidth
                m_ScaleY = m_Height / PrintDocHeight
            End If
        End If

        ' Pages here are counted from zero. Example: c=2, r=4, one virtual page makes page 2 start
        ' at row 16.
        If PageNumer <> -1 Then
            i = PageNumer * c * r * m_VirtualPageCount
        End If

        g.Clear(Color.White)

        ' In single-page mode the Exit While at the end limits this loop to one pass over the
        ' grid.
        While i < dt.Rows.Count
            For vp As Integer = 0 To m_VirtualPageCount - 1
                For rr As Integer = 0 To r - 1
                    For cr As Integer = 0 To c - 1
                        Dim _yPos As Single
                        Dim _xPos As Single
                        If m_SortType = SortTypeEnum.Horizontal Then
                            ' Each virtual page takes a strip Width/VirtualPageCount wide.
                            ' Example: Width 200, two virtual pages gives strip origins at 0 and
                            ' 100 mm.
                            _xPos = multX * cr + (m_Width / m_VirtualPageCount * vp)
                            _yPos = multY * (rr Mod r)
                        Else
                            _xPos = multX * (rr Mod r)
                            _yPos = multY * cr + (m_Height / m_VirtualPageCount * vp)
                        End If
                        ' Offsets are added in millimetres, before the division by the scale.
                        _xPos += OffsetLeft
                        _yPos += OffsetTop

                        ' When the rows run out, this leaves only the innermost loop. The outer
                        ' loops keep hitting the same check, and i stays unchanged because the
                        ' increment below is skipped.
                        If i >= dt.Rows.Count Then Exit For
                        ' Runs before drawing so that positions, dependency offsets and
                        ' GroupReference reflect the current row's text.
                        ResolveDependencies(dt.Rows(i), g)
                        ' First pass: geometry regions are painted before the second pass, so text
                        ' and images appear on top of them. The second pass draws nothing for
                        ' geometry elements, because they match neither the Text nor the Bild
                        ' branch.
                        For Each geoElem As SerienDruckElement In m_Elements.Values
                            ' Script expressions are rebuilt for PageNumer -1, 0 and 1, and for
                            ' every row within those calls. Higher page numbers use whatever was
                            ' built before.
                            If PageNumer <= 1 Then geoElem.BuildScriptExpressions()
                            geoElem.EvaluateExpression(dt.Rows(i))

                            If geoElem.ElementType = SeriesPrintElementTypeEnum.Geometrie AndAlso CheckVisible(geoElem, dt.Rows(i)) Then
                                ' Converts the element's millimetre position plus the cell origin
                                ' into device units, then adds the user offset.
                                Dim x = (geoElem.XPos + _xPos) / m_ScaleX + m_UserOffsetX
                                Dim y = (geoElem.YPos + _yPos) / m_ScaleY + m_UserOffsetY

                                ' Fills only when the region has a positive area. The size is
                                ' scaled like positions are, but the border width goes straight to
                                ' the Pen without scaling.
                                If geoElem.RgnSize <> Drawing.SizeF.Empty AndAlso geoElem.RgnSize.Width * geoElem.RgnSize.Height > 0 Then
                                    Dim w As Single = geoElem.RgnSize.Width / m_ScaleX
                                    Dim h As Single = geoElem.RgnSize.Height / m_ScaleY
                                    g.FillRectangle(New System.Drawing.SolidBrush(geoElem.RgnFillColor), x, y, w, h)
                                    If geoElem.RgnBorderWidth > 0 Then
                                        g.DrawRectangle(New Pen(geoElem.RgnBorderColor, geoElem.RgnBorderWidth), x, y, w, h)
                                    End If
                                End If
                            End If
                        Next

                        'Alphabetische Sortierung diverser Elementtypen, besonders auch Gruppen

                        Dim sortedElements As List(Of SerienDruckElement) = m_Elements.Values.OrderBy(Function(e) e.NameSort).ToList()

                        ' Draw order follows NameSort, so an element later in that order paints
                        ' over earlier ones at the same place.
                        For Each Elem As SerienDruckElement In sortedElements

                            If CheckVisible(Elem, dt.Rows(i)) Then
                                Dim xPos, yPos As Single
                                ' Grouped elements take their position from the group that
                                ' ResolveGroup attached in this row, not from their own XPos/YPos.
                                If Elem.GroupReference IsNot Nothing Then
                                    Dim groupOff As Drawing.PointF = Elem.GroupReference.GetNewPosition(Elem, g, m_ScaleX, m_ScaleY)
                                    xPos = (groupOff.X + _xPos) / m_ScaleX + m_UserOffsetX
                                    yPos = (groupOff.Y + _yPos) / m_ScaleY + m_UserOffsetY
                                Else
                                    xPos = (Elem.XPos + _xPos) / m_ScaleX + m_UserOffsetX
                                    yPos = (Elem.YPos + _yPos) / m_ScaleY + m_UserOffsetY
                                End If

                                If Elem.ElementType = SeriesPrintElementTypeEnum.Text Then
                                    Dim text As String = EvalTextExpression(Elem, dt.Rows(i))

                                    If text <> String.Empty Then
                                        ' Runs only on non-empty text, so text(0) always exists.
                                        ' Example: Anfang_gross_rest_klein turns "MÜLLER" into
                                        ' "Müller".
                                        If Elem.GrossKleinBuchstaben <> GrossKleinBuchstaben.Normal Then
                                            If Elem.GrossKleinBuchstaben = GrossKleinBuchstaben.ALLES_GROSS Then
                                                text = text.ToUpper
                                            ElseIf Elem.GrossKleinBuchstaben = GrossKleinBuchstaben.alles_klein Then
                                                text = text.ToLower
                                            ElseIf Elem.GrossKleinBuchstaben = GrossKleinBuchstaben.Anfang_gross_rest_klein Then
                                                text = text.ToLower
                                                text = text(0).ToString.ToUpper & text.Substring(1)
                                            End If
                                        End If

                                        ' HTML is rendered into an in-memory EMF built on g's
                                        ' device context and then drawn as an image, vertically
                                        ' centred on yPos by half the measured height. The HDC
                                        ' must be released before g is used again, because a
                                        ' Graphics rejects drawing calls while its HDC is held.
                                        If text.ToLower.StartsWith("<html>") Then
                                            Dim textSize As SizeF
                                            Dim ghdc As IntPtr = g.GetHdc()
                                            Using ms As New MemoryStream
                                                Using emfFile As New Metafile(ms, ghdc, EmfType.EmfOnly)
                                                    Using metaGr As Graphics = Graphics.FromImage(emfFile)
                                                        textSize = TORTERIO.HTML.HtmlRenderer.Measure(metaGr, text)
                                                        TORTERIO.HTML.HtmlRenderer.Render(metaGr, text, New PointF(0, 0), 4000)
                                                    End Using
                                                End Using
                                                g.ReleaseHdc(ghdc)
                                                ms.Position = 0
                                                Dim rect As New RectangleF(New PointF(xPos, yPos - textSize.Height / 2), New SizeF(4000, 4000))
                                                Using img As Image = System.Drawing.Image.FromStream(ms)
                                                    g.DrawImage(img, rect.Location)
                                                End Using
                                            End Using
                                        ElseIf text.StartsWith("{\rtf") Then
                                            Dim rtf As New TORTERIO.RTFRenderer
                                            rtf.Font = Elem.Font
                                            rtf.Rtf = text
                                            rtf.BackColor = Color.White
                                            Dim textSize As SizeF = g.MeasureString(rtf.Text, Elem.Font, New PointF(0, 0), StringFormat.GenericTypographic)

                                            Dim rect As New Rectangle(CInt(xPos), CInt(yPos - textSize.Height), CInt(Math.Ceiling(textSize.Width)), CInt(Math.Ceiling(textSize.Height)))

                                            If Elem.DrawTextBackground Then
                                                Dim rected2 = New RectangleF(rect.X - Elem.RgnBorderWidth, rect.Y, rect.Width + Elem.RgnBorderWidth * 2, rect.Height)
                                                g.FillRectangle(New System.Drawing.SolidBrush(Elem.RgnFillColor), rected2)
                                            End If
                                            rtf.Draw(rect, g)
                                            rtf.Dispose()
                                        Else
                                            ' Elements without a font file are drawn with GDI+.
                                            ' Elements with one use the native renderer with a
                                            ' private font.
                                            If Elem.FontFile = String.Empty Then
                                                Me.RenderText(g, Elem, text, xPos, yPos)
                                            Else
                                                Me.RenderTextNtr(g, Elem, text, xPos, yPos)
                                            End If
                                        End If
                                    End If
                                ElseIf Elem.ElementType = SeriesPrintElementTypeEnum.Bild Then
                                    ' Conditional image: the row value and the ;-separated
                                    ' patterns are lower-cased and compared with Like, and the
                                    ' first matching pattern draws the image once. An ImgSize of
                                    ' 0×0 draws at native size; otherwise ImgSize is in
                                    ' millimetres and scaled.
                                    If Elem.Image IsNot Nothing AndAlso dt.Columns.Contains(Elem.ImgColName) AndAlso Elem.ImgColCondition <> String.Empty Then
                                        Dim bedingungen As String() = Elem.ImgColCondition.ToLower.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                                        If bedingungen IsNot Nothing AndAlso bedingungen.Length > 0 Then
                                            For Each bed As String In bedingungen
                                                If dt.Rows(i)(Elem.ImgColName).ToString.ToLower Like bed Then
                                                    If Elem.ImgSize.Width = 0 AndAlso Elem.ImgSize.Height = 0 Then
                                                        g.DrawImageUnscaled(Elem.Image, xPos, yPos)
                                                    Else
                                                        g.DrawImage(Elem.Image, xPos, yPos, Elem.ImgSize.Width / m_ScaleX, Elem.ImgSize.Height / m_ScaleY)
                                                    End If
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    ElseIf Elem.ImgColCondition.ToLower = "immer" AndAlso Elem.Image IsNot Nothing Then
                                        ' A non-zero MaxImgSize fits the image inside that box and
                                        ' keeps its aspect ratio. Example: box 40×20 (ratio 2) and
                                        ' image 300×100 (ratio 3) scales by width to 40×13.33. A
                                        ' 100×100 image (ratio 1) scales by height to 20×20.
                                        If Elem.MaxImgSize.Width = 0 AndAlso Elem.MaxImgSize.Height = 0 Then
                                            If Elem.ImgSize.Width = 0 AndAlso Elem.ImgSize.Height = 0 Then
                                                g.DrawImageUnscaled(Elem.Image, xPos, yPos)
                                            Else
                                                g.DrawImage(Elem.Image, xPos, yPos, Elem.ImgSize.Width / m_ScaleX, Elem.ImgSize.Height / m_ScaleY)
                                            End If
                                        Else
                                            Dim hmax As Single = Elem.MaxImgSize.Width / Elem.MaxImgSize.Height
                                            Dim haspR As Double = Elem.Image.Size.Width / Elem.Image.Size.Height

                                            Dim newW As Single
                                            Dim newH As Single
                                            If hmax = haspR Then
                                                newW = Elem.MaxImgSize.Width
                                                newH = Elem.MaxImgSize.Height

                                            ElseIf hmax > haspR Then
                                                Dim faktor As Single = Elem.MaxImgSize.Height / Elem.Image.Size.Height
                                                newW = Elem.Image.Size.Width * faktor
                                                newH = Elem.Image.Size.Height * faktor
                                            Else
                                                Dim faktor As Single = Elem.MaxImgSize.Width / Elem.Image.Size.Width
                                                newW = Elem.Image.Size.Width * faktor
                                                newH = Elem.Image.Size.Height * faktor
                                            End If
                                            ' Rechts makes the image end at xPos. Zentriert leaves
                                            ' xPos unchanged.
                                            Select Case Elem.TextAlign
                                                Case TextAlignEnum.Rechts
                                                    xPos -= (newW / m_ScaleX)
                                                Case TextAlignEnum.Zentriert
                                            End Select
                                            g.DrawImage(Elem.Image, xPos, yPos, newW / m_ScaleX, newH / m_ScaleY)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' One row is consumed per filled cell, across all virtual pages.
                        i += 1
                    Next
                Next
            Next

            If PageNumer <> -1 Then Exit While
        End While
    End Sub

    ''' <summary>
    ''' Splits on CRLF or CR and stacks the lines downwards. Subtracting the height of "Zg" puts the
    ''' text above tYPos. The Single positions passed in are converted to whole Integer units by
    ''' this signature.
    ''' </summary>
    Private Sub RenderText(ByVal g As System.Drawing.Graphics, ByVal tElem As SerienDruckElement, ByVal tText As String, ByVal tXPos As Integer, ByVal tYPos As Integer)
        Dim tfullLines = tText.Replace(vbCrLf, vbCr).Split(vbCr)
        Dim yoffset As Single = 0
        Dim tfont As Font = tElem.Font

        Dim measuredSize As Drawing.SizeF = MeasureTextLines(tfullLines, tfont, g, tElem.ParagraphScale)

        ' Zentriert moves the whole block up by half its height. Example: three lines of 20 units
        ' with ParagraphScale 1.5 give a height of 90 and an offset of -45. Normal and Unten leave
        ' the offset at zero.
        Select Case tElem.VerticalTextAlign
            Case VerticalTextAlignEnum.Normal

            Case VerticalTextAlignEnum.Zentriert
                yoffset -= measuredSize.Height / 2
            Case VerticalTextAlignEnum.Unten

        End Select
        For Each line In tfullLines
            Dim zgSize = g.MeasureString("Zg", tfont, New PointF(0, 0), StringFormat.GenericTypographic)
            Dim tsize As SizeF = g.MeasureString(line, tfont, New PointF(0, 0), StringFormat.GenericTypographic)
            Dim x As Single = tXPos
            Dim y As Single = tYPos - zgSize.Height + yoffset

            Select Case tElem.TextAlign
                Case TextAlignEnum.Links

                Case TextAlignEnum.Rechts
                    x -= tsize.Width
                Case TextAlignEnum.Zentriert
                    x -= tsize.Width / 2
            End Select

            ' A zero region width draws each line unbounded. Otherwise the line wraps inside a box
            ' RgnSize.Width millimetres wide and 4000 units tall.
            If tElem.RgnSize.Width = 0 Then
                If tElem.DrawTextBackground Then
                    g.FillRectangle(New System.Drawing.SolidBrush(tElem.RgnFillColor), x - tElem.RgnBorderWidth, y, tsize.Width + tElem.RgnBorderWidth * 2, tsize.Height)
                End If

                g.DrawString(line, tfont, New System.Drawing.SolidBrush(tElem.TextColor), x, y, StringFormat.GenericTypographic)
            Else
                Dim rect As New RectangleF(x, y, tElem.RgnSize.Width / m_ScaleX, 4000)
                Dim tStrFormat As StringFormat = StringFormat.GenericDefault
                If tElem.DrawTextBackground Then
                    ' The background covers the wrapped lines, widened by the border width on each side.
                    Dim rected2 = New RectangleF(rect.X - tElem.RgnBorderWidth, rect.Y, rect.Width + tElem.RgnBorderWidth * 2, g.MeasureString(line, tfont, rect.Size, tStrFormat).Height)
                    g.FillRectangle(New System.Drawing.SolidBrush(tElem.RgnFillColor), rected2)
                End If
                g.DrawString(line, tfont, New System.Drawing.SolidBrush(tElem.TextColor), rect, tStrFormat)
            End If
            ' The next line starts one unwrapped line height, times ParagraphScale, below the
            ' current one.
            yoffset += tsize.Height * tElem.ParagraphScale
        Next

    End Sub

    ''' <summary>
    ''' Same line layout as RenderText, but it uses the native renderer and the element's font file.
    ''' Both region branches issue the same unwrapped draw call. The renderer is created here and
    ''' disposed at the end.
    ''' </summary>
    Private Sub RenderTextNtr(ByVal g As System.Drawing.Graphics, ByVal tElem As SerienDruckElement, ByVal tText As String, ByVal tXPos As Integer, ByVal tYPos As Integer)
        Dim tfullLines = tText.Replace(vbCrLf, vbCr).Split(vbCr)
        Dim yoffset As Single = 0
        ' Comes from the per-Render cache in GetFontFromElement, so each element loads its font
        ' file at most once per Render call.
        Dim tfont As Font = Me.GetFontFromElement(tElem)
        Dim ntr As TORTERIO.TORTERIO2DEngine.NativeTextRenderer = Me.GetNTR(g)
        Dim measuredSize As Drawing.SizeF = MeasureTextLinesNTR(tfullLines, tfont, ntr, tElem.ParagraphScale, tElem.FontKerning)

        Select Case tElem.VerticalTextAlign
            Case VerticalTextAlignEnum.Normal

            Case VerticalTextAlignEnum.Zentriert
                yoffset -= measuredSize.Height / 2
            Case VerticalTextAlignEnum.Unten

        End Select

        For Each line In tfullLines
            Dim x As Single = tXPos
            ' Lines are measured with kerning 1, while the block height above uses the element's
            ' FontKerning.
            Dim tNTRSize As SizeF = ntr.MeasureString("Zg", tfont, 0, 1)
            Dim tsize As SizeF = ntr.MeasureString(line, tfont, 0, 1)
            Select Case tElem.TextAlign
                Case TextAlignEnum.Links

                Case TextAlignEnum.Rechts
                    x -= tsize.Width
                Case TextAlignEnum.Zentriert
                    x -= tsize.Width / 2
            End Select

            If tElem.RgnSize.Width = 0 Then
                ntr.DrawString_Org(line, tfont, tElem.TextColor, New PointF(x, tYPos - tNTRSize.Height + yoffset), 0, 1, 1, False, False, tElem.FontKerning, False, Color.Empty)
            Else
                ntr.DrawString_Org(line, tfont, tElem.TextColor, New PointF(x, tYPos - tNTRSize.Height + yoffset), 0, 1, 1, False, False, tElem.FontKerning, False, Color.Empty)
            End If
            yoffset += tsize.Height * tElem.ParagraphScale
        Next
        ntr.Dispose()
    End Sub
    ''' <summary>
    ''' Builds a native text renderer over g with top-left text alignment. Every caller in this
    ''' class disposes it when done.
    ''' </summary>
    Private Function GetNTR(ByVal g As System.Drawing.Graphics) As TORTERIO.TORTERIO2DEngine.NativeTextRenderer
        Dim ret As New TORTERIO.TORTERIO2DEngine.NativeTextRenderer(g, True)
        ret.SetTextAlignTopLeft()
        Return ret
    End Function
    ''' <summary>
    ''' A font file name without ":" is resolved under AppDataTemplatePath\Seriesprint\Fonts, and a
    ''' name with ":" is used as given. If the file does not exist, the element's own Font is
    ''' returned. A loaded font takes the first family in the file and the element font's size and
    ''' style, and is cached under the element Name until the next Render clears the cache.
    ''' </summary>
    Private Function GetFontFromElement(ByVal tElem As SerienDruckElement) As System.Drawing.Font
        Dim ret As System.Drawing.Font = tElem.Font
        Dim fontFile As String = String.Empty

        If tElem.FontFile <> String.Empty AndAlso Not tElem.FontFile.Contains(":") Then
            fontFile = IO.Path.Combine(TORTERIO.PlugInLib.PlugInManager.AppDataTemplatePath, "Seriesprint\Fonts", tElem.FontFile)
        Else
            fontFile = tElem.FontFile
        End If

        If fontFile <> String.Empty AndAlso IO.File.Exists(fontFile) Then
            If m_FontCollection.ContainsKey(tElem.Name) Then
                ret = m_FontCollection(tElem.Name)
            Else
                Dim PrCol As System.Drawing.Text.PrivateFontCollection = New System.Drawing.Text.PrivateFontCollection
                PrCol.AddFontFile(fontFile)
                ret = New Drawing.Font(PrCol.Families(0), ret.Size, ret.Style)
                m_FontCollection.Add(tElem.Name, ret)
            End If
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns the widest line's width and the sum of the line heights times paragraphScale.
    ''' MeasureTextLinesNTR below does the same with the native renderer and a kerning value.
    ''' </summary>
    Private Function MeasureTextLines(ByVal lines As String(), ByVal lineFont As Font, ByVal g As Graphics, ByVal paragraphScale As Double) As SizeF
        Dim hsum As Single = 0
        Dim maxW As Single = 0

        For Each line In lines
            Dim curSize As SizeF = g.MeasureString(line, lineFont, New PointF(0, 0), StringFormat.GenericTypographic)
            hsum += curSize.Height * paragraphScale
            If curSize.Width > maxW Then maxW = curSize.Width
        Next
        Return New SizeF(maxW, hsum)
    End Function
    Private Function MeasureTextLinesNTR(ByVal lines As String(), ByVal lineFont As Font, ByVal ntr As TORTERIO.TORTERIO2DEngine.NativeTextRenderer, ByVal paragraphScale As Double, ByVal kerning As Double) As SizeF
        Dim hsum As Single = 0
        Dim maxW As Single = 0

        For Each line In lines
            Dim curSize As SizeF = ntr.MeasureString(line, lineFont, 0, kerning)
            hsum += curSize.Height * paragraphScale
            If curSize.Width > maxW Then maxW = curSize.Width
        Next
        Return New SizeF(maxW, hsum)
    End Function
    ''' <summary>
    ''' Must run before an element is drawn for a row. Each aligned element gets its own native
    ''' renderer for the recalculation. ResolveGroup runs once for every grouped element, so a group
    ''' with three members is rebuilt three times per row.
    ''' </summary>
    Public Sub ResolveDependencies(ByVal dr As System.Data.DataRow, ByVal g As System.Drawing.Graphics)
        For Each Elem As SerienDruckElement In m_Elements.Values
            If Elem.Alignment <> AlignmentEnum.Keine Then
                Dim ntr As TORTERIO.TORTERIO2DEngine.NativeTextRenderer = GetNTR(g)
                ResolveElementDep(ntr, dr, Elem, 1)
                ntr.Dispose()
            End If
            If Elem.Group <> String.Empty Then
                ResolveGroup(g, dr, Elem.Group)
            End If
        Next
    End Sub
    ''' <summary>
    ''' The dependency is resolved first so its updated XPos is used. Depth values 1 to 5 do work
    ''' and 6 stops, which also ends cyclic dependency chains. The text comes from the dependency,
    ''' but the case rule, paragraph scale and kerning come from tElem, and the font comes from the
    ''' dependency.
    ''' </summary>
    Public Sub ResolveElementDep(ByVal ntr As TORTERIO.TORTERIO2DEngine.NativeTextRenderer, ByVal dr As System.Data.DataRow, ByVal tElem As SerienDruckElement, ByVal Depth As Integer)
        If Depth < 6 Then
            If tElem.DependencyElement <> String.Empty AndAlso m_Elements.ContainsKey(tElem.DependencyElement.ToUpper) Then
                Dim depElem As SerienDruckElement = m_Elements(tElem.DependencyElement.ToUpper)
                If depElem.Alignment <> AlignmentEnum.Keine Then
                    ResolveElementDep(ntr, dr, depElem, Depth + 1)
                End If
                Dim depText As String = EvalTextExpression(depElem, dr)
                If tElem.GrossKleinBuchstaben <> GrossKleinBuchstaben.Normal Then
                    If tElem.GrossKleinBuchstaben = GrossKleinBuchstaben.ALLES_GROSS Then
                        depText = depText.ToUpper
                    ElseIf tElem.GrossKleinBuchstaben = GrossKleinBuchstaben.alles_klein Then
                        depText = depText.ToLower
                    ElseIf tElem.GrossKleinBuchstaben = GrossKleinBuchstaben.Anfang_gross_rest_klein AndAlso depText <> String.Empty Then
                        depText = depText.ToLower
                        depText = depText(0).ToString.ToUpper & depText.Substring(1)
                    End If
                End If
                Dim depFont As System.Drawing.Font = GetFontFromElement(depElem)
                Dim measuredSize As SizeF = MeasureTextLinesNTR(New String() {depText}, depFont, ntr, tElem.ParagraphScale, tElem.FontKerning)
                ' Measured sizes are in device units and are multiplied by the scale to give
                ' millimetres. Example for Links: dependency at 20 mm, text 300 units wide and
                ' scale 0.254 puts tElem at 96.2 mm.
                Select Case tElem.Alignment
                    Case AlignmentEnum.Links
                        tElem.XPos = depElem.XPos + measuredSize.Width * m_ScaleX
                    Case AlignmentEnum.Rechts
                        ' Mirrors Links for right-aligned text: the element ends where the
                        ' dependency's text begins, its width before the dependency's XPos.
                        tElem.XPos = depElem.XPos - measuredSize.Width * m_ScaleX
                    ' The first call stores tElem and shifts it by the dependency's YPos plus the
                    ' text height. Later calls read back the same object, so YPos stays as it is.
                    ' Example: YPos 5, dependency YPos 30 and height 40 × 0.254 give 45.16, set
                    ' once.
                    Case AlignmentEnum.Oben
                        If m_DicYpos IsNot Nothing AndAlso m_DicYpos.ContainsKey(tElem.Name) Then
                            tElem.YPos = m_DicYpos(tElem.Name).YPos
                        Else
                            If m_DicYpos Is Nothing Then
                                m_DicYpos = New Dictionary(Of String, SerienDruckElement)
                            End If
                            m_DicYpos.Add(tElem.Name, tElem)
                            tElem.YPos = tElem.YPos + depElem.YPos + measuredSize.Height * m_ScaleY
                        End If
                End Select
            Else
                ' Reached when the dependency name is empty or not in m_Elements, so any Alignment
                ' other than Keine needs a valid dependency. The exception propagates out of
                ' ResolveDependencies and Render.
                Throw New System.Data.InvalidConstraintException("Objektabhängigkeit von Element {" & tElem.Name & "} konnte nicht aufgelöst werden!")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Measures with GDI's GetTextExtentPoint32 in device units, taking the text length in
    ''' characters. Empty text returns 0×0 without touching the device context. The previous GDI
    ''' object is selected back in, and the handle that this returns, the HFONT from ToHfont, is
    ''' deleted. On any exception the HDC is released and 0×0 is returned.
    ''' </summary>
    Public Shared Function MeasureString(ByVal text As String, ByVal g As System.Drawing.Graphics, ByVal font As System.Drawing.Font) As System.Drawing.Size
        Dim sz As System.Drawing.Size
        Dim hr As IntPtr
        Dim hf As IntPtr
        Dim hdcSave As IntPtr

        Try
            If text <> String.Empty Then
                ' Get device context.
                hr = g.GetHdc()

                ' Get font handle.
                hf = font.ToHfont()

                ' Select font into device context.
                hdcSave = New IntPtr(SelectObject(hr, hf))

                GetTextExtentPoint32(hr, text, text.Length, sz)

                ' Re-select saved device context.
                DeleteObject(New IntPtr(SelectObject(hr, hdcSave)))

                ' Release device context.
                g.ReleaseHdc(hr)
                Return sz
            Else
                Return New System.Drawing.Size(0, 0)
            End If
        Catch ex As Exception
            g.ReleaseHdc()
            Return New Size(0, 0)
        End Try

    End Function
    ''' <summary>
    ''' Precedence: an existing column named by Columname gives the raw cell value. Otherwise a
    ''' TextExpr not starting with "vb:" is a template, a "vb:" expression returns the element's
    ''' evaluated Text, and the last fallback is the static Text. Any exception returns its message,
    ''' which then gets printed as the text.
    ''' </summary>
    Private Function EvalTextExpression(ByVal tElem As SerienDruckElement, ByVal dr As DataRow) As String
        Try
            Dim tText As String = ""

            If tElem.Columname <> String.Empty AndAlso dr.Table.Columns.Contains(tElem.Columname) Then
                tText = dr(tElem.Columname).ToString
            Else
                ' Placeholders are found by the lower-cased column name with a case-sensitive
                ' match, so they must be written in lower case. Example: "@titel@ @ort@" with
                ' Titel "Dr." and Ort " Linz " yields "Dr. Linz". CRLF in the template becomes a
                ' space, but cell values keep their line breaks.
                If tElem.TextExpr <> String.Empty AndAlso Not tElem.TextExpr.ToLower.StartsWith("vb:") Then

                    tText = tElem.TextExpr
                    tText = tText.Replace(vbCrLf, " ")
                    For Each col As DataColumn In dr.Table.Columns
                        If tText.Contains("@" & col.ColumnName.ToLower & "@") Then
                            Dim value = If(dr(col.ColumnName).ToString, "").Trim
                            tText = tText.Replace("@" & col.ColumnName.ToLower & "@", value)
                        End If
                    Next

                ElseIf Not tElem.TextExpr = String.Empty AndAlso tElem.TextExpr.ToLower.StartsWith("vb:") Then
                    tElem.EvaluateExpression(dr)
                    tText = tElem.Text
                ElseIf tElem.Text <> String.Empty Then
                    tText = tElem.Text
                End If
            End If

            Return tText
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    Private Sub RenderText()
    End Sub
    ''' <summary>
    ''' Finds the Gruppe element by case-insensitive name and points every member at it through
    ''' GroupReference. If the name matches no group, nothing changes. Only groups with more than
    ''' one member and Vertikal alignment get new lists. One or no member clears both lists, and
    ''' other alignments leave them as they were.
    ''' </summary>
    Public Sub ResolveGroup(ByVal g As Graphics, ByVal dr As System.Data.DataRow, Groupname As String)
        Dim Group As SerienDruckGruppe = Nothing
        For Each Elem As SerienDruckElement In m_Elements.Values
            If Elem.ElementType = SeriesPrintElementTypeEnum.Gruppe AndAlso Elem.Name.ToLower = Groupname.ToLower Then
                ' AddElement creates a SerienDruckGruppe for every element of type Gruppe, which
                ' this cast relies on.
                Group = CType(Elem, SerienDruckGruppe)
                Exit For
            End If
        Next

        If Group IsNot Nothing Then
            Dim lsElemsAffectedByGroup As New List(Of SerienDruckElement)
            For Each Elem As SerienDruckElement In m_Elements.Values
                If Elem.Group <> String.Empty AndAlso Elem.Group.ToLower = Groupname.ToLower Then
                    Elem.GroupReference = Group
                    lsElemsAffectedByGroup.Add(Elem)
                End If
            Next
            If lsElemsAffectedByGroup.Count > 1 Then
                If Group.GroupAlignment = GroupAlignmentEnum.Vertikal Then
                    Dim lsElemsAffectedByGroupEmpty As New List(Of SerienDruckElement)
                    ' Members are ordered top to bottom by YPos before empty ones are found for
                    ' this row.
                    lsElemsAffectedByGroup.Sort(AddressOf CmpElements)
                    For Each Elem As SerienDruckElement In lsElemsAffectedByGroup
                        If (EvalTextExpression(Elem, dr) & "").Trim = String.Empty Then
                            lsElemsAffectedByGroupEmpty.Add(Elem)
                        End If
                    Next
                    Dim lsElemsAffectedByGroupAdjusted As New List(Of SerienDruckElement)
                    ' Keeps the non-empty members in YPos order, skipping any member whose text is
                    ' blank for this row. Example: A, B (empty), C gives [A, C], and E1 (empty),
                    ' E2 (empty), X gives [X]. Changing n inside the loop skips the follower that
                    ' was just added.
                    For n As Integer = 0 To lsElemsAffectedByGroup.Count - 1
                        If lsElemsAffectedByGroupEmpty.Contains(lsElemsAffectedByGroup(n)) Then
                            If n + 1 < lsElemsAffectedByGroup.Count AndAlso Not lsElemsAffectedByGroupEmpty.Contains(lsElemsAffectedByGroup(n + 1)) Then
                                lsElemsAffectedByGroupAdjusted.Add(lsElemsAffectedByGroup(n + 1))
                                n += 1
                            End If
                        Else
                            lsElemsAffectedByGroupAdjusted.Add(lsElemsAffectedByGroup(n))
                        End If
                    Next

                    Group.AffectedElements = lsElemsAffectedByGroup
                    Group.ResultElements = lsElemsAffectedByGroupAdjusted
                End If
            Else
                Group.AffectedElements = Nothing
                Group.ResultElements = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' Ascending YPos comparer. List.Sort is unstable, so members with equal YPos can come out in
    ''' any order.
    ''' </summary>
    Private Function CmpElements(ByVal x As SerienDruckElement, ByVal y As SerienDruckElement) As Integer
        If x.YPos > y.YPos Then
            Return 1
        ElseIf x.YPos = y.YPos Then
            Return 0
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Hides the element when the field's value matches any ;-separated Like pattern, compared as
    ''' is without lower-casing. Example: condition "0;nein" with value "nein" hides it. A missing
    ''' field, an empty condition or an exception such as a malformed pattern leaves it visible.
    ''' </summary>
    Private Function CheckVisible(ByVal Element As SerienDruckElement, ByVal dr As DataRow) As Boolean
        'Bestimmen der Sichtbarkeit abhängig von dem Wert des Datenfeldes:
        Try
            Dim ret As Boolean = True

            If Element.VisibilityDepField <> String.Empty AndAlso dr.Table.Columns.Contains(Element.VisibilityDepField) AndAlso
                Element.VisibilityDepCondition <> String.Empty Then
                Dim dataval As String = dr(Element.VisibilityDepField).ToString
                Dim bedingungen As String() = Element.VisibilityDepCondition.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                If bedingungen.Length > 0 Then
                    For Each bed As String In bedingungen
                        If dataval Like bed Then
                            ret = False
                            Exit For
                        End If
                    Next
                End If
            End If
            Return ret
        Catch ex As Exception
            Return True
        End Try
    End Function
    ''' <summary>
    ''' A duplicate upper-cased name shows a message and keeps the existing element.
    ''' </summary>
    Public Sub AddElement(ByVal Name As String)
        If m_Elements.ContainsKey(Name.ToUpper) Then
            MsgBox("Das Feld ist bereits vorhanden", MsgBoxStyle.Information)
        Else
            m_Elements.Add(Name.ToUpper, New SerienDruckElement(Name))
        End If
    End Sub

    ''' <summary>
    ''' Gruppe elements are created as SerienDruckGruppe, which ResolveGroup needs for its cast.
    ''' Other types get a plain SerienDruckElement.
    ''' </summary>
    Public Sub AddElement(ByVal Name As String, ByVal ElemType As SeriesPrintElementTypeEnum)
        If m_Elements.ContainsKey(Name.ToUpper) Then
            MsgBox("Das Feld ist bereits vorhanden", MsgBoxStyle.Information)
        Else
            Dim Elem As SerienDruckElement
            If ElemType = SeriesPrintElementTypeEnum.Gruppe Then
                Elem = New SerienDruckGruppe(Name)
                Elem.ElementType = ElemType
                m_Elements.Add(Name.ToUpper, Elem)
            Else
                Elem = New SerienDruckElement(Name)
                Elem.ElementType = ElemType
                m_Elements.Add(Name.ToUpper, Elem)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation first. A null name returns at once, and an unknown name is ignored by
    ''' Dictionary.Remove.
    ''' </summary>
    Public Sub RemoveElement(ByVal name As String)
        If name Is Nothing Then Return
        If MsgBox("Wollen Sie das Seriendruckelement wirklich löschen?", vbYesNo + vbQuestion) = vbYes Then
            m_Elements.Remove(name.ToUpper)
        End If
    End Sub

    ''' <summary>
    ''' Re-keys entries whose Name changed after insertion. The keys are copied first because a
    ''' Dictionary cannot be changed while it is being enumerated. If two elements now share an
    ''' upper-cased name, Add throws.
    ''' </summary>
    Public Sub CorrectKeys()
        Dim keys(m_Elements.Count - 1) As String
        m_Elements.Keys.CopyTo(keys, 0)
        For Each elemKey As String In keys
            If m_Elements.Item(elemKey).Name.ToUpper <> elemKey Then
                Dim Elem As SerienDruckElement = m_Elements(elemKey)
                m_Elements.Remove(elemKey)
                m_Elements.Add(Elem.Name.ToUpper, Elem)
            End If
        Next
    End Sub
End Class
