' Stand-in for the host application's settings: one XML file (host.settings.xml beside the
' assembly, or the file named by the environment variable TORTERIO_SETTINGS) with entries
' <add key="..." value="..."/>. Keys: Connection.<data source name>, AppDataPath,
' AppDataTemplatePath, ReportsPath, Floors (';'-separated floor ids of the open drawing),
' User.ID, User.Name, and the rights (see BLL.DRARALIO.DRARALIOSecurityProvider).
Imports System.Xml

Namespace TORTERIO
    Public Class HostSettings
        Private Shared m_Values As Dictionary(Of String, String)

        Public Shared ReadOnly Property FileName As String
            Get
                Dim f As String = Environment.GetEnvironmentVariable("TORTERIO_SETTINGS")
                If String.IsNullOrEmpty(f) Then f = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "host.settings.xml")
                Return f
            End Get
        End Property

        ''' <summary>Forgets the values read, so that the next call reads the file again.</summary>
        Public Shared Sub Reload()
            m_Values = Nothing
        End Sub

        Public Shared Function [Get](key As String, Optional defaultValue As String = "") As String
            If m_Values Is Nothing Then
                Dim v As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                If IO.File.Exists(FileName) Then
                    Dim x As New XmlDocument
                    x.Load(FileName)
                    For Each n As XmlElement In x.SelectNodes("//add")
                        v(n.GetAttribute("key")) = Environment.ExpandEnvironmentVariables(n.GetAttribute("value"))
                    Next
                End If
                m_Values = v
            End If
            Dim r As String = Nothing
            If m_Values.TryGetValue(key, r) Then Return r
            Return defaultValue
        End Function

        Public Shared Sub [Set](key As String, value As String)
            [Get](key)
            m_Values(key) = value
        End Sub
    End Class
End Namespace
