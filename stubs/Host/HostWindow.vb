' Stand-in for the host application's main window: it sets up the plug-in manager, the project and
' the open drawing, lists the drawing's rooms (a selection there is the drawing's selection) and
' docks the plug-in it loads from GarlaRen.dll by reflection.
Imports System.IO
Imports System.Reflection
Imports TORTERIO.PlugInLib
Imports TORTERIO.TORTERIOCollections
Imports TORTERIO.XMLStructure
Imports TORTERIO.XMLStructure.XMLDocument

Public Class HostWindow : Inherits Form
    Public ReadOnly lstRooms As New ListBox With {.Dock = DockStyle.Left, .Width = 320, .SelectionMode = SelectionMode.MultiExtended}
    Public ReadOnly panPlugIn As New Panel With {.Dock = DockStyle.Fill}
    Public ReadOnly menu As New MenuStrip
    Public ReadOnly lblStatus As New ToolStripStatusLabel
    Public ReadOnly Property PlugIn As AbstractPlugInUC
    Private m_Listing As Boolean

    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New HostWindow)
    End Sub

    Public Sub New()
        Text = "TORTERIO (Host-Stand-in)"
        Size = New Size(1400, 900)
        Dim status As New StatusStrip
        status.Items.Add(lblStatus)
        Controls.AddRange({panPlugIn, lstRooms, menu, status})
        MainMenuStrip = menu
        Dim ds As TORTERIODataSource = XMLProject.ActiveProject.GetDataSource("RKVView")
        XMLDoc.CurrentXMLDoc = XMLDoc.Open(ds)
        ShowRooms()
        AddHandler PlugInManager.Instance.InformationPublished, AddressOf Published
        AddHandler PlugInManager.HelpRequested, AddressOf HelpRequested
        AddHandler lstRooms.SelectedIndexChanged, AddressOf RoomsSelected
        Dim asm As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GarlaRen.dll"))
        Dim t As Type = asm.GetTypes().First(Function(x) GetType(AbstractPlugInUC).IsAssignableFrom(x) AndAlso
                                                 x.GetCustomAttributes(GetType(PlugInInfoAttribute), False).Length > 0)
        _PlugIn = CType(Activator.CreateInstance(t), AbstractPlugInUC)
        PlugIn.ContainerForm = Me
        PlugIn.ContainerFormMenu = menu
        PlugIn.Dock = DockStyle.Fill
        panPlugIn.Controls.Add(PlugIn)
    End Sub

    Private Sub Published(target As String, topic As String, key As String, data As Dictionary(Of String, TORTERIO.PropertyValue))
        ShowRooms()
    End Sub

    Private Sub HelpRequested(owner As Control, url As String)
        lblStatus.Text = "Hilfe: " & url
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        RemoveHandler PlugInManager.Instance.InformationPublished, AddressOf Published
        RemoveHandler PlugInManager.HelpRequested, AddressOf HelpRequested
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        PlugIn.XMLDocChanged(XMLDoc.CurrentXMLDoc)
    End Sub

    ''' <summary>Lists each room of the drawing with the values published for it.</summary>
    Private Sub ShowRooms()
        Dim sel = lstRooms.SelectedIndices.Cast(Of Integer).ToList()
        m_Listing = True
        lstRooms.BeginUpdate()
        lstRooms.Items.Clear()
        For Each r In XMLDoc.CurrentXMLDoc.Rooms
            Dim data As Dictionary(Of String, TORTERIO.PropertyValue) = Nothing
            Dim txt As String = r.RKVId
            If PlugInManager.Instance.PublishedData.TryGetValue(r.RKVId, data) Then
                txt &= "  " & String.Join(" | ", data.Values.Where(Function(v) v.Value <> "").Select(Function(v) v.Name & "=" & v.Value))
            End If
            lstRooms.Items.Add(txt)
        Next
        For Each i In sel
            lstRooms.SetSelected(i, True)
        Next
        lstRooms.EndUpdate()
        m_Listing = False
    End Sub

    Private Sub RoomsSelected(sender As Object, e As EventArgs)
        If m_Listing Then Return
        Dim sel As New TORTERIOHashArrayList
        For Each i As Integer In lstRooms.SelectedIndices
            sel.Add(XMLDoc.CurrentXMLDoc.Rooms(i))
        Next
        XMLDoc.CurrentXMLDoc.GraphDoc.SelectedObjects = sel
        PlugIn.SelectedGraphElementsChanged(sel)
    End Sub
End Class
