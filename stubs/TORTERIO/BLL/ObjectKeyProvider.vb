' Stand-in for the host's key provider: the ids of the open drawing's rooms and of the selection.
Imports TORTERIO.TORTERIOGraphObjects
Imports TORTERIO.XMLStructure.XMLDocument

Namespace TORTERIO.BLL.Common
    Public Class ObjectKeyProvider
        Private Shared Function RoomPrefixes(len As Integer, Optional doc As XMLDoc = Nothing) As String()
            doc = If(doc, XMLDoc.CurrentXMLDoc)
            If doc Is Nothing Then Return {}
            Return doc.Rooms.Select(Function(r) Left(r.RKVId, len)).Distinct(StringComparer.OrdinalIgnoreCase).ToArray()
        End Function

        ''' <summary>'a','b' (quotes in the ids doubled); "" for no ids.</summary>
        Private Shared Function SQLIn(ids As IEnumerable(Of String)) As String
            Return String.Join(",", ids.Select(Function(s) "'" & s.Replace("'", "''") & "'"))
        End Function

        Public Shared Function GetObjIds_FromROOMs_Arr() As String()
            Return RoomPrefixes(10)
        End Function

        Public Shared Function GetObjIds_FromROOMs_SQLIn() As String
            Return SQLIn(RoomPrefixes(10))
        End Function

        Public Shared Function GetFloorIds_FromROOMs_Arr(Optional doc As XMLDoc = Nothing) As String()
            Return RoomPrefixes(14, doc)
        End Function

        Public Shared Function GetFloorIds_FromROOMs_SQLIn() As String
            Return SQLIn(RoomPrefixes(14))
        End Function

        ''' <summary>The RKV ids of the selected elements of the trade ("*" all, "NETTOFLAECHE" rooms,
        ''' or a GEWERK_ID number) as an IN list.</summary>
        Public Shared Function GetRKVIds_FromCurrentSel_SQLIn(gewerk As String) As String
            Dim doc As XMLDoc = XMLDoc.CurrentXMLDoc
            If doc Is Nothing Then Return ""
            Return SQLIn(doc.GraphDoc.SelectedObjects.OfType(Of ISHGBase)().
                Where(Function(o) gewerk = "*" OrElse gewerk = CStr(o.GewerkID) OrElse (gewerk = "NETTOFLAECHE" AndAlso o.GewerkID = 49)).
                Select(Function(o) o.RKVId).Distinct())
        End Function
    End Class
End Namespace
