''' <summary>
''' During deserialization, resolves the document and element types to those of this assembly by
''' full name, ignoring the recorded assembly name. Other names are passed to Type.GetType.
''' </summary>
Public Class SeriesPrintBinder
    Inherits System.Runtime.Serialization.SerializationBinder
    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As System.Type
        Select Case typeName
            Case GetType(SerienDruckDokument).FullName
                Return GetType(SerienDruckDokument)
            Case GetType(SerienDruckElement).FullName
                Return GetType(SerienDruckElement)
            Case Else
                Return Type.GetType(typeName)
        End Select
    End Function
End Class
