' Stand-in for the host's plug-in base control, the plug-in attributes and the plug-in header bar.
Imports TORTERIO.TORTERIOCollections
Imports TORTERIO.XMLStructure.XMLDocument

Namespace TORTERIO.PlugInLib
    ''' <summary>Base of a plug-in's main control; the host sets ContainerForm/ContainerFormMenu
    ''' and calls XMLDocChanged and SelectedGraphElementsChanged.</summary>
    Public Class AbstractPlugInUC : Inherits UserControl
        Public Property ContainerForm As Form
        Public Property ContainerFormMenu As MenuStrip
        Public Property PlugInManager As PlugInManager = PlugInLib.PlugInManager.Instance

        Public Overridable Sub XMLDocChanged(CurrXMLDoc As XMLDoc)
        End Sub

        Public Overridable Sub SelectedGraphElementsChanged(Elements As TORTERIOHashArrayList)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class PlugInInfoAttribute : Inherits Attribute
        Public ReadOnly Property Name As String
        Public ReadOnly Property Description As String

        Public Sub New(name As String, hidden As Boolean, description As String, flag2 As Boolean, text As String, flag3 As Boolean)
            Me.Name = name
            Me.Description = description
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public Class SecurityInfoAttribute : Inherits Attribute
        Public ReadOnly Property ProvidedNames As String()

        Public Sub New(providedNames As String())
            Me.ProvidedNames = providedNames
        End Sub
    End Class

    ''' <summary>Header bar of a plug-in: title, Help button and (ShowReports) Reports button.</summary>
    Public Class ucHeader : Inherits UserControl
        Public ReadOnly lblTitle As New Label With {.Dock = DockStyle.Fill, .Font = New Font("Arial", 12, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft}
        Public ReadOnly cmdHelp As New Button With {.Dock = DockStyle.Right, .Text = "?", .Width = 30}
        Public ReadOnly cmdReports As New Button With {.Dock = DockStyle.Right, .Text = "Berichte", .Width = 80, .Visible = False}
        Private m_ShowReports As Boolean
        Public Event HelpClicked As EventHandler
        Public Event ReportClicked As EventHandler

        Public Sub New()
            Height = 32
            Controls.AddRange({lblTitle, cmdReports, cmdHelp})
            AddHandler cmdHelp.Click, Sub(s, e) RaiseEvent HelpClicked(Me, e)
            AddHandler cmdReports.Click, Sub(s, e) RaiseEvent ReportClicked(Me, e)
        End Sub

        Public Property Title As String
            Get
                Return lblTitle.Text
            End Get
            Set(value As String)
                lblTitle.Text = value
            End Set
        End Property

        Public Property ShowReports As Boolean
            Get
                Return m_ShowReports
            End Get
            Set(value As Boolean)
                m_ShowReports = value
                cmdReports.Visible = value
            End Set
        End Property
    End Class
End Namespace
