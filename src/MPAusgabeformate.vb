' Declares the option enums for page orientation, alignment, text case, element types and group
' direction, plus a property-grid editor that edits a font held as a string. The editor parses the
' current string into a FontInfo, shows it in a modal form, and writes the form's font string back
' only when the user confirms.
Imports System.Drawing.Design

Public Enum MPPageOrientation
    Hochformat = 0
    Querformat = 1
End Enum

Public Enum AlignmentEnum
    keine = 0
    Links = 1
    Rechts = 2
    Oben = 3
End Enum

Public Enum TextAlignEnum
    Links = 0
    Zentriert = 1
    Rechts = 2
End Enum

Public Enum VerticalTextAlignEnum
    Normal = 0
    Zentriert = 1
    Unten = 2
End Enum
Public Enum GrossKleinBuchstaben
    Normal = 0
    ALLES_GROSS = 1
    alles_klein = 2
    Anfang_gross_rest_klein = 3
End Enum

Public Enum SeriesPrintElementTypeEnum
    Text = 0
    Bild
    Offsetgruppe
    Geometrie
    Gruppe
End Enum
Public Enum GroupAlignmentEnum
    Horizontal
    Vertikal
End Enum

Public Class WPFFontEditor
    Inherits UITypeEditor

    ''' <summary>
    ''' Modal style makes the property grid show a button that invokes EditValue.
    ''' </summary>
    Public Overrides Function GetEditStyle(context As ComponentModel.ITypeDescriptorContext) As UITypeEditorEditStyle
        If context Is Nothing Then
            Return Nothing
        End If

        Return UITypeEditorEditStyle.Modal
    End Function


    Public Overrides Function EditValue(context As System.ComponentModel.ITypeDescriptorContext, provider As System.IServiceProvider, value As Object) As Object

        Dim edSvc As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        ' Without an editor service or a target instance, the incoming value is returned
        ' unchanged.
        If edSvc IsNot Nothing AndAlso context.Instance IsNot Nothing Then
            ' The font string is read inside the Using block, before the form is disposed.
            Using frmsel As New TORTERIO.BLL.FWPFFontEditorForm
                ' An empty value leaves the form's WPFFont unset.
                If value <> String.Empty Then
                    Dim wpffont As New TORTERIO.BLL.FontInfo
                    wpffont.FontString = CStr(value)
                    frmsel.WPFFont = wpffont
                End If

                ' Only OK replaces the value; any other result keeps the original string.
                If edSvc.ShowDialog(frmsel) = System.Windows.Forms.DialogResult.OK Then
                    value = frmsel.WPFFont.FontString
                End If
            End Using
        End If

        Return value
    End Function

End Class
