' Supplies extra room designation data to the plug-in system as an element data provider. Both
' document-based entry points take the floor ids of the rooms in the document and check read
' permission on the Tuerschilder policy for each floor. For each permitted floor they load the
' designation rows of all its room areas, with their colour name, and hand them to
' PublishData(IList). That overload publishes three properties per room area to the plug-in
' manager and then sends one notification so that colouring is refreshed. The plug-in manager and
' the data source come only from the two-argument constructor.
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure
Imports TORTERIO.XMLStructure.XMLDocument
Imports TORTERIO.BLL.RightsHandler.Security
Imports TORTERIO.BLL.Common
Imports System.Data

Namespace Tuerschildmanagement


    Public Class RBezDataProvider
        Implements IElementsDataProvider

        Private m_PManager As PlugInManager
        Private m_ds As TORTERIO.XMLStructure.TORTERIODataSource

        ''' <summary>
        ''' Leaves the plug-in manager and data source Nothing; publishing through an instance made
        ''' this way throws, which the document overloads catch and log.
        ''' </summary>
        Public Sub New()

        End Sub
        Public Sub New(ByVal PManager As PlugInManager, ByVal ds As TORTERIODataSource)
            m_PManager = PManager
            m_ds = ds
        End Sub

        Public ReadOnly Property Name As String Implements IElementsDataProvider.Name
            Get
                Return "RBezData"
            End Get
        End Property

        Public ReadOnly Property ProvidedName As String Implements IElementsDataProvider.ProvidedName
            Get
                Return "Tuerschilder"
            End Get
        End Property

        Public ReadOnly Property ProvidedName2 As String Implements IElementsDataProvider.ProvidedName2
            Get
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property ProvidedName3 As String Implements IElementsDataProvider.ProvidedName3
            Get
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Returns 0 in every case, since no Return sets a value. An error on any floor is logged
        ''' and ends the whole loop, so later floors are not published.
        ''' </summary>
        Public Function PublishAll(ByVal Doc As XMLDoc) As Integer Implements IElementsDataProvider.PublishAll
            Try
                Dim strIds() As String = ObjectKeyProvider.GetFloorIds_FromROOMs_Arr(Doc)
                If strIds Is Nothing = False Then
                    For Each strIDRKV As String In strIds
                        ' Floors without read permission are skipped without any message.
                        If DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend("Tuerschilder", strIDRKV).AllowRead Then
                            Dim qu As String = "SELECT bez.*,lu.NAME as COLOR_NAME FROM T_FM_RAUM_BEZ as bez" + vbNewLine
                            qu &= "LEFT JOIN T_FM_LOOKUP as lu on bez.COLOR_ID=lu.ID" & vbNewLine
                            ' Room-area ids whose first 14 characters equal the floor id belong to
                            ' that floor, and quotes in the id are doubled for the SQL literal.
                            ' The LEFT JOIN keeps rooms without a colour, which then get an empty
                            ' COLOR_NAME.
                            qu &= "WHERE Left(RKV_Id,14)='" & If(strIDRKV, String.Empty).Replace("'", "''") & "'"


                            Dim tab As DataTable = m_ds.RunQuery(qu)

                            If tab Is Nothing = False AndAlso tab.Rows.Count > 0 Then
                                ' Select with no filter returns every row of the table as an
                                ' array, which is then published.
                                PublishData(tab.Select)
                            End If
                        End If


                    Next
                End If
            Catch ex As Exception
                TORTERIO.LogHandler.LogError(GetType(RBezDataProvider), "Fehler beim Veröffentlichen der Raumbezeichnungen", ex)
            End Try
        End Function

        ''' <summary>
        ''' Runs the same query and publishing as PublishAll for the floors of the given document,
        ''' and also always returns 0.
        ''' </summary>
        Public Function PublishData(ByVal Doc As XMLDoc) As Integer Implements IElementsDataProvider.PublishData
            Try
                Dim strIds() As String = ObjectKeyProvider.GetFloorIds_FromROOMs_Arr(Doc)
                If strIds Is Nothing = False Then
                    For Each strIDRKV As String In strIds
                        If DRARALIOSecurityProvider.GetInheritedSecPolicyProjectDependend("Tuerschilder", strIDRKV).AllowRead Then
                            Dim tab As DataTable = m_ds.RunQuery("SELECT bez.*,lu.NAME as COLOR_NAME FROM T_FM_RAUM_BEZ as bez LEFT JOIN T_FM_LOOKUP as lu on bez.COLOR_ID=lu.ID WHERE Left(RKV_Id,14)='" & If(strIDRKV, String.Empty).Replace("'", "''") & "'")

                            If tab Is Nothing = False AndAlso tab.Rows.Count > 0 Then
                                PublishData(tab.Select)
                            End If
                        End If


                    Next
                End If
            Catch ex As Exception
                TORTERIO.LogHandler.LogError(GetType(RBezDataProvider), "Fehler beim Veröffentlichen der Raumbezeichnungen", ex)
            End Try
        End Function

        ''' <summary>
        ''' Returns 0; an empty list publishes nothing and sends no refresh notification. Each item
        ''' must be a DataRow with RKV_ID, BEZ, BEZ2 and COLOR_NAME columns, otherwise the cast or
        ''' lookup throws, which is caught only when this is called through the document overloads.
        ''' </summary>
        Public Function PublishData(data As IList) As Integer Implements IElementsDataProvider.PublishData
            Dim strRKVID As String = String.Empty
            Dim row As DataRow

            If data.Count > 0 Then
                For Each row In data

                    'Make a dictionary of the desired attributes of the room area, to be used by kommunikation #

                    strRKVID = CStr(row.Item("RKV_ID"))  'be aware of the case

                    ' Keyed by property name; the three names differ, so Add never meets a
                    ' duplicate within one row. DBNull columns become empty text through ToString.
                    Dim dict As New Generic.Dictionary(Of String, TORTERIO.PropertyValue)
                    Dim pVal As TORTERIO.PropertyValue


                    pVal = New TORTERIO.PropertyValue("TU_RBEZ", row.Item("BEZ").ToString, "Raumbezichnung", "Erweiterte Raumbezeichnungen", "", GetType(String).FullName)
                    dict.Add(pVal.Name, pVal)

                    pVal = New TORTERIO.PropertyValue("TU_RBEZ2", row.Item("BEZ2").ToString, "Raumbezichnung 2", "Erweiterte Raumbezeichnungen", "", GetType(String).FullName)
                    dict.Add(pVal.Name, pVal)

                    pVal = New TORTERIO.PropertyValue("TU_RCOLOR", row.Item("COLOR_NAME").ToString, "Raumfarbe", "Erweiterte Raumbezeichnungen", "", GetType(String).FullName)
                    dict.Add(pVal.Name, pVal)

                    ' Published once per row under the room-area id, so several rows with the same
                    ' id are published several times.
                    m_PManager.PublishInformation("GarlaRen.DRARALIODataCollector", "RBez", strRKVID, dict)
                Next
                'Raise KOStmanChanged event so the color managers will update their colors
                m_PManager.PublishInformation("Eigenschaftenfärbung", "KOSTMan", Nothing, Nothing)
            End If
        End Function

        Public Function QueryData(ByVal Doc As XMLDoc) As Object Implements IElementsDataProvider.QueryData
            Return Nothing
        End Function

        ''' <summary>
        ''' The IList overload is reached here only through the document overloads, which call it
        ''' directly.
        ''' </summary>
        Public ReadOnly Property SupportsPublishDataByData As Boolean Implements IElementsDataProvider.SupportsPublishDataByData
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property SupportsPublishDataByDoc As Boolean Implements IElementsDataProvider.SupportsPublishDataByDoc
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property SupportsPublishAll As Boolean Implements TORTERIO.XMLStructure.IElementsDataProvider.SupportsPublishAll
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsQuery As Boolean Implements IElementsDataProvider.SupportsQuery
            Get
                Return False
            End Get
        End Property


    End Class
End Namespace
