' Describes a print-layout group that owns a target rectangle and moves each generated element
' vertically so that the whole block of lines is centred in that rectangle. Other code must first
' fill the group's two element lists. The rectangle's X, Y, Width and Height are edited through
' the property grid, while the offsets, two scratch values and the element lists are hidden from
' it. GetNewPosition reads the lists and the rectangle, so AffectedElements and ResultElements
' must be set, aligned by index and sorted by YPos before it is called. Inherited element
' properties that do not apply to a group are re-declared only to hide them from the grid.
Imports System.Drawing
Imports System.ComponentModel

''' <summary>
''' Element class for SerienDruck for grouping one or more Elements
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SerienDruckGruppe

    Inherits SerienDruckElement

    ''' <summary>
    ''' Defaults to vertical; GetNewPosition does not consult it and always centres vertically.
    ''' </summary>
    Dim m_Alignment As GroupAlignmentEnum = GroupAlignmentEnum.Vertikal
    ''' <summary>
    ''' XOff, YOff and the two scratch values below are stored per group and hidden from the grid;
    ''' nothing in this class reads them, so their meaning is set by the callers that assign them.
    ''' </summary>
    Dim m_XOff As Single 'Relative Koordinate für Anordnung
    Dim m_YOff As Single 'Relative Koordinate für Anordnung
    Dim m_TmpSng1 As Single 'Temp. Variable für berechnung SingleVariable 1
    Dim m_TmpSng2 As Single 'Temp. Variable für berechnung SingleVariable 2
    ''' <summary>
    ''' Target area of the group, serialized with it; GetNewPosition uses only its Y and Height, as
    ''' the centre line that new elements are aligned to.
    ''' </summary>
    Dim m_Rgn As New RectangleF
    ''' <summary>
    ''' Excluded from serialization, so after a group is deserialized both lists are Nothing and
    ''' GetNewPosition returns an empty point until they are assigned again.
    ''' </summary>
    <NonSerialized()> Dim m_AffectedElements As List(Of SerienDruckElement)
    ''' <summary>
    ''' Index i of this list holds the element generated from AffectedElements(i); GetNewPosition
    ''' relies on that pairing.
    ''' </summary>
    <NonSerialized()> Dim m_ResultElements As List(Of SerienDruckElement)

    Public Sub New(ByVal Name As String)
        MyBase.New(Name)
    End Sub

    ''' <summary>
    ''' Category, Description and DisplayName only control how the property appears in a property
    ''' grid.
    ''' </summary>
    <Category("Layout"), Description("Ausrichtung der Gruppe."), DisplayName("Ausrichtung der Gruppe")> _
    Public Property GroupAlignment() As GroupAlignmentEnum
        Get
            Return m_Alignment
        End Get
        Set(ByVal Value As GroupAlignmentEnum)
            m_Alignment = Value
        End Set
    End Property

    ''' <summary>
    ''' X and Y are the top-left corner of the group rectangle, not the inherited XPos and YPos,
    ''' which are hidden further down.
    ''' </summary>
    <Category("Layout"), Description("Abstand von links"), DisplayName("Horizontaler Abstand")> _
    Public Overridable Property X() As Single
        Get
            Return m_Rgn.X
        End Get
        Set(ByVal Value As Single)
            m_Rgn.X = Value
        End Set
    End Property

    <Category("Layout"), Description("Abstand von oben"), DisplayName("Vertikaler Abstand")> _
    Public Overridable Property Y() As Single
        Get
            Return m_Rgn.Y
        End Get
        Set(ByVal Value As Single)
            m_Rgn.Y = Value
        End Set
    End Property

    <Category("Layout"), DisplayName("Breite")> _
    Public Overridable Property Width() As Single
        Get
            Return m_Rgn.Width
        End Get
        Set(ByVal Value As Single)
            m_Rgn.Width = Value
        End Set
    End Property

    <Category("Layout"), DisplayName("Höhe")> _
    Public Overridable Property Height() As Single
        Get
            Return m_Rgn.Height
        End Get
        Set(ByVal Value As Single)
            m_Rgn.Height = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property XOff() As Single
        Get
            Return m_XOff
        End Get
        Set(ByVal Value As Single)
            m_XOff = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property YOff() As Single
        Get
            Return m_YOff
        End Get
        Set(ByVal Value As Single)
            m_YOff = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property TmpSng1() As Single
        Get
            Return m_TmpSng1
        End Get
        Set(ByVal Value As Single)
            m_TmpSng1 = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Property TmpSng2() As Single
        Get
            Return m_TmpSng2
        End Get
        Set(ByVal Value As Single)
            m_TmpSng2 = Value
        End Set
    End Property

    ''' <summary>Liste der neu erzeugten Elemente.</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Property ResultElements() As List(Of SerienDruckElement)
        Get
            Return m_ResultElements
        End Get
        Set(ByVal value As List(Of SerienDruckElement))
            m_ResultElements = value
        End Set
    End Property

    ''' <summary>Liste der Ursprungselemente, welche zur erzeugung der neuen Elemente benutzt wurden.</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Browsable(False)> _
    Public Property AffectedElements() As List(Of SerienDruckElement)
        Get
            Return m_AffectedElements
        End Get
        Set(ByVal value As List(Of SerienDruckElement))
            m_AffectedElements = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the new position of a generated element. X stays at the element's own XPos, and Y is
    ''' its original slot shifted so the middle of the whole group block lands on the middle of
    ''' m_Rgn. The result is an empty PointF (0,0) when either list is Nothing or empty, when Elem
    ''' is not in ResultElements, or when any step throws, because the function then ends without a
    ''' Return.
    ''' </summary>
    Public Function GetNewPosition(ByVal Elem As SerienDruckElement, ByVal g As System.Drawing.Graphics, ByVal ScaleX As Single, ByVal ScaleY As Single) As PointF
        Try
            If m_AffectedElements IsNot Nothing AndAlso m_AffectedElements.Count > 0 Then
                If m_ResultElements IsNot Nothing AndAlso m_ResultElements.Count > 0 Then
                    Dim Index As Integer = -1
                    ' The loop finds the position by reference identity; that same index then
                    ' selects the source element in AffectedElements.
                    If m_ResultElements.Contains(Elem) Then
                        For i As Integer = 0 To m_ResultElements.Count - 1
                            If Object.ReferenceEquals(Elem, m_ResultElements(i)) Then
                                Index = i
                                Exit For
                            End If
                        Next
                        ' Line height in Elem's own font, measured on a sample string; half of it
                        ' is subtracted later so that Elem's middle, not its top, sits on the
                        ' centre line.
                        Dim s As SizeF = SerienDruckDokument.MeasureString("Zg", g, Elem.Font)
                        Dim p As New PointF(m_AffectedElements(Index).XPos, _
                                            m_AffectedElements(Index).YPos)
                        Dim OldGroupHeight As Single 'Height from first to last affected element
                        ' The old block runs from the first affected element's top to the bottom
                        ' of the last line: last YPos minus first YPos plus one line of the last
                        ' result element's font, scaled by ScaleY. With a single element it is
                        ' just one line height.
                        If m_ResultElements.Count > 1 Then
                            ' The last affected element is taken at ResultElements.Count - 1, so
                            ' AffectedElements must be at least as long as ResultElements and
                            ' aligned with it.
                            OldGroupHeight = m_AffectedElements(m_ResultElements.Count - 1).YPos - m_AffectedElements(0).YPos 'm_Affected sind soriert
                            Dim ls As SizeF = SerienDruckDokument.MeasureString("Zg", g, m_ResultElements(m_ResultElements.Count - 1).Font)
                            OldGroupHeight += ls.Height * ScaleY
                        Else
                            Dim ls As SizeF = SerienDruckDokument.MeasureString("Zg", g, m_ResultElements(0).Font)
                            OldGroupHeight = ls.Height * ScaleY
                        End If
                        ' Example: affected YPos 10 and 30, last font 12 high, ScaleY 1: the
                        ' height is 20 + 12 = 32 and OldMiddle is 10 + 16 = 26. With m_Rgn.Y 50
                        ' and Height 40, NewMiddle is 70.
                        Dim OldMiddle As Single = m_AffectedElements(0).YPos + OldGroupHeight / 2
                        Dim NewMiddle As Single = m_Rgn.Y + m_Rgn.Height / 2

                        Dim NewY As Single = m_AffectedElements(0).YPos + (NewMiddle - OldMiddle) - (s.Height * ScaleY) / 2
                        ' The returned Y is the element's slot moved by NewY less the first
                        ' YPos; for the first element that is 10 + 56 - 10 = 56.
                        Return New PointF(Elem.XPos, p.Y + NewY - m_AffectedElements(0).YPos)
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

#Region "Not useable by group"
    ''' <summary>
    ''' The overrides below only forward to the base class; Browsable(False) hides these inherited
    ''' element settings from the property grid for a group without changing how they are stored.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Group() As String
        Get
            Return MyBase.Group
        End Get
        Set(ByVal Value As String)
            MyBase.Group = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property XPos() As Single
        Get
            Return MyBase.XPos
        End Get
        Set(ByVal Value As Single)
            MyBase.XPos = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property YPos() As Single
        Get
            Return MyBase.YPos
        End Get
        Set(ByVal Value As Single)
            MyBase.YPos = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property Alignment() As AlignmentEnum
        Get
            Return MyBase.Alignment
        End Get
        Set(ByVal Value As AlignmentEnum)
            MyBase.Alignment = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property Columname() As String
        Get
            Return MyBase.Columname
        End Get
        Set(ByVal Value As String)
            MyBase.Columname = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property DependencyElement() As String
        Get
            Return MyBase.DependencyElement
        End Get
        Set(ByVal Value As String)
            MyBase.DependencyElement = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property ElementType() As SeriesPrintElementTypeEnum
        Get
            Return MyBase.ElementType
        End Get
        Set(ByVal Value As SeriesPrintElementTypeEnum)
            MyBase.ElementType = Value
        End Set
    End Property

    ''' <summary>
    ''' Code can still read this; GetNewPosition measures with the fonts of the result elements, not
    ''' with this one.
    ''' </summary>
    <Browsable(False)> _
    Public Overrides Property Font() As Font
        Get
            Return MyBase.Font
        End Get
        Set(ByVal Value As Font)
            MyBase.Font = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property Image() As Image
        Get
            Return MyBase.Image
        End Get
        Set(ByVal Value As Image)
            MyBase.Image = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property ImageExpr() As String
        Get
            Return MyBase.ImageExpr
        End Get
        Set(ByVal Value As String)
            MyBase.ImageExpr = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property ImgColCondition() As String
        Get
            Return MyBase.ImgColCondition
        End Get
        Set(ByVal Value As String)
            MyBase.ImgColCondition = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property ImgColName() As String
        Get
            Return MyBase.ImgColName
        End Get
        Set(ByVal Value As String)
            MyBase.ImgColName = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property ImgSize() As System.Drawing.SizeF
        Get
            Return MyBase.ImgSize
        End Get
        Set(ByVal Value As System.Drawing.SizeF)
            MyBase.ImgSize = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property RgnBorderColor() As System.Drawing.Color
        Get
            Return MyBase.RgnBorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.RgnBorderColor = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property RgnBorderWidth() As Single
        Get
            Return MyBase.RgnBorderWidth
        End Get
        Set(ByVal Value As Single)
            MyBase.RgnBorderWidth = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property RgnFillColor() As System.Drawing.Color
        Get
            Return MyBase.RgnFillColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.RgnFillColor = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property RgnFillColorExpr() As String
        Get
            Return MyBase.RgnFillColorExpr
        End Get
        Set(ByVal Value As String)
            MyBase.RgnFillColorExpr = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property RgnSize() As System.Drawing.SizeF
        Get
            Return MyBase.RgnSize
        End Get
        Set(ByVal Value As System.Drawing.SizeF)
            MyBase.RgnSize = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property TextAlign() As TextAlignEnum
        Get
            Return MyBase.TextAlign
        End Get
        Set(ByVal Value As TextAlignEnum)
            MyBase.TextAlign = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property TextColor() As System.Drawing.Color
        Get
            Return MyBase.TextColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            MyBase.TextColor = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property VisibilityDepCondition() As String
        Get
            Return MyBase.VisibilityDepCondition
        End Get
        Set(ByVal Value As String)
            MyBase.VisibilityDepCondition = Value
        End Set
    End Property

    <Browsable(False)> _
    Public Overrides Property VisibilityDepField() As String
        Get
            Return MyBase.VisibilityDepField
        End Get
        Set(ByVal Value As String)
            MyBase.VisibilityDepField = Value
        End Set
    End Property

#End Region

End Class
