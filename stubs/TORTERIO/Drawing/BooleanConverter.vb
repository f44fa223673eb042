' Stand-in for the host's TypeConverters.BooleanConverter: Boolean shown as "Ja"/"Nein".
Namespace TORTERIO.TypeConverters
    Public Class BooleanConverter
        Inherits System.ComponentModel.BooleanConverter

        Public Overrides Function ConvertTo(context As ComponentModel.ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object, destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is Boolean Then Return If(CBool(value), "Ja", "Nein")
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Public Overrides Function ConvertFrom(context As ComponentModel.ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
            If TypeOf value Is String Then
                Select Case CStr(value).Trim().ToLower()
                    Case "ja"
                        Return True
                    Case "nein"
                        Return False
                End Select
            End If
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class
End Namespace
