' Holds a name fixed at construction together with an X and a Y offset, both starting at 0 and
' freely settable; no other logic runs on them.
Imports System.ComponentModel

''' <summary>Class for temporaly use</summary>
''' <remarks></remarks>
Public Class SerienDruckElementOffset

    Dim m_Name As String
    Dim m_XOff As Single = 0 'Relative Koordinate für Anordnung
    Dim m_YOff As Single = 0 'Relative Koordinate für Anordnung

    ''' <summary>
    ''' The name can only be set here, since the Name property has no setter.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        m_Name = Name
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public Property XOff() As Single
        Get
            Return m_XOff
        End Get
        Set(ByVal Value As Single)
            m_XOff = Value
        End Set
    End Property

    Public Property YOff() As Single
        Get
            Return m_YOff
        End Get
        Set(ByVal Value As Single)
            m_YOff = Value
        End Set
    End Property

End Class
