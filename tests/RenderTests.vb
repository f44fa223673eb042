' Door-sign rendering and script expressions (issue 3): SerienDruckDokument.Render onto a bitmap, as the print
' preview calls it, with the room table of the print dialog (its query on the sample data, or CreateRoomDataTable).
Imports System.Reflection
Imports TORTERIO.BLL.Documents
Imports T = GarlaRen.SeriesPrintElementTypeEnum

''' <summary>
''' Checks door-sign rendering by building SerienDruckDokument templates in code, drawing them onto
''' bitmaps through Render and reading the pixels back. Room rows come either from Rooms, which
''' fills the dialog's own room table via reflection, or from WithPrintDialog, which queries the
''' sample data in an open print dialog and hands one room's row to a callback. Add, Sign and Draw
''' build and render documents. Ink, Same, At, Squares and Px read the results, converting
''' millimetres to pixels at 0.254 mm per pixel. Where text is drawn, a case is compared with an
''' equivalent static rendering rather than with a fixed image.
''' </summary>
Public Class RenderTests
    ''' <summary>
    ''' Reflection needs private instance members here, to reach CreateRoomDataTable and the
    ''' m_dtRaum field.
    ''' </summary>
    Private Const F As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
    ''' <summary>
    ''' The wide thresholds let anti-aliased edge pixels of text still count. For example, pure red
    ''' (255, 0, 0) passes Red but fails Blue and Black.
    ''' </summary>
    Private Shared ReadOnly Red As Func(Of Color, Boolean) = Function(c) c.R > 150 AndAlso c.G < 110 AndAlso c.B < 110
    Private Shared ReadOnly Blue As Func(Of Color, Boolean) = Function(c) c.B > 150 AndAlso c.R < 110 AndAlso c.G < 110
    ''' <summary>
    ''' All three channels must be low, so red text and blue images never count as black.
    ''' </summary>
    Private Shared ReadOnly Black As Func(Of Color, Boolean) = Function(c) c.R < 110 AndAlso c.G < 110 AndAlso c.B < 110

    ''' <summary>The print dialog's room table (CreateRoomDataTable) with rows "COL=value|COL=value".</summary>
    Private Shared Function Rooms(ParamArray rows As String()) As DataTable
        ' The dialog is built with a fresh document and Nothing for its other arguments only to
        ' obtain the table layout, and Using disposes it once the table is filled.
        Using ta As New TSAusgabe(New SerienDruckDokument, Nothing, Nothing, Nothing)
            ' The private method is invoked with the argument 3, and its result is used as the
            ' empty room table.
            Dim dt = CType(GetType(TSAusgabe).GetMethod("CreateRoomDataTable", F).Invoke(ta, {3}), DataTable)
            For Each r In rows
                Dim dr = dt.NewRow
                For Each kv In r.Split("|"c)
                    ' Only the text between the first and second "=" becomes the value, so
                    ' "BEMERKUNG=" stores an empty string. A column name absent from the table
                    ' throws.
                    dr(kv.Split("="c)(0)) = kv.Split("="c)(1)
                Next
                dt.Rows.Add(dr)
            Next
            ' The table outlives the disposed dialog; only the dialog is disposed here.
            Return dt
        End Using
    End Function

    ''' <summary>Opens the print dialog for a template, queries the sample data there and hands on the row of one
    ''' room; the dialog stays open meanwhile (it holds the embedded images).</summary>
    Private Shared Sub WithPrintDialog(host As TestHost, rkvId As String, work As Action(Of DataTable))
        ' The template must be saved before Drucken so the dialog can select it by name.
        TemplateListTests.SaveTemplate(host, "Schild")
        Dim ts = host.Open()
        Dim ta = PrintTests.Drucken(ts, "Schild")
        Try
            ' Clicking the query button is what fills m_dtRaum, which is read next.
            ta.cmdQueryData.PerformClick()
            Dim all = CType(GetType(TSAusgabe).GetField("m_dtRaum", F).GetValue(ta), DataTable)
            ' Clone copies only the schema, so the callback receives a one-row table with the full
            ' column set. Single throws when the id matches no room or several rooms.
            Dim dt = all.Clone
            dt.ImportRow(all.Select("RKV_ID='" & rkvId & "'").Single)
            work(dt)
        Finally
            ' Finally closes the dialog even when an assertion inside work fails, and only after
            ' work has run, because the dialog holds the embedded images.
            ta.ParentForm.Close()
        End Try
    End Sub

    Private Shared Function Add(doc As SerienDruckDokument, name As String, type As T, x As Single, y As Single) As SerienDruckElement
        doc.AddElement(name, type)
        ' The element is looked up under the upper-cased name.
        Dim e = doc.Elements(name.ToUpper)
        e.XPos = x
        e.YPos = y
        Return e
    End Function

    ''' <summary>Renders one page as the preview does (without AutoScale 1 mm = 1/0.254 px).</summary>
    Private Shared Function Draw(doc As SerienDruckDokument, dt As DataTable, Optional page As Integer = 0, Optional w As Integer = 400, Optional h As Integer = 200, Optional printW As Single = 0, Optional printH As Single = 0) As Bitmap
        ' The assertions expect an untouched part of the sign to read as opaque white (ARGB -1).
        Dim b As New Bitmap(w, h)
        Using g = Graphics.FromImage(b)
            ' A print size of 0 by default and the page index are passed straight to Render.
            doc.Render(g, dt, printW, printH, page)
        End Using
        Return b
    End Function

    ''' <summary>A 100 x 50 mm sign with one text element at (10, 20) mm.</summary>
    Private Shared Function Sign(dt As DataTable, Optional col As String = "", Optional text As String = "", Optional expr As String = "", Optional rule As GrossKleinBuchstaben = 0) As Bitmap
        Dim doc As New SerienDruckDokument With {.Width = 100, .Height = 50}
        Dim e = Add(doc, "A", T.Text, 10, 20)
        ' Empty defaults let each call set only the column, static text, template or case rule it
        ' tests.
        e.Columname = col
        e.Text = text
        e.TextExpr = expr
        e.GrossKleinBuchstaben = rule
        Return Draw(doc, dt)
    End Function

    ''' <summary>Bounds of the pixels that match (default: not white); empty when none.</summary>
    Private Shared Function Ink(b As Bitmap, Optional match As Func(Of Color, Boolean) = Nothing) As Rectangle
        ' Starting at the extremes lets the first match set all four bounds, and x1 stays -1 when
        ' nothing matches.
        Dim x0 = Integer.MaxValue, y0 = Integer.MaxValue, x1 = -1, y1 = -1
        For y = 0 To b.Height - 1
            For x = 0 To b.Width - 1
                Dim c = b.GetPixel(x, y)
                ' The default test compares against -1, the ARGB value of opaque white.
                If If(match Is Nothing, c.ToArgb <> -1, match(c)) Then
                    x0 = Math.Min(x0, x) : y0 = Math.Min(y0, y) : x1 = Math.Max(x1, x) : y1 = Math.Max(y1, y)
                End If
            Next
        Next
        ' The +1 makes the rectangle include the last matching pixel, so a single match at (5, 7)
        ' gives a 1 x 1 rectangle.
        Return If(x1 < 0, Rectangle.Empty, Rectangle.FromLTRB(x0, y0, x1 + 1, y1 + 1))
    End Function

    Private Shared Function Same(a As Bitmap, b As Bitmap) As Boolean
        For y = 0 To a.Height - 1
            For x = 0 To a.Width - 1
                ' Both bitmaps come from Draw with the same size, and the comparison stops at the
                ' first differing pixel.
                If a.GetPixel(x, y) <> b.GetPixel(x, y) Then Return False
            Next
        Next
        Return True
    End Function

    ''' <summary>The pixel at a point given in mm.</summary>
    Private Shared Function At(b As Bitmap, x As Single, y As Single) As Color
        ' CInt rounds, so 10 mm becomes pixel 39 (39.37).
        Return b.GetPixel(CInt(x / 0.254), CInt(y / 0.254))
    End Function

    ''' <summary>The rooms whose squares (5 mm, 1 mm into a sign) are at the given sign corners (mm), -1 for none.</summary>
    Private Shared Function Squares(colors As Color(), b As Bitmap, ParamArray xy As Single()) As String
        ' Each (x, y) pair is sampled 3.5 mm right and down, which is the middle of a 5 mm square
        ' starting 1 mm in. The pair (50, 0) samples pixel (211, 14). FindIndex gives -1 when the
        ' colour is none of the rooms', for example white.
        Return String.Join(" ", Enumerable.Range(0, xy.Length \ 2).Select(Function(i) Array.FindIndex(colors, Function(c) c.ToArgb = At(b, xy(2 * i) + 3.5!, xy(2 * i + 1) + 3.5!).ToArgb)))
    End Function

    Private Shared Function Px(mm As Single) As Integer
        ' Px(40) is 157 (157.48 rounded) and Px(55) is 217.
        Return CInt(mm / 0.254)
    End Function

    <Fact>
    Public Sub Text_comes_from_a_column_a_template_or_static_text_with_the_case_rules()
        Dim dt = Rooms("RAUMNR=R0.01|NUTZUNG=bÜro NORD|BEMERKUNG=")
        Assert.NotEqual(Rectangle.Empty, Ink(Sign(dt, text:="x")))
        ' A column value must render exactly like the same text given statically.
        Assert.True(Same(Sign(dt, text:="bÜro NORD"), Sign(dt, "NUTZUNG")))
        ' Placeholders match columns regardless of case, and the line break between them is
        ' expected to render like a single space.
        Assert.True(Same(Sign(dt, text:="R0.01 bÜro NORD"), Sign(dt, expr:="@raumnr@" & vbCrLf & "@nutzung@")))
        ' A column of the table wins even when empty; a missing column falls back to the static text.
        Assert.Equal(Rectangle.Empty, Ink(Sign(dt, "BEMERKUNG", "x")))
        Assert.True(Same(Sign(dt, text:="x"), Sign(dt, "FEHLT", "x")))
        For Each c In {GrossKleinBuchstaben.ALLES_GROSS, GrossKleinBuchstaben.alles_klein, GrossKleinBuchstaben.Anfang_gross_rest_klein}
            ' c - 1 maps the three rules in order onto the expected strings, so this relies on
            ' their values being 1 to 3. ALLES_GROSS expects "BÜRO NORD", and
            ' Anfang_gross_rest_klein capitalises only the first letter of the whole text.
            Assert.True(Same(Sign(dt, text:={"BÜRO NORD", "büro nord", "Büro nord"}(c - 1)), Sign(dt, "NUTZUNG", rule:=c)))
        Next
    End Sub

    <Fact>
    Public Sub Scripts_reach_TSData_for_text_text_colour_and_fill_colour()
        Using host As New TestHost
            WithPrintDialog(host, "100001-001-001-003",
                Sub(dt)
                    ' The same layout is built either with scripts or with the static values they
                    ' should produce, so Same proves the scripts' results are identical.
                    Dim sign = Function(scripted As Boolean)
                                   Dim doc As New SerienDruckDokument With {.Width = 100, .Height = 50}
                                   Dim a = Add(doc, "A", T.Text, 5, 10), p = Add(doc, "P", T.Text, 5, 20), c = Add(doc, "C", T.Text, 5, 30)
                                   Dim g = Add(doc, "G", T.Geometrie, 80, 35)
                                   g.RgnSize = New SizeF(10, 10)
                                   g.RgnBorderWidth = 0
                                   c.Text = "Farbe"
                                   If scripted Then
                                       ' Text expressions carry the vb: prefix, while the colour
                                       ' expressions below are plain statements returning an ARGB
                                       ' Integer.
                                       a.TextExpr = "vb:Return TSData.Field(""NUTZUNG"") & "" "" & TSData.GetAttributeByRKVID(TSData.Field(""RKV_ID""), ""BODEN"")"
                                       p.TextExpr = "vb:Return IO.Path.GetFileName(TSData.AppDataPath)"
                                       c.TextColorExpr = "Return If(TSData.Field(""RKV_ID"").EndsWith(""-003""), Color.Red, Color.Blue).ToArgb"
                                       g.RgnFillColorExpr = "Return CInt(TSData.Field(""RAUM_COLOR""))"
                                   Else
                                       ' "Parkett" is the BODEN attribute expected for this room.
                                       a.Text = dt.Rows(0)("NUTZUNG") & " Parkett"
                                       p.Text = Path.GetFileName(host.Root)
                                       ' The room id ends in "-003", so the script is expected to
                                       ' choose red.
                                       c.TextColor = Color.Red
                                       g.RgnFillColor = Color.FromArgb(CInt(dt.Rows(0)("RAUM_COLOR")))
                                   End If
                                   Return Draw(doc, dt)
                               End Function
                    Dim b = sign(True)
                    ' The sample point (85, 40) mm is the middle of the 10 mm square at (80, 35),
                    ' and the green is this room's RAUM_COLOR.
                    Assert.Equal(Color.FromArgb(0, 176, 80).ToArgb, At(b, 85, 40).ToArgb)
                    Assert.NotEqual(Rectangle.Empty, Ink(b, Red))
                    Assert.True(Same(sign(False), b))
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Image_scripts_draw_QR_code_barcode_view_and_embedded_images()
        Using host As New TestHost
            Dim logo As New Bitmap(20, 20)
            Using g = Graphics.FromImage(logo)
                g.Clear(Color.Blue)
            End Using
            ' The embedded-resource file is written before the dialog opens, so the dialog holds
            ' the blue logo when ERes.Res is called.
            Using s As New FileStream(Path.Combine(host.TemplateFolder, "EmbedRes.bin"), FileMode.Create)
                DocumentHelper.SerializeAndCompressData(s, New Dictionary(Of String, EResBase) From {{"Logo", New EResImage("Logo") With {.Image = logo}}})
            End Using
            WithPrintDialog(host, "100001-001-001-003",
                Sub(dt)
                    Dim doc As New SerienDruckDokument With {.Width = 170, .Height = 110}
                    Dim img = Sub(name As String, x As Single, y As Single, expr As String)
                                  Dim e = Add(doc, name, T.Bild, x, y)
                                  ' "immer" lets each image draw without a column condition.
                                  e.ImgColCondition = "immer"
                                  e.ImageExpr = expr
                              End Sub
                    img("Q", 5, 5, "Return TSData.GetQRCode(TSData.Field(""RKV_ID""))")
                    img("B", 5, 50, "Return TSData.GetBarCode(TSData.Field(""TSNR""))")
                    img("V", 60, 5, "Return TSData.GetBitmap(TSData.Field(""RKV_ID""))")
                    img("E", 60, 90, "Return ERes.Res(""Logo"")")
                    ' The resource "Fehlt" does not exist. The blue bounds asserted below show
                    ' that this element adds no blue.
                    img("N", 100, 90, "Return ERes.ResNot(""Fehlt"")")
                    ' 700 x 450 px covers the 170 x 110 mm sign (669 x 433 px).
                    Dim b = Draw(doc, dt, w:=700, h:=450)
                    ' A failed decode yields Nothing through ?., so the assertion reports a
                    ' mismatch instead of throwing.
                    Dim read = Function(r As Rectangle) New ZXing.BarcodeReader With {.Options = New ZXing.Common.DecodingOptions With {.TryHarder = True}}.Decode(b.Clone(r, b.PixelFormat))?.Text
                    Assert.Equal("100001-001-001-003", read(New Rectangle(0, 0, Px(55), Px(48))))
                    ' The barcode crop starts 48 mm down, below the QR code, and "0.03" is the
                    ' room's TSNR.
                    Assert.Equal("0.03", read(New Rectangle(0, Px(48), Px(55), Px(45))))
                    Assert.Equal("100001-001-001-003", TORTERIO.PlugInLib.PlugInManager.Instance.ZoomedElement)
                    ' Orange marks the room the view has zoomed to.
                    Assert.NotEqual(Rectangle.Empty, Ink(b, Function(c) c.ToArgb = Color.Orange.ToArgb)) ' the zoomed room in the view
                    ' The 20 x 20 logo is expected at its pixel size, not scaled to millimetres.
                    Assert.Equal(New Rectangle(Px(60), Px(90), 20, 20), Ink(b, Blue))
                End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Alignment_to_another_element_is_measured_with_its_font_or_font_file()
        Using host As New TestHost
            Directory.CreateDirectory(Path.Combine(host.TemplateFolder, "Fonts"))
            ' The test needs this font file on the machine it runs on.
            File.Copy("/usr/share/fonts/truetype/liberation/LiberationMono-Regular.ttf", Path.Combine(host.TemplateFolder, "Fonts", "Mono.ttf"))
            Dim dt = Rooms("RAUMNR=R1")
            ' A: black "iiiiii" at (10, 20) mm; B: a red "X" aligned to A.
            Dim sign = Function(al As AlignmentEnum, fontFile As String, font As String) As SerienDruckDokument
                           Dim d As New SerienDruckDokument With {.Width = 100, .Height = 50}
                           ' B's own position differs for Oben, but the assertions expect the
                           ' alignment to A to decide where it is drawn.
                           Dim a = Add(d, "A", T.Text, 10, 20), b = Add(d, "B", T.Text, 10, If(al = AlignmentEnum.Oben, 0, 20))
                           a.Text = "iiiiii"
                           a.FontFile = fontFile
                           a.Font = New Font(font, 12)
                           b.Text = "X"
                           b.TextColor = Color.Red
                           b.Alignment = al
                           ' The lower-case "a" must still find element "A".
                           b.DependencyElement = "a"
                           Return d
                       End Function
            Dim pic = Draw(sign(AlignmentEnum.Links, "", "Arial"), dt)
            Dim a0 = Ink(pic, Black), b0 = Ink(pic, Red)
            ' Links places B 0 to 3 px after the end of A's ink.
            Assert.InRange(b0.Left - a0.Right, 0, 3)
            pic = Draw(sign(AlignmentEnum.Rechts, "", "Arial"), dt)
            ' Rechts: the element ends where A begins, A's width before A's position.
            Assert.InRange(Ink(pic, Red).Left - (2 * Px(10) - a0.Right), 0, 3)
            Dim doc = sign(AlignmentEnum.Oben, "", "Arial")
            pic = Draw(doc, dt)
            Assert.Equal(a0.Left, Ink(pic, Red).Left)
            ' Oben keeps A's left edge and places B up to 12 px below A's ink.
            Assert.InRange(Ink(pic, Red).Top - a0.Bottom, 0, 12)
            ' A second render of the same document must give identical pixels.
            Assert.True(Same(pic, Draw(doc, dt)))
            ' A font file under AppDataTemplatePath\Seriesprint\Fonts measures like the installed font; a missing one like the element's font.
            Dim mono = Ink(Draw(sign(AlignmentEnum.Links, "", "Liberation Mono"), dt), Red).Left
            ' Six "i" in a monospaced font are far wider than in Arial, so B moves more than 20 px
            ' right.
            Assert.True(mono - b0.Left > 20)
            Assert.InRange(Ink(Draw(sign(AlignmentEnum.Links, "Mono.ttf", "Arial"), dt), Red).Left, mono - 2, mono + 2)
            ' A missing font file falls back to the element's font, Arial here.
            Assert.Equal(b0.Left, Ink(Draw(sign(AlignmentEnum.Links, "Fehlt.ttf", "Arial"), dt), Red).Left)
        End Using
    End Sub

    <Fact>
    Public Sub Text_background_in_a_region_covers_the_wrapped_text_and_the_border_margin()
        Dim doc As New SerienDruckDokument With {.Width = 100, .Height = 50}
        Dim e = Add(doc, "A", T.Text, 10, 20)
        e.Text = "Zimmer"
        e.RgnSize = New SizeF(40, 0)
        e.DrawTextBackground = True
        e.RgnFillColor = Color.Yellow
        e.RgnBorderWidth = 3
        Dim r = Ink(Draw(doc, Rooms("RAUMNR=R1")), Function(c) c.ToArgb = Color.Yellow.ToArgb)
        ' The fill starts 3 px (the border width) left of Px(10) = 39, at 36.
        Assert.Equal(Px(10) - 3, r.Left)
        ' The right edge lies just beyond Px(50) = 197 because of the border margin.
        Assert.InRange(r.Right, Px(50) + 2, Px(50) + 4)
        ' A region height of 0 still yields a background covering the text height, but no more
        ' than 10 mm.
        Assert.InRange(r.Height, 10, Px(10))
    End Sub

    <Fact>
    Public Sub Rtf_text_is_drawn_as_its_text_ending_at_the_position()
        Dim dt = Rooms("BEMERKUNG={\rtf1\ansi Hallo \b Welt\b0}")
        ' Only the RTF's plain text "Hallo Welt" is expected, formatting aside.
        Assert.True(Same(Sign(dt, text:="Hallo Welt"), Sign(dt, "BEMERKUNG")))
    End Sub

    <Fact>
    Public Sub Geometry_images_and_visibility_follow_the_row()
        ' One sign per page here, so page n shows row n.
        Dim dt = Rooms("NUTZUNG=Büro Nord", "NUTZUNG=WC Damen", "NUTZUNG=wc damen")
        Dim logo As New Bitmap(20, 10)
        Using g = Graphics.FromImage(logo)
            g.Clear(Color.Blue)
        End Using
        Dim doc As New SerienDruckDokument With {.Width = 100, .Height = 50}
        Dim geo = Add(doc, "G", T.Geometrie, 5, 5), img = Add(doc, "I", T.Bild, 5, 25), max = Add(doc, "M", T.Bild, 95, 5)
        geo.RgnSize = New SizeF(20, 10)
        geo.RgnFillColor = Color.Yellow
        geo.RgnBorderColor = Color.Red
        geo.RgnBorderWidth = 3
        geo.VisibilityDepField = "NUTZUNG"
        ' Alternatives are separated by ";" and a trailing * matches any rest. A matching row
        ' hides the geometry: it vanishes on page 1, yet "wc damen" on page 2 keeps it visible.
        geo.VisibilityDepCondition = "WC*;Lager"
        img.Image = logo
        img.ImgColName = "NUTZUNG"
        ' "büro*" is expected to match "Büro Nord", since the image is drawn on page 0.
        img.ImgColCondition = "lager;büro*"
        img.ImgSize = New SizeF(20, 10)
        max.Image = logo
        max.ImgColCondition = "Immer"
        max.MaxImgSize = New SizeF(40, 40)
        max.TextAlign = TextAlignEnum.Rechts
        Dim b = Draw(doc, dt, 0)
        ' The point (5, 10) lies on the 3 px red border. The image covers up to (25, 35) mm, so
        ' (24, 34) is blue and (26.5, 30) is white.
        Assert.Equal({Color.Yellow, Color.Red, Color.Blue, Color.Blue, Color.White}.Select(Function(c) c.ToArgb), {At(b, 15, 10), At(b, 5, 10), At(b, 15, 30), At(b, 24, 34), At(b, 26.5, 30)}.Select(Function(c) c.ToArgb))
        b = Draw(doc, dt, 1)
        Assert.Equal({-1, -1}, {At(b, 15, 10).ToArgb, At(b, 15, 30).ToArgb})
        Dim m = Ink(b, Blue)
        ' The 2:1 logo fits the 40 x 40 mm maximum as 40 x 20 mm and is right-aligned to end at 95
        ' mm, so it starts at 55 mm.
        Assert.Equal({Px(55), Px(5)}, {m.X, m.Y})
        Assert.InRange(m.Width, Px(40) - 2, Px(40))
        Assert.InRange(m.Height, Px(20) - 2, Px(20))
        Assert.Equal(Color.Yellow.ToArgb, At(Draw(doc, dt, 2), 15, 10).ToArgb)
    End Sub

    <Fact>
    Public Sub Vertical_group_closes_up_empty_members_and_is_centred_in_its_area()
        ' The empty RAUMNR leaves member B with no text.
        Dim dt = Rooms("TSNR=1.01|RAUMNR=|NUTZUNG=Büro")
        Dim doc As New SerienDruckDokument With {.Width = 100, .Height = 50}
        Dim grp = CType(Add(doc, "G", T.Gruppe, 0, 0), SerienDruckGruppe)
        grp.Y = 25
        grp.Height = 20
        For Each m In {("A", "TSNR", 10), ("B", "RAUMNR", 15), ("C", "NUTZUNG", 20)}
            Dim e = Add(doc, m.Item1, T.Text, 10, m.Item3)
            e.Columname = m.Item2
            ' Lower-case "g" must still find group "G".
            e.Group = "g"
        Next
        Dim r = Ink(Draw(doc, dt))
        Assert.InRange(r.Top, Px(25), Px(45))
        Assert.InRange(r.Bottom, Px(25), Px(45))
        ' Members placed 10 mm apart would span more; the height under 10 mm shows the empty
        ' member closed up, and the bounds show the group is placed within 25 to 45 mm.
        Assert.InRange(r.Height, Px(5), Px(10) - 1)
    End Sub

    <Fact>
    Public Sub Signs_fill_rows_columns_and_virtual_pages_with_offsets_scale_and_pages()
        Dim colors = {Color.Red, Color.Lime, Color.Blue, Color.Yellow, Color.Magenta}
        ' Each room gets a distinct colour, so the colour index reveals which row went into which
        ' slot.
        Dim dt = Rooms(colors.Select(Function(c) "RAUM_COLOR=" & c.ToArgb).ToArray)
        Dim doc As New SerienDruckDokument With {.Width = 100, .Height = 50, .Rows = 2, .Cols = 2, .SortType = SerienDruckDokument.SortTypeEnum.Horizontal}
        Dim geo = Add(doc, "G", T.Geometrie, 1, 1)
        geo.RgnSize = New SizeF(5, 5)
        geo.RgnBorderWidth = 0
        geo.RgnFillColorExpr = "Return CInt(TSData.Field(""RAUM_COLOR""))"
        ' The squares appear at 50 mm and 25 mm steps, so the 100 x 50 mm area holds 2 x 2 signs
        ' filled left to right.
        Assert.Equal("0 1 2 3", Squares(colors, Draw(doc, dt), 0, 0, 50, 0, 0, 25, 50, 25))
        ' Page 1 holds the fifth room and an empty slot.
        Assert.Equal("4 -1", Squares(colors, Draw(doc, dt, 1), 0, 0, 50, 0))
        doc.SortType = SerienDruckDokument.SortTypeEnum.Vertikal
        ' Vertikal fills down the column first, so room 1 lands at (0, 25).
        Assert.Equal("0 1 2 3", Squares(colors, Draw(doc, dt), 0, 0, 0, 25, 50, 0, 50, 25))
        doc.SortType = SerienDruckDokument.SortTypeEnum.Horizontal
        doc.VirtualPageCount = 2
        ' Two virtual pages halve the width again, so the slots step 25 mm and the fifth room
        ' starts the second virtual page at (50, 0).
        Assert.Equal("0 1 2 3 4", Squares(colors, Draw(doc, dt), 0, 0, 25, 0, 0, 25, 25, 25, 50, 0))
        doc.VirtualPageCount = 1
        doc.OffsetLeft = 3
        doc.OffsetTop = 2
        doc.UserOffsetX = 10
        Dim r = Ink(Draw(doc, dt), Red)
        ' The square at 1 mm moves by the offsets in millimetres: left 4 mm (16 px) and top 3 mm
        ' (12 px). UserOffsetX adds 10 px directly.
        Assert.Equal({Px(4) + 10, Px(3)}, {r.X, r.Y})
        doc.OffsetLeft = 0
        doc.OffsetTop = 0
        doc.UserOffsetX = 0
        doc.AutoScale = True
        r = Ink(Draw(doc, dt, w:=200, h:=100, printW:=200, printH:=100), Function(c) c.ToArgb = Color.Yellow.ToArgb)
        ' AutoScale fits 100 mm into 200 px, two pixels per millimetre. Room 4 at (50 + 1, 25 + 1)
        ' mm lands at (102, 52), and its 5 mm square becomes 10 px.
        Assert.Equal(New Rectangle(102, 52, 10, 10), r)
    End Sub
End Class
