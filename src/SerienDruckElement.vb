Imports System.ComponentModel

''' <summary>
''' Holds the settings of one series-print element (text, image or geometry) and, at print time, can
''' recompute some of them per data row from compiled script expressions. Colors are kept as ARGB
''' integers, and each Color property converts on get and set.
''' </summary>
<Serializable()> _
Public Class SerienDruckElement
    Private m_Name As String
    ''' <summary>
    ''' An optional sort key. When it is empty or Nothing, NameSort falls back to m_Name, because
    ''' VB's string &lt;&gt; treats Nothing as equal to String.Empty.
    ''' </summary>
    Private m_NameSort As String
    Private m_Gruppe As String
    Private m_XPos As Single
    Private m_YPos As Single
    Private m_TextAlign As TextAlignEnum = TextAlignEnum.Links
    ''' <summary>
    ''' A stored value of 0 is never reported. The ParagraphScale getter returns 1 instead, so 0
    ''' means "unset" rather than a real scale.
    ''' </summary>
    Private m_ParagraphScale As Double = 1
    Private m_VerticalTextAlign As VerticalTextAlignEnum = VerticalTextAlignEnum.Normal
    Private m_GrossKleinBuchstaben As GrossKleinBuchstaben = GrossKleinBuchstaben.Normal
    Private m_Align As AlignmentEnum

    Private m_ColumnName As String
    Private m_DependencyElement As String
    Private m_Font As Font = New Font("Arial", 12)
    Private m_FontFileName As String
    ''' <summary>
    ''' Starts at 0, which the FontKerning getter reports as 1. Setting 0 therefore restores the
    ''' neutral width factor.
    ''' </summary>
    Private m_FontKerning As Double
    Private m_FontStr As String
    ''' <summary>
    ''' Stored as an ARGB integer. EvaluateExpression overwrites it with the Integer returned by the
    ''' TextColor script.
    ''' </summary>
    Private m_TextColor As Integer = Color.Black.ToArgb
    Private m_TextColorExpr As String
    ''' <summary>
    ''' Holds the design-time text. EvaluateExpression replaces it with the script result when
    ''' TextExpr starts with "vb:".
    ''' </summary>
    Private m_Text As String
    ''' <summary>
    ''' Only used as script source when it begins with "vb:", compared case-insensitively. Any other
    ''' content is not compiled by BuildScriptExpressions.
    ''' </summary>
    Private m_TextExpr As String
    Private m_TextSplit As String
    Private m_DrawTextBackground As Boolean = False
    'visibility
    Private m_VisibilityDependencyDataField As String = String.Empty
    Private m_VisibilityDependencyCondition As String = String.Empty
    'image
    Private m_Image As Image = Nothing
    Private m_ImgColName As String = String.Empty
    Private m_ImgColCondition As String = String.Empty
    Private m_ImgSize As SizeF = SizeF.Empty
    Private m_MaxImgSize As SizeF = SizeF.Empty
    Private m_ImageExpr As String = String.Empty
    Private m_RgnSize As SizeF = SizeF.Empty
    'geometrie
    Private m_RgnBorderColor As Integer = Color.Black.ToArgb
    ''' <summary>
    ''' EvaluateExpression replaces this with the Integer from the RgnFillColor script whenever
    ''' RgnFillColorExpr is non-empty.
    ''' </summary>
    Private m_RgnFillColor As Integer = Color.White.ToArgb
    Private m_RgnFillColorExpr As String = String.Empty
    Private m_RgnBorderWidth As Single = 1
    Private m_ElementType As SeriesPrintElementTypeEnum = SeriesPrintElementTypeEnum.Text

    ''' <summary>
    ''' Excluded from serialization, so it is Nothing after deserialization. EvaluateExpression then
    ''' calls BuildScriptExpressions lazily to get an engine again.
    ''' </summary>
    <NonSerialized()>
    Private m_ScriptExpr As TORTERIO.DynamicCompileAndRun.CompileEngine

    ''' <summary>
    ''' Excluded from serialization, so after loading it stays Nothing until GroupReference is set
    ''' again.
    ''' </summary>
    <NonSerialized()>
    Private m_GroupReference As SerienDruckGruppe

    ''' <summary>
    ''' Cache of compiled engines keyed by the SHA1 hash of the generated source, shared by all
    ''' instances. Elements whose expressions produce identical source therefore use one engine
    ''' object, including its TSData user object.
    ''' </summary>
    <NonSerialized()>
    Private Shared m_CompiledScriptExpression As New Dictionary(Of String, TORTERIO.DynamicCompileAndRun.CompileEngine)

    <ComponentModel.Category("Layout")>
    <ComponentModel.Description("Abstand von links")>
    <ComponentModel.DisplayName("Horizontaler Abstand")>
    Public Overridable Property XPos As Single
        Get
            Return m_XPos
        End Get
        Set(value As Single)
            m_XPos = value
        End Set
    End Property

    <ComponentModel.Category("Layout")>
    <ComponentModel.Description("Abstand von oben")>
    <ComponentModel.DisplayName("Vertikaler Abstand")>
    Public Overridable Property YPos As Single
        Get
            Return m_YPos
        End Get
        Set(value As Single)
            m_YPos = value
        End Set
    End Property

    <ComponentModel.Category("Entwurf")>
    <ComponentModel.Browsable(False)>
    <ComponentModel.Description("Name des Feldes")>
    Public Overridable Property Name As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property
    <ComponentModel.Category("Entwurf")>
    <ComponentModel.Description("Sortierwert des Elements")>
    <ComponentModel.DisplayName("Sortierung")>
    Public Overridable Property NameSort As String
        Get
            ' Returns m_NameSort only when it is non-empty. For example, NameSort "" with Name
            ' "Titel" yields "Titel".
            If m_NameSort <> String.Empty Then Return m_NameSort
            Return m_Name
        End Get
        Set(value As String)
            m_NameSort = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Textausrichtung")>
    <ComponentModel.DisplayName("Textausrichtung")>
    Public Overridable Property TextAlign As TextAlignEnum
        Get
            Return m_TextAlign
        End Get
        Set(value As TextAlignEnum)
            m_TextAlign = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Vertikale Textausrichtung")>
    <ComponentModel.DisplayName("Vertikale Textausrichtung")>
    Public Overridable Property VerticalTextAlign As VerticalTextAlignEnum
        Get
            Return m_VerticalTextAlign
        End Get
        Set(value As VerticalTextAlignEnum)
            m_VerticalTextAlign = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Ausrichtung an das Abhängigkeitsdatenfeld")>
    <ComponentModel.DisplayName("Ausrichtung")>
    Public Overridable Property Alignment As AlignmentEnum
        Get
            Return m_Align
        End Get
        Set(value As AlignmentEnum)
            m_Align = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Absatzskalierung")>
    <ComponentModel.DisplayName("Absatzskalierung")>
    Public Overridable Property ParagraphScale As Double
        Get
            ' Treats 0 as unset. For example, a stored 0 returns 1, while 0.8 returns 0.8.
            If m_ParagraphScale <> 0 Then
                Return m_ParagraphScale
            End If
            Return 1
        End Get
        Set(value As Double)
            m_ParagraphScale = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Formatierung Groß- Kleinbuchstaben")>
    <ComponentModel.DisplayName("GroßKleinschreibung")>
    Public Overridable Property GrossKleinBuchstaben As GrossKleinBuchstaben
        Get
            Return m_GrossKleinBuchstaben
        End Get
        Set(value As GrossKleinBuchstaben)
            m_GrossKleinBuchstaben = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Gibt an ob es sich um einen Text,Bild oder Geometrie handelt.")>
    <ComponentModel.DisplayName("Elementtyp")>
    Public Overridable Property ElementType As SeriesPrintElementTypeEnum
        Get
            Return m_ElementType
        End Get
        Set(value As SeriesPrintElementTypeEnum)
            m_ElementType = value
        End Set
    End Property

    <ComponentModel.Category("Daten")>
    <ComponentModel.Description("Welches Datenfeld soll zum Befüllen verwendet werden")>
    <ComponentModel.DisplayName("Spaltenname")>
    Public Overridable Property Columname As String
        Get
            Return m_ColumnName
        End Get
        Set(value As String)
            m_ColumnName = value
        End Set
    End Property

    <ComponentModel.Category("Daten")>
    <ComponentModel.Description("An welchem Seriendruckelement soll ausgerichtet werden")>
    <ComponentModel.DisplayName("Abhängig von Seriendruckelement")>
    Public Overridable Property DependencyElement As String
        Get
            Return m_DependencyElement
        End Get
        Set(value As String)
            m_DependencyElement = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Die Schriftart des Textes")>
    <ComponentModel.DisplayName("Schriftart")>
    Public Overridable Property Font As Font
        Get
            Return m_Font
        End Get
        Set(value As Font)
            m_Font = value
        End Set
    End Property
    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Die Schriftartendatei des Textes")>
    <ComponentModel.DisplayName("Schriftartendatei")>
    Public Overridable Property FontFile As String
        Get
            Return m_FontFileName
        End Get
        Set(value As String)
            m_FontFileName = value
        End Set
    End Property
    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Breitenfaktor des Textes")>
    <ComponentModel.DisplayName("Schriftart Breitenfaktor")>
    Public Overridable Property FontKerning As Double
        Get
            ' Treats 0 as unset, the same way ParagraphScale does.
            If (m_FontKerning <> 0) Then
                Return m_FontKerning
            End If
            Return 1
        End Get
        Set(value As Double)
            m_FontKerning = value
        End Set
    End Property

    <System.ComponentModel.Editor(GetType(WPFFontEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Die Schriftart des Textes")>
    <ComponentModel.DisplayName("Schriftart WPF")>
    Public Property WPFFontString As String
        Get
            Return m_FontStr
        End Get
        Set(value As String)
            m_FontStr = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Die Vordergrundfarbe für den Text")>
    <ComponentModel.DisplayName("Textfarbe")>
    Public Overridable Property TextColor As Color
        Get
            ' Rebuilds the Color from the stored ARGB integer. A color set by name comes back as
            ' an equivalent ARGB color, not as the named color.
            Return Color.FromArgb(m_TextColor)
        End Get
        Set(value As Color)
            m_TextColor = value.ToArgb
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.Description("Hintergrund für den Text zeichnen")>
    <ComponentModel.DisplayName("Texthintergrund zeichnen")>
    Public Overridable Property DrawTextBackground As Boolean
        Get
            Return m_DrawTextBackground
        End Get
        Set(value As Boolean)
            m_DrawTextBackground = value
        End Set
    End Property

    <ComponentModel.Category("Darstellung")>
    <ComponentModel.DisplayName("Textfarbe Ausdruck")>
    <System.ComponentModel.Editor(GetType(ExtendedEditorUIType), GetType(System.Drawing.Design.UITypeEditor))>
    Public Overridable Property TextColorExpr As String
        Get
            Return m_TextColorExpr
        End Get
        Set(value As String)
            m_TextColorExpr = value
        End Set
    End Property

    <ComponentModel.Category("Daten")>
    <ComponentModel.DisplayName("Standardtext")>
    Public Overridable Property Text As String
        Get
            Return m_Text
        End Get
        Set(value As String)
            m_Text = value
        End Set
    End Property

    <ComponentModel.Category("Daten")>
    <ComponentModel.DisplayName("Standardtext Ausdruck")>
    <System.ComponentModel.Editor(GetType(ExtendedEditorUIType), GetType(System.Drawing.Design.UITypeEditor))>
    Public Overridable Property TextExpr As String
        Get
            Return m_TextExpr
        End Get
        Set(value As String)
            m_TextExpr = value
        End Set
    End Property

    <ComponentModel.Category("Layout")>
    <ComponentModel.Description("Zu welcher Ausrichtungsgruppe gehört dieses Element.")>
    <ComponentModel.DisplayName("Ausrichtungsgruppe")>
    Public Overridable Property Group As String
        Get
            Return m_Gruppe
        End Get
        Set(value As String)
            m_Gruppe = value
        End Set
    End Property

    <ComponentModel.Browsable(False)>
    Public Overridable Property GroupReference As SerienDruckGruppe
        Get
            Return m_GroupReference
        End Get
        Set(value As SerienDruckGruppe)
            m_GroupReference = value
        End Set
    End Property

    <ComponentModel.DisplayName("Sichtbarkeit Datenfeld")>
    <ComponentModel.Category("Sichtbarkeit")>
    <ComponentModel.Description("Sichtbarkeit ist abhängig von Datenfeld.")>
    Public Overridable Property VisibilityDepField As String
        Get
            Return m_VisibilityDependencyDataField
        End Get
        Set(value As String)
            m_VisibilityDependencyDataField = value
        End Set
    End Property
    <ComponentModel.DisplayName("Sichtbarkeit Ausdruck")>
    <ComponentModel.Category("Sichtbarkeit")>
    <ComponentModel.Description("Wenn der Ausdruck zutrifft ist das Feld NICHT! sichtbar.")>
    Public Overridable Property VisibilityDepCondition As String
        Get
            Return m_VisibilityDependencyCondition
        End Get
        Set(value As String)
            m_VisibilityDependencyCondition = value
        End Set
    End Property

    <ComponentModel.DisplayName("Bild")>
    <ComponentModel.Category("Bild")>
    <ComponentModel.Description("Bild das angezeigt werden soll.")>
    Public Overridable Property Image As Image
        Get
            Return m_Image
        End Get
        Set(value As Image)
            m_Image = value
        End Set
    End Property

    <ComponentModel.DisplayName("Spaltenname")>
    <ComponentModel.Category("Bild")>
    <ComponentModel.Description("Abhängig von Spalte.")>
    Public Overridable Property ImgColName As String
        Get
            Return m_ImgColName
        End Get
        Set(value As String)
            m_ImgColName = value
        End Set
    End Property

    <ComponentModel.DisplayName("Spaltenwert")>
    <ComponentModel.Category("Bild")>
    <ComponentModel.Description("Abhängig von Spaltenwert.")>
    Public Overridable Property ImgColCondition As String
        Get
            Return m_ImgColCondition
        End Get
        Set(value As String)
            m_ImgColCondition = value
        End Set
    End Property

    <ComponentModel.DisplayName("Bildgrösse")>
    <ComponentModel.Category("Bild")>
    <ComponentModel.Description("Wenn die Breite und Höhe 0 sind wird das Bild in der ursprünglichen Größe gezeichnet, andernfalls mit der angegebenen.")>
    Public Overridable Property ImgSize As SizeF
        Get
            Return m_ImgSize
        End Get
        Set(value As SizeF)
            m_ImgSize = value
        End Set
    End Property

    <ComponentModel.DisplayName("Maximale Bildgrösse")>
    <ComponentModel.Category("Bild")>
    Public Overridable Property MaxImgSize As SizeF
        Get
            Return m_MaxImgSize
        End Get
        Set(value As SizeF)
            m_MaxImgSize = value
        End Set
    End Property

    <ComponentModel.Category("Bild")>
    <ComponentModel.Description("Bildausdruck welcher beim Druck berechnet wird.")>
    <ComponentModel.DisplayName("Bild Ausdruck")>
    <System.ComponentModel.Editor(GetType(ExtendedEditorUIType), GetType(System.Drawing.Design.UITypeEditor))>
    Public Overridable Property ImageExpr As String
        Get
            Return m_ImageExpr
        End Get
        Set(value As String)
            m_ImageExpr = value
        End Set
    End Property


    <ComponentModel.Category("Geometrie")>
    <ComponentModel.Description("Höhe und Breite des Elements.")>
    <ComponentModel.DisplayName("Grösse")>
    Public Overridable Property RgnSize As SizeF
        Get
            Return m_RgnSize
        End Get
        Set(value As SizeF)
            m_RgnSize = value
        End Set
    End Property

    <ComponentModel.Category("Geometrie")>
    <ComponentModel.Description("Randfarbe der Geometrie.")>
    <ComponentModel.DisplayName("Randfarbe")>
    Public Overridable Property RgnBorderColor As Color
        Get
            Return Color.FromArgb(m_RgnBorderColor)
        End Get
        Set(value As Color)
            m_RgnBorderColor = value.ToArgb
        End Set
    End Property

    <ComponentModel.Category("Geometrie")>
    <ComponentModel.Description("Randbreite der Geometrie.")>
    <ComponentModel.DisplayName("Randbreite")>
    Public Overridable Property RgnBorderWidth As Single
        Get
            Return m_RgnBorderWidth
        End Get
        Set(value As Single)
            m_RgnBorderWidth = value
        End Set
    End Property


    <ComponentModel.Category("Geometrie")>
    <ComponentModel.Description("Füllfarbe der Geometrie.")>
    <ComponentModel.DisplayName("Füllfarbe")>
    Public Overridable Property RgnFillColor As Color
        Get
            Return Color.FromArgb(m_RgnFillColor)
        End Get
        Set(value As Color)
            m_RgnFillColor = value.ToArgb
        End Set
    End Property

    <ComponentModel.Category("Geometrie")>
    <ComponentModel.Description("Füllfarbenausdruck welcher beim Druck berechnet wird.")>
    <ComponentModel.DisplayName("Füllfarbe Ausdruck")>
    <System.ComponentModel.Editor(GetType(ExtendedEditorUIType), GetType(System.Drawing.Design.UITypeEditor))>
    Public Overridable Property RgnFillColorExpr As String
        Get
            Return m_RgnFillColorExpr
        End Get
        Set(value As String)
            m_RgnFillColorExpr = value
        End Set
    End Property

    ''' <summary>
    ''' Sets only the name. Every other field keeps its initializer, and because m_NameSort stays
    ''' Nothing, NameSort returns this name.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        m_Name = Name
    End Sub

    ''' <summary>
    ''' Assembles one VB source text with a function per non-empty expression, each function's body
    ''' being the user's expression text verbatim. It then reuses a cached engine for identical
    ''' source or compiles and caches a new one. If no expression is set, m_ScriptExpr is left
    ''' unchanged.
    ''' </summary>
    Public Sub BuildScriptExpressions()
        Dim spr As String = ""
        ' The expression is inserted as the body of a function returning Integer, so it must
        ' contain its own Return of an ARGB value.
        If Me.m_RgnFillColorExpr <> String.Empty Then
            spr &= "Public Function RgnFillColor() As Integer" & vbNewLine
            spr &= Me.m_RgnFillColorExpr & vbNewLine
            spr &= "End Function" & vbNewLine
        End If
        ' Image expressions are wrapped in a function returning Image. EvaluateExpression casts
        ' the result back with CType.
        If Me.m_ImageExpr <> String.Empty Then
            spr &= "Public Function Image() As Image" & vbNewLine
            spr &= Me.m_ImageExpr & vbNewLine
            spr &= "End Function" & vbNewLine
        End If
        ' The prefix check uses ToLower, so "vb:" and "VB:" both match. Substring(3) strips the
        ' prefix: for example, "VB:Return ""Hallo""" becomes the body Return "Hallo".
        If Me.m_TextExpr <> String.Empty AndAlso Me.m_TextExpr.ToLower.StartsWith("vb:") Then
            spr &= "Public Function Text() As String" & vbNewLine
            spr &= Me.m_TextExpr.Substring(3) & vbNewLine
            spr &= "End Function" & vbNewLine
        End If
        If Me.m_TextColorExpr <> String.Empty Then
            ' The function is declared as Object, and EvaluateExpression converts its result to
            ' Integer with CType.
            spr &= "Public Function TextColor() As Object" & vbNewLine
            spr &= Me.m_TextColorExpr & vbNewLine
            spr &= "End Function" & vbNewLine
        End If
        ' The blocks are appended in a fixed order. The same set of expressions therefore always
        ' yields the same source text and the same hash.
        If spr <> String.Empty Then
            ' The hash of the complete source is the cache key. Changing any expression, even by
            ' whitespace, produces a new key and a new compilation.
            Dim hash As String = TORTERIO.Crypto.SHA1.SHA1Hash(spr)
            ' On a cache hit the stored engine already carries its TSData and ERes user objects.
            ' Returning here avoids adding them a second time.
            If m_CompiledScriptExpression.ContainsKey(hash) Then
                m_ScriptExpr = m_CompiledScriptExpression(hash)
                Return
            End If
            m_ScriptExpr = New TORTERIO.DynamicCompileAndRun.CompileEngine(spr, TORTERIO.DynamicCompileAndRun.LanguageType.VBScript, "", False, True)
            ' "TSData" is the name the scripts use for the row accessor. EvaluateExpression looks
            ' the object up by the same key to hand it the current row.
            m_ScriptExpr.UserObjects.Add("TSData", New SerienDruckScriptExtender)
            m_ScriptExpr.UserObjects.Add("ERes", New EResScriptExtender)
            ' Registers the new engine so that later elements, or rebuilds after deserialization,
            ' with the same source skip compilation.
            m_CompiledScriptExpression.Add(hash, m_ScriptExpr)
        End If
    End Sub

    ''' <summary>
    ''' Evaluates the element's expressions against one data row and writes the results into the
    ''' backing fields. Afterwards RgnFillColor, Image, Text and TextColor report per-row values
    ''' instead of the design-time ones.
    ''' </summary>
    Public Sub EvaluateExpression(ByVal DR As DataRow)
        ' Builds lazily on first use. When no expression is set, m_ScriptExpr stays Nothing, so
        ' this build is attempted again on every call.
        If m_ScriptExpr Is Nothing Then BuildScriptExpressions()
        If m_ScriptExpr IsNot Nothing Then
            ' The engine may be shared through the cache, so the row is set immediately before the
            ' functions run. Each evaluation then reads the row passed to this call.
            CType(m_ScriptExpr.UserObjects("TSData"), SerienDruckScriptExtender).Row = DR
            ' Each condition mirrors the one in BuildScriptExpressions, so RunInstance is only
            ' called for functions that were actually generated.
            If Me.m_RgnFillColorExpr <> String.Empty Then m_RgnFillColor = CInt(m_ScriptExpr.RunInstance("RgnFillColor", Nothing))
            If Me.m_ImageExpr <> String.Empty Then m_Image = CType(m_ScriptExpr.RunInstance("Image", Nothing), Image)
            ' Uses the same case-insensitive "vb:" test as BuildScriptExpressions. Without it, the
            ' "Text" function would be requested even though it was never emitted.
            If Me.m_TextExpr <> String.Empty AndAlso Me.m_TextExpr.ToLower.StartsWith("vb:") Then m_Text = CType(m_ScriptExpr.RunInstance("Text", Nothing), String)
            If Me.m_TextColorExpr <> String.Empty Then
                ' The Object returned by the script is converted with CType to the ARGB integer
                ' that the TextColor getter turns back into a Color.
                m_TextColor = CType(m_ScriptExpr.RunInstance("TextColor", Nothing), Integer)
            End If

        End If
    End Sub
End Class
