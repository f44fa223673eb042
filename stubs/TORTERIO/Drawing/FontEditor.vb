' Stand-in for the host's font editor dialog (BLL.FWPFFontEditorForm) and its font description (BLL.FontInfo, a font as FontConverter text).
Namespace TORTERIO.BLL
    Public Class FontInfo
        Public Property FontString As String
    End Class

    Public Class FWPFFontEditorForm
        Inherits Form
        Private ReadOnly m_Family As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 200}
        Private ReadOnly m_Size As New NumericUpDown With {.Minimum = 1, .Maximum = 500, .DecimalPlaces = 1, .Value = 10, .Width = 60}
        Private ReadOnly m_Bold As New CheckBox With {.Text = "Fett", .AutoSize = True}
        Private ReadOnly m_Italic As New CheckBox With {.Text = "Kursiv", .AutoSize = True}
        Private ReadOnly m_Converter As New FontConverter

        Public Sub New()
            Text = "Schriftart"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(420, 70)
            m_Family.Items.AddRange(FontFamily.Families.Select(Function(f) f.Name).ToArray())
            m_Family.SelectedItem = SystemFonts.DefaultFont.FontFamily.Name
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cancel As New Button With {.Text = "Abbrechen", .DialogResult = DialogResult.Cancel}
            Dim p As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
            p.Controls.AddRange(New Control() {m_Family, m_Size, m_Bold, m_Italic, ok, cancel})
            Controls.Add(p)
            AcceptButton = ok
            CancelButton = cancel
        End Sub

        Public Property WPFFont As FontInfo
            Get
                Dim st = If(m_Bold.Checked, FontStyle.Bold, FontStyle.Regular) Or If(m_Italic.Checked, FontStyle.Italic, FontStyle.Regular)
                Using f As New Font(CStr(m_Family.SelectedItem), CSng(m_Size.Value), st)
                    Return New FontInfo With {.FontString = m_Converter.ConvertToInvariantString(f)}
                End Using
            End Get
            Set(value As FontInfo)
                Using f = CType(m_Converter.ConvertFromInvariantString(value.FontString), Font)
                    m_Family.SelectedItem = f.FontFamily.Name
                    m_Size.Value = CDec(f.SizeInPoints)
                    m_Bold.Checked = f.Bold
                    m_Italic.Checked = f.Italic
                End Using
            End Set
        End Property
    End Class
End Namespace
