' Stand-in for the FastColoredTextBox library (FastColoredTextBoxNS): a plain multi-line text box, no highlighting.
Namespace FastColoredTextBoxNS
    Public Enum Language
        Custom
        CSharp
        VB
    End Enum

    Public Enum HighlightingRangeType
        ChangedRange
        VisibleRange
        AllTextRange
    End Enum

    Public Class FastColoredTextBox
        Inherits TextBox

        Public Sub New()
            Multiline = True
            AcceptsReturn = True
            AcceptsTab = True
            WordWrap = False
            ScrollBars = ScrollBars.Both
            Font = New Font(FontFamily.GenericMonospace, 10)
        End Sub

        ''' <summary>
        ''' Only stored here; in the library, Language selects the built-in syntax highlighter.
        ''' </summary>
        Public Property Language As Language
        Public Property HighlightingRangeType As HighlightingRangeType
    End Class
End Namespace
