' Stand-in for the host's project, its data-provider interface and the drawing open in the host
' (the rooms of the configured floors, read from T_ITEMS_AREA).
Imports System.Data.Common
Imports TORTERIO.TORTERIOCollections
Imports TORTERIO.TORTERIOGraphObjects
Imports TORTERIO.XMLStructure.XMLDocument

Namespace TORTERIO.XMLStructure
    Public Class XMLProject
        Public Shared Property ActiveProject As New XMLProject

        ''' <summary>A data source on the connection string of setting "Connection.&lt;name&gt;" (default:
        ''' setting "Connection").</summary>
        Public Function GetDataSource(name As String) As TORTERIODataSource
            Return New TORTERIODataSource(HostSettings.Get("Connection." & name, HostSettings.Get("Connection")))
        End Function
    End Class

    Public Interface IElementsDataProvider
        ReadOnly Property Name As String
        ReadOnly Property ProvidedName As String
        ReadOnly Property ProvidedName2 As String
        ReadOnly Property ProvidedName3 As String
        Function PublishAll(Doc As XMLDoc) As Integer
        Function PublishData(Doc As XMLDoc) As Integer
        Function PublishData(data As IList) As Integer
        Function QueryData(Doc As XMLDoc) As Object
        ReadOnly Property SupportsPublishDataByData As Boolean
        ReadOnly Property SupportsPublishDataByDoc As Boolean
        ReadOnly Property SupportsPublishAll As Boolean
        ReadOnly Property SupportsQuery As Boolean
    End Interface
End Namespace

Namespace TORTERIO.XMLStructure.XMLDocument
    ''' <summary>The drawing open in the host: its floors and their current rooms (GEWERK_ID 49).</summary>
    Public Class XMLDoc
        Public Shared Property CurrentXMLDoc As XMLDoc
        Public ReadOnly Property GraphDoc As New GraphDocument
        Public ReadOnly Property FloorIds As String()
        Public ReadOnly Property Rooms As New List(Of ISHGBase)

        ''' <summary>Reads the rooms of the given floors (default: setting "Floors", ';'-separated).</summary>
        Public Shared Function Open(ds As TORTERIODataSource, Optional floorIds As String() = Nothing) As XMLDoc
            If floorIds Is Nothing Then floorIds = HostSettings.Get("Floors").Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim doc As New XMLDoc(floorIds)
            If floorIds.Length = 0 Then Return doc
            Dim ps As DbParameter() = floorIds.Select(Function(f, i) ds.GetNewParameter("@f" & i, f)).ToArray()
            Dim sql As String = "select rkv_id from T_ITEMS_AREA where gewerk_id = 49 and end_date is null and left(rkv_id, 14) in (" &
                String.Join(",", floorIds.Select(Function(f, i) "@f" & i)) & ") order by rkv_id"
            For Each r As DataRow In ds.RunQuery(sql, ps).Rows
                doc.Rooms.Add(New ISHGBase With {.GewerkID = 49, .RKVId = CStr(r(0))})
            Next
            Return doc
        End Function

        Private Sub New(floorIds As String())
            Me.FloorIds = floorIds
        End Sub
    End Class

    Public Class GraphDocument
        ''' <summary>The elements selected in the host window.</summary>
        Public Property SelectedObjects As New TORTERIOHashArrayList
    End Class
End Namespace
