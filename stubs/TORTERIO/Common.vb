' Stand-in for the host's base services: error log, user properties, published property values,
' theme colours, the selection list and the drawing object base.
Imports System.IO
Imports System.Globalization
Imports System.Xml
Imports TORTERIO.PlugInLib

Namespace TORTERIO
    Public Class LogHandler
        Public Shared Sub ShowError(t As Type, msg As String, ex As Exception)
            ShowError(t, msg, "Fehler", ex)
        End Sub

        Public Shared Sub ShowError(t As Type, msg As String, caption As String, ex As Exception)
            LogError(t, msg, ex)
            MessageBox.Show(msg, caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub

        ''' <summary>Writes to Trace and appends to error.log in AppDataPath.</summary>
        Public Shared Sub LogError(t As Type, msg As String, ex As Exception)
            Dim line As String = Now.ToString("s") & " " & If(t Is Nothing, "", t.FullName) & ": " & msg & If(ex Is Nothing, "", " | " & ex.ToString())
            Trace.WriteLine(line)
            Try
                Directory.CreateDirectory(PlugInManager.AppDataPath)
                File.AppendAllText(Path.Combine(PlugInManager.AppDataPath, "error.log"), line & Environment.NewLine)
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>The user's properties, kept in properties.xml in AppDataPath (&lt;add key value/&gt;,
    ''' invariant culture, enums as numbers).</summary>
    Public Class PropertyService
        Private Shared m_Values As Dictionary(Of String, String)
        Private Shared m_File As String

        Public Shared ReadOnly Property FileName As String
            Get
                Return Path.Combine(PlugInManager.AppDataPath, "properties.xml")
            End Get
        End Property

        Private Shared Function Values() As Dictionary(Of String, String)
            If m_Values Is Nothing OrElse m_File <> FileName Then
                m_File = FileName
                m_Values = New Dictionary(Of String, String)
                If File.Exists(m_File) Then
                    Dim x As New XmlDocument
                    x.Load(m_File)
                    For Each n As XmlElement In x.SelectNodes("//add")
                        m_Values(n.GetAttribute("key")) = n.GetAttribute("value")
                    Next
                End If
            End If
            Return m_Values
        End Function

        Public Shared Function [Get](Of T)(key As String, defaultValue As T) As T
            Dim s As String = Nothing
            If Not Values().TryGetValue(key, s) Then Return defaultValue
            If GetType(T).IsEnum Then Return CType([Enum].ToObject(GetType(T), Long.Parse(s, CultureInfo.InvariantCulture)), T)
            Return CType(Convert.ChangeType(s, GetType(T), CultureInfo.InvariantCulture), T)
        End Function

        Public Shared Sub [Set](Of T)(key As String, value As T)
            Values()(key) = If(TypeOf value Is [Enum], Convert.ToInt64(value).ToString(CultureInfo.InvariantCulture), Convert.ToString(value, CultureInfo.InvariantCulture))
        End Sub

        Public Shared Sub Save()
            Directory.CreateDirectory(Path.GetDirectoryName(FileName))
            Dim x As New XmlDocument
            x.AppendChild(x.CreateElement("properties"))
            For Each kv In Values()
                Dim n As XmlElement = x.CreateElement("add")
                n.SetAttribute("key", kv.Key)
                n.SetAttribute("value", kv.Value)
                x.DocumentElement.AppendChild(n)
            Next
            x.Save(FileName)
        End Sub
    End Class

    ''' <summary>One property value a plug-in publishes for a drawing element.</summary>
    Public Class PropertyValue
        Public ReadOnly Name, Value, DisplayName, Category, Description, TypeName As String

        Public Sub New(name As String, value As String, displayName As String, category As String, description As String, typeName As String)
            Me.Name = name : Me.Value = value : Me.DisplayName = displayName
            Me.Category = category : Me.Description = description : Me.TypeName = typeName
        End Sub
    End Class
End Namespace

Namespace TORTERIO.TORTERIO_Theming
    Public Class Theme
        Public Property AccentColor As Color = Color.FromArgb(0, 99, 177)
        Public Property TextColor As Color = Color.Black
    End Class

    Public Class Theming
        Public Shared Property CurrentTheme As New Theme
    End Class
End Namespace

Namespace TORTERIO.TORTERIOCollections
    Public Class TORTERIOHashArrayList : Inherits ArrayList
    End Class
End Namespace

Namespace TORTERIO.TORTERIOGraphObjects
    ''' <summary>An element of the drawing: its trade (Gewerk, 49 = room) and its RKV id.</summary>
    Public Class ISHGBase
        Public Property GewerkID As Integer
        Public Property RKVId As String
    End Class
End Namespace
