' Stand-in for the host's plug-in manager: paths, data providers, search providers, published
' element data, help, and the drawing view (a picture of the open drawing's rooms).
Imports System.IO
Imports TORTERIO.Search
Imports TORTERIO.XMLStructure
Imports TORTERIO.XMLStructure.XMLDocument

Namespace TORTERIO.PlugInLib
    Public Class PlugInManager
        Public Shared ReadOnly Property Instance As New PlugInManager

        Public Shared ReadOnly Property AppDataPath As String
            Get
                Return HostSettings.Get("AppDataPath", Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TORTERIO"))
            End Get
        End Property

        Public Shared ReadOnly Property AppDataTemplatePath As String
            Get
                Return HostSettings.Get("AppDataTemplatePath", Path.Combine(AppDataPath, "Templates"))
            End Get
        End Property

        Public Shared ReadOnly Property ReportsPath As String
            Get
                Return HostSettings.Get("ReportsPath", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Reports"))
            End Get
        End Property

        ''' <summary>The last help address asked for with ShowHelp (no help viewer is shown).</summary>
        Public Shared Property LastHelpTopic As String
        Public Shared Event HelpRequested(owner As Control, url As String)

        Public Shared Sub ShowHelp(owner As Control, url As String)
            LastHelpTopic = url
            RaiseEvent HelpRequested(owner, url)
        End Sub

        Public ReadOnly Property ElementsDataProviders As New Dictionary(Of String, IElementsDataProvider)
        Public ReadOnly Property SearchProviders As New Dictionary(Of String, ISearchProvider) From {{"Raumsuche", New RoomSearchProvider}}

        ''' <summary>The property values published per element key (room id), latest per key.</summary>
        Public ReadOnly Property PublishedData As New Dictionary(Of String, Dictionary(Of String, PropertyValue))(StringComparer.OrdinalIgnoreCase)
        Public Event InformationPublished(target As String, topic As String, key As String, data As Dictionary(Of String, PropertyValue))

        Public Sub PublishInformation(target As String, topic As String, key As String, data As Dictionary(Of String, PropertyValue))
            If key IsNot Nothing AndAlso data IsNot Nothing Then PublishedData(key) = data
            RaiseEvent InformationPublished(target, topic, key, data)
        End Sub

#Region "Drawing view"
        ''' <summary>The RKV id of the element the view is zoomed on.</summary>
        Public Property ZoomedElement As String
        Private m_View As Bitmap

        Public Sub ZoomOnElement(layer As Object, rkvId As String, element As Object, doc As Object)
            ZoomedElement = rkvId
            m_View = Nothing
        End Sub

        Public Sub UpdateView()
            m_View = RenderView()
        End Sub

        Public Sub RefreshDWFView()
            UpdateView()
        End Sub

        Public Function GetBitmap() As Image
            If m_View Is Nothing Then UpdateView()
            Return New Bitmap(m_View)
        End Function

        ''' <summary>Draws the rooms of the zoomed room's floor (all rooms when none is zoomed) as
        ''' labelled boxes in a grid; the zoomed room is filled.</summary>
        Private Function RenderView() As Bitmap
            Dim bmp As New Bitmap(400, 300)
            Dim rooms As New List(Of String)
            Dim doc As XMLDoc = XMLDoc.CurrentXMLDoc
            If doc IsNot Nothing Then
                For Each r In doc.Rooms
                    If ZoomedElement = "" OrElse Left(r.RKVId, 14) = Left(ZoomedElement, 14) Then rooms.Add(r.RKVId)
                Next
            End If
            Using g As Graphics = Graphics.FromImage(bmp), f As New Font("Arial", 8)
                g.Clear(Color.White)
                Dim cols As Integer = Math.Max(1, CInt(Math.Ceiling(Math.Sqrt(rooms.Count))))
                Dim rows As Integer = Math.Max(1, CInt(Math.Ceiling(rooms.Count / cols)))
                Dim w As Single = (bmp.Width - 10) / cols, h As Single = (bmp.Height - 10) / rows
                For i As Integer = 0 To rooms.Count - 1
                    Dim rc As New RectangleF(5 + (i Mod cols) * w, 5 + (i \ cols) * h, w - 4, h - 4)
                    Dim zoomed As Boolean = String.Equals(rooms(i), ZoomedElement, StringComparison.OrdinalIgnoreCase)
                    If zoomed Then g.FillRectangle(Brushes.Orange, rc)
                    g.DrawRectangle(If(zoomed, Pens.Red, Pens.Black), rc.X, rc.Y, rc.Width, rc.Height)
                    g.DrawString(rooms(i), f, Brushes.Black, rc, New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                Next
            End Using
            Return bmp
        End Function
#End Region
    End Class
End Namespace
