' Stand-in for the host's search framework and its room search ("Raumsuche" over QRR_RAUM).
Imports System.Data.Common
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure

Namespace TORTERIO.Search
    Public Interface ISearchParameter
        ReadOnly Property Name As String
        Property Value As String
    End Interface

    Public Class SearchParameter : Implements ISearchParameter
        Public ReadOnly Property Name As String Implements ISearchParameter.Name
        Public Property Value As String Implements ISearchParameter.Value
        Public ReadOnly Property ValueType As Type

        Public Sub New(name As String, value As String, valueType As Type)
            Me.Name = name
            Me.Value = value
            Me.ValueType = valueType
        End Sub
    End Class

    Public Interface ISearchResult
        ReadOnly Property Data As Object
    End Interface

    Public Interface ISearchResultList
        ReadOnly Property Count As Integer
        ReadOnly Property Result(index As Integer) As ISearchResult
    End Interface

    Public Interface ISearchProvider
        ReadOnly Property DisplayName As String
        ReadOnly Property Parameters As IList(Of ISearchParameter)
        Function Search(parameters As List(Of ISearchParameter)) As ISearchResultList
    End Interface

    ''' <summary>A search result per DataRow of the result table.</summary>
    Public Class DataRowResultList : Implements ISearchResultList
        Private ReadOnly m_Table As DataTable

        Public Sub New(table As DataTable)
            m_Table = table
        End Sub

        Public ReadOnly Property Count As Integer Implements ISearchResultList.Count
            Get
                Return m_Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Result(index As Integer) As ISearchResult Implements ISearchResultList.Result
            Get
                Return New RowResult With {.Row = m_Table.Rows(index)}
            End Get
        End Property

        Private Class RowResult : Implements ISearchResult
            Public Row As DataRow
            Public ReadOnly Property Data As Object Implements ISearchResult.Data
                Get
                    Return Row
                End Get
            End Property
        End Class
    End Class

    ''' <summary>Room search: each non-empty parameter must match its column (LIKE, contains); the
    ''' data source is XMLProject.ActiveProject.GetDataSource("Search").</summary>
    Public Class RoomSearchProvider : Implements ISearchProvider
        Private Shared ReadOnly Columns As String() = {"TUERSNR", "RAUMBUCHNUMMER", "RKV_ID", "NUTZUNG", "liegbez"}
        Public ReadOnly Property Parameters As IList(Of ISearchParameter) = New List(Of ISearchParameter) From {
            New SearchParameter("Türschildnummer", "", GetType(String)), New SearchParameter("Raumbuchnummer", "", GetType(String)),
            New SearchParameter("Raum-ID", "", GetType(String)), New SearchParameter("Nutzung", "", GetType(String)),
            New SearchParameter("Liegenschaft", "", GetType(String))} Implements ISearchProvider.Parameters

        Public ReadOnly Property DisplayName As String = "Raumsuche" Implements ISearchProvider.DisplayName

        Public Function Search(values As List(Of ISearchParameter)) As ISearchResultList Implements ISearchProvider.Search
            Dim ds As TORTERIODataSource = XMLProject.ActiveProject.GetDataSource("Search")
            Dim sql As String = "select RKV_ID, TUERSNR, RAUMBUCHNUMMER, NUTZUNG, liegbez from QRR_RAUM where 1=1"
            Dim ps As New List(Of DbParameter)
            For Each v As ISearchParameter In values
                Dim i As Integer = Parameters.ToList().FindIndex(Function(p) p.Name = v.Name)
                If i >= 0 AndAlso v.Value <> "" Then
                    sql &= " and " & Columns(i) & " like @p" & i
                    ps.Add(ds.GetNewParameter("@p" & i, "%" & v.Value & "%"))
                End If
            Next
            Try
                Return New DataRowResultList(ds.RunQuery(sql & " order by RKV_ID", ps.ToArray()))
            Finally
                ds.CloseConnection()
            End Try
        End Function
    End Class
End Namespace
