' Provides a simple page-layout document model, a process-wide registry of named resources such as
' images, and a property-grid editor for editing expression text. Resources are added to the
' shared EResMan dictionary, and EResScriptExtender looks them up by name, giving either a
' placeholder image or Nothing when the name is missing or is not an image. ExtendedEditorUIType
' opens a modal form with a text box that highlights VB syntax, and writes the edited text back as
' the property value.
Imports System.Drawing.Design

Public Class DocDesigner

End Class

Public Class MPBaseElement

End Class

''' <summary>
''' Holds page layout settings. Each property stores its value exactly as given, so zero or negative
''' Rows and Cols and an empty PaperSize are all accepted.
''' </summary>
Public Class MPDoc

    Private m_PageOrientation As MPPageOrientation
    Private m_Size As SizeF
    Private m_Rows As Integer
    Private m_Cols As Integer
    Private m_Elements As Dictionary(Of String, MPBaseElement)
    Private m_Fonts As Dictionary(Of String, MPBaseElement)
    Private m_ImageRefs As Dictionary(Of String, MPBaseElement)

    Public Property PageOrientation() As MPPageOrientation
        Get
            Return m_PageOrientation
        End Get
        Set(ByVal value As MPPageOrientation)
            m_PageOrientation = value
        End Set
    End Property

    Public Property PaperSize() As SizeF
        Get
            Return m_Size
        End Get
        Set(ByVal value As SizeF)
            m_Size = value
        End Set
    End Property

    Public Property Rows() As Integer
        Get
            Return m_Rows
        End Get
        Set(ByVal value As Integer)
            m_Rows = value
        End Set
    End Property

    Public Property Cols() As Integer
        Get
            Return m_Cols
        End Get
        Set(ByVal value As Integer)
            m_Cols = value
        End Set
    End Property

End Class

Public Class MPImageElement
    Inherits MPBaseElement

End Class

Public Class MPTextElement
    Inherits MPBaseElement

End Class

''' <summary>
''' Base for every resource kept in EResMan. Name is separate from the dictionary key it is stored
''' under, so renaming a registered resource does not change how it is looked up.
''' </summary>
<Serializable()>
Public Class EResBase

    Protected m_Name As String
    Protected m_Desc As String

#Region "Eigenschaften"
    ''' <summary>
    '''  Name der Ressource
    ''' </summary>
    ''' <returns>String Eindeutiger Name</returns>
    ''' <remarks></remarks>
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Beschreibung, welche Aufgabe die Ressource erfüllt
    ''' </summary>
    ''' <returns>String mit Beschreibung</returns>
    ''' <remarks></remarks>
    Public Property Desc() As String
        Get
            Return m_Desc
        End Get
        Set(ByVal Value As String)
            m_Desc = Value
        End Set
    End Property
#End Region

End Class

<Serializable()>
Public Class EResImage
    Inherits EResBase

    Private m_Image As Image

    ''' <summary>
    ''' Sets only the name. Image and Desc stay Nothing until assigned, so a registered image can
    ''' still yield Nothing from a lookup.
    ''' </summary>
    Public Sub New(ByVal Name As String)
        m_Name = Name
    End Sub

    ''' <summary>
    '''  Das Bild
    ''' </summary>
    ''' <returns>Image</returns>
    ''' <remarks></remarks>
    Public Property Image() As Image
        Get
            Return m_Image
        End Get
        Set(ByVal Value As Image)
            m_Image = Value
        End Set
    End Property

End Class

Public Class EResMan

    ''' <summary>
    ''' Shared, so one registry serves the whole process and every EResScriptExtender instance. The
    ''' setter can replace it or set it to Nothing, which both lookup functions check for.
    ''' </summary>
    Private Shared m_Res As New Dictionary(Of String, EResBase)

    Public Shared Property Ressources() As Dictionary(Of String, EResBase)
        Get
            Return m_Res
        End Get
        Set(ByVal value As Dictionary(Of String, EResBase))
            m_Res = value
        End Set
    End Property

End Class

Public Class EResScriptExtender

    ''' <summary>
    ''' Falls back to the imgNotFound resource image in two cases. If "Logo" is missing, or is
    ''' registered as a resource that is not an EResImage, the placeholder is returned. An EResImage
    ''' whose Image is unset returns Nothing. Keys use the dictionary's default case-sensitive
    ''' comparison, and a Nothing name makes ContainsKey throw.
    ''' </summary>
    Public Function Res(ByVal Name As String) As Image

        Dim Ret As EResBase

        If EResMan.Ressources IsNot Nothing AndAlso EResMan.Ressources.ContainsKey(Name) Then

            Ret = EResMan.Ressources(Name)

            If TypeOf Ret Is EResImage Then
                Return DirectCast(Ret, EResImage).Image
            Else
                Return My.Resources.imgNotFound
            End If

        Else
            Return My.Resources.imgNotFound
        End If

    End Function

    ''' <summary>
    ''' Same lookup as Res, but it gives Nothing instead of the placeholder, so callers can tell a
    ''' missing image apart.
    ''' </summary>
    Public Function ResNot(ByVal Name As String) As Image

        Dim Ret As EResBase

        If EResMan.Ressources IsNot Nothing AndAlso EResMan.Ressources.ContainsKey(Name) Then

            Ret = EResMan.Ressources(Name)

            If TypeOf Ret Is EResImage Then
                Return DirectCast(Ret, EResImage).Image
            Else
                Return Nothing
            End If

        Else
            Return Nothing
        End If

    End Function

End Class

Public Class ExtendedEditorUIType
    Inherits UITypeEditor

    Private pFilter As String

    Public Property Filter() As String
        Get
            Return pFilter
        End Get
        Set(ByVal Value As String)
            pFilter = Value
        End Set
    End Property

    ''' <summary>
    ''' Modal makes the property grid show an ellipsis button that calls EditValue. Without a
    ''' context, the result is never assigned and keeps the enum's zero default.
    ''' </summary>
    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        If context IsNot Nothing Then
            GetEditStyle = UITypeEditorEditStyle.Modal
        End If
    End Function

    ''' <summary>
    ''' Edits the value only when a Windows Forms editor service and a target instance are
    ''' available. Otherwise the incoming value comes back unchanged.
    ''' </summary>
    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)

        If Not (service Is Nothing) AndAlso Not (context.Instance Is Nothing) Then

            Using editorForm As New ExpressionEditorForm()

                editorForm.ExpressionText = CType(value, String)

                service.ShowDialog(editorForm)

                ' The dialog result is not checked, so whatever text the editor holds when the
                ' form closes becomes the new value.
                EditValue = editorForm.ExpressionText
            End Using

        Else
            EditValue = value
        End If
    End Function

    Private Class ExpressionEditorForm
        Inherits Form

        ''' <summary>
        ''' Created with the form, so ExpressionText can be set before the form is shown and its
        ''' controls are added.
        ''' </summary>
        Private m_Editor As New FastColoredTextBoxNS.FastColoredTextBox()

        Public Property ExpressionText() As String
            Get
                Return m_Editor.Text
            End Get
            Set(ByVal Value As String)
                m_Editor.Text = Value
            End Set
        End Property

        Public Sub New()
            ' The editor is set up on Load rather than in the constructor, which means it is
            ' docked and given a language only when the dialog is actually shown.
            AddHandler Me.Load, AddressOf Me.LoadForm
        End Sub

        Sub LoadForm(ByVal sender As Object, ByVal e As EventArgs)
            Me.Controls.Add(m_Editor)
            m_Editor.Dock = DockStyle.Fill
            m_Editor.Language = FastColoredTextBoxNS.Language.VB
            m_Editor.HighlightingRangeType = FastColoredTextBoxNS.HighlightingRangeType.AllTextRange
            ' Reassigns the text that was set before Load, so it is processed again now that the
            ' VB language and whole-text highlighting are set.
            m_Editor.Text = m_Editor.Text
        End Sub

    End Class

End Class
